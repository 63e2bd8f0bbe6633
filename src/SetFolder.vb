' Dialog for adding or changing one watched folder together with its notification message. Before
' showing it, the caller sets FormType (1 add, 2 change); for a change it also sets FolderPath,
' Message and SelectIndex. After a DialogResult of OK, the caller reads FolderPath and Message
' back. The Load handler fills the text boxes according to the mode, and the browse button fills
' the path through a folder picker. The OK handler checks the input against the folder list on the
' setup screen before closing.
Imports System.IO

Public Class SetFolder
#Region "定数定義"
    Private Shared ReadOnly FORM_TITLE_ADD As String = "監視フォルダの追加"
    Private Shared ReadOnly FORM_TITLE_UPDATE As String = "監視フォルダの変更"

#End Region

#Region "変数定義"

    ''' <summary>
    ''' 1 opens the form in add mode and 2 in change mode; any other value leaves the text boxes as
    ''' designed and the title unchanged.
    ''' </summary>
    Private valueFormType As Integer

    Private valueFolderPath As String
    Private valueMessage As String
    ''' <summary>
    ''' Row of the setup folder list being edited in change mode, so the duplicate check can accept
    ''' the folder's own entry. The constructor does not set it, so it starts at 0.
    ''' </summary>
    Private valueSelectIndex As Integer
#End Region

#Region "プロパティ"
    Public Property FormType() As Integer
        Get
            Return valueFormType
        End Get
        Set(ByVal Value As Integer)
            valueFormType = Value
        End Set
    End Property

    Public Property FolderPath() As String
        Get
            Return valueFolderPath
        End Get
        Set(ByVal Value As String)
            valueFolderPath = Value
        End Set
    End Property

    Public Property Message() As String
        Get
            Return valueMessage
        End Get
        Set(ByVal Value As String)
            valueMessage = Value
        End Set
    End Property

    Public Property SelectIndex() As Integer
        Get
            Return valueSelectIndex
        End Get
        Set(ByVal Value As Integer)
            valueSelectIndex = Value
        End Set
    End Property
#End Region

#Region "コンストラクタ"
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.valueFormType = 0
        Me.valueFolderPath = ""
        Me.valueMessage = ""

    End Sub
#End Region

#Region "メソッド"

    '------------------------------------------------------------------------------
    '　機能：フォルダ取得
    '　引数：rootPath　:　表示先指定
    '------------------------------------------------------------------------------
    Private Sub SetFolderBrowser(ByVal rootPath As String, ByRef textObj As TextBox)

        'ファイルダイアログの生成
        Dim dlgResult As DialogResult
        ' The dialog is disposed in the Finally even when ShowDialog throws.
        Dim fbd As FolderBrowserDialog = New FolderBrowserDialog()

        fbd.Description = "フォルダを指定してください。"

        Try
            'ルートフォルタの指定
            'ダイアログに表示するルートフォルダを
            'デスクトップにする
            If String.IsNullOrEmpty(rootPath) Then
                ' An empty start path opens the dialog at the desktop; otherwise the given path is
                ' preselected.
                fbd.RootFolder = Environment.SpecialFolder.Desktop
            Else
                fbd.SelectedPath = rootPath
            End If

            '「新しいフォルダを作成する」ボタンの表示
            'ボタンを表示する
            fbd.ShowNewFolderButton = True

            'ダイアログを表示する
            dlgResult = fbd.ShowDialog()
            ' Cancel leaves the text box unchanged.
            If dlgResult.Equals(DialogResult.OK) Then
                'OKボタンが押された時
                textObj.Text = fbd.SelectedPath
            End If

        Catch ex As Exception
            Throw ex
        Finally
            fbd.Dispose()
        End Try
    End Sub

    '------------------------------------------------------------------------------
    '　機能：ロード時処理
    '　引数：なし
    '　戻値：なし
    '------------------------------------------------------------------------------
    Private Sub SetFolder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Add mode starts with an empty path and SetupFile.DefaultMessage. Change mode shows
            ' the values the caller stored in the properties.
            If FormType = 1 Then
                Me.Text = FORM_TITLE_ADD
                txFolderPath.Text = ""
                txMessage.Text = SetupFile.DefaultMessage
            ElseIf FormType = 2 Then
                Me.Text = FORM_TITLE_UPDATE
                txFolderPath.Text = FolderPath
                txMessage.Text = Message
            End If
        Catch ex As Exception
            'エラーログ出力
            GetSystemError("SetFolder_Load", ex)
            Return
        End Try
    End Sub

    '------------------------------------------------------------------------------
    '　機能：OKボタン押下処理
    '　引数：sender - イベントソース
    '　　　：e      - イベントデータ
    '　戻値：なし
    '------------------------------------------------------------------------------
    Private Sub btOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOk.Click
        Try
            'OKボタン押下のtrace出力
            JobLog.GetInstance.WriteTraceLog("", "", "ＯＫボタンが押下されました。", "(btOk_Click)")

            ' The properties are overwritten before the checks run, so after a rejected OK they
            ' already hold the unchecked text while the form stays open.
            FolderPath = txFolderPath.Text
            Message = txMessage.Text

            If String.IsNullOrEmpty(FolderPath) Then
                Common.GetMessage("Wmsg_0004", "監視フォルダ")
                Return
            End If

            ' An empty path and a path that does not exist both report Wmsg_0004 for the folder
            ' and keep the form open.
            If Directory.Exists(FolderPath) = False Then
                Common.GetMessage("Wmsg_0004", "監視フォルダ")
                Return
            End If

            ' String.Compare here is case-sensitive, so paths that differ only in case pass. In
            ' add mode any match is rejected; in change mode a match is accepted only at
            ' SelectIndex. For example, editing row 2 and keeping its own path passes, while
            ' entering row 0's path gives Wmsg_0005.
            For i As Integer = 0 To SetUp.ViewSetUpDisp.lvwFolderList.Items.Count - 1
                If String.Compare(FolderPath, SetUp.ViewSetUpDisp.lvwFolderList.Items(i).Text) = 0 Then
                    If FormType = 1 OrElse SelectIndex <> i Then
                        Common.GetMessage("Wmsg_0005", "監視フォルダ")
                        Return
                    End If
                End If
            Next

            If String.IsNullOrEmpty(Message) Then
                Common.GetMessage("Wmsg_0004", "通知メッセージ")
                Return
            End If

            ' The limit is the text box's own MaxLength, so that designer setting decides how long
            ' a message may be.
            If Message.Length > txMessage.MaxLength Then
                Common.GetMessage("Wmsg_0004", "通知メッセージ")
                Return
            End If

            ' Setting DialogResult to OK before Close tells the caller to read FolderPath and
            ' Message.
            Me.DialogResult = DialogResult.OK
            Me.Close()

        Catch ex As Exception
            'エラーログ出力
            GetSystemError("btOk_Click", ex)
            Return
        End Try
    End Sub

    '------------------------------------------------------------------------------
    '　機能：キャンセルボタン押下処理
    '　引数：sender - イベントソース
    '　　　：e      - イベントデータ
    '　戻値：なし
    '------------------------------------------------------------------------------
    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click
        Try
            'キャンセルボタン押下のtrace出力
            JobLog.GetInstance.WriteTraceLog("", "", "キャンセルボタンが押下されました。", "(btCancel_Click)")

            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            ' Exceptions here are dropped without logging or a message, unlike in the OK handler.
            Return
        End Try
    End Sub

    '------------------------------------------------------------------------------
    '　機能：参照ボタン押下処理
    '　引数：sender - イベントソース
    '　　　：e      - イベントデータ
    '　戻値：なし
    '------------------------------------------------------------------------------
    Private Sub btFolderPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFolderPath.Click
        'フォルダ選択ダイアログ表示
        Try
            ' The current text serves both as the start folder and as the target for the chosen
            ' path.
            Call SetFolderBrowser(txFolderPath.Text, txFolderPath)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    '------------------------------------------------------------------------------
    '　機能：Systemエラーログ出力、ユーザーズ通知
    '　引数：method　: method名
    '　　　：ex　    : Exception
    '　戻値：なし
    '------------------------------------------------------------------------------
    Private Sub GetSystemError(ByVal method As String, ByVal ex As System.Exception)
        ' Failures while logging or showing the message are swallowed, so an error report never
        ' throws out of a UI event.
        Try
            Dim logMessage As String
            ' The log text comes from code 9999, with the method name and exception message as
            ' detail; the same detail goes into Emsg_9999.
            logMessage = Common.GetLogMessage("9999")
            JobLog.GetInstance.WriteErrorLog("", "9999", logMessage, "(" & method & ")" & ex.Message)
            Common.GetMessage("Emsg_9999", "(" & method & ")" & ex.Message)

        Catch exp As Exception
            Return
        End Try
    End Sub
#End Region

End Class
