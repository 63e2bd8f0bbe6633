<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetUp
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
        Me.tbMain = New System.Windows.Forms.TabControl
        Me.tp1 = New System.Windows.Forms.TabPage
        Me.btDelete = New System.Windows.Forms.Button
        Me.btUpdate = New System.Windows.Forms.Button
        Me.btAdd = New System.Windows.Forms.Button
        Me.lvwFolderList = New System.Windows.Forms.ListView
        Me.colFolderPath = New System.Windows.Forms.ColumnHeader
        Me.colMessage = New System.Windows.Forms.ColumnHeader
        Me.tp2 = New System.Windows.Forms.TabPage
        Me.Label9 = New System.Windows.Forms.Label
        Me.txFolderExistTime = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label33 = New System.Windows.Forms.Label
        Me.txLogSaveDay = New System.Windows.Forms.TextBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.btSoundFilePathEr = New System.Windows.Forms.Button
        Me.txSoundFilePathEr = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.opSoundFileEr = New System.Windows.Forms.RadioButton
        Me.opSystemBeepEr = New System.Windows.Forms.RadioButton
        Me.cbErrorSound = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cbPopupNotify = New System.Windows.Forms.CheckBox
        Me.btSoundFilePathAl = New System.Windows.Forms.Button
        Me.txSoundFilePathAl = New System.Windows.Forms.TextBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.opSoundFileAl = New System.Windows.Forms.RadioButton
        Me.opSystemBeepAl = New System.Windows.Forms.RadioButton
        Me.cbAlartSound = New System.Windows.Forms.CheckBox
        Me.Label31 = New System.Windows.Forms.Label
        Me.txFolderPollingTime = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btCancel = New System.Windows.Forms.Button
        Me.btSetUp = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.RadioButton4 = New System.Windows.Forms.RadioButton
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.tbMain.SuspendLayout()
        Me.tp1.SuspendLayout()
        Me.tp2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbMain
        '
        Me.tbMain.Controls.Add(Me.tp1)
        Me.tbMain.Controls.Add(Me.tp2)
        Me.tbMain.Location = New System.Drawing.Point(12, 12)
        Me.tbMain.Name = "tbMain"
        Me.tbMain.SelectedIndex = 0
        Me.tbMain.Size = New System.Drawing.Size(461, 444)
        Me.tbMain.TabIndex = 0
        '
        'tp1
        '
        Me.tp1.Controls.Add(Me.btDelete)
        Me.tp1.Controls.Add(Me.btUpdate)
        Me.tp1.Controls.Add(Me.btAdd)
        Me.tp1.Controls.Add(Me.lvwFolderList)
        Me.tp1.Location = New System.Drawing.Point(4, 21)
        Me.tp1.Name = "tp1"
        Me.tp1.Padding = New System.Windows.Forms.Padding(3)
        Me.tp1.Size = New System.Drawing.Size(453, 419)
        Me.tp1.TabIndex = 0
        Me.tp1.Text = "監視フォルダ"
        Me.tp1.UseVisualStyleBackColor = True
        '
        'btDelete
        '
        Me.btDelete.Location = New System.Drawing.Point(368, 361)
        Me.btDelete.Name = "btDelete"
        Me.btDelete.Size = New System.Drawing.Size(71, 26)
        Me.btDelete.TabIndex = 4
        Me.btDelete.Text = "削除"
        Me.btDelete.UseVisualStyleBackColor = True
        '
        'btUpdate
        '
        Me.btUpdate.Location = New System.Drawing.Point(280, 361)
        Me.btUpdate.Name = "btUpdate"
        Me.btUpdate.Size = New System.Drawing.Size(71, 26)
        Me.btUpdate.TabIndex = 3
        Me.btUpdate.Text = "変更"
        Me.btUpdate.UseVisualStyleBackColor = True
        '
        'btAdd
        '
        Me.btAdd.Location = New System.Drawing.Point(192, 361)
        Me.btAdd.Name = "btAdd"
        Me.btAdd.Size = New System.Drawing.Size(71, 26)
        Me.btAdd.TabIndex = 2
        Me.btAdd.Text = "追加"
        Me.btAdd.UseVisualStyleBackColor = True
        '
        'lvwFolderList
        '
        Me.lvwFolderList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colFolderPath, Me.colMessage})
        Me.lvwFolderList.FullRowSelect = True
        Me.lvwFolderList.Location = New System.Drawing.Point(19, 25)
        Me.lvwFolderList.MultiSelect = False
        Me.lvwFolderList.Name = "lvwFolderList"
        Me.lvwFolderList.Size = New System.Drawing.Size(416, 307)
        Me.lvwFolderList.TabIndex = 1
        Me.lvwFolderList.UseCompatibleStateImageBehavior = False
        Me.lvwFolderList.View = System.Windows.Forms.View.Details
        '
        'colFolderPath
        '
        Me.colFolderPath.Text = "監視フォルダ"
        Me.colFolderPath.Width = 150
        '
        'colMessage
        '
        Me.colMessage.Text = "通知メッセージ"
        Me.colMessage.Width = 262
        '
        'tp2
        '
        Me.tp2.Controls.Add(Me.Label9)
        Me.tp2.Controls.Add(Me.txFolderExistTime)
        Me.tp2.Controls.Add(Me.Label10)
        Me.tp2.Controls.Add(Me.Label33)
        Me.tp2.Controls.Add(Me.txLogSaveDay)
        Me.tp2.Controls.Add(Me.Label28)
        Me.tp2.Controls.Add(Me.GroupBox2)
        Me.tp2.Controls.Add(Me.GroupBox1)
        Me.tp2.Controls.Add(Me.Label31)
        Me.tp2.Controls.Add(Me.txFolderPollingTime)
        Me.tp2.Controls.Add(Me.Label1)
        Me.tp2.Location = New System.Drawing.Point(4, 21)
        Me.tp2.Name = "tp2"
        Me.tp2.Padding = New System.Windows.Forms.Padding(3)
        Me.tp2.Size = New System.Drawing.Size(453, 419)
        Me.tp2.TabIndex = 1
        Me.tp2.Text = "環境設定"
        Me.tp2.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(243, 75)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(71, 12)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "秒後 (5～60)"
        '
        'txFolderExistTime
        '
        Me.txFolderExistTime.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txFolderExistTime.Location = New System.Drawing.Point(135, 72)
        Me.txFolderExistTime.MaxLength = 2
        Me.txFolderExistTime.Name = "txFolderExistTime"
        Me.txFolderExistTime.Size = New System.Drawing.Size(100, 19)
        Me.txFolderExistTime.TabIndex = 3
        Me.txFolderExistTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(22, 75)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(112, 12)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "フォルダ存在確認時間"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(243, 47)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(59, 12)
        Me.Label33.TabIndex = 5
        Me.Label33.Text = "日 (1～99)"
        '
        'txLogSaveDay
        '
        Me.txLogSaveDay.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txLogSaveDay.Location = New System.Drawing.Point(135, 44)
        Me.txLogSaveDay.MaxLength = 2
        Me.txLogSaveDay.Name = "txLogSaveDay"
        Me.txLogSaveDay.Size = New System.Drawing.Size(100, 19)
        Me.txLogSaveDay.TabIndex = 2
        Me.txLogSaveDay.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(22, 47)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(71, 12)
        Me.Label28.TabIndex = 3
        Me.Label28.Text = "ログ保存期間"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btSoundFilePathEr)
        Me.GroupBox2.Controls.Add(Me.txSoundFilePathEr)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.opSoundFileEr)
        Me.GroupBox2.Controls.Add(Me.opSystemBeepEr)
        Me.GroupBox2.Controls.Add(Me.cbErrorSound)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 272)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(441, 123)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "エラー通知"
        '
        'btSoundFilePathEr
        '
        Me.btSoundFilePathEr.Location = New System.Drawing.Point(333, 97)
        Me.btSoundFilePathEr.Name = "btSoundFilePathEr"
        Me.btSoundFilePathEr.Size = New System.Drawing.Size(55, 20)
        Me.btSoundFilePathEr.TabIndex = 12
        Me.btSoundFilePathEr.Text = "参照"
        Me.btSoundFilePathEr.UseVisualStyleBackColor = True
        '
        'txSoundFilePathEr
        '
        Me.txSoundFilePathEr.Location = New System.Drawing.Point(129, 93)
        Me.txSoundFilePathEr.Name = "txSoundFilePathEr"
        Me.txSoundFilePathEr.ReadOnly = True
        Me.txSoundFilePathEr.Size = New System.Drawing.Size(198, 19)
        Me.txSoundFilePathEr.TabIndex = 11
        Me.txSoundFilePathEr.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(36, 96)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 12)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "サウンドファイル"
        '
        'opSoundFileEr
        '
        Me.opSoundFileEr.AutoSize = True
        Me.opSoundFileEr.Location = New System.Drawing.Point(35, 71)
        Me.opSoundFileEr.Name = "opSoundFileEr"
        Me.opSoundFileEr.Size = New System.Drawing.Size(118, 16)
        Me.opSoundFileEr.TabIndex = 10
        Me.opSoundFileEr.TabStop = True
        Me.opSoundFileEr.Text = "サウンドファイル選択"
        Me.opSoundFileEr.UseVisualStyleBackColor = True
        '
        'opSystemBeepEr
        '
        Me.opSystemBeepEr.AutoSize = True
        Me.opSystemBeepEr.Location = New System.Drawing.Point(35, 49)
        Me.opSystemBeepEr.Name = "opSystemBeepEr"
        Me.opSystemBeepEr.Size = New System.Drawing.Size(100, 16)
        Me.opSystemBeepEr.TabIndex = 9
        Me.opSystemBeepEr.TabStop = True
        Me.opSystemBeepEr.Text = "システムビープ音"
        Me.opSystemBeepEr.UseVisualStyleBackColor = True
        '
        'cbErrorSound
        '
        Me.cbErrorSound.AutoSize = True
        Me.cbErrorSound.Location = New System.Drawing.Point(18, 25)
        Me.cbErrorSound.Name = "cbErrorSound"
        Me.cbErrorSound.Size = New System.Drawing.Size(121, 16)
        Me.cbErrorSound.TabIndex = 8
        Me.cbErrorSound.Text = "エラーを音で知らせる"
        Me.cbErrorSound.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbPopupNotify)
        Me.GroupBox1.Controls.Add(Me.btSoundFilePathAl)
        Me.GroupBox1.Controls.Add(Me.txSoundFilePathAl)
        Me.GroupBox1.Controls.Add(Me.Label24)
        Me.GroupBox1.Controls.Add(Me.opSoundFileAl)
        Me.GroupBox1.Controls.Add(Me.opSystemBeepAl)
        Me.GroupBox1.Controls.Add(Me.cbAlartSound)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 99)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(441, 157)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "格納通知"
        '
        'cbPopupNotify
        '
        Me.cbPopupNotify.AutoSize = True
        Me.cbPopupNotify.Location = New System.Drawing.Point(18, 123)
        Me.cbPopupNotify.Name = "cbPopupNotify"
        Me.cbPopupNotify.Size = New System.Drawing.Size(175, 16)
        Me.cbPopupNotify.TabIndex = 8
        Me.cbPopupNotify.Text = "ポップアップ（バルーン）で知らせる"
        Me.cbPopupNotify.UseVisualStyleBackColor = True
        '
        'btSoundFilePathAl
        '
        Me.btSoundFilePathAl.Location = New System.Drawing.Point(333, 92)
        Me.btSoundFilePathAl.Name = "btSoundFilePathAl"
        Me.btSoundFilePathAl.Size = New System.Drawing.Size(55, 20)
        Me.btSoundFilePathAl.TabIndex = 7
        Me.btSoundFilePathAl.Text = "参照"
        Me.btSoundFilePathAl.UseVisualStyleBackColor = True
        '
        'txSoundFilePathAl
        '
        Me.txSoundFilePathAl.Location = New System.Drawing.Point(129, 93)
        Me.txSoundFilePathAl.Name = "txSoundFilePathAl"
        Me.txSoundFilePathAl.ReadOnly = True
        Me.txSoundFilePathAl.Size = New System.Drawing.Size(198, 19)
        Me.txSoundFilePathAl.TabIndex = 6
        Me.txSoundFilePathAl.TabStop = False
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(36, 96)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(76, 12)
        Me.Label24.TabIndex = 3
        Me.Label24.Text = "サウンドファイル"
        '
        'opSoundFileAl
        '
        Me.opSoundFileAl.AutoSize = True
        Me.opSoundFileAl.Location = New System.Drawing.Point(35, 71)
        Me.opSoundFileAl.Name = "opSoundFileAl"
        Me.opSoundFileAl.Size = New System.Drawing.Size(118, 16)
        Me.opSoundFileAl.TabIndex = 5
        Me.opSoundFileAl.TabStop = True
        Me.opSoundFileAl.Text = "サウンドファイル選択"
        Me.opSoundFileAl.UseVisualStyleBackColor = True
        '
        'opSystemBeepAl
        '
        Me.opSystemBeepAl.AutoSize = True
        Me.opSystemBeepAl.Location = New System.Drawing.Point(35, 49)
        Me.opSystemBeepAl.Name = "opSystemBeepAl"
        Me.opSystemBeepAl.Size = New System.Drawing.Size(100, 16)
        Me.opSystemBeepAl.TabIndex = 4
        Me.opSystemBeepAl.TabStop = True
        Me.opSystemBeepAl.Text = "システムビープ音"
        Me.opSystemBeepAl.UseVisualStyleBackColor = True
        '
        'cbAlartSound
        '
        Me.cbAlartSound.AutoSize = True
        Me.cbAlartSound.Location = New System.Drawing.Point(18, 25)
        Me.cbAlartSound.Name = "cbAlartSound"
        Me.cbAlartSound.Size = New System.Drawing.Size(118, 16)
        Me.cbAlartSound.TabIndex = 3
        Me.cbAlartSound.Text = "格納を音で知らせる"
        Me.cbAlartSound.UseVisualStyleBackColor = True
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(243, 19)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(71, 12)
        Me.Label31.TabIndex = 8
        Me.Label31.Text = "秒 (10～300)"
        '
        'txFolderPollingTime
        '
        Me.txFolderPollingTime.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txFolderPollingTime.Location = New System.Drawing.Point(135, 16)
        Me.txFolderPollingTime.MaxLength = 3
        Me.txFolderPollingTime.Name = "txFolderPollingTime"
        Me.txFolderPollingTime.Size = New System.Drawing.Size(100, 19)
        Me.txFolderPollingTime.TabIndex = 1
        Me.txFolderPollingTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(22, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "フォルダ監視間隔"
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.Location = New System.Drawing.Point(278, 469)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(89, 25)
        Me.btCancel.TabIndex = 13
        Me.btCancel.Text = "キャンセル"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'btSetUp
        '
        Me.btSetUp.Location = New System.Drawing.Point(384, 470)
        Me.btSetUp.Name = "btSetUp"
        Me.btSetUp.Size = New System.Drawing.Size(89, 25)
        Me.btSetUp.TabIndex = 14
        Me.btSetUp.Text = "設定"
        Me.btSetUp.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(243, 46)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(59, 12)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "日 (1～99)"
        '
        'TextBox1
        '
        Me.TextBox1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBox1.Location = New System.Drawing.Point(135, 43)
        Me.TextBox1.MaxLength = 2
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(100, 19)
        Me.TextBox1.TabIndex = 2
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(22, 46)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(71, 12)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "ログ保存期間"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Button1)
        Me.GroupBox3.Controls.Add(Me.TextBox2)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.RadioButton1)
        Me.GroupBox3.Controls.Add(Me.RadioButton2)
        Me.GroupBox3.Controls.Add(Me.CheckBox1)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 272)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(441, 123)
        Me.GroupBox3.TabIndex = 10
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "エラー通知"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(333, 92)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(55, 20)
        Me.Button1.TabIndex = 12
        Me.Button1.Text = "参照"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(129, 93)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(198, 19)
        Me.TextBox2.TabIndex = 11
        Me.TextBox2.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(36, 96)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(76, 12)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "サウンドファイル"
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(35, 71)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(118, 16)
        Me.RadioButton1.TabIndex = 10
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "サウンドファイル選択"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(35, 49)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(100, 16)
        Me.RadioButton2.TabIndex = 9
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "システムビープ音"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(18, 25)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(121, 16)
        Me.CheckBox1.TabIndex = 8
        Me.CheckBox1.Text = "エラーを音で知らせる"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.CheckBox2)
        Me.GroupBox4.Controls.Add(Me.Button2)
        Me.GroupBox4.Controls.Add(Me.TextBox3)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.RadioButton3)
        Me.GroupBox4.Controls.Add(Me.RadioButton4)
        Me.GroupBox4.Controls.Add(Me.CheckBox3)
        Me.GroupBox4.Location = New System.Drawing.Point(6, 123)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(441, 143)
        Me.GroupBox4.TabIndex = 9
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "格納通知"
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(18, 118)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(112, 16)
        Me.CheckBox2.TabIndex = 8
        Me.CheckBox2.Text = "バルーンで知らせる"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(333, 92)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(55, 20)
        Me.Button2.TabIndex = 7
        Me.Button2.Text = "参照"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(129, 93)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.ReadOnly = True
        Me.TextBox3.Size = New System.Drawing.Size(198, 19)
        Me.TextBox3.TabIndex = 6
        Me.TextBox3.TabStop = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(36, 96)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(76, 12)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "サウンドファイル"
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(35, 71)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(118, 16)
        Me.RadioButton3.TabIndex = 5
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "サウンドファイル選択"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Location = New System.Drawing.Point(35, 49)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(100, 16)
        Me.RadioButton4.TabIndex = 4
        Me.RadioButton4.TabStop = True
        Me.RadioButton4.Text = "システムビープ音"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(18, 25)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(118, 16)
        Me.CheckBox3.TabIndex = 3
        Me.CheckBox3.Text = "格納を音で知らせる"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(243, 14)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(71, 12)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "秒 (10～300)"
        '
        'TextBox4
        '
        Me.TextBox4.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBox4.Location = New System.Drawing.Point(135, 11)
        Me.TextBox4.MaxLength = 3
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(100, 19)
        Me.TextBox4.TabIndex = 1
        Me.TextBox4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(22, 15)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 12)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "フォルダ監視間隔"
        '
        'SetUp
        '
        Me.AcceptButton = Me.btSetUp
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btCancel
        Me.ClientSize = New System.Drawing.Size(484, 505)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btSetUp)
        Me.Controls.Add(Me.tbMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "SetUp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "設定情報"
        Me.tbMain.ResumeLayout(False)
        Me.tp1.ResumeLayout(False)
        Me.tp2.ResumeLayout(False)
        Me.tp2.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbMain As System.Windows.Forms.TabControl
    Friend WithEvents tp1 As System.Windows.Forms.TabPage
    Friend WithEvents tp2 As System.Windows.Forms.TabPage
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents txFolderPollingTime As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lvwFolderList As System.Windows.Forms.ListView
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents opSoundFileAl As System.Windows.Forms.RadioButton
    Friend WithEvents opSystemBeepAl As System.Windows.Forms.RadioButton
    Friend WithEvents cbAlartSound As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btSoundFilePathEr As System.Windows.Forms.Button
    Friend WithEvents txSoundFilePathEr As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents opSoundFileEr As System.Windows.Forms.RadioButton
    Friend WithEvents opSystemBeepEr As System.Windows.Forms.RadioButton
    Friend WithEvents cbErrorSound As System.Windows.Forms.CheckBox
    Friend WithEvents btSoundFilePathAl As System.Windows.Forms.Button
    Friend WithEvents txSoundFilePathAl As System.Windows.Forms.TextBox
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btSetUp As System.Windows.Forms.Button
    Friend WithEvents colFolderPath As System.Windows.Forms.ColumnHeader
    Friend WithEvents colMessage As System.Windows.Forms.ColumnHeader
    Friend WithEvents btDelete As System.Windows.Forms.Button
    Friend WithEvents btUpdate As System.Windows.Forms.Button
    Friend WithEvents btAdd As System.Windows.Forms.Button
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents txLogSaveDay As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txFolderExistTime As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cbPopupNotify As System.Windows.Forms.CheckBox

End Class
