Imports System.Reflection

''' <summary>The history, options, folder and version dialogs, shown in this process.</summary>
Public Class DialogTests

    ''' <summary>
    ''' Reads the third column, the file name, of every row of the history list in the order shown,
    ''' so the asserts below check both which rows are listed and how they are sorted.
    ''' </summary>
    Private Shared Function FileNames(viewer As LogViewer) As String()
        Return viewer.lvwLogList.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(2).Text).ToArray()
    End Function

    <Fact>
    Public Sub HistoryListsTheChosenDaysSortsByAColumnAndWarnsWhenFromIsAfterTo()
        ' The notify log goes to a new folder whose files are kept 30 days, and
        ' SetupFile.LogFolderPath points the viewer at that same folder.
        Dim logDir = NewFolder()
        Assert.Equal(0, NotifyLog.GetInstance().CreateLog(logDir, "30"))
        SetupFile.LogFolderPath = logDir
        Assert.Equal(0, NotifyLog.GetInstance().WriteLog("/in/経理", "昨日の請求書.pdf"))
        ' Renaming today's file to yesterday's name dates the first line a day back. The later
        ' writes then go to a new file for today, so the folder holds two days, with the
        ' Japanese-named file alone on the earlier one.
        File.Move(Path.Combine(logDir, "ISN_Notify_" & Today() & ".log"),
                  Path.Combine(logDir, "ISN_Notify_" & Date.Now.AddDays(-1).ToString("yyyyMMdd") & ".log"))
        NotifyLog.GetInstance().WriteLog("/in/経理", "b.pdf")
        NotifyLog.GetInstance().WriteLog("/in/営業", "a.pdf")

        Dim ui As New UiThread
        Dim todayOnly As String() = Nothing, bothDays As String() = Nothing, sorted As String() = Nothing
        Dim reversed As String() = Nothing, afterWarning As Integer
        ui.Run(Sub()
                   Dim viewer = LogViewer.ViewLogViewerDisp
                   viewer.Show()
                   ' Right after Show the range covers only today, so todayOnly is b.pdf then
                   ' a.pdf, in the order they were written.
                   todayOnly = FileNames(viewer)
                   ' Setting From back a day reloads the list: bothDays starts with yesterday's
                   ' file, then today's two.
                   viewer.dtpFrom.Value = Date.Now.AddDays(-1)
                   bothDays = FileNames(viewer)
                   ' The column-click handler is not public, so it is reached by reflection and
                   ' called with column 2, the file-name column. The first call sorts ascending:
                   ' a.pdf, b.pdf, then the Japanese name. The second call on the same column
                   ' turns that order round.
                   Dim columnClick = GetType(LogViewer).GetMethod("lvwLogList_ColumnClick", BindingFlags.NonPublic Or BindingFlags.Instance)
                   columnClick.Invoke(viewer, {viewer.lvwLogList, New ColumnClickEventArgs(2)})
                   sorted = FileNames(viewer)
                   columnClick.Invoke(viewer, {viewer.lvwLogList, New ColumnClickEventArgs(2)})
                   reversed = FileNames(viewer)
                   ' A From date after today is refused: the viewer shows its invalid-period
                   ' message, which the UiThread answers, and empties the list, so afterWarning is
                   ' 0.
                   viewer.dtpFrom.Value = Date.Now.AddDays(1)
                   afterWarning = viewer.lvwLogList.Items.Count
                   viewer.Close()
               End Sub)
        Assert.Equal({"b.pdf", "a.pdf"}, todayOnly)
        Assert.Equal({"昨日の請求書.pdf", "b.pdf", "a.pdf"}, bothDays)
        Assert.Equal({"a.pdf", "b.pdf", "昨日の請求書.pdf"}, sorted)
        Assert.Equal({"昨日の請求書.pdf", "b.pdf", "a.pdf"}, reversed)
        ' Exactly one message in the whole run, so loading, widening and sorting raised none.
        Assert.Equal({"ログ表示期間の入力が不正です。"}, ui.Messages)
        Assert.Equal(0, afterWarning)
    End Sub

    <Fact>
    Public Sub OptionsShowTheFileAndOkWritesTheChangesAndTheAddedFolder()
        ' The SetupFile below is made without TestConfigFilePath, so it reads the settings file in
        ' this emptied Documents folder, the one this test writes and checks.
        Dim docs = CleanDocuments()
        Dim config = docs & "\" & Constant.FILE_CONFIG_NAME
        Dim first = NewFolder(), added = NewFolder(), third = NewFolder()
        ' The second slot is empty, so the file's third folder is the list's second row.
        WriteSettings(config, "Folder.FromPath1", first, "Folder.Enabled1", "True", "Folder.Message1", "一番目",
                      "Folder.FromPath3", third, "Folder.Enabled3", "True", "Folder.Message3", "三番目",
                      "FolderPollingInterval", "20")
        ' Each 200 ms tick of the UiThread timer passes every open form that is not a message box
        ' to this handler. Once the folder dialog opened by Add is visible, it is filled with the
        ' new folder and confirmed.
        Dim ui As New UiThread With {.OnTick = Sub(f)
                                                   Dim folder = TryCast(f, SetFolder)
                                                   If folder IsNot Nothing AndAlso folder.Visible Then
                                                       folder.txFolderPath.Text = added
                                                       folder.txMessage.Text = "追加したフォルダ"
                                                       folder.btOk.PerformClick()
                                                   End If
                                               End Sub}
        ' Yes confirms the deletion prompt.
        ui.Answer = DialogResult.Yes
        Dim shownInterval As String = Nothing, result As DialogResult
        ui.Run(Sub()
                   Dim sf As New SetupFile()
                   Assert.True(sf.ReadConfigFile() AndAlso sf.ChkInputValue())
                   Dim dialog = SetUp.ViewSetUpDisp
                   ' The clicks run in Shown, after the dialog has filled its controls. The
                   ' interval is read before it is overwritten, row 0 (the file's first folder) is
                   ' unchecked and row 1 (the file's third folder) is deleted. Then a folder is
                   ' added, and SetUp saves and closes with OK.
                   AddHandler dialog.Shown, Sub()
                                                shownInterval = dialog.txFolderPollingTime.Text
                                                dialog.txFolderPollingTime.Text = "45"
                                                dialog.txLogSaveDay.Text = "7"
                                                dialog.lvwFolderList.Items(0).Checked = False
                                                dialog.lvwFolderList.Items(1).Selected = True
                                                dialog.btDelete.PerformClick()
                                                dialog.btAdd.PerformClick()
                                                dialog.btSetUp.PerformClick()
                                            End Sub
                   result = dialog.ShowDialog()
               End Sub)
        Assert.Equal({"監視フォルダを削除します。よろしいですか？"}, ui.Messages)
        Assert.Equal("20", shownInterval)
        Assert.Equal(DialogResult.OK, result)
        Assert.Equal("45", Setting(config, "FolderPollingInterval"))
        Assert.Equal("7", Setting(config, "Log.SaveDay"))
        ' After the clicks the list is first, then added; they are written to slots 1 and 2, and
        ' slot 3, which held the deleted folder, is left empty.
        Assert.Equal(first, Setting(config, "Folder.FromPath1"))
        Assert.Equal("False", Setting(config, "Folder.Enabled1"))
        Assert.Equal(added, Setting(config, "Folder.FromPath2"))
        Assert.Equal("追加したフォルダ", Setting(config, "Folder.Message2"))
        Assert.Equal("True", Setting(config, "Folder.Enabled2"))
        Assert.Equal("", Setting(config, "Folder.FromPath3"))
    End Sub

    <Fact>
    Public Sub FolderDialogRefusesAnEmptyMissingOrListedFolderAndALongMessage()
        Dim listed = NewFolder(), other = NewFolder()
        Dim ui As New UiThread
        Dim results As New List(Of DialogResult)
        ui.Run(Sub()
                   ' Putting this path in the default SetUp instance's folder list is what makes
                   ' the third entry below a duplicate.
                   SetUp.ViewSetUpDisp.lvwFolderList.Items.Add(listed)
                   ' The five entries are an empty path, a folder that does not exist, the listed
                   ' folder, a 129-character message and a 128-character one. Only the last is
                   ' accepted, so 128 characters is the longest message allowed.
                   For Each entry In {Tuple.Create("", "通知"), Tuple.Create(other & "-gone", "通知"),
                                      Tuple.Create(listed, "通知"), Tuple.Create(other, New String("あ"c, 129)),
                                      Tuple.Create(other, New String("あ"c, 128))}
                       Using dialog As New SetFolder With {.FormType = 1}
                           ' After OK, a refused entry leaves the dialog open once its message is
                           ' answered, so Cancel closes it and ShowDialog returns Cancel. An
                           ' accepted entry has already closed it with OK.
                           AddHandler dialog.Shown, Sub()
                                                        dialog.txFolderPath.Text = entry.Item1
                                                        dialog.txMessage.Text = entry.Item2
                                                        dialog.btOk.PerformClick()
                                                        If dialog.Visible Then dialog.btCancel.PerformClick()
                                                    End Sub
                           results.Add(dialog.ShowDialog())
                       End Using
                   Next
                   SetUp.ViewSetUpDisp.Dispose()
               End Sub)
        Dim wrong = "の設定内容が不正です。" & vbCrLf & "正しい値を設定し直してください。"
        ' There is one message per refused entry, in order; the empty and the missing path share
        ' the invalid-folder text.
        Assert.Equal({"監視フォルダ" & wrong, "監視フォルダ" & wrong, "この監視フォルダは既に登録されています。", "通知メッセージ" & wrong}, ui.Messages)
        Assert.Equal({DialogResult.Cancel, DialogResult.Cancel, DialogResult.Cancel, DialogResult.Cancel, DialogResult.OK}, results.ToArray())
    End Sub

    <Fact>
    Public Sub VersionShowsTheTitleAndVersion()
        Dim ui As New UiThread
        Dim title As String = Nothing, copyright As String = Nothing
        ui.Run(Sub()
                   Dim dialog = Version.ViewVersionDisp
                   AddHandler dialog.Shown, Sub()
                                                title = dialog.txTitle.Text
                                                copyright = dialog.txCopyRight.Text
                                                dialog.OK_Button.PerformClick()
                                            End Sub
                   dialog.ShowDialog()
               End Sub)
        Dim program = GetType(Main).Assembly.GetName()
        Assert.Equal(Constant.APPLICATION_NAME & " (V" & program.Version.ToString() & ")", title)
        Assert.Contains("Example Corp", copyright)
    End Sub
End Class
