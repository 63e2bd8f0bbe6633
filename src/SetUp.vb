' Runs the settings dialog: it loads watched-folder entries and general options from the settings
' file into the controls, lets the user add, change, delete and enable folders, and writes
' everything back only after validation passes. Folder entries live in arrFolderList.
' ShowFolderList rebuilds the list view from it and stores each row's position in that list in the
' row's Tag, and every edit handler reads the Tag to find its entry again. Initialize must run
' before any other handler, and ChkInput must pass before SetConfigFile is called. One form
' instance is shared through a static accessor and is released when the form closes.
Option Explicit On 

Imports System.IO

Public Class SetUp
    '設定ファイル情報
    Private sFile As SetupFile
    '監視フォルダ情報リスト
    Private arrFolderList As ArrayList


    ''' <summary>
    ''' アクセサ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared setDisp As SetUp
    ''' <summary>
    ''' Returns the one shared form, creating a fresh one when none exists or the last one was
    ''' disposed, so callers never get a disposed form and never get two live copies.
    ''' </summary>
    Public Overloads Shared ReadOnly Property ViewSetUpDisp() As SetUp
        Get
            ' A closed form can still be referenced here until FormClosing clears the field, so
            ' the IsDisposed test is also needed.
            If setDisp Is Nothing OrElse setDisp.IsDisposed Then
                setDisp = New SetUp
            End If
            Return setDisp
        End Get
    End Property
    ''' <summary>
    ''' True when no usable instance exists, using the same test as the accessor above.
    ''' </summary>
    Public Overloads Shared ReadOnly Property isSetUpClosed() As Boolean
        Get
            If setDisp Is Nothing OrElse setDisp.IsDisposed Then
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        '設定ファイル情報
        sFile = New SetupFile
        ' Entries here can have an empty FolderFromPath. Those are kept as free slots that
        ' btAdd_Click reuses and that ShowFolderList leaves out of the list view.
        arrFolderList = New ArrayList
    End Sub

    ''' <summary>
    ''' フォームロード処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SetUp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' When Initialize fails it has already shown its own message, so the tab selection is
            ' skipped.
            If Not Initialize() Then
                Exit Try
            End If

            tbMain.SelectTab(tp1)

        Catch ex As Exception
            Call GetSystemError("SetUp_Load", ex)
        End Try
    End Sub

    ''' <summary>
    ''' フォームクローズ処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SetUp_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' Clearing the field makes ViewSetUpDisp build a new form next time and makes
            ' isSetUpClosed return True. Any error here is ignored so closing is never blocked.
            arrFolderList.Clear()

            setDisp = Nothing

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' キャンセルボタンクリック時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click
        Try
            'トレースログ
            JobLog.GetInstance.WriteTraceLog("", "", "キャンセルボタンが押下されました。", "(btCancel_Click)")

            ' This is the value a caller of ShowDialog receives. Nothing is written to the
            ' settings file on this path.
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            Call GetSystemError("btCancel_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' OKボタンクリック時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btSetUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSetUp.Click
        ' Validation runs first because ChkInput also copies each row's check state into
        ' arrFolderList. The file is written only after it passes.
        Try
            'トレースログ
            JobLog.GetInstance.WriteTraceLog("", "", "ＯＫボタンが押下されました。", "(btCancel_Click)")

            '入力チェック
            If Not ChkInput() Then
                Exit Try
            End If

            'トレースログ
            JobLog.GetInstance.WriteTraceLog("", "", "設定ファイルへの書込みを開始します。", "")

            '設定ファイルに書き込み
            If SetConfigFile() Then
                JobLog.GetInstance.WriteTraceLog("", "", "設定ファイルへの書込みを終了します。", "")
                ' OK is set and the form closed only when every write succeeded. On failure the
                ' form stays open with the user's edits intact.
                DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If

        Catch ex As Exception
            Call GetSystemError("btSetUp_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' 追加ボタンクリック時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAdd.Click
        ' Opens the folder dialog in add mode, then stores the returned path and message as a new
        ' enabled entry, placed in the first free slot of arrFolderList or appended at the end.
        Dim setFolderDisp As SetFolder
        Dim dgRet As DialogResult
        Dim folderInfoNew As FolderInfo
        Dim blnResult As Boolean
        Dim i As Integer
        Dim folderInfoSlot As FolderInfo

        Try
            'フォルダ設定画面の起動
            setFolderDisp = New SetFolder
            setFolderDisp.FormType = 1

            'トレースログ
            JobLog.GetInstance.WriteTraceLog("", "", "追加ボタンが押下されました。", "(btCancel_Click)")

            '最大数以上の場合
            If lvwFolderList.Items.Count >= CInt(SetupFile.MaxFolderCount) Then
                ' The limit counts visible rows, not list entries, so empty-path slots do not use
                ' up the maximum. For example, with a limit of 3 and entries [A, empty, B], there
                ' are 2 rows and the add is allowed.
                Call Common.GetMessage("Wmsg_0002", "")
                Exit Try
            End If

            'フォルダ設定画面起動
            dgRet = setFolderDisp.ShowDialog()

            If dgRet.Equals(DialogResult.OK) Then

                '新しい設定情報を生成
                folderInfoNew = New FolderInfo
                folderInfoNew.FolderFromPath = setFolderDisp.FolderPath
                ' New entries start enabled, with the program, notify, wait and timeout fields
                ' empty. Only the path and message come from the dialog.
                folderInfoNew.FolderEnabled = "True"
                folderInfoNew.FolderExecProgram = ""
                folderInfoNew.FolderNotify = ""
                folderInfoNew.FolderExecWait = ""
                folderInfoNew.FolderExecTimeout = ""
                folderInfoNew.FolderMessage = setFolderDisp.Message

                ' Stays False unless a free slot is found, in which case nothing is appended.
                blnResult = False

                '空欄があいていればそこに追加する（最大数内）
                For i = 0 To arrFolderList.Count - 1
                    folderInfoSlot = CType(arrFolderList.Item(i), FolderInfo)

                    ' The first entry with an empty path is reused. In the example [A, empty, B],
                    ' the new entry lands at index 1 and the list stays three long.
                    If String.IsNullOrEmpty(folderInfoSlot.FolderFromPath) Then
                        arrFolderList.Item(i) = folderInfoNew
                        blnResult = True
                        Exit For
                    End If
                Next

                '空欄がなければ新たに追加
                If Not blnResult Then
                    ' No free slot was found, so the list grows by one.
                    arrFolderList.Add(folderInfoNew)
                End If

                ' Rebuilding the rows recomputes every Tag, so later edits find the new entry at
                ' its actual index.
                Call Me.ShowFolderList()

            End If
            ' Disposed whether or not the dialog returned OK.
            setFolderDisp.Dispose()

            'リスト一覧選択クリア
            lvwFolderList.SelectedItems.Clear()

        Catch ex As Exception
            Call GetSystemError("btAdd_Click", ex)
        End Try

    End Sub

    ''' <summary>
    ''' 変更ボタンクリック時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btUpdate.Click
        ' Opens the folder dialog in change mode, prefilled from the selected entry, and on OK
        ' writes the new path and message back into that same entry.
        Dim setFolderDisp As SetFolder
        Dim dgRet As DialogResult
        Dim selIndex As Integer
        Dim folderInfoSet As FolderInfo

        Try
            'フォルダ設定画面の起動
            setFolderDisp = New SetFolder
            setFolderDisp.FormType = 2

            'トレースログ
            JobLog.GetInstance.WriteTraceLog("", "", "変更ボタンが押下されました。", "(btCancel_Click)")

            ' Only the first selected row is used.
            If lvwFolderList.SelectedItems.Count < 1 Then
                Call Common.GetMessage("Wmsg_0003", "")
                Exit Try
            End If

            ' The row's Tag holds its arrFolderList index; SetFolder compares against the row index.
            selIndex = CInt(lvwFolderList.SelectedItems(0).Tag)

            ' Indexing by Tag rather than row position matters when empty slots sit before the
            ' row. For example, with entries [A, empty, B], the row for B is row 1 but Tag 2.
            folderInfoSet = CType(arrFolderList.Item(selIndex), FolderInfo)

            setFolderDisp.FolderPath = folderInfoSet.FolderFromPath
            setFolderDisp.Message = folderInfoSet.FolderMessage
            ' The dialog gets the row position, not the list index, as the existing note explains.
            setFolderDisp.SelectIndex = lvwFolderList.SelectedItems(0).Index

            'フォルダ設定画面起動
            dgRet = setFolderDisp.ShowDialog()

            If dgRet.Equals(DialogResult.OK) Then

                '新しい設定情報を生成
                folderInfoSet.FolderFromPath = setFolderDisp.FolderPath
                ' A change re-enables the entry and blanks the program, notify, wait and timeout
                ' fields, whatever they held before.
                folderInfoSet.FolderEnabled = "True"
                folderInfoSet.FolderExecProgram = ""
                folderInfoSet.FolderNotify = ""
                folderInfoSet.FolderExecWait = ""
                folderInfoSet.FolderExecTimeout = ""
                folderInfoSet.FolderMessage = setFolderDisp.Message

                '配列中の該当インデックスのものを置換
                arrFolderList.Item(selIndex) = folderInfoSet

                ' The rows are redrawn so the changed path and message show, and the check box
                ' shows the reset enabled flag.
                Call Me.ShowFolderList()

            End If
            setFolderDisp.Dispose()

            'リストの一覧クリア
            lvwFolderList.SelectedItems.Clear()
        Catch ex As Exception
            Call GetSystemError("btUpdate_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' 削除ボタンクリック時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDelete.Click
        ' Removes the selected entry from arrFolderList after a Yes confirmation. The file changes
        ' only when OK is pressed later.
        Dim dgRet As DialogResult
        Dim selIndex As Integer
        Try
            'トレースログ
            JobLog.GetInstance.WriteTraceLog("", "", "削除ボタンが押下されました。", "(btCancel_Click)")

            If lvwFolderList.SelectedItems.Count < 1 Then

                Call Common.GetMessage("Wmsg_0003", "")

                Exit Try

            End If

            '削除前確認
            dgRet = Common.GetMessage("Amsg_0002", "")

            If dgRet.Equals(DialogResult.Yes) Then

                selIndex = CInt(lvwFolderList.SelectedItems(0).Tag)

                ' RemoveAt shifts every later entry down by one. For example, deleting B from [A,
                ' B, C] leaves [A, C], so C's old Tag of 2 is no longer valid.
                arrFolderList.RemoveAt(selIndex)

                ' The rebuild is required right away because it gives the remaining rows their new
                ' Tags.
                Call Me.ShowFolderList()

            End If

            'リスト一覧選択クリア
            lvwFolderList.SelectedItems.Clear()
        Catch ex As Exception
            Call GetSystemError("btDelete_Click", ex)
        End Try

    End Sub

    ''' <summary>
    ''' 初期処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Initialize() As Boolean

        ' Loads the folder list and every option into the controls. It returns False, after a
        ' message, when the file is missing or reading fails.
        Try
            '設定ファイルの存在確認
            '設定ファイル格納パスの取得
            Dim CnfPath = Common.GetMyDocPath() + "\" + Constant.FILE_CONFIG_NAME

            If Not IO.File.Exists(CnfPath) Then
                ' Without the settings file the whole application is asked to exit, not just this
                ' form.
                Call Common.GetMessage("Emsg_0002", "")
                Application.Exit()
                Return False
            End If

            'フォルダ情報リストを取得
            If Not GetFolderList() Then
                ' GetFolderList has already reported the error, so the options are left unfilled.
                Return False
            End If

            'ListBoxにフォルダ情報を表示
            Call ShowFolderList()

            'トレースログ
            JobLog.GetInstance.WriteTraceLog("", "", "設定ファイル内容の取得開始", "(Initialize)")

            'フォルダ監視間隔
            txFolderPollingTime.Text = SetupFile.FolderInterval

            '格納を音で知らせる
            If String.Compare(SetupFile.SendSound, "True", True) = 0 Then
                ' The comparison ignores case, so "true" or "TRUE" also count as on. Any other
                ' value, including empty, counts as off.
                cbAlartSound.Checked = True
            Else
                cbAlartSound.Checked = False
            End If

            'サウンド種別(格納)　0:システム音 1:サウンドファイル
            If String.Compare(SetupFile.SendSoundType, "0", True) = 0 Then
                ' Only "0" selects the system beep. Any other stored value selects the sound-file
                ' option.
                opSystemBeepAl.Checked = True
                opSoundFileAl.Checked = False
            Else
                opSystemBeepAl.Checked = False
                opSoundFileAl.Checked = True
            End If

            'サウンドファイル(格納)
            txSoundFilePathAl.Text = SetupFile.SendSoundFile

            'エラーを音で知らせる
            If String.Compare(SetupFile.ErrorSound, "True", True) = 0 Then
                cbErrorSound.Checked = True
            Else
                cbErrorSound.Checked = False
            End If

            'サウンド種別(エラー)　0:システム音 1:サウンドファイル
            If String.Compare(SetupFile.ErrorSoundType, "0", True) = 0 Then
                opSystemBeepEr.Checked = True
                opSoundFileEr.Checked = False
            Else
                opSystemBeepEr.Checked = False
                opSoundFileEr.Checked = True
            End If

            'サウンドファイル(エラー)
            txSoundFilePathEr.Text = SetupFile.ErrorSoundFile

            'ログ保存期間
            txLogSaveDay.Text = SetupFile.LogSaveDay

            'フォルダ存在確認時間
            txFolderExistTime.Text = SetupFile.FolderExistTime

            'ポップアップ通知
            If String.Compare(SetupFile.PopupNotify.ToString, "True", True) = 0 Then
                cbPopupNotify.Checked = True
            Else
                cbPopupNotify.Checked = False
            End If

            ' These run last because the radio assignments above raise CheckedChanged and can turn
            ' the browse buttons on. These calls turn them off again when the matching sound check
            ' box is unchecked.
            Call SelectAlartSound()

            Call SelectErrorSound()

            'トレースログ
            JobLog.GetInstance.WriteTraceLog("", "", "設定ファイル内容の取得終了", "(Initialize)")

            Return True
        Catch ex As Exception
            Call GetSystemError("Initialize", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' フォルダ情報リスト取得
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetFolderList() As Boolean
        ' Rebuilds arrFolderList from the settings file, copying each field into a new FolderInfo,
        ' for up to MaxFolderCount entries. It returns False only on an unexpected error.
        Dim i As Integer
        Dim fInfo As FolderInfo

        Try

            'リスト一覧クリア
            Call ClearLogList()

            ' Both the rows and the list are emptied first, so a reload never keeps stale entries.
            arrFolderList.Clear()

            If sFile.GetFolderCount = 0 Then
                ' With zero stored folders the list stays empty, and btAdd_Click will append.
                Return True
            End If

            '指定数分をリストに読込(設定ファイル)
            For i = 0 To SetupFile.MaxFolderCount - 1
                ' The loop stops at whichever is smaller, the stored count or the maximum. For
                ' example, with 5 stored and a maximum of 3, only entries 0 to 2 are read.
                If i < sFile.GetFolderCount Then
                    Try
                        ' If reading an entry raises ArgumentNullException, that entry is left out
                        ' and the loop goes on to the next index.
                        fInfo = New FolderInfo
                        fInfo.FolderFromPath = sFile.GetFolderInfo(i).FolderFromPath
                        fInfo.FolderEnabled = sFile.GetFolderInfo(i).FolderEnabled
                        fInfo.FolderExecProgram = sFile.GetFolderInfo(i).FolderExecProgram
                        fInfo.FolderExecWait = sFile.GetFolderInfo(i).FolderExecWait
                        fInfo.FolderExecTimeout = sFile.GetFolderInfo(i).FolderExecTimeout
                        fInfo.FolderNotify = sFile.GetFolderInfo(i).FolderNotify
                        fInfo.FolderMessage = sFile.GetFolderInfo(i).FolderMessage

                        ' Entries with an empty path are added too, and later act as free slots.
                        arrFolderList.Add(fInfo)

                    Catch ex As ArgumentNullException
                    End Try
                End If
            Next

            Return True
        Catch ex As Exception
            Call GetSystemError("GetFolderList", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' フォルダ一覧表示処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowFolderList()
        ' Redraws the list view from arrFolderList, with one row per entry that has a path. Each
        ' row shows the path and message, its check box shows the enabled flag, and its Tag holds
        ' the entry's index.
        Dim fInfo As FolderInfo
        Dim lvwItem As ListViewItem

        Try
            'リスト一覧クリア
            Call ClearLogList()
            ' Check boxes are turned on here because the row check state is how the user edits the
            ' enabled flag.
            lvwFolderList.CheckBoxes = True

            For Each fInfo In arrFolderList

                'パス未設定の場合スキップ
                If String.IsNullOrEmpty(fInfo.FolderFromPath) Then
                    ' Empty-path slots get no row, which is why row positions and list indexes can
                    ' differ.
                    Continue For
                End If

                lvwItem = New ListViewItem

                '有効チェック
                If String.Compare(fInfo.FolderEnabled, "True", True) = 0 Then
                    lvwItem.Checked = True
                Else
                    lvwItem.Checked = False
                End If

                lvwItem.Text = fInfo.FolderFromPath
                lvwItem.SubItems.Add(fInfo.FolderMessage)
                ' The Tag is set before the row is added to the view, so any ItemChecked raised
                ' for the row already has its list index.
                lvwItem.Tag = arrFolderList.IndexOf(fInfo)

                Me.lvwFolderList.Items.Add(lvwItem)
            Next

        Catch ex As Exception
            Call GetSystemError("ShowFolderList", ex)
        End Try
    End Sub

    ''' <summary>
    ''' フォルダ一覧のチェック変更時
    ''' </summary>
    ''' <remarks>The flag goes to arrFolderList at once, so a list rebuilt by add, change or delete keeps it.</remarks>
    Private Sub lvwFolderList_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvwFolderList.ItemChecked
        Try
            ' The Tag gives the list index directly. The string "True" or "False" matches what
            ' ShowFolderList and the settings file compare against.
            CType(arrFolderList.Item(CInt(e.Item.Tag)), FolderInfo).FolderEnabled = If(e.Item.Checked, "True", "False")
        Catch ex As Exception
            Call GetSystemError("lvwFolderList_ItemChecked", ex)
        End Try
    End Sub

    ''' <summary>
    ''' リスト削除処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ClearLogList() As Boolean
        ' Removes all rows, used before every rebuild. It returns False only if clearing throws.
        Try
            '一旦表示を全消去
            lvwFolderList.Items.Clear()

            Return True
        Catch ex As Exception
            Call GetSystemError("ClearLogList", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 格納通知でのサウンドを使用するチェックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cbAlartSound_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAlartSound.CheckedChanged
        Try
            ' Errors here are dropped silently. SelectAlartSound reports its own errors.
            Call SelectAlartSound()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 格納通知でのサウンドを使用するのチェック有無
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SelectAlartSound()
        Try

            ' When sound is on, both radios are enabled and the browse button follows whichever
            ' radio is selected.
            If cbAlartSound.Checked Then
                opSystemBeepAl.Enabled = True
                opSoundFileAl.Enabled = True

                Call SelectSoundTypeAl()
            Else
                ' When sound is off, the radios and the browse button are disabled. The path text
                ' box keeps its value.
                opSystemBeepAl.Enabled = False
                opSoundFileAl.Enabled = False
                btSoundFilePathAl.Enabled = False
            End If
        Catch ex As Exception
            Call GetSystemError("SelectAlartSound", ex)
        End Try
    End Sub

    ''' <summary>
    ''' エラー通知でのサウンドを使用するチェックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cbErrorSound_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbErrorSound.CheckedChanged
        Try
            Call SelectErrorSound()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' エラー通知でのサウンドを使用するのチェック有無
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SelectErrorSound()
        Try
            If cbErrorSound.Checked Then
                opSystemBeepEr.Enabled = True
                opSoundFileEr.Enabled = True

                Call SelectSoundTypeEr()
            Else
                opSystemBeepEr.Enabled = False
                opSoundFileEr.Enabled = False
                btSoundFilePathEr.Enabled = False
            End If
        Catch ex As Exception
            Call GetSystemError("SelectErrorSound", ex)
        End Try
    End Sub

    ''' <summary>
    ''' システムビープ音を使用するチェック処理（格納通知）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub opSystemBeepAl_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opSystemBeepAl.CheckedChanged
        Try
            Call SelectSoundTypeAl()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' サウンドファイルを使用するのチェック処理（格納通知）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub opSoundFileAl_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opSoundFileAl.CheckedChanged
        Try
            Call SelectSoundTypeAl()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' サウンド出力タイプチェック処理（格納通知）
    ''' </summary>
    ''' <remarks>チェックによる制御</remarks>
    Private Sub SelectSoundTypeAl()

        Try

            ' The browse button is enabled only when the sound-file radio is the one selected. If
            ' both or neither are checked, as can happen briefly while one radio updates, the
            ' button is left as it was.
            If opSystemBeepAl.Checked AndAlso Not opSoundFileAl.Checked Then
                btSoundFilePathAl.Enabled = False
            ElseIf Not opSystemBeepAl.Checked AndAlso opSoundFileAl.Checked Then
                btSoundFilePathAl.Enabled = True
            End If

        Catch ex As Exception
            Call GetSystemError("SelectSoundTypeAl", ex)
        End Try
    End Sub

    ''' <summary>
    ''' システムビープ音を使用するチェック処理（エラー通知）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub opSystemBeepEr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opSystemBeepEr.CheckedChanged
        Try
            Call SelectSoundTypeEr()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' サウンドファイルを使用するチェック処理（エラー通知）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub opSoundFileEr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opSoundFileEr.CheckedChanged
        Try
            Call SelectSoundTypeEr()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' サウンド出力タイプチェック処理（エラー通知）
    ''' </summary>
    ''' <remarks>チェックによる制御</remarks>
    Private Sub SelectSoundTypeEr()
        Try
            ' Same rule as SelectSoundTypeAl, applied to the error-sound controls.
            If opSystemBeepEr.Checked AndAlso Not opSoundFileEr.Checked Then
                btSoundFilePathEr.Enabled = False
            ElseIf Not opSystemBeepEr.Checked AndAlso opSoundFileEr.Checked Then
                btSoundFilePathEr.Enabled = True
            End If

        Catch ex As Exception
            Call GetSystemError("SelectSoundTypeEr", ex)
        End Try
    End Sub

    ''' <summary>
    ''' サウンドファイル参照ボタンのクリック処理（格納通知）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btSoundFilePathAl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSoundFilePathAl.Click
        Try
            ' Exceptions are rethrown to the caller here rather than reported through
            ' GetSystemError.
            Call SetFileBrowser(txSoundFilePathAl.Text, txSoundFilePathAl)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' サウンドファイル参照ボタンのクリック処理（エラー通知）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btSoundFilePathEr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSoundFilePathEr.Click
        Try
            Call SetFileBrowser(txSoundFilePathEr.Text, txSoundFilePathEr)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' ファイル選択画面の表示
    ''' </summary>
    ''' <param name="defFile">デフォルトファイル設定パス</param>
    ''' <param name="textObj">変更対象TextBoxオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub SetFileBrowser(ByVal defFile As String,
                                     ByRef textObj As TextBox)

        ' Shows an open-file dialog limited to .wav files. When the user picks a file, its full
        ' path is written into the given text box.
        Dim objBrowser As OpenFileDialog

        objBrowser = New OpenFileDialog

        Try

            '既にファイルが設定されていればそれを初期位置にする
            If File.Exists(defFile) Then

                ' The current path is used as the starting point only when that file exists.
                ' Otherwise the dialog opens with its defaults.
                objBrowser.FileName = Path.GetFileName(defFile)

                objBrowser.InitialDirectory = Path.GetDirectoryName(defFile)
            End If

            'はじめのファイル名指定
            objBrowser.Filter = "サウンド(*.wav)|*.wav"

            objBrowser.FilterIndex = 0

            'タイトル
            objBrowser.Title = "サウンドファイルを選択してください"

            '現在のディレクトリを復元するようにする
            objBrowser.RestoreDirectory = True

            'ダイアログを表示する
            If objBrowser.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

                ' The text box is changed only on OK. Cancelling leaves the previous path as it
                ' was.
                textObj.Text = objBrowser.FileName

            End If
        Catch ex As Exception
            Throw ex
        Finally
            ' The dialog is disposed in every case, including when ShowDialog throws.
            objBrowser.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' 入力チェック処理
    ''' </summary>
    ''' <returns>True:チェックOK False:エラーあり</returns>
    ''' <remarks></remarks>
    Private Function ChkInput() As Boolean
        ' Checks every row and field, showing one message and returning False at the first
        ' problem. Along the way it copies each row's check state into its list entry.
        Dim fInfo As FolderInfo
        Dim i As Integer
        Dim folder As ListViewItem
        Dim fPath As String
        Dim fMsg As String

        Try
            'フォルダ情報のチェック
            For i = 0 To lvwFolderList.Items.Count - 1
                'フォルダ情報の取得（パスと通知）

                folder = lvwFolderList.Items(i)

                ' The number in the message is the row number plus one, not the list index. For
                ' example, the second visible row is reported as 2 even when it is entry 3 in the
                ' list.
                fPath = folder.Text

                'パスの存在確認
                If String.IsNullOrEmpty(fPath) Then
                    Call Common.GetMessage("Wmsg_0004", "監視フォルダ" & (i + 1).ToString)
                    Return False
                End If

                'フォルダ実在チェック
                If Not IO.Directory.Exists(fPath) Then
                    ' The folder must exist when OK is pressed, not merely be non-empty.
                    Call Common.GetMessage("Wmsg_0004", "監視フォルダ" & (i + 1).ToString)
                    Return False
                End If

                ' Sub-item 1 is the message column that ShowFolderList adds after the path.
                fMsg = folder.SubItems(1).Text

                If String.IsNullOrEmpty(fMsg) Then
                    Call Common.GetMessage("Wmsg_0004", "通知メッセージ" & (i + 1).ToString)
                    Return False
                End If

                ' The row's Tag holds its arrFolderList index, since rows for empty paths are skipped.
                fInfo = CType(arrFolderList.Item(CInt(folder.Tag)), FolderInfo)

                If IsNothing(fInfo) Then
                    fInfo.FolderEnabled = ""
                Else
                    ' The row check box is the only place the user edits the enabled flag.
                    ' ItemChecked keeps arrFolderList in step, and it is copied once more here
                    ' before SetConfigFile.
                    If folder.Checked Then
                        fInfo.FolderEnabled = "True"
                    Else
                        fInfo.FolderEnabled = "False"
                    End If
                End If
            Next

            'フォルダ監視間隔のチェック
            If Not Common.ChkformatNumerical(txFolderPollingTime.Text, 10, 300) Then
                '数値でない場合エラーメッセージ表示
                Call Common.GetMessage("Wmsg_0004", "フォルダ監視間隔")
                ' The polling interval is checked against 10 and 300.
                Return False
            End If

            '対象ファイルが存在しないの場合エラーメッセージ表示
            If cbAlartSound.Checked Then
                If opSoundFileAl.Checked Then
                    ' A sound file is required only when that sound is on and the file option is
                    ' selected. With the beep option, any text in the path box is ignored.
                    If Not File.Exists(txSoundFilePathAl.Text) Then
                        Call Common.GetMessage("Wmsg_0004", "サウンドファイル(格納通知)")
                        Return False
                    End If
                End If
            End If

            '対象ファイルが存在しないの場合エラーメッセージ表示
            If cbErrorSound.Checked Then
                If opSoundFileEr.Checked Then
                    If Not File.Exists(txSoundFilePathEr.Text) Then
                        Call Common.GetMessage("Wmsg_0004", "サウンドファイル(エラー通知)")
                        Return False
                    End If
                End If
            End If

            'ログファイル保存期間のチェック
            '数値でない場合エラーメッセージ表示
            If Not Common.ChkformatNumerical(txLogSaveDay.Text, 1, 99) Then
                ' The log retention period is checked against 1 and 99.
                Call Common.GetMessage("Wmsg_0004", "ログファイル保存期間")
                Return False
            End If

            'フォルダ存在チェック時間
            If Not Common.ChkformatNumerical(txFolderExistTime.Text, 5, 60) Then
                ' The folder existence check time is checked against 5 and 60.
                Call Common.GetMessage("Wmsg_0004", "フォルダ存在確認時間")
                Return False
            End If

            ' Rows checked before a later failure keep their copied flags, which is harmless
            ' because ItemChecked already keeps them in step.
            Return True
        Catch ex As Exception
            Call GetSystemError("ChkInput", ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' XMLファイルへの書込み
    ''' </summary>
    ''' <returns>True:書込み成功 False:書込み失敗</returns>
    ''' <remarks></remarks>
    Private Function SetConfigFile() As Boolean
        ' Writes the folder slots first, then each option under its own key. It stops at the first
        ' failed write, shows which key failed, and leaves later keys unwritten.
        Dim strSettingItems As String = ""

        Try
            'フォルダリスト配列を設定ファイルに書き込む
            If Not SetFolderInfoConfig(sFile) Then
                ' SetFolderInfo has already shown the message for the failed key.
                Return False
            End If

            'フォルダ監視間隔
            If Not sFile.WriteConfigFile("", SetupFile.FOLDER_INTERVAL, txFolderPollingTime.Text) Then
                Call Common.GetMessage("Emsg_0011", SetupFile.FOLDER_INTERVAL)
                Return False
            End If

            '格納を音で知らせる
            If cbAlartSound.Checked Then
                strSettingItems = "True"
            Else
                strSettingItems = "False"
            End If
            If Not sFile.WriteConfigFile("", SetupFile.SEND_SOUND, strSettingItems) Then
                Call Common.GetMessage("Emsg_0011", SetupFile.SEND_SOUND)
                Return False
            End If

            'サウンド種別(格納)　0:システム音 1:サウンドファイル
            If opSystemBeepAl.Checked Then
                ' The system beep is stored as "0" and a sound file as "1", matching how
                ' Initialize reads the value back.
                strSettingItems = "0"
            ElseIf opSoundFileAl.Checked Then
                strSettingItems = "1"
            End If
            If Not sFile.WriteConfigFile("", SetupFile.SEND_SOUND_TYPE, strSettingItems) Then
                Call Common.GetMessage("Emsg_0011", SetupFile.SEND_SOUND_TYPE)
                Return False
            End If

            'サウンドファイルを使用するチェック処理（格納通知）
            If opSoundFileAl.Checked Then
                'サウンドファイル(格納)指定がある場合のみ書き込み
                If Not sFile.WriteConfigFile("", SetupFile.SEND_SOUND_FILE, txSoundFilePathAl.Text) Then
                    ' The path is written only when the file option is selected. With the beep
                    ' option, the stored path is left unchanged.
                    Call Common.GetMessage("Emsg_0011", SetupFile.SEND_SOUND_FILE)
                    Return False
                End If
            End If

            'エラーを音で知らせる
            If cbErrorSound.Checked Then
                strSettingItems = "True"
            Else
                strSettingItems = "False"
            End If
            If Not sFile.WriteConfigFile("", SetupFile.ERROR_SOUND, strSettingItems) Then
                Call Common.GetMessage("Emsg_0011", SetupFile.ERROR_SOUND)
                Return False
            End If

            'サウンド種別(エラー)　0:システム音 1:サウンドファイル
            If opSystemBeepEr.Checked Then
                strSettingItems = "0"
            ElseIf opSoundFileEr.Checked Then
                strSettingItems = "1"
            End If
            If Not sFile.WriteConfigFile("", SetupFile.ERROR_SOUND_TYPE, strSettingItems) Then
                Call Common.GetMessage("Emsg_0011", SetupFile.ERROR_SOUND_TYPE)
                Return False
            End If

            'サウンドファイルを使用するチェック処理（エラー通知）
            If opSoundFileEr.Checked Then
                'サウンドファイル(エラー)指定がある場合のみ書き込み
                If Not sFile.WriteConfigFile("", SetupFile.ERROR_SOUND_FILE, txSoundFilePathEr.Text) Then
                    Call Common.GetMessage("Emsg_0011", SetupFile.ERROR_SOUND_FILE)
                    Return False
                End If
            End If

            'ログ保存期間
            If Not sFile.WriteConfigFile("", SetupFile.LOG_SAVE_DAY, txLogSaveDay.Text) Then
                Call Common.GetMessage("Emsg_0011", SetupFile.LOG_SAVE_DAY)
                Return False
            End If

            'フォルダ存在チェック時間
            If Not sFile.WriteConfigFile("", SetupFile.FOLDER_EXIST_TIME, txFolderExistTime.Text) Then
                Call Common.GetMessage("Emsg_0011", SetupFile.FOLDER_EXIST_TIME)
                Return False
            End If

            'ポップアップ通知するチェック処理
            If cbPopupNotify.Checked Then
                ' Stored as "True" or "False", which Initialize compares without regard to case.
                If Not sFile.WriteConfigFile("", SetupFile.POPUP_NOTIFY, "True") Then
                    Call Common.GetMessage("Emsg_0011", SetupFile.POPUP_NOTIFY)
                    Return False
                End If
            Else
                If Not sFile.WriteConfigFile("", SetupFile.POPUP_NOTIFY, "False") Then
                    Call Common.GetMessage("Emsg_0011", SetupFile.POPUP_NOTIFY)
                    Return False
                End If
            End If

            ' Reached only after every write above succeeded.
            Return True
        Catch ex As Exception
            Call GetSystemError("SetConfigFile", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 各フォルダ設定ファイル書き込み処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SetFolderInfo(ByRef sFile As SetupFile,
                                   index As Integer,
                                   strKey As String,
                                   strValue As String,
                                   strComment As String) As Boolean
        ' Writes one field of one folder slot under a key numbered from 1. It overwrites the key
        ' when the file already holds more than index folders, and otherwise appends it with the
        ' given comment.
        Dim strNumberedKey As String
        Try

            ' The index is zero-based but keys are one-based. For example, index 0 with base key K
            ' gives K1, and index 2 gives K3.
            strNumberedKey = String.Format("{0}{1}", strKey, (index + 1).ToString)

            '一旦該当処理がすでにある場合
            If sFile.GetFolderCount > index Then

                '指定項目書き込み
                If Not sFile.WriteConfigFile("", strNumberedKey, strValue) Then

                    ' The overwrite path, used when slot index + 1 already exists in the file.
                    Call Common.GetMessage("Emsg_0011", strNumberedKey)

                    Return False

                End If
            Else
                ' The append path, used for slots beyond the stored count. The comment text goes
                ' in with the new key.
                If Not sFile.AppendConfigFile(strNumberedKey, strValue, strComment) Then
                    Call Common.GetMessage("Emsg_0011", strNumberedKey)
                    Return False
                End If
            End If

            Return True
        Catch ex As Exception
            Call GetSystemError("SetFolderInfo", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 各フォルダ設定ファイル書き込み処理
    ''' </summary>
    ''' <param name="sFile"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SetFolderInfoConfig(ByRef sFile As SetupFile) As Boolean
        ' Writes all seven fields for every slot up to MaxFolderCount. Slots past the end of
        ' arrFolderList are written with empty strings.
        Dim i As Integer
        Dim fInfo As FolderInfo

        Try

            'フォルダ情報リストを取得
            '指定数分をリストに書込
            For i = 0 To CInt(SetupFile.MaxFolderCount) - 1

                'フォルダ設定がある場合
                If arrFolderList.Count > i Then

                    ' The list position becomes the slot number, so the first entry goes to keys
                    ' ending in 1.
                    fInfo = CType(arrFolderList(i), FolderInfo)

                    '書込実行
                    If Not SetFolderInfo(sFile, i, SetupFile.FOLDER_FROM_PATH, fInfo.FolderFromPath, SetupFile.XML_FOLDER_FROM_PATH_MSG) Then
                        Return False
                    End If

                    If Not SetFolderInfo(sFile, i, SetupFile.FOLDER_ENABLED, fInfo.FolderEnabled, SetupFile.XML_MAX_FOLDER_ENABLED_MSG) Then
                        Return False
                    End If

                    If Not SetFolderInfo(sFile, i, SetupFile.FOLDER_EXECPROGRAM, fInfo.FolderExecProgram, SetupFile.XML_FOLDER_EXECPROGRAM_MSG) Then
                        Return False
                    End If

                    If Not SetFolderInfo(sFile, i, SetupFile.FOLDER_EXECWAIT, fInfo.FolderExecWait, SetupFile.XML_FOLDER_EXECWAIT_MSG) Then
                        Return False
                    End If

                    If Not SetFolderInfo(sFile, i, SetupFile.FOLDER_EXECTIMEOUT, fInfo.FolderExecTimeout, SetupFile.XML_FOLDER_EXECTIMEOUT_MSG) Then
                        Return False
                    End If

                    If Not SetFolderInfo(sFile, i, SetupFile.FOLDER_NOTIFY, fInfo.FolderNotify, SetupFile.XML_FOLDER_NOTIFY_MSG) Then
                        Return False
                    End If

                    If Not SetFolderInfo(sFile, i, SetupFile.FOLDER_MESSAGE, fInfo.FolderMessage, SetupFile.XML_FOLDER_MSG) Then
                        Return False
                    End If
                Else

                    ' Blank writes make a slot freed by a delete read back as an empty-path entry
                    ' instead of keeping its old values. For example, after [A, B, C] becomes [A,
                    ' C] and the maximum is 3, slot 3 is written empty.
                    If Not SetFolderInfo(sFile, i, SetupFile.FOLDER_FROM_PATH, "", SetupFile.XML_FOLDER_FROM_PATH_MSG) Then
                        Return False
                    End If

                    If Not SetFolderInfo(sFile, i, SetupFile.FOLDER_ENABLED, "", SetupFile.XML_MAX_FOLDER_ENABLED_MSG) Then
                        Return False
                    End If

                    If Not SetFolderInfo(sFile, i, SetupFile.FOLDER_EXECPROGRAM, "", SetupFile.XML_FOLDER_EXECPROGRAM_MSG) Then
                        Return False
                    End If

                    If Not SetFolderInfo(sFile, i, SetupFile.FOLDER_EXECWAIT, "", SetupFile.XML_FOLDER_EXECWAIT_MSG) Then
                        Return False
                    End If

                    If Not SetFolderInfo(sFile, i, SetupFile.FOLDER_EXECTIMEOUT, "", SetupFile.XML_FOLDER_EXECTIMEOUT_MSG) Then
                        Return False
                    End If

                    If Not SetFolderInfo(sFile, i, SetupFile.FOLDER_NOTIFY, "", SetupFile.XML_FOLDER_NOTIFY_MSG) Then
                        Return False
                    End If

                    If Not SetFolderInfo(sFile, i, SetupFile.FOLDER_MESSAGE, "", SetupFile.XML_FOLDER_MSG) Then
                        Return False
                    End If

                End If
            Next

            ' Reached only when all slots were written.
            Return True
        Catch ex As Exception
            Call GetSystemError("SetFolderInfoConfig", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' エラーメッセージ出力 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetSystemError(ByVal method As String, ByVal ex As Exception)
        ' Logs the error under code 9999 and shows the user a message, both naming the method and
        ' the exception text. Any failure while reporting is swallowed, so this never throws back
        ' into a caller's Catch block.
        Try
            Dim message As String
            message = Common.GetLogMessage("9999")
            JobLog.GetInstance.WriteErrorLog("", "9999", message, "(" & method & ")" & ex.Message)
            Common.GetMessage("Emsg_9999", "(" & method & ")" & ex.Message)
        Catch ex1 As Exception

        End Try
    End Sub

End Class
