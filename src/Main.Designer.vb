<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.IconTimer = New System.Windows.Forms.Timer(Me.components)
        Me.MainIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMainMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CnISNStart = New System.Windows.Forms.ToolStripMenuItem()
        Me.CnISNStop = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CnShowLog = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.CnOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.CnVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.CnISNClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.TimerFolderPolling = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMainMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'IconTimer
        '
        '
        'MainIcon
        '
        Me.MainIcon.ContextMenuStrip = Me.ContextMainMenu
        Me.MainIcon.Icon = CType(resources.GetObject("MainIcon.Icon"), System.Drawing.Icon)
        Me.MainIcon.Text = "ファイル格納通知ツール"
        Me.MainIcon.Visible = True
        '
        'ContextMainMenu
        '
        Me.ContextMainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CnISNStart, Me.CnISNStop, Me.ToolStripSeparator1, Me.CnShowLog, Me.ToolStripSeparator3, Me.CnOption, Me.ToolStripSeparator2, Me.CnVersion, Me.CnISNClose})
        Me.ContextMainMenu.Name = "CnPAPContextMenu"
        Me.ContextMainMenu.Size = New System.Drawing.Size(157, 154)
        '
        'CnISNStart
        '
        Me.CnISNStart.Checked = True
        Me.CnISNStart.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CnISNStart.Name = "CnISNStart"
        Me.CnISNStart.Size = New System.Drawing.Size(156, 22)
        Me.CnISNStart.Text = "監視開始(&S)"
        '
        'CnISNStop
        '
        Me.CnISNStop.Name = "CnISNStop"
        Me.CnISNStop.Size = New System.Drawing.Size(156, 22)
        Me.CnISNStop.Text = "監視停止(&T)"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(153, 6)
        '
        'CnShowLog
        '
        Me.CnShowLog.Name = "CnShowLog"
        Me.CnShowLog.Size = New System.Drawing.Size(156, 22)
        Me.CnShowLog.Text = "通知履歴表示(&L)"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(153, 6)
        '
        'CnOption
        '
        Me.CnOption.Name = "CnOption"
        Me.CnOption.Size = New System.Drawing.Size(156, 22)
        Me.CnOption.Text = "オプション(&O)"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(153, 6)
        '
        'CnVersion
        '
        Me.CnVersion.Name = "CnVersion"
        Me.CnVersion.Size = New System.Drawing.Size(156, 22)
        Me.CnVersion.Text = "バージョン情報(&A)"
        '
        'CnISNClose
        '
        Me.CnISNClose.Name = "CnISNClose"
        Me.CnISNClose.Size = New System.Drawing.Size(156, 22)
        Me.CnISNClose.Text = "終了(&X)"
        '
        'TimerFolderPolling
        '
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 225)
        Me.Name = "Main"
        Me.ShowInTaskbar = False
        Me.Text = "Main"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.ContextMainMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents IconTimer As System.Windows.Forms.Timer
    Friend WithEvents MainIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents TimerFolderPolling As System.Windows.Forms.Timer
    Friend WithEvents ContextMainMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CnISNStart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CnISNStop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CnOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CnVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CnISNClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CnShowLog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator

End Class
