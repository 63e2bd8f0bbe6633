' Launches the program configured for a folder and reports the outcome as an integer code. Execute
' fills the %s placeholder of FolderExecProgram with the file path and splits the text at double
' quotes into a program path and arguments. It checks that the file and the program exist, starts
' the process, and then either returns at once or waits for it according to FolderExecWait. The
' fields execInfo, execPath, strCon and strAdj are per-call scratch values, so one instance must
' not run Execute on two threads at once.
Option Strict On
Option Explicit On


''' <summary>
''' Starts the program configured for a folder, passing it the arriving file. Each call builds its
''' arguments anew; the error info keeps its value between calls on the same instance.
''' </summary>
Public Class ExecProgram

	''' <summary>Program実行パス情報</summary>
	Private execInfo As String
	''' <summary>Program実行パス</summary>
	Private execPath As String
	''' <summary>Program実行引数</summary>
	Private strCon As String
	''' <summary>
	''' Holds the trimmed quoted segment currently being added to strCon in Execute's loop.
	''' </summary>
	Private strAdj As String

#Region " プロパティ "

    ''' <summary>実行エラー情報</summary>
    Private valueExecErrorInfo As String

    ''' <summary>実行エラー情報</summary>
    ''' <remarks></remarks>
    Public Property ExecErrorInfo() As String
        Get
            Return Me.valueExecErrorInfo
        End Get
        Set(ByVal value As String)
            Me.valueExecErrorInfo = value
        End Set
    End Property

	''' <summary>シングルトン</summary>
    Private Shared eProg As ExecProgram = New ExecProgram

#End Region

#Region " Constructor "

    ''' <summary>
    ''' ExecProgramクラスコンストラクタ。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' strCon and strAdj are not set here; Execute resets strCon before building arguments.
        Try
            Me.execInfo = ""
            Me.execPath = ""
            Me.ExecErrorInfo = ""
        Catch excpt As Exception

        End Try
    End Sub

#End Region

#Region " Execute "

    ''' <summary>
    ''' The codes are 0 for started (and exited in time when waiting), -1 for a missing file, -2 for
    ''' a missing program or a wait flag that is neither true nor false, -4 for a program still
    ''' running at the timeout, and -9 for any exception. For example, the template "C:\app\t.exe"
    ''' "%s" with the file C:\in\a.txt trims to C:\app\t.exe" "C:\in\a.txt. That splits into
    ''' C:\app\t.exe, one space and C:\in\a.txt, giving the program C:\app\t.exe and the arguments
    ''' "C:\in\a.txt".
    ''' </summary>
    Public Function Execute(ByVal fInfo As FolderInfo, ByVal filePath As String) As Integer

        Dim proc As System.Diagnostics.Process = Nothing
        Dim strCutFileName As String()
        Dim strExecWait As String
        Dim i_cont As Integer

        Try

            ' The ArgumentNullException is caught below like any other exception, so a Nothing
            ' argument yields -9 rather than propagating.
            If fInfo Is Nothing Then
                ''パラメータが不正
                Throw New ArgumentNullException()
            ElseIf filePath Is Nothing Then
                ''パラメータが不正
                Throw New ArgumentNullException()
            End If


            If Not System.IO.File.Exists(filePath) Then
                ''ファイルがありません
                Return -1
            End If
            If fInfo.FolderExecProgram.Contains("%s") = True Then
                Me.execInfo = fInfo.FolderExecProgram.Replace("%s", filePath)
            Else
                Me.execInfo = fInfo.FolderExecProgram
            End If

            ' 実行コマンドライン分解
            Me.execInfo = Me.execInfo.Trim()
            Me.execInfo = Me.execInfo.Trim(""""c)
            strCutFileName = Split(Me.execInfo, """")
            Me.execPath = strCutFileName(0)
            Me.strCon = ""

            ' A zero-length segment, produced by two adjacent quotes, adds one space. A segment of
            ' only spaces adds nothing. Any other segment is trimmed and appended in quotes, with
            ' no separator of its own.
            For i_cont = 1 To strCutFileName.Length - 1
                If strCutFileName(i_cont).Length = 0 Then
                    Me.strCon = Me.strCon + Space(1)
                Else
                    Me.strAdj = strCutFileName(i_cont).Trim()
                    If Me.strAdj.Length = 0 Then

                    Else
                        Me.strCon = Me.strCon + """" + Me.strAdj + """"
                    End If

                End If

            Next

            ' If the template has no quote at all, the whole command, arguments included, becomes
            ' execPath and this check fails.
            If Not System.IO.File.Exists(Me.execPath) Then
                ''ファイルがありません
                Return -2
            End If

            proc = System.Diagnostics.Process.Start(Me.execPath, Me.strCon)

            ' FolderExecWait is compared case-insensitively. A Nothing value throws here and
            ' returns -9 after the program has already started; Catch releases its handle.
            strExecWait = LCase(fInfo.FolderExecWait.ToString())

            ' FolderExecTimeout is in seconds, so "30" waits 30000 ms. A non-numeric value makes
            ' CInt throw, which gives -9 with the program left running.
            If strExecWait.Equals("true") Then
                ''待つ指定

                proc.WaitForExit(CInt(fInfo.FolderExecTimeout) * 1000)
                ' Close and Dispose release only the handle, so the timed-out program keeps
                ' running.
                If proc.HasExited Then
                Else
                    proc.Close()
                    proc.Dispose()
                    Return -4
                End If
            ElseIf strExecWait.Equals("false") Then
                ''待たない指定

            Else
                proc.Close()
                proc.Dispose()
                Return -2
            End If

            proc.Close()
            proc.Dispose()
            Return 0
        Catch excpt As Exception
            Me.ExecErrorInfo = "ExecProgram" + excpt.Message
            If proc IsNot Nothing Then proc.Dispose()
            Return -9
        End Try

    End Function

#End Region

    Private Sub ClearErrInfo()

        Me.ExecErrorInfo = ""

    End Sub
End Class
