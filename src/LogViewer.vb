' Shows the stored-notification history in one shared window. The form reads one ISN_Notify_ log
' file per day across the range picked in dtpFrom and dtpTo, parses each CSV line into a LogData
' record kept in arrLogValue, and fills lvwLogList from those records. ShowLogList runs every
' reload in a fixed order: ClearLogList, then GetLogValue, which calls GetLogFileValue for each
' day, GetLogRecord for each line and AddDateString to step days, then SetLogList. Reloads come
' from form load, from a date picker once its drop-down closes or its value is typed, and from
' RefreshTimer when the shared flgRefresh flag is set. Callers reach the form through
' ViewLogViewerDisp, which keeps one live instance in logDisp and replaces it after it is closed
' or disposed.
Option Strict On
Option Explicit On 

Public Class LogViewer

#Region " 定数定義 "

#End Region

#Region " 構造体定義 "
    ''' <summary>
    ''' ログファイルデータ
    ''' </summary>
    ''' <remarks></remarks>
    Structure LogData
        Dim NotifyDate As String        '最終格納通知日時(YYYY/MM/DD HH:MM:SS)
        Dim FolderName As String        '監視フォルダ
        Dim FileName As String          'ファイル名
    End Structure

    ''' <summary>
    ''' インスタンス
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared logDisp As LogViewer

#End Region

#Region " プロパティ "

    ''' <summary>
    ''' Shared across instances so any code can ask for a refresh. RefreshTimer_Tick acts on it only
    ''' while it is True and resets it to False after its reload passes, so one request gives one
    ''' burst of reloads.
    ''' </summary>
    Public Shared flgRefresh As Boolean = False

    ''' <summary>
    ''' 格納通知履歴画面の画面インスタンス
    ''' </summary>
    ''' <value>格納通知履歴画面のインスタンス</value>
    ''' <returns>格納通知履歴画面のインスタンス</returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property ViewLogViewerDisp() As LogViewer
        Get
            ' A closed form is disposed, so the getter tests IsDisposed as well as Nothing and
            ' hands out a fresh form rather than a dead one. FormClosing also sets logDisp to
            ' Nothing for the same reason.
            If logDisp Is Nothing OrElse logDisp.IsDisposed Then
                logDisp = New LogViewer()
            End If
            Return logDisp
        End Get
    End Property

    ''' <summary>
    ''' 格納通知履歴画面の表示状態を判定
    ''' </summary>
    ''' <value></value>
    ''' <returns>格納通知履歴画面の非表示:True or 表示:False</returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property isLogViewerClosed() As Boolean
        Get
            ' True means there is no live instance.
            If logDisp Is Nothing OrElse logDisp.IsDisposed Then
                ' Uses the same test as ViewLogViewerDisp, so True here means the next
                ' ViewLogViewerDisp call will build a new form.
                Return True
            End If
            Return False
        End Get
    End Property

#End Region

#Region " コンストラクタ "

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        'この呼び出しは、Windowsフォーム デザイナで必要です。
        InitializeComponent()

        ' The list must exist before Load runs ShowLogList, because GetLogValue and GetLogRecord
        ' call Clear and Add on it without checking for Nothing.
        arrLogValue = New ArrayList

    End Sub

#End Region

#Region " メソッド "

#Region " フォームイベント処理 "

    ''' <summary>
    ''' ロード処理
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub LogViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load
        Try
            'Date from,Toを設定する
            Me.dtpFrom.Value = Now
            Me.dtpTo.Value = Now
            '初期化処理
            valueIsChangedFrom = True
            ' The flags are turned on only now. The Value assignments above raised ValueChanged
            ' while both flags were still False, so no reload ran yet. From here on typed edits
            ' reload the list, and the explicit call below fills it once.
            valueIsChangedTo = True
            '画面表示
            Call Me.ShowLogList()
        Catch ex As Exception
            ' Any failure is reported through GetSystemError and the form still opens, possibly
            ' with an empty list.
            Call Me.GetSystemError("LogViewer_Load", ex)
        End Try
    End Sub

    ''' <summary>
    ''' クローズ処理
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub LogViewer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
    Handles Me.FormClosing
        Try
            '格納通知履歴データの消去処理
            Call Me.ClearLogList()
            ' Dropping the shared reference lets ViewLogViewerDisp build a new form next time. The
            ' empty Catch keeps an error during clearing from blocking the close.
            logDisp = Nothing
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' クローズボタンクリック処理
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub btClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btClose.Click
        Try
            ' Closes the shared instance in logDisp, which is this form when it was opened through
            ' ViewLogViewerDisp. FormClosing then clears the list and resets logDisp.
            JobLog.GetInstance.WriteTraceLog("", "", "ＯＫボタンが押下されました。", "(btCancel_Click)")
            '画面終了
            logDisp.Close()
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " その他のメソッド "

    ''' <summary>
    ''' 格納通知ログデータ取得
    ''' </summary>
    ''' <returns>True:取得成功 , False:取得失敗</returns>
    ''' <remarks>共通部の格納通知ログデータを取得する</remarks>
    Private Function GetLogValue(ByVal strLogFolder As String, _
                                ByVal strFromDay As String, _
                                ByVal strToDay As String) As Boolean
        ' Both days are expected as eight-digit YYYYMMDD strings and the range is inclusive. The
        ' strings are fixed-width digits, so String.Compare orders them as dates, and a From later
        ' than To is rejected with error 9999 logged. Returns False on an invalid date, a reversed
        ' range, any file read error or an exception. A missing daily file is not an error.
        Try

            ' 日付チェック
            If (Common.ChkDate(strFromDay) = False) Then
                Return False
            End If

            ' 日付チェック
            If (Common.ChkDate(strToDay) = False) Then
                Return False
            End If

            ' 日付の大小チェック
            If (String.Compare(strFromDay, strToDay) > 0) Then
                JobLog.GetInstance.WriteErrorLog("", "9999", Common.GetLogMessage("9999"), "")
                Return False
            End If

            ' 開始メッセージ
            JobLog.GetInstance.WriteTraceLog("", "", "格納通知ログファイルの取得", "(GetLogValue)")

            '配列のクリア
            arrLogValue.Clear()

            '開始年月日の設定
            Dim strProcDay As String
            ' Each pass handles strProcDay and then advances it one day. A From equal to To reads
            ' exactly one file, and a three-day range reads three.
            strProcDay = strFromDay

            '日付に存在するログをすべて取得する
            Dim flgReadError As Boolean = False
            Do

                'ログファイル文字列
                Dim strNextDay As String
                Dim strLogFile As String
                ' The path is the folder, a backslash, ISN_Notify_, the eight-digit day and .log,
                ' so each day maps to exactly one file name.
                strLogFile = ""
                strLogFile = strLogFile & strLogFolder
                strLogFile = strLogFile & "\"
                strLogFile = strLogFile & "ISN_Notify_"
                strLogFile = strLogFile & strProcDay
                strLogFile = strLogFile & ".log"

                ' Days without a file are skipped silently, so gaps in the range do not count as
                ' failures.
                If (System.IO.File.Exists(strLogFile) = True) Then
                    JobLog.GetInstance.WriteTraceLog("", "", "格納通知ログファイルの取得：ファイル名" & strLogFile, "(GetLogValue)")
                    ' GetLogFileValue returns -1 on success and 0 on failure. Not -1 is 0 and Not
                    ' 0 is -1, so this test is true only when the file failed to open or read. The
                    ' loop still goes on so that later days are loaded.
                    If ((Not Me.GetLogFileValue(strLogFile)) <> 0) Then
                        ' ログファイル読込エラー
                        JobLog.GetInstance.WriteErrorLog("", "2001", Common.GetLogMessage("2001", strLogFile), "")
                        flgReadError = True
                    End If
                End If

                'Addday
                strNextDay = AddDateString(strProcDay)
                ' AddDateString returns an empty string when strProcDay fails ChkDate. That case
                ' falls through to Exit Do instead of looping again.
                If String.IsNullOrEmpty(strNextDay) Then
                Else
                    strProcDay = strNextDay
                    ' Continues while the next day is still within To. For example, From on the
                    ' 30th of a 31-day month and To on the 1st of the next month visits the 30th,
                    ' the 31st and the 1st; the following day exceeds To and the loop exits.
                    If (String.Compare(strNextDay, strToDay) <= 0) Then
                        Continue Do
                    End If
                End If
                Exit Do
            Loop
            ' Records read before an error stay in arrLogValue, so ShowLogList can still list them
            ' after showing its error message.
            If flgReadError Then
                Return False
            End If
            Return True

        Catch ex As Exception
            Call Me.GetSystemError("GetLogValue", ex)
            Return False

        End Try
    End Function

    ''' <summary>
    ''' 格納通知ログファイルデータの取得
    ''' </summary>
    ''' <returns>True:成功 , False:失敗</returns>
    ''' <remarks>
    ''' </remarks>
    Private Function GetLogFileValue(ByVal strLogFile As String) As Integer
        Dim objinfile As System.IO.StreamReader
        Dim strSetLine As String

        Try
            ' NotifyLog writes the files in code page 932, so they are read in the same encoding.
            ' An open failure returns 0 and counts as a read error.
            objinfile = New System.IO.StreamReader(strLogFile, System.Text.Encoding.GetEncoding(932))
        Catch ex As Exception
            Return 0
        End Try

        ' Lines are read until ReadLine returns Nothing at end of file. A bad line is logged with
        ' code 2002 and skipped without failing the file, so the function returns -1 whenever the
        ' whole file could be read. Only an exception while reading gives 0.
        Try
            Do
                ' ログ情報を1行読み込み
                strSetLine = objinfile.ReadLine

                If (strSetLine Is Nothing) Then
                    Exit Do
                End If

                ' Reset to Nothing on every line, so no fields from the previous line can carry
                ' over into GetLogRecord when a split fails.
                Dim strCsv() As String = Nothing

                '格納通知ログファイルを１行分文字列分割する
                If (Common.ReadLineSplit(strSetLine, ",", strCsv)) = False Then
                    '行情報読込エラー
                    ' 設定項目文字列分割エラーログ出力
                    JobLog.GetInstance.WriteErrorLog("", "2002", Common.GetLogMessage("2002", strSetLine), "")
                End If

                '格納通知ログファイル項目を設定する
                If (Me.GetLogRecord(strCsv) = False) Then
                    '行情報読込エラー
                    ' 設定項目文字列分割エラーログ出力
                    JobLog.GetInstance.WriteErrorLog("", "2002", Common.GetLogMessage("2002", strSetLine), "")
                End If
            Loop While (strSetLine IsNot Nothing)
            ' Reached after end of file. -1 is the success value that GetLogValue tests with Not.
            Return -1
        Catch ex As Exception
            Return 0
        Finally
            ' Runs after both the success and the exception return, so the reader opened above is
            ' always closed once reading has started.
            objinfile.Close()
        End Try
    End Function

    ''' <summary>
    ''' データ設定
    ''' </summary>
    ''' <param name="Value">設定データ</param>
    ''' <returns>True:成功 , False:失敗</returns>
    ''' <remarks></remarks>
    Private Function GetLogRecord(ByRef Value() As String) As Boolean
        ' Maps the first three fields, in order, to notify date, folder name and file name. Fields
        ' past the third are ignored, so a four-field line still adds one record. Nothing or fewer
        ' than three fields returns False without touching arrLogValue.
        Try

            ' 引数がない場合はそのまま抜ける
            If (IsNothing(Value)) Then
                Return False
            End If

            ' データ数が足りない場合は抜ける
            If (Value.Length < 3) Then
                Return False
            End If

            ' 読込データの設定
            Dim InitData As LogData

            InitData.NotifyDate = Value(0)
            InitData.FolderName = Value(1)
            InitData.FileName = Value(2)

            ' LogData is a structure, so Add stores a boxed copy, and SetLogList later unboxes
            ' each item back to LogData.
            arrLogValue.Add(InitData)
            Return True

        Catch ex As Exception
            Call Me.GetSystemError("GetLogRecord", ex)
            Return False

        End Try
    End Function

    ''' <summary>
    ''' 日付を１日分加算する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AddDateString(ByVal strDate As String) As String
        ' Rebuilds the YYYYMMDD input as YYYY/MM/DD so that CDate can parse it. It adds one day on
        ' the Date value, so month and year ends roll over, and formats the result back to
        ' YYYYMMDD. Input that fails ChkDate yields an empty string, which GetLogValue treats as
        ' the end of the range. Any other exception is rethrown to GetLogValue's handler.
        Try
            ' 日付チェック
            If (Common.ChkDate(strDate) = False) Then
                Return ""
            End If

            '日付の作成
            Dim strDateStr As String = ""
            ' The offsets assume exactly eight digits: the year at 0 for 4, the month at 4 for 2
            ' and the day at 6 for 2.
            strDateStr = strDateStr & strDate.Substring(0, 4)
            strDateStr = strDateStr & "/"
            strDateStr = strDateStr & strDate.Substring(4, 2)
            strDateStr = strDateStr & "/"
            strDateStr = strDateStr & strDate.Substring(6, 2)

            Dim setDate As Date = CDate(strDateStr) '作成する日付
            setDate = setDate.AddDays(1) '1日加算する
            '文字列に変換する
            Dim strAddDayDate As String = ""                '生成日付(YYYYMMDD)
            ' Zero-padding keeps the output the same fixed width as the input, so String.Compare
            ' in GetLogValue still orders it correctly against To.
            strAddDayDate = strAddDayDate & setDate.Year.ToString("0000")
            strAddDayDate = strAddDayDate & setDate.Month.ToString("00")
            strAddDayDate = strAddDayDate & setDate.Day.ToString("00")
            Return strAddDayDate

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Add Log List
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SetLogList() As Boolean
        ' Appends one row per record in arrLogValue order, which is day order and then line order
        ' within each file. Column 0 takes the notify date, and subitems 1 and 2 take the folder
        ' and file name. The list is not cleared here, so callers run ClearLogList first, as
        ' ShowLogList does.
        Try

            JobLog.GetInstance.WriteTraceLog("", "", "格納通知ログリスト表示：表示件数" & arrLogValue.Count.ToString & "件", "(SetLogList)")
            Dim lvwItem As ListViewItem
            For Each objLogData As LogData In arrLogValue
                lvwItem = New ListViewItem()
                lvwItem.Text = objLogData.NotifyDate
                lvwItem.SubItems.Add(objLogData.FolderName)
                lvwItem.SubItems.Add(objLogData.FileName)
                Me.lvwLogList.Items.Add(lvwItem)
            Next
            Return True

        Catch ex As Exception
            Call Me.GetSystemError("SetLogList", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Clear Log List
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ClearLogList() As Boolean
        ' Empties both the record list and the ListView so they stay in step. The Nothing check
        ' lets it run even when arrLogValue was never created.
        Try

            JobLog.GetInstance.WriteTraceLog("", "", "格納通知ログリストクリア", "(ClearLogList)")
            If (Not IsNothing(arrLogValue)) Then
                Me.arrLogValue.Clear()
            End If
            Me.lvwLogList.Items.Clear()
            Return True

        Catch ex As Exception
            Call Me.GetSystemError("ClearLogList", ex)
            Return False
        End Try
    End Function

#End Region

#Region " 入力チェック及び画面遷移 "

    ' 変更状態を保存
    Private valueIsChangedFrom As Boolean = False
    ''' <summary>
    ''' Each flag is False while its picker's calendar drop-down is open, so moving through dates
    ''' there does not reload on every ValueChanged. CloseUp sets the flag True again and reloads
    ''' once. While the flag is True, each typed change reloads immediately.
    ''' </summary>
    Private valueIsChangedTo As Boolean = False

    ''' <summary>
    ''' 表示期間のTo,From操作中の誤動作を防ぐ
    ''' </summary>
    ''' <param name="sender">[object]イベントの発生元</param>
    ''' <param name="e">[EventArgs]イベントに関連するデータを格納しているイベント データ</param>
    ''' <remarks></remarks>
    Private Sub dtpFrom_CloseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpFrom.CloseUp

        Try

            valueIsChangedFrom = True
            ' Calls the ValueChanged handler directly with the flag now True, so the finally
            ' picked date is loaded once even if no ValueChanged follows the close.
            Call Me.dtpFrom_ValueChanged(sender, e)

        Catch ex As Exception

            Call Me.GetSystemError("dtpFrom_CloseUp", ex)

        End Try

    End Sub

    ''' <summary>
    ''' 表示期間のTo,From操作中の誤動作を防ぐ
    ''' </summary>
    ''' <param name="sender">[object]イベントの発生元</param>
    ''' <param name="e">[EventArgs]イベントに関連するデータを格納しているイベント データ</param>
    ''' <remarks></remarks>
    Private Sub dtpFrom_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFrom.DropDown

        Try

            ' Suppresses reloads while the calendar is open. dtpFrom_CloseUp restores the flag.
            valueIsChangedFrom = False

        Catch ex As Exception

            Call Me.GetSystemError("dtpFrom_DropDown", ex)

        End Try

    End Sub

    ''' <summary>
    ''' 表示期間からが操作された際に、起動する
    ''' </summary>
    ''' <param name="sender">[object]イベントの発生元</param>
    ''' <param name="e">[EventArgs]イベントに関連するデータを格納しているイベント データ</param>
    ''' <remarks></remarks>
    Private Sub dtpFrom_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpFrom.ValueChanged

        Try

            If valueIsChangedFrom Then
                Call Me.ShowLogList()
            End If

        Catch ex As Exception

            Call Me.GetSystemError("dtpFrom_ValueChanged", ex)

        End Try

    End Sub

    ' 前回ソートした列
    Dim prevSortColumn As Integer = -1

    ''' <summary>
    ''' 表示期間のTo,From操作中の誤動作を防ぐ
    ''' </summary>
    ''' <param name="sender">[object]イベントの発生元</param>
    ''' <param name="e">[EventArgs]イベントに関連するデータを格納しているイベント データ</param>
    ''' <remarks></remarks>
    Private Sub dtpTo_CloseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpTo.CloseUp

        Try

            valueIsChangedTo = True
            ' Same pattern as dtpFrom_CloseUp, applied to the To picker.
            Call Me.dtpTo_ValueChanged(sender, e)

        Catch ex As Exception

            Call Me.GetSystemError("dtpTo_CloseUp", ex)

        End Try

    End Sub

    ''' <summary>
    ''' 表示期間のTo,From操作中の誤動作を防ぐ
    ''' </summary>
    ''' <param name="sender">[object]イベントの発生元</param>
    ''' <param name="e">[EventArgs]イベントに関連するデータを格納しているイベント データ</param>
    ''' <remarks></remarks>
    Private Sub dtpTo_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpTo.DropDown

        Try

            valueIsChangedTo = False

        Catch ex As Exception

            Call Me.GetSystemError("dtpFrom_DropDown", ex)

        End Try

    End Sub

    ''' <summary>
    ''' 表示期間までが操作された際に、起動する
    ''' </summary>
    ''' <param name="sender">[object]イベントの発生元</param>
    ''' <param name="e">[EventArgs]イベントに関連するデータを格納しているイベント データ</param>
    ''' <remarks></remarks>
    Private Sub dtpTo_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpTo.ValueChanged

        Try

            If valueIsChangedTo Then
                Me.ShowLogList()
            End If

        Catch ex As Exception

            Call Me.GetSystemError("dtpTo_ValueChanged", ex)

        End Try

    End Sub

    ''' <summary>
    ''' 履歴リスト一覧の表示
    ''' </summary>
    ''' <remarks>期間を指定して、履歴リストに一覧を表示する</remarks>
    Public Sub ShowLogList()

        ' Only the date part of each picker is used. Zero-padded YYYYMMDD text makes
        ' String.Compare a valid date comparison. A From later than To shows warning Wmsg_0001 and
        ' leaves the list empty instead of loading anything.
        Try
            '開始年月日の設定
            Dim sbFromDay As New System.Text.StringBuilder("")
            sbFromDay.Append(Me.dtpFrom.Value.Year.ToString("0000"))
            sbFromDay.Append(Me.dtpFrom.Value.Month.ToString("00"))
            sbFromDay.Append(Me.dtpFrom.Value.Day.ToString("00"))

            '終了年月日の設定
            Dim sbToDay As New System.Text.StringBuilder("")
            sbToDay.Append(Me.dtpTo.Value.Year.ToString("0000"))
            sbToDay.Append(Me.dtpTo.Value.Month.ToString("00"))
            sbToDay.Append(Me.dtpTo.Value.Day.ToString("00"))

            If (String.Compare(sbFromDay.ToString, sbToDay.ToString) > 0) Then

                Call Common.GetMessage("Wmsg_0001", "")

                Call Me.ClearLogList()

            Else

                JobLog.GetInstance.WriteTraceLog("", "", "格納通知ログリスト更新処理：表示期間(From)" & sbFromDay.ToString & " 表示期間(To)" & sbToDay.ToString, "(ShowLogList)")

                ' Clearing before loading keeps rows from the previous range from mixing with a
                ' new, partial or failed load.
                Call Me.ClearLogList()

                '一覧表示のために、取得できるログ年月日を取得
                If (Not Me.GetLogValue(SetupFile.LogFolderPath, sbFromDay.ToString, sbToDay.ToString)) Then
                    ' SetLogList still runs after this message, so records read before the failure
                    ' are listed.
                    Call Common.GetMessage("Emsg_0009", "")
                End If

                '取得したログデータをリストに追加する
                Call Me.SetLogList()

            End If

        Catch ex As Exception
            Call Me.GetSystemError("ShowLogList", ex)

        End Try

    End Sub

    ''' <summary>
    ''' 列ヘッダーをクリックした時の処理
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub lvwLogList_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwLogList.ColumnClick
        ' Clicking the same header toggles between ascending and descending order. Clicking a
        ' different header starts ascending and remembers that column. prevSortColumn starts at
        ' -1, so the first click on any column always sorts ascending.
        Try

            '--------------------------------------------------------------
            ' リストのソート
            '--------------------------------------------------------------
            If Me.prevSortColumn = e.Column Then
                ' 同じヘッダーがクリックされた場合は現在のソート順を反転させる
                If (Me.lvwLogList.Sorting = System.Windows.Forms.SortOrder.Ascending) Then
                    Me.lvwLogList.Sorting = System.Windows.Forms.SortOrder.Descending
                Else
                    Me.lvwLogList.Sorting = System.Windows.Forms.SortOrder.Ascending
                End If
            Else
                ' 違うヘッダーがクリックされた場合は昇順とする
                Me.lvwLogList.Sorting = System.Windows.Forms.SortOrder.Ascending
                Me.prevSortColumn = e.Column
            End If

            ' A new SortingList is built on each click so it carries the current column and order.
            ' A column outside 0 to 3 keeps whatever sorter was set before, and Sort still runs
            ' with it.
            Select Case e.Column
                Case 0
                    Me.lvwLogList.ListViewItemSorter = New SortingList(e.Column, SortingList.DataTypeEnum.String, Me.lvwLogList.Sorting)
                Case 1
                    Me.lvwLogList.ListViewItemSorter = New SortingList(e.Column, SortingList.DataTypeEnum.String, Me.lvwLogList.Sorting)
                Case 2
                    Me.lvwLogList.ListViewItemSorter = New SortingList(e.Column, SortingList.DataTypeEnum.String, Me.lvwLogList.Sorting)
                Case 3
                    Me.lvwLogList.ListViewItemSorter = New SortingList(e.Column, SortingList.DataTypeEnum.String, Me.lvwLogList.Sorting)
            End Select

            ' ソートする
            Me.lvwLogList.Sort()
        Catch ex As Exception
            Call Me.GetSystemError("lvwLogList_ColumnClick", ex)
        End Try

    End Sub

    ''' <summary>
    ''' タイマーイベントをコントロール
    ''' </summary>
    ''' <param name="sender">[object]イベントの発生元</param>
    ''' <param name="e">[EventArgs]イベントに関連するデータを格納しているイベント データ</param>
    ''' <remarks></remarks>
    Private Sub RefreshTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshTimer.Tick
        ' While flgRefresh is set, the list is reloaded three times: i takes 0, 1 and 2 before the
        ' test i <= 2 fails at 3. Each reload has a 500 ms pause before and after it, so one
        ' request spends about three seconds plus load time inside this handler.
        If LogViewer.flgRefresh Then
            '通知による画面更新

            JobLog.GetInstance.WriteTraceLog("", "", "画面リフレッシュ。", "(RefreshTimer_Tick)")

            Dim i As Integer = 0
            Do
                Threading.Thread.Sleep(500)

                Me.ShowLogList()

                Threading.Thread.Sleep(500)

                i = i + 1
            Loop While i <= 2
            ' Cleared only after all passes, so later ticks do nothing until the flag is set
            ' again.
            LogViewer.flgRefresh = False
        End If

    End Sub

    ''' <summary>
    ''' Writes error 9999 to the error log with the method name and exception message, then passes
    ''' the same detail to Common.GetMessage under Emsg_9999. The method string given by each caller
    ''' is what identifies the failing handler in both places.
    ''' </summary>
    Private Sub GetSystemError(ByVal method As String, ByVal ex As Exception)
        Dim strMessage As String
        strMessage = Common.GetLogMessage("9999")
        JobLog.GetInstance.WriteErrorLog("", "9999", strMessage, "(" & method & ")" & ex.Message)
        Common.GetMessage("Emsg_9999", "(" & method & ")" & ex.Message)
    End Sub

#End Region

#End Region

#Region " 変数定義 "

    ''' <summary>
    ''' 格納通知ログリスト
    ''' </summary>
    ''' <remarks></remarks>
    Private arrLogValue As ArrayList = Nothing

#End Region

End Class
