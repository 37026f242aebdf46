' Handles several jobs of the main portal form. A timer moves a symbol label with the mouse and
' starts a copy drag-and-drop. A saved chart template picked in the chart combobox is loaded into
' the active graph window. Linked symbols are relayed, and the web-service calls for
' authorization, group configuration, the window title and a token refresh are made. Background
' workers hand their work back to the UI thread with Invoke. Each service call starts with
' ReturnValueAsync and ends in a ReturnValueCompleted handler whose results fill shared fields
' such as dictGroupConfig, strPackageCode and strTrademanToken.
Imports System.Reflection
Imports Microsoft.Win32
Imports System.Web.Services
Imports System.Threading
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Libraries.WebService
Imports SmartPortal.Constant
Imports SmartPortal.SQLDatabase
Imports SmartPortal.Common
Imports SmartPortal.ModuleServices
Imports TorneRel.Windows.Forms.StockChart
Imports TorneRel.Windows.Forms.BetaView
Imports TorneRel.Windows.Forms.BetaViewBySector

Partial Public Class mdiPortal
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region


#Region "The code created by tordanoTools"


    ''' <summary>
    ''' Only arms the drag: it stores the symbol and colour on the hidden label and starts the
    ''' timer, and the Tick handler does the rest. Nothing happens while the label is already
    ''' showing, so a second call during a drag does not overwrite the dragged text.
    ''' </summary>
    Public Sub Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
        Try
            If CanDragDrop = True Then
                If Me.LabelSymbol.Visible = False Then
                    Me.LabelSymbol.Text = Symbol
                    Me.LabelSymbol.ForeColor = Color
                    Me.TimerDragDrop.Start()
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Timer-driven drag state machine. booDragDrop is False while waiting for the left button and
    ''' True once DoDragDrop has been started. The slow 200 ms interval is used while idle and the
    ''' fast 5 ms interval while dragging.
    ''' </summary>
    Private Sub TimerDragDrop_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerDragDrop.Tick
        ' The label follows the mouse, offset from the form's origin. With the mouse at (500,400)
        ' and the form at Left=100, Top=50, the label goes to (500-100+10, 400-50-60) = (410,290).
        Dim p As New System.Drawing.Point(MousePosition.X - Me.Left + 10, MousePosition.Y - Me.Top - 60)
        LabelSymbol.Location = p
        Try
            If booDragDrop = True Then
                ' A drag has ended once the cursor is back to an ordinary shape (default, hand or
                ' I-beam). The label is then hidden and the timer goes back to its idle interval.
                If Cursor.Current = Cursors.Default OrElse Cursor.Current = Cursors.Hand OrElse Cursor.Current = Cursors.IBeam Then
                    Me.TimerDragDrop.Stop()
                    LabelSymbol.Text = ""
                    LabelSymbol.Visible = False
                    Me.TimerDragDrop.Interval = 200
                    booDragDrop = False
                End If
            Else
                ' The left button must be held on this tick to start a drag. Otherwise the armed
                ' drag is cancelled in the Else branch, so a plain click that never moves does not
                ' leave the timer running.
                If MouseButtons = Windows.Forms.MouseButtons.Left Then
                    If LabelSymbol.Visible = False Then
                        Me.TimerDragDrop.Interval = 5
                        LabelSymbol.BringToFront()
                        LabelSymbol.Visible = True
                        booDragDrop = True
                        ' The label text is passed as the drag data with Copy, so a drop target
                        ' receives the symbol string. The flag is set before this call, which does
                        ' not return until the drag operation finishes.
                        Me.DoDragDrop(Me.LabelSymbol.Text, DragDropEffects.Copy)
                    End If
                Else
                    Me.TimerDragDrop.Stop()
                    LabelSymbol.Text = ""
                    LabelSymbol.Visible = False
                    Me.TimerDragDrop.Interval = 200
                    booDragDrop = False
                End If

            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Lock state is read from the menu item's own text. "Lock" switches to locked, and any other
    ''' text switches back to unlocked. Nothing changes when no template is active.
    ''' </summary>
    Private Sub LockToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LockToolStripMenuItem1.Click
        Try
            If TemplateList.ActiveTemplate IsNot Nothing Then
                If LockToolStripMenuItem1.Text = "Lock" Then
                    LockToolStripMenuItem1.Text = "Locked"
                    LockToolStripMenuItem1.Image = My.Resources.lock
                    TemplateList.ActiveTemplate.TemplateLocked = True
                Else
                    LockToolStripMenuItem1.Text = "Lock"
                    LockToolStripMenuItem1.Image = My.Resources.unlock
                    TemplateList.ActiveTemplate.TemplateLocked = False
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


#End Region

#Region "LoadChartCombobox"

    ''' <summary>
    ''' Runs only for a non-empty combobox name, outside a template save, and when the active window
    ''' is a graph. The combobox is disabled here and re-enabled by the worker's RunWorkerCompleted.
    ''' It is also disabled when the name is not in dictChartTemplates.
    ''' </summary>
    Private Sub LoadChartCombobox()
        Try
            If ComboBoxChart.Text.Trim <> "" AndAlso doingSaveGraphTemplate = False AndAlso TemplateList.ActiveTemplate.CurrentForm.FeatureTypeId() = FeatureType.Graph Then
                ComboBoxChart.Enabled = False
                Dim chartData As ModuleController = Nothing
                If dictChartTemplates.ContainsKey(ComboBoxChart.Text.Trim) Then
                    ' The stored template binary is turned back into a ModuleController. The name
                    ' and a compressed-XML string of the same data are then kept in _LastChartName
                    ' and _LastChartData.
                    chartData = DirectCast(ConvertTemplateDataTypeToObject(dictChartTemplates(ComboBoxChart.Text.Trim).binary, GetType(ModuleController), ""), ModuleController)

                    _LastChartName = ComboBoxChart.Text.Trim
                    _LastChartData = ConvertTemplateDataTypeToString(enumTemplateDataType.xml_compress, chartData)

                    If chartData IsNot Nothing Then
                        ' The chart control is hidden while its controller gets the new chart and
                        ' parameters. The per-symbol tools are cleared, then the template is
                        ' reloaded and the form's Shown handler is called by hand to rebuild the
                        ' view, before the control is shown and refreshed.
                        DirectCast(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart).wcStockChart1.AxStockChart.Visible = False

                        TemplateList.ActiveTemplate.CurrentForm.Form.Controller.Chart = chartData.Chart
                        TemplateList.ActiveTemplate.CurrentForm.Form.Controller.Parameters = chartData.Parameters

                        DirectCast(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart).wcStockChart1.dictToolsSymbol.Clear()
                        TemplateList.ActiveTemplate.CurrentForm.Form.LoadTemplate()
                        DirectCast(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart).StockChart_Shown(Nothing, New System.EventArgs)
                        DirectCast(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart).wcStockChart1.AxStockChart.Visible = True

                        DirectCast(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart).wcStockChart1.Refresh()

                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' The worker thread does no loading itself. It marshals LoadChartCombobox onto the UI thread
    ''' with Invoke, because the method touches controls. The worker still gives a completion event
    ''' for re-enabling the combobox.
    ''' </summary>
    Private Sub bgWorkerLoadChart_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgWorkerLoadChart.DoWork
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New LoadChartComboboxCallback(AddressOf LoadChartCombobox))
            Else
                LoadChartCombobox()
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' A docked window's symbol for its linked windows, "TYPE;SYMBOL" (FUND, SET or TFEX), its link
    ''' group in LinkModuleNumber: the active template's windows of that group take it, on the UI
    ''' thread.
    ''' </summary>
    Private Sub bgWorkerSendSymbolLink_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgWorkerSendSymbolLink.DoWork
        Try
            Me.Invoke(New SendSymbolLinkHandler(AddressOf SendSymbolLink), CStr(e.Argument))
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Split is capped at two parts, so only the first ';' separates the type. For example,
    ''' "SET;AB;C" gives type "SET" and symbol "AB;C". Any type other than FUND or TFEX goes to the
    ''' SET link. Input with no ';' is ignored.
    ''' </summary>
    Private Sub SendSymbolLink(ByVal symbol As String)
        Dim arr As String() = symbol.Split(New Char() {";"c}, 2)
        If TemplateList.ActiveTemplate Is Nothing OrElse arr.Length < 2 Then Exit Sub
        Select Case arr(0)
            Case "FUND" : TemplateList.ActiveTemplate.SendSymbolFundLink(arr(1))
            Case "TFEX" : TemplateList.ActiveTemplate.SendSymbolTFEXLink(arr(1))
            Case Else : TemplateList.ActiveTemplate.SendSymbolSETLink(arr(1))
        End Select
    End Sub

    Private Sub bgWorkerLoadChart_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWorkerLoadChart.RunWorkerCompleted
        Try
            ComboBoxChart.Enabled = True
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Opens the active window's time context menu at the current mouse position.
    ''' </summary>
    Private Sub ToolStripDropDownButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripDropDownButton1.Click
        Try
            TemplateList.ActiveTemplate.CurrentForm.Form.ShowContextTime(MousePosition.X, MousePosition.Y)
        Catch ex As Exception
            AddErrorToLog("BTShowData_Click " & ex.Message)
        End Try
    End Sub


    Private WithEvents wsAuthorize As wsRef.Service
    ''' <summary>
    ''' dictGroupConfig is replaced with an empty dictionary before the request is sent. The request
    ''' carries the user ID and application version joined by '|'. The reply arrives later through
    ''' the ReturnValueCompleted event of the WithEvents field.
    ''' </summary>
    Private Sub GetAuthorization()
        Try
            dictGroupConfig = New Dictionary(Of String, String)

            wsAuthorize = New wsRef.Service
            wsAuthorize.Url = MainConfig.WebService
            wsAuthorize.Proxy = MainConfig.Myproxy
            wsAuthorize.ReturnValueAsync(MainConfig.KeyAuth, "#109", MainConfig.UserID & "|" & GetVersionApplication)
            AddLogsTaggingGetWS("#109", wsAuthorize.Url)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#Region "Get Group Info"

    Private WithEvents wsTitleAuthen As wsRef.Service

    ''' <summary>
    ''' bIsGetWsTitle blocks a second request while one is outstanding. The proxy is created once
    ''' and reused. Each attempt increments intGetWsTitleAuthenNumber, which the completion handler
    ''' compares with its retry limit of 5.
    ''' </summary>
    Private Sub GetWsTitleAuthen()
        If bIsGetWsTitle = True Then Exit Sub
        Try
            Dim Ver As String = ""
            If MainConfig.BetaVersion <> "" Then
                Ver = "Beta Version "
            Else
                Ver = "Version "
            End If

            If wsTitleAuthen Is Nothing Then
                wsTitleAuthen = New wsRef.Service
                wsTitleAuthen.Url = MainConfig.WebService
                wsTitleAuthen.Proxy = MainConfig.Myproxy
            End If
            intGetWsTitleAuthenNumber = intGetWsTitleAuthenNumber + 1
            ' Shows a "Loading..." title until the reply supplies the display name.
            Me.SetControlText(Me, "[" & MainConfig.UserID.Trim.ToLower & "] tordano StockPickUp (" & Ver & GetVersionApplicationDisplay() & ") - Loading...")
            bIsGetWsTitle = True
            wsTitleAuthen.ReturnValueAsync(MainConfig.KeyAuth, "0025", MainConfig.UserID & "|new|" & Application.ProductVersion)
            AddLogsTaggingGetWS("0025", wsTitleAuthen.Url)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' booIsSuccess stays False on the retry path, so that call's Finally block does not start
    ''' application loading. Exit Try still runs Finally, which is why the fund-data check below
    ''' sits there.
    ''' </summary>
    Private Sub wsGroupConfigAuthen_ReturnValueCompleted(ByVal sender As System.Object, ByVal e As wsRef.ReturnValueCompletedEventArgs) Handles wsGroupConfigAuthen.ReturnValueCompleted
        Dim booIsSuccess As Boolean = False
        Try
            Dim MaxRetry As Integer = 5
            Dim strRecvText As String = ""
            Try
                ' A failed call makes reading Result throw. That is swallowed, so the reply is
                ' treated as empty and goes down the retry path.
                strRecvText = e.Result
            Catch ex As Exception
            End Try
            ' A reply is taken as failed when it is empty or contains both "exception" and "error"
            ' in any case. After five attempts the reply is processed anyway.
            If strRecvText = "" OrElse (InStr(strRecvText.ToLower, "exception", CompareMethod.Text) > 0 AndAlso InStr(strRecvText.ToLower, "error", CompareMethod.Text) > 0) Then
                If intGetWsGroupConfigAuthenNumber < MaxRetry Then
                    Call GetWsGroupConfigAuthen()
                    Exit Try
                End If
            End If
            booIsSuccess = True
            strRecvText = UnCompressData(strRecvText, "")

            Dim chuso As String() = Nothing
            Dim chusodotchuso As String() = Nothing
            If strRecvText <> "" Then
                ' The decompressed reply is "key;value|key;value...", and both parts are passed
                ' through Decode. For duplicate keys the first one wins: "a;1|b;2|a;3" keeps a→1
                ' and b→2. Empty segments, for example from a trailing '|', are skipped.
                chuso = Split(strRecvText, "|")
                For i As Integer = 0 To chuso.Length - 1
                    If chuso(i) <> "" Then
                        chusodotchuso = Split(chuso(i), ";")
                        If dictGroupConfig.ContainsKey(Decode(chusodotchuso(0))) = False Then
                            dictGroupConfig.Add(Decode(chusodotchuso(0)), Decode(chusodotchuso(1)))
                        End If
                    End If
                Next
            End If

            bGetGroupConfigAuthen = True
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' Also runs after an exception or a retry. The TEXT_INITIAL_DATA entry decides whether
            ' fund data is needed. If it is, the disclaimer menu is shown and the fund-data
            ' request is made, instead of starting application loading directly.
            If dictGroupConfig.ContainsKey("TEXT_INITIAL_DATA") Then
                bIsParamGetFundData = CheckIsParamGetFundData(dictGroupConfig("TEXT_INITIAL_DATA"))
            End If
            If bIsParamGetFundData Then
                SetControlVisible(DisclaimerToolStripMenuItem, bIsParamGetFundData)
            End If

            If bIsParamGetFundData = True Then
                GetWebServiceFundInforData()
            Else
                If booIsSuccess = True Then
                    CheckStartLoadingApplication()
                End If
            End If

        End Try
    End Sub

    ''' <summary>
    ''' On an empty or error-looking reply, bIsGetWsTitle is cleared first so that
    ''' GetWsTitleAuthen's guard lets the retry through. Exit Try then skips the title update, which
    ''' stays on "Loading...".
    ''' </summary>
    Private Sub wsTitleAuthen_ReturnValueCompleted(ByVal sender As System.Object, ByVal e As wsRef.ReturnValueCompletedEventArgs) Handles wsTitleAuthen.ReturnValueCompleted 'Set the title application (version, display name)
        Dim strRecvText As String = ""
        Dim chuso() As String = Nothing
        Dim strDisplayName As String = ""
        Dim MaxRetry As Integer = 5
        Try
            Dim Ver As String = ""
            If MainConfig.BetaVersion <> "" Then
                Ver = "Beta Version "
            Else
                Ver = "Version "
            End If
            Try
                strRecvText = e.Result
            Catch ex As Exception
                strRecvText = ""
            End Try
            If strRecvText = "" OrElse (InStr(strRecvText.ToLower, "exception", CompareMethod.Text) > 0 AndAlso InStr(strRecvText.ToLower, "error", CompareMethod.Text) > 0) Then
                If intGetWsTitleAuthenNumber < MaxRetry Then
                    bIsGetWsTitle = False
                    Call GetWsTitleAuthen()
                    Exit Try
                End If
            End If
            If strRecvText <> "" Then
                ' Reply fields are positional after splitting on '|': 0 display name, 1 package
                ' code (lower case), 2 group id (upper case), 3 valid location (upper case), 4 JWT
                ' token, 5 token for strTrademanToken, 6 permission flag. Missing trailing fields
                ' leave the earlier values of those shared fields in place.
                chuso = strRecvText.Split("|")
                strDisplayName = chuso(0).Trim
                If chuso IsNot Nothing AndAlso chuso.Length >= 2 Then
                    strPackageCode = chuso(1).Trim.ToLower
                End If

                If chuso IsNot Nothing AndAlso chuso.Length >= 3 Then
                    strGroupId = chuso(2).Trim.ToUpper
                End If

                If chuso IsNot Nothing AndAlso chuso.Length >= 4 Then
                    strValidLocation = chuso(3).Trim.ToUpper
                End If

                If chuso IsNot Nothing AndAlso chuso.Length >= 5 Then
                    strJwtToken = chuso(4)
                End If
                If InStr(MainConfig.UserID, "98-", CompareMethod.Text) > 0 Then
                    ' Only whether a token arrived is logged, never its value. The JWT line is
                    ' logged only for user IDs containing "98-".
                    AddErrorToLog("JwtToken(Only 98-xxx) : " & If(String.IsNullOrEmpty(strJwtToken), "(empty)", "(received)"))
                End If

                If chuso IsNot Nothing AndAlso chuso.Length >= 6 Then
                    strTrademanToken = chuso(5)
                End If
                AddErrorToLog("TrademanToken : " & If(String.IsNullOrEmpty(strTrademanToken), "(empty)", "(received)"))

                Dim sStockAnalysisPermission As String = ""
                If chuso IsNot Nothing AndAlso chuso.Length >= 7 Then
                    sStockAnalysisPermission = chuso(6).Trim
                    ' Accepts "1", "Y", "true" or "yes" in any case. The flag is only ever set to
                    ' True here, so a later reply without permission does not clear it.
                    If sStockAnalysisPermission.ToUpper = "1" OrElse sStockAnalysisPermission.ToUpper = "Y" OrElse sStockAnalysisPermission.ToLower = "true" OrElse sStockAnalysisPermission.ToLower = "yes" Then
                        bStockAnalysisPermission = True
                    End If
                End If
                If InStr(MainConfig.UserID, "98-", CompareMethod.Text) > 0 Then
                    AddErrorToLog("StockAnalysisPermission(Only 98-xxx) : '" & sStockAnalysisPermission & "'")
                End If

                AnalysisToolStripMenuItem1.Image = Nothing

                ' The Analysis menu is shown when either the ProbabilityAnalysis feature
                ' permission or the stock-analysis permission check passes. Otherwise it is hidden
                ' and disabled together with its drop-down.
                If dictPermission.ContainsKey(FeatureType.ProbabilityAnalysis) OrElse CheckPermissionStockAnalysis() Then
                    AnalysisToolStripMenuItem1.Enabled = True
                    AnalysisToolStripMenuItem1.DropDown.Enabled = True
                    AnalysisToolStripMenuItem1.Visible = True
                Else
                    AnalysisToolStripMenuItem1.Enabled = False
                    AnalysisToolStripMenuItem1.DropDown.Enabled = False
                    AnalysisToolStripMenuItem1.Visible = False
                End If

                SetControlVisible(StockAnalysisToolStripMenuItem, CheckPermissionStockAnalysis())
            End If

            ' Reached after the retries run out as well. In that case the title is built with an
            ' empty display name. bIsGetWsTitle is cleared here so that a later call can request
            ' the title again.
            Me.SetControlText(Me, "[" & MainConfig.UserID.Trim.ToLower & "] tordano StockPickUp" & GetApplicationSpecialName() & " (" & Ver & GetVersionApplicationDisplay() & ") - " & strDisplayName)
            bIsGetWsTitle = False
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Re-invokes itself on the UI thread when needed. It then closes every open drop-down of the
    ''' top-level menu items on frmMainAppRef.MenuBar.
    ''' </summary>
    Public Sub CloseMenuStrip()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New CloseMenuStripHandler(AddressOf CloseMenuStrip))
            Else
                For Each ObjectItem In frmMainAppRef.MenuBar.Items
                    If TypeOf ObjectItem Is ToolStripMenuItem Then
                        If DirectCast(ObjectItem, ToolStripMenuItem).DropDown.Visible = True Then
                            DirectCast(ObjectItem, ToolStripMenuItem).DropDown.Close()
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#Region "Refresh TrademanToken by timer"

    Public Sub GetWebServiceRefreshStockAnalysis()
        Try
            ' The request is "UserID|prefix|package|version". The prefix is the part before the
            ' first '-' as an integer: "12-abc" gives "12-abc|12|..." A prefix that is not numeric
            ' makes CInt throw, and the exception is logged without sending. strPackageCode comes
            ' from the title reply.
            Dim strJsBreSymbol As String = MainConfig.UserID & "|" & CInt(Split(MainConfig.UserID, "-")(0)) & "|" & strPackageCode & "|" & Application.ProductVersion
            ' A fresh proxy, configured from MainConfig, is built and wired for each refresh. Its
            ' completion goes to the handler below instead of a WithEvents field.
            Dim wsJsStockChart As New wsRef.Service
            With wsJsStockChart
                .Url = MainConfig.WebService
                .Proxy = MainConfig.Myproxy
                .MyKeepAlive = MainConfig.KeepAlive
                .SoapVersion = MainConfig.SoapVersion
                .Timeout = MainConfig.TimeoutWS
                .MyHttpVersion = MainConfig.ProtocalVersion
            End With
            AddHandler wsJsStockChart.ReturnValueCompleted, AddressOf wsGetWebServiceRefreshStockAnalysis_ReturnValueCompleted
            wsJsStockChart.ReturnValueAsync(MainConfig.UserID, "#0153", strJsBreSymbol)
            AddLogsTaggingGetWS("#0153", wsJsStockChart.Url)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wsGetWebServiceRefreshStockAnalysis_ReturnValueCompleted(ByVal sender As System.Object, ByVal e As wsRef.ReturnValueCompletedEventArgs)
        Dim strResult As String = ""
        Try
            Try
                strResult = e.Result
            Catch ex As Exception
            End Try
            ' The token is replaced only when the reply is non-empty. It is decompressed with the
            ' user ID as the key. An empty or failed reply keeps the previous token, but
            ' RefreshTrademanToken is called in either case.
            If strResult <> "" Then
                strResult = UnCompressData(strResult, MainConfig.UserID)
                strTrademanToken = strResult
            End If
            AddErrorToLog("TrademanToken : " & If(String.IsNullOrEmpty(strTrademanToken), "(empty)", "(received)"))
            RefreshTrademanToken()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

End Class
