' Holds the application's fixed names, timings and default settings as shared read-only fields,
' grouped into per-folder settings, notification sounds and logging. Most numeric defaults are
' stored as strings, so callers convert them. JobLog.CreateLog passes DEFAULT_OUTPUT_LOG_SAVE and
' DEFAULT_OUTPUT_LOG_LEVEL through CInt whenever a configured value is missing or out of range.
Option Strict On
Option Explicit On

''' <summary>
''' The private constructor below blocks instantiation, so members are reached only through the type
''' name, and being Shared ReadOnly they cannot be reassigned. DEFAULT_OUTPUT_LOG_SAVE and
''' DEFAULT_OUTPUT_LOG_LEVEL must stay integer strings within 0 to 99 and 0 to 1. CreateLog applies
''' these defaults without checking their range, and CInt throws on text that is not a number.
''' </summary>
Public Class Constant

    ''' <summary>コンフィグファイル名</summary>
    Public Shared ReadOnly FILE_CONFIG_NAME As String = "CyraRen.exe.config"
    ''' <summary>アプリケーション名</summary>
    Public Shared ReadOnly APPLICATION_NAME As String = "ファイル格納通知ツール"
    ''' <summary>アイコン点滅間隔（msec）</summary>
    Public Shared ReadOnly ICON_BLINK_TIMER As Integer = 500
	
    ''' <summary>FromPath初期値</summary>
    Public Shared ReadOnly DEFAULT_FOLDER_FROM_PATH As String = Space(0)
    ''' <summary>Enabled初期値</summary>
    Public Shared ReadOnly DEFAULT_FOLDER_ENABLED As String = Space(0)
    ''' <summary>ExecProgram初期値</summary>
    Public Shared ReadOnly DEFAULT_FOLDER_EXECPROGRAM As String = Space(0)
    ''' <summary>Notify初期値</summary>
    Public Shared ReadOnly DEFAULT_FOLDER_NOTIFY As String = Space(0)
    ''' <summary>Message初期値</summary>
    Public Shared ReadOnly FOLDER_MESSAGE As String = Space(0)

    ''' <summary>最大フォルダ数の初期値</summary>
    Public Shared ReadOnly DEFAULT_MAX_FOLDER_COUNT As String = "10"
    ''' <summary>空白メッセージ</summary>
    Public Shared ReadOnly DEFAULT_SPACE_MESSAGE As String = Space(0)
    ''' <summary>通知メッセージの初期値</summary>
    Public Shared ReadOnly DEFAULT_MESSAGE As String = "ファイルが格納されました。"

    ''' <summary>ファイル形式初期値</summary>
    Public Shared ReadOnly DEFAULT_FILE_TYPE As String = "ALL"

    ''' <summary> フォルダ監視間隔初期値(sec)</summary>
    Public Shared ReadOnly DEFAULT_FOLDER_INTERVAL As String = "60"

    ''' <summary> 完了通知で通知音を送信する初期値</summary>
    Public Shared ReadOnly DEFAULT_SEND_SOUND As String = "False"

    ''' <summary> 完了通知で通知音を送信する場合の種類初期値(0：通知音を再生、1：音声ファイル再生)</summary>
    Public Shared ReadOnly DEFAULT_SEND_SOUND_TYPE As String = "0"

    ''' <summary> 完了通知で通知音を送信する場合のファイル名初期値</summary>
    Public Shared ReadOnly DEFAULT_SEND_SOUND_FILE As String = Space(0)

    ''' <summary> エラー通知で通知音を送信する場合の初期値</summary>
    Public Shared ReadOnly DEFAULT_ERROR_SOUND As String = "False"

    ''' <summary> エラー通知で通知音を送信する場合の種類初期値(0：通知音を再生、1：音声ファイル再生)</summary>
    Public Shared ReadOnly DEFAULT_ERROR_SOUND_TYPE As String = "0"

    ''' <summary> エラー通知で通知音を送信する場合のファイル名初期値</summary>
    Public Shared ReadOnly DEFAULT_ERROR_SOUND_FILE As String = Space(0)

    ''' <summary>ログフォルダ</summary>
    Public Shared ReadOnly LOG_FOLDER As String = "\Log"

    ''' <summary>ExecWait初期値</summary>
    Public Shared ReadOnly DEFAULT_FOLDER_EXECWAIT As String = Space(0)
    ''' <summary>ExecTimeout初期値</summary>
    Public Shared ReadOnly DEFAULT_FOLDER_EXECTIMEOUT As String = Space(0)
    ''' <summary>出力ログレベル初期値</summary>
    Public Shared ReadOnly DEFAULT_LOG_LEVEL As String = "0"
    ''' <summary>デフォルト出力ログレベル</summary>
    Public Shared ReadOnly DEFAULT_OUTPUT_LOG_LEVEL As String = "0"
    ''' <summary>デフォルトログ保存期間</summary>
    Public Shared ReadOnly DEFAULT_OUTPUT_LOG_SAVE As String = "30"
    ''' <summary>デフォルトファイルサイズ取得間隔</summary>
    Public Shared ReadOnly DEFAULT_FILE_SIZE_INTERVAL As String = "3"
    ''' <summary>デフォルトファイルサイズ取得回数</summary>
    Public Shared ReadOnly DEFAULT_FILE_SIZE_RETRY As String = "5"
    ''' <summary>デフォルトフォルダラベル保存日数</summary>
    Public Shared ReadOnly DEFAULT_FOLDER_EXIST_TIME As String = "10"
    ''' <summary>デフォルト完了通知ポップアップフラグ</summary>
    Public Shared ReadOnly DEFAULT_POPUP_NOTIFY As String = "True"
    ''' <summary>
    ''' Like LOG_FOLDER, this path fragment starts with a backslash, so it forms a subpath only when
    ''' appended to a base path that has no trailing separator.
    ''' </summary>
    Public Shared ReadOnly DEFAULT_CMJ_FOLDER As String = "\Example Corp\iRSendNotify"

#Region " Constructor "

    ''' <summary>
    ''' 定数クラスコンストラクタ。（生成させない）
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub New()
    End Sub

#End Region


End Class
