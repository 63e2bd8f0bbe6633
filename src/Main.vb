' Runs a single-instance tray application that polls configured folders on a timer and reports
' files newly stored in them. Main uses a named mutex to refuse a second instance, then runs the
' hidden form. Main_Load sets up the settings and logs, then runs a first scan that only records
' files already present as notified. Each later timer tick starts a worker thread that runs
' ObservationFolder, which stops the timer and passes each folder through GetNotifyFile,
' IsNotifyFile and Notify. At the end of the scan, flgStopObserve decides whether polling
' restarts, stops or the form closes. Found files gather in htNotify for a blinking icon and
' balloon summary, htNotifiedFile remembers handled paths, and UI work from the worker goes
' through Invoke.
Imports System
Imports System.IO
Imports System.Threading
Imports System.Resources
Imports System.Windows.Forms


''' <summary>
''' Hidden form that owns the tray icon, the two timers and the tray menu; the Shared flags below
''' are read and written by both the UI thread and the scan thread.
''' </summary>
Public Class Main

    ''' <summary>
    ''' Kept in a Shared field so the named mutex stays referenced while Application.Run is active.
    ''' </summary>
    Private Shared _mutex As Threading.Mutex
    ''' <summary>
    ''' Created in Initialize, and replaced by a new SetupFile at the start of every
    ''' ObservationFolder. Folder entries, the folder count and the notify message text are read
    ''' through this instance, while many other settings are read as Shared members of SetupFile.
    ''' </summary>
    Private setFile As SetupFile
    ''' <summary>
    ''' Blink phase for IconTimer_Tick. At 0 the steady icon is shown next and the value becomes 1;
    ''' at 1 the alternate icon is shown and the value returns to 0.
    ''' </summary>
    Private Shared blinkIcon As Integer             'ｱｲｺﾝ切り替え2008/08/06
    ''' <summary>
    ''' Paths already handled, each mapped to True. A path enters on the first scan or after Notify
    ''' and is skipped by IsNotifyFile while present. DeleteNotified drops it once the file no
    ''' longer exists, so a file stored again under the same path is reported again.
    ''' </summary>
    Private htNotifiedFile As New Hashtable()       '通知済みファイルリスト
    ''' <summary>
    ''' True only for the scan run from Main_Load. Files found then are recorded as notified with no
    ''' balloon, log entry or external program. Cleared when that scan completes without an
    ''' exception.
    ''' </summary>
    Private Shared flgFirstObserve As Boolean       '初回監視フラグ
    ''' <summary>
    ''' Scan control value shared by the UI and scan threads. 0 means run normally; 1 is set by the
    ''' stop menu and the options dialog; 2 by exit and Windows shutdown; 3 by ObservationFolder
    ''' after a failed folder. Any nonzero value ends a running scan before its next folder, and
    ''' StartTimer re-enables polling only at 0.
    ''' </summary>
    Private Shared flgStopObserve As Integer        '監視停止フラグ
    ''' <summary>
    ''' True from SetCreateBalloon until the balloon is acknowledged or monitoring is stopped. While
    ''' it stays True, ObservationFolder keeps htNotify, so files from later scans join the same
    ''' summary and the notification sound is not played again.
    ''' </summary>
    Private flgBalloonView As Boolean = False       '通知メッセージ表示中フラグ 2008/8/01
    ''' <summary>
    ''' Pending summary: each folder path maps to an ArrayList of the file paths found there. Notify
    ''' fills it, reflectionHashtable prunes it and createBalloonText renders it.
    ''' </summary>
    Private htNotify As New Hashtable()
    ''' <summary>
    ''' True while ObservationFolder runs. ISNClose_Click closes at once only when it is False, and
    ''' the balloon click and close handlers act only when it is False.
    ''' </summary>
    Private Shared flgObserveStatus As Boolean = False
    ''' <summary>
    ''' Kind of the last balloon: 2 after an error or warning, 1 otherwise. It chooses which icon
    ''' pair IconTimer_Tick alternates and which steady icon returns on acknowledgement.
    ''' </summary>
    Private Shared iIconKind As Integer = 0

    ''' <summary>
    ''' 処理のエントリーポイント
    ''' </summary>
    ''' <remarks>
    ''' 処理のエントリーポイント
    ''' </remarks>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    <STAThread()> _
    Public Shared Sub Main()

        ' WaitOne with a zero timeout returns at once. False means another process already owns a
        ' mutex of this name, so this instance shows a message and ends without creating the form.
        Try
            ' 多重起動を検出
            _mutex = New Threading.Mutex(False, "CyraRen")
            ' アプリケーション起動
            If _mutex.WaitOne(0, False) = False Then
                Common.GetMessage("Emsg_0001", "")              'もう既に起動されています。
                Application.Exit()                              '終了
            Else
                Application.Run(New Main())                     '起動
            End If

        Catch ex As Exception
            ' An exception while creating the mutex or while the form runs shows a message and
            ' ends the application.
            Common.GetMessage("Emsg_9999", ex.Message)
            Application.Exit()

        End Try

    End Sub

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' 初期処理
    ''' </summary>
    ''' <returns>True：成功、False：失敗</returns>
    ''' <remarks>
    ''' 初期処理
    ''' </remarks>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Private Function Initialize() As Boolean

        ' Returns False after any step that has already shown its own message: config creation,
        ' config read, log setup or a cancelled settings dialog. Main_Load then posts FormClose.
        ' Exceptions are rethrown to Main_Load, which shows a system error and also closes.
        Dim flgInit As Boolean = False
        Dim res As DialogResult

        Try
            ' 設定ファイルクラス生成
            setFile = New SetupFile()
            ' アプリケーション格納フォルダ作成
            If Directory.Exists(Common.GetMyDocPath()) = False Then
                Directory.CreateDirectory(Common.GetMyDocPath())
            End If

            ' 設定ファイルの存在確認
            If Not File.Exists(setFile.ConfigFilePath) Then
                ' 設定ファイル作成
                If Not setFile.CreateConfigFile() Then
                    Return False
                End If
            End If

            ' 「CyraRen.ini」より基本フォルダ（ルート）情報を取得
            If Not setFile.ReadConfigFile() Then
                Return False
            End If

            ' Log初期処理
            If Not InitLogFile() Then
                Return False
            End If

            With setFile
                ' Repeats until ChkInputValue accepts the settings. OK reloads the file and checks
                ' again, Cancel ends startup with False, and any other dialog result shows the
                ' dialog again. The tray menu is disabled while the modal dialog is open so no
                ' menu action runs meanwhile.
                Do

                    ''設定確認 Start 2008/08/12
                    If Not .ChkInputValue() Then
                        ContextMainMenu.Enabled = False
                        res = SetUp.ViewSetUpDisp.ShowDialog()

                        If res.Equals(System.Windows.Forms.DialogResult.OK) Then
                            .ReadConfigFile()                   '設定存在時情報を再取得
                            Common.GetMessage("Imsg_0001", "")          '基本フォルダに設定されいる値を置き換える  2008/7/01
                        ElseIf res.Equals(System.Windows.Forms.DialogResult.Cancel) Then
                            Common.GetMessage("Wmsg_0006", "") 'フォルダパスに指定されたフォルダがないため設定できません。
                            Return False
                        End If
                        ContextMainMenu.Enabled = True
                    Else
                        flgInit = True
                    End If
                    ''設定確認 End
                Loop Until flgInit = True
            End With

        Catch ex As Exception
            Throw ex

        End Try

        Return True

    End Function

    ''' <summary>
    ''' 格納通知ログファイル・トレースログファイルの初期処理
    ''' </summary>
    ''' <returns>True：成功、False：失敗</returns>
    ''' <remarks>
    ''' 格納通知ログファイル・トレースログファイルの初期処理
    ''' </remarks>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Private Function InitLogFile() As Boolean

        ' Sets up the trace log first, then the notification log in the same folder. For each
        ' CreateLog, 0 is success, -3 gets the message naming the file held in ErrorFile or
        ' NotifyErrorFile, and any other value gets a generic message. The first failure returns
        ' False and the remaining log is not attempted.
        Dim iRet As Integer = 0
        Dim logFolderPath As String

        Try
            'ログ集約管理フォルダの取得
            logFolderPath = Common.GetMyDocPath() & Constant.LOG_FOLDER
            ' No log exists yet at this point, so failures here are reported through
            ' Common.GetMessage rather than ErrorProcess, which writes to the log.
            If Not Common.ChkFolderPath(logFolderPath, "L") Then
                Common.GetMessage("Emsg_0007", "")                              'フォルダ格納先（ログフォルダ）にアクセスできません。存在するフォルダを設定してください。
                Return False
            End If
            SetupFile.LogFolderPath = logFolderPath

            'トレースログファイル作成
            iRet = JobLog.GetInstance().CreateLog(logFolderPath, SetupFile.LogSaveDay, SetupFile.LogLevel)
            If (iRet <> 0) Then
                If (iRet = -3) Then
                    Common.GetMessage("Emsg_0008", JobLog.GetInstance.ErrorFile)         '次のファイルにアクセスできません。他のプロセスが使用している可能性があるためお手数ですが一旦ファイル格納通知ツールを終了してください。'ファイルパス
                    Return False
                Else
                    Common.GetMessage("Emsg_0006", "")                          'ログファイルが作成できません。管理者に問い合わせてください。
                    Return False
                End If
            End If

            '格納通知ログファイル作成
            iRet = NotifyLog.GetInstance().CreateLog(logFolderPath, SetupFile.LogSaveDay)
            If (iRet <> 0) Then
                If (iRet = -3) Then
                    Common.GetMessage("Emsg_0008", NotifyLog.GetInstance.NotifyErrorFile) '次のファイルにアクセスできません。他のプロセスが使用している可能性があるためお手数ですが一旦ファイル格納通知ツールを終了してください。'ファイルパス
                    Return False
                Else
                    Common.GetMessage("Emsg_0005", "")                          '格納通知ログファイルが作成できません。管理者に問い合わせてください。
                    Return False
                End If
            End If

        Catch ex As Exception
            Throw ex

        End Try

        Return True

    End Function

    ''' <summary>
    ''' 監視処理
    ''' </summary>
    ''' <remarks>
    ''' 監視処理
    ''' </remarks>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Private Sub ObservationFolder()

        ' Runs on a worker thread started by TimerFolderPolling_Tick, and once on the UI thread
        ' from Main_Load. StopTimer comes first so no further tick fires while this scan runs; the
        ' end of the method decides whether polling resumes.
        Dim folderCount As Integer
        Dim observeFolder As FolderInfo
        ' Every scan starts from a new SetupFile instance, and the folder entries below are read
        ' from it.
        setFile = New SetupFile()

        Try
            StopTimer()
            flgObserveStatus = True

            ' While an earlier balloon is still unacknowledged its entries are kept, so this scan
            ' adds to the same summary.
            If flgBalloonView = False Then
                htNotify.Clear()
            End If

            JobLog.GetInstance().WriteTraceLog("", "", "フォルダ監視処理開始", "(ObservationFolder)")

            ' Example: with MaxFolderCount 5 the loop tries indexes 0 to 4. The stop flag is
            ' checked before each folder, so a stop or exit from the UI ends the scan between
            ' folders, never in the middle of one.
            folderCount = CInt(SetupFile.MaxFolderCount)

            For index As Integer = 0 To folderCount - 1
                ' フォルダ監視停止判定処理
                If flgStopObserve > 0 Then
                    JobLog.GetInstance().WriteTraceLog("", "", "フォルダ監視処理を中断します。：" & flgStopObserve.ToString(), "(ObservationFolder)")
                    Exit For
                End If

                ' チェック対象が、フォルダの数を超えた場合
                If index > setFile.GetFolderCount Then
                    Exit For
                End If

                ' index番目のフォルダ情報を取得
                observeFolder = setFile.GetFolderInfo(index)

                ' ルートフォルダ、サブフォルダともにパスが設定しており、サブフォルダが有効になっている場合
                If String.IsNullOrEmpty(observeFolder.FolderFromPath) = False AndAlso _
                    String.Compare(observeFolder.FolderEnabled, "True", True) = 0 Then

                    JobLog.GetInstance().WriteTraceLog("", "", "監視フォルダの取得：" & observeFolder.FolderFromPath, "(ObservationFolder)")

                    ' 監視対象フォルダが存在する場合
                    If Directory.Exists(observeFolder.FolderFromPath) Then
                        ' ファイルチェック（通知ファイル判定）
                        If (GetNotifyFile(observeFolder) = False) Then
                            flgStopObserve = 3
                            Exit For
                        End If
                        ' 削除されたファイル（通知済みファイル）処理
                        If DeleteNotified() = False Then
                            flgStopObserve = 3
                            Exit For
                        End If
                        ' 存在しない場合
                    Else
                        ' ファイル存在チェック（エラー）
                        ErrorProcess("", "1001", Common.GetLogMessage("1001"), "")
                        flgStopObserve = 3
                        Exit For
                    End If
                End If
            Next

            JobLog.GetInstance().WriteTraceLog("", "", "フォルダ監視処理終了", "(ObservationFolder)")
            ' Cleared only on this normal path, so every scan after the first reports new files.
            flgFirstObserve = False
            flgObserveStatus = False
            ' Exit was asked for while this scan ran. ISNClose_Click skips FormClose in that case,
            ' so the form is closed from here.
            If (flgStopObserve = 2) Then
                FormClose()
            Else
                ' StartTimer runs on the UI thread and acts on flgStopObserve. At 0 it restarts
                ' polling with a freshly read interval, at 1 it stops blinking and shows the
                ' stopped icon, and at 3 it switches the menu checks to stopped.
                StartTimer()
            End If

        Catch ex As Exception
            ' On an unexpected exception the status flag is cleared and StartTimer is still
            ' called, so polling continues when flgStopObserve is 0; flgFirstObserve keeps its
            ' value.
            ErrorProcess("", "9999", Common.GetLogMessage("9999"), "(ObservationFolder)" & ex.Message & ex.StackTrace)
            flgObserveStatus = False
            StartTimer()
        End Try

    End Sub

    ''' <summary>
    ''' ファイルチェック（有効性チェック）
    ''' </summary>
    ''' <param name="fInfo">監視フォルダ情報</param>
    ''' <returns>True：成功、False：失敗</returns>
    ''' <remarks>
    ''' ファイルチェック（有効性チェック）
    ''' </remarks>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Private Function GetNotifyFile(ByVal fInfo As FolderInfo) As Boolean

        ' Walks the folder's files in the order returned by Common.GetSortedFileList, recording or
        ' notifying each eligible file. Then, if htNotify has any entry, it plays the sound and
        ' prepares or shows the summary balloon. Returns False when SetNotified or Notify fails or
        ' an exception occurs, which makes ObservationFolder stop monitoring.
        Try
            'ソート済みファイルリストを取得する
            Dim fileList As New ArrayList()
            Common.GetSortedFileList(fInfo.FolderFromPath, fileList)

            For Each filePath As String In fileList

                JobLog.GetInstance().WriteTraceLog("", "", "対象ファイルの取得：" & filePath, "(GetNotifyFile)")

                ' 通知対象ファイル判定　（存在チェック、ファイル設定チェック、通知済み判定)
                If IsNotifyFile(filePath) Then

                    '初回監視対象ファイル判定
                    If flgFirstObserve Then
                        ' 初回の場合
                        JobLog.GetInstance().WriteTraceLog("", "", "対象外ファイル(初回ファイル)：" & filePath, "(GetNotifyFile)")
                        ' 初回フォルダ監視時、存在している場合、通知済みファイルとする
                        ' 通知済みファイルリストに追加
                        If SetNotified(filePath) = False Then
                            Return False
                        End If
                    Else
                        ' 初回でない
                        JobLog.GetInstance().WriteTraceLog("", "", "格納通知ファイル：" & filePath, "(GetNotifyFile)")
                        ' 通知処理
                        If Notify(filePath, fInfo) = False Then
                            Return False
                        End If
                    End If
                Else
                    '対象外ファイルのログ出力
                    JobLog.GetInstance().WriteTraceLog("", "", "対象外ファイル：" & filePath, "(GetNotifyFile)")
                End If
            Next

            ' htNotify can hold entries from earlier scans while a balloon is unacknowledged, so
            ' this branch can run even when this folder added nothing.
            If htNotify.Count <> 0 Then
                '通知対象のファイルが存在するフォルダのハッシュテーブルから削除
                reflectionHashtable()

                Dim resnotify As Boolean
                ' Only the scan that starts a new summary plays the sound; while flgBalloonView is
                ' True, later additions are silent. A sound failure is reported through
                ' ErrorProcess but does not fail the scan.
                If flgBalloonView = False Then

                    ' 通知音再生
                    Dim sound As New SoundNotify
                    resnotify = sound.SoundedNotify
                    ' 戻り値（True/False）評価
                    If resnotify = False Then
                        ' False：外部ファイル再生エラー
                        ErrorProcess("", "2003", Common.GetLogMessage("2003", SetupFile.SendSoundFile), "")
                    End If
                    JobLog.GetInstance().WriteTraceLog("", "", "格納通知音再生終了", "(Notify)")
                End If

                Dim balloontiptext As String = ""

                ' With PopupNotify "True" the balloon pops up at once for 30000 ms. Otherwise it
                ' is only prepared and starts blinking, and MainIcon_MouseMove shows it when the
                ' pointer reaches the icon. Both branches pass the text through
                ' Common.replaceString with 250 and an ellipsis before it reaches the balloon.
                If String.Compare(SetupFile.PopupNotify.ToString(), "True", True) = 0 Then
                    createBalloonText(balloontiptext, htNotify.Count)
                    Common.replaceString(balloontiptext, 250, "・・・")
                    SetCreateBalloon("I", balloontiptext)
                    ShowBalloon(30000)
                Else
                    createBalloonText(balloontiptext, htNotify.Count)
                    Common.replaceString(balloontiptext, 250, "・・・")
                    SetCreateBalloon("I", balloontiptext)
                End If

                JobLog.GetInstance().WriteTraceLog("", "", "タスクトレイアイコン変更終了", "(Notify)")

            End If

        Catch ex As Exception
            ErrorProcess("", "9999", Common.GetLogMessage("9999"), "(ObservationFolder)" & ex.Message)
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' 通知対象ファイル判定　（存在チェック、ファイル設定チェック、通知済み判定)
    ''' </summary>
    ''' <param name="filePath">ファイルパス</param>
    ''' <returns>True：通知対象ファイル、False：通知対象外ファイル</returns>
    ''' <remarks>
    ''' 通知対象ファイル判定　（存在チェック、ファイル設定チェック、通知済み判定)
    ''' </remarks>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Private Function IsNotifyFile(ByVal filePath As String) As Boolean

        ' A file is eligible only if it has a configured type and is not in htNotifiedFile. An
        ' exception is reported and the file counts as not eligible.
        Try
            ' The type check runs before the notified lookup, so files of other types never enter
            ' htNotifiedFile.
            ' チェック結果：False（通知対象外ファイル）の場合
            If IsFileType(filePath) = False Then
                Return False
            End If

            ' 通知済み判定
            If IsNotified(filePath) Then
                ' True：通知済み（通知対象外ファイル）
                Return False
            End If

            ' チェック結果：True（通知対象ファイル）
            Return True

        Catch ex As Exception
            ErrorProcess(filePath, "9999", Common.GetLogMessage("9999"), "(IsNotifyFile)" & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' ファイルタイプ判定
    ''' </summary>
    ''' <param name="filePath">ファイルパス</param>
    ''' <returns>True：通知対象ファイル、False：通知対象外ファイル</returns>
    ''' <remarks>
    ''' ファイルタイプ判定
    ''' </remarks>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Private Function IsFileType(ByVal filePath As String) As Boolean

        ' Compares the file's extension, ignoring case, with each comma-separated entry of
        ' SetupFile.PollingFileType. "ALL" accepts any file, "PDF" accepts .pdf, "TIFF" accepts
        ' .tif or .tiff and "JPEG" accepts .jpg or .jpeg; unknown entries are ignored. Example:
        ' setting "PDF,JPEG" and file "scan.JPG": PDF does not match and the loop continues, JPEG
        ' matches, so the result is True. No matching entry, or a failed split, gives False.
        Try
            Dim ext As String
            ext = Path.GetExtension(filePath)
            Dim lineArray As String() = Nothing

            If Common.ReadLineSplit(SetupFile.PollingFileType, ",", lineArray) = False Then
                Return False 'システムエラー
            End If

            Dim flgType As Boolean = False

            ' 監視対象のファイル種類の設定がある場合
            For Each fileType As String In lineArray
                If String.Compare(fileType, "ALL", True) = 0 Then
                    flgType = True
                    Exit For
                ElseIf String.Compare(fileType, "PDF", True) = 0 Then
                    If String.Compare(ext, ".pdf", True) <> 0 Then
                        Continue For
                    End If
                    flgType = True
                    Exit For
                ElseIf String.Compare(fileType, "TIFF", True) = 0 Then
                    If Not (String.Compare(ext, ".tif", True) = 0 Or _
                            String.Compare(ext, ".tiff", True) = 0) Then
                        Continue For
                    End If
                    flgType = True
                    Exit For
                ElseIf String.Compare(fileType, "JPEG", True) = 0 Then
                    If String.Compare(ext, ".jpg", True) = 0 Or _
                       String.Compare(ext, ".jpeg", True) = 0 Then
                        flgType = True
                        Exit For
                    End If
                End If
            Next

            Return flgType

        Catch ex As Exception
            ErrorProcess(filePath, "9999", Common.GetLogMessage("9999"), "(IsFileType)" & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 通知済み判定
    ''' </summary>
    ''' <param name="filePath">ファイルパス</param>
    ''' <returns>True：通知済み、False：未通知</returns>
    ''' <remarks>
    ''' 通知済み判定
    ''' </remarks>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Private Function IsNotified(ByVal filePath As String) As Boolean

        ' Hashtable keys compare as exact strings, so the same file reached through a path written
        ' in different case counts as not yet notified.
        Try
            ' 通知ファイルリストにパスが存在するか判定する
            Return htNotifiedFile.ContainsKey(filePath)

        Catch ex As Exception
            ErrorProcess(filePath, "9999", Common.GetLogMessage("9999"), "(IsNotified)" & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 通知処理
    ''' </summary>
    ''' <param name="filePath">ファイルパス</param>
    ''' <param name="fInfo">監視フォルダ情報</param>
    ''' <returns>True：成功、False：失敗</returns>
    ''' <remarks>
    ''' 通知処理
    ''' </remarks>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Private Function Notify(ByVal filePath As String, ByVal fInfo As FolderInfo) As Boolean

        ' Order matters here. The external program runs first, then the file joins htNotify, the
        ' notification log is written and the log viewer is flagged. Only last is the path marked
        ' notified. A failure at any step returns False before that mark, and the caller then
        ' stops monitoring.
        Dim iRet As Integer = 0

        Try
            'ファイルサイズ判定（サイズが0だったらスキップする）
            If (Common.ChkFileSize(filePath) = False) Then
                Return True
            End If

            ''外部プログラム起動
            If Not String.IsNullOrEmpty(fInfo.FolderExecProgram) Then
                '外部プログラム起動処理
                Dim exec As New ExecProgram()
                iRet = exec.Execute(fInfo, filePath)
                ' Any nonzero result fails the whole notification and, through the caller, stops
                ' monitoring. -4 means the wait for the program timed out. -9 is a system error with
                ' detail in ExecErrorInfo. Anything else is reported as a launch failure.
                If (iRet <> 0) Then
                    If (iRet = -4) Then
                        ErrorProcess("", "1009", Common.GetLogMessage("1009", fInfo.FolderExecProgram), "")  '外部プログラムの起動でタイムアウトが発生しました「%S」
                    ElseIf (iRet = -9) Then
                        ErrorProcess(filePath, "9999", Common.GetLogMessage("9999"), exec.ExecErrorInfo)  'システムエラーが発生しました。管理者に問い合わせてください。
                    Else
                        ErrorProcess("", "1006", Common.GetLogMessage("1006", fInfo.FolderExecProgram), "")  '指定された外部プログラムが起動できません「%S」 管理者に問い合わせてください。
                    End If
                    Return False
                End If
                JobLog.GetInstance().WriteTraceLog("", "", "外部プログラム起動終了", "(Notify)")
            End If

            '外部プログラム指定無し、もしくは「通知登録スルー」がFalseの時に以下の処理を実施
            If (String.IsNullOrEmpty(fInfo.FolderExecProgram) _
                OrElse String.Compare(fInfo.FolderNotify, "False", True) <> 0) Then
                ' Files are grouped by their own directory, which is what createBalloonText counts
                ' as folders. Two files in one folder give one key holding a two-item list.
                Dim dirPath As String = Path.GetDirectoryName(filePath)
                If Not htNotify.ContainsKey(dirPath) Then
                    Dim fileList As New ArrayList()
                    fileList.Add(filePath)
                    htNotify.Add(dirPath, fileList)
                Else
                    Dim fileList As ArrayList = htNotify.Item(dirPath)
                    fileList.Add(filePath)
                End If
            End If

            'ログファイル書込み処理(格納通知ログ）
            iRet = NotifyLog.GetInstance().WriteLog(fInfo.FolderFromPath, System.IO.Path.GetFileName(filePath))
            If (iRet <> 0) Then
                ErrorProcess(filePath, "1007", Common.GetLogMessage("1007"), "")  '格納通知ログファイルに出力できません。管理者に問い合わせてください。
                Return False
            End If
            JobLog.GetInstance().WriteTraceLog("", "", "格納通知ログファイル書き込み終了", "(Notify)")

            'ログダイアログ表示中ならリフレッシュ
            RefreshLogDialog()

            ' 通知済みリストに追加
            If SetNotified(filePath) = False Then
                Return False
            End If
            JobLog.GetInstance().WriteTraceLog("", "", "通知済み登録終了", "(Notify)")

        Catch ex As Exception
            ErrorProcess(filePath, "9999", Common.GetLogMessage("9999"), "(Notify)" & ex.Message)
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' 通知済み登録
    ''' </summary>
    ''' <param name="filePath">ファイルパス</param>
    ''' <returns>True：成功、False：失敗</returns>
    ''' <remarks>
    ''' 通知済み登録
    ''' </remarks>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Private Function SetNotified(ByVal filePath As String) As Boolean

        ' Marking the same path twice is harmless: an existing key is overwritten with True, so
        ' Hashtable.Add never sees a duplicate.
        Try
            '通知ファイルリストにパスが存在する場合、Trueで更新する
            If htNotifiedFile.ContainsKey(filePath) Then
                htNotifiedFile(filePath) = True
            Else
                'ファイルリストにパスが存在しない場合、アイテムとしてファイルパスを追加する
                htNotifiedFile.Add(filePath, True)
            End If

        Catch ex As Exception
            ErrorProcess(filePath, "9999", Common.GetLogMessage("9999"), "(SetNotified)" & ex.Message)
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' 削除されたファイルリスト（通知ファイルリスト）処理
    ''' </summary>
    ''' <returns>True：成功、False：失敗</returns>
    ''' <remarks>
    ''' 削除されたファイルリスト（通知ファイルリスト）処理
    ''' </remarks>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Private Function DeleteNotified() As Boolean

        ' Runs after every scanned folder and checks every remembered path, not only that
        ' folder's. Paths are collected first and removed afterwards because a Hashtable cannot be
        ' changed while its Keys are being enumerated.
        Try
            Dim deleteList As New ArrayList()  '削除対象のファイルパスを格納するためのリスト
            Dim filePath As String

            ' ノードを検索する
            For Each filePath In htNotifiedFile.Keys
                If System.IO.File.Exists(filePath) = False Then
                    deleteList.Add(filePath)
                End If
            Next

            ' 通知済みリストから該当ファイルのエントリを削除する
            For Each Node As String In deleteList
                htNotifiedFile.Remove(Node)
            Next

        Catch ex As Exception
            ErrorProcess("", "9999", Common.GetLogMessage("9999"), "(DeleteNotified)" & ex.Message)
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' 通知対象のファイルが存在するフォルダのハッシュテーブルから削除
    ''' </summary>
    ''' <returns>True：成功、False：失敗</returns>
    ''' <remarks>
    ''' 通知対象のファイルが存在するフォルダのハッシュテーブルから削除
    ''' </remarks>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Private Function reflectionHashtable() As Boolean

        ' Removes vanished files from each pending list, then removes folders whose list became
        ' empty. The inner loop counts down so a removal does not shift items still to be checked.
        ' Emptied folders are removed after the outer loop for the same enumeration reason as in
        ' DeleteNotified. Errors go only to the error log, with no sound or balloon.
        Try
            Dim deleteList As New ArrayList()  '削除対象のフォルダパスを格納するためのリスト
            Dim folderPath As String

            ' フォルダパスを検索する
            For Each folderPath In htNotify.Keys
                Dim al As ArrayList = htNotify.Item(folderPath)
                For idx As Integer = al.Count - 1 To 0 Step -1
                    Dim filePath As String = al(idx)
                    If System.IO.File.Exists(filePath) = False Then
                        al.Remove(filePath)
                    End If
                Next
                If al.Count <= 0 Then
                    deleteList.Add(folderPath)
                End If
            Next
            ' フォルダパスから該当フォルダのエントリを削除する
            For Each Node As String In deleteList
                htNotify.Remove(Node)                   'Notifyフォルダにて削除されていないファイルがある場合
            Next

        Catch ex As Exception
            Dim msg As String = Common.GetLogMessage("9999")
            JobLog.GetInstance().WriteErrorLog("", "9999", msg, "(reflectionHashtable)" & ex.Message)
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Builds the summary from htNotify. One folder gives its message from Common.GetNotifyMessage,
    ''' the period, the count and its file names. Several folders give the folder count, period and
    ''' count, then each folder followed by its files. A count of 0 gives the default message. A
    ''' colon is inserted after two characters of each time from Common.GetMinTimeMaxTime, so "0930"
    ''' shows as "09:30".
    ''' </summary>
    Private Function createBalloonText(ByRef balloontiptext As String, ByVal notifyFolderCnt As Integer) As Boolean
        Try
            balloontiptext = ""

            Dim strStartTime As String = ""
            Dim strEndTime As String = ""
            Common.GetMinTimeMaxTime(htNotify, strStartTime, strEndTime)
            If notifyFolderCnt = 1 Then
                For Each folderPath As String In htNotify.Keys
                    balloontiptext &= Common.GetNotifyMessage(setFile, folderPath) & System.Environment.NewLine
                    balloontiptext &= "期間：" & strStartTime.Insert(2, ":") & "～" & strEndTime.Insert(2, ":") & System.Environment.NewLine
                    balloontiptext &= "件数：" & Common.getNotifyNum(htNotify) & "件" & System.Environment.NewLine
                    balloontiptext &= System.Environment.NewLine
                    Dim al As ArrayList = htNotify.Item(folderPath)
                    For Each filePath As String In al
                        ' Dir yields the file name without its folder, keeping the balloon lines
                        ' short.
                        balloontiptext &= Dir(filePath, FileAttribute.Normal) & System.Environment.NewLine
                    Next
                Next
            Else
                If notifyFolderCnt = 0 Then
                    balloontiptext &= SetupFile.DefaultMessage & System.Environment.NewLine
                    balloontiptext &= "期間：" & System.Environment.NewLine
                    balloontiptext &= "件数：" & "0件" & System.Environment.NewLine
                Else
                    balloontiptext &= htNotify.Count.ToString() & "個のフォルダにファイルが格納されました。" & System.Environment.NewLine
                    balloontiptext &= "期間：" & strStartTime.Insert(2, ":") & "～" & strEndTime.Insert(2, ":") & System.Environment.NewLine
                    balloontiptext &= "件数：" & Common.getNotifyNum(htNotify) & "件" & System.Environment.NewLine
                    For Each folderPath As String In htNotify.Keys
                        Dim al As ArrayList = htNotify.Item(folderPath)
                        balloontiptext &= System.Environment.NewLine
                        balloontiptext &= folderPath & System.Environment.NewLine
                        For Each filePath As String In al
                            balloontiptext &= Dir(filePath, FileAttribute.Normal) & System.Environment.NewLine
                        Next
                    Next
                End If
            End If
            Return True
        Catch ex As Exception
            Dim errMsg As String = Common.GetLogMessage("9999")
            JobLog.GetInstance().WriteErrorLog("", "9999", errMsg, "(createBalloonText)" & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' エラー処理
    ''' </summary>
    ''' <param name="fileName">処理中のファイル名</param>
    ''' <param name="errCode">エラーコード</param>
    ''' <param name="errMsg">エラーメッセージ</param>
    ''' <param name="subMsg">エラーメッセージ</param>
    ''' <returns>True：成功、False：失敗</returns>
    ''' <remarks>
    ''' エラー処理
    ''' </remarks>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Private Function ErrorProcess(ByVal fileName As String, ByVal errCode As String, _
                                  ByVal errMsg As String, ByVal subMsg As String) As Boolean
        ' Common error path for the monitoring code. It writes the error log, plays the error
        ' sound (a sound failure is logged under 2003) and sets an error balloon whose text is the
        ' code and the message. SetCreateBalloon sets icon kind 2 and starts blinking; the balloon
        ' pops up for 3000 ms only when PopupNotify is "True". Returns False only when this
        ' handling itself throws.
        Try
            'エラーログファイル書込み
            JobLog.GetInstance().WriteErrorLog(fileName, errCode, errMsg, subMsg)

            'エラー音再生
            Dim resnotify As Boolean
            Dim sound As New SoundNotify
            resnotify = sound.SoundedError
            ' 戻り値（True/False）評価
            If resnotify = False Then
                ' False：外部ファイル再生エラー
                JobLog.GetInstance().WriteErrorLog(fileName, "2003", Common.GetLogMessage("2003", SetupFile.ErrorSoundFile), "")
            End If

            Dim msg As String = errCode & "：" & errMsg 'メッセージ処理
            SetCreateBalloon("E", msg) 'バルーンツールチップの表示設定をする
            If (String.Compare(SetupFile.PopupNotify.ToString(), "True", True) = 0) Then
                ShowBalloon(3000)
            End If

        Catch ex As Exception
            Dim msg As String = Common.GetLogMessage("9999")
            JobLog.GetInstance().WriteErrorLog("", "9999", msg, "(ErrorProcess)" & ex.Message)
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' メインフォームロードイベント
    ''' </summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント情報</param>
    ''' <remarks>
    ''' メインフォームロードイベント
    ''' </remarks>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Private Sub Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The form stays hidden, so only the tray icon is visible.
        Me.Visible = False
        Try
            '初期設定処理
            If Initialize() = False Then
                ' The close is posted, so it runs once Application.Run pumps the form's message loop.
                Me.BeginInvoke(New FormCloseDelegate(AddressOf FormClose))
                Exit Sub
            End If

            '監視処理開始
            JobLog.GetInstance().WriteTraceLog("", "", "ファイル格納通知ツールが起動しました。", "(Main_Load)")

            ''監視停止フラグの初期化
            flgStopObserve = 0
            ' The stop flag is reset and first-scan mode set before the first scan runs. That scan
            ' runs synchronously here on the UI thread, and its closing StartTimer call begins
            ' periodic polling.
            flgFirstObserve = True

            ''フォルダ監視処理
            ObservationFolder()

        Catch ex As Exception
            Common.GetMessage("Emsg_9999", ex.Message)          'システムエラーが発生しました。「%S」管理者に問い合わせてください。
            Me.BeginInvoke(New FormCloseDelegate(AddressOf FormClose))
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' タスクトレイメニュー「監視開始」
    ''' </summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント情報</param>
    ''' <remarks>
    ''' タスクトレイメニュー「監視開始」
    ''' </remarks>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Private Sub CnISNStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CnISNStart.Click
        ' Acts when the settings dialog is closed or Start is not yet checked; Or evaluates both
        ' sides. Nothing is restarted if the timer is already enabled. Otherwise the interval is
        ' reread, the stop flag cleared and the running icon shown.
        Try
            '環境設定画面が表示されている場合は実行しない 2007/8/06
            If SetUp.isSetUpClosed Or CnISNStart.Checked = False Then
                CnISNStart.Checked = True
                CnISNStop.Checked = False

                ' Timer動作がもう既に起動されている状態の場合、メッセージ処理は出さないようにする　2008/6/16
                If TimerFolderPolling.Enabled.Equals(False) Then
                    ''トレースログ出力
                    JobLog.GetInstance().WriteTraceLog("", "", "監視フォルダの監視を開始します。", "(CnISNStart_Click)")

                    TimerFolderPolling.Interval = Common.AcquireFolderInterval()
                    TimerFolderPolling.Enabled = True ''TimerFolderPollingをEnableプロパティをTrueにします
                    flgStopObserve = 0 ''監視フラグフラグ変更

                    MainIcon.Icon = My.Resources.Resources.MFP_Icon1
                    MainIcon.Visible = True

                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' タスクトレイメニュー「監視停止」
    ''' </summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント情報</param>
    ''' <remarks>
    ''' タスクトレイメニュー「監視停止」
    ''' </remarks>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Private Sub CnISNStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CnISNStop.Click
        ' Disabling the timer stops new ticks. Flag 1 makes a scan already running stop before its
        ' next folder, after which StartTimer stops the blinking and keeps the stopped icon.
        Try
            '環境設定画面が表示されている場合は実行しない 2008/08/06
            If SetUp.isSetUpClosed Or CnISNStop.Checked = False Then
                CnISNStart.Checked = False
                CnISNStop.Checked = True
                ''トレースログ出力　
                JobLog.GetInstance().WriteTraceLog("", "", "監視フォルダの監視を停止します。", "(CnISNStop_Click)")
                TimerFolderPolling.Enabled = False ''TimerFolderPollingをEnableプロパティをFalseにします
                flgStopObserve = 1 ''監視フラグフラグ変更

                MainIcon.Icon = My.Resources.Resources.MFP_Icon2
                MainIcon.Visible = True
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' タスクトレイメニュー「格納通知ログ表示」
    ''' </summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント情報</param>
    ''' <remarks>
    ''' タスクトレイメニュー「格納通知ログ表示」
    ''' </remarks>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Private Sub CnShowLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CnShowLog.Click

        ' With no viewer open, it is shown modally and the tray menu stays disabled until it
        ' closes.
        Try
            'ログダイアログ表示じゃない時
            If LogViewer.isLogViewerClosed Then
                'トレースログ出力
                JobLog.GetInstance().WriteTraceLog("", "", "格納通知ログ表示画面を表示します。", "(CnShowLog_Click)")

                ContextMainMenu.Enabled = False  'トレイアイコン禁止
                LogViewer.ViewLogViewerDisp.ShowDialog()
                ContextMainMenu.Enabled = True
                'ログファイル出力
                JobLog.GetInstance().WriteTraceLog("", "", "格納通知ログ表示画面を閉じます。", "(CnShowLog_Click)")
            Else
                ' When LogViewer.isLogViewerClosed is False, the existing viewer is brought forward
                ' and its list reloaded instead of opening another.
                LogViewer.ViewLogViewerDisp.Activate()
                ' ログ一覧表示
                LogViewer.ShowLogList()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' タスクトレイメニュー「オプション」
    ''' </summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント情報</param>
    ''' <remarks>
    ''' タスクトレイメニュー「オプション」
    ''' </remarks>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Private Sub CnOption_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CnOption.Click

        ''フォルダ監視停止
        TimerFolderPolling.Enabled = False ''TimerFolderPollingをEnableプロパティをFalseにします
        ' Flag 1 also ends a scan already running at its next folder. Clearing flgBalloonView
        ' drops the pending summary, so the next scan starts empty, and its blinking stops.
        flgStopObserve = 1 ''監視フラグフラグ変更

        MainIcon.Icon = My.Resources.Resources.MFP_Icon2
        IconTimer.Enabled = False
        flgBalloonView = False
        MainIcon.Visible = True

        Try
            ''二重起動判定
            If SetUp.isSetUpClosed Then
                'トレースログ出力
                JobLog.GetInstance().WriteTraceLog("", "", "環境設定画面を表示します。", "(CnOption_Click)")
                ContextMainMenu.Enabled = False

                Dim res As DialogResult
                res = SetUp.ViewSetUpDisp.ShowDialog()
                ' After OK the settings are reloaded through RetryReadConfigFile on the instance
                ' currently in setFile.
                If res.Equals(System.Windows.Forms.DialogResult.OK) Then
                    setFile.RetryReadConfigFile()
                    Common.GetMessage("Imsg_0001", "")
                End If

                'ログファイル出力

                JobLog.GetInstance().WriteTraceLog("", "", "環境設定画面を閉じます。", "(CnOption_Click)")

                ' 監視開始状態の場合、監視を再開する
                If CnISNStart.Checked = True Then
                    MainIcon.Icon = My.Resources.Resources.MFP_Icon1
                    MainIcon.Visible = True
                    TimerFolderPolling.Interval = Common.AcquireFolderInterval()
                    TimerFolderPolling.Enabled = True ''TimerFolderPollingをEnableプロパティをTrueにします
                    flgStopObserve = 0 ''監視フラグフラグ変更

                End If
                ContextMainMenu.Enabled = True
            Else
                SetUp.ViewSetUpDisp.Activate()
            End If
        Catch ex As Exception
            ' Unlike the other menu handlers, an exception here shows a message and ends the
            ' application.
            Common.GetMessage("Emsg_9999", ex.Message)          'システムエラーが発生しました。「%S」管理者に問い合わせてください。
            Application.Exit()
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' タスクトレイメニュー「Version」
    ''' </summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント情報</param>
    ''' <remarks>
    ''' タスクトレイメニュー「Version」
    ''' </remarks>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Private Sub CnVersion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CnVersion.Click

        ' Shows the version dialog modally with the tray menu disabled, or brings it forward when
        ' it is already open.
        Try ''二重起動判定
            If Version.isVersionClosed Then
                ''トレースログ出力
                JobLog.GetInstance().WriteTraceLog("", "", "バージョン情報画面を表示します。", "(CnShowLog_Click)")

                ContextMainMenu.Enabled = False  'トレイアイコン禁止
                Version.ViewVersionDisp.ShowDialog()
                ContextMainMenu.Enabled = True ''ログファイル出力 
                JobLog.GetInstance().WriteTraceLog("", "", "バージョン情報画面を表示します。", "(CnShowLog_Click)")
            Else
                Version.ViewVersionDisp.Activate()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' タスクトレイメニュー「終了」
    ''' </summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント情報</param>
    ''' <remarks>
    ''' タスクトレイメニュー「終了」
    ''' </remarks>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Private Sub ISNClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CnISNClose.Click
        ' Only a Yes answer closes. Flag 2 is set before flgObserveStatus is checked, so a scan
        ' running at that moment sees it before its next folder and calls FormClose itself at its
        ' end.
        Try
            Dim res As DialogResult
            res = Common.GetMessage("Amsg_0001", "")         'アプリケーション終了時「ファイル格納通知ツールを終了しますか？」メッセージダイヤログを表示して
            If res.Equals(System.Windows.Forms.DialogResult.Yes) Then
                ' 監視停止のフラグは「２」を挿入する
                flgStopObserve = 2

                'ログ出力
                JobLog.GetInstance().WriteTraceLog("", "", "ファイル格納通知ツールを終了します。", "(ISNClose_Click)")

                '監視処理を行っていない場合、アプリケーション終了
                If flgObserveStatus = False Then
                    FormClose()
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub Main_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try
            ' Every listed reason, including those with empty cases, logs the exit and calls
            ' Application.Exit. Any other reason, such as ApplicationExitCall raised by
            ' Application.Exit itself, leaves without logging, so the exit path does not run
            ' twice.
            Select Case e.CloseReason
                Case CloseReason.FormOwnerClosing

                Case CloseReason.MdiFormClosing

                Case CloseReason.TaskManagerClosing

                Case CloseReason.UserClosing                '[Alt]+[F4]/[閉じるボタン]
                    'ユーザーが、Windows ボタンでフォームを閉じます。

                Case CloseReason.None

                Case CloseReason.WindowsShutDown            'Windowsシャットダウン
                    'Windows がシャットダウンしています。

                    '2008/04/30 trayicon dispose が反応しないため
                    'フラグ変更 2008/05/08 
                    '監視停止のフラグは２を挿入する
                    flgStopObserve = 2
                    MainIcon.Visible = False

                Case Else
                    Exit Sub

            End Select

            'ログ出力
            JobLog.GetInstance().WriteTraceLog("", "", "ファイル格納通知ツールが終了しました。", "(Main_FormClosing)")

            'イベントにより終了
            Application.Exit()

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub TimerFolderPolling_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerFolderPolling.Tick

        Try
            ' Each tick runs ObservationFolder on a new thread so folder scanning does not block
            ' the UI thread. The scan itself stops this timer first and restarts it when done.
            Dim ProcThread As New System.Threading.Thread(AddressOf ObservationFolder)
            ProcThread.Start()
        Catch ex As Exception
            Common.GetMessage("Emsg_9999", ex.Message) ''システムエラーが発生しました。「%S」管理者に問い合わせてください。 
        End Try
    End Sub

    Private Sub IconTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IconTimer.Tick
        Try
            ' While a balloon is pending, alternates two icons at ICON_BLINK_TIMER intervals:
            ' Icon2 and Icon3 after an error or warning, Icon1 and Icon4 otherwise.
            If blinkIcon = 0 Then
                If iIconKind = 2 Then
                    MainIcon.Icon = My.Resources.Resources.MFP_Icon2
                Else
                    MainIcon.Icon = My.Resources.Resources.MFP_Icon1
                End If
                MainIcon.Visible = True
                blinkIcon = 1
            Else
                If iIconKind = 2 Then
                    MainIcon.Icon = My.Resources.Resources.MFP_Icon3
                Else
                    MainIcon.Icon = My.Resources.Resources.MFP_Icon4
                End If
                MainIcon.Visible = True
                blinkIcon = 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' トレイアイコンダブルクリックイベント
    ''' </summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント情報</param>
    ''' <remarks>
    ''' トレイアイコンダブルクリックイベント
    ''' </remarks>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Private Sub MainIcon_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainIcon.DoubleClick
        Try
            'ログダイアログ表示じゃない時
            If LogViewer.isLogViewerClosed Then
                'トレースログ出力
                JobLog.GetInstance().WriteTraceLog("", "", "格納通知ログ表示画面を表示します。", "(CnShowLog_Click)")

                ContextMainMenu.Enabled = False  'トレイアイコン禁止
                LogViewer.ViewLogViewerDisp.ShowDialog()
                ContextMainMenu.Enabled = True
                'ログファイル出力
                JobLog.GetInstance().WriteTraceLog("", "", "格納通知ログ表示画面を閉じます。", "(CnShowLog_Click)")
            Else
                LogViewer.ViewLogViewerDisp.Activate()
                ' ログ一覧表示
                LogViewer.ShowLogList()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' トレイアイコン上に乗せた場合のバルーンヘルプ表示非表示判定（Mouse_Move)
    ''' </summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント情報</param>
    ''' <remarks>
    ''' トレイアイコン上に乗せた場合のバルーンヘルプ表示非表示判定（Mouse_Move)
    ''' </remarks>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Private Sub MainIcon_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MainIcon.MouseMove
        ' With PopupNotify "True" the balloon has already popped up, so hovering only acknowledges
        ' it: blinking stops and the steady icon for the last kind returns.
        Try
            ' ブロンバルヘルプをポップアップしないの場合、true設定があったら継続処理をする
            If String.Compare(SetupFile.PopupNotify.ToString(), "True", True) = 0 Then
                If flgBalloonView = True Then
                    flgBalloonView = False
                    IconTimer.Enabled = False

                    If iIconKind = 2 Then
                        MainIcon.Icon = My.Resources.Resources.MFP_Icon2
                        MainIcon.Visible = True
                    Else
                        MainIcon.Icon = My.Resources.Resources.MFP_Icon1
                        MainIcon.Visible = True
                    End If
                End If
                Return
            End If

            ' ブロンバルヘルプをポップアップする場合、以下の処理をする
            If flgBalloonView = True Then
                ' Without pop-up mode this first hover is when the prepared balloon appears, for
                ' 3000 ms; the text is cleared after the call and the balloon is acknowledged at
                ' once.
                MainIcon.ShowBalloonTip(3000)
                MainIcon.BalloonTipText = ""
                flgBalloonView = False
                IconTimer.Enabled = False

                If iIconKind = 2 Then
                    MainIcon.Icon = My.Resources.Resources.MFP_Icon2
                    MainIcon.Visible = True
                Else
                    MainIcon.Icon = My.Resources.Resources.MFP_Icon1
                    MainIcon.Visible = True
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' バルーンチップ部クリックイベント
    ''' </summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント情報</param>
    ''' <remarks>
    ''' バルーンチップ部クリックイベント
    ''' </remarks>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Private Sub MainIcon_BalloonTipClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainIcon.BalloonTipClicked

        ' クリックで閉じないに設定があったらスキップする  2008/08/01
        If String.Compare(SetupFile.PopupNotify.ToString(), "True", True) = 0 Then
            ' ローカルワークフォルダーにunion処理中で且つクリックで閉じるない場合、トレイアイコンとバルーンを点滅にさせる
            If flgBalloonView = True _
                AndAlso flgObserveStatus = False Then
                ' In pop-up mode, clicking the balloon acknowledges it only while no scan is
                ' running; during a scan the summary stays pending and the icon keeps blinking.
                flgBalloonView = False
                IconTimer.Enabled = False

                If iIconKind = 2 Then
                    MainIcon.Icon = My.Resources.Resources.MFP_Icon2
                    MainIcon.Visible = True
                Else
                    MainIcon.Icon = My.Resources.Resources.MFP_Icon1
                    MainIcon.Visible = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    '''  バルーンチップニュートラル部クリックイベント
    ''' </summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント情報</param>
    ''' <remarks>
    ''' バルーンチップニュートラル部クリックイベント
    ''' </remarks>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Private Sub MainIcon_BalloonTipClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainIcon.BalloonTipClosed
        ' クリックで閉じないに設定があったらスキップする  2008/08/01
        If String.Compare(SetupFile.PopupNotify.ToString(), "True", True) = 0 Then
            ' ローカルワークフォルダーにunion処理中で且つクリックで閉じるない場合、トレイアイコンとバルーンを点滅にさせる
            If flgBalloonView = True _
                AndAlso flgObserveStatus = False Then
                ' Same acknowledgement as the click handler, applied when the balloon closes,
                ' again only in pop-up mode and outside a scan.
                flgBalloonView = False
                IconTimer.Enabled = False

                If iIconKind = 2 Then
                    MainIcon.Icon = My.Resources.Resources.MFP_Icon2
                    MainIcon.Visible = True
                Else
                    MainIcon.Icon = My.Resources.Resources.MFP_Icon1
                    MainIcon.Visible = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' バルーンチップ表示デリゲート
    ''' </summary>
    ''' <param name="ballonIcon">ヘルプアイコンの種類（I/W/E）</param>
    ''' <param name="message">メッセージ</param>
    ''' <remarks>
    ''' バルーンチップ表示デリゲート
    ''' </remarks>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Public Delegate Sub SetCreateBalloonDelegate(ByVal ballonIcon As String, ByVal message As String)

    ''' <summary>
    ''' バルーンチップ表示
    ''' </summary>
    ''' <param name="ballonIcon">ヘルプアイコンの種類（I/W/E）</param>
    ''' <param name="message">メッセージ</param>
    ''' <remarks>
    ''' バルーンチップ表示
    ''' </remarks>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Public Sub SetCreateBalloon(ByVal ballonIcon As String, ByVal message As String)

        ' Called from the scan thread by GetNotifyFile and ErrorProcess, so it re-enters itself on
        ' the UI thread through Invoke. There "E" and "W" give icon kind 2, and "I" or any other
        ' letter gives 1. The title and text are replaced, the balloon is marked pending and
        ' IconTimer starts. It does not show the balloon; ShowBalloon or MainIcon_MouseMove does.
        Try
            ' スレッドの異常を避くために、コントロールを使用するスレッドと
            ' コントロールの生成したスレッドが異なる場合、コントロールのInvokeメソッドを呼ぶ
            If Me.InvokeRequired Then
                ' 呼ぶしたことを通して再び相手のメソードを呼ぶ
                Dim d As New SetCreateBalloonDelegate(AddressOf SetCreateBalloon)
                Me.Invoke(d, New Object() {ballonIcon, message})
            Else
                ' スレッドの異常が存在しないため直接呼ぶ
                Select Case ballonIcon
                    Case "E"
                        MainIcon.BalloonTipIcon = Windows.Forms.ToolTipIcon.Error
                        iIconKind = 2
                    Case "W"
                        MainIcon.BalloonTipIcon = Windows.Forms.ToolTipIcon.Warning
                        iIconKind = 2
                    Case "I"
                        MainIcon.BalloonTipIcon = Windows.Forms.ToolTipIcon.Info
                        iIconKind = 1
                    Case Else
                        MainIcon.BalloonTipIcon = Windows.Forms.ToolTipIcon.None
                        iIconKind = 1
                End Select

                MainIcon.BalloonTipTitle = Constant.APPLICATION_NAME
                MainIcon.BalloonTipText = message.ToString()
                flgBalloonView = True

                IconTimer.Interval = Constant.ICON_BLINK_TIMER
                IconTimer.Enabled = True
            End If

        Catch ex As Exception
            ErrorProcess("", "9999", Common.GetLogMessage("9999"), "(SetCreateBalloon)" & ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' バルーンチップをUIスレッドで表示するデリゲート処理
    ''' </summary>
    Public Delegate Sub ShowBalloonDelegate(ByVal timeout As Integer)
    ''' <summary>
    ''' Shows the balloon for the given number of milliseconds on the UI thread, marshalling through
    ''' Invoke from the scan thread. DoEvents then lets pending UI messages run before returning.
    ''' </summary>
    Private Sub ShowBalloon(ByVal timeout As Integer)
        If Me.InvokeRequired Then
            Me.Invoke(New ShowBalloonDelegate(AddressOf ShowBalloon), New Object() {timeout})
        Else
            MainIcon.ShowBalloonTip(timeout)
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' フォルダー監視タイマーを起動するデリゲート処理
    ''' </summary>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Public Delegate Sub StartTimerDelegate()
    ''' <summary>
    ''' Called at the end of every scan. The interval is reread from Common.AcquireFolderInterval on
    ''' each restart, so a changed setting applies from the next cycle. Flag 2 has no branch here,
    ''' because ObservationFolder closes the form in that case.
    ''' </summary>
    Private Sub StartTimer()

        Try
            If Me.InvokeRequired Then
                '呼んだメソードを取得しに行く。
                '呼ぶしたことを通して再び相手のメソードを呼ぶ
                Dim d As New StartTimerDelegate(AddressOf StartTimer)
                If Not IsNothing(d) Then
                    Me.Invoke(d)
                End If
            Else
                ' スレッドの異常が存在しないため直接呼ぶ
                ' TimerFolderPollingをEnableプロパティをTrueにします
                If flgStopObserve = 0 Then
                    TimerFolderPolling.Interval = Common.AcquireFolderInterval()
                    TimerFolderPolling.Enabled = True


                    ''Timer動作を停止して、バルーン・アイコンが表示している場合は、バルーン・アイコンを強制的に落とすを追記
                    '2008/4/30
                Else
                    If flgStopObserve = 1 Then
                        'フラグ変更 2008/05/08 
                        IconTimer.Enabled = False
                        flgBalloonView = False
                        MainIcon.Icon = My.Resources.Resources.MFP_Icon2
                        MainIcon.Visible = True

                        '2008/5/22
                    Else
                        If flgStopObserve = 3 Then
                            CnISNStart.Checked = False
                            CnISNStop.Checked = True
                        End If
                    End If
                End If

            End If
        Catch ex As Exception
            ErrorProcess("", "9999", Common.GetLogMessage("9999"), "(StartTimer)" & ex.Message)

        End Try
    End Sub


    ''' <summary>
    ''' フォルダー監視タイマーを停止するデリゲート処理
    ''' </summary>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Public Delegate Sub StopTimerDelegate()
    ''' <summary>
    ''' Invoke blocks the scan thread until the UI thread has stopped the timer, so the timer is off
    ''' before any folder is read.
    ''' </summary>
    Private Sub StopTimer()

        ''2008/01/09
        Try
            If Me.InvokeRequired Then
                ' 呼ぶしたことを通して再び相手のメソードを呼ぶ
                Dim d As New StopTimerDelegate(AddressOf StopTimer)
                Me.Invoke(d)
            Else
                ''フォルダー監視停止
                TimerFolderPolling.Stop()
            End If

        Catch ex As Exception
            ErrorProcess("", "9999", Common.GetLogMessage("9999"), "(StopTimer)" & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' フォーム閉じるデリゲート
    ''' </summary>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Public Delegate Sub FormCloseDelegate()

    ''' <summary>
    ''' フォーム閉じる処理
    ''' </summary>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Private Sub FormClose()

        Try
            ' May be called from the scan thread at exit, so it re-enters on the UI thread. The
            ' tray icon is hidden before Close so it is removed from the tray along with the form.
            If Me.InvokeRequired Then
                Dim d As New FormCloseDelegate(AddressOf FormClose)
                Me.Invoke(d)
            Else
                'タスクトレイのアイコンを消す
                MainIcon.Visible = False
                'アプリケーション終了
                Me.Close()
            End If

        Catch ex As Exception
            ErrorProcess("", "9999", Common.GetLogMessage("9999"), "(FormClose)" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' ログダイアログを表示中ならリフレッシュするデリゲート
    ''' </summary>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Public Delegate Sub RefreshLogDialogDelegate()

    ''' <summary>
    ''' ログダイアログ表示中リフレッシュ処理
    ''' </summary>
    ''' <history>
    ''' 2015/10/09　初版作成
    ''' </history>
    Private Sub RefreshLogDialog()
        Try
            ' Marshalled to the UI thread. Only LogViewer.flgRefresh is set here, and only while
            ' LogViewer.isLogViewerClosed is False.
            If Me.InvokeRequired Then
                Dim d As New RefreshLogDialogDelegate(AddressOf RefreshLogDialog)
                Me.Invoke(d)
            Else
                'メインダイアログ以外を表示中の場合はリフレッシュフラグを立てる 2008/7/2
                If LogViewer.isLogViewerClosed = False Then
                    '2008/6/24
                    LogViewer.flgRefresh = True
                End If
            End If
        Catch ex As Exception
            ErrorProcess("", "9999", Common.GetLogMessage("9999"), "(RefreshLogDialog)" & ex.Message)
        End Try
    End Sub

End Class
