' Shared helpers for a tray tool that watches folders and raises notices about stored files. The
' helpers check setting values, build dialog and log message text, and decide when a file has
' finished arriving. They also order files by creation time and shape notice text. Settings come
' from shared SetupFile members and Constant values, and trace or error output goes through
' JobLog.GetInstance. The class cannot be created, so every member is called as Common.X.
Imports System.IO

Public Class Common

#Region "privateメソッド"

#End Region

#Region "publicメソッド"

	''' <summary>
	''' コンストラクタ
	''' </summary>
	Private Sub New()
	End Sub

	''' <summary>
	''' Documentフォルダのパスを取得する関数
	''' </summary>
	''' <returns>フォルダパス</returns>
	Public Shared Function GetMyDocPath() As String
		Try
			Dim stFilePath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
			' The folder constant is appended with no separator added here, so any separator must
			' come from Constant.DEFAULT_CMJ_FOLDER.
			Return stFilePath & Constant.DEFAULT_CMJ_FOLDER

		Catch ex As Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' 値が設定されているかをチェックする関数
	''' </summary>
	''' <param name="value">チェックする値</param>
	''' <returns>設定されている場合:True / 設定されていない場合:false</returns>
	Public Shared Function ChkEmptyValue(ByVal value As String) As Boolean
		Try
			' Both Nothing and "" count as not set; whitespace such as " " counts as set.
			If String.IsNullOrEmpty(value) Then
				Return False
			End If
		Catch ex As Exception
			Throw ex
		End Try

		Return True
	End Function

	''' <summary>
	''' フォルダの存在チェックをする関数
	''' </summary>
	''' <param name="value">フォルダパス</param>
	''' <returns>ある場合:True / ない場合:false</returns>
	Public Shared Function ChkFolderPath(ByVal value As String) As Boolean
		Try
			' An empty path gives False, a missing folder is created and gives True, and an
			' existing folder gives True. Errors from CreateDirectory (bad path, no access) are
			' rethrown.
			If Not ChkEmptyValue(value) Then
				Return False
			Else
				If Not Directory.Exists(value) Then
					Directory.CreateDirectory(value)
					Return True
				End If
			End If

		Catch ex As Exception
			Throw ex
		End Try

		Return True
	End Function

	''' <summary>
	''' Unlike the one-argument overload, any exception here gives False instead of being rethrown.
	''' When value is empty, level picks a fallback: only "L" has one.
	''' </summary>
	Public Shared Function ChkFolderPath(ByVal value As String, ByVal level As String) As Boolean
		Try
			If Not ChkEmptyValue(value) Then
				Select Case level
				Case "L"
					' For "L" the given value is ignored, and SetupFile.LogFolderPath is reset to
					' the default log folder under the document path, which is then created if
					' missing.
					SetupFile.LogFolderPath = Common.GetMyDocPath + Constant.LOG_FOLDER
					If Not Directory.Exists(Common.GetMyDocPath + Constant.LOG_FOLDER) Then
						Directory.CreateDirectory(Common.GetMyDocPath + Constant.LOG_FOLDER)
					End If
					Return True
				Case "P"

				Case "E"

				End Select
				' "P", "E" and any other level with an empty value end here with False.
				Return False
			Else
				' A non-empty value is handled as in the one-argument overload.
				If Not Directory.Exists(value) Then
					Directory.CreateDirectory(value)
					Return True
				End If
			End If

		Catch ex As Exception
			Return False
		End Try

		Return True
	End Function

	''' <summary>
	''' 数値がフォーマットされているかチェックする関数
	''' </summary>
	''' <param name="value">検証値</param>
	''' <param name="valueMini">設定できる最小値</param>
	''' <param name="valueMax">設定できる最大値</param>
	''' <returns>フォーマット通りの場合:true / フォーマット通りでない場合:false</returns>
	Public Shared Function ChkformatNumerical(ByVal value As String, _
											  ByVal valueMini As Integer, _
											  ByVal valueMax As Integer) As Boolean
		Try
			' Steps run in order: empty, then numeric, then range. The range is inclusive, so
			' value "10" with min 1 and max 10 passes, and "11" fails.
			If Not ChkEmptyValue(value) Then
				Return False
			End If

			'数値チェック
			If Not IsNumeric(value) Then
				Return False
			End If

			'範囲チェック
			Dim intValue As Integer = Convert.ToInt32(value)

			If intValue < valueMini Or valueMax < intValue Then
				Return False
			End If

		Catch ex As Exception
			Return False
		End Try

		Return True
	End Function

	''' <summary>
	''' HTPからNotifyServerのコマンド実行時の引数指定にて、Boolean型をチェックする関数
	''' 設定値がtrue / falseでない場合、失敗
	''' </summary>
	''' <param name="value">チェックする値</param>
	''' <returns>フォーマット通りの場合:true / それ以外の場合:false</returns>
	Public Shared Function ChkformatValue(ByVal value As String) As Boolean
		Try
			If Not ChkEmptyValue(value) Then
				Return False
			End If

			' LCase makes the check case-insensitive, so "TRUE" and "False" pass and "yes" or "1"
			' fail.
			Dim lValue As String = LCase(value)
			If Not String.Compare(lValue, "true") = 0 _
				   And Not String.Compare(lValue, "false") = 0 Then
				Return False
			End If
		Catch ex As Exception
			Return False
		End Try

		Return True
	End Function

	''' <summary>
	''' ファイルフォーマットをチェックする関数
	''' </summary>
	''' <param name="value">チェックする値</param>
	''' <returns>フォーマット通りの場合:true / それ以外の場合:false</returns>
	Public Shared Function ChkFileformatValue(ByVal value As String) As Boolean
		Try
			If Not ChkEmptyValue(value) Then
				Return False
			End If

			Dim lValue As String = LCase(value)
			' Each comma-separated token must be exactly all, pdf, tiff or jpeg. Tokens are not
			' trimmed, so "pdf, tiff" fails on " tiff", and a trailing comma fails on its empty
			' token. Mixes such as "all,pdf" pass.
			Dim arr() As String = Split(lValue, ",")
			For i As Integer = 0 To arr.Length - 1
				If Not String.Compare(arr(i), "all") = 0 _
					And Not String.Compare(arr(i), "pdf") = 0 _
						And Not String.Compare(arr(i), "tiff") = 0 _
							And Not String.Compare(arr(i), "jpeg") = 0 Then
					Return False
				End If
			Next i

		Catch ex As Exception
			Return False
		End Try
		Return True
	End Function

	''' <summary>
	''' thread_useのフォーマットをチェックする関数
	''' </summary>
	''' <param name="value">チェックする値</param>
	''' <returns>フォーマット通りの場合:true,それ以外の場合:false</returns>
	Public Shared Function GetBooleanformatValue(ByVal value As String) As Boolean
		' Unlike ChkformatValue, this returns the parsed value rather than a format check. Only
		' "true" in any case gives True, and every other text, including "false", gives False.
		Try
			'lValue=小文字化
			Dim lValue As String = LCase(value)
			'小文字化後、"true"であった場合
			If String.Compare(lValue, "true") = 0 Then
				Return True
				'小文字化後、"false"であった場合
			ElseIf String.Compare(lValue, "false") = 0 Then
				Return False
			End If

		Catch ex As Exception
			Throw ex
		End Try

		Return False
	End Function

	''' <summary>
	''' 日付のフォーマットをチェックする関数
	''' </summary>
	''' <param name="value">チェックする値</param>
	''' <returns>フォーマット通りの場合:true,それ以外の場合:false</returns>
	Public Shared Function ChkDate(ByVal value As String) As Boolean
		'日付型変数
		Dim dateValue As New DateTime
		Try
			'空文字チェック
			If String.IsNullOrEmpty(value) Then
				Return False
			End If

			'文字数判別
			Dim len As Integer = value.Length
			' Only eight-character input such as yyyyMMdd is accepted. It is rewritten to
			' yyyy/MM/dd and parsed, so a bad month, a bad day or non-digits raise FormatException
			' and give False.
			If len.Equals(8) = False Then
				Return False
			End If

			'日付へ変換
			value = value.Substring(0, 4) + "/" + value.Substring(4, 2) + "/" + value.Substring(6, 2)
			' DateTime.Parse uses the current culture. The parsed value is not used; only success
			' or failure matters.
			dateValue = DateTime.Parse(value)

		Catch f As FormatException
			Return False
		Catch ex As Exception
			Throw ex
		End Try

		Return True
	End Function

	''' <summary>
	''' メッセージ選択関数
	''' </summary>
	''' <param name="msg_id">選択するメッセージID</param>
	''' <param name="addMsg">置き換え文字列</param>
	''' <returns>DialogResult</returns>
	Public Shared Function GetMessage(ByVal msg_id As String, ByVal addMsg As String) As System.Windows.Forms.DialogResult
		' msg_id picks the text, icon and buttons. addMsg is inserted only for IDs whose text uses
		' it, and an unknown ID shows the system error text followed by addMsg.
		Dim msg As String = ""
		'ボタン
		Dim MsgType As System.Windows.Forms.MessageBoxButtons
		'アイコン
		Dim MsgIcon As System.Windows.Forms.MessageBoxIcon

		Try
			Select Case msg_id
				Case "Imsg_0001"	'Infomationメッセージ
					msg = "設定が変更されました。"
					MsgIcon = MessageBoxIcon.Information
					MsgType = MessageBoxButtons.OK
				Case "Imsg_0002"
					msg = "初期設定を行ってください。"
					MsgIcon = MessageBoxIcon.Information
					MsgType = MessageBoxButtons.OK
				Case "Imsg_0003"
					msg = "監視フォルダ<" & addMsg & ">が存在しません。" & vbCrLf & _
						  "設定を行ってください。"
					MsgIcon = MessageBoxIcon.Information
					MsgType = MessageBoxButtons.OK
				' The Amsg IDs use Yes/No buttons, so callers read the returned DialogResult. For
				' the OK-only IDs the result is always OK.
				Case "Amsg_0001"	'Questionメッセージ
					msg = "ファイル格納通知ツールを終了しますか？"
					MsgIcon = MessageBoxIcon.Question
					MsgType = MessageBoxButtons.YesNo
				Case "Amsg_0002"
					msg = "監視フォルダを削除します。よろしいですか？"
					MsgIcon = MessageBoxIcon.Question
					MsgType = MessageBoxButtons.YesNo
				Case "Wmsg_0001"	'Warningメッセージ
					msg = "ログ表示期間の入力が不正です。"
					MsgIcon = MessageBoxIcon.Exclamation
					MsgType = MessageBoxButtons.OK
				Case "Wmsg_0002"
					msg = "監視フォルダの最大登録数を超えています。"
					MsgIcon = MessageBoxIcon.Exclamation
					MsgType = MessageBoxButtons.OK
				Case "Wmsg_0003"
					msg = "監視フォルダが選択されていません。"
					MsgIcon = MessageBoxIcon.Exclamation
					MsgType = MessageBoxButtons.OK
				Case "Wmsg_0004"
					msg = addMsg & "の設定内容が不正です。" & vbCrLf & "正しい値を設定し直してください。"
					MsgIcon = MessageBoxIcon.Exclamation
					MsgType = MessageBoxButtons.OK
				Case "Wmsg_0005"
					msg = "この監視フォルダは既に登録されています。"
					MsgIcon = MessageBoxIcon.Exclamation
					MsgType = MessageBoxButtons.OK
				Case "Wmsg_0006"
					msg = "設定が登録されませんでした。" & vbCrLf & _
						  "アプリケーションを終了します。"
					MsgIcon = MessageBoxIcon.Exclamation
					MsgType = MessageBoxButtons.OK
				Case "Emsg_0001"	'Errorメッセージ
					msg = "このアプリケーションは既に起動しています。"
					MsgIcon = MessageBoxIcon.Error
					MsgType = MessageBoxButtons.OK
				Case "Emsg_0002"
					msg = "設定ファイルが存在しません。" & vbCrLf & _
						  "処理を終了します。"
					MsgIcon = MessageBoxIcon.Error
					MsgType = MessageBoxButtons.OK
				Case "Emsg_0003"
					msg = "設定内容が不正です。" & vbCrLf & "(" & addMsg & ")"
					MsgIcon = MessageBoxIcon.Error
					MsgType = MessageBoxButtons.OK
				Case "Emsg_0004"
					msg = "設定ファイルの作成に失敗しました。"
					MsgIcon = MessageBoxIcon.Error
					MsgType = MessageBoxButtons.OK
				Case "Emsg_0005"
					msg = "格納通知ログファイルの作成に失敗しました" & vbCrLf & _
						  addMsg
					MsgIcon = MessageBoxIcon.Error
					MsgType = MessageBoxButtons.OK
				Case "Emsg_0006"
					msg = "処理ログファイルの作成に失敗しました。" & vbCrLf & _
						  addMsg
					MsgIcon = MessageBoxIcon.Error
					MsgType = MessageBoxButtons.OK
				Case "Emsg_0007"
					msg = "ログフォルダの作成に失敗しました。" & vbCrLf & _
						  addMsg
					MsgIcon = MessageBoxIcon.Error
					MsgType = MessageBoxButtons.OK
				Case "Emsg_0008"
					msg = "ログファイルの削除に失敗しました。" & vbCrLf & _
						  addMsg
					MsgIcon = MessageBoxIcon.Error
					MsgType = MessageBoxButtons.OK
				Case "Emsg_0009"
					msg = "格納通知ログファイルの読み込みに失敗しました。" & vbCrLf & _
						  addMsg
					MsgIcon = MessageBoxIcon.Error
					MsgType = MessageBoxButtons.OK
				Case Else
					msg = "システムエラーが発生しました。" & vbCrLf & _
						  addMsg
					MsgIcon = MessageBoxIcon.Error
					MsgType = MessageBoxButtons.OK
			End Select

			' The dialog title is always Constant.APPLICATION_NAME.
			Return MessageBox.Show(msg, Constant.APPLICATION_NAME, MsgType, MsgIcon)

		Catch ex As Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' フォルダ監視間隔時間を取得する関数
	''' </summary>
	''' <returns>フォルダ監視間隔時間(ミリ秒)</returns>
	Public Shared Function AcquireFolderInterval() As Integer
		Dim intInterval As Integer

		' The setting is in seconds and the timer needs milliseconds, so "5" gives 5000.
		Try
			'フォルダ監視間隔時間取得
			intInterval = Convert.ToInt32(SetupFile.FolderInterval) * 1000
		Catch ex As Exception
			' If the setting cannot be converted, a trace line records the old and default values
			' and the default, also in seconds, is scaled to milliseconds.
			Dim msg As String = Common.UnionStrings("設定内容が不正のためデフォルト値を設定します。(フォルダ監視間隔時間)：", _
													 SetupFile.FolderInterval, _
													 " → ", Constant.DEFAULT_FOLDER_INTERVAL, _
													 "")

			JobLog.GetInstance.WriteTraceLog("", "", msg, "(AcquireFolderInterval)")
			Return Convert.ToInt32(Constant.DEFAULT_FOLDER_INTERVAL) * 1000
		End Try

		Return intInterval
	End Function

	''' <summary>
	''' 文字列を連結する関数
	''' </summary>
	''' <param name="msg1">文字列1</param>
	''' <param name="msg2">文字列2</param>
	''' <param name="msg3">文字列3</param>
	''' <param name="msg4">文字列4</param>
	''' <param name="msg5">文字列5</param>
	''' <returns>連結した文字列</returns>
	Public Shared Function UnionStrings(ByVal msg1 As String, _
										ByVal msg2 As String, _
										ByVal msg3 As String, _
										ByVal msg4 As String, _
										ByVal msg5 As String) As String

		' StringBuilder.Append of Nothing appends nothing, so callers can pass "" or Nothing for
		' unused parts, as AcquireFolderInterval does with the fifth one.
		Dim sb As New System.Text.StringBuilder
		Dim strMsg As String = ""

		Try
			sb.Append(msg1)
			sb.Append(msg2)
			sb.Append(msg3)
			sb.Append(msg4)
			sb.Append(msg5)
			strMsg = sb.ToString
		Catch ex As Exception
			Throw ex
		End Try

		Return strMsg

	End Function

	''' <summary>
	''' 読み込んだ文字列をスプリットする関数
	''' </summary>
	''' <param name="ReadLine">読み込んだ文字列</param>
	''' <param name="SplitChar">分割する文字列</param>
	''' <param name="Value">分割した値</param>
	''' <returns>成功した場合:true / 失敗した場合:false</returns>
	Public Shared Function ReadLineSplit(ByVal ReadLine As String, ByVal SplitChar As String, ByRef Value() As String) As Boolean

		Try
			' CChar keeps only the first character of SplitChar, so a longer separator string
			' splits on its first character alone. String.Split never returns Nothing, so False in
			' practice comes only from the Catch, for example when ReadLine is Nothing.
			Value = ReadLine.Split(CChar(SplitChar))
			If Value Is Nothing Then
				Return False
			End If

		Catch ex As Exception
			Return False
		End Try

		Return True
	End Function

	''' <summary>
	''' ログメッセージを取得する関数
	''' </summary>
	''' <param name="msg_id">取得するログメッセージID</param>
	''' <returns>ログメッセージ</returns>
	Public Shared Function GetLogMessage(ByVal msg_id As String) As String
		Try
			' The shorter overloads pad the missing extra texts with "" and pass them to the
			' four-argument version.
			Return GetLogMessage(msg_id, "", "", "")

		Catch ex As Exception
			Throw ex
		End Try
	End Function

	Public Shared Function GetLogMessage(ByVal msg_id As String, ByVal addMsg1 As String) As String
		Try
			Return GetLogMessage(msg_id, addMsg1, "", "")

		Catch ex As Exception
			Throw ex
		End Try
	End Function

	Public Shared Function GetLogMessage(ByVal msg_id As String, ByVal addMsg1 As String, ByVal addMsg2 As String) As String
		Try
			Return GetLogMessage(msg_id, addMsg1, addMsg2, "")

		Catch ex As Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' ログメッセージを取得する関数
	''' </summary>
	''' <param name="msg_id">対応メッセージID</param>
	''' <param name="addMsg1">追加メッセージ１</param>
	''' <param name="addMsg2">追加メッセージ２</param>
	''' <param name="addMsg3">追加メッセージ３</param>
	''' <returns>ログメッセージ</returns>
	Public Shared Function GetLogMessage(ByVal msg_id As String, _
										ByVal addMsg1 As String, _
										ByVal addMsg2 As String, _
										ByVal addMsg3 As String) As String
		Dim msg As String = ""

		Try
			' Codes 1xxx are information texts and 2xxx are error texts. Each template takes only
			' the extra texts it has placeholders for. 1007 uses none, and any unknown code, such
			' as the "9999" used in this file, gives the system error text with addMsg1 appended.
			Select Case msg_id
				Case "1001"	'Infomationログ
					msg = "指定された監視フォルダが存在しません。"
				Case "1002"
					msg = String.Format("設定内容が不正のためデフォルト値を設定します。({0})：{1} → {2}", _
										addMsg1, addMsg2, addMsg3)
				Case "1003"
					msg = String.Format("設定内容が不正のため値は設定されません。({0})：{1}", _
										addMsg1, addMsg2)
				Case "1004"
					msg = String.Format("ファイルの削除に失敗しました。({0})", _
										addMsg1)
				Case "1005"
					msg = String.Format("ファイルが存在しません。({0})", _
										addMsg1)
				Case "1006"
					msg = String.Format("外部プログラムの起動に失敗しました。({0})", _
										addMsg1)
				Case "1007"
					msg = String.Format("格納通知ログファイルの書き込みに失敗しました。")
				Case "1008"
					msg = String.Format("設定内容が不正です。({0})", _
										addMsg1)
				Case "1009"
					msg = String.Format("外部プログラムの起動でタイムアウトが発生しました。({0})", _
										addMsg1)

				Case "2001"	'Errorログ
					msg = String.Format("格納通知ログファイルの読み込みに失敗しました。({0})", _
										addMsg1)
				Case "2002"
					msg = String.Format("格納通知ログファイルの内容が不正です。({0})", _
										addMsg1)
				Case "2003"
					msg = String.Format("サウンド再生でエラーが発生しました。({0})", _
										addMsg1)
				Case Else
					msg = String.Format("システムエラーが発生しました。{0}", addMsg1)
			End Select

			Return msg

		Catch ex As Exception
			Throw ex
		End Try

	End Function

	''' <summary>
	''' ファイル更新がないかをチェックする関数
	''' </summary>
	''' <param name="file">チェック対象のファイル</param>
	''' <returns>取り込みが終了している場合:true / それ以外の場合:false</returns>
	Public Shared Function ChkFileSize(ByVal file As String) As Boolean
		Dim i As Integer

		Dim fi1 As FileInfo
		Dim fi2 As FileInfo
		Dim msg As String = ""
		Dim size As Long

		Try
			' A file counts as fully arrived only when its size stops growing between two checks
			' and it can be opened for read/write.
			JobLog.GetInstance.WriteTraceLog("", "", "ファイルサイズチェックを開始します。：" + file.ToString, _
											 "(ChkFileSize)")
			fi1 = New FileInfo(file)
			' This first length is the baseline. A missing file throws here and ends in the Catch
			' with False.
			size = fi1.Length

			' The loop bound is inclusive, so FileRetry 3 with FileInterval 2 means at most 4
			' checks, spaced 2 seconds apart, about 8 seconds of waiting.
			For i = 0 To CInt(SetupFile.FileRetry)
				Threading.Thread.Sleep(CInt(SetupFile.FileInterval) * 1000)
				'ファイルサイズを取得
				fi2 = New FileInfo(file)

				' Growth moves the baseline forward and waits again. When the size is unchanged,
				' the file is opened to check it, and a locked file leads to another wait. A
				' shrinking size matches neither branch and just waits again.
				If size < fi2.Length Then
					msg = "ファイルを取り込み中です。:" + file.ToString + _
						  " 前回ファイル容量：" + size.ToString + " 現在ファイル容量：" + fi2.Length.ToString
					JobLog.GetInstance.WriteTraceLog("", "", msg, "(ChkFileSize)")
					size = fi2.Length
				ElseIf size = fi2.Length Then
					msg = "ファイル取り込み終了:" + file.ToString + _
						  " 前回ファイル容量：" + size.ToString + " 現在ファイル容量：" + fi2.Length.ToString
					JobLog.GetInstance.WriteTraceLog("", "", msg, "(ChkFileSize)")

					If ChkFileOpen(file) Then
						JobLog.GetInstance.WriteTraceLog("", "", "ファイルサイズチェックを終了します。", "(ChkFileSize)")
						Return True
					Else
						JobLog.GetInstance.WriteTraceLog("", "", "ファイルがロックされています。" + file.ToString, "(ChkFileSize)")
					End If
				End If
			Next i
			' Reached only when every check is used up without a successful open, so the caller
			' leaves this file out of the current notice.
			msg = "ファイルサイズのリトライ回数を超えました。今回の通知対象から除外します。:" + file.ToString + _
										"リトライ回数：" + SetupFile.FileRetry.ToString
			JobLog.GetInstance.WriteTraceLog("", "", msg, "(ChkFileSize)")
			Return False
		Catch ex As Exception
			JobLog.GetInstance.WriteTraceLog("", "", "ファイルサイズのチェックが失敗しました。：" + file.ToString, _
											 "(ChkFileSize)" + ex.Message)
			Return False
		End Try

	End Function

	''' <summary>
	''' ファイルオープンのチェックをする関数
	''' </summary>
	''' <param name="file">チェック対象対象のファイル</param>
	''' <returns>ロックがかかっていない場合,true,それ以外の場合,false</returns>
	Public Shared Function ChkFileOpen(ByVal file As String) As Boolean

		Dim fs As FileStream = Nothing
		Try
			'ファイルストリームを取得する
			fs = New FileStream(file, FileMode.Open, FileAccess.ReadWrite)
			Return True
		Catch ex As Exception
			JobLog.GetInstance.WriteTraceLog("", "", "ファイルオープンに失敗しました。：" + file.ToString, _
											 "(ChkFileOpen)" + ex.Message)
			Return False
		Finally
			'何か開かれていたらClose()する
			If Not IsNothing(fs) Then
				' Finally runs after Return True as well, so the test handle is always released
				' before the caller goes on.
				fs.Close()
			End If
		End Try

	End Function

	''' <summary>
	''' whatcher格納用関数
	''' </summary>
	''' <param name="folder">対象フォルダ</param>
	''' <param name="fileList">作成日時順のファイル一覧</param>
	''' <returns>true</returns>
	Public Shared Function GetSortedFileList(ByVal folder As String, ByRef fileList As ArrayList) As Boolean
		' Full paths are appended to the caller's fileList without clearing it, so the caller must
		' pass a created list. Only files directly in folder are read, not subfolders, and folder
		' errors are rethrown.
		Try
			Dim di As New IO.DirectoryInfo(folder)

			'Listをつくる
			Dim l As New Generic.List(Of IO.FileInfo)

			For Each fi As IO.FileInfo In di.GetFiles()
				l.Add(fi)
			Next

			'Sort
			l.Sort(AddressOf CreationTimeComparer)
			'CreationTimeの早い方から格納
			For Each fi As IO.FileInfo In l
				fileList.Add(fi.FullName)
			Next
		Catch ex As Exception
			Throw ex
		End Try

		Return True
	End Function

	''' <summary>
	''' ファイルソートのための関数
	''' </summary>
	''' <param name="fInfo1">ファイル情報オブジェクト１</param>
	''' <param name="fInfo2">ファイル情報オブジェクト２</param>
	''' <returns>ソート結果</returns>
	Private Shared Function CreationTimeComparer(ByVal fInfo1 As FileInfo, ByVal fInfo2 As FileInfo) As Integer
		'ファイルの作成日時を比べる
		Dim result As Integer = 0
		Try
			' A negative result puts fInfo1 first. Equal creation times fall back to name order,
			' so the sort result does not depend on how GetFiles ordered the files.
			result = fInfo1.CreationTime.CompareTo(fInfo2.CreationTime)

			If result = 0 Then
				'作成時刻が同じなら、名前で比べる
				result = fInfo1.Name.CompareTo(fInfo2.Name)
			End If
		Catch ex As Exception
			Throw ex
		End Try
		Return result
	End Function

	''' <summary>
	''' 通知対象ファイルの最も早い作成時刻と最も遅い作成時刻を取得する関数
	''' </summary>
	''' <param name="htNotify">通知対象ファイル</param>
	''' <param name="minTime">最も早い作成時刻</param>
	''' <param name="maxTime">最も遅い作成時刻</param>
	Public Shared Function GetMinTimeMaxTime(ByVal htNotify As Hashtable, ByRef minTime As String, ByRef maxTime As String) As Boolean
		Try
			Dim list As Generic.List(Of FileInfo) = New Generic.List(Of FileInfo)
			' Each htNotify value must be an ArrayList of file paths, and the paths from all keys
			' are merged into one list before sorting.
			For Each key As String In htNotify.Keys
				Dim al As ArrayList = DirectCast(htNotify(key), ArrayList)
				For Each filePath As String In al
					Dim fi As FileInfo = New FileInfo(filePath)
					list.Add(fi)
				Next
			Next
			'Sort
			list.Sort(AddressOf CreationTimeComparer)
			' Times are formatted as hour and minute only, so 09:05 gives "0905". An empty
			' htNotify makes list(0) throw, which gives False and leaves minTime and maxTime
			' unchanged.
			minTime = Format(File.GetCreationTime(list(0).FullName), "HHmm")
			maxTime = Format(File.GetCreationTime(list.Item(list.Count - 1).FullName), "HHmm")
		Catch ex As Exception
			Return False
		End Try
		Return True
	End Function

	''' <summary>
	''' 通知メッセージを取得する関数
	''' </summary>
	''' <param name="setFile">設定ファイル</param>
	''' <param name="folderPath">監視フォルダパス</param>
	''' <returns>通知メッセージ</returns>
	Public Shared Function GetNotifyMessage(ByVal setFile As SetupFile, ByVal folderPath As String) As String
		Dim maxNum As Integer
		Dim fldInfo As FolderInfo
		Dim i As Integer
		Dim msg As String

		Try
			' Folder entries are scanned by index, up to at most SetupFile.MaxFolderCount of them,
			' stopping early by comparing the index with setFile.GetFolderCount.
			maxNum = CInt(SetupFile.MaxFolderCount)
			For i = 0 To maxNum - 1
				If i > setFile.GetFolderCount Then
					Exit For
				End If

				'フォルダ情報を取得する
				fldInfo = setFile.GetFolderInfo(i)
				' The path match is an exact, case-sensitive string compare. If no entry matches,
				' Constant.DEFAULT_MESSAGE is returned, and the same happens after any error,
				' which is logged.
				If fldInfo.FolderFromPath = folderPath Then
					Return fldInfo.FolderMessage
				End If
			Next
			Return Constant.DEFAULT_MESSAGE
		Catch ex As Exception
			msg = GetLogMessage("9999")
			JobLog.GetInstance.WriteErrorLog("", "9999", msg, "(getNotifyNum)" + ex.Message)
			Return Constant.DEFAULT_MESSAGE
		End Try

	End Function

	''' <summary>
	''' 通知件数を取得する関数
	''' </summary>
	''' <param name="htNotify">通知対象ファイル</param>
	''' <returns>通知件数</returns>
	Public Shared Function getNotifyNum(ByVal htNotify As Hashtable) As String
		Dim intNum As Integer
		Try
			'通知件数が最大値以下の場合(連続通知に含める)
			intNum = 0
			' The file counts in all per-folder lists are summed, so lists of 2 and 3 give "5".
			For Each folder As String In htNotify.Keys
				'通知件数を加算する
				Dim ar As ArrayList = htNotify(folder)
				intNum += ar.Count
			Next
			Return intNum.ToString
		Catch ex As Exception
			Dim msg As String = GetLogMessage("9999")
			JobLog.GetInstance.WriteErrorLog("", "9999", msg, "(getNotifyNum)" + ex.Message)
			Return False
		End Try
	End Function

	''' <summary>
	''' バルーン文字列を置き換える関数
	''' </summary>
	''' <param name="balloontiptext">バルーン文字列</param>
	''' <param name="overNum">連続通知件数</param>
	''' <param name="stReplace">置き換え文字列</param>
	Public Shared Function replaceString(ByRef balloontiptext As String, ByVal overNum As Integer, ByVal stReplace As String) As Boolean
		Try
			' Text no longer than overNum is left unchanged. Longer text is cut to overNum
			' characters, split into lines, and lines are dropped from the end until the marker
			' stReplace fits.
			If balloontiptext.Length > overNum Then
				'文字列を切り出す
				Dim stSub As String = balloontiptext.Substring(0, overNum)
				Dim ar As New ArrayList
				Dim sr As New IO.StringReader(stSub)
				While sr.Peek >= 0
					Dim line As String = sr.ReadLine()
					ar.Add(line)
				End While
				' cutLength sums line lengths from the last line back, with line breaks not
				' counted. The first line at which the sum reaches stReplace.Length is replaced by
				' stReplace, and the lines after it were already removed. For example, "aaaa",
				' "bbbb" and "cccc" joined by CR+LF with overNum 12 keep "aaaa" and "bbbb". With
				' stReplace "...", the sum is 4 at "bbbb", which gives "aaaa" then "...".
				Dim cutLength As Integer = 0
				'後ろから最終行まで読み込み
				For i As Integer = ar.Count - 1 To 0 Step -1
					cutLength += ar(i).ToString.Length
					If cutLength >= stReplace.Length Then
						ar(i) = stReplace
						Exit For
					Else
						' If no line ever reaches the marker length, every line is removed and the
						' text ends up empty.
						ar.RemoveAt(i)
					End If
				Next
				' The remaining lines are joined with Environment.NewLine and no break before the
				' first line, and the result is written back through the ByRef argument.
				balloontiptext = ""
				Dim lineCount As Integer = 0
				For Each buf As String In ar
					'最初の通知ならそのままとする
					If lineCount = 0 Then
						balloontiptext = balloontiptext & buf
					Else
						balloontiptext = balloontiptext & Environment.NewLine & buf
					End If
					lineCount = lineCount + 1
				Next

			End If
			Return True
		Catch ex As Exception
			Dim msg As String = GetLogMessage("9999")
			JobLog.GetInstance.WriteErrorLog("", "9999", msg, "(replaceString)" + ex.Message)
			Return False
		End Try
	End Function

#End Region

End Class
