' Keeps the program's settings in an XML file whose configuration/appSettings element holds add
' elements with key and value attributes: seven keys per numbered folder slot plus global polling,
' sound, log and timing keys. CreateConfigFile writes a file of defaults; ReadConfigFile copies
' each key into Shared string fields and rebuilds the Shared folder list; ChkInputValue then
' appends keys still Nothing to the file, replaces empty or out-of-range values in memory only,
' and validates folder slots up to the first failure. Settings and folder list are Shared across
' instances, the file path is per instance, and ReadConfigFile must run before ChkInputValue.
Imports System.Xml

Public Class SetupFile

    '---共通部分---

    Private valueConfigFilePath As String

    ''' <summary>
    ''' Each setting is kept as the raw string read from the file and is Shared, so every SetupFile
    ''' instance reads and writes the same values. Nothing means no read has found the key yet; the
    ''' Chk…KeyEmpty methods treat Nothing as a missing key, append it to the file and fill in the
    ''' default.
    ''' </summary>
    Shared valueFolderInterval As String
    Shared valueDefaultMessage As String
    Shared valueMaxFolderCount As String
    Shared valuePollingFileType As String
    Shared valueSendSound As String
    Shared valueSendSoundType As String
    Shared valueSendSoundFile As String
    Shared valueErrorSound As String
    Shared valueErrorSoundType As String
    Shared valueErrorSoundFile As String
    Shared valueLogFolderPath As String
    Shared valueLogSaveDay As String
    Shared valueLogLevel As String
    Shared valueFileInterval As String
    Shared valueFileRetry As String
    Shared valueFolderExistTime As String
    Shared valuePopupNotify As String

    ''' <summary>
    ''' Created when the type is first initialized, which runs the constructor and so calls
    ''' Common.GetMyDocPath; an exception there surfaces as a TypeInitializationException on the
    ''' first use of SetupFile.
    ''' </summary>
    Private Shared sFile As New SetupFile()

    ''' <summary>
    ''' Per-folder key stems: the 1-based slot number is appended, so slot 1's path key is
    ''' "Folder.FromPath1". ReadConfigFile, CreateConfigFile and ChkObserFolderKeyEmpty all build
    ''' keys this way, so a change here alters what every one of them reads and writes.
    ''' </summary>
    Public Shared ReadOnly FOLDER_FROM_PATH As String = "Folder.FromPath"
    Public Shared ReadOnly FOLDER_ENABLED As String = "Folder.Enabled"
    Public Shared ReadOnly FOLDER_EXECPROGRAM As String = "Folder.ExecProgram"
    Public Shared ReadOnly FOLDER_NOTIFY As String = "Folder.Notify"
    Public Shared ReadOnly FOLDER_MESSAGE As String = "Folder.Message"
    Public Shared ReadOnly FOLDER_EXECWAIT As String = "Folder.ExecWait"
    Public Shared ReadOnly FOLDER_EXECTIMEOUT As String = "Folder.ExecTimeout"

    ''' <summary>
    ''' Global key names, used unchanged as the key attribute of an add element; lookups match them
    ''' with exact, case-sensitive string comparison.
    ''' </summary>
    Public Shared ReadOnly MAX_FOLDER_COUNT As String = "MaxFolderCount"
    Public Shared ReadOnly DEFAULT_MESSAGE As String = "DefaultMessage"
    Public Shared ReadOnly FILE_TYPE As String = "PollingFileType"
    Public Shared ReadOnly FOLDER_INTERVAL As String = "FolderPollingInterval"

    Public Shared ReadOnly SEND_SOUND As String = "Send.Sound"
    Public Shared ReadOnly SEND_SOUND_TYPE As String = "Send.SoundType"
    Public Shared ReadOnly SEND_SOUND_FILE As String = "Send.SoundFile"
    Public Shared ReadOnly ERROR_SOUND As String = "Error.Sound"
    Public Shared ReadOnly ERROR_SOUND_TYPE As String = "Error.SoundType"
    Public Shared ReadOnly ERROR_SOUND_FILE As String = "Error.SoundFile"

    Public Shared ReadOnly LOG_FOLDER As String = "LogToPath"
    Public Shared ReadOnly LOG_SAVE_DAY As String = "Log.SaveDay"
    Public Shared ReadOnly LOG_LEVEL As String = "Log.Level"

    Public Shared ReadOnly FILE_INTERVAL As String = "FilePollingInterval"
    Public Shared ReadOnly FILE_RETRY As String = "FileRetry"
    Public Shared ReadOnly FOLDER_EXIST_TIME As String = "FolderExistTime"
    Public Shared ReadOnly POPUP_NOTIFY As String = "PopupNotify"

    ''' <summary>
    ''' Written as the first comment of a new file by CreateConfigFile; it tells the user to escape
    ''' &amp;, &lt; and " by hand when editing the file.
    ''' </summary>
    Public Shared ReadOnly XML_HEADLINE As String = _
    vbCrLf + "・半角文字列で「&」や「<」を指定する場合は以下の内容でエスケープしてください。" + vbCrLf + _
    "「&」:「&amp;」" + vbCrLf + _
    "「<」:「&lt;」" + vbCrLf + _
    "「""」:「&quot;」""" + vbCrLf
    ''' <summary>
    ''' Comment texts written ahead of keys by CreateConfigFile and the three-argument
    ''' AppendConfigFile. XmlWriter.WriteComment rejects text containing "--" or ending in "-", so
    ''' edits to these strings must avoid both.
    ''' </summary>
    Public Shared ReadOnly XML_FOLDER_FROM_PATH_MSG As String = " 監視フォルダのパス "
    Public Shared ReadOnly XML_MAX_FOLDER_ENABLED_MSG As String = " 監視フォルダの有効化：True：有効  False：無効 "
    Public Shared ReadOnly XML_FOLDER_EXECPROGRAM_MSG As String = " ファイル格納時に起動されるプログラムのパス%s が指定されている場合は、対象ファイルのパスで置き換える "
    Public Shared ReadOnly XML_FOLDER_NOTIFY_MSG As String = " プログラム起動後、通知メッセージを表示するかどうか：通知する:True  通知しない:False "
    Public Shared ReadOnly XML_FOLDER_MSG As String = " 通知メッセージの内容 "
    Public Shared ReadOnly XML_FOLDER_EXECWAIT_MSG As String = " プログラム起動後、プログラムの終了を待つかどうかTrue：終了を待つ　Flse：終了を待たない"
    Public Shared ReadOnly XML_FOLDER_EXECTIMEOUT_MSG As String = " プログラム終了までのタイムアウト値(秒)：0～3600"

    Public Shared ReadOnly XML_MAX_FOLDER_COUNT_MSG As String = " 監視フォルダの最大登録数 "
    Public Shared ReadOnly XML_DEFAULT_MESSAGE_MSG As String = " 監視フォルダ毎の通知メッセージが設定されていない場合のデフォルトメッセージ "
    Public Shared ReadOnly XML_FILE_TYPE_MSG As String = " 監視対象ファイル形式：ALL:全てのファイル PDF:PDFファイル TIFF:TIFFファイル  JPEG:JPEGファイル "
    Public Shared ReadOnly XML_FOLDER_INTERVAL_MSG As String = " フォルダを監視する間隔(秒)：10～300 "

    Public Shared ReadOnly XML_SEND_SOUND_MSG As String = " 格納を音で知らせる：True：ON  False：OFF "
    Public Shared ReadOnly XML_SEND_SOUND_TYPE_MSG As String = " サウンド形式：システムビープ音:0  サウンドファイル選択:1 "
    Public Shared ReadOnly XML_SEND_SOUND_FILE_MSG As String = " サウンドファイルパス(フルパス)"
    Public Shared ReadOnly XML_ERROR_SOUND_MSG As String = " エラー時に音で知らせる：True:ON　False:OFF "
    Public Shared ReadOnly XML_ERROR_SOUND_TYPE_MSG As String = " エラーサウンド形式：システムビープ音:0  サウンドファイル選択:1 "
    Public Shared ReadOnly XML_ERROR_SOUND_FILE_MSG As String = " エラーサウンドファイルパス(フルパス) "

    Public Shared ReadOnly XML_LOG_FOLDER_MSG As String = " ログファイルの格納フォルダパス "
    Public Shared ReadOnly XML_LOG_SAVE_DAY_MSG As String = " ログファイルの保存期間(日)：1～99 "
    Public Shared ReadOnly XML_LOG_LEVEL_MSG As String = " ログ情報ファイルの出力レベル：通常モード:0 デバックモード:1 "

    Public Shared ReadOnly XML_FILE_INTERVAL_MSG As String = " ファイルサイズ監視間隔：ファイルサイズ監視間隔(単位：秒) "
    Public Shared ReadOnly XML_FILE_RETRY_MSG As String = " ファイルサイズ監視回数：ファイルサイズ監視回数 "
    Public Shared ReadOnly XML_FOLDER_EXIST_TIME_MSG As String = " フォルダ存在確認時間：フォルダ存在確認時間(単位：秒) "
    Public Shared ReadOnly XML_POPUP_NOTIFY_MSG As String = " ポップアップ（バルーン）通知：True：ON  False：OFF "

    ''' <summary>
    ''' Shared list of FolderInfo, one per slot, rebuilt by ReadConfigFile in slot order, so index i
    ''' holds slot i+1. The Chk methods index into it up to MaxFolderCount - 1, so its length must
    ''' match MaxFolderCount after normalization.
    ''' </summary>
    Private Shared arrFolderInfo As New ArrayList()

    Public Sub New()
        ' The file path is per instance, unlike the settings; TestConfigFilePath can replace it
        ' afterwards.
        valueConfigFilePath = Common.GetMyDocPath() + "\" + Constant.FILE_CONFIG_NAME
    End Sub

    Public ReadOnly Property ConfigFilePath() As String
        Get
            Return valueConfigFilePath
        End Get
    End Property
    ''' <summary>
    ''' Appends to the shared list; a Nothing argument throws before the list changes.
    ''' ReadConfigFile calls this once per slot after clearing the list.
    ''' </summary>
    Public Sub SetFolderInfo(ByVal fInfo As CyraRen.FolderInfo)
        If fInfo Is Nothing Then
            Throw New ArgumentNullException()
        End If
        arrFolderInfo.Add(fInfo)
    End Sub
    ''' <summary>
    ''' An index outside 0 to GetFolderCount() - 1 makes ArrayList throw
    ''' ArgumentOutOfRangeException. The stored object itself is returned, so setting its
    ''' properties, as ChkObserFolderKeyEmpty does, changes the shared list entry.
    ''' </summary>
    Public Function GetFolderInfo(ByVal index As Integer) As CyraRen.FolderInfo
        If arrFolderInfo(index).Equals(Nothing) Then
            Throw New ArgumentNullException()
        Else
            Return CType(arrFolderInfo(index), FolderInfo)
        End If
    End Function
    ''' <summary>
    ''' Equals the number of slots ReadConfigFile loaded, as long as nothing else has been added
    ''' since.
    ''' </summary>
    Public Function GetFolderCount() As Integer
        Return arrFolderInfo.Count
    End Function

    ''' <summary>
    ''' Plain accessors over the Shared fields: no checks run on set, so a value assigned here is
    ''' used as is until the next ReadConfigFile overwrites it or a Chk method replaces it.
    ''' </summary>
    Public Shared Property FolderInterval() As String
        Set(ByVal Value As String)
            valueFolderInterval = Value
        End Set
        Get
            Return valueFolderInterval
        End Get
    End Property
    Public Shared Property DefaultMessage() As String
        Set(ByVal Value As String)
            valueDefaultMessage = Value
        End Set
        Get
            Return valueDefaultMessage
        End Get
    End Property
    Public Shared Property MaxFolderCount() As String
        Set(ByVal Value As String)
            valueMaxFolderCount = Value
        End Set
        Get
            Return valueMaxFolderCount
        End Get
    End Property
    Public Shared Property PollingFileType() As String
        Set(ByVal Value As String)
            valuePollingFileType = Value
        End Set
        Get
            Return valuePollingFileType
        End Get
    End Property
    Public Shared Property SendSound() As String
        Set(ByVal Value As String)
            valueSendSound = Value
        End Set
        Get
            Return valueSendSound
        End Get
    End Property
    Public Shared Property SendSoundType() As String
        Set(ByVal Value As String)
            valueSendSoundType = Value
        End Set
        Get
            Return valueSendSoundType
        End Get
    End Property
    Public Shared Property SendSoundFile() As String
        Set(ByVal Value As String)
            valueSendSoundFile = Value
        End Set
        Get
            Return valueSendSoundFile
        End Get
    End Property
    Public Shared Property ErrorSound() As String
        Set(ByVal Value As String)
            valueErrorSound = Value
        End Set
        Get
            Return valueErrorSound
        End Get
    End Property
    Public Shared Property ErrorSoundType() As String
        Set(ByVal Value As String)
            valueErrorSoundType = Value
        End Set
        Get
            Return valueErrorSoundType
        End Get
    End Property
    Public Shared Property ErrorSoundFile() As String
        Set(ByVal Value As String)
            valueErrorSoundFile = Value
        End Set
        Get
            Return valueErrorSoundFile
        End Get
    End Property
    Public Shared Property LogFolderPath() As String
        Set(ByVal Value As String)
            valueLogFolderPath = Value
        End Set
        Get
            Return valueLogFolderPath
        End Get
    End Property
    Public Shared Property LogSaveDay() As String
        Set(ByVal Value As String)
            valueLogSaveDay = Value
        End Set
        Get
            Return valueLogSaveDay
        End Get
    End Property
    Public Shared Property LogLevel() As String
        Set(ByVal Value As String)
            valueLogLevel = Value
        End Set
        Get
            Return valueLogLevel
        End Get
    End Property
    Public Shared Property FileInterval() As String
        Set(ByVal Value As String)
            valueFileInterval = Value
        End Set
        Get
            Return valueFileInterval
        End Get
    End Property
    Public Shared Property FileRetry() As String
        Set(ByVal Value As String)
            valueFileRetry = Value
        End Set
        Get
            Return valueFileRetry
        End Get
    End Property
    Public Shared Property FolderExistTime() As String
        Set(ByVal Value As String)
            valueFolderExistTime = Value
        End Set
        Get
            Return valueFolderExistTime
        End Get
    End Property

    Public Shared Property PopupNotify() As String
        Set(ByVal Value As String)
            valuePopupNotify = Value
        End Set
        Get
            Return valuePopupNotify
        End Get
    End Property

    ''' <summary>
    ''' Changes only this instance's file path; later reads, writes and appends by this instance use
    ''' the new file, while the Shared settings and folder list keep what the previous file gave
    ''' until ReadConfigFile runs again.
    ''' </summary>
    Public Property TestConfigFilePath() As String
        Set(ByVal Value As String)
            valueConfigFilePath = Value
        End Set
        Get
            Return valueConfigFilePath
        End Get
    End Property

    ''' <summary>
    ''' Returns False, with nothing rethrown, when the file is missing, a key lookup fails or any
    ''' exception occurs; an early False can leave some Shared fields updated and the folder list
    ''' partly rebuilt. Each key is looked up by a separate ReadXMLAttributes call that loads the
    ''' file again, so one call parses the file 16 + 7 × maxCount times, 86 times for 10 slots.
    ''' </summary>
    Public Function ReadConfigFile() As Boolean
        Dim logMessage As String = ""
        Dim maxCount As Integer = 0

        Try
            ' A missing file is reported through Common.GetMessage with code Emsg_0002 and stops
            ' before any field is touched.
            If Not (System.IO.File.Exists(valueConfigFilePath)) Then '対象ファイルが存在しない場合
                Call Common.GetMessage("Emsg_0002", "")
                Return False
            End If

            ' These two come before the folder loop because MaxFolderCount decides how many slots
            ' to read.
            If Not ReadXMLAttributes(DEFAULT_MESSAGE, valueDefaultMessage) Then
                Return False
            End If

            If Not ReadXMLAttributes(MAX_FOLDER_COUNT, valueMaxFolderCount) Then
                Return False
            End If

            ' Picks the slot count: a value that fails Common.ChkEmptyValue or
            ' Common.ChkformatNumerical with bounds 1 and 99 gives
            ' Constant.DEFAULT_MAX_FOLDER_COUNT, otherwise the string is converted implicitly. So
            ' "5" reads five slots, while "0", "abc" or a missing key fall back to the default.
            ' ChkEnvironmentSetUp applies the same rule to MaxFolderCount later, which keeps the
            ' list length and the count equal.
            If (Not Common.ChkEmptyValue(MaxFolderCount)) Or (Not Common.ChkformatNumerical(MaxFolderCount, 1, 99)) Then
                maxCount = Constant.DEFAULT_MAX_FOLDER_COUNT
            Else
                maxCount = valueMaxFolderCount
            End If

            ' Clearing first means a retry rebuilds the list instead of adding to it.
            arrFolderInfo.Clear()
            Dim i As Integer = 0
            For i = 0 To maxCount - 1 Step 1
                Dim fInfo As New FolderInfo()

                ' With i = 0 the key is "Folder.FromPath1". The property is passed ByRef, so
                ' Visual Basic copies it in and writes the result back after the call; a key not
                ' in the file writes back the value the new FolderInfo already held.
                If Not ReadXMLAttributes(SetupFile.FOLDER_FROM_PATH + (i + 1).ToString(), fInfo.FolderFromPath) Then
                    Return False
                End If

                If Not ReadXMLAttributes(SetupFile.FOLDER_ENABLED + (i + 1).ToString(), fInfo.FolderEnabled) Then
                    Return False
                End If

                If Not ReadXMLAttributes(SetupFile.FOLDER_EXECPROGRAM + (i + 1).ToString(), fInfo.FolderExecProgram) Then
                    Return False
                End If

                If Not ReadXMLAttributes(SetupFile.FOLDER_NOTIFY + (i + 1).ToString(), fInfo.FolderNotify) Then
                    Return False
                End If

                If Not ReadXMLAttributes(SetupFile.FOLDER_MESSAGE + (i + 1).ToString(), fInfo.FolderMessage) Then
                    Return False
                End If

                If Not ReadXMLAttributes(SetupFile.FOLDER_EXECWAIT + (i + 1).ToString(), fInfo.FolderExecWait) Then
                    Return False
                End If

                If Not ReadXMLAttributes(SetupFile.FOLDER_EXECTIMEOUT + (i + 1).ToString(), fInfo.FolderExecTimeout) Then
                    Return False
                End If

                ' Every slot is added even when none of its keys exist, so on success the list has
                ' exactly maxCount entries; fields of absent keys are left for
                ' ChkObserFolderKeyEmpty to check.
                Call SetFolderInfo(fInfo)
            Next

            ' Remaining global keys. A key absent from the file leaves its Shared field as it was,
            ' so after one full ChkInputValue pass a later read keeps the earlier default rather
            ' than going back to Nothing.
            If Not ReadXMLAttributes(FILE_TYPE, valuePollingFileType) Then
                Return False
            End If

            ' Flags, types and numbers all stay text here; nothing is checked until the Chk
            ' methods run.
            If Not ReadXMLAttributes(SEND_SOUND, valueSendSound) Then
                Return False
            End If

            If Not ReadXMLAttributes(SEND_SOUND_TYPE, valueSendSoundType) Then
                Return False
            End If

            If Not ReadXMLAttributes(SEND_SOUND_FILE, valueSendSoundFile) Then
                Return False
            End If

            If Not ReadXMLAttributes(ERROR_SOUND, valueErrorSound) Then
                Return False
            End If

            If Not ReadXMLAttributes(ERROR_SOUND_TYPE, valueErrorSoundType) Then
                Return False
            End If

            If Not ReadXMLAttributes(ERROR_SOUND_FILE, valueErrorSoundFile) Then
                Return False
            End If

            If Not ReadXMLAttributes(FOLDER_INTERVAL, valueFolderInterval) Then
                Return False
            End If

            If Not ReadXMLAttributes(LOG_SAVE_DAY, valueLogSaveDay) Then
                Return False
            End If

            If Not ReadXMLAttributes(LOG_LEVEL, valueLogLevel) Then
                Return False
            End If

            If Not ReadXMLAttributes(FILE_INTERVAL, valueFileInterval) Then
                Return False
            End If

            If Not ReadXMLAttributes(FILE_RETRY, valueFileRetry) Then
                Return False
            End If

            ' Passing the Shared property ByRef works through the same copy-back as passing the
            ' backing fields above, so both forms have the same effect.
            If Not ReadXMLAttributes(FOLDER_EXIST_TIME, FolderExistTime) Then
                Return False
            End If

            If Not ReadXMLAttributes(POPUP_NOTIFY, PopupNotify) Then
                Return False
            End If
        Catch ex As Exception
            ' Any exception, such as a failed conversion of MaxFolderCount, is reported with code
            ' Emsg_9999 and the exception text, and the method returns False instead of throwing.
            Call Common.GetMessage("Emsg_9999", ex.Message)
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Looks up one key and signals only by its return value: True when the file loads and the scan
    ''' completes, whether or not the key was found, and False on any exception. lpValue is assigned
    ''' only on a match, so a missing key shows only as the value staying unchanged.
    ''' </summary>
    Private Function ReadXMLAttributes(ByVal lpKey As String, ByRef lpValue As String) As Boolean

        Dim appsettingsElement As XmlNode
        Dim childNode As XmlNode

        Try
            Dim xmlDocument As New XmlDocument()
            ' With no resolver, external DTDs or entities referenced by the file are not fetched
            ' while loading.
            xmlDocument.XmlResolver = Nothing
            xmlDocument.Load(valueConfigFilePath)

            ' The indexers return the first child element with that name, or Nothing; a file
            ' lacking configuration or appSettings then throws a NullReferenceException here,
            ' which the Catch turns into False.
            appsettingsElement = xmlDocument("configuration")("appSettings")

            For Each childNode In appsettingsElement

                ' Only add elements are examined; comment nodes, such as the ones CreateConfigFile
                ' writes, have the name "#comment" and are skipped.
                If childNode.Name.Equals("add") Then

                    ' An add element without a key attribute, or a matching one without a value
                    ' attribute, throws a NullReferenceException and makes the whole lookup return
                    ' False. Exit For keeps the first match when a key occurs twice.
                    If childNode.Attributes.GetNamedItem("key").Value = lpKey Then

                        '値を返す
                        lpValue = childNode.Attributes.GetNamedItem("value").InnerText

                        '正常終了
                        Exit For

                    End If

                End If

            Next

        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Replaces the value of an existing key and saves the file. A sub key of "" uses lpKey alone;
    ''' otherwise the key is built by Common.UnionStrings from lpSubKey, "." and lpKey. Nothing for
    ''' any argument throws ArgumentNullException; load or save errors are rethrown, so the result
    ''' is only ever True.
    ''' </summary>
    Public Function WriteConfigFile(ByVal lpSubKey As String, ByVal lpKey As String, _
                                    ByVal lpValue As String) As Boolean

        If lpSubKey Is Nothing Then
            Throw New ArgumentNullException()
        End If

        If lpKey Is Nothing Then
            Throw New ArgumentNullException()
        End If

        If lpValue Is Nothing Then
            Throw New ArgumentNullException()
        End If

        Dim targetKey As String = Nothing

        If (lpSubKey.Equals("")) Then
            targetKey = lpKey
        Else
            targetKey = Common.UnionStrings(lpSubKey, ".", lpKey, "", "")
        End If

        Try
            Dim xmlDoc As New XmlDocument()
            Dim appsettingsElement As XmlNode
            Dim childNode As XmlNode

            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(valueConfigFilePath)

            appsettingsElement = xmlDoc("configuration")("appSettings")

            ' Unlike ReadXMLAttributes, the loop does not stop at the first match, so every add
            ' element with the key gets the new value. When no element matches, no element is
            ' added.
            For Each childNode In appsettingsElement
                If childNode.Name.Equals("add") Then
                    If childNode.Attributes.GetNamedItem("key").Value = targetKey Then
                        childNode.Attributes.GetNamedItem("value").Value = lpValue
                    End If
                End If
            Next

            ' The document is saved whether or not a key matched.
            xmlDoc.Save(valueConfigFilePath)
        Catch ex As Exception
            Throw ex
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Adds a comment node and then a new add element at the end of appSettings and saves the file.
    ''' It never looks for an existing element with that key, so calling it for a key already
    ''' present creates a duplicate that ReadXMLAttributes ignores, since it takes the first match.
    ''' Nothing arguments throw ArgumentNullException before the Try; load or save errors are
    ''' reported as Emsg_0004 and return False.
    ''' </summary>
    Public Function AppendConfigFile(ByVal key As String, ByVal value As String, ByVal comment As String) As Boolean

        If key Is Nothing Then
            Throw New ArgumentNullException()
        End If

        If value Is Nothing Then
            Throw New ArgumentNullException()
        End If

        If comment Is Nothing Then
            Throw New ArgumentNullException()
        End If

        Try
            Dim xmlDoc As New XmlDocument()
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(valueConfigFilePath)

            Dim CommentElement As XmlComment
            Dim targetElement As XmlElement
            Dim appsettingsElement As XmlNode = xmlDoc("configuration")("appSettings")

            ' The comment goes in first so it sits directly above the element it describes,
            ' matching the layout CreateConfigFile writes.
            CommentElement = xmlDoc.CreateComment(comment)
            appsettingsElement.AppendChild(CommentElement)

            targetElement = xmlDoc.CreateElement("add")
            targetElement.SetAttribute("key", key)
            targetElement.SetAttribute("value", value)

            appsettingsElement.AppendChild(targetElement)

            xmlDoc.Save(valueConfigFilePath)
        Catch ex As Exception
            Call Common.GetMessage("Emsg_0004", ex.Message)
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Same as the three-argument form but with no comment; ChkObserFolderKeyEmpty uses it for
    ''' folder slot keys.
    ''' </summary>
    Public Function AppendConfigFile(ByVal key As String, ByVal value As String) As Boolean

        If key Is Nothing Then
            Throw New ArgumentNullException()
        End If

        If value Is Nothing Then
            Throw New ArgumentNullException()
        End If

        Try
            Dim xmlDoc As New XmlDocument()
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(valueConfigFilePath)

            Dim targetElement As XmlElement
            Dim appsettingsElement As XmlNode = xmlDoc("configuration")("appSettings")

            targetElement = xmlDoc.CreateElement("add")
            targetElement.SetAttribute("key", key)
            targetElement.SetAttribute("value", value)

            appsettingsElement.AppendChild(targetElement)

            xmlDoc.Save(valueConfigFilePath)
        Catch ex As Exception
            Call Common.GetMessage("Emsg_0004", ex.Message)
            Return False
        End Try

        Return True

    End Function


    ''' <summary>
    ''' Writes a new file of default values at the configured path and reports failures as Emsg_0004
    ''' with a False result. It does not touch the Shared fields or the folder list; ReadConfigFile
    ''' must run to load what it wrote.
    ''' </summary>
    Public Function CreateConfigFile() As Boolean

        Dim settings As XmlWriterSettings = New XmlWriterSettings
        ' Output has an XML declaration and tab indentation, with attributes kept on the element's
        ' line.
        settings.OmitXmlDeclaration = False
        settings.Indent = True
        settings.IndentChars = vbTab

        '改行は自動
        settings.NewLineOnAttributes = False

        Try
            Dim i As Integer
            ' XmlWriter.Create creates the file, replacing an existing one, before anything is
            ' written.
            Dim writer As XmlWriter = XmlWriter.Create(valueConfigFilePath, settings)
            writer.WriteStartDocument()
            writer.WriteComment(XML_HEADLINE)
            writer.WriteStartElement("configuration")
            writer.WriteStartElement("appSettings")

            ' Slots for the default folder count are written regardless of MaxFolderCount. If the
            ' count is raised, the higher slots are added later by ChkObserFolderKeyEmpty.
            For i = 1 To CInt(Constant.DEFAULT_MAX_FOLDER_COUNT)
                ' Keys are written grouped by kind, not by slot: all paths, then all enabled
                ' flags, and so on, with a comment only before slot 1 of each group. With a
                ' default count of 3 the first four nodes are the path comment, Folder.FromPath1,
                ' Folder.FromPath2 and Folder.FromPath3, followed by the enabled comment and
                ' Folder.Enabled1. Reading depends only on key names, not on order.
                If (i = 1) Then
                    AddXmlAttribute(writer, SetupFile.FOLDER_FROM_PATH + i.ToString(), Constant.DEFAULT_FOLDER_FROM_PATH, XML_FOLDER_FROM_PATH_MSG)
                Else
                    AddXmlAttribute(writer, SetupFile.FOLDER_FROM_PATH + i.ToString(), Constant.DEFAULT_FOLDER_FROM_PATH)
                End If
            Next

            For i = 1 To CInt(Constant.DEFAULT_MAX_FOLDER_COUNT)
                If (i = 1) Then
                    AddXmlAttribute(writer, SetupFile.FOLDER_ENABLED + i.ToString(), Constant.DEFAULT_FOLDER_ENABLED, XML_MAX_FOLDER_ENABLED_MSG)
                Else
                    AddXmlAttribute(writer, SetupFile.FOLDER_ENABLED + i.ToString(), Constant.DEFAULT_FOLDER_ENABLED)
                End If
            Next

            For i = 1 To CInt(Constant.DEFAULT_MAX_FOLDER_COUNT)
                If (i = 1) Then
                    AddXmlAttribute(writer, SetupFile.FOLDER_EXECPROGRAM + i.ToString(), Constant.DEFAULT_FOLDER_EXECPROGRAM, XML_FOLDER_EXECPROGRAM_MSG)
                Else
                    AddXmlAttribute(writer, SetupFile.FOLDER_EXECPROGRAM + i.ToString(), Constant.DEFAULT_FOLDER_EXECPROGRAM)
                End If
            Next

            For i = 1 To CInt(Constant.DEFAULT_MAX_FOLDER_COUNT)
                If (i = 1) Then
                    AddXmlAttribute(writer, SetupFile.FOLDER_NOTIFY + i.ToString(), Constant.DEFAULT_FOLDER_NOTIFY, XML_FOLDER_NOTIFY_MSG)
                Else
                    AddXmlAttribute(writer, SetupFile.FOLDER_NOTIFY + i.ToString(), Constant.DEFAULT_FOLDER_NOTIFY)
                End If
            Next

            For i = 1 To CInt(Constant.DEFAULT_MAX_FOLDER_COUNT)
                If (i = 1) Then
                    ' Each slot's message starts as Constant.DEFAULT_SPACE_MESSAGE, the same value
                    ' ChkObserFolderKeyEmpty appends for a missing message key.
                    AddXmlAttribute(writer, SetupFile.FOLDER_MESSAGE + i.ToString(), Constant.DEFAULT_SPACE_MESSAGE, XML_FOLDER_MSG)
                Else
                    AddXmlAttribute(writer, SetupFile.FOLDER_MESSAGE + i.ToString(), Constant.DEFAULT_SPACE_MESSAGE)
                End If
            Next

            For i = 1 To CInt(Constant.DEFAULT_MAX_FOLDER_COUNT)
                If (i = 1) Then
                    AddXmlAttribute(writer, SetupFile.FOLDER_EXECWAIT + i.ToString(), Constant.DEFAULT_FOLDER_EXECWAIT, XML_FOLDER_EXECWAIT_MSG)
                Else
                    AddXmlAttribute(writer, SetupFile.FOLDER_EXECWAIT + i.ToString(), Constant.DEFAULT_FOLDER_EXECWAIT)
                End If
            Next

            For i = 1 To CInt(Constant.DEFAULT_MAX_FOLDER_COUNT)
                If (i = 1) Then
                    AddXmlAttribute(writer, SetupFile.FOLDER_EXECTIMEOUT + i.ToString(), Constant.DEFAULT_FOLDER_EXECTIMEOUT, XML_FOLDER_EXECTIMEOUT_MSG)
                Else
                    AddXmlAttribute(writer, SetupFile.FOLDER_EXECTIMEOUT + i.ToString(), Constant.DEFAULT_FOLDER_EXECTIMEOUT)
                End If
            Next

            ' Global keys follow the folder slots, each preceded by its own comment.
            AddXmlAttribute(writer, SetupFile.MAX_FOLDER_COUNT, Constant.DEFAULT_MAX_FOLDER_COUNT, XML_MAX_FOLDER_COUNT_MSG)
            AddXmlAttribute(writer, SetupFile.DEFAULT_MESSAGE, Constant.DEFAULT_MESSAGE, XML_DEFAULT_MESSAGE_MSG)
            AddXmlAttribute(writer, SetupFile.FILE_TYPE, Constant.DEFAULT_FILE_TYPE, XML_FILE_TYPE_MSG)
            AddXmlAttribute(writer, SetupFile.FOLDER_INTERVAL, Constant.DEFAULT_FOLDER_INTERVAL, XML_FOLDER_INTERVAL_MSG)

            AddXmlAttribute(writer, SetupFile.SEND_SOUND, Constant.DEFAULT_SEND_SOUND, XML_SEND_SOUND_MSG)
            AddXmlAttribute(writer, SetupFile.SEND_SOUND_TYPE, Constant.DEFAULT_SEND_SOUND_TYPE, XML_SEND_SOUND_TYPE_MSG)
            AddXmlAttribute(writer, SetupFile.SEND_SOUND_FILE, Constant.DEFAULT_SEND_SOUND_FILE, XML_SEND_SOUND_FILE_MSG)
            AddXmlAttribute(writer, SetupFile.ERROR_SOUND, Constant.DEFAULT_ERROR_SOUND, XML_ERROR_SOUND_MSG)
            AddXmlAttribute(writer, SetupFile.ERROR_SOUND_TYPE, Constant.DEFAULT_ERROR_SOUND_TYPE, XML_ERROR_SOUND_TYPE_MSG)
            AddXmlAttribute(writer, SetupFile.ERROR_SOUND_FILE, Constant.DEFAULT_ERROR_SOUND_FILE, XML_ERROR_SOUND_FILE_MSG)

            AddXmlAttribute(writer, SetupFile.LOG_SAVE_DAY, Constant.DEFAULT_OUTPUT_LOG_SAVE, XML_LOG_SAVE_DAY_MSG)
            AddXmlAttribute(writer, SetupFile.LOG_LEVEL, Constant.DEFAULT_LOG_LEVEL, XML_LOG_LEVEL_MSG)

            AddXmlAttribute(writer, SetupFile.FILE_INTERVAL, Constant.DEFAULT_FILE_SIZE_INTERVAL, XML_FILE_INTERVAL_MSG)
            AddXmlAttribute(writer, SetupFile.FILE_RETRY, Constant.DEFAULT_FILE_SIZE_RETRY, XML_FILE_RETRY_MSG)
            AddXmlAttribute(writer, SetupFile.FOLDER_EXIST_TIME, Constant.DEFAULT_FOLDER_EXIST_TIME, XML_FOLDER_EXIST_TIME_MSG)
            AddXmlAttribute(writer, SetupFile.POPUP_NOTIFY, Constant.DEFAULT_POPUP_NOTIFY, XML_POPUP_NOTIFY_MSG)

            ' The two calls close appSettings and then configuration, in reverse order of opening.
            writer.WriteEndElement()
            writer.WriteEndElement()

            writer.WriteEndDocument()
            ' Close flushes the buffered output to the file; until it runs the file may be
            ' incomplete.
            writer.Close()
        Catch ex As Exception
            Call Common.GetMessage("Emsg_0004", ex.Message)
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Writes one comment followed by an add element with key and value attributes to the open
    ''' writer and returns True; writer exceptions, such as a comment containing "--", are rethrown
    ''' to CreateConfigFile, whose Catch reports them.
    ''' </summary>
    Private Function AddXmlAttribute(ByVal writer As XmlWriter, ByVal keyValue As String, ByVal value As String, ByVal comment As String) As Boolean

        Try
            writer.WriteComment(comment)
            writer.WriteStartElement("add")
            writer.WriteStartAttribute("key")
            writer.WriteValue(keyValue)
            ' Starting the value attribute closes the still-open key attribute, so both end up on
            ' the same element; WriteValue escapes characters such as & and < in the text.
            writer.WriteStartAttribute("value")
            writer.WriteValue(value)
            writer.WriteEndAttribute()
            writer.WriteEndElement()
        Catch ex As Exception
            Throw ex
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Same element output as the four-argument form without the comment; CreateConfigFile uses it
    ''' for folder slots after the first.
    ''' </summary>
    Private Function AddXmlAttribute(ByVal writer As XmlWriter, ByVal keyValue As String, ByVal value As String) As Boolean

        Try
            writer.WriteStartElement("add")
            writer.WriteStartAttribute("key")
            writer.WriteValue(keyValue)
            writer.WriteStartAttribute("value")
            writer.WriteValue(value)
            writer.WriteEndAttribute()
            writer.WriteEndElement()
        Catch ex As Exception
            Throw ex
        End Try

        Return True

    End Function

    '---------------------
    '入力チェック
    '---------------------
    '戻り値
    '------------
    'True　→正常終了
    'False →エラー終了
    '------------

    Public Function ChkInputValue() As Boolean

        ' Runs the checks in a fixed order and stops at the first that returns False; exceptions
        ' from them are rethrown. Missing keys must be filled before values are normalized, and
        ' MaxFolderCount and FolderExistTime must be normalized before the folder checks index the
        ' list and parse the wait time. ReadConfigFile has to run first, since the folder checks
        ' use the list it builds.
        Try

            'ログの保存期間・保存深度の確認処理
            If Not ChkLogProperty() Then
                Return False
            End If

            ' ChkLogProperty comes first; it alone can fail on the log folder, and it settles the
            ' log folder, level and retention before any later check writes to JobLog.
            If Not ChkEnvironmentKeyEmpty() Then
                Return False
            End If

            If Not ChkSoundKeyEmpty() Then
                Return False
            End If

            '監視条件の設定チェック処理
            If Not ChkEnvironmentSetUp() Then
                Return False
            End If

            ' Like ChkEnvironmentSetUp, this rewrites values in memory only; the file keeps the
            ' rejected values, so the same warnings are logged on every read.
            If Not ChkSoundSetup() Then
                Return False
            End If

            ' This runs before ChkInputValueObserFolder so that no folder field is Nothing when
            ' Trim is called on it there.
            If Not ChkObserFolderKeyEmpty() Then
                Return False
            End If

            ' Stays "" unless a folder path was given but not found, which selects the message
            ' shown below.
            Dim errorFolderPath As String = ""
            If Not ChkInputValueObserFolder(errorFolderPath) Then
                ' Imsg_0002 covers empty paths, bad flags, missing programs and exceptions;
                ' Imsg_0003 carries the path of a folder that did not appear within
                ' FolderExistTime seconds.
                If errorFolderPath.Equals("") Then
                    Call Common.GetMessage("Imsg_0002", "")
                Else
                    Call Common.GetMessage("Imsg_0003", errorFolderPath)
                End If

                Return False
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return True

    End Function

    '-------------------------
    'ログプロパティの形式チェック処理
    '-------------------------
    '戻り値
    '------------
    'True　→正常終了
    'False →エラー終了
    '------------

    Private Function ChkLogProperty() As Boolean

        Dim logMessage As String = ""

        ' Any failure to settle the log folder makes the whole check fail with Imsg_0002, whether
        ' Common.ChkFolderPath rejects it or an exception occurs; the inner Try keeps that case
        ' from reaching the outer rethrow.
        Try

            'LogFolderチェック処理
            Try

                'ログフォルダ格納パスに値がセットされていない場合
                If (LogFolderPath Is Nothing) Then
                    ' ReadConfigFile never sets LogFolderPath, so unless it was assigned through
                    ' the property, it is derived here from Common.GetMyDocPath and
                    ' Constant.LOG_FOLDER.
                    LogFolderPath = Common.GetMyDocPath() + Constant.LOG_FOLDER
                End If

                '設定されているログフォルダが存在しない場合
                If (Not Common.ChkFolderPath(LogFolderPath, "L")) Then

                    ' Common.ChkFolderPath is called with mode "L"; a False result stops all
                    ' further checks.
                    Call Common.GetMessage("Imsg_0002", "")

                    Return False
                End If
            Catch ex As Exception

                Call Common.GetMessage("Imsg_0002", "")

                Return False
            End Try

            'LogLevelチェック処理
            If (LogLevel Is Nothing) Then
                ' Missing-key pattern used throughout the Chk…KeyEmpty methods: append the key
                ' with its default and comment to the file first, then set the value in memory,
                ' then log code 1002 with the key, the marker "キーなし" (no key) and the default. If
                ' the append fails, Emsg_0004 has already been reported and the method returns
                ' False with the value still Nothing.
                If Not AppendConfigFile(LOG_LEVEL, Constant.DEFAULT_OUTPUT_LOG_LEVEL, XML_LOG_LEVEL_MSG) Then
                    Return False
                End If
                LogLevel = Constant.DEFAULT_OUTPUT_LOG_LEVEL
                logMessage = Common.GetLogMessage("1002", LOG_LEVEL, _
                                                              "キーなし", Constant.DEFAULT_OUTPUT_LOG_LEVEL)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
            End If

            'LogSaveDayに値がセットされていない場合、初期値セット
            If LogSaveDay Is Nothing Then
                If Not AppendConfigFile(LOG_SAVE_DAY, Constant.DEFAULT_OUTPUT_LOG_SAVE, XML_LOG_SAVE_DAY_MSG) Then
                    Return False
                End If
                LogSaveDay = Constant.DEFAULT_OUTPUT_LOG_SAVE
                logMessage = Common.GetLogMessage("1002", LOG_SAVE_DAY, _
                                                              "キーなし", Constant.DEFAULT_OUTPUT_LOG_SAVE)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
            End If

            'LogSaveDay数値チェック
            If Not Common.ChkformatNumerical(LogSaveDay, 1, 99) Then
                ' Out-of-range values are replaced in memory only and logged with the rejected and
                ' the new value; the file keeps the old text. For example a LogSaveDay of "0" or
                ' "120" falls outside 1–99 and becomes Constant.DEFAULT_OUTPUT_LOG_SAVE.
                logMessage = Common.GetLogMessage("1002", LOG_SAVE_DAY, _
                                                              LogSaveDay, Constant.DEFAULT_OUTPUT_LOG_SAVE)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
                LogSaveDay = Constant.DEFAULT_OUTPUT_LOG_SAVE
            End If


            'LogLevel数値チェック
            If Not Common.ChkformatNumerical(LogLevel, 0, 1) Then
                ' LogLevel is accepted only as 0 or 1; anything else becomes
                ' Constant.DEFAULT_OUTPUT_LOG_LEVEL.
                logMessage = Common.GetLogMessage("1002", LOG_LEVEL, _
                                                              LogLevel, Constant.DEFAULT_OUTPUT_LOG_LEVEL)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
                LogLevel = Constant.DEFAULT_OUTPUT_LOG_LEVEL
            End If


        Catch ex As Exception
            Throw ex
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Fills in global polling and timing keys that no read has found, using the append-then-set
    ''' pattern of ChkLogProperty. Only Nothing counts as missing here; a key present with an empty
    ''' value is left for ChkEnvironmentSetUp to replace. Setting through the property or the
    ''' backing field has the same effect, as both touch the same Shared field.
    ''' </summary>
    Private Function ChkEnvironmentKeyEmpty() As Boolean

        Dim logMessage As String = ""

        Try


            'MAX_FOLDER_COUNTの値がキーなし場合
            If MaxFolderCount Is Nothing Then
                ' MaxFolderCount is filled here so that ChkObserFolderKeyEmpty always has a loop
                ' bound.
                If Not AppendConfigFile(MAX_FOLDER_COUNT, Constant.DEFAULT_MAX_FOLDER_COUNT, XML_MAX_FOLDER_COUNT_MSG) Then
                    Return False
                End If
                MaxFolderCount = Constant.DEFAULT_MAX_FOLDER_COUNT
                logMessage = Common.GetLogMessage("1002", MAX_FOLDER_COUNT, _
                                                               "キーなし", Constant.DEFAULT_MAX_FOLDER_COUNT)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
            End If

            'DEFAULT_MESSAGEの値がキーなし場合
            If DefaultMessage Is Nothing Then
                If Not AppendConfigFile(DEFAULT_MESSAGE, Constant.DEFAULT_MESSAGE, XML_DEFAULT_MESSAGE_MSG) Then
                    Return False
                End If
                valueDefaultMessage = Constant.DEFAULT_MESSAGE
                logMessage = Common.GetLogMessage("1002", DEFAULT_MESSAGE, _
                                                               "キーなし", Constant.DEFAULT_MESSAGE)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
            End If

            'FILE_TYPEの値がキーなし場合
            If PollingFileType Is Nothing Then
                If Not AppendConfigFile(FILE_TYPE, Constant.DEFAULT_FILE_TYPE, XML_FILE_TYPE_MSG) Then
                    Return False
                End If
                valuePollingFileType = Constant.DEFAULT_FILE_TYPE
                logMessage = Common.GetLogMessage("1002", FILE_TYPE, _
                                                               "キーなし", Constant.DEFAULT_FILE_TYPE)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
            End If

            'FileIntervalの値がキーなしパターン
            If (valueFileInterval Is Nothing) Then
                If Not AppendConfigFile(FILE_INTERVAL, Constant.DEFAULT_FILE_SIZE_INTERVAL, XML_FILE_INTERVAL_MSG) Then
                    Return False
                End If
                valueFileInterval = Constant.DEFAULT_FILE_SIZE_INTERVAL
                logMessage = Common.GetLogMessage("1002", FILE_INTERVAL, _
                                                   "キーなし", Constant.DEFAULT_FILE_SIZE_INTERVAL)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
            End If

            'FileRetryの値がキーなしパターン
            If (valueFileRetry Is Nothing) Then
                If Not AppendConfigFile(FILE_RETRY, Constant.DEFAULT_FILE_SIZE_RETRY, XML_FILE_RETRY_MSG) Then
                    Return False
                End If
                valueFileRetry = Constant.DEFAULT_FILE_SIZE_RETRY
                logMessage = Common.GetLogMessage("1002", FILE_RETRY, _
                                                   "キーなし", Constant.DEFAULT_FILE_SIZE_RETRY)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
            End If

            '通常ポーリング間隔
            If (FolderInterval Is Nothing) Then
                If Not AppendConfigFile(FOLDER_INTERVAL, Constant.DEFAULT_FOLDER_INTERVAL, XML_FOLDER_INTERVAL_MSG) Then
                    Return False
                End If
                FolderInterval = Constant.DEFAULT_FOLDER_INTERVAL
                logMessage = Common.GetLogMessage("1002", FOLDER_INTERVAL, _
                                                   "キーなし", Constant.DEFAULT_FOLDER_INTERVAL)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
            End If

            'PollingFileTypeの値がキーなしパターン
            If (PollingFileType Is Nothing) Then
                If Not AppendConfigFile(FILE_TYPE, Constant.DEFAULT_FILE_TYPE, XML_FILE_TYPE_MSG) Then
                    Return False
                End If
                PollingFileType = Constant.DEFAULT_FILE_TYPE
                logMessage = Common.GetLogMessage("1002", FILE_TYPE, _
                                                   "キーなし", Constant.DEFAULT_FILE_TYPE)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
            End If

            'FolderExistTimeの値がキーなしパターン
            If (valueFolderExistTime Is Nothing) Then
                If Not AppendConfigFile(FOLDER_EXIST_TIME, Constant.DEFAULT_FOLDER_EXIST_TIME, XML_FOLDER_EXIST_TIME_MSG) Then
                    Return False
                End If
                valueFolderExistTime = Constant.DEFAULT_FOLDER_EXIST_TIME
                logMessage = Common.GetLogMessage("1002", FOLDER_EXIST_TIME, _
                                                   "キーなし", Constant.DEFAULT_FOLDER_EXIST_TIME)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
            End If

            'PopupNotifyの値がキーなしパターン
            If (valuePopupNotify Is Nothing) Then
                If Not AppendConfigFile(POPUP_NOTIFY, Constant.DEFAULT_POPUP_NOTIFY, XML_POPUP_NOTIFY_MSG) Then
                    Return False
                End If
                valuePopupNotify = Constant.DEFAULT_POPUP_NOTIFY
                logMessage = Common.GetLogMessage("1002", POPUP_NOTIFY, _
                                                   "キーなし", Constant.DEFAULT_POPUP_NOTIFY)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Does the same for the six sound keys. A missing key is only filled in; whether its value is
    ''' usable is decided afterwards by ChkSoundSetup.
    ''' </summary>
    Private Function ChkSoundKeyEmpty() As Boolean

        Dim logMessage As String = ""

        Try

            'SendSoundの値がキーなしパターン
            If (SendSound Is Nothing) Then
                If Not AppendConfigFile(SEND_SOUND, Constant.DEFAULT_SEND_SOUND, XML_SEND_SOUND_MSG) Then
                    Return False
                End If
                SendSound = Constant.DEFAULT_SEND_SOUND
                logMessage = Common.GetLogMessage("1002", SEND_SOUND, _
                                                   "キーなし", Constant.DEFAULT_SEND_SOUND)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
            End If

            'SendSoundTypeの値がキーなしパターン
            If (SendSoundType Is Nothing) Then
                If Not AppendConfigFile(SEND_SOUND_TYPE, Constant.DEFAULT_SEND_SOUND_TYPE, XML_SEND_SOUND_TYPE_MSG) Then
                    Return False
                End If
                SendSoundType = Constant.DEFAULT_SEND_SOUND_TYPE
                logMessage = Common.GetLogMessage("1002", SEND_SOUND_TYPE, _
                                                   "キーなし", Constant.DEFAULT_SEND_SOUND_TYPE)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
            End If

            'SendSoundFileの値がキーなしパターン
            If (SendSoundFile Is Nothing) Then
                If Not AppendConfigFile(SEND_SOUND_FILE, Constant.DEFAULT_SEND_SOUND_FILE, XML_SEND_SOUND_FILE_MSG) Then
                    Return False
                End If
                SendSoundFile = Constant.DEFAULT_SEND_SOUND_FILE
                ' The file-path keys are logged without a default value, unlike the other keys.
                logMessage = Common.GetLogMessage("1002", SEND_SOUND_FILE, _
                                                   "キーなし")
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
            End If

            'ErrorSoundの値がキーなしパターン
            If (ErrorSound Is Nothing) Then
                If Not AppendConfigFile(ERROR_SOUND, Constant.DEFAULT_ERROR_SOUND, XML_ERROR_SOUND_MSG) Then
                    Return False
                End If
                ErrorSound = Constant.DEFAULT_ERROR_SOUND
                logMessage = Common.GetLogMessage("1002", ERROR_SOUND, _
                                                               "キーなし", Constant.DEFAULT_ERROR_SOUND)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
            End If

            'ErrorSoundTypeの値がキーなしパターン
            If (ErrorSoundType Is Nothing) Then
                If Not AppendConfigFile(ERROR_SOUND_TYPE, Constant.DEFAULT_ERROR_SOUND_TYPE, XML_ERROR_SOUND_TYPE_MSG) Then
                    Return False
                End If
                ErrorSoundType = Constant.DEFAULT_ERROR_SOUND_TYPE
                logMessage = Common.GetLogMessage("1002", ERROR_SOUND_TYPE, _
                                                               "キーなし", Constant.DEFAULT_ERROR_SOUND_TYPE)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
            End If

            'ErrorSoundFileの値がキーなしパターン
            If (ErrorSoundFile Is Nothing) Then
                If Not AppendConfigFile(ERROR_SOUND_FILE, Constant.DEFAULT_ERROR_SOUND_FILE, XML_ERROR_SOUND_FILE_MSG) Then
                    Return False
                End If
                ErrorSoundFile = Constant.DEFAULT_ERROR_SOUND_FILE
                logMessage = Common.GetLogMessage("1002", ERROR_SOUND_FILE, _
                                                               "キーなし")
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return True

    End Function

    ''' <summary>
    ''' For every slot from 1 to MaxFolderCount, appends each of the seven folder keys that is still
    ''' Nothing and sets the default on the list entry, logging code 1002 for each. Unlike the
    ''' global checks, no comment text is written with these keys.
    ''' </summary>
    Private Function ChkObserFolderKeyEmpty() As Boolean

        Dim logMessage As String = ""

        Dim i As Integer = 0
        Dim fInfo As FolderInfo = Nothing

        Try

            ' The string MaxFolderCount is converted implicitly for the bound; by now it has
            ' passed ChkEnvironmentSetUp, and ReadConfigFile sized the list by the same rule, so
            ' every index exists. A count that disagreed with the list length would make ArrayList
            ' throw, and the exception is rethrown.
            For i = 0 To MaxFolderCount - 1

                ' fInfo and GetFolderInfo(i) return the same object, so assignments below made
                ' through GetFolderInfo also change what fInfo sees.
                fInfo = CType(arrFolderInfo(i), FolderInfo)

                'FolderFromPathの値がキーなしパターン
                If (fInfo.FolderFromPath Is Nothing) Then
                    ' Appended without a comment, so the key lands at the end of appSettings after
                    ' everything CreateConfigFile wrote.
                    If Not AppendConfigFile(SetupFile.FOLDER_FROM_PATH + CStr(i + 1), Constant.DEFAULT_FOLDER_FROM_PATH) Then
                        Return False
                    End If
                    GetFolderInfo(i).FolderFromPath = Constant.DEFAULT_FOLDER_FROM_PATH
                    logMessage = Common.GetLogMessage("1002", SetupFile.FOLDER_FROM_PATH + CStr(i + 1), _
                                             "キーなし")
                    JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
                End If


                'FolderEnabledの値がキーなしパターン
                If (fInfo.FolderEnabled Is Nothing) Then
                    If Not AppendConfigFile(SetupFile.FOLDER_ENABLED + CStr(i + 1), Constant.DEFAULT_FOLDER_ENABLED) Then
                        Return False
                    End If
                    GetFolderInfo(i).FolderEnabled = Constant.DEFAULT_FOLDER_ENABLED
                    logMessage = Common.GetLogMessage("1002", SetupFile.FOLDER_ENABLED + CStr(i + 1), _
                                             "キーなし")
                    JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
                End If

                'FolderExecProgramの値がキーなしパターン
                If (fInfo.FolderExecProgram Is Nothing) Then
                    If Not AppendConfigFile(SetupFile.FOLDER_EXECPROGRAM + CStr(i + 1), Constant.DEFAULT_FOLDER_EXECPROGRAM) Then
                        Return False
                    End If
                    GetFolderInfo(i).FolderExecProgram = Constant.DEFAULT_FOLDER_EXECPROGRAM
                    logMessage = Common.GetLogMessage("1002", SetupFile.FOLDER_EXECPROGRAM + CStr(i + 1), _
                                             "キーなし")
                    JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
                End If

                'FolderNotifyの値がキーなしパターン
                If (fInfo.FolderNotify Is Nothing) Then
                    If Not AppendConfigFile(SetupFile.FOLDER_NOTIFY + CStr(i + 1), Constant.DEFAULT_FOLDER_NOTIFY) Then
                        Return False
                    End If
                    GetFolderInfo(i).FolderNotify = Constant.DEFAULT_FOLDER_NOTIFY
                    logMessage = Common.GetLogMessage("1002", SetupFile.FOLDER_NOTIFY + CStr(i + 1), _
                                             "キーなし")
                    JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
                End If

                'FolderMessageの値がキーなしパターン
                If (fInfo.FolderMessage Is Nothing) Then
                    If Not AppendConfigFile(SetupFile.FOLDER_MESSAGE + CStr(i + 1), Constant.DEFAULT_SPACE_MESSAGE) Then
                        Return False
                    End If
                    GetFolderInfo(i).FolderMessage = Constant.DEFAULT_SPACE_MESSAGE
                    logMessage = Common.GetLogMessage("1002", SetupFile.FOLDER_MESSAGE + CStr(i + 1), _
                                             "キーなし")
                    JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
                End If

                'FolderExecWaitの値がキーなしパターン
                If (fInfo.FolderExecWait Is Nothing) Then
                    If Not AppendConfigFile(SetupFile.FOLDER_EXECWAIT + CStr(i + 1), Constant.DEFAULT_FOLDER_EXECWAIT) Then
                        Return False
                    End If
                    GetFolderInfo(i).FolderExecWait = Constant.DEFAULT_FOLDER_EXECWAIT
                    logMessage = Common.GetLogMessage("1002", SetupFile.FOLDER_EXECWAIT + CStr(i + 1), _
                                             "キーなし")
                    JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
                End If

                'FolderExecTimeoutの値がキーなしパターン
                If (fInfo.FolderExecTimeout Is Nothing) Then
                    If Not AppendConfigFile(SetupFile.FOLDER_EXECTIMEOUT + CStr(i + 1), Constant.DEFAULT_FOLDER_EXECTIMEOUT) Then
                        Return False
                    End If
                    GetFolderInfo(i).FolderExecTimeout = Constant.DEFAULT_FOLDER_EXECTIMEOUT
                    logMessage = Common.GetLogMessage("1002", SetupFile.FOLDER_EXECTIMEOUT + CStr(i + 1), _
                                             "キーなし")
                    JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
                End If
            Next

        Catch ex As Exception
            Throw ex
        End Try
        Return True

    End Function

    '----------------------------
    '監視条件の設定チェック処理
    '----------------------------
    '戻り値
    '------------
    'True　→正常終了
    'False →エラー終了
    '------------
    Private Function ChkEnvironmentSetUp() As Boolean

        ' Normalizes global values in memory: each empty or invalid value is logged with code
        ' 1002, its key, the rejected text and the default, then replaced by the default. Nothing
        ' is written to the file. No value is Nothing here because ChkEnvironmentKeyEmpty ran
        ' first.
        Dim logMessage As String = ""

        Try


            'MAX_FOLDER_COUNTの値が規定外もしくは空の場合デフォルト値をセット
            If (Not Common.ChkEmptyValue(MaxFolderCount)) Or _
            (Not Common.ChkformatNumerical(MaxFolderCount, 1, 99)) Then
                ' Same bounds, 1 to 99, as ReadConfigFile uses when sizing the folder list, so the
                ' count kept here agrees with the list length.
                logMessage = Common.GetLogMessage("1002", MAX_FOLDER_COUNT, _
                                                           MaxFolderCount, Constant.DEFAULT_MAX_FOLDER_COUNT)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
                MaxFolderCount = Constant.DEFAULT_MAX_FOLDER_COUNT
            End If

            'DefaultMessageの値がNothingもしくは空の場合デフォルト値をセット
            If Not Common.ChkEmptyValue(DefaultMessage) Then
                logMessage = Common.GetLogMessage("1002", DEFAULT_MESSAGE, _
                                                           DefaultMessage, Constant.DEFAULT_MESSAGE)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
                DefaultMessage = Constant.DEFAULT_MESSAGE
            End If

            'PollingFileTypeの値がNothingもしくは空の場合デフォルト値をセット
            If Not Common.ChkEmptyValue(PollingFileType) Then
                logMessage = Common.GetLogMessage("1002", FILE_TYPE, _
              PollingFileType, Constant.DEFAULT_FILE_TYPE)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
                PollingFileType = Constant.DEFAULT_FILE_TYPE
            End If

            '指定されたファイル形式が不正な場合デフォルト値をセット
            If Not Common.ChkFileformatValue(PollingFileType) Then
                ' A non-empty type that Common.ChkFileformatValue rejects also falls back to
                ' Constant.DEFAULT_FILE_TYPE, logged a second time if both checks fire.
                logMessage = Common.GetLogMessage("1002", FILE_TYPE, _
              PollingFileType, Constant.DEFAULT_FILE_TYPE)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
                PollingFileType = Constant.DEFAULT_FILE_TYPE
            End If

            '	指定されたフォルダを監視する間隔(秒)が規定外もしくは空の場合（＜10～300＞）はデフォルト値をセット
            If Not Common.ChkformatNumerical(FolderInterval, 10, 300) Then
                ' For example, a FolderInterval of "5" is outside 10–300, so it is logged and
                ' replaced by Constant.DEFAULT_FOLDER_INTERVAL; the file still says 5 and the
                ' warning repeats on the next read.
                logMessage = Common.GetLogMessage("1002", FOLDER_INTERVAL, _
                                                           FolderInterval, Constant.DEFAULT_FOLDER_INTERVAL)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
                FolderInterval = Constant.DEFAULT_FOLDER_INTERVAL
            End If


            'FileIntervalの値が規定外か、空の場合デフォルト値をセット
            If Not Common.ChkformatNumerical(FileInterval, 1, 15) Then
                logMessage = Common.GetLogMessage("1002", FILE_INTERVAL, _
                                                           FileInterval, Constant.DEFAULT_FILE_SIZE_INTERVAL)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
                FileInterval = Constant.DEFAULT_FILE_SIZE_INTERVAL
            End If

            'ファイルサイズの監視回数の値が規定外か、空の場合デフォルト値をセット
            If Not Common.ChkformatNumerical(FileRetry, 1, 60) Then
                logMessage = Common.GetLogMessage("1002", FILE_RETRY, _
                                                           FileRetry, Constant.DEFAULT_FILE_SIZE_RETRY)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
                FileRetry = Constant.DEFAULT_FILE_SIZE_RETRY
            End If

            'FolderExistTimeの値が規定外か、空の場合デフォルト値をセット
            If Not Common.ChkformatNumerical(FolderExistTime, 5, 60) Then
                ' FolderExistTime is kept within 5–60 because ChkInputValueObserFolder parses it
                ' and sleeps that many seconds when a folder is missing; this step must precede
                ' that method.
                logMessage = Common.GetLogMessage("1002", FOLDER_EXIST_TIME, _
                                                           FolderExistTime, Constant.DEFAULT_FOLDER_EXIST_TIME)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
                FolderExistTime = Constant.DEFAULT_FOLDER_EXIST_TIME
            End If

            'PopupNotifyの値が規定外か、空の場合デフォルト値をセット
            If Not Common.ChkformatValue(PopupNotify) Then
                logMessage = Common.GetLogMessage("1002", POPUP_NOTIFY, _
                                                           PopupNotify, Constant.DEFAULT_POPUP_NOTIFY)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
                PopupNotify = Constant.DEFAULT_POPUP_NOTIFY
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return True

    End Function


    ''' <summary>
    ''' Normalizes sound settings the same way, in memory only: each on/off flag and sound type is
    ''' defaulted first if empty and then if badly formed, and a sound file is checked only when it
    ''' would be played. The function has no declared return type, so its True comes back as Object
    ''' and is converted where ChkInputValue tests it.
    ''' </summary>
    Private Function ChkSoundSetup()

        Dim logMessage As String = ""

        Try

            'SendSoundの値が規定外か、空の場合デフォルト値をセット
            If Not Common.ChkEmptyValue(SendSound) Then
                logMessage = Common.GetLogMessage("1002", SEND_SOUND, _
                                                           SendSound, Constant.DEFAULT_SEND_SOUND)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
                SendSound = Constant.DEFAULT_SEND_SOUND
            End If
            ' Runs after the emptiness check, so a value replaced there is checked by
            ' Common.ChkformatValue as well.
            If Not Common.ChkformatValue(SendSound) Then
                logMessage = Common.GetLogMessage("1002", SEND_SOUND, _
                                                           SendSound, Constant.DEFAULT_SEND_SOUND)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
                SendSound = Constant.DEFAULT_SEND_SOUND
            End If

            'SendSoundTypeの値が規定外か、空の場合デフォルト値をセット
            If Not Common.ChkEmptyValue(SendSoundType) Then
                logMessage = Common.GetLogMessage("1002", SEND_SOUND_TYPE, _
                                                           SendSoundType, Constant.DEFAULT_SEND_SOUND_TYPE)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
                SendSoundType = Constant.DEFAULT_SEND_SOUND_TYPE
            End If

            If Not Common.ChkformatNumerical(SendSoundType, 0, 1) Then
                logMessage = Common.GetLogMessage("1002", SEND_SOUND_TYPE, _
                                                           SendSoundType, Constant.DEFAULT_SEND_SOUND_TYPE)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
                SendSoundType = Constant.DEFAULT_SEND_SOUND_TYPE
            End If

            'SendSoundFileの値が規定外か、空の場合デフォルト値をセット
            If SendSound.Equals("True") And SendSoundType.Equals("1") Then
                ' Checked only when SendSound is exactly "True" and SendSoundType exactly "1",
                ' since String.Equals is case-sensitive; an empty path or a file that does not
                ' exist is logged with code 1003 and replaced by the default file. With the beep
                ' type "0" the path is not checked at all.
                If Not Common.ChkEmptyValue(SendSoundFile) Or Not System.IO.File.Exists(SendSoundFile) Then
                    logMessage = Common.GetLogMessage("1003", SEND_SOUND_FILE, _
                                                                SendSoundFile)
                    JobLog.GetInstance().WriteErrorLog("", "1003", logMessage, "")
                    SendSoundFile = Constant.DEFAULT_SEND_SOUND_FILE
                End If
            End If
            If Not Common.ChkEmptyValue(ErrorSound) Then
                logMessage = Common.GetLogMessage("1002", ERROR_SOUND, _
                                                           ErrorSound, Constant.DEFAULT_ERROR_SOUND)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
                ErrorSound = Constant.DEFAULT_ERROR_SOUND
            End If
            If Not Common.ChkformatValue(ErrorSound) Then
                logMessage = Common.GetLogMessage("1002", ERROR_SOUND, _
                                                           ErrorSound, Constant.DEFAULT_ERROR_SOUND)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
                ErrorSound = Constant.DEFAULT_ERROR_SOUND
            End If

            'ErrorSoundTypeの値が規定外か、空の場合デフォルト値をセット
            If Not Common.ChkEmptyValue(ErrorSoundType) Then
                logMessage = Common.GetLogMessage("1002", ERROR_SOUND_TYPE, _
                                                           ErrorSoundType, Constant.DEFAULT_ERROR_SOUND_TYPE)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
                ErrorSoundType = Constant.DEFAULT_ERROR_SOUND_TYPE
            End If

            If Not Common.ChkformatNumerical(ErrorSoundType, 0, 1) Then
                logMessage = Common.GetLogMessage("1002", ERROR_SOUND_TYPE, _
                                                           ErrorSoundType, Constant.DEFAULT_ERROR_SOUND_TYPE)
                JobLog.GetInstance().WriteErrorLog("", "1002", logMessage, "")
                ErrorSoundType = Constant.DEFAULT_ERROR_SOUND_TYPE
            End If

            ' Same rule for the error sound; by this point ErrorSound and ErrorSoundType are
            ' non-Nothing, so the Equals calls cannot throw.
            If ErrorSound.Equals("True") And ErrorSoundType.Equals("1") Then
                If Not Common.ChkEmptyValue(ErrorSoundFile) Or Not System.IO.File.Exists(ErrorSoundFile) Then
                    logMessage = Common.GetLogMessage("1003", ERROR_SOUND_FILE, _
                                          ErrorSoundFile)
                    JobLog.GetInstance().WriteErrorLog("", "1003", logMessage, "")
                    ErrorSoundFile = Constant.DEFAULT_ERROR_SOUND_FILE
                End If

            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return True

    End Function

    '-----------------------
    '監視フォルダパスチェック処理
    '-----------------------
    '戻り値
    '------------
    'True　→正常終了
    'False →エラー終了
    '------------

    Private Function ChkInputValueObserFolder(ByRef errorFolderPath As String) As Boolean

        ' Checks the folder slots in list order and returns False at the first bad one, after
        ' logging code 1008 with its key. Slot 1 is required: its path must be set and must exist.
        ' Later slots are optional: an empty path skips every check for that slot. errorFolderPath
        ' is set only when a given folder path still does not exist after the wait.
        Dim logMessage As String = ""

        Dim index As Integer
        Dim isSetupError As Boolean
        Dim programPath As String

        Try
            isSetupError = False
            index = 0
            programPath = ""
            For Each fInfo As FolderInfo In arrFolderInfo
                ' Index 0 is slot 1 and runs every check unconditionally; later slots go through
                ' the Else branch.
                If index = 0 Then
                    '--------------------
                    '第一番目フォルダの設定処理
                    '--------------------
                    '閲覧するフォルダの値にNULLや空があるかのチェック
                    If (Not Common.ChkEmptyValue(fInfo.FolderFromPath)) Then
                        ' An empty first path leaves errorFolderPath as "", so ChkInputValue shows
                        ' Imsg_0002 rather than a path.
                        logMessage = Common.GetLogMessage("1008", FOLDER_FROM_PATH + CStr(index + 1))
                        JobLog.GetInstance().WriteErrorLog("", "1008", logMessage, "フォルダ名が空です")
                        isSetupError = True

                        Exit For
                    End If

                    'フォルダ存在確認時間
                    Dim errorFolderExistTime As Integer = Integer.Parse(FolderExistTime) * 1000

                    '閲覧するフォルダの値が存在するか判断してください
                    If System.IO.Directory.Exists(fInfo.FolderFromPath) = False Then
                        ' A missing folder gets one second chance: the thread sleeps
                        ' FolderExistTime seconds and checks again. With FolderExistTime "10",
                        ' errorFolderExistTime is 10 × 1000 = 10000 ms, and the calling thread is
                        ' blocked for that whole time.
                        System.Threading.Thread.Sleep(errorFolderExistTime)

                        If System.IO.Directory.Exists(fInfo.FolderFromPath) = False Then
                            logMessage = Common.GetLogMessage("1008", FOLDER_FROM_PATH + CStr(index + 1))
                            JobLog.GetInstance().WriteErrorLog("", "1008", logMessage, "指定されたフォルダが見つかりません")

                            isSetupError = True
                            errorFolderPath = fInfo.FolderFromPath
                            Exit For
                        End If

                    End If

                    ' The enabled flag must be non-empty and accepted by Common.ChkformatValue.
                    If (Not Common.ChkEmptyValue(fInfo.FolderEnabled) Or _
                    Not Common.ChkformatValue(fInfo.FolderEnabled)) Then
                        logMessage = Common.GetLogMessage("1008", FOLDER_ENABLED + CStr(index + 1))
                        JobLog.GetInstance().WriteErrorLog("", "1008", logMessage, "")
                        isSetupError = True

                        Exit For
                    End If

                    ' The program setting may hold a quoted path followed by arguments;
                    ' surrounding spaces and quotes are trimmed and the text is cut at the next
                    ' quote. For example "C:\Tools\app.exe" "%s" becomes C:\Tools\app.exe" "%s
                    ' after trimming and C:\Tools\app.exe after the split.
                    programPath = fInfo.FolderExecProgram.Trim()
                    programPath = programPath.Trim(""""c)
                    Dim strArr() As String = Split(programPath, """")
                    ' An unquoted path followed by arguments is not split, so the whole text,
                    ' arguments included, goes to File.Exists; the program path must be quoted
                    ' when arguments follow it. An empty setting yields a single empty element, so
                    ' programPath is "" and the existence check is skipped.
                    programPath = strArr(0)

                    'プログラムの実在性の確認
                    If (Common.ChkEmptyValue(programPath)) And _
                    Not System.IO.File.Exists(programPath) Then
                        logMessage = Common.GetLogMessage("1008", FOLDER_EXECPROGRAM + CStr(index + 1))
                        JobLog.GetInstance().WriteErrorLog("", "1008", logMessage, "")
                        isSetupError = True

                        Exit For
                    End If

                    ' The wait, timeout (0–3600) and notify settings are checked only when a
                    ' program is set. These tests use the raw FolderExecProgram, so a value of
                    ' only quotes skips the existence check above but still triggers these checks.
                    If (Common.ChkEmptyValue(fInfo.FolderExecProgram)) AndAlso _
                    (Not Common.ChkEmptyValue(fInfo.FolderExecWait) Or _
                    Not Common.ChkformatValue(fInfo.FolderExecWait)) Then
                        logMessage = Common.GetLogMessage("1008", FOLDER_EXECWAIT + CStr(index + 1))
                        JobLog.GetInstance().WriteErrorLog("", "1008", logMessage, "")
                        isSetupError = True

                        Exit For
                    End If

                    If (Common.ChkEmptyValue(fInfo.FolderExecProgram)) AndAlso _
                    ((Not Common.ChkEmptyValue(fInfo.FolderExecTimeout) Or _
                    Not Common.ChkformatNumerical(fInfo.FolderExecTimeout, 0, 3600))) Then
                        logMessage = Common.GetLogMessage("1008", FOLDER_EXECTIMEOUT + CStr(index + 1))
                        JobLog.GetInstance().WriteErrorLog("", "1008", logMessage, "")
                        isSetupError = True

                        Exit For
                    End If

                    ' Notify is validated only with a program set, matching the wait and timeout
                    ' checks above.
                    If Common.ChkEmptyValue(fInfo.FolderExecProgram) Then

                        If (Not Common.ChkEmptyValue(fInfo.FolderNotify) Or _
                        Not Common.ChkformatValue(fInfo.FolderNotify)) Then
                            logMessage = Common.GetLogMessage("1008", FOLDER_NOTIFY + CStr(index + 1))
                            JobLog.GetInstance().WriteErrorLog("", "1008", logMessage, "")
                            isSetupError = True

                            Exit For
                        End If

                    End If

                Else
                    '--------------------
                    '第二番目以降フォルダの設定処理
                    '--------------------
                    'フォルダ存在確認時間
                    Dim errorFolderExistTime As Integer = Integer.Parse(FolderExistTime) * 1000

                    ' For later slots only a non-empty path gets the wait-and-retry;
                    ' Directory.Exists returns False for an empty path, so empty slots also skip
                    ' the block below entirely.
                    If (Common.ChkEmptyValue(fInfo.FolderFromPath)) Then
                        If System.IO.Directory.Exists(fInfo.FolderFromPath) = False Then
                            System.Threading.Thread.Sleep(errorFolderExistTime)

                            If System.IO.Directory.Exists(fInfo.FolderFromPath) = False Then
                                logMessage = Common.GetLogMessage("1008", FOLDER_FROM_PATH + CStr(index + 1))
                                JobLog.GetInstance().WriteErrorLog("", "1008", logMessage, "指定されたフォルダが見つかりません")

                                isSetupError = True
                                errorFolderPath = fInfo.FolderFromPath
                                Exit For
                            End If

                        End If
                    End If

                    ' Only slots whose folder exists have their flags and program checked, using
                    ' the same rules as slot 1.
                    If System.IO.Directory.Exists(fInfo.FolderFromPath) Then

                        If (Not Common.ChkEmptyValue(fInfo.FolderEnabled) Or _
                        Not Common.ChkformatValue(fInfo.FolderEnabled)) Then
                            logMessage = Common.GetLogMessage("1008", FOLDER_ENABLED + CStr(index + 1))
                            JobLog.GetInstance().WriteErrorLog("", "1008", logMessage, "")
                            isSetupError = True

                            Exit For
                        End If

                        programPath = fInfo.FolderExecProgram.Trim()
                        programPath = programPath.Trim(""""c)
                        Dim strArr() As String = Split(programPath, """")
                        programPath = strArr(0)

                        'プログラムの実在性の確認
                        If (Common.ChkEmptyValue(programPath)) And _
                        Not System.IO.File.Exists(programPath) Then
                            logMessage = Common.GetLogMessage("1008", FOLDER_EXECPROGRAM + CStr(index + 1))
                            JobLog.GetInstance().WriteErrorLog("", "1008", logMessage, "")
                            isSetupError = True

                            Exit For
                        End If

                        If (Common.ChkEmptyValue(fInfo.FolderExecProgram)) AndAlso _
                        (Not Common.ChkEmptyValue(fInfo.FolderExecWait) Or _
                        Not Common.ChkformatValue(fInfo.FolderExecWait)) Then
                            logMessage = Common.GetLogMessage("1008", FOLDER_EXECWAIT + CStr(index + 1))
                            JobLog.GetInstance().WriteErrorLog("", "1008", logMessage, "")
                            isSetupError = True

                            Exit For
                        End If

                        If (Common.ChkEmptyValue(fInfo.FolderExecProgram)) AndAlso _
                        ((Not Common.ChkEmptyValue(fInfo.FolderExecTimeout) Or _
                        Not Common.ChkformatNumerical(fInfo.FolderExecTimeout, 0, 3600))) Then
                            logMessage = Common.GetLogMessage("1008", FOLDER_EXECTIMEOUT + CStr(index + 1))
                            JobLog.GetInstance().WriteErrorLog("", "1008", logMessage, "")
                            isSetupError = True

                            Exit For
                        End If

                        If (Common.ChkEmptyValue(fInfo.FolderExecProgram)) AndAlso _
                              (Not Common.ChkEmptyValue(fInfo.FolderNotify) Or _
                              Not Common.ChkformatValue(fInfo.FolderNotify)) Then

                            logMessage = Common.GetLogMessage("1008", FOLDER_NOTIFY + CStr(index + 1))
                            JobLog.GetInstance().WriteErrorLog("", "1008", logMessage, "")
                            isSetupError = True

                            Exit For

                        End If

                    End If
                End If
                ' index counts slots from 0 and becomes the 1-based key suffix in log messages.
                index = index + 1
            Next

            ' isSetupError is set only together with Exit For, so True here means the loop stopped
            ' at the first failing slot.
            If isSetupError = True Then
                Return False
            End If

        Catch ex As Exception
            ' Any exception is logged under code 1008 with the exception text and returns False,
            ' so ChkInputValue normally shows Imsg_0002.
            logMessage = Common.GetLogMessage("1008", logMessage)

            JobLog.GetInstance().WriteErrorLog("", "1008", logMessage, ex.Message)
            Return False
        End Try
        Return True

    End Function
    '-----------------------
    'リトライ
    '-----------------------
    '戻り値
    '------------
    'True　→正常終了
    'False
    '------------
    Public Function RetryReadConfigFile() As Boolean

        ' Re-reads the file and repeats the full validation: ReadConfigFile clears and rebuilds
        ' the folder list and reloads the Shared values, then ChkInputValue fills and normalizes
        ' them again. Keys missing from the file keep the values an earlier pass gave them. False
        ' from either step is returned as is; exceptions from ChkInputValue are rethrown.
        Try
            '設定ファイルの読み込みに失敗した場合

            If (Not ReadConfigFile()) Then
                Return False
            End If

            '入力チェックをして問題がある場合
            If (Not ChkInputValue()) Then
                Return False
            End If
        Catch ex As Exception
            Throw ex
        End Try

        Return True

    End Function

End Class
