' Module-level helpers for a desktop client. They read permission parameters from the shared
' dictPermission map and fill a hotkey combo box. They wrap a passphrase-based compression helper
' for local, web-service and template-server data, and lazily cache values fetched from the
' configured web service in shared module fields. They also load, list and edit favorites stored
' as XML files in MainConfig.LocalFavoriteFolderPath. The fetch helpers only call the service
' while their target field is still empty or Nothing, so later calls reuse the cached value.
Imports System.Threading
Imports System.Xml.Serialization
Imports System.Drawing.Imaging
Imports System.Text
Imports System.Security
Imports System.Reflection
Imports System.IO
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Web.Services.Protocols
Imports System.Net.Configuration
Imports TorneRel.Windows.Forms.AlertPopup
Imports nsoftware.IPWorksSSL
Imports TorneRel.Windows.Forms
Imports TorneRel.Libraries.WebService

Partial Module mdlFunctions
    Public Function GetMPTIME() As String
        ' Fallback schedule used whenever no permission value exists: three pipe-separated
        ' entries, each holding two times and a tag separated by semicolons.
        Dim strDefaultValue As String = "09:15:00;09:45:00;MP|14:00:00;14:35:00;MP|16:50:00;17:00:00;MP"
        Dim ValueOfParam As String = ""

        Try
            ' An empty result means the parameter is absent or has no value, so both cases fall
            ' through to the default.
            ValueOfParam = GetValuePermission(FeatureType.MP_TIME, ParameterString.TEXT_MP_TIME.ToString.ToUpper)
            If ValueOfParam <> "" Then
                Return ValueOfParam
            Else
                Return strDefaultValue
            End If
        Catch ex As Exception

            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        ' Reached only when the lookup threw; the error has already been logged.
        Return strDefaultValue
    End Function
    ''' <summary>
    ''' Scans the parameter list of one feature for the first name that matches, ignoring case, and
    ''' returns its value. A Nothing value, a missing feature, an empty list, no match or an
    ''' exception all give "".
    ''' </summary>
    Public Function GetValuePermission(ByVal FeatureID As FeatureType, ByVal strParamName As String) As String
        Try
            If dictPermission.ContainsKey(FeatureID) AndAlso dictPermission(FeatureID) IsNot Nothing AndAlso dictPermission(FeatureID).ParamList IsNot Nothing AndAlso dictPermission(FeatureID).ParamList.Count > 0 Then
                For Each itm As clsParameters In dictPermission(FeatureID).ParamList
                    ' Items with an empty name never match, even when strParamName is itself
                    ' empty.
                    If itm.Name.ToUpper <> "" AndAlso itm.Name.ToUpper = strParamName.ToUpper Then
                        If itm.Value Is Nothing Then
                            Return ""
                        End If
                        Return itm.Value
                    End If
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Adds every non-empty hotkey name, then removes names already used by template hotkeys and
    ''' report hotkeys, plus the name at index 1, so only free choices remain.
    ''' </summary>
    Public Sub InitialHotKeyList(ByRef Cb As ComboBox)
        Try
            Dim IndexFeature As Integer
            ' When dictHotKeysName is populated, names come through GetHotKeysName; otherwise the
            ' static _HotKeyName array is used.
            If dictHotKeysName IsNot Nothing AndAlso dictHotKeysName.Count > 0 Then
                For Each hk As Integer In dictHotKeysName.Keys
                    If GetHotKeysName(hk) <> "" Then
                        Cb.Items.Add(GetHotKeysName(hk))
                    End If
                Next
                For Each hk As HotKey In TemplateList.HotKeys
                    ' Removing a name that is not in the list leaves the items unchanged. If a
                    ' name was added twice, one copy stays.
                    Cb.Items.Remove(GetHotKeysName(hk.Cb))
                Next
                For Each hk As HotKey In TemplateList.HotKeysReport
                    Cb.Items.Remove(GetHotKeysName(hk.Cb))
                Next
                Cb.Items.Remove(GetHotKeysName(1))
            Else
                For IndexFeature = 0 To TorneRel.Windows.Forms.Hotkey.HotkeyModule._HotKeyName.Length - 1
                    If TorneRel.Windows.Forms.Hotkey.HotkeyModule._HotKeyName(IndexFeature) <> "" Then
                        Cb.Items.Add(TorneRel.Windows.Forms.Hotkey.HotkeyModule._HotKeyName(IndexFeature))
                    End If
                Next
                For Each hk As HotKey In TemplateList.HotKeys
                    ' An hk.Cb outside the array bounds throws; the exception is logged and the
                    ' combo box keeps whatever was added so far.
                    Cb.Items.Remove(TorneRel.Windows.Forms.Hotkey.HotkeyModule._HotKeyName(hk.Cb))
                Next
                For Each hk As HotKey In TemplateList.HotKeysReport
                    Cb.Items.Remove(TorneRel.Windows.Forms.Hotkey.HotkeyModule._HotKeyName(hk.Cb))
                Next
                Cb.Items.Remove(TorneRel.Windows.Forms.Hotkey.HotkeyModule._HotKeyName(1))
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Compresses UTF-8 text keyed by MainConfig.KeyAuth. Output is read back with UnCompressData
    ''' using its default key. Failures are rethrown with a method tag rather than logged, so
    ''' callers must handle them.
    ''' </summary>
    Public Function CompressData(ByVal strText As String) As String
        Try
            Dim str As String = ""
            Dim oCompressString As New TorneRel.Libraries.Compression.CompressString(System.Text.Encoding.GetEncoding("utf-8"))
            oCompressString.Passphrase = MainConfig.KeyAuth
            ' Assigning UnCompressed and then reading Compressed produces the packed form; the
            ' decompress methods use the reverse order.
            oCompressString.UnCompressed = strText
            str = oCompressString.Compressed
            Return str
        Catch ex As Exception
            Throw New Exception("[CompressData]" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Same as CompressData but keyed by _saltWS, so its output only unpacks with that same
    ''' passphrase.
    ''' </summary>
    Public Function CompressDataWS(ByVal strText As String) As String
        Try
            Dim str As String = ""
            Dim oCompressString As New TorneRel.Libraries.Compression.CompressString(System.Text.Encoding.GetEncoding("utf-8"))
            oCompressString.Passphrase = _saltWS
            oCompressString.UnCompressed = strText
            str = oCompressString.Compressed
            Return str
        Catch ex As Exception
            Throw New Exception("[CompressDataWS]" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Cache for GetKeyUserAgentTemplateWS; empty until the first successful call.
    ''' </summary>
    Private strTempKeyUserAgentTemplateWS As String
    Public Function GetKeyUserAgentTemplateWS() As String
        Dim strTempKey As String = ""
        Try
            ' If compression fails, the field stays empty, the error is logged and "" is returned,
            ' so the next call retries.
            If strTempKeyUserAgentTemplateWS = "" Then
                strTempKeyUserAgentTemplateWS = CompressDataWS(strKeyForEncryptCode)
            End If
            strTempKey = strTempKeyUserAgentTemplateWS
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return strTempKey
    End Function
    ''' <summary>
    ''' Reverses CompressData. An empty strTempKeyAuth selects MainConfig.KeyAuth, so a caller can
    ''' unpack data packed under another key by passing that key.
    ''' </summary>
    Public Function UnCompressData(ByVal Text As String, Optional ByVal strTempKeyAuth As String = "") As String
        Try
            Dim str As String = ""
            Dim oCompressString As New TorneRel.Libraries.Compression.CompressString(System.Text.Encoding.GetEncoding("utf-8"))
            If strTempKeyAuth = "" Then
                oCompressString.Passphrase = MainConfig.KeyAuth
            Else
                oCompressString.Passphrase = strTempKeyAuth
            End If
            oCompressString.Compressed = Text
            str = oCompressString.UnCompressed
            Return str
        Catch ex As Exception
            Throw New Exception("[CompressData]" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Both template-server methods share one fixed passphrase. It must stay identical in the two
    ''' so that data packed here unpacks in UnCompressDataTemplateServer.
    ''' </summary>
    Public Function CompressDataTemplateServer(ByVal Text As String) As String
        Try
            Dim str As String = ""
            Dim oCompressString As New TorneRel.Libraries.Compression.CompressString(System.Text.Encoding.GetEncoding("utf-8"))
            oCompressString.Passphrase = "TEMPLATE_SERVER_PASSPHRASE"
            oCompressString.UnCompressed = Text
            str = oCompressString.Compressed
            Return str
        Catch ex As Exception
            Throw New Exception("[CompressDataTemplateServer]" & ex.Message)
        End Try
    End Function
    Public Function UnCompressDataTemplateServer(ByVal Text As String) As String
        Try
            Dim str As String = ""
            Dim oCompressString As New TorneRel.Libraries.Compression.CompressString(System.Text.Encoding.GetEncoding("utf-8"))
            oCompressString.Passphrase = "TEMPLATE_SERVER_PASSPHRASE"
            oCompressString.Compressed = Text
            str = oCompressString.UnCompressed
            Return str
        Catch ex As Exception
            Throw New Exception("[UnCompressDataTemplateServer]" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Returns the marker "#" whenever the CompressionMode feature is present, whatever its
    ''' parameters, and "" otherwise.
    ''' </summary>
    Public Function CheckCompressMode() As String
        Dim str As String = ""
        Try
            If dictPermission.ContainsKey(FeatureType.CompressionMode) Then
                Return "#"
            Else
                Return ""
            End If
        Catch ex As Exception
            Throw New Exception("WS_ERROR:[CheckCompressMode]" & ex.Message)
        End Try
        Return str
    End Function
    ''' <summary>
    ''' Matches the name case-insensitively against the five built-in themes. For example, "dark"
    ''' returns True and "Navy" returns False. A Nothing name throws and is rethrown with a method
    ''' tag.
    ''' </summary>
    Public Function CheckStandardTheme(ByVal Name As String)
        Try
            If Name.ToUpper = "BLUE" OrElse Name.ToUpper = "PINK" OrElse Name.ToUpper = "DARK" OrElse Name.ToUpper = "GREEN" OrElse Name.ToUpper = "YELLOW" Then
                Return True
            End If
        Catch ex As Exception
            Throw New Exception("WS_ERROR:[CheckStandardTheme]" & ex.Message)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Replaces the caller's symbol with the value mapped to its trimmed form. An unmapped symbol
    ''' is left exactly as passed, including surrounding spaces. Errors are swallowed.
    ''' </summary>
    Public Sub CheckReplaceSymbol(ByRef Symbol As String)
        Try
            If dictReplaceSymbol IsNot Nothing AndAlso dictReplaceSymbol.ContainsKey(Symbol.Trim) Then
                Symbol = dictReplaceSymbol.Item(Symbol.Trim)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Fetches the prefix list once per session with service code "0027" and an empty argument.
    ''' Errors are swallowed, so the field stays empty and the next call retries.
    ''' </summary>
    Public Sub GetSupportSymbolPrefixSector()
        Try
            If SupportSymbolPrefixSector = "" Then
                ' Each fetch builds a fresh service proxy configured entirely from MainConfig.
                Dim g As New wsRef.Service
                With g
                    .Url = MainConfig.WebService
                    .MyKeepAlive = MainConfig.KeepAlive
                    .SoapVersion = MainConfig.SoapVersion
                    .Timeout = MainConfig.TimeoutWS
                    .MyHttpVersion = MainConfig.ProtocalVersion
                    .Proxy = MainConfig.Myproxy
                End With
                ' The call is logged with its code and URL before it is sent.
                AddLogsTaggingGetWS("0027", g.Url)
                SupportSymbolPrefixSector = g.ReturnValue(MainConfig.UserID, "0027", "")
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Formats known numeric codes as "[code] - label". For example, 3072 gives "[3072] - Tls12".
    ''' Any code not listed returns "Unknown".
    ''' </summary>
    Public Function GetSecurityProtocalNameById(ByVal Idx) As String
        Dim str As String = "Unknown"
        Try
            Select Case Idx
                Case 240
                    str = "[" & Idx & "] - Default"
                Case 0
                    str = "[" & Idx & "] - None"
                Case 12
                    str = "[" & Idx & "] - Ssl2"
                Case 48
                    str = "[" & Idx & "] - Ssl3"
                Case 192
                    str = "[" & Idx & "] - Tls"
                Case 768
                    str = "[" & Idx & "] - Tls11"
                Case 3072
                    str = "[" & Idx & "] - Tls12"
                Case 12288
                    str = "[" & Idx & "] - Tls13"
            End Select
        Catch ex As Exception

        End Try
        Return str
    End Function
    ''' <summary>
    ''' Caches the foreign-index news category id from service code "0140" with argument "index",
    ''' fetching only while the field is empty.
    ''' </summary>
    Public Sub GetNewsForeignIndexCategory()
        Try

            If NewsForeignIndexCategoryId = "" Then
                Dim g As New wsRef.Service
                With g
                    .Url = MainConfig.WebService
                    .MyKeepAlive = MainConfig.KeepAlive
                    .SoapVersion = MainConfig.SoapVersion
                    .Timeout = MainConfig.TimeoutWS
                    .MyHttpVersion = MainConfig.ProtocalVersion
                    .Proxy = MainConfig.Myproxy
                End With
                AddLogsTaggingGetWS("0140", g.Url)
                NewsForeignIndexCategoryId = g.ReturnValue(MainConfig.UserID, "0140", "index")
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Uses the same service code "0027" as the sector lookup but passes "FOREIGN INDEX" and stores
    ''' the result in a separate field. Unlike the sector lookup, failures here are logged.
    ''' </summary>
    Public Sub GetSupportSymbolPrefixForeignIndex()
        Try
            If SupportSymbolPrefixForeignIndex = "" Then
                Dim g As New wsRef.Service
                With g
                    .Url = MainConfig.WebService
                    .MyKeepAlive = MainConfig.KeepAlive
                    .SoapVersion = MainConfig.SoapVersion
                    .Timeout = MainConfig.TimeoutWS
                    .MyHttpVersion = MainConfig.ProtocalVersion
                    .Proxy = MainConfig.Myproxy
                End With
                AddLogsTaggingGetWS("0027", g.Url)
                SupportSymbolPrefixForeignIndex = g.ReturnValue(MainConfig.UserID, "0027", "FOREIGN INDEX")
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Returns the favorite stored in &lt;folder&gt;\&lt;trimmed name&gt;.xml, or Nothing for a
    ''' blank name, a missing file or any read error.
    ''' </summary>
    Public Function GetFavoriteByName(ByVal strFavoriteName As String) As MyFavorite
        Dim fav As MyFavorite = Nothing
        Dim myFileStream As StreamReader = Nothing
        Try
            If strFavoriteName Is Nothing Then strFavoriteName = ""
            strFavoriteName = strFavoriteName.Trim
            If strFavoriteName <> "" Then
                Dim strPath As String = MainConfig.LocalFavoriteFolderPath & "\" & strFavoriteName & ".xml"
                ' Dir returns "" when the file does not exist, so no deserialization is attempted.
                If Dir(strPath) <> "" Then
                    Dim mySerializer As XmlSerializer = New XmlSerializer(GetType(MyFavorite))
                    myFileStream = New StreamReader(strPath)
                    fav = CType(mySerializer.Deserialize(myFileStream), MyFavorite)
                    myFileStream.Close()
                    mySerializer = Nothing
                    ' Clearing the reference stops the Finally block from closing the stream a
                    ' second time; it still closes the stream when deserialization throws.
                    myFileStream = Nothing
                    ' InitialStartUp runs only after the stream is closed and only on a
                    ' successfully deserialized favorite.
                    fav.InitialStartUp()
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            If myFileStream IsNot Nothing Then myFileStream.Close()
        End Try
        Return fav
    End Function
    ''' <summary>
    ''' Loads the interest-rate symbol list once, from service code "0018" with argument "new".
    ''' </summary>
    Public Sub GetTFEXInterestRateSymbol()
        Try
            If ListOfTFEXInterest Is Nothing Then
                Dim g As New wsRef.Service
                With g
                    .Url = MainConfig.WebService
                    .MyKeepAlive = MainConfig.KeepAlive
                    .SoapVersion = MainConfig.SoapVersion
                    .Timeout = MainConfig.TimeoutWS
                    .MyHttpVersion = MainConfig.ProtocalVersion
                    .Proxy = MainConfig.Myproxy
                    AddLogsTaggingGetWS("0018", .Url)
                    Dim str As String = .ReturnValue(MainConfig.UserID, "0018", "new")
                    ' The list is created only when the reply contains a semicolon. A single value
                    ' without one leaves the list Nothing, so the service is asked again next
                    ' time.
                    If str <> "" AndAlso InStr(str, ";") > 0 Then
                        ListOfTFEXInterest = New List(Of String)
                        ' Split keeps empty pieces: "A;B;" yields "A", "B" and "".
                        ListOfTFEXInterest.AddRange(str.Split(";"c))
                    End If
                End With
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Reads every top-level .xml file in the favorites folder into a list. A file that fails to
    ''' load is skipped silently; if the folder cannot be listed, the list is returned empty.
    ''' </summary>
    Public Function GetAllFavorite() As List(Of MyFavorite)
        Dim lst As New List(Of MyFavorite)
        Dim FullPathFile As String
        Dim xPath As String = MainConfig.LocalFavoriteFolderPath
        Dim Name() As String
        Try
            Dim fileReader As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(MainConfig.LocalFavoriteFolderPath, FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
            Dim fileName As String
            Dim fName As String
            For Each fileName In fileReader
                If InStr(fileName, "\") > 0 OrElse InStr(fileName, "/") > 0 Then
                    Name = fileName.Split("\"c, "/"c)
                    ' The base name comes from the text after the last slash or backslash. For
                    ' example, "C:\fav\Tech.xml" gives "Tech", and the path is rebuilt as the
                    ' folder plus "\Tech.xml".
                    fName = Path.GetFileNameWithoutExtension(Name(UBound(Name)))
                    FullPathFile = xPath
                    FullPathFile = FullPathFile & "\" & fName & ".xml"
                    Dim myFileStream As StreamReader = Nothing
                    Try
                        Dim mySerializer As XmlSerializer = New XmlSerializer(GetType(MyFavorite))
                        myFileStream = New StreamReader(FullPathFile)
                        Dim objMyFav As MyFavorite = CType(mySerializer.Deserialize(myFileStream), MyFavorite)
                        ' The file name overrides any name stored inside the XML, and Save is then
                        ' called before InitialStartUp.
                        objMyFav.Name = fName
                        myFileStream.Close()
                        myFileStream = Nothing
                        mySerializer = Nothing
                        objMyFav.Save()
                        objMyFav.InitialStartUp()
                        lst.Add(objMyFav)
                    Catch ex As Exception
                    Finally
                        If myFileStream IsNot Nothing Then myFileStream.Close()
                    End Try
                End If
            Next
        Catch ex As Exception
        End Try
        Return lst
    End Function
    ''' <summary>
    ''' Removes each symbol in a semicolon-separated list from the named favorite, then saves it. A
    ''' missing favorite does nothing, and unknown symbols are ignored.
    ''' </summary>
    Public Sub DeleteFavoriteSymbol(ByVal strFavoriteName As String, ByVal strFavoriteSymbol As String)
        Try
            Dim localPath As String = MainConfig.LocalFavoriteFolderPath
            Dim objFavorite As MyFavorite = GetFavoriteByName(strFavoriteName)
            Dim strFind As String
            Dim Symbol As FavoriteSymbol
            Dim Symbols() As String
            Dim i As Integer
            Dim lstRemove As List(Of FavoriteSymbol) = New List(Of FavoriteSymbol)
            If objFavorite IsNot Nothing Then
                ' CompareMethod.Text makes the split case-insensitive; for ";" this has no visible
                ' effect. "A;B" yields two lookups.
                Symbols = Split(strFavoriteSymbol, ";", , CompareMethod.Text)
                For i = 0 To UBound(Symbols)
                    strFind = Symbols(i)
                    Symbol = objFavorite.GetSymbolByName(strFind)
                    If Symbol IsNot Nothing Then
                        lstRemove.Add(Symbol)
                    End If
                    Symbol = Nothing
                Next
                If lstRemove IsNot Nothing Then
                    ' Removal starts only after every lookup has finished, so each lookup runs
                    ' against the unmodified favorite.
                    For Each itemSymbol As FavoriteSymbol In lstRemove
                        objFavorite.RemoveSymbol(itemSymbol)
                    Next
                End If
                ' The favorite is saved even when no symbol matched.
                objFavorite.Save()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
End Module
