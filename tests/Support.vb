Imports System.Reflection
Imports System.Text
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs forms on the one UI thread that every test shares, with a message loop. Every message box
''' that opens there is answered with Answer and its text kept in Messages, so that no test waits
''' for a click. OnTick sees every other open form on each tick.
''' </summary>
''' <remarks>
''' Under Mono a window belongs to the thread that made it, and Application.Exit, which the main
''' form calls as it closes, closes the windows of every thread: a window left by a thread that has
''' ended hangs it. So the forms of all tests run on one thread, as the program's run on its main one.
''' </remarks>
Friend Class UiThread
    Public ReadOnly Messages As New List(Of String)
    Public Answer As DialogResult = DialogResult.OK
    Public OnTick As Action(Of Form)
    Private Shared ReadOnly Work As Concurrent.BlockingCollection(Of Action) = StartRunner()
    Private ReadOnly ended As New ManualResetEventSlim()
    Private failure As Exception

    ''' <summary>Starts the shared UI thread, which runs the bodies put in the returned queue one by one.</summary>
    Private Shared Function StartRunner() As Concurrent.BlockingCollection(Of Action)
        Dim queue As New Concurrent.BlockingCollection(Of Action)
        Dim thread As New Thread(Sub()
                                     For Each body In queue.GetConsumingEnumerable()
                                         body()
                                     Next
                                 End Sub) With {.IsBackground = True}
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
        Return queue
    End Function

    Public Sub Start(body As Action)
        ended.Reset()
        Work.Add(Sub()
                     Dim timer As New Windows.Forms.Timer With {.Interval = 200}
                     AddHandler timer.Tick, AddressOf Tick
                     timer.Start()
                     Try
                         body()
                     Catch ex As Exception
                         failure = ex
                     Finally
                         timer.Dispose()
                         ended.Set()
                     End Try
                 End Sub)
    End Sub

    ''' <summary>True when the body ended within the time; its exception is thrown here.</summary>
    Public Function Wait(seconds As Integer) As Boolean
        Dim done = ended.Wait(seconds * 1000)
        If failure IsNot Nothing Then Throw New Exception("UI thread: " & failure.ToString(), failure)
        Return done
    End Function

    Public Sub Run(body As Action, Optional seconds As Integer = 60)
        Start(body)
        Assert.True(Wait(seconds), "the forms did not end")
    End Sub

    Private Sub Tick(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            Dim text = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If text IsNot Nothing Then
                If f.Visible AndAlso f.DialogResult = DialogResult.None Then
                    SyncLock Messages
                        Messages.Add(CStr(text.GetValue(f)))
                    End SyncLock
                    f.DialogResult = Answer
                End If
            ElseIf OnTick IsNot Nothing Then
                OnTick(f)
            End If
        Next
    End Sub
End Class

''' <summary>The program's main form running on a UiThread, as Main.Main runs it.</summary>
Friend Class RunningMain
    Public ReadOnly Ui As New UiThread
    Public Form As Main

    Public Sub New()
        Ui.Start(Sub()
                     Form = New Main()
                     Application.Run(Form)
                 End Sub)
        Assert.True(Files.WaitFor(Function() Form IsNot Nothing AndAlso Form.IsHandleCreated, 30))
    End Sub

    Public Function OnUi(Of T)(f As Func(Of T)) As T
        Return CType(Form.Invoke(f), T)
    End Function

    Public Sub Click(item As Func(Of ToolStripMenuItem))
        Form.BeginInvoke(New MethodInvoker(Sub() item().PerformClick()))
    End Sub

    ''' <summary>
    ''' Ends the program from its menu, confirmed, as the user does: a scan that is running closes
    ''' the form as it ends, so no scan is left behind.
    ''' </summary>
    Public Sub Close()
        Ui.Answer = DialogResult.Yes
        Click(Function() Form.CnISNClose)
        Assert.True(Ui.Wait(60), "the program did not end; its trace log:" & vbLf &
                    ReadLog(Common.GetMyDocPath() & "\Log\ISN_" & Today() & ".log"))
    End Sub
End Class

Friend Module Files
    Public ReadOnly Sjis As Encoding = Encoding.GetEncoding(932)

    Public Function NewFolder() As String
        Dim dir = Path.Combine(Path.GetTempPath(), "cyraren-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>
    ''' The program's folder in this process's Documents, emptied. The test run's HOME must be a
    ''' temporary folder, so that no user's settings are touched.
    ''' </summary>
    Public Function CleanDocuments() As String
        Dim docs = Common.GetMyDocPath()
        Assert.StartsWith(Path.GetTempPath(), docs)
        If Directory.Exists(docs) Then Directory.Delete(docs, True)
        Directory.CreateDirectory(docs)
        Return docs
    End Function

    ''' <summary>Writes a new settings file through SetupFile, then sets the given keys.</summary>
    Public Sub WriteSettings(file As String, ParamArray pairs() As String)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Dim sf As New SetupFile With {.TestConfigFilePath = file}
        Assert.True(sf.CreateConfigFile())
        For i = 0 To pairs.Length - 1 Step 2
            sf.WriteConfigFile("", pairs(i), pairs(i + 1))
        Next
    End Sub

    Public Function Setting(file As String, key As String) As String
        Dim doc As New Xml.XmlDocument()
        doc.Load(file)
        Dim node = doc.SelectSingleNode("/configuration/appSettings/add[@key='" & key & "']")
        Return If(node Is Nothing, Nothing, node.Attributes("value").Value)
    End Function

    Public Function Today() As String
        Return Date.Now.ToString("yyyyMMdd")
    End Function

    Public Function ReadLog(file As String) As String
        Return If(IO.File.Exists(file), IO.File.ReadAllText(file, Sjis), "")
    End Function

    Public Function WaitFor(condition As Func(Of Boolean), seconds As Integer) As Boolean
        Dim until = Date.Now.AddSeconds(seconds)
        Do
            If condition() Then Return True
            Thread.Sleep(250)
        Loop While Date.Now < until
        Return condition()
    End Function
End Module
