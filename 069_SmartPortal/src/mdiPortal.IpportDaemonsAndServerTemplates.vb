' Handles realtime socket traffic, the daemon toolstrip and user template records kept on the
' server, all inside the main portal form. Incoming socket data is dropped when working offline or
' before templates are ready; otherwise it is stamped with server time and handed synchronously to
' the UI thread through DataIn and ShowDisplayFlash. Connecting and disconnecting recolor the
' realtime indicator, and connecting also resets seven first-data flags. GetTemplateServer
' rebuilds the permission limit and server template dictionaries and starts an asynchronous web
' service request, while GetStrUpdateByName refreshes one cached user template from its local XML
' file and serialises it into a semicolon-delimited record.
#Region "IMPORTS"
Imports System.Threading
Imports System.Xml.Serialization
Imports System.Xml
Imports TorneRel.Libraries.Serialization

Imports TorneRel.Windows.Forms.StockChart
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports TorneRel.Libraries.WebService

Imports TorneRel.Windows.Forms
Imports Microsoft.VisualBasic.CallType
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Word
Imports Microsoft.VisualBasic
#End Region

Partial Public Class mdiPortal
    Inherits System.Windows.Forms.Form

#Region "IPPORT "

#Region "COMMENTS HIXO"

    ''' <summary>
    ''' Common path for every socket DataIn event: it receives both the text form and the raw byte
    ''' form of the same packet and passes each to its own UI-thread handler.
    ''' </summary>
    Private Sub IpportSend(ByVal strTempData As String, ByVal strTempTextB() As Byte)

        Try
            ' Data arriving while offline, or before the template load flag is set, is discarded
            ' rather than queued, so nothing from that period is replayed later.
            If mdlMain.MainVar.WorkOfflineStatus OrElse Not FlagReadyLoadTemplate Then
                Exit Sub
            End If
            ' The timestamp is taken on the socket thread before the UI calls, so it records
            ' arrival time rather than the moment the UI thread gets to the data.
            CurrentTimeOnDataIn = MainConfig.DateTimeServer
            ' Control.Invoke blocks until the UI thread finishes, so DataIn always runs before
            ' ShowDisplayFlash for the same packet, and the next packet waits for both.
            Invoke(New DataInCallBack(AddressOf DataIn), New Object() {strTempData})
            Invoke(New TimerFlashRealtimeCallBack(AddressOf ShowDisplayFlash), New Object() {strTempTextB})

        Catch ex As Exception
            ' Errors are logged with type, method and line number instead of being rethrown, so an
            ' exception never propagates back into the socket component's event.
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' A new connection sets the connected color and clears the first-data flags, so data after a
    ''' reconnect is treated as first data again.
    ''' </summary>
    Private Sub Ipports_Connected() Handles IpportsMain.Connected
        UpdateRealtimeColor(ColorTranslator.FromHtml(My.Resources.resConnection.COLOR_CONNECTED))
        ClearFlagIsFirstDataIn()
    End Sub

    ''' <summary>
    ''' Resets all seven first-data flags to False; a new flag of this kind must also be added here
    ''' or it will keep its value across reconnects.
    ''' </summary>
    Private Sub ClearFlagIsFirstDataIn()
        Try
            bIsFirstDataIn3P = False
            bIsFirstDataIn3S = False
            bIsFirstDataInLE = False
            bIsFirstDataInTPB = False
            bIsFirstDataInPO = False
            bIsFirstDataInTPS = False
            bIsFirstDataInSS = False
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub Ipports_DataIn(e As nsoftware.IPWorksSSL.IpportsDataInEventArgs) Handles IpportsMain.DataIn
        Try
            IpportSend(e.Text, e.TextB)
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Disconnecting only changes the indicator to red and leaves the first-data flags alone; they
    ''' are cleared on the next connect instead.
    ''' </summary>
    Private Sub Ipports_DisConnected() Handles IpportsMain.DisConnected
        UpdateRealtimeColor(Color.Red)
    End Sub


#End Region

#Region "DAEMONS"

    ''' <summary>
    ''' Does nothing when formSmartRTO has not been created, instead of creating it here.
    ''' </summary>
    Private Sub SmartRTD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SmartRTD.Click
        If formSmartRTO IsNot Nothing Then
            formSmartRTO.Show()
            formSmartRTO.BringToFront()
        End If
    End Sub
    ''' <summary>
    ''' Signature matches ShowToolstripExcel so the daemon's toolstrip visibility event can be
    ''' marshalled onto the UI thread.
    ''' </summary>
    Private Delegate Sub Ipdaemons1CallBack(ByVal doShow As Boolean)
    Private Sub ShowToolstripExcel(ByVal doShow As Boolean)
        ToolStripExcel.Visible = doShow
    End Sub
    ''' <summary>
    ''' The daemon raises this event off the UI thread, so the Visible change goes through Invoke
    ''' instead of touching the control directly.
    ''' </summary>
    Private Sub IpDamons_SetShowToolstrip(ByVal doBoo As Boolean) Handles IpDamons.SetShowToolstrip
        Invoke(New Ipdaemons1CallBack(AddressOf ShowToolstripExcel), New Object() {doBoo})
    End Sub
    ''' <summary>
    ''' Text is forwarded only when formSmartRTO exists; otherwise it is dropped.
    ''' </summary>
    Private Sub IpDamons_SetTextToolstrip(ByVal Text As String) Handles IpDamons.SetTextToolstrip
        If formSmartRTO IsNot Nothing Then
            formSmartRTO.SetTextToListBox(Text)
        End If
    End Sub
    Private Sub ToolStripExcel_DoubleClick(sender As System.Object, e As System.EventArgs) Handles ToolStripExcel.DoubleClick
        If formSmartRTO IsNot Nothing Then
            formSmartRTO.Show()
            formSmartRTO.BringToFront()
        End If
    End Sub
#End Region

#End Region
#Region "templateParamenter"
#Region "Variable"

    ''' <summary>
    ''' Separate proxy instances for get, save and delete let each request raise its own WithEvents
    ''' completion handlers without sharing state.
    ''' </summary>
    Private WithEvents frmSelectTemplate As frmSelectTemplate

    Private WithEvents wsGetTemplateServer As TorneRel.Libraries.WebService.wsRef.Service
    Private WithEvents wsSaveTemplateServer As TorneRel.Libraries.WebService.wsRef.Service
    Private WithEvents wsDeleteTemplateServer As TorneRel.Libraries.WebService.wsRef.Service
#End Region

#Region "Event Wsdl Template"


    ''' <summary>
    ''' Finds a template name in the cached server list using a case-insensitive comparison; it
    ''' returns -1 when there is no match or when the lookup throws, for example when the type key
    ''' is absent from dictTemplateOnServer.
    ''' </summary>
    Public Function GetIndexDictTemplateOnServer(_name As String, _type As UploadDownloadTemplateType)
        Dim result As Integer = -1
        Try
            Dim objTemplate As clsUploadDownloadTemplate
            ' The loop bound comes from the list for _type, while the entries are read from the
            ' User list.
            For i As Integer = 0 To dictTemplateOnServer(_type).Count - 1
                objTemplate = dictTemplateOnServer(UploadDownloadTemplateType.User)(i)
                If objTemplate.TemplateName.ToLower = _name.ToLower Then
                    Return dictTemplateOnServer(UploadDownloadTemplateType.User).IndexOf(objTemplate)
                End If
            Next
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return result
    End Function


    ''' <summary>
    ''' Returns the position, within frmTemplate.pnlUser.Controls, of the ucTemplateUpload whose Tag
    ''' template name matches case-insensitively, or -1; _panel only has to be non-null for the
    ''' search to run.
    ''' </summary>
    Public Function GetIndexControlTemplateByName(_name As String, _panel As System.Windows.Forms.Panel)
        Dim result As Integer = -1
        Try
            If _panel IsNot Nothing Then
                Dim objTemplate As clsUploadDownloadTemplate
                Dim TemplateUpload As ucTemplateUpload
                For Each ctrl In frmTemplate.pnlUser.Controls
                    If TypeOf (ctrl) Is ucTemplateUpload Then
                        TemplateUpload = ctrl
                        ' Controls with no template in Tag are skipped, so a match requires both
                        ' the control type and the Tag type.
                        If TypeOf (CType(ctrl, ucTemplateUpload).Tag) Is clsUploadDownloadTemplate Then
                            objTemplate = TemplateUpload.Tag
                            If objTemplate.TemplateName.ToLower = _name.ToLower Then
                                Return frmTemplate.pnlUser.Controls.IndexOf(TemplateUpload)

                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Serialises a template into eight positional fields, each followed by a semicolon, so the
    ''' result always ends with one; a Nothing template gives an empty string.
    ''' </summary>
    Public Function GetStrUpdateByClass(ByVal _oTemp As clsUploadDownloadTemplate)
        Dim strReturn As String = ""
        Try
            If _oTemp IsNot Nothing Then

                With _oTemp
                    strReturn &= mdlFunctions.Encode(.CustomerID) & ";"
                    ' The template type goes out as its numeric enum value rather than its name.
                    strReturn &= CInt(.TemplateTypeID) & ";"
                    strReturn &= mdlFunctions.Encode(.UserID) & ";"
                    strReturn &= mdlFunctions.Encode(.TemplateName) & ";"
                    ' The value is encoded first and the encoded text is then compressed, so
                    ' reading it back needs decompression before decoding.
                    strReturn &= CompressData(mdlFunctions.Encode(.TemplateValue)) & ";"
                    strReturn &= mdlFunctions.Encode(.TemplateDesc) & ";"
                    strReturn &= .TemplateHotkey & ";"
                    strReturn &= .TemplateUpdateTimeStamp & ";"
                End With
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return strReturn
    End Function

    ''' <summary>
    ''' True only when a User upload limit has been loaded and the cached server list contains the
    ''' name case-insensitively; a missing permission makes every name count as absent.
    ''' </summary>
    Public Function CheckTemplateOnServer(ByVal _templatename As String) As Boolean
        Try
            If dictPermissionUpTemplate.ContainsKey(UploadDownloadTemplateType.User) AndAlso dictTemplateOnServer.ContainsKey(UploadDownloadTemplateType.User) Then
                For Each objTemplate In dictTemplateOnServer(UploadDownloadTemplateType.User)
                    If objTemplate.TemplateName.ToLower = _templatename.ToLower Then
                        Return True
                    End If
                Next
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Builds the update record for a user template that already exists on the server, refreshing
    ''' the cached entry and the matching panel control on the way; the result is an empty string
    ''' when any check fails.
    ''' </summary>
    Friend Function GetStrUpdateByName(ByVal _templateName As String)
        Dim returnstr As String = ""
        Dim ValueDetail As String = ""
        Dim ValueHotkey As String = ""
        Try
            ' Empty names and the reserved "_blank" name (any casing) are never sent.
            If _templateName <> "" AndAlso _templateName.ToLower <> "_blank" AndAlso CheckTemplateOnServer(_templateName) Then

                Dim LocalFileisExists As Boolean
                Dim sString As String
                ' The local copy is expected at LocalTemplatePath\name.xml; without it nothing is
                ' updated and an empty string is returned.
                LocalFileisExists = My.Computer.FileSystem.FileExists(MainConfig.LocalTemplatePath & "\" & _templateName & ".xml")

                If LocalFileisExists Then
                    sString = My.Computer.FileSystem.ReadAllText(MainConfig.LocalTemplatePath & "\" & _templateName & ".xml")
                    ValueHotkey = TemplateList.GetHotkeyByNameTemplate(_templateName)
                    ValueDetail = TemplateList.GetDetialByNameTemplate(_templateName)
                    ' The timestamp uses a fixed 24-hour format, for example 2:05 PM becomes
                    ' 14:05:00, so it does not depend on the machine culture.
                    Dim timeStamp = Now.ToString("yyyy-MM-dd HH:mm:ss")
                    Dim indexTemplate As Integer = 0
                    Dim dictTemplate As clsUploadDownloadTemplate = Nothing
                    indexTemplate = GetIndexDictTemplateOnServer(_templateName, UploadDownloadTemplateType.User)
                    ' When the name is not found, dictTemplate stays Nothing, the control Tag is
                    ' left unchanged and GetStrUpdateByClass returns an empty string.
                    If indexTemplate <> -1 Then
                        dictTemplate = New clsUploadDownloadTemplate
                        With dictTemplate
                            .CustomerID = MainConfig.Customer_UserID
                            .TemplateTypeID = UploadDownloadTemplateType.User
                            .UserID = MainConfig.UserID
                            .TemplateName = _templateName
                            .TemplateValue = sString
                            .TemplateDesc = ValueDetail
                            .TemplateHotkey = ValueHotkey
                            .TemplateUpdateTimeStamp = timeStamp
                        End With
                        ' A new object replaces the cached entry in place, keeping its list
                        ' position, and the same instance is put in the control Tag, so both refer
                        ' to one object.
                        dictTemplateOnServer(UploadDownloadTemplateType.User)(indexTemplate) = dictTemplate
                    End If

                    If frmTemplate IsNot Nothing Then
                        Dim indexControl As Integer = GetIndexControlTemplateByName(_templateName, frmTemplate.pnlUser)
                        If indexControl <> -1 AndAlso dictTemplate IsNot Nothing Then
                            frmTemplate.pnlUser.Controls(indexControl).Tag = dictTemplate
                        End If
                    End If


                    returnstr = GetStrUpdateByClass(dictTemplate)
                End If
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return returnstr
    End Function

    ''' <summary>
    ''' Reads the user template limit from the UploadDownloadTemplate feature permission into
    ''' dictPermissionUpTemplate; a non-numeric value is stored as 0.
    ''' </summary>
    Private Sub InitialParameter()
        Try
            If dictPermission.ContainsKey(FeatureType.UploadDownloadTemplate) Then
                Dim _objPermission As clsPermission = dictPermission(FeatureType.UploadDownloadTemplate)
                If _objPermission IsNot Nothing Then
                    Dim ValueCount_UserTemplate As Integer = 0
                    For Each _objParam As clsParameters In _objPermission.ParamList
                        If _objParam IsNot Nothing AndAlso _objParam.Name <> "" Then
                            Dim strParam As String = _objParam.Name.ToUpper
                            ' The parameter name is upper-cased before comparison, so any casing
                            ' of the limit name matches.
                            If strParam = ParamStringTemplate.TEXT_LIMIT_TEMPLATE.ToString Then
                                If IsNumeric(_objParam.Value) Then
                                    ValueCount_UserTemplate = CInt(_objParam.Value)
                                End If
                                ' Dictionary.Add throws on an existing key, so a second matching
                                ' parameter ends the loop through the catch; GetTemplateServer
                                ' clears the dictionary before each call to avoid this on repeated
                                ' loads.
                                dictPermissionUpTemplate.Add(UploadDownloadTemplateType.User, ValueCount_UserTemplate)
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Starts one server template download, guarded by bGetWsUploadDownloadTemplate, which is
    ''' cleared immediately so later calls do nothing until it is set again.
    ''' </summary>
    Public Sub GetTemplateServer()
        Dim ValueCount_UserTemplate As String = ""
        Dim sParam As String
        Try
            If bGetWsUploadDownloadTemplate Then
                Me.bGetWsUploadDownloadTemplate = False
                If frmTemplate IsNot Nothing Then frmTemplate.StartProgressBar(True)
                ' Both dictionaries are emptied before the request, so they hold no server data
                ' when this method returns.
                If dictPermissionUpTemplate Is Nothing Then
                    dictPermissionUpTemplate = New Dictionary(Of UploadDownloadTemplateType, Integer)
                Else
                    dictPermissionUpTemplate.Clear()
                End If
                If dictTemplateOnServer Is Nothing Then
                    dictTemplateOnServer = New Dictionary(Of UploadDownloadTemplateType, List(Of clsUploadDownloadTemplate))
                Else
                    dictTemplateOnServer.Clear()
                End If

                ' The proxy is created once and reused, but its connection settings are reapplied
                ' from MainConfig on every call.
                If wsGetTemplateServer Is Nothing Then
                    wsGetTemplateServer = New wsRef.Service
                End If
                wsGetTemplateServer.Url = MainConfig.WebService
                wsGetTemplateServer.Proxy = MainConfig.Myproxy
                wsGetTemplateServer.MyKeepAlive = MainConfig.KeepAlive
                wsGetTemplateServer.SoapVersion = MainConfig.SoapVersion
                wsGetTemplateServer.Timeout = MainConfig.TimeoutWS
                wsGetTemplateServer.MyHttpVersion = MainConfig.ProtocalVersion
                wsGetTemplateServer.MyHttpVersion = MainConfig.ProtocalVersion
                ' The limit must be loaded before sParam is built, because it is sent as the third
                ' field.
                InitialParameter()
                ' The limit is held as a String; with no permission the field is empty, giving
                ' "C1|U1|" instead of "C1|U1|5" when the limit is 5.
                If dictPermissionUpTemplate.ContainsKey(UploadDownloadTemplateType.User) Then ValueCount_UserTemplate = dictPermissionUpTemplate(UploadDownloadTemplateType.User)
                sParam = MainConfig.Customer_UserID & "|" & MainConfig.UserID & "|" & ValueCount_UserTemplate
                ' ReturnValueAsync returns before the server answers, so the progress bar started
                ' above is still running when this method exits.
                wsGetTemplateServer.ReturnValueAsync(MainConfig.UserID, "0032", sParam)
                AddLogsTaggingGetWS("0032", wsGetTemplateServer.Url)
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#Region "Web Service GET Template"
#End Region

#End Region

#End Region


End Class
