''' <summary>
''' The main form running in this process, with its settings in this test run's Documents, as
''' Main.Main starts it.
''' </summary>
Public Class MainFormTests

    ''' <summary>
    ''' These paths are worked out once, when the class is first used; Today() is fixed then, so the
    ''' log names are those of that day.
    ''' </summary>
    Private Shared ReadOnly Docs As String = Common.GetMyDocPath()
    Private Shared ReadOnly Config As String = Docs & "\" & Constant.FILE_CONFIG_NAME
    Private Shared ReadOnly TraceLog As String = Docs & "\Log\ISN_" & Today() & ".log"
    Private Shared ReadOnly NotifyLogFile As String = Docs & "\Log\ISN_Notify_" & Today() & ".log"

    ''' <summary>Settings watching a new folder every 10 seconds; returns that folder.</summary>
    Private Shared Function WatchNewFolder(ParamArray more() As String) As String
        ' The extra pairs are written after the ones here, so a test can add keys or set one
        ' again. Log level 1 writes trace lines, which tests search for scan starts and ends.
        CleanDocuments()
        Dim watched = NewFolder()
        WriteSettings(Config, {"Folder.FromPath1", watched, "Folder.Enabled1", "True", "Folder.Message1", "経理部の受信",
                               "FolderPollingInterval", "10", "FilePollingInterval", "1", "Log.Level", "1"}.Concat(more).ToArray())
        Return watched
    End Function

    Private Shared Function StartMain() As RunningMain
        Dim running As New RunningMain()
        ' Load, with its first scan, has ended once the UI thread answers.
        Assert.True(running.OnUi(Function() running.Form.TimerFolderPolling.Enabled))
        Return running
    End Function

    <Fact>
    Public Sub FirstStartMakesTheSettingsAndLogsAndCancellingTheSetupEndsTheProgram()
        ' With no settings file, Main asks for a first setup. The OnTick handler cancels the setup
        ' dialog, Main says nothing was saved and ends, and Application.Run returns.
        CleanDocuments()
        Dim ui As New UiThread With {.OnTick = Sub(f)
                                                   If TypeOf f Is SetUp AndAlso f.Visible Then CType(f, SetUp).btCancel.PerformClick()
                                               End Sub}
        ui.Run(Sub() Application.Run(New Main()))
        Assert.Equal({"初期設定を行ってください。", "設定が登録されませんでした。" & vbCrLf & "アプリケーションを終了します。"}, ui.Messages)
        ' The default file is already written by then: interval 60, type ALL, and folder slots up
        ' to 10 with no 11th.
        Assert.Equal("60", Setting(Config, "FolderPollingInterval"))
        Assert.Equal("ALL", Setting(Config, "PollingFileType"))
        Assert.Equal("", Setting(Config, "Folder.FromPath10"))
        Assert.Null(Setting(Config, "Folder.FromPath11"))
        Assert.True(File.Exists(TraceLog))
        Assert.True(File.Exists(NotifyLogFile))
    End Sub

    <Fact>
    Public Sub BalloonSummaryNamesTheFolderMessageTheCountAndTheFile()
        ' With PopupNotify off the balloon text is still built; it is read from the form, not from
        ' a shown window.
        Dim watched = WatchNewFolder("PopupNotify", "False")
        Dim running = StartMain()
        Try
            File.WriteAllText(Path.Combine(watched, "請求書.pdf"), "stored")
            Dim text = ""
            Assert.True(WaitFor(Function()
                                    ' The text is read through OnUi because the icon belongs to
                                    ' the UI thread, and 40 seconds leaves room for the 10-second
                                    ' folder poll. The text is the folder's message, a new line,
                                    ' the period, then the count, here 1 file.
                                    text = running.OnUi(Function() running.Form.MainIcon.BalloonTipText)
                                    Return text.Contains("請求書.pdf")
                                End Function, 40), text)
            Assert.StartsWith("経理部の受信" & Environment.NewLine & "期間：", text)
            Assert.Contains("件数：1件", text)
        Finally
            running.Close()
        End Try
    End Sub

    <Fact>
    Public Sub PopupNotifyShowsTheBalloonFromTheScan()
        Dim watched = WatchNewFolder("PopupNotify", "True")
        Dim running = StartMain()
        Dim shown = False
        ' A window is drawn only by the thread that pumps its messages: the balloon must belong to the UI thread.
        running.Ui.OnTick = Sub(f) shown = shown OrElse (f.GetType().Name = "BalloonWindow" AndAlso f.Visible AndAlso Not f.InvokeRequired)
        Try
            File.WriteAllText(Path.Combine(watched, "a.pdf"), "stored")
            Assert.True(WaitFor(Function() shown, 40), "no balloon was shown")
        Finally
            running.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AWatchedFolderThatIsGoneIsLoggedWithItsSoundAndStopsMonitoring()
        Dim sound = Path.Combine(NewFolder(), "error.wav")
        File.WriteAllText(sound, "")
        Dim watched = WatchNewFolder("Error.Sound", "True", "Error.SoundType", "1", "Error.SoundFile", sound)
        Dim running = StartMain()
        Try
            ' Deleting the sound and the watched folder makes the next scan log two errors: code
            ' 1001 for the missing folder, then 2003 when the error sound cannot be played, with
            ' the sound's path in the line.
            File.Delete(sound)
            Directory.Delete(watched)
            Assert.True(WaitFor(Function() ReadLog(TraceLog).Contains(",,1001,指定された監視フォルダが存在しません。"), 30))
            Assert.True(WaitFor(Function() ReadLog(TraceLog).Contains(",,2003,"), 10))
            Assert.Contains(",,2003,サウンド再生でエラーが発生しました。(" & sound & ")", ReadLog(TraceLog))
            ' Monitoring then switches to stopped in the tray menu.
            Assert.True(WaitFor(Function() running.OnUi(Function() running.Form.CnISNStop.Checked AndAlso
                                                                   Not running.Form.CnISNStart.Checked), 10))
            Dim scans = Function() Text.RegularExpressions.Regex.Matches(ReadLog(TraceLog), "フォルダ監視処理開始").Count
            Dim before = scans()
            ' 13 seconds exceed the 10-second polling interval, so an unchanged count of scan
            ' starts shows no scan began after the stop.
            Threading.Thread.Sleep(13000)
            Assert.Equal(before, scans())
        Finally
            running.Close()
        End Try
    End Sub

    <Fact>
    Public Sub StoppedMonitoringNotifiesNothingUntilStartedAgain()
        Dim watched = WatchNewFolder()
        Dim running = StartMain()
        Try
            ' Click goes through BeginInvoke, so the test does not wait on the menu action; it
            ' polls for the effect instead.
            running.Click(Function() running.Form.CnISNStop)
            Assert.True(WaitFor(Function() running.OnUi(Function() running.Form.CnISNStop.Checked), 10))
            File.WriteAllText(Path.Combine(watched, "while-stopped.pdf"), "stored")
            ' This wait is longer than one 10-second poll, so a running monitor would have
            ' notified the file by now.
            Threading.Thread.Sleep(13000)
            Assert.DoesNotContain("while-stopped.pdf", ReadLog(NotifyLogFile))
            running.Click(Function() running.Form.CnISNStart)
            ' After a restart the file written while stopped is still notified, not taken as one
            ' that was already there.
            Assert.True(WaitFor(Function() ReadLog(NotifyLogFile).Contains("while-stopped.pdf"), 40))
        Finally
            running.Close()
        End Try
    End Sub

    <Fact>
    Public Sub OpenHistoryWindowListsANewlyNotifiedFile()
        Dim watched = WatchNewFolder()
        Dim running = StartMain()
        Try
            running.Click(Function() running.Form.CnShowLog)
            ' isLogViewerClosed turns false once the history window is open.
            Assert.True(WaitFor(Function() Not LogViewer.isLogViewerClosed, 10))
            Dim viewer = LogViewer.ViewLogViewerDisp
            File.WriteAllText(Path.Combine(watched, "届いた.pdf"), "stored")
            ' The open window adds the newly notified file to its list while it is shown.
            Assert.True(WaitFor(Function() running.OnUi(Function() viewer.lvwLogList.Items.Cast(Of ListViewItem).
                                                            Any(Function(i) i.SubItems(2).Text = "届いた.pdf")), 45))
            running.OnUi(Function()
                             viewer.btClose.PerformClick()
                             Return True
                         End Function)
            ' The viewer is modal: the tray menu is back once it has closed.
            Assert.True(WaitFor(Function() running.OnUi(Function() running.Form.ContextMainMenu.Enabled), 10))
        Finally
            running.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ConfirmedExitEndsTheProgramWithItsClosingLine()
        WatchNewFolder()
        Dim running = StartMain()
        running.Close()
        ' The exit confirmation is the only message, and Close answered it with Yes.
        Assert.Equal({"ファイル格納通知ツールを終了しますか？"}, running.Ui.Messages)
        ' An icon left in the tray is taken out by its finalizer as the process ends; under Mono that hangs or fails.
        Assert.False(running.Form.MainIcon.Visible)
        Assert.Contains("ファイル格納通知ツールが終了しました。,(Main_FormClosing)", ReadLog(TraceLog))
    End Sub
End Class
