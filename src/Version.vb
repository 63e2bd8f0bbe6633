Imports System.Windows.Forms

Public Class Version
    ' フォーム均一化用
    Private Shared verDisp As Version
    '******************************************************************************
    ' 関数名 : ViewVersionDisp
    ' 機能：バージョンダイアログオープン(複数オープンできない）
    ' 戻り値：なし
    ' 備考：なし
    '******************************************************************************
    Public Shared ReadOnly Property ViewVersionDisp() As Version
        Get
            ' Either a missing reference or a disposed form leads to a new instance, so callers
            ' never receive a form that can no longer be shown.
            If verDisp Is Nothing OrElse verDisp.IsDisposed Then
                verDisp = New Version()
            End If
            Return verDisp
        End Get
    End Property
    '******************************************************************************
    ' 関数名 : isVersionClosed
    ' 機能：バージョンダイアログがすでに開かれているか検証
    ' 戻り値：なし
    ' 備考：なし
    '******************************************************************************
    Public Shared ReadOnly Property isVersionClosed() As Boolean
        Get
            ' Uses the same test as ViewVersionDisp, so a caller can check for an open dialog
            ' without creating one as a side effect.
            If verDisp Is Nothing OrElse verDisp.IsDisposed Then
                Return True
            Else
                Return False
            End If

        End Get
    End Property
    '******************************************************************************
    ' 関数名 : New
    ' 機能：初期描画処理
    ' 戻り値：
    ' 備考
    '******************************************************************************
    Public Sub New()

        ' この呼び出しはデザイナで必要です。
        InitializeComponent()

    End Sub 'New

    '-------------------------------------------------------------------------------
    ' メソッド名 : Version_Load
    ' 機能 : フォームをロードする
    ' 戻り値 : なし
    ' 説明 : Version.vbが呼ばれた時に実行されます
    '-------------------------------------------------------------------------------
    Private Sub Version_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            'タイトル表示
            Dim AppTitle As String
            ' The title is the assembly title followed by its four-part version, wrapped in "(V"
            ' and ")".
            AppTitle = My.Application.Info.Title + " (V" + My.Application.Info.Version.ToString + ")"
            Me.txTitle.Text = AppTitle
            'バージョン情報表示
            Me.txCopyRight.Text = My.Application.Info.Copyright
            'その他表示
            Me.TxAll.Text = "All Rights Reserved"
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    '******************************************************************************
    ' 関数名 : Version_FormClosing
    ' 機能：自フォームを閉じたときの処理
    ' 戻り値：
    ' 備考
    '******************************************************************************
    Private Sub Version_FormClosing(sender As Object, e As Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Clearing the shared reference lets the next ViewVersionDisp call build a new form and
        ' makes isVersionClosed return True.
        Try
            ' ダイアログオープンに対する処理
            verDisp = Nothing
        Catch ex As Exception

        End Try
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Try
            ' Closes the form held in the shared field, which raises FormClosing and clears that
            ' field. If the field is already Nothing, the exception is caught and the click does
            ' nothing.
            verDisp.Close()
        Catch ex As Exception

        End Try
    End Sub
End Class
