''' <summary>The built program as its own process, with a HOME of its own.</summary>
Public Class ProgramProcessTests

    Private Shared Function StartProgram(home As String) As Process
        ' The built program runs under mono from the test output folder. Setting HOME puts its
        ' Documents, and with them AppFolder, inside the given folder. MONO_IOMAP=all lets Mono
        ' resolve Windows-style paths with backslashes and any letter case.
        Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CyraRen.exe")
        Dim psi As New ProcessStartInfo("mono", """" & exe & """") With {
            .UseShellExecute = False, .WorkingDirectory = home}
        psi.EnvironmentVariables("HOME") = home
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Return Process.Start(psi)
    End Function

    Private Shared Function AppFolder(home As String) As String
        ' The folder, under HOME, that holds the program's settings file and its Log folder.
        Return Path.Combine(home, "Example Corp", "iRSendNotify")
    End Function

    ''' <summary>A short silent 8 kHz mono 16-bit PCM .wav.</summary>
    Private Shared Sub WriteWave(file As String)
        ' 1600 zero bytes are 800 silent 16-bit samples, 0.1 seconds at 8000 Hz. The RIFF size is
        ' 36 plus the data length. The 16-byte fmt chunk gives format 1 (PCM), 1 channel, 8000
        ' samples and 16000 bytes a second (8000 × 1 × 2), 2-byte blocks and 16 bits a sample.
        Dim data = New Byte(1599) {}
        Using w As New BinaryWriter(IO.File.Create(file))
            w.Write(Text.Encoding.ASCII.GetBytes("RIFF")) : w.Write(36 + data.Length)
            w.Write(Text.Encoding.ASCII.GetBytes("WAVEfmt ")) : w.Write(16) : w.Write(CShort(1)) : w.Write(CShort(1)) : w.Write(8000) : w.Write(16000)
            w.Write(CShort(2)) : w.Write(CShort(16))
            w.Write(Text.Encoding.ASCII.GetBytes("data")) : w.Write(data.Length) : w.Write(data)
        End Using
    End Sub

    <Fact>
    Public Sub NewFileOfTheWatchedTypeIsNotifiedWithItsSoundButFilesThereAtStartAndOtherTypesAreNot()
        Dim home = NewFolder(), watched = NewFolder()
        ' This file is already there when the program starts, so it must never be notified.
        File.WriteAllText(Path.Combine(watched, "before.pdf"), "there at start")
        Dim wave = Path.Combine(home, "arrival.wav")
        WriteWave(wave)
        WriteSettings(Path.Combine(AppFolder(home), "CyraRen.exe.config"),
                      "Folder.FromPath1", watched, "Folder.Enabled1", "True", "FolderPollingInterval", "10",
                      "FilePollingInterval", "1", "PollingFileType", "PDF", "Log.Level", "1",
                      "Send.Sound", "True", "Send.SoundType", "1", "Send.SoundFile", wave)
        Dim trace = Path.Combine(AppFolder(home), "Log", "ISN_" & Today() & ".log")
        Dim notify = Path.Combine(AppFolder(home), "Log", "ISN_Notify_" & Today() & ".log")
        Using program = StartProgram(home)
            Try
                ' Waiting for the first scan to end makes the files written next arrive after it.
                Assert.True(WaitFor(Function() ReadLog(trace).Contains("フォルダ監視処理終了"), 60),
                            "no first scan" & If(program.HasExited, "; the program ended with " & program.ExitCode, ""))
                File.WriteAllText(Path.Combine(watched, "new.pdf"), "stored")
                File.WriteAllText(Path.Combine(watched, "note.txt"), "stored")
                ' A notify line holds the folder and then the file name, each after a comma.
                Assert.True(WaitFor(Function() ReadLog(notify).Contains("," & watched & ",new.pdf"), 45), ReadLog(notify))
                ' With PollingFileType PDF, the .txt file is only logged in the trace as out of
                ' scope, with its full path.
                Assert.True(WaitFor(Function() ReadLog(trace).Contains("対象外ファイル：" & Path.Combine(watched, "note.txt")), 30))
                ' A file written after the first sound must still be notified, with the program
                ' alive and no 2003 sound error.
                File.WriteAllText(Path.Combine(watched, "later.pdf"), "stored after the sound")
                Assert.True(WaitFor(Function() ReadLog(notify).Contains("," & watched & ",later.pdf"), 45),
                            "no line after the sound" & If(program.HasExited, "; the program ended with " & program.ExitCode, ""))
                Assert.False(program.HasExited)
                Assert.DoesNotContain(",2003,", ReadLog(trace))
                Assert.DoesNotContain("before.pdf", ReadLog(notify))
                Assert.DoesNotContain("note.txt", ReadLog(notify))
            Finally
                ' Killing the program in Finally keeps a failing assert from leaving it running.
                If Not program.HasExited Then program.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub MissingKeysAreAppendedAndBadValuesReplacedInMemoryOnly()
        Dim home = NewFolder(), watched = NewFolder()
        Dim config = Path.Combine(AppFolder(home), "CyraRen.exe.config")
        ' A polling interval of 5 and 120 save days are out of range; the loop then removes three
        ' keys from the file.
        WriteSettings(config, "Folder.FromPath1", watched, "Folder.Enabled1", "True",
                      "FolderPollingInterval", "5", "Log.SaveDay", "120")
        Dim doc As New Xml.XmlDocument()
        doc.Load(config)
        For Each key In {"PopupNotify", "Send.Sound", "FileRetry"}
            Dim node = doc.SelectSingleNode("/configuration/appSettings/add[@key='" & key & "']")
            node.ParentNode.RemoveChild(node)
        Next
        doc.Save(config)
        Dim errors = Path.Combine(AppFolder(home), "Log", "ISN_" & Today() & ".log")
        Using program = StartProgram(home)
            Try
                ' The trace names each key with its old and new value: a bad value gives "5 → 60",
                ' a missing key "キーなし → True".
                Assert.True(WaitFor(Function() ReadLog(errors).Contains("(FolderPollingInterval)：5 → 60"), 60), ReadLog(errors))
                Dim log = ReadLog(errors)
                Assert.Contains(",1002,設定内容が不正のためデフォルト値を設定します。(Log.SaveDay)：120 → 30", log)
                Assert.Contains("(PopupNotify)：キーなし → True", log)
                ' Missing keys are appended to the file with defaults, while bad values stay in it
                ' as they were, 5 and 120.
                Assert.Equal("True", Setting(config, "PopupNotify"))
                Assert.Equal("False", Setting(config, "Send.Sound"))
                Assert.Equal("5", Setting(config, "FileRetry"))
                Assert.Equal("5", Setting(config, "FolderPollingInterval"))
                Assert.Equal("120", Setting(config, "Log.SaveDay"))
            Finally
                If Not program.HasExited Then program.Kill()
            End Try
        End Using
    End Sub
End Class
