<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetFolder
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btCancel = New System.Windows.Forms.Button
        Me.btOk = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.btFolderPath = New System.Windows.Forms.Button
        Me.txFolderPath = New System.Windows.Forms.TextBox
        Me.txMessage = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.Location = New System.Drawing.Point(203, 276)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(89, 25)
        Me.btCancel.TabIndex = 3
        Me.btCancel.Text = "キャンセル"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'btOk
        '
        Me.btOk.Location = New System.Drawing.Point(309, 277)
        Me.btOk.Name = "btOk"
        Me.btOk.Size = New System.Drawing.Size(89, 25)
        Me.btOk.TabIndex = 4
        Me.btOk.Text = "OK"
        Me.btOk.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(26, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 12)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "監視フォルダ"
        '
        'btFolderPath
        '
        Me.btFolderPath.Location = New System.Drawing.Point(340, 29)
        Me.btFolderPath.Name = "btFolderPath"
        Me.btFolderPath.Size = New System.Drawing.Size(55, 20)
        Me.btFolderPath.TabIndex = 1
        Me.btFolderPath.Text = "参照"
        Me.btFolderPath.UseVisualStyleBackColor = True
        '
        'txFolderPath
        '
        Me.txFolderPath.Location = New System.Drawing.Point(136, 30)
        Me.txFolderPath.Name = "txFolderPath"
        Me.txFolderPath.ReadOnly = True
        Me.txFolderPath.Size = New System.Drawing.Size(198, 19)
        Me.txFolderPath.TabIndex = 0
        Me.txFolderPath.TabStop = False
        '
        'txMessage
        '
        Me.txMessage.AcceptsReturn = True
        Me.txMessage.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txMessage.Location = New System.Drawing.Point(137, 78)
        Me.txMessage.MaxLength = 128
        Me.txMessage.Multiline = True
        Me.txMessage.Name = "txMessage"
        Me.txMessage.Size = New System.Drawing.Size(258, 182)
        Me.txMessage.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(26, 81)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(74, 12)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "通知メッセージ"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(26, 103)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 12)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "(128文字以内)"
        '
        'SetFolder
        '
        Me.AcceptButton = Me.btOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btCancel
        Me.ClientSize = New System.Drawing.Size(424, 315)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txMessage)
        Me.Controls.Add(Me.btFolderPath)
        Me.Controls.Add(Me.txFolderPath)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "SetFolder"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "監視フォルダの追加"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btOk As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btFolderPath As System.Windows.Forms.Button
    Friend WithEvents txFolderPath As System.Windows.Forms.TextBox
    Friend WithEvents txMessage As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
