Option Strict On
Option Explicit On

Imports System.Media

''' <summary>
''' Plays the end-of-send or error sound chosen in SetupFile. Each method returns False on failure
''' and puts the reason in ErrorInfo.
''' </summary>
Public Class SoundNotify

    '**********************************************************************************************
    ' プロパティ
    '**********************************************************************************************
    ' エラー情報
    Public Property ErrorInfo As String

    '**********************************************************************************************
    ' 関数名 : New(Initialize)
    ' 機能：クラスの初期化 
    ' 戻り値：なし
    ' 備考：なし
    '**********************************************************************************************
    Public Sub New()
        ' エラー情報消す
        ErrorInfo = ""
    End Sub

    '**********************************************************************************************
    ' 関数名 : SoundedNotify()
    ' 機能：送信終了音を鳴らせる 
    ' 戻り値：なし
    ' 備考：なし
    '**********************************************************************************************
    Public Function SoundedNotify() As Boolean

        ' Returns True without any sound when SendSound is not "True". Type "0" plays the system
        ' beep and "1" plays SendSoundFile. Any other type returns False without setting
        ' ErrorInfo.
        Try
            ' 送信時
            If (SetupFile.SendSound.Equals("True")) Then
                ' ビープ音の場合
                If (SetupFile.SendSoundType.Equals("0")) Then
                    ' ビープ音を鳴らせる
                    If (Me.SoundBeep() = False) Then
                        Return False
                    End If
                    ' カスタムの場合
                ElseIf (SetupFile.SendSoundType.Equals("1")) Then
                    ' 指定した音を鳴らせる
                    If (PlaySound(SetupFile.SendSoundFile.ToString()) = False) Then
                        Return False
                    End If
                Else
                    Return False
                End If
            End If

        Catch ex As Exception
            ' ErrorInfo is not cleared when a later call succeeds, so it keeps the last failure
            ' message.
            ErrorInfo = "(SoundedNotify)" + ex.Message
            Return False
        End Try

        Return True

    End Function

    '**********************************************************************************************
    ' 関数名 : SoundedError()
    ' 機能：エラー時、警告音を鳴らせる 
    ' 戻り値：なし
    ' 備考：なし
    '**********************************************************************************************
    Public Function SoundedError() As Boolean

        ' Follows the same rules as SoundedNotify, using ErrorSound, ErrorSoundType and
        ' ErrorSoundFile.
        Try
            ' エラー時
            If (SetupFile.ErrorSound.Equals("True")) Then
                ' ビープ音の場合
                If (SetupFile.ErrorSoundType.Equals("0")) Then
                    ' ビープ音を鳴らせる
                    If (Me.SoundBeep() = False) Then
                        Return False
                    End If
                    ' カスタムの場合
                ElseIf (SetupFile.ErrorSoundType.Equals("1")) Then
                    ' 指定した音を鳴らせる
                    If (PlaySound(SetupFile.ErrorSoundFile.ToString()) = False) Then
                        Return False
                    End If
                Else
                    Return False
                End If
            End If

        Catch ex As Exception
            ErrorInfo = "(SoundedError)" + ex.Message
            Return False
        End Try

        Return True

    End Function

    '**********************************************************************************************
    ' 関数名 : Private SoundBeep()
    ' 機能：ビープ音を鳴らせる 
    ' 戻り値：なし
    ' 備考：なし
    '**********************************************************************************************
    Private Function SoundBeep() As Boolean

        Try

            SystemSounds.Beep.Play()

        Catch ex As Exception
            ' The message is prefixed with the method name, so the caller can tell which step
            ' failed.
            ErrorInfo = "(SoundBeep)" + ex.Message
            Return False
        End Try

        Return True

    End Function

    '**********************************************************************************************
    ' 関数名 : Private PlaySound()
    ' 機能：指定した音を非同期で鳴らせる 
    ' 戻り値：なし
    ' 備考：なし
    '**********************************************************************************************
    Private Function PlaySound(ByVal soundFile As String) As Boolean

        ' Background mode returns without waiting for the sound to finish, so a long file does not
        ' hold up the caller. The file is read here first, so a missing file fails in this Try
        ' instead of on the player's own thread. The bytes go in a stream that nothing closes,
        ' since the player may load the sound from it after Play has returned.
        Try
            ' 再生ファイル数値
            My.Computer.Audio.Play(New IO.MemoryStream(IO.File.ReadAllBytes(soundFile)), AudioPlayMode.Background)

        Catch ex As Exception
            ErrorInfo = "(PlaySound)" + ex.Message
            Return False
        End Try

        Return True

    End Function

    '**********************************************************************************************
    ' 関数名 : Private ClearErrInfo()
    ' 機能：エラー情報クラス 
    ' 戻り値：なし
    ' 備考：なし
    '**********************************************************************************************
    Private Sub ClearErrInfo()
        ErrorInfo = ""
    End Sub


End Class
