' Hosts a WebView2 browser control inside a portal module form and connects it to the module's
' controller and the main portal window. NewControl creates and docks the browser. Assigning
' Controller then navigates it to a fixed template page when Authorize is true, so the control
' should exist before the controller is set. Browser events come back through handlers that
' activate the module, copy the current address into the controller and relabel the window.
' Messages posted by the page are parsed from JSON into a key and a template name, and either
' answer the page with account data or ask the portal to open a named template.
Imports System.Reflection
Imports tordanoTools.Utillities.WebBrowser
Imports tordanoComponents
Imports Newtonsoft.Json

Public Class WebBrowserWebView2
    Inherits frmMainModule

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Setting the controller is what starts navigation, and only when Authorize is true.
    ''' </summary>
    Public Overrides Property Controller As ModuleController
        Set(value As ModuleController)
            MyBase.Controller = value
            If Authorize Then
                LoadTemplate()
            End If
        End Set
        Get
            Return MyBase.Controller
        End Get
    End Property

    Public Overrides Sub UpdateFont()
    End Sub

    ''' <summary>
    ''' Hides the browser's own tool strip and navigates to the fixed template address. Any failure,
    ''' including webview2 not yet created by NewControl, is logged rather than thrown.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            Dim strUrl As String = ""
            webview2.ShowToolStrip = False
            strUrl = "https://templates.example/StockPickupTemplate/"
            If strUrl <> "" Then
                webview2.Navigate(strUrl)
            End If
        Catch ex As Exception
            ' Log entries give the declaring type, method signature, message and source line, the
            ' same format every handler below uses.
            AddErrorToLog([MethodBase].GetCurrentMethod().DeclaringType.ToString & ", " & [MethodBase].GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub NewControl()
        Try
            ' The added control and RefControl both refer to this one instance, so later handlers
            ' act on the same browser.
            webview2 = New tordanoTools.Utillities.WebBrowser.ucWebBrowserWebView2
            webview2.Name = "ucTemplete"
            webview2.ContextMenuStrip = ContextMenuStrip1
            webview2.Dock = DockStyle.Fill
            AddControl(webview2)
            webview2.BringToFront()
            AddContextMenu()
            RefControl = webview2
            Me.AllowDrop = False
        Catch ex As Exception
            AddErrorToLog([MethodBase].GetCurrentMethod().DeclaringType.ToString & ", " & [MethodBase].GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Browser activation only activates the module once a controller is attached.
    ''' </summary>
    Private Sub webview2_Activated() Handles webview2.Activated
        If Not Controller Is Nothing Then Active()
    End Sub
    Public Overrides Sub Active()
        MyBase.Active()
    End Sub

    Private Sub webview2_ItemChanged(Url As String, Title As String, uc As UserControl) Handles webview2.ItemChanged
        Try
            If Not Controller Is Nothing Then
                ' The address is read from the browser's address combo rather than the Url
                ' argument, and pushed to the controller before UpdateController runs.
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_URL, webview2.cmbUrl.Text)
                UpdateController()

                If Title <> "" Then
                    ' Any non-empty page title is replaced by the fixed label, and the portal's
                    ' browser tool strip is refreshed from it.
                    Controller.WebTitle = "Template"
                    mdiPortal.SetNameToolStripBrowser(Controller)
                End If
                ' InStr returns 0 when the text is absent, so an address containing "forbidden" is
                ' never saved as the initial value and the previous one stays.
                If InStr(webview2.cmbUrl.Text, "forbidden") = 0 Then
                    Controller.InitialValue = webview2.cmbUrl.Text
                End If

            End If
        Catch ex As Exception
            AddErrorToLog([MethodBase].GetCurrentMethod().DeclaringType.ToString & ", " & [MethodBase].GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub MinimunClick(ByVal sneder As Object, ByVal e As System.EventArgs)

        Me.Visible = False
    End Sub

    Private Sub WebBrowser_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            ' Only SmartBrowser modules get an extra "-" button whose click hides the form;
            ' Invalidate repaints so the new button shows.
            If FeatureTypeID = FeatureType.SmartBrowser Then
                Dim btn As New ButtonItem
                btn.Text = "-"
                btn.BackColor = Color.Black
                btn.BorderColor = Color.DimGray
                btn.FontOfText = New System.Drawing.Font("Arial", 6)
                btn.ForeColor = Color.White
                Me.ListButtons.Add(btn)
                AddHandler btn.Click, AddressOf MinimunClick

                Me.Invalidate()

            End If
        Catch ex As Exception
            AddErrorToLog([MethodBase].GetCurrentMethod().DeclaringType.ToString & ", " & [MethodBase].GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub webview2_ObjClick() Handles webview2.ObjClick
        If Not Controller Is Nothing Then Active()
    End Sub

    Private Sub webview2_SendErrorMsg(SubName As String, ErrorMsg As String) Handles webview2.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub


    Private Sub webview2_TitleDocChanged(Str As String) Handles webview2.TitleDocChanged
        Try
            If Not Controller Is Nothing Then
                If Str <> "" Then
                    Controller.WebTitle = "Template"
                    Me.SetTextForm(Controller.WebTitle)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog([MethodBase].GetCurrentMethod().DeclaringType.ToString & ", " & [MethodBase].GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub webview2_NavigationCompleted(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2NavigationCompletedEventArgs, content As String) Handles webview2.NavigationCompleted
        Try
            Dim bSuccess As Boolean = e.IsSuccess
        Catch ex As Exception
            AddErrorToLog([MethodBase].GetCurrentMethod().DeclaringType.ToString & ", " & [MethodBase].GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub webview2_WebMessageReceived(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2WebMessageReceivedEventArgs) Handles webview2.WebMessageReceived
        Try
            ' TryGetWebMessageAsString throws for non-string messages, and a message without key
            ' or data makes the following lines throw; both end in the logged Catch.
            Dim strmsg = e.TryGetWebMessageAsString
            Dim jsonstr = e.WebMessageAsJson
            Dim template As TemplateDataItem = JsonConvert.DeserializeObject(Of TemplateDataItem)(strmsg)

            Dim strKey As String = template.key
            Dim strContent As String = template.data.template

            ' The key is lowercased, so LoadCompleted or LOADCOMPLETED both match, while the
            ' template name below is compared exactly.
            If strKey.ToLower = "loadcompleted" Then
                ' Once the page reports it has loaded, the host calls the page's setAccount
                ' function with a fixed JSON account object.
                Dim fnName As String = "receiveAppEvent.setAccount('{""user"":""11111"", ""package"": ""gold""}');"
                webview2.ExecuteScript(fnName)
            ElseIf strKey.ToLower = "sendtemplate" Then
                ' Only these two template names are forwarded to the portal; any other content is
                ' ignored.
                If strContent = "@Foreign" Then
                    mdiPortal.LoadTemplateByClick("@Foreign")
                ElseIf strContent = "@MostActive" Then
                    mdiPortal.LoadTemplateByClick("@MostActive")
                End If
            End If
        Catch ex As Exception
            AddErrorToLog([MethodBase].GetCurrentMethod().DeclaringType.ToString & ", " & [MethodBase].GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

End Class
