' Carries one monitored folder's settings as string properties that store whatever they are given,
' with no validation or conversion. ExecProgram.Execute reads FolderExecProgram, FolderExecWait
' and FolderExecTimeout from it and interprets their text at launch time. Malformed values
' therefore show up there as result codes, not when they are set.
Option Strict On
Option Explicit On
Public Class FolderInfo

#Region " プロパティ "

    ''' <summary>フォルダパス情報</summary>
    ''' <remarks></remarks>
    Private valueFolderFromPath As String

    ''' <summary>フォルダパス情報</summary>
    ''' <remarks></remarks>
    Public Property FolderFromPath() As String
        Get
            Return Me.valueFolderFromPath
        End Get
        Set(ByVal value As String)
            Me.valueFolderFromPath = value
        End Set

    End Property

    ''' <summary>フォルダ使用区分</summary>
    ''' <remarks></remarks>
    Private valueFolderEnabled As String

    ''' <summary>フォルダ使用区分</summary>
    ''' <remarks></remarks>
    Public Property FolderEnabled() As String
        Get
            Return Me.valueFolderEnabled
        End Get
        Set(ByVal value As String)
            Me.valueFolderEnabled = value
        End Set

    End Property

    ''' <summary>実行プログラム</summary>
    ''' <remarks></remarks>
    Private valueFolderExecProgram As String

    ''' <summary>実行プログラム</summary>
    ''' <remarks></remarks>
    Public Property FolderExecProgram() As String
        Get
            Return Me.valueFolderExecProgram
        End Get
        Set(ByVal value As String)
            ' Each %s in the text is replaced by the arriving file's path. The program path must
            ' be the first quoted part so that Execute can split it from the arguments.
            Me.valueFolderExecProgram = value
        End Set

    End Property

    ''' <summary>通知音</summary>
    ''' <remarks></remarks>
    Private valueFolderNotify As String

    ''' <summary>通知音</summary>
    ''' <remarks></remarks>
    Public Property FolderNotify() As String
        Get
            Return Me.valueFolderNotify
        End Get
        Set(ByVal value As String)
            Me.valueFolderNotify = value
        End Set

    End Property

    ''' <summary>メッセージ</summary>
    ''' <remarks></remarks>
    Private valueFolderMessage As String

    ''' <summary>メッセージ</summary>
    ''' <remarks></remarks>
    Public Property FolderMessage() As String
        Get
            Return Me.valueFolderMessage
        End Get
        Set(ByVal value As String)
            Me.valueFolderMessage = value
        End Set

    End Property
    ''' <summary>プログラム終了待ち</summary>
    ''' <remarks></remarks>
    Private valueFolderExecWait As String

    ''' <summary>プログラム終了待ち</summary>
    ''' <remarks></remarks>
    Public Property FolderExecWait() As String
        Get
            Return Me.valueFolderExecWait
        End Get
        Set(ByVal value As String)
            ' Execute lowercases this value and accepts only true or false. Any other text yields
            ' -2, but only after the program has already started.
            Me.valueFolderExecWait = value
        End Set

    End Property
    ''' <summary>プログラム終了待ち時間</summary>
    ''' <remarks></remarks>
    Private valueFolderExecTimeout As String

    ''' <summary>プログラム終了待ち時間</summary>
    ''' <remarks></remarks>
    Public Property FolderExecTimeout() As String
        Get
            Return Me.valueFolderExecTimeout
        End Get
        Set(ByVal value As String)
            ' This value is in seconds and is read only when FolderExecWait is true. Execute
            ' multiplies CInt of it by 1000, so "5" allows 5000 ms before returning -4.
            Me.valueFolderExecTimeout = value
        End Set

    End Property
#End Region

End Class
