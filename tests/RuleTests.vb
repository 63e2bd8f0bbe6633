''' <summary>The program's classes that the jobs rest on, called as the program calls them.</summary>
Public Class RuleTests

    <Fact>
    Public Sub ProgramOnArrivalGetsTheFilePathAndItsResultTellsTimeoutAndMissingFiles()
        Dim dir = NewFolder()
        Dim output = Path.Combine(dir, "argument.txt")
        Dim writer = Path.Combine(dir, "on arrival.sh"), sleeper = Path.Combine(dir, "slow.sh")
        ' The writer script writes its first argument to argument.txt; the sleeper only sleeps 5
        ' seconds, longer than the 1-second timeout it is given.
        File.WriteAllText(writer, "#!/bin/sh" & vbLf & "echo ""$1"" > """ & output & """" & vbLf)
        File.WriteAllText(sleeper, "#!/bin/sh" & vbLf & "sleep 5" & vbLf)
        ' Both scripts are made executable so they can be started.
        Process.Start("chmod", "+x """ & writer & """ """ & sleeper & """").WaitForExit()
        Dim stored = Path.Combine(dir, "届いた 請求書.pdf")
        File.WriteAllText(stored, "stored")
        ' Each call makes a new FolderInfo and ExecProgram; FolderExecWait "True" makes Execute
        ' wait for the program, up to FolderExecTimeout seconds.
        Dim run = Function(program As String, file As String, timeout As String)
                      Dim info As New FolderInfo With {.FolderExecProgram = program, .FolderExecWait = "True", .FolderExecTimeout = timeout}
                      Return New ExecProgram().Execute(info, file)
                  End Function

        ' %s is replaced by the stored file's path, quoted, so a path with a space and Japanese
        ' characters reaches the script as one argument. The results are 0 for success, -4 when
        ' the timeout passes, -2 for a missing program and -1 for a missing file.
        Assert.Equal(0, run("""" & writer & """ ""%s""", stored, "10"))
        Assert.Equal(stored, File.ReadAllText(output).TrimEnd())
        Assert.Equal(-4, run("""" & sleeper & """", stored, "1"))
        Assert.Equal(-2, run("""" & Path.Combine(dir, "missing.sh") & """ ""%s""", stored, "10"))
        Assert.Equal(-1, run("""" & writer & """ ""%s""", Path.Combine(dir, "gone.pdf"), "10"))

        ' One instance run for a second file passes that file alone.
        Dim second = Path.Combine(dir, "second.pdf")
        File.WriteAllText(second, "stored")
        ' The writer overwrites argument.txt, so after both runs it holds only the second path.
        Dim exec As New ExecProgram(), folder As New FolderInfo With {.FolderExecProgram = """" & writer & """ ""%s""", .FolderExecWait = "True", .FolderExecTimeout = "10"}
        Assert.Equal(0, exec.Execute(folder, stored))
        Assert.Equal(0, exec.Execute(folder, second))
        Assert.Equal(second, File.ReadAllText(output).TrimEnd())
    End Sub

    <Fact>
    Public Sub SoundsPlayOnlyWhenOnAndFailForAMissingFileOrAnUnknownType()
        ' With SendSound "False" nothing is played, so SoundedNotify succeeds though the file is
        ' missing. With "True" the missing file makes it fail, and ErrorInfo starts with
        ' "(PlaySound)".
        SetupFile.SendSound = "False"
        SetupFile.SendSoundType = "1"
        SetupFile.SendSoundFile = Path.Combine(NewFolder(), "missing.wav")
        Assert.True(New SoundNotify().SoundedNotify())
        SetupFile.SendSound = "True"
        Dim sound As New SoundNotify()
        Assert.False(sound.SoundedNotify())
        Assert.StartsWith("(PlaySound)", sound.ErrorInfo)
        ' SoundedError fails with ErrorSoundType "2".
        SetupFile.ErrorSound = "True"
        SetupFile.ErrorSoundType = "2"
        Assert.False(New SoundNotify().SoundedError())
    End Sub

    <Fact>
    Public Sub StartingTheLogsDropsFilesPastTheSaveDaysAndTheTraceFollowsTheLevel()
        Dim dir = NewFolder()
        ' With 7 save days, a file dated 7 days back is deleted and one dated 6 days back is kept;
        ' if today is the 10th, the 3rd goes and the 4th stays. This holds for both name patterns,
        ' and each CreateLog also makes today's file.
        Dim old = Date.Now.AddDays(-7).ToString("yyyyMMdd"), kept = Date.Now.AddDays(-6).ToString("yyyyMMdd")
        For Each name In {"ISN_" & old, "ISN_" & kept, "ISN_Notify_" & old, "ISN_Notify_" & kept}
            File.WriteAllText(Path.Combine(dir, name & ".log"), "")
        Next
        Assert.Equal(0, JobLog.GetInstance().CreateLog(dir, "7", "0"))
        Assert.Equal(0, NotifyLog.GetInstance().CreateLog(dir, "7"))
        ' Ordinal order puts "ISN_2…" before "ISN_Notify…", since the digit '2' (0x32) comes
        ' before 'N' (0x4E).
        Dim names = Function() Directory.GetFiles(dir).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal)
        Assert.Equal({"ISN_" & kept & ".log", "ISN_" & Today() & ".log", "ISN_Notify_" & kept & ".log", "ISN_Notify_" & Today() & ".log"}, names())
        ' A folder given with a trailing separator prunes the same way.
        Assert.Equal(0, JobLog.GetInstance().CreateLog(dir & Path.DirectorySeparatorChar, "6", "0"))
        Assert.Equal(0, NotifyLog.GetInstance().CreateLog(dir & Path.DirectorySeparatorChar, "6"))
        ' With 6 days the file dated 6 days back goes too, leaving only today's two.
        Assert.Equal({"ISN_" & Today() & ".log", "ISN_Notify_" & Today() & ".log"}, names())

        Dim trace = Path.Combine(dir, "ISN_" & Today() & ".log")
        ' At level "0" trace lines are dropped but error lines are written; CreateLog again with
        ' level "1" lets trace lines through.
        JobLog.GetInstance().WriteTraceLog("", "", "level 0 trace", "(test)")
        JobLog.GetInstance().WriteErrorLog("", "9999", "level 0 error", "(test)")
        JobLog.GetInstance().CreateLog(dir, "7", "1")
        JobLog.GetInstance().WriteTraceLog("", "", "level 1 trace", "(test)")
        Dim log = ReadLog(trace)
        Assert.DoesNotContain("level 0 trace", log)
        Assert.Contains(",,9999,level 0 error,(test)", log)
        Assert.Contains(",,,level 1 trace,(test)", log)
    End Sub

    <Fact>
    Public Sub SettingChecksAcceptOnlyTheirFormats()
        ' Bounds are inclusive: for 10 to 300, both 10 and 300 pass, while 9 and 301 fail.
        ' Decimals, letters and empty text fail.
        Assert.True(Common.ChkformatNumerical("10", 10, 300))
        Assert.True(Common.ChkformatNumerical("300", 10, 300))
        Assert.False(Common.ChkformatNumerical("9", 10, 300))
        Assert.False(Common.ChkformatNumerical("301", 10, 300))
        Assert.False(Common.ChkformatNumerical("1.5", 1, 30))
        Assert.False(Common.ChkformatNumerical("abc", 1, 30))
        Assert.False(Common.ChkformatNumerical("", 1, 30))

        ' Only True or False pass, in any letter case.
        Assert.True(Common.ChkformatValue("TRUE"))
        Assert.True(Common.ChkformatValue("false"))
        Assert.False(Common.ChkformatValue("yes"))
        Assert.False(Common.ChkformatValue(""))

        ' ALL or a comma list of known types passes, in any case. A space after a comma, a
        ' trailing comma or an unknown type such as gif fails.
        Assert.True(Common.ChkFileformatValue("ALL"))
        Assert.True(Common.ChkFileformatValue("pdf,TIFF,jpeg"))
        Assert.False(Common.ChkFileformatValue("pdf, tiff"))
        Assert.False(Common.ChkFileformatValue("pdf,"))
        Assert.False(Common.ChkFileformatValue("gif"))

        ' Only eight digits forming a real date pass: 29 February exists in 2024 but not in 2023.
        Assert.True(Common.ChkDate("20240229"))
        Assert.False(Common.ChkDate("20230229"))
        Assert.False(Common.ChkDate("2024-2-29"))
        Assert.False(Common.ChkDate("2024ab29"))
    End Sub

    <Fact>
    Public Sub LongBalloonTextIsCutWithTheMarkerOnItsLastLine()
        ' These are twelve 30-character lines, "01" to "12" each followed by 28 x's, joined by new
        ' lines: 360 characters plus 11 separators, over the 250 limit. replaceString cuts the
        ' text in place to at most 250 characters, keeps the first line whole and ends with the
        ' marker on its own line.
        Dim lines = Enumerable.Range(1, 12).Select(Function(i) i.ToString("00") & New String("x"c, 28))
        Dim text = String.Join(Environment.NewLine, lines)
        Assert.True(Common.replaceString(text, 250, "・・・"))
        Assert.True(text.Length <= 250, text)
        Assert.StartsWith(lines(0) & Environment.NewLine, text)
        Assert.EndsWith(Environment.NewLine & "・・・", text)

        Dim shortText = "経理部の受信" & Environment.NewLine & "件数：1件"
        Dim unchanged = shortText
        ' Text within the limit is left unchanged, and the call still returns True.
        Assert.True(Common.replaceString(unchanged, 250, "・・・"))
        Assert.Equal(shortText, unchanged)
    End Sub

    <Fact>
    Public Sub NotifiedFilesGiveTheirCountAndTheirEarliestAndLatestTimes()
        Dim dir = NewFolder()
        Dim early = Path.Combine(dir, "early.pdf"), late = Path.Combine(dir, "late.pdf"), other = Path.Combine(dir, "other.pdf")
        For Each f In {early, late, other}
            File.WriteAllText(f, "stored")
        Next
        ' Mono gives the earlier of a file's change and write times as its creation time.
        File.SetLastWriteTime(early, New Date(2026, 12, 1, 8, 5, 0))
        File.SetLastWriteTime(other, New Date(2026, 12, 1, 9, 30, 0))
        File.SetLastWriteTime(late, New Date(2026, 12, 1, 21, 40, 0))
        ' The table maps each folder to a list of file paths; the times make 08:05 the earliest
        ' and 21:40 the latest across both folders.
        Dim notified As New Hashtable From {{"/in/a", New ArrayList From {late, early}}, {"/in/b", New ArrayList From {other}}}
        Dim minTime = "", maxTime = ""
        Assert.True(Common.GetMinTimeMaxTime(notified, minTime, maxTime))
        ' Times come back as HHmm text, and the count, taken across all folders, is also text: 2 +
        ' 1 gives "3".
        Assert.Equal("0805", minTime)
        Assert.Equal("2140", maxTime)
        Assert.Equal("3", Common.getNotifyNum(notified))

        ' An empty table returns False and leaves minTime as it was; its count is "0".
        Assert.False(Common.GetMinTimeMaxTime(New Hashtable(), minTime, maxTime))
        Assert.Equal("0805", minTime)
        Assert.Equal("0", Common.getNotifyNum(New Hashtable()))
    End Sub

    <Fact>
    Public Sub HistoryRowsSortAsTextNumbersOrDatesInEitherOrder()
        ' Each row holds the text in column 1, the column that SortingList(1, …) compares;
        ' Math.Sign reduces Compare to -1, 0 or 1.
        Dim row = Function(text As String) New ListViewItem({"", text})
        Dim compare = Function(kind As SortingList.DataTypeEnum, order As SortOrder, x As String, y As String) _
                          Math.Sign(New SortingList(1, kind, order).Compare(row(x), row(y)))
        Assert.Equal(-1, compare(SortingList.DataTypeEnum.String, SortOrder.Ascending, "a.pdf", "b.pdf"))
        Assert.Equal(1, compare(SortingList.DataTypeEnum.String, SortOrder.Descending, "a.pdf", "b.pdf"))
        ' As numbers, "10" comes after "9", though as text it would come first. Text that is not a
        ' number compares equal to "0", text that is not a date sorts before a date, and
        ' SortOrder.None makes every pair equal.
        Assert.Equal(1, compare(SortingList.DataTypeEnum.Number, SortOrder.Ascending, "10", "9"))
        Assert.Equal(0, compare(SortingList.DataTypeEnum.Number, SortOrder.Ascending, "abc", "0"))
        Assert.Equal(1, compare(SortingList.DataTypeEnum.Date, SortOrder.Ascending, "2026/12/15 09:00:00", "2026/12/14 23:00:00"))
        Assert.Equal(-1, compare(SortingList.DataTypeEnum.Date, SortOrder.Ascending, "not a date", "2026/12/14 23:00:00"))
        Assert.Equal(0, compare(SortingList.DataTypeEnum.String, SortOrder.None, "a.pdf", "b.pdf"))
    End Sub

    ''' <summary>
    ''' Writes a settings file in a new folder, with Folder.Enabled1 True and FolderExistTime 5
    ''' before the given pairs. The read and the checks run on the UI thread, where their message
    ''' boxes are answered and kept.
    ''' </summary>
    Private Shared Function CheckSettings(ui As UiThread, ParamArray pairs() As String) As Boolean
        Dim config = Path.Combine(NewFolder(), Constant.FILE_CONFIG_NAME)
        WriteSettings(config, {"Folder.Enabled1", "True", "FolderExistTime", "5"}.Concat(pairs).ToArray())
        Dim sf As New SetupFile With {.TestConfigFilePath = config}
        Dim ok As Boolean
        ui.Run(Sub() ok = sf.ReadConfigFile() AndAlso sf.ChkInputValue())
        Return ok
    End Function

    <Fact>
    Public Sub FolderSettingsNeedTheFirstFolderAndCheckLaterOnesOnlyWhenSet()
        Dim first = NewFolder(), second = NewFolder(), logDir = NewFolder()
        ' Level 0 still writes error lines, which the asserts below read from this folder.
        JobLog.GetInstance().CreateLog(logDir, "30", "0")
        SetupFile.LogFolderPath = logDir
        Dim errors = Path.Combine(logDir, "ISN_" & Today() & ".log")
        Dim ui As New UiThread

        ' Folder 1 must be set and must exist, and so must its program; each failing check logs
        ' the key in brackets, here with code 1008.
        Assert.False(CheckSettings(ui, "Folder.FromPath1", ""))
        Assert.Contains(",,1008,設定内容が不正です。(Folder.FromPath1),フォルダ名が空です", ReadLog(errors))
        Assert.False(CheckSettings(ui, "Folder.FromPath1", first & "-gone"))
        Assert.Contains("(Folder.FromPath1),指定されたフォルダが見つかりません", ReadLog(errors))
        Assert.False(CheckSettings(ui, "Folder.FromPath1", first, "Folder.ExecProgram1", Path.Combine(first, "missing.sh")))
        Assert.Contains("(Folder.ExecProgram1),", ReadLog(errors))
        ' An empty slot 2 passes with a bad Enabled2, since that value is checked only when its
        ' folder is set; with a folder, "yes" fails.
        Assert.True(CheckSettings(ui, "Folder.FromPath1", first, "Folder.FromPath2", "", "Folder.Enabled2", "yes"))
        Assert.False(CheckSettings(ui, "Folder.FromPath1", first, "Folder.FromPath2", second, "Folder.Enabled2", "yes"))
        Assert.Contains("(Folder.Enabled2),", ReadLog(errors))
        ' There is one message per failed read: the missing folder gets its own message naming it,
        ' the other failures the first-setup prompt, and the passing case adds none.
        Assert.Equal({"初期設定を行ってください。",
                      "監視フォルダ<" & first & "-gone>が存在しません。" & vbCrLf & "設定を行ってください。",
                      "初期設定を行ってください。", "初期設定を行ってください。"}, ui.Messages)
    End Sub
End Class
