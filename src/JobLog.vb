' Writes comma-separated log lines to one file per day, named ISN_ plus the date as yyyyMMdd with
' the extension .log, in a folder chosen at start-up. All callers share the single instance
' returned by GetInstance. CreateLog must run first: it validates the folder, retention days and
' level, falling back to Constant defaults, and then InitLogFile removes logs past retention and
' makes sure today's file exists. WriteErrorLog always writes, and WriteTraceLog writes only at
' level 1. Both go through WriteLog, which rebuilds the file name from the clock on every call and
' returns integer codes, with details in ErrorInfo and ErrorFile.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Text

''' <summary>
''' ログクラス
''' </summary>
''' <remarks></remarks>
Public Class JobLog

#Region " プロパティー "

    ''' <summary>ログの出力先フォルダー</summary>
    Private valueLogFolder As String = ""
    ''' <summary>ログの出力先フォルダー</summary>
    Public Property LogFolder() As String
        Get
            Return Me.valueLogFolder
        End Get
        Set(ByVal value As String)
            ' Set only by CreateLog after Directory.Exists succeeds. GetLogFilePath appends a
            ' backslash, so a trailing separator here doubles it. Until CreateLog runs, log paths
            ' start with a bare backslash, which Windows resolves against the current drive's
            ' root.
            Me.valueLogFolder = value
        End Set
    End Property

    ''' <summary>保存日数</summary>
    Private valueLogSaving As Integer = 0
    ''' <summary>保存日数</summary>
    Public Property LogSaving() As Integer
        Get
            Return Me.valueLogSaving
        End Get
        Set(ByVal value As Integer)
            ' CreateLog keeps this within 0 to 99; the value 0 turns off DeleteLog's removal of
            ' old files.
            Me.valueLogSaving = value
        End Set
    End Property

    ''' <summary>出力レベル</summary>
    Private valueLogLevel As Integer = 0
    ''' <summary>出力レベル</summary>
    Public Property LogLevel() As Integer
        Get
            Return Me.valueLogLevel
        End Get
        Set(ByVal value As Integer)
            ' 0 writes error lines only, and 1 also writes trace lines. CreateLog stores only
            ' these two values.
            Me.valueLogLevel = value
        End Set
    End Property

    ''' <summary>エラー時のエラーメッセージ</summary>
    Private valueErrorInfo As String = ""
    ''' <summary>エラー時のエラーメッセージ</summary>
    Public Property ErrorInfo() As String
        Get
            ' Cleared at the start of CreateLog, WriteErrorLog and WriteTraceLog, so it describes
            ' only the latest of those calls. Each failing helper prefixes its text with its label
            ' in parentheses.
            Return Me.valueErrorInfo
        End Get
        Set(ByVal value As String)
            Me.valueErrorInfo = value
        End Set
    End Property

    ''' <summary>エラー時の該当する処理対象のファイルパス</summary>
    Private valueErrorFile As String = ""
    ''' <summary>エラー時の該当する処理対象のファイルパス</summary>
    Public Property ErrorFile() As String
        Get
            ' Set only when DeleteFile, CreateFile or WriteFile fails, and names the file
            ' involved.
            Return Me.valueErrorFile
        End Get
        Set(ByVal value As String)
            Me.valueErrorFile = value
        End Set
    End Property

    ''' <summary>ログ出力ファイル名（日付より前）</summary>
    Private Shared ReadOnly LOG_TOP_NAME As String = "ISN_"

    ''' <summary>拡張子</summary>
    Private Shared ReadOnly LOG_EXTENSION As String = ".log"

    ''' <summary>ログ検索パターン</summary>
    Private Shared ReadOnly LOG_SEARCH As String = "ISN_*.log"

#End Region

#Region " Singleton "

    ''' <summary>シングルトン</summary>
    Private Shared jLog As JobLog = New JobLog

    ''' <summary>
    ''' シングルトンインスタンス取得
    ''' </summary>
    Public Shared Function GetInstance() As JobLog
        ' The instance is created during type initialization and the constructor is private, so
        ' this is the only way to reach it. Every caller therefore shares the same folder, level
        ' and error state.
        Return jLog
    End Function

#End Region

#Region " Constructor "

    ''' <summary>
    ''' JobLogクラスコンストラクタ。（生成させない）
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub New()
    End Sub

#End Region

#Region " ログ作成 "

    ''' <summary>
    ''' ログの出力を行う際用の初期化処理（フォルダー内の直近ログチェック、ログ保存チェック）
    ''' </summary>
    ''' <param name="folder">ログフォルダー</param>
    ''' <param name="saving">保存日数</param>
    ''' <param name="level">出力レベル</param>
    ''' <returns>処理結果
    ''' <para>　　0：　正常終了</para>
    ''' <para>　-1：　パラメータ不正</para>
    ''' <para>　-2：　ログファイル作成失敗</para>
    ''' <para>　-3：　ログファイル削除失敗</para>
    ''' <para>　-9：　エラー</para>
    ''' </returns>
    ''' <remarks></remarks>
    Public Function CreateLog(ByVal folder As String, _
                              ByVal saving As String, _
                              ByVal level As String) As Integer
        ' A string such as "99999999999" passes IsNumeric, but CInt then overflows and the call
        ' returns -9, with LogFolder already changed.
        Try
            ' エラーメッセージのクリア
            Me.ClearErrInfo()

            ' パラメータのチェック
            If Not Directory.Exists(folder) Then
                ' A Nothing folder also fails Directory.Exists, so it ends here, and LogFolder
                ' keeps its previous value.
                Me.ErrorInfo = "(CreateLog)パラメータが不正です。"
                Return -1
            Else
                ' エラーなし、ログフォルダーの設定
                Me.LogFolder = folder
            End If

            ' 保存日数のチェック
            If String.IsNullOrEmpty(saving) = False AndAlso _
               IsNumeric(saving) AndAlso CInt(saving) >= 0 AndAlso CInt(saving) <= 99 Then

                ' For example, "7" keeps 7 and "0" keeps 0, which disables cleanup, while "120" or
                ' "abc" fall back to the default of 30.
                Me.LogSaving = CInt(saving)
            Else
                ' 保存日数のデフォルト値
                Me.LogSaving = CInt(Constant.DEFAULT_OUTPUT_LOG_SAVE)
            End If

            ' 出力レベルのチェック（0:エラー情報のみ、1:すべての情報）
            If String.IsNullOrEmpty(level) = False AndAlso _
               IsNumeric(level) AndAlso CInt(level) >= 0 AndAlso CInt(level) <= 1 Then

                ' Anything other than 0 or 1, such as "2", falls back to DEFAULT_OUTPUT_LOG_LEVEL.
                Me.LogLevel = CInt(level)
            Else
                ' 出力レベルのデフォルト値
                Me.LogLevel = CInt(Constant.DEFAULT_OUTPUT_LOG_LEVEL)
            End If


            ' InitLogFile's -2, -3 or -9 is passed through unchanged, so the caller sees which
            ' step failed.
            Dim rtn As Integer = Me.InitLogFile()
            If rtn <> 0 Then
                Return rtn
            End If

            Return 0

        Catch ex As Exception

            Me.ErrorInfo = "(CreateLog)" & ex.Message
            Return -9
        End Try

    End Function

    ''' <summary>
    ''' 初期化時の処理(ログファイルの作成と古いログの削除)
    ''' </summary>
    ''' <returns>
    ''' <para>　（返り値）：　0　正常終了</para>
    ''' <para>　（返り値）：　-2　ログファイル作成エラー</para>
    ''' <para>　（返り値）：　-3　ログファイル削除エラー</para>
    ''' <para>　（返り値）：　-9　例外エラー</para>
    ''' </returns>
    ''' <remarks></remarks>
    Private Function InitLogFile() As Integer

        ' Old logs are removed before today's file is created. A failed deletion returns -3 and
        ' leaves today's file uncreated, though WriteLog still creates it on the first write.
        Dim logFilePath As String = ""

        Try

            logFilePath = Me.GetLogFilePath()
            If String.IsNullOrEmpty(logFilePath) Then
                Return -9
            End If


            If Me.DeleteLog() = False Then
                Return -3
            End If

            ' Because of AndAlso, CreateFile runs only when the file is absent, so a file from an
            ' earlier start on the same day is kept and appended to.
            If File.Exists(logFilePath) = False AndAlso _
               Me.CreateFile(logFilePath) = False Then

                Return -2
            End If

            Return 0

        Catch ex As Exception

            Me.ErrorInfo = "(InitLogFile)" & ex.Message
            Return -9
        End Try

    End Function

    ''' <summary>
    ''' ログファイルのPATHを取得する
    ''' </summary>
    ''' <returns>パス</returns>
    ''' <remarks></remarks>
    Private Function GetLogFilePath() As String

        ' The name depends on the clock at call time, so CreateLog and later writes land in
        ' different files once the date changes. Callers turn the empty result from Catch into -9.
        Dim logPath As String = ""
        Dim buf As StringBuilder
        Try

            ' パス例：ログフォルダ\ISN_yyyyMMdd.log('yyyyMMdd'は日付)
            buf = New StringBuilder("")
            buf.Append(Me.LogFolder)
            buf.Append("\")
            buf.Append(LOG_TOP_NAME)
            buf.Append(Date.Now.ToString("yyyyMMdd"))
            buf.Append(LOG_EXTENSION)
            ' バッファをログパスに設定
            logPath = buf.ToString()
            Return logPath

        Catch ex As Exception

            Me.ErrorInfo = "(GetLogFilePath)" & ex.Message
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' 保存日数を超えるログの削除
    ''' </summary>
    ''' <returns>是非</returns>
    ''' <remarks></remarks>
    Private Function DeleteLog() As Boolean

        Dim logPath As String
        Dim pos As Integer
        Dim fileDate As String
        Dim datecode As String
        Try

            ' 保存期間が0の場合はチェックを行わない
            If Me.LogSaving = 0 Then
                ' With a retention of zero the folder scan is skipped entirely, so every log is
                ' kept.
                Return True
            End If

            ' 検索文字列に該当するファイルの数だけ実行
            For Each logPath In Directory.GetFiles(Me.LogFolder, LOG_SEARCH)
                ' 日付が8桁入っているものがターゲットなので それ意外のファイルは飛ばす
                pos = logPath.Length - Path.GetFileName(logPath).Length + LOG_TOP_NAME.Length
                ' pos is where the date starts, after the folder, its separator and "ISN_".
                ' Example: C:\Log\ISN_yyyyMMdd.log gives pos = 7+4 = 11 and length 11+8+4 = 23.
                ' Names with extra characters fail this test and are never deleted.
                If logPath.Length.Equals(pos + 8 + 4) = True Then
                    ' Files of the expected length have their eight date characters cut out here.
                    ' Only those that pass Common.ChkDate are compared.
                    fileDate = logPath.Substring(pos, 8)
                    If Common.ChkDate(fileDate) = True Then
                        datecode = Date.Now.AddDays(Me.LogSaving * -1).ToString("yyyyMMdd")
                        ' yyyyMMdd strings compare correctly as numbers because year, month and
                        ' day run from most to least significant. With LogSaving 30 the cutoff is
                        ' the date 30 days back: a file of that date is deleted and one 29 days
                        ' old is kept. Today's file never reaches the cutoff while LogSaving is at
                        ' least 1.
                        If Convert.ToDecimal(datecode) >= Convert.ToDecimal(fileDate) Then
                            ' 保存期間をオーバーしていたら消す
                            If Me.DeleteFile(logPath) = False Then
                                ' The first failed deletion stops the scan, so any remaining old
                                ' files wait for the next CreateLog.
                                Return False
                            End If
                        End If
                    End If
                End If
            Next

            Return True

        Catch ex As Exception

            Me.ErrorInfo = "(deleteLog)" & ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 該当ファイルの削除
    ''' </summary>
    ''' <param name="filePath">パス</param>
    ''' <returns>是非</returns>
    ''' <remarks></remarks>
    Private Function DeleteFile(ByVal filePath As String) As Boolean

        Try

            ' A file that vanished between the directory listing and this check counts as a
            ' failure, which aborts DeleteLog.
            If File.Exists(filePath) = False Then
                Me.ErrorFile = filePath
                Me.ErrorInfo = "(deleteFile)ファイルが存在しない"
                Return False
            Else
                File.Delete(filePath)
            End If


        Catch ex As Exception

            Me.ErrorFile = filePath
            Me.ErrorInfo = "(deleteFile)" & ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' ログファイルの作成
    ''' </summary>
    ''' <param name="filePath">パス</param>
    ''' <returns>是非</returns>
    ''' <remarks></remarks>
    Private Function CreateFile(ByVal filePath As String) As Boolean

        Dim fm As FileStream = Nothing
        Try
            ' File.OpenWrite creates the file when it is absent and does not truncate an existing
            ' one. Finally closes the stream at once, so this only ensures that the file exists.
            ' Failures here carry the (CreateLog) label.
            fm = File.OpenWrite(filePath)
        Catch ex As Exception

            Me.ErrorFile = filePath
            Me.ErrorInfo = "(CreateLog)" & ex.Message
            Return False
        Finally
            If Not IsNothing(fm) Then
                fm.Close()
            End If
        End Try

        Return True
    End Function

#End Region

#Region " ログ出力 "

    ''' <summary>
    ''' エラーログをファイルに書き込みで追加する
    ''' </summary>
    ''' <param name="fileName">対象ファイル</param>
    ''' <param name="msgCode">メッセージコード</param>
    ''' <param name="msg">内容</param>
    ''' <param name="msg2">詳細内容</param>
    ''' <returns>処理結果
    ''' <para>　　0：　正常終了</para>
    ''' <para>　-2：　ログファイル作成、オープン失敗</para>
    ''' <para>　-4：　ログファイル書き込み失敗</para>
    ''' <para>　-9：　エラー</para>
    ''' </returns>
    ''' <remarks></remarks>
    Public Function WriteErrorLog(ByVal fileName As String, _
                                  ByVal msgCode As String, _
                                  ByVal msg As String, _
                                  ByVal msg2 As String) As Integer

        Try

            ' エラーメッセージのクリア
            Me.ClearErrInfo()

            ' Unlike WriteTraceLog, this ignores LogLevel, so error lines are written at both
            ' levels.
            Return Me.WriteLog(fileName, msgCode, msg, msg2)

        Catch ex As Exception
            Me.ErrorInfo = "(WriteErrorLog)" & ex.Message
            Return -9
        End Try

    End Function

    ''' <summary>
    ''' トレースログをファイルに書き込みで追加する
    ''' </summary>
    ''' <param name="fileName">対象ファイル</param>
    ''' <param name="msgCode">メッセージコード</param>
    ''' <param name="msg">内容</param>
    ''' <param name="msg2">詳細内容</param>
    ''' <returns>処理結果
    ''' <para>　　0：　正常終了</para>
    ''' <para>　-2：　ログファイル作成、オープン失敗</para>
    ''' <para>　-4：　ログファイル書き込み失敗</para>
    ''' <para>　-9：　エラー</para>
    ''' </returns>
    ''' <remarks></remarks>
    Public Function WriteTraceLog(ByVal fileName As String, _
                                  ByVal msgCode As String, _
                                  ByVal msg As String, _
                                  ByVal msg2 As String) As Integer

        Try
            ' エラーメッセージのクリア
            Me.ClearErrInfo()

            ' トレースログのレベルで自動正常終了
            If Me.LogLevel < 1 Then
                ' A return of 0 here means the line was skipped, not written; at level 0 no file
                ' is touched.
                Return 0
            End If

            Return Me.WriteLog(fileName, msgCode, msg, msg2)

        Catch ex As Exception
            ' This label also reads (WriteErrorLog), so the text alone does not show which public
            ' method failed.
            Me.ErrorInfo = "(WriteErrorLog)" & ex.Message
            Return -9
        End Try

    End Function

    ''' <summary>
    ''' ログを追加する
    ''' </summary>
    ''' <returns>処理結果
    ''' <para>　　0：　正常終了</para>
    ''' <para>　-2：　ログファイル作成、オープン失敗</para>
    ''' <para>　-4：　ログファイル書き込み失敗</para>
    ''' <para>　-9：　エラー</para>
    ''' </returns>
    ''' <remarks></remarks>
    Private Function WriteLog(ByVal fileName As String, _
                              ByVal msgCode As String, _
                              ByVal msg As String, _
                              ByVal msg2 As String) As Integer

        ' Each step has its own code: a failed path gives -9, file creation -2, line building -9
        ' and writing -4, and every failure leaves details in ErrorInfo.
        Try
            Dim logFilePath As String = ""
            Dim logLine As String = ""

            ' ログファイルPATHを取得
            logFilePath = Me.GetLogFilePath()
            If String.IsNullOrEmpty(logFilePath) Then
                Return -9
            End If

            ' 最新のログファイルでない場合(ログファイルがない)は新規作成
            If File.Exists(logFilePath) = False AndAlso _
               Me.CreateFile(logFilePath) = False Then

                Return -2
            End If

            ' ログ出力文字列を取得
            logLine = Me.GetLogValue(fileName, msgCode, msg, msg2)
            If String.IsNullOrEmpty(logLine) Then
                Return -9
            End If

            ' ログ文字列を追加
            If Me.WriteFile(logFilePath, logLine) = False Then
                Return -4
            End If


            Return 0

        Catch ex As Exception

            Me.ErrorInfo = "(WriteLog)" & ex.Message
            Return -9
        End Try

    End Function

    ''' <summary>
    ''' ログ値情報の作成
    ''' </summary>
    ''' <returns>ログ内容</returns>
    ''' <remarks></remarks>
    Private Function GetLogValue(ByVal fileName As String, _
                                 ByVal msgCode As String, _
                                 ByVal msg As String, _
                                 ByVal msg2 As String) As String

        ' Fields are joined with commas as given, without quoting, so a comma inside a value adds
        ' a column to the line.
        Dim buf As StringBuilder
        Try

            ' StringBuilder設定
            buf = New StringBuilder("")
            buf.Append(Date.Now.ToString("yyyy/MM/dd HH:mm:ss"))
            buf.Append(",")
            ' ToString on a Nothing argument throws, so all four arguments must be non-Nothing, or
            ' the write ends with -9.
            buf.Append(fileName.ToString())
            buf.Append(",")
            buf.Append(msgCode.ToString())
            buf.Append(",")
            buf.Append(msg.ToString())
            buf.Append(",")
            buf.Append(msg2.ToString())

            Return buf.ToString()

        Catch ex As Exception
            Me.ErrorInfo = "(GetLogValue)" & ex.Message
            Return ""
        End Try


    End Function

    ''' <summary>
    ''' ファイル書き込み
    ''' </summary>
    ''' <param name="filePath">パス</param>
    ''' <param name="fileValue">書き込み内容</param>
    ''' <returns>是非</returns>
    ''' <remarks></remarks>
    Private Function WriteFile(ByVal filePath As String, _
                              ByVal fileValue As String) As Boolean


        Dim fm As FileStream = Nothing
        Dim sw As StreamWriter = Nothing

        Try
            ' An open failure returns here before any writer exists; WriteLog maps it, like a
            ' write failure, to -4.
            fm = File.OpenWrite(filePath)

        Catch ex As Exception

            Me.ErrorFile = filePath
            Me.ErrorInfo = "(writeFile)" & ex.Message
            Return False
        End Try

        Try
            ' OpenWrite puts the position at offset 0, so the seek to the end below is what makes
            ' this an append. Without it, each line would overwrite the start of the file. Text is
            ' encoded with code page 932.
            sw = New StreamWriter(fm, System.Text.Encoding.GetEncoding(932))

            ' 書き込む位置を末尾とする
            sw.BaseStream.Seek(0, SeekOrigin.End)

            ' ファイル書込処理
            sw.WriteLine(fileValue)

        Catch ex As Exception

            Me.ErrorFile = filePath
            Me.ErrorInfo = "(writeFile)" & ex.Message
            Return False
        Finally
            ' Closing the writer flushes the line and also closes fm, so the later fm.Close on the
            ' already closed stream has no effect.
            If Not IsNothing(sw) Then
                sw.Close()
            End If
            If Not IsNothing(fm) Then
                fm.Close()
            End If

        End Try

        Return True

    End Function



#End Region

#Region " その他 "

    ''' <summary>
    ''' エラー情報をクリアする
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearErrInfo()

        Try

            ' エラーメッセージのクリア
            Me.ErrorInfo = ""
            ' Both properties are reset together so that an ErrorFile from an earlier failure is
            ' never read alongside a newer message.
            Me.ErrorFile = ""

        Catch ex As Exception

            Throw ex
        End Try

    End Sub

#End Region

End Class
