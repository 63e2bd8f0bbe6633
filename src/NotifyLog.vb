' Keeps a daily notification log file in a chosen folder. CreateLog checks the folder and the
' retention days; InitLogFile then deletes expired files and makes sure today's file exists;
' WriteLog appends one timestamped line per call. Callers normally share the single instance from
' GetInstance, so the folder, retention days and last error text set by one caller are seen by
' every other caller. CreateLog has to run first, because WriteLog builds its path from
' NotifyLogFolder. Public methods report failure as integer codes, while the private helpers
' return Boolean or empty strings and leave the details in NotifyErrorInfo and NotifyErrorFile.
Imports System.Text
Imports System.IO
Imports System.Convert

Public Class NotifyLog
    ''' <summary>
    ''' Prefix of every log file name; DeleteLog also uses its length to find where the date starts
    ''' inside a full path.
    ''' </summary>
    Private Shared ReadOnly NOTIFY_TOP_NAME As String = "ISN_Notify_"
    Private Shared ReadOnly NOTIFY_EXTENSION As String = ".log"
    ''' <summary>
    ''' This pattern is looser than the real name format because it has no underscore and allows any
    ''' middle text, so DeleteLog filters matches by length before it reads a date.
    ''' </summary>
    Private Shared ReadOnly NOTIFY_SEARCH As String = "ISN_Notify*.log"

#Region " 変数定義 "
    Private valueNotifyLogFolder As String
    ''' <summary>
    ''' Retention in days: 0 turns deletion off, and CreateLog keeps the value within 0-99.
    ''' </summary>
    Private valueNotifyLogSaving As Integer
    ''' <summary>
    ''' Text of the last failure, prefixed with the failing method name in parentheses. Only
    ''' CreateLog clears it, so text from a failed WriteLog stays until the next CreateLog.
    ''' </summary>
    Private valueNotifyErrorInfo As String
    ''' <summary>
    ''' Path of the file whose create, write or delete failed; only the file helpers set it.
    ''' </summary>
    Private valueNotifyErrorFile As String
    ''' <summary>
    ''' Shared instance built by the field initializer and returned by GetInstance.
    ''' </summary>
    Private Shared nLog As NotifyLog = New NotifyLog
#End Region

#Region "プロパティ"

    Public Property NotifyLogFolder() As String
        Get
            Return valueNotifyLogFolder
        End Get
        Set(ByVal Value As String)
            valueNotifyLogFolder = Value
        End Set
    End Property

    Public Property NotifyLogSaving() As Integer
        Get
            Return valueNotifyLogSaving
        End Get
        Set(ByVal Value As Integer)
            valueNotifyLogSaving = Value
        End Set
    End Property

    Public Property NotifyErrorInfo() As String
        Get
            Return valueNotifyErrorInfo
        End Get
        Set(ByVal Value As String)
            valueNotifyErrorInfo = Value
        End Set
    End Property

    Public Property NotifyErrorFile() As String
        Get
            Return valueNotifyErrorFile
        End Get
        Set(ByVal Value As String)
            valueNotifyErrorFile = Value
        End Set
    End Property

#End Region

#Region "コンストラクタ"
    Public Sub New()

        Me.valueNotifyLogFolder = ""
        Me.valueNotifyLogSaving = 0
        Me.valueNotifyErrorInfo = ""
        Me.valueNotifyErrorFile = ""
    End Sub
#End Region

#Region "メソッド"
    '------------------------------------------------------------------------------
    '　機能：シングルトンインスタンス生成
    '　引数：なし
    '　戻値：オブジェクト
    '------------------------------------------------------------------------------
    Public Shared Function GetInstance() As NotifyLog
        Return nLog
    End Function
    '------------------------------------------------------------------------------
    '　機能：通知ログ用ファイル作成
    '　　　：引数チェック
    '　　　：当日分作成、古いファイル削除
    '　引数：folder ... 保存フォルダー
    '　　　：saving ... 保存日数
    '　戻値：0 ... 成功
    '　　　：以外 ... エラーコード
    '------------------------------------------------------------------------------
    Public Function CreateLog(ByVal folder As String, ByVal saving As String) As Integer
        ' Returns 0 on success and -1 when the folder does not exist. It passes on InitLogFile's
        ' code (-2, -3 or -9) when that fails, and returns -9 for any exception caught here.
        Try
            '****************************************
            '初期処理
            '****************************************
            'エラー情報をクリア
            Call ClearErrInfo()
            '****************************************
            '引数チェック
            '****************************************
            '保存フォルダー検索
            If Directory.Exists(folder) = False Then
                Me.NotifyErrorInfo = "(CreateLog)" & "パラメータが不正です。"
                Return -1
            End If
            ' The folder is stored before the days are checked, so WriteLog uses this folder even
            ' if a later step fails.
            Me.NotifyLogFolder = folder

            '保存日数範囲チェック
            If Not (IsNothing(saving)) Then
                ' A saving value that is missing, not numeric, or outside 0-99 jumps to
                ' SetDefault. For example, "150" jumps there, while "7" skips it and reaches the
                ' plain assignment after the If block.
                If IsNumeric(saving) Then
                    If CInt(saving) >= 0 AndAlso CInt(saving) <= 99 Then
                    Else
                        GoTo SetDefault
                    End If
                Else
                    GoTo SetDefault
                End If
            Else
SetDefault:
                ' The GoTo below skips the CInt assignment, so input that failed the checks is
                ' never converted.
                Me.NotifyLogSaving = CInt(Constant.DEFAULT_OUTPUT_LOG_SAVE)
                GoTo SetEnd
            End If
            Me.NotifyLogSaving = CInt(saving)
SetEnd:
            '****************************************
            'ログ保存フォルダー作成
            '****************************************
            Dim retCode As Integer
            ' No folder is created here; the folder must already exist. InitLogFile only prunes
            ' old files and makes sure today's file exists.
            retCode = InitLogFile()
            If retCode <> 0 Then
                Return retCode
            End If
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    '------------------------------------------------------------------------------
    '　機能：ログファイル初期化
    '　　　：当日分作成、古いログ削除
    '　引数：なし
    '　戻値：0 ... 成功
    '　　　：以外 ... エラーコード
    '------------------------------------------------------------------------------
    Private Function InitLogFile() As Integer

        '**************************************************
        '初期処理
        '**************************************************
        '保存フォルダー作成
        Dim logPath As String = ""

        ' Deletion runs before creation, so -3 means nothing was created yet, and -2 means pruning
        ' succeeded but today's file could not be made.
        Try
            '**************************************************
            'ログファイルパス取得
            '**************************************************
            'ログファイルパス取得
            logPath = GetLogFilePath()
            ' An empty path means GetLogFilePath caught an exception and has already filled
            ' NotifyErrorInfo.
            If String.IsNullOrEmpty(logPath) Then Return -9

            '**************************************************
            '古いファイルを削除する
            '**************************************************
            If Not DeleteLog() Then Return -3

            '**************************************************
            '当日分作成
            '**************************************************
            If Not (File.Exists(logPath)) Then
                If Not (CreateFile(logPath)) Then Return -2
            End If

            Return 0

        Catch ex As Exception
            Me.NotifyErrorInfo = "(InitLogFile)" & ex.Message
            Return -9
        End Try
    End Function

    '------------------------------------------------------------------------------
    '　機能：通知共用ログ出力
    '　　　：当日分作成
    '　引数：folderName ... 保存タイトル(フォラダ名)
    '　　　：fileName ... ファイル名
    '　戻値：0 ... 成功
    '　　　：以外 ... エラーコード
    '------------------------------------------------------------------------------
    Public Function WriteLog(ByVal folderName As String, ByVal fileName As String) As Integer

        '**************************************************
        '初期処理
        '**************************************************
        'ログファイルパス
        Dim logPath As String = ""
        'ログデータ
        Dim logValue As String = ""

        ' Today's file is created here as well, so writes after midnight go to a new dated file
        ' without another CreateLog call. Expired files, however, are removed only through
        ' CreateLog.
        Try
            '**************************************************
            'ログファイルパス取得
            '**************************************************
            'ログファイルパス取得
            logPath = GetLogFilePath()
            If String.IsNullOrEmpty(logPath) Then Return -9

            '**************************************************
            '当日分作成
            '**************************************************
            If Not (File.Exists(logPath)) Then
                If Not (CreateFile(logPath)) Then Return -2
            End If

            '**************************************************
            'ログデータを作成
            '**************************************************
            logValue = Me.GetLogValue(folderName, fileName)
            ' An empty line means GetLogValue failed, for instance when folderName or fileName is
            ' Nothing.
            If String.IsNullOrEmpty(logValue) Then Return -9

            '**************************************************
            'ファイル入力
            '**************************************************
            If Not (Me.WriteFile(logPath, logValue)) Then Return -4

            Return 0

        Catch ex As Exception
            ' Error info is not cleared at the start, so NotifyErrorInfo may still hold text from
            ' an earlier call when any code is returned.
            Return -9
        End Try
    End Function

    '------------------------------------------------------------------------------
    '　機能：ログファイルのファイルパス取得
    '　引数：なし
    '　戻値：ファイルパス
    '------------------------------------------------------------------------------
    Private Function GetLogFilePath() As String
        ' Example: with NotifyLogFolder "D:\L" the result is "D:\L\ISN_Notify_", then today's date
        ' as eight digits, then ".log". With the constructor's empty folder the path starts with a
        ' bare backslash.
        Dim logPath As String = ""
        Dim logFilePath As StringBuilder
        '**************************************************
        '初期処理
        '**************************************************
        Try
            ' Produces folder\ISN_Notify_yyyyMMdd.log.
            logFilePath = New StringBuilder("")
            logFilePath.Append(Me.NotifyLogFolder)
            logFilePath.Append("\")
            logFilePath.Append(NOTIFY_TOP_NAME)
            ' DateTime.Now is read on each call, so the name follows the local clock and changes
            ' at midnight.
            logFilePath.Append(DateTime.Now.ToString("yyyyMMdd"))
            logFilePath.Append(NOTIFY_EXTENSION)

            logPath = logFilePath.ToString
            Return logPath

        Catch ex As Exception
            Me.NotifyErrorInfo = "(GetLogFilePath)" & ex.Message
            Return ""
        End Try
    End Function

    '------------------------------------------------------------------------------
    '　機能：古いファイルを削除する
    '　引数：なし
    '　戻値：true :正常
    '　　　：false:異常
    '------------------------------------------------------------------------------
    Private Function DeleteLog() As Boolean

        Dim datePos As Integer
        Dim astrLogFiles As String()
        Dim strLogFile As String
        Dim strChkTarget As String
        Dim strLimitDate As String

        ' A retention of 0 returns before the folder is listed, so every file is kept.
        Try
            '設定の日数をチェック
            If Me.NotifyLogSaving = 0 Then
                Return True
            End If

            'ログフォルダー内のログより、ログファイルを取得する
            astrLogFiles = Directory.GetFiles(Me.NotifyLogFolder, NOTIFY_SEARCH)

            ' The first failed deletion ends the loop with False, so files later in the listing
            ' are not examined.
            For Each strLogFile In astrLogFiles

                ' datePos is the directory part's length plus the prefix length, which is the
                ' index of the date. Example: "D:\L\ISN_Notify_yyyyMMdd.log" is 28 characters and
                ' its file name 23, so datePos = 28 - 23 + 11 = 16.
                datePos = strLogFile.Length - Path.GetFileName(strLogFile).Length + NOTIFY_TOP_NAME.Length

                ' 12 is the eight date characters plus ".log", so only names with exactly eight
                ' characters between prefix and extension are considered. Files whose eight
                ' characters fail Common.ChkDate are skipped as well.
                If strLogFile.Length.Equals(datePos + 12) Then
                    '該当するログファイルの日付を取得
                    strChkTarget = strLogFile.Substring(datePos, 8)

                    '取得した日付の妥当性チェック
                    If Common.ChkDate(strChkTarget) Then

                        '判定するための日付を取得
                        strLimitDate = DateTime.Now.AddDays(Me.NotifyLogSaving * -1).ToString("yyyyMMdd")
                        ' Both dates are compared as yyyyMMdd numbers, which sort the same way as
                        ' the dates. With retention 7 the limit is today minus 7 days, so a file
                        ' exactly 7 days old is deleted and a 6-day-old file is kept.
                        If ToDecimal(strLimitDate) >= ToDecimal(strChkTarget) Then
                            'ログ削除条件に一致する場合は削除処理へ
                            If Not (Me.DeleteFile(strLogFile)) Then Return False
                        End If
                    End If
                End If
            Next

            Return True

        Catch ex As Exception
            Me.NotifyErrorInfo = "(deleteLog)" & ex.Message
            Return False
        End Try
    End Function

    '------------------------------------------------------------------------------
    '　機能：ログファイルを削除する
    '　引数：filePath:ファイルパス
    '　戻値：true :正常
    '　　　：false:異常
    '------------------------------------------------------------------------------
    Private Function DeleteFile(ByVal filePath As String) As Boolean

        Try
            ' A file that disappears between listing and deletion counts as a failure, which makes
            ' CreateLog return -3.
            If Not (File.Exists(filePath)) Then
                Me.NotifyErrorFile = filePath
                Me.NotifyErrorInfo = "(deleteFile)" & "ファイルが存在しない"
                Return False
            End If

            File.Delete(filePath)

        Catch ex As Exception
            Me.NotifyErrorFile = filePath
            Me.NotifyErrorInfo = "(deleteFile)" & ex.Message
            Return False
        End Try

        Return True
    End Function

    '------------------------------------------------------------------------------
    '　機能：ログファイルを作成する
    '　引数：filePath    :ファイルパス
    '　戻値：true :正常
    '　　　：false:異常
    '------------------------------------------------------------------------------
    Private Function CreateFile(ByVal filePath As String) As Boolean

        ' File.OpenWrite opens an existing file or creates a new one without truncating, and the
        ' stream is closed at once. The result is an empty file for WriteFile to append to, or an
        ' existing file left untouched.
        Dim sw As FileStream = Nothing

        Try
            '指定されたパスが存在しなかった場合
            sw = File.OpenWrite(filePath)
        Catch ex As Exception
            Me.NotifyErrorFile = filePath
            Me.NotifyErrorInfo = "(CreateLog)" & ex.Message

            Return False
        Finally
            'ファイル・オブジェクトを閉じる
            If Not (IsNothing(sw)) Then sw.Close()
        End Try

        Return True

    End Function

    '------------------------------------------------------------------------------
    '　機能：ログデータを作成する
    '　引数：folderName  :保存先名(フォラダ名)
    '　　　：fileName    :ファイル名
    '　戻値：ログデータ
    '------------------------------------------------------------------------------
    Private Function GetLogValue(ByVal folderName As String, ByVal fileName As String) As String

        ' Builds one comma-separated line such as "yyyy/MM/dd HH:mm:ss,folder,file". In a custom
        ' format, "/" is the current culture's date separator.
        Dim logValue As StringBuilder

        Try
            'ログデータを作成
            logValue = New StringBuilder("")
            logValue.Append(DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss"))
            logValue.Append(",")
            ' ToString on a Nothing argument throws, and the Catch turns that into an empty
            ' result.
            logValue.Append(folderName.ToString)
            logValue.Append(",")
            logValue.Append(fileName.ToString)
            Return logValue.ToString

        Catch ex As Exception
            Me.NotifyErrorInfo = "(GetLogValue)" & ex.Message
            Return ""
        End Try
    End Function

    '------------------------------------------------------------------------------
    '　機能：ログファイルを入力する
    '　引数：filePath:ファイルパス
    '　　　：fileValue:入力データ
    '　戻値：true :正常
    '　　　：false:異常
    '------------------------------------------------------------------------------
    Private Function WriteFile(ByVal filePath As String, ByVal fileValue As String) As Boolean

        ' Opening has its own Try, so a failure returns before any writer is built on a missing
        ' stream.
        Dim fs As FileStream = Nothing
        Dim sw As StreamWriter = Nothing

        '**************************************************
        'ファイルオープン
        '**************************************************
        Try
            '指定されたパスが存在しなかった場合
            fs = File.OpenWrite(filePath)
        Catch ex As Exception
            Me.NotifyErrorFile = filePath
            Me.NotifyErrorInfo = "(writeFile)" & ex.Message
            Return False
        End Try

        '**************************************************
        'ファイル書き込み
        '**************************************************
        Try
            ' The writer uses code page 932. OpenWrite does not truncate and starts at position 0,
            ' so seeking the base stream to its end makes each call append a line instead of
            ' overwriting the start. This is safe because the new writer has not buffered anything
            ' yet.
            sw = New StreamWriter(fs, System.Text.Encoding.GetEncoding(932))
            'ファイルの末尾にシークする
            sw.BaseStream.Seek(0, SeekOrigin.End)

            sw.WriteLine(fileValue)

            ' Return still runs the Finally, which closes the writer and then the stream.
            Return True

        Catch ex As Exception
            Me.NotifyErrorFile = filePath
            Me.NotifyErrorInfo = "(writeFile)" & ex.Message
            Return False

        Finally
            'ファイル・オブジェクトを閉じる
            If Not (IsNothing(sw)) Then sw.Close()
            'ファイル・オブジェクトを閉じる
            If Not (IsNothing(fs)) Then fs.Close()
        End Try

    End Function

    '------------------------------------------------------------------------------
    '　機能：エラー情報クリア
    '　引数：なし
    '　戻値：なし
    '------------------------------------------------------------------------------
    Private Sub ClearErrInfo()
        Try
            Me.NotifyErrorInfo = ""
            Me.NotifyErrorFile = ""
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region

End Class
