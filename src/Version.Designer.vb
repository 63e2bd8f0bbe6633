<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Version
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txTitle = New System.Windows.Forms.TextBox()
        Me.txCopyRight = New System.Windows.Forms.TextBox()
        Me.TxAll = New System.Windows.Forms.TextBox()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txTitle
        '
        Me.txTitle.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txTitle.Location = New System.Drawing.Point(18, 12)
        Me.txTitle.Name = "txTitle"
        Me.txTitle.ReadOnly = True
        Me.txTitle.Size = New System.Drawing.Size(315, 13)
        Me.txTitle.TabIndex = 2
        Me.txTitle.TabStop = False
        '
        'txCopyRight
        '
        Me.txCopyRight.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txCopyRight.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txCopyRight.Location = New System.Drawing.Point(18, 36)
        Me.txCopyRight.Name = "txCopyRight"
        Me.txCopyRight.ReadOnly = True
        Me.txCopyRight.Size = New System.Drawing.Size(315, 12)
        Me.txCopyRight.TabIndex = 3
        Me.txCopyRight.TabStop = False
        '
        'TxAll
        '
        Me.TxAll.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxAll.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxAll.Location = New System.Drawing.Point(18, 60)
        Me.TxAll.Name = "TxAll"
        Me.TxAll.ReadOnly = True
        Me.TxAll.Size = New System.Drawing.Size(232, 12)
        Me.TxAll.TabIndex = 4
        Me.TxAll.TabStop = False
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(266, 59)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 21)
        Me.OK_Button.TabIndex = 5
        Me.OK_Button.Text = "OK"
        '
        'Version
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(345, 97)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.TxAll)
        Me.Controls.Add(Me.txCopyRight)
        Me.Controls.Add(Me.txTitle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Version"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "バージョン情報"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txTitle As System.Windows.Forms.TextBox
    Friend WithEvents txCopyRight As System.Windows.Forms.TextBox
    Friend WithEvents TxAll As System.Windows.Forms.TextBox
    Friend WithEvents OK_Button As System.Windows.Forms.Button

End Class
