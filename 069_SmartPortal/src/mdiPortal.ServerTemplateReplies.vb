' Keeps the server copy of the user's templates in step with the local ones, and reads settings
' that embedded browsers return. SetTemplateByUpdateType is the entry point: if permissions are
' not loaded yet, it stores its arguments in form fields and calls GetTemplateServer. The reply
' handler then fills dictPermissionUpTemplate and dictTemplateOnServer. In its Finally block it
' either refreshes the open template form or calls SetTemplateByUpdateType again with the stored
' arguments. The flag bGetWsUploadDownloadTemplate allows one save or delete request at a time:
' sending clears it and the completion handlers set it again. Both browser handlers parse
' semicolon-separated key=value text into MainConfig.
Partial Public Class mdiPortal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The NavigationCompleted handler below detaches itself from this control after its first
    ''' accepted run, so it handles one navigation each time it is attached.
    ''' </summary>
    Public WithEvents oWebBrowserMainNew2 As efinTools.Utillities.WebBrowser.ucWebBrowserWebView2

    ''' <summary>
    ''' The reply has two '#'-separated sections. Section 0 holds '|'-separated permission entries
    ''' whose ';' fields give the template kind at index 1 and its value at index 2. Section 1 holds
    ''' '|'-separated template records laid out as in the field list below. For example
    ''' "a;SM_DISTRIBUTE_BROKER_TEMPLATE;1#" maps Broker to "1" and adds no records. An empty result
    ''' skips parsing, but the Finally block still runs.
    ''' </summary>
    Private Sub wsGetTemplateServer_ReturnValueCompleted(sender As System.Object, e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles wsGetTemplateServer.ReturnValueCompleted
        Try
            If e.Result <> "" Then
                Dim strResult As String = e.Result
                ' A reply with no '#' gives a one-element array, so reading section 1 throws; the
                ' outer Catch logs this and the Finally block still runs.
                Dim strArr = strResult.Split({"#"c})
                ' This inner Try is separate so that a malformed permission section stops only the
                ' permission loop; the template records in section 1 are still parsed.
                Try
                    If strArr(0) <> "" Then

                        Dim strArr0 As String() = strArr(0).Split({"|"c})

                        For i As Integer = 0 To UBound(strArr0)
                            Dim strArrs = strArr0(i).Split({";"c})
                            ' An entry with no ';' throws on index 1 and ends this loop. Kinds
                            ' that match none of the three cases are ignored.
                            Select Case strArrs(1)
                                Case ParamStringTemplate.SM_DISTRIBUTE_BROKER_TEMPLATE.ToString
                                    ' Only the first value seen for a kind is kept, because
                                    ' existing keys are never overwritten, including keys added by
                                    ' an earlier reply.
                                    If dictPermissionUpTemplate.ContainsKey(UploadDownloadTemplateType.Broker) = False Then
                                        Try
                                            ' An entry missing index 2 throws here; the local
                                            ' Catch logs it and the loop moves on to the next
                                            ' entry.
                                            dictPermissionUpTemplate.Add(UploadDownloadTemplateType.Broker, strArrs(2))
                                        Catch ex As Exception
                                            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                                        End Try
                                    End If

                                Case ParamStringTemplate.SM_DISTRIBUTE_SPECIAL_TEMPLATE.ToString
                                    If dictPermissionUpTemplate.ContainsKey(UploadDownloadTemplateType.Special) = False Then
                                        Try
                                            dictPermissionUpTemplate.Add(UploadDownloadTemplateType.Special, strArrs(2))
                                        Catch ex As Exception
                                            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                                        End Try
                                    End If

                                Case ParamStringTemplate.SM_DISTRIBUTE_SYSTEM_TEMPLATE.ToString
                                    If dictPermissionUpTemplate.ContainsKey(UploadDownloadTemplateType.System) = False Then
                                        Try
                                            dictPermissionUpTemplate.Add(UploadDownloadTemplateType.System, strArrs(2))
                                        Catch ex As Exception
                                            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                                        End Try
                                    End If

                            End Select
                        Next

                    End If
                Catch ex As Exception
                    AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                End Try
                ' Each record must have at least nine ';' fields, or the indexing below throws and
                ' the outer Catch drops all the remaining records.
                If strArr(1) <> "" Then
                    Dim strArr1 As String() = strArr(1).Split({"|"c})

                    For j As Integer = 0 To UBound(strArr1)
                        Dim valueArr As String() = strArr1(j).Split({";"c})
                        '[0] :=IntToStr(pre_setting.TemplateTypeID);
                        '[1] :=pre_setting.TemplateID;
                        '[2] :=. TemplateName
                        '[3] :=. TemplateValue
                        '[4] :=. TemplateDesc
                        '[5] :=pre_setting.TemplateHotkey
                        '[6] :=. TemplateUpdateTimeStamp
                        '[7] :=pre_setting.UserID
                        '[8] :=pre_setting.CustomerID
                        Dim objTemplateCompress = New clsUploadDownloadTemplate
                        With objTemplateCompress
                            ' The numeric text in field 0 is converted to the enum. Non-numeric
                            ' text makes the conversion throw, which ends parsing of the records.
                            .TemplateTypeID = CType(valueArr(0), UploadDownloadTemplateType)
                            ' TemplateID and the timestamp are stored as received; every other
                            ' text field goes through Decode.
                            .TemplateID = valueArr(1)
                            .TemplateName = Decode(valueArr(2))
                            ' The value is decompressed first and then decoded, so field 3 carries
                            ' the compressed form of the template content.
                            .TemplateValue = Decode(UnCompressData(valueArr(3), ""))
                            .TemplateDesc = Decode(valueArr(4))
                            .TemplateHotkey = Decode(valueArr(5))
                            .TemplateUpdateTimeStamp = valueArr(6)
                            .UserID = Decode(valueArr(7))
                            .CustomerID = Decode(valueArr(8))
                        End With

                        ' One list is created per template type the first time that type appears.
                        ' The lists are only appended to here, so records accumulate across
                        ' replies.
                        If dictTemplateOnServer.ContainsKey(objTemplateCompress.TemplateTypeID) = False Then
                            dictTemplateOnServer.Add(objTemplateCompress.TemplateTypeID, New List(Of clsUploadDownloadTemplate))

                        End If

                        dictTemplateOnServer(objTemplateCompress.TemplateTypeID).Add(objTemplateCompress)

                    Next

                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally

            ' The flag is set again even when parsing failed, so later save and delete requests
            ' are not blocked.
            bGetWsUploadDownloadTemplate = True
            ' With the template form open, the form rebuilds itself from the new data. Otherwise
            ' the request that SetTemplateByUpdateType deferred is run again with the fields it
            ' stored.
            If Not frmTemplate Is Nothing Then
                frmTemplate.ManageTemplate()
                frmTemplate.StartProgressBar(False)
            Else
                SetTemplateByUpdateType(oUpdateType, CurrentTemplate, ListTemplateClose)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Collects one update string per affected template through GetStrUpdateByName, joins them with
    ''' '$' and sends them to SaveTemplateServer. Deletes instead send a built record to
    ''' DeleteTemplateServer. For example, closing all with templates A and B sends "strA$strB" in
    ''' one request.
    ''' </summary>
    Friend Sub SetTemplateByUpdateType(ByVal _updateType As UpdateTemplateType, Optional ByVal _currentTemplate As String = "", Optional ByVal _listTemplateClose As List(Of String) = Nothing)
        Try
            ' On the first call the permissions are not loaded. The arguments are stored in
            ' fields, the fetch starts, and the fetch's completion handler calls this method
            ' again.
            If dictPermissionUpTemplate Is Nothing Then
                oUpdateType = _updateType
                CurrentTemplate = _currentTemplate
                ListTemplateClose = _listTemplateClose
                GetTemplateServer()
                Exit Sub
            End If
            ' Nothing is sent unless synchronising is switched on and the permission dictionary
            ' holds the User kind.
            If TemplateList.SyncronizeTemplate Then
                If dictPermissionUpTemplate.ContainsKey(UploadDownloadTemplateType.User) Then
                    Dim ListTemplate As New List(Of String)
                    Dim strSaveDelete As String = ""

                    Dim bIsDelete As Boolean = False
                    If _updateType = UpdateTemplateType.UpdateOfSave AndAlso Not TemplateList.ActiveTemplate Is Nothing Then   ' Save
                        strSaveDelete = GetStrUpdateByName(TemplateList.ActiveTemplate.Name)
                        ' Templates for which GetStrUpdateByName returns an empty string are
                        ' skipped, here and in every branch below.
                        If strSaveDelete <> "" Then
                            ListTemplate.Add(strSaveDelete)
                        End If
                    ElseIf _updateType = UpdateTemplateType.UpdateOfClose AndAlso _currentTemplate <> "" Then   ' Close
                        strSaveDelete = GetStrUpdateByName(_currentTemplate)
                        If strSaveDelete <> "" Then
                            ListTemplate.Add(strSaveDelete)
                        End If
                    ElseIf _updateType = UpdateTemplateType.UpdateOfCloseAll AndAlso Not TemplateList.Templates Is Nothing Then
                        For Each tmp As Template In TemplateList.Templates
                            strSaveDelete = GetStrUpdateByName(tmp.Name)
                            If strSaveDelete <> "" Then
                                ListTemplate.Add(strSaveDelete)
                            End If
                        Next
                    ElseIf _updateType = UpdateTemplateType.UpdateOfCloseAllBusThis AndAlso _currentTemplate <> "" AndAlso Not _listTemplateClose Is Nothing Then
                        For Each strTp As String In _listTemplateClose
                            If strTp.ToLower <> _currentTemplate.ToLower Then
                                strSaveDelete = GetStrUpdateByName(strTp)
                                If strSaveDelete <> "" Then
                                    ListTemplate.Add(strSaveDelete)
                                End If
                            End If
                        Next
                    ElseIf _updateType = UpdateTemplateType.UpdateOfDelete AndAlso _currentTemplate <> "" Then   ' Delete
                        ' FORMAT: CustomerID; TemplateTypeID; UserID; TemplateName 
                        bIsDelete = True
                        ' A delete searches only the User templates known from the server; names
                        ' not found there send nothing.
                        If dictTemplateOnServer.ContainsKey(UploadDownloadTemplateType.User) Then
                            Dim foundTemplate As clsUploadDownloadTemplate = Nothing
                            Dim ucTemplate As ucTemplateUpload = Nothing
                            For Each oTp As clsUploadDownloadTemplate In dictTemplateOnServer(UploadDownloadTemplateType.User)
                                If oTp.TemplateName.ToLower = _currentTemplate.ToLower Then
                                    ' Answering No leaves foundTemplate empty and the list empty,
                                    ' so nothing is removed and no request is sent.
                                    If MsgBox("Do you want to delete template '" & _currentTemplate & "' on server ?", vbQuestion + vbYesNo, "Confirm !!") <> MsgBoxResult.Yes Then Exit For
                                    foundTemplate = oTp
                                    ' The type goes out as its integer value. Only the name is
                                    ' encoded again; CustomerID and UserID are sent in the form
                                    ' stored from the reply.
                                    strSaveDelete = oTp.CustomerID & ";" & CType(oTp.TemplateTypeID, Integer) & ";" & oTp.UserID & ";" & Encode(oTp.TemplateName)
                                    If strSaveDelete <> "" Then
                                        ListTemplate.Add(strSaveDelete)
                                    End If
                                    ' xu ly xoa
                                    If Not frmTemplate Is Nothing Then  ' neu form template mo thi xu ly xoa tren giao dien
                                        ' Searches the user panel for the upload control whose Tag
                                        ' names this template. On a match the loop ends with
                                        ' ucTemplate set and foundTemplate pointing at that Tag
                                        ' object. Otherwise ucTemplate is reset and foundTemplate
                                        ' goes back to the server record.
                                        For Each ctr In frmTemplate.pnlUser.Controls
                                            If TypeOf ctr Is ucTemplateUpload Then
                                                ucTemplate = CType(ctr, ucTemplateUpload)
                                                If TypeOf ucTemplate.Tag Is clsUploadDownloadTemplate Then
                                                    foundTemplate = CType(ucTemplate.Tag, clsUploadDownloadTemplate)
                                                    If foundTemplate.TemplateName.ToLower = _currentTemplate.ToLower Then
                                                        Exit For
                                                    End If
                                                End If
                                                ucTemplate = Nothing
                                                foundTemplate = oTp
                                            End If
                                        Next
                                        ' The matching control is removed from the panel and the
                                        ' remaining controls are laid out again.
                                        If Not ucTemplate Is Nothing Then
                                            frmTemplate.pnlUser.Controls.Remove(ucTemplate)
                                            frmTemplate.SetNewPositionControl(frmTemplate.pnlUser)

                                        End If
                                    End If
                                    ' Only the first server template whose name matches is
                                    ' handled.
                                    Exit For
                                End If
                            Next

                            If Not foundTemplate Is Nothing Then
                                dictTemplateOnServer(UploadDownloadTemplateType.User).Remove(foundTemplate)
                            End If
                        End If
                    End If
                    ' The stored arguments are cleared so that a later replay from the fetch
                    ' handler cannot reuse them.
                    CurrentTemplate = ""
                    ListTemplateClose = Nothing
                    ' One request carries either only deletes or only saves; bIsDelete chooses
                    ' which service call is made.
                    If ListTemplate.Count > 0 Then
                        If bIsDelete Then
                            DeleteTemplateServer(String.Join("$", ListTemplate.ToArray))
                        Else
                            SaveTemplateServer(String.Join("$", ListTemplate.ToArray))
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Sends only while the flag is set, then clears it until the reply arrives. A call made while
    ''' a request is in flight is dropped, not queued. The service object is reused, but its
    ''' settings are copied from MainConfig on every call, so configuration changes take effect.
    ''' </summary>
    Public Sub SaveTemplateServer(ByVal _strList As String)
        Try
            If bGetWsUploadDownloadTemplate Then
                bGetWsUploadDownloadTemplate = False
                If wsSaveTemplateServer Is Nothing Then
                    wsSaveTemplateServer = New TorneRel.Libraries.WebService.wsRef.Service
                End If
                wsSaveTemplateServer.Url = MainConfig.WebService
                wsSaveTemplateServer.Proxy = MainConfig.Myproxy
                wsSaveTemplateServer.MyKeepAlive = MainConfig.KeepAlive
                wsSaveTemplateServer.SoapVersion = MainConfig.SoapVersion
                wsSaveTemplateServer.Timeout = MainConfig.TimeoutWS
                wsSaveTemplateServer.MyHttpVersion = MainConfig.ProtocalVersion
                wsSaveTemplateServer.ReturnValueAsync(MainConfig.UserID, "0034", _strList)
                AddLogsTaggingGetWS("0034", wsSaveTemplateServer.Url)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Only sets the flag again; the content of the reply is not inspected.
    ''' </summary>
    Private Sub wsSaveTemplateServer_ReturnValueCompleted(sender As System.Object, e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles wsSaveTemplateServer.ReturnValueCompleted
        Try
            bGetWsUploadDownloadTemplate = True
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Works like SaveTemplateServer, sharing the same flag, but sends request code "0035" with the
    ''' '$'-joined delete records.
    ''' </summary>
    Public Sub DeleteTemplateServer(ByVal _strList As String)
        Try
            If bGetWsUploadDownloadTemplate Then
                bGetWsUploadDownloadTemplate = False
                If wsDeleteTemplateServer Is Nothing Then
                    wsDeleteTemplateServer = New TorneRel.Libraries.WebService.wsRef.Service
                End If
                wsDeleteTemplateServer.Url = MainConfig.WebService
                wsDeleteTemplateServer.Proxy = MainConfig.Myproxy
                wsDeleteTemplateServer.MyKeepAlive = MainConfig.KeepAlive
                wsDeleteTemplateServer.SoapVersion = MainConfig.SoapVersion
                wsDeleteTemplateServer.Timeout = MainConfig.TimeoutWS
                wsDeleteTemplateServer.MyHttpVersion = MainConfig.ProtocalVersion
                wsDeleteTemplateServer.ReturnValueAsync(MainConfig.UserID, "0035", _strList)
                AddLogsTaggingGetWS("0035", wsDeleteTemplateServer.Url)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' After a delete, the open template form reloads by calling its tab-change handler directly,
    ''' then its progress bar is stopped.
    ''' </summary>
    Private Sub wsDeleteTemplateServer_ReturnValueCompleted(sender As System.Object, e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles wsDeleteTemplateServer.ReturnValueCompleted
        Try
            bGetWsUploadDownloadTemplate = True
            If Not frmTemplate Is Nothing Then
                frmTemplate.TabControlRemote_SelectedIndexChanged(Nothing, New System.EventArgs())
                frmTemplate.StartProgressBar(False)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Opens a client form of the XDRanking feature for the active template, with fixed arguments.
    ''' </summary>
    Private Sub XDRankingToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles XDRankingToolStripMenuItem1.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.XDRanking, 5, 5, 45, 70, False, "", False)
    End Sub

    ''' <summary>
    ''' Handles page content returned by the WebView2 browser. The content is read as ';'-separated
    ''' key=value pairs, and keys are compared in lower case. For example
    ''' "BroadcastPort=9000;session_webid=abc" sets the port and, if no session is held yet, the
    ''' session id.
    ''' </summary>
    Private Sub oWebBrowserMainNew2_NavigationCompleted(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2NavigationCompletedEventArgs, content As String)
        Try
            Dim bIsDefined As Boolean = False
            Dim url, ContentNew As String
            url = ""
            ContentNew = content

            Try
                ' Content is ignored unless navigation was requested. Otherwise the handler
                ' detaches itself, so later navigations are not parsed.
                If Not bIsNavigateWebBrowserMainNew2 Then Exit Sub
                RemoveHandler oWebBrowserMainNew2.NavigationCompleted, AddressOf oWebBrowserMainNew2_NavigationCompleted
                ' If reading the source fails, the error is logged with a "-[0]" tag and parsing
                ' goes on with an empty url.
                url = CType(sender, Microsoft.Web.WebView2.Core.CoreWebView2).Source.ToString()
            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & "-[0] : " & ex.Message & ", " & GetErrorLineNumber(ex))
            End Try

            ' Parsing runs only when the content contains both ';' and '='. Any pending
            ' background-colour script is run first.
            If InStr(ContentNew, ";", CompareMethod.Text) > 0 AndAlso InStr(ContentNew, "=", CompareMethod.Text) > 0 Then
                If strTempScriptSetBgColor <> "" Then
                    oWebBrowserMainNew2.ExecuteScript(strTempScriptSetBgColor)
                End If
                Dim arrContent(), strValueLine() As String

                arrContent = ContentNew.Split(";")
                For iJ = 0 To arrContent.Length - 1
                    ' A segment without '=' (such as the empty one after a trailing ';') is
                    ' harmless unless its key matches, because index 1 is read only after a match.
                    ' A matched key with no value throws and skips the remaining pairs.
                    strValueLine = arrContent(iJ).Split("=")
                    Dim strKey As String = strValueLine(0).Trim.ToLower
                    If strKey = "BroadcastIP".Trim.ToLower Then
                        MainConfig.BroadcastIP = strValueLine(1).Trim
                        AddErrorToLog(" New BoardcastIP " & MainConfig.BroadcastIP)
                    ElseIf strKey = "BroadcastPort".Trim.ToLower Then
                        MainConfig.BroadcastPort = strValueLine(1).Trim
                        AddErrorToLog(" New BoardcastPort " & MainConfig.BroadcastPort)
                    ElseIf strKey = "session_webid".Trim.ToLower Then
                        ' The session id is set only once, and SmartStampSession runs only on that
                        ' first set; later values are ignored but still logged.
                        If MainConfig.Session_WebID = "" Then
                            MainConfig.Session_WebID = strValueLine(1).Trim
                            SmartStampSession()
                        End If
                        AddErrorToLog(" New session_webid received")
                    End If
                Next

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Does the same key parsing for the older WebBrowser control, but with no check for ';' and
    ''' '=' first. The handler detaches before its Try block, so it runs once even if parsing
    ''' throws.
    ''' </summary>
    Private Sub WebBrowserMain2_GetIPBroadCast(sender As Object, e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
        RemoveHandler WebBrowserMain2.DocumentCompleted, AddressOf WebBrowserMain2_GetIPBroadCast
        Try
            Dim strContent As String = WebBrowserMain2.DocumentText
            AddErrorToLog("WebBrowserMain2_GetIPBroadCast : " & WebBrowserMain2.Url.ToString)
            Dim arrContent(), strValueLine() As String

            arrContent = strContent.Split(";")
            For iJ = 0 To arrContent.Length - 1
                strValueLine = arrContent(iJ).Split("=")
                Dim strKey As String = strValueLine(0).Trim.ToLower
                If strKey = "BroadcastIP".Trim.ToLower Then
                    MainConfig.BroadcastIP = strValueLine(1).Trim
                    AddErrorToLog(" New BoardcastIP " & MainConfig.BroadcastIP)
                ElseIf strKey = "BroadcastPort".Trim.ToLower Then
                    MainConfig.BroadcastPort = strValueLine(1).Trim
                    AddErrorToLog(" New BoardcastPort " & MainConfig.BroadcastPort)
                ElseIf strKey = "session_webid".Trim.ToLower Then
                    If MainConfig.Session_WebID = "" Then
                        MainConfig.Session_WebID = strValueLine(1).Trim
                        SmartStampSession()
                    End If
                    AddErrorToLog(" New session_webid received")
                End If
            Next

            ' The page is cleared after parsing. Because the handler is already detached, the
            ' document load this causes does not come back into this method.
            WebBrowserMain2.DocumentText = ""

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
End Class
