' Hosts a WebView2 page of standard and custom templates inside a sized WinForms dialog and relays
' the page's messages to the main application. On the first Load it builds the browser control,
' shows the size panel for tester accounts and navigates to a URL read from the permission data.
' Messages the page posts come in as JSON keyed by `key`, and each key is handled in one branch:
' it sends account data, picks a template, edits the shared favorite lists or queues deletions.
' Outgoing calls are JavaScript run on the page through `receiveAppEvent`. The flags `bLoaded` and
' `bRefreshData` control whether showing the form again re-runs the page refresh.
Imports efinTools
Imports efinTools.Utillities.WebBrowser
Imports Microsoft.Web.WebView2.Core
Imports Newtonsoft.Json
Imports System.Runtime.InteropServices
Imports System.Timers

Public Class frmStandardTemplateF
  Inherits MasterForm

  ''' <summary>
  ''' Sizes the form from the screen limits before colours are applied, so the designer layout is
  ''' replaced by the computed width and height.
  ''' </summary>
  Public Sub New()
    ' This call is required by the Windows Form Designer.
    Try
      InitializeComponent()
      SetSizeWindow()
      Me.FormColor = MainColor.ActiveFormColor
      Me.BorderColor = MainColor.BorderFormColor

      ' Add any initialization after the InitializeComponent() call.
    Catch ex As Exception
      ' Every handler in this form logs the exception with its declaring type, method and line
      ' number, and does not rethrow it, so a failure leaves the form open in a partly set-up
      ' state.
      AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
    End Try
  End Sub
#Region "CalSize"
  ''' <summary>
  ''' Width is 88% and height 100% of the MainVar limits, truncated by Int; for example, a MaxWidth
  ''' of 1600 gives 1408.
  ''' </summary>
  Private Sub SetSizeWindowProcess()
    Try
      Dim dblPercentWidth As Double = 88.0R
      Dim dblPercentHeight As Double = 100.0R

      Me.Width = Int((dblPercentWidth * MainVar.MaxWidth) / 100)
      Me.Height = Int((dblPercentHeight * MainVar.MaxHeight) / 100)
    Catch ex As Exception
      AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
    End Try
  End Sub
  Private Delegate Sub SetSizeWindowHandler()
  ''' <summary>
  ''' Marshals the sizing onto the UI thread through Invoke when called from another thread, and
  ''' otherwise runs it directly.
  ''' </summary>
  Private Sub SetSizeWindow()
    Try
      If Me.InvokeRequired Then
        Me.Invoke(New SetSizeWindowHandler(AddressOf SetSizeWindowProcess), New Object(-1) {})
      Else
        SetSizeWindowProcess()
      End If
    Catch ex As Exception
      AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
    End Try
  End Sub

  ''' <summary>
  ''' Created lazily in InitialWebBrowser; its WithEvents binding wires the message, navigation and
  ''' error handlers below once it is assigned.
  ''' </summary>
  Friend WithEvents webBrowserTemplate As ucWebBrowserWebView2 = Nothing

#End Region
#Region "Initial Web Browser"
  ''' <summary>
  ''' Builds the browser only once, docks it to fill pnlControls, and turns off the toolbar, zoom,
  ''' context menu and dev tools, with script errors suppressed.
  ''' </summary>
  Private Sub InitialWebBrowser()
    Try
      If webBrowserTemplate Is Nothing Then
        webBrowserTemplate = New ucWebBrowserWebView2
        webBrowserTemplate.Dock = DockStyle.Fill
        webBrowserTemplate.ShowToolStrip = False
        webBrowserTemplate.AllowZoom = False
        webBrowserTemplate.AllowRightClick = False
        webBrowserTemplate.AllowDevToolsEnabled = False
        webBrowserTemplate.AreScriptErrorsSuspended = True
        Me.pnlControls.Controls.Add(webBrowserTemplate)
      End If
    Catch ex As Exception
      AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
    End Try
  End Sub
#End Region
#Region "Handle New Data"
  Private Delegate Sub SetControlVisibledHandler(oitem As Object, ByVal bRet As Boolean)
  ''' <summary>
  ''' Thread-safe entry point for showing or hiding a control; the type switch itself runs in
  ''' SetControlVisibledProcess on the UI thread.
  ''' </summary>
  Private Sub SetControlVisibled(oitem As Object, ByVal bRet As Boolean)
    Try
      If Me.InvokeRequired Then
        Me.Invoke(New SetControlVisibledHandler(AddressOf SetControlVisibledProcess), New Object() {oitem, bRet})
      Else
        SetControlVisibledProcess(oitem, bRet)
      End If
    Catch ex As Exception
      AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
    End Try
  End Sub
  Private Delegate Sub RefreshAfterSaveTemplateHandler()
  ''' <summary>
  ''' Runs on the UI thread after the save-refresh timer fires. It asks the page to reload its
  ''' templates and sets bRefreshData, so the next Shown event refreshes again.
  ''' </summary>
  Private Sub RefreshAfterSaveTemplateProcess()
    Try
      If Not webBrowserTemplate Is Nothing Then
        Me.ExcuteJavaScriptRefreshData()
        bRefreshData = True
      End If
    Catch ex As Exception
      AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
    End Try
  End Sub
  ''' <summary>
  ''' Calls the page's refreshTemplate(true) and writes the script to the error log as a trace
  ''' entry, even when nothing failed.
  ''' </summary>
  Private Sub ExcuteJavaScriptRefreshData()
    Try
      Dim JScript As String = "receiveAppEvent.refreshTemplate(true);"
      webBrowserTemplate.ExecuteScript(JScript)
      AddErrorToLog("Standard Template Excute Script : " & JScript)
    Catch ex As Exception
      AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
    End Try
  End Sub

  Private WithEvents tmRefreshTemplates As TaggedTimer = Nothing
  ''' <summary>
  ''' Public hook for callers after a template save; it creates the TaggedTimer once with 500 and
  ''' starts it, and the page refresh happens later in tmRefreshTemplates_Elapsed.
  ''' </summary>
  Public Sub RefreshAfterSaveTemplate()
    Try
      If tmRefreshTemplates Is Nothing Then
        tmRefreshTemplates = New TaggedTimer(500)
      End If
      tmRefreshTemplates.Start()
    Catch ex As Exception
      AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
    End Try
  End Sub
  ''' <summary>
  ''' Only the listed control types are handled; any other object, including Nothing, matches no
  ''' branch and is ignored without an error.
  ''' </summary>
  Private Sub SetControlVisibledProcess(oitem As Object, ByVal bRet As Boolean)
    Try
      If TypeOf oitem Is Label Then
        CType(oitem, Label).Visible = bRet
      ElseIf TypeOf oitem Is ToolStripStatusLabel Then
        CType(oitem, ToolStripStatusLabel).Visible = bRet
      ElseIf TypeOf oitem Is Form Then
        CType(oitem, Form).Visible = bRet
      ElseIf TypeOf oitem Is ToolStripLabel Then
        CType(oitem, ToolStripLabel).Visible = bRet
      ElseIf TypeOf oitem Is TabPage Then
        CType(oitem, TabPage).Visible = bRet
      ElseIf TypeOf oitem Is Button Then
        CType(oitem, Button).Visible = bRet
      ElseIf TypeOf oitem Is System.Windows.Forms.Panel Then
        CType(oitem, System.Windows.Forms.Panel).Visible = bRet
      ElseIf TypeOf oitem Is TextBox Then
        CType(oitem, TextBox).Visible = bRet
      ElseIf TypeOf oitem Is ComboBox Then
        CType(oitem, ComboBox).Visible = bRet
      ElseIf TypeOf oitem Is DateTimePicker Then
        CType(oitem, DateTimePicker).Visible = bRet
      End If
    Catch ex As Exception
      AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
    End Try
  End Sub
  Private Delegate Sub SetControlTextHandler(oitem As Object, ByVal strRet As String)
  ''' <summary>
  ''' Does nothing for a null control, and turns a null string into empty text before trimming, so
  ''' the UI-thread method always receives a non-null trimmed value.
  ''' </summary>
  Private Sub SetControlText(oitem As Object, ByVal strRet As String)
    Try
      If oitem Is Nothing Then Exit Sub
      If strRet Is Nothing Then strRet = ""
      strRet = strRet.Trim()
      If Me.InvokeRequired Then
        Me.Invoke(New SetControlTextHandler(AddressOf SetControlTextProcess), New Object() {oitem, strRet})
      Else
        SetControlTextProcess(oitem, strRet)
      End If
    Catch ex As Exception
      AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
    End Try
  End Sub
  ''' <summary>
  ''' Sets Text for most types; for a ComboBox it sets SelectedItem, which selects an item only when
  ''' an equal item is already in the list.
  ''' </summary>
  Private Sub SetControlTextProcess(oitem As Object, ByVal strRet As String)
    Try
      If TypeOf oitem Is Label Then
        CType(oitem, Label).Text = strRet
      ElseIf TypeOf oitem Is ToolStripStatusLabel Then
        CType(oitem, ToolStripStatusLabel).Text = strRet
      ElseIf TypeOf oitem Is Form Then
        CType(oitem, Form).Text = strRet
      ElseIf TypeOf oitem Is ToolStripLabel Then
        CType(oitem, ToolStripLabel).Text = strRet
      ElseIf TypeOf oitem Is TabPage Then
        CType(oitem, TabPage).Text = strRet
      ElseIf TypeOf oitem Is Button Then
        CType(oitem, Button).Text = strRet
      ElseIf TypeOf oitem Is TextBox Then
        CType(oitem, TextBox).Text = strRet
      ElseIf TypeOf oitem Is ComboBox Then
        CType(oitem, ComboBox).SelectedItem = strRet
      ElseIf TypeOf oitem Is DateTimePicker Then
        ' An empty or unparseable date leaves the picker unchanged. A valid one is formatted as
        ' yyyy-MM-dd with oGlobalCulture and parsed again, which drops the time part; for example,
        ' "2020-03-05 14:30" sets the picker to 2020-03-05 00:00.
        If strRet <> "" AndAlso IsDate(strRet) Then
          CType(oitem, DateTimePicker).Value = CDate(CDate(strRet).ToString("yyyy-MM-dd", oGlobalCulture))
        End If
      End If
    Catch ex As Exception
      AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
    End Try
  End Sub

#End Region
#Region "Form Events"
  ''' <summary>
  ''' The width/height readout panel is hidden first and shown again only if the trimmed,
  ''' lower-cased user ID contains one of the four tester markers anywhere in it.
  ''' </summary>
  Private Sub SetControlsProperties()
    Try
      Me.SetControlVisibled(Me.pnlWidthHeight, False)
      If InStr(MainConfig.UserID.Trim.ToLower(), "98-tester1", CompareMethod.Text) > 0 _
        OrElse InStr(MainConfig.UserID.Trim.ToLower(), "98-tester2", CompareMethod.Text) > 0 _
        OrElse InStr(MainConfig.UserID.Trim.ToLower(), "98-tester3", CompareMethod.Text) > 0 _
        OrElse InStr(MainConfig.UserID.Trim.ToLower(), "98-tester4", CompareMethod.Text) > 0 Then
        Me.SetControlVisibled(Me.pnlWidthHeight, True)
      End If
    Catch ex As Exception
      AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
    End Try
  End Sub
  ''' <summary>
  ''' Clears bRefreshData so a later Shown does not refresh the page, then saves pending updates to
  ''' the server and registers the hot key on the MDI portal window, in that order.
  ''' </summary>
  Private Sub frmStandardTemplateF_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    Try
      bRefreshData = False
      SaveUpdateToServer(True)
      RegisterHotKey(My.Forms.mdiPortal.Handle)
    Catch ex As Exception
      AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
    End Try
  End Sub
  Private bLoaded As Boolean = False
  ''' <summary>
  ''' Initialisation runs only on the first Load. The Finally block sets bLoaded even if a step
  ''' threw, so a failed setup is not retried.
  ''' </summary>
  Private Sub frmStandardTemplateF_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    Try
      If bLoaded = False Then
        Me.InitialWebBrowser()
        Me.SetControlsProperties()
        ' LoadWebBrowser exits if bLoaded is already set, so it must run here, before the Finally
        ' block sets the flag.
        Me.LoadWebBrowser()
      End If
    Catch ex As Exception
      AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
    Finally
      bLoaded = True
    End Try
  End Sub

  Private bRefreshData As Boolean = False
  ''' <summary>
  ''' Sends the refresh script only after the form has loaded and a save-triggered refresh has
  ''' already happened while it was open.
  ''' </summary>
  Private Sub RefreshData()
    Try
      If bLoaded = True AndAlso bRefreshData = True Then
        Me.ExcuteJavaScriptRefreshData()
      End If
    Catch ex As Exception
      AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
    End Try
  End Sub

  Private Sub LoadWebBrowser()
    If bLoaded = True Then Exit Sub
    Dim TemplateDefaultURL As String = ""
    Try
      ' The URL is read and decoded only when the KeepTemplateServer permission exists. A missing
      ' or blank value leaves the browser without navigation, so no page messages will arrive.
      If dictPermission.ContainsKey(FeatureType.KeepTemplateServer) Then
        TemplateDefaultURL = Decode(GetValuePermission(FeatureType.KeepTemplateServer, "STANDARD_TEMPLATE_URL"))
        If TemplateDefaultURL Is Nothing Then TemplateDefaultURL = ""
        TemplateDefaultURL = TemplateDefaultURL.Trim
      End If
      If TemplateDefaultURL <> "" Then
        webBrowserTemplate.Navigate(TemplateDefaultURL)
      End If
    Catch ex As Exception
      AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
    End Try
  End Sub

#End Region
#Region "Web Browser Events"
  ''' <summary>
  ''' A value of -1 means the favorite limit has not been read yet; it is loaded on the first web
  ''' message and cached for the rest of the form's life.
  ''' </summary>
  Private intLimitFavoriteNumber As Integer = -1

  ''' <summary>
  ''' Dispatches on the message key, trimmed and compared in lower case. Keys that match no branch
  ''' are ignored, and a message that fails to deserialize or has no key throws into the Catch and
  ''' is only logged.
  ''' </summary>
  Private Sub webview2_WebMessageReceived(sender As Object, e As CoreWebView2WebMessageReceivedEventArgs) Handles webBrowserTemplate.WebMessageReceived
    Try
      Dim iTemplateCnt As Integer = 0
      Dim sDefaultLimitStandardTemplate As String = ""
      Dim sUserId As String = "0"
      If intLimitFavoriteNumber = -1 Then
        sDefaultLimitStandardTemplate = Decode(GetValuePermission(FeatureType.KeepTemplateServer, "LIMIT_FAVORITE_TEMPLATE_NUMBER"))
        ' An empty or non-numeric limit becomes 0, and then every addfavorite request is refused,
        ' because the current count can never be below 0.
        If sDefaultLimitStandardTemplate <> "" AndAlso IsNumeric(sDefaultLimitStandardTemplate) Then
          intLimitFavoriteNumber = CInt(sDefaultLimitStandardTemplate)
        Else
          intLimitFavoriteNumber = 0
        End If
      End If

      Dim mesg As String = e.TryGetWebMessageAsString()
      Dim sMessageJSON As String = e.WebMessageAsJson
      Dim DataItem As TemplateDataItem = JsonConvert.DeserializeObject(Of TemplateDataItem)(mesg)

      Dim sKey As String = DataItem.key
      Dim sTemplateName As String = ""
      If sKey.ToLower.Trim.ToLower = "loadcompleted".Trim.ToLower Then
        ' The broker ID is the part of the user ID before the first hyphen: "123-abc" gives 123,
        ' and an ID without a hyphen gives 0. A non-numeric prefix makes CInt throw, so the
        ' account script is not sent.
        If MainConfig.UserID <> "" AndAlso InStr(MainConfig.UserID, "-", CompareMethod.Text) > 0 Then
          sUserId = MainConfig.UserID.Split("-"c)(0)
        End If
        Dim sLoadJson As String = ""
        Dim oData As New ParamForWebStandardTemplate With {
          .sUserId = MainConfig.UserID.Trim.ToLower,
          .Package = strPackageCode,
         .sSessionId = MainConfig.Session_WebID,
         .iBrokerId = CInt(sUserId),
         .Resolution = CInt(CalculateZoomScreenFactor())
       }
        sLoadJson = JsonConvert.SerializeObject(oData)
        ' The serialized parameters are embedded as a single-quoted JavaScript string literal and
        ' passed to setAccount, which the page calls in answer to loadcompleted.
        Dim jScript As String = "receiveAppEvent.setAccount('" & sLoadJson & "');"
        webBrowserTemplate.ExecuteScript(jScript)
      ElseIf sKey.ToLower.Trim = "sendtemplate".Trim.ToLower Then
        sTemplateName = DataItem.data.template
        ' Only the first message for each template name is kept in dictRequestTemplateData; later
        ' requests for the same name still load the template but do not replace the cached item.
        If dictRequestTemplateData.ContainsKey(DataItem.data.template) = False Then
          dictRequestTemplateData.Add(DataItem.data.template, DataItem)
        End If
        frmMainAppRef.LoadTemplateByClick(DataItem.data.template)

        ' Setting DialogResult closes the form when it was opened with ShowDialog, so this branch
        ' ends the template picker after handing the template to the main app.
        Me.DialogResult = DialogResult.OK
      ElseIf sKey.ToLower.Trim = "allfavorite".Trim.ToLower Then
        ' Each list is replaced with the page's copy only when that part is present in the
        ' message, so a message with only one part keeps the other list as it was.
        If DataItem.favoriteStandard IsNot Nothing Then
          oFavoriteStandardTemplates.Clear()
          oFavoriteStandardTemplates.AddRange(DataItem.favoriteStandard.ToArray)
        End If
        If DataItem.favoriteCustom IsNot Nothing Then
          oFavoriteCustomTemplates.Clear()
          oFavoriteCustomTemplates.AddRange(DataItem.favoriteCustom.ToArray)
        End If
      ElseIf sKey.ToLower.Trim = "addfavorite".Trim.ToLower Then

        ' The limit is checked against the combined count before the new items are added. For
        ' example, with a limit of 10 and 6 custom plus 4 standard favorites, the count of 10 is
        ' not below 10, so the page gets "(10 / 10)".
        iTemplateCnt = oFavoriteCustomTemplates.Count + oFavoriteStandardTemplates.Count
        If iTemplateCnt < intLimitFavoriteNumber Then
          If DataItem.favoriteStandard IsNot Nothing Then
            oFavoriteStandardTemplates.AddRange(DataItem.favoriteStandard.ToArray)
          End If
          If DataItem.favoriteCustom IsNot Nothing Then
            oFavoriteCustomTemplates.AddRange(DataItem.favoriteCustom.ToArray)
          End If
        Else
          Dim SFavoriteFull = "receiveAppEvent.favoriteFull('" & "Your favorite template number usage is limit (" & iTemplateCnt.ToString("#,##0") & " / " & intLimitFavoriteNumber.ToString("#,##0") & ") !" & "');"
          webBrowserTemplate.ExecuteScript(SFavoriteFull)
        End If
      ElseIf sKey.ToLower.Trim = "delfavorite".Trim.ToLower Then
        ' Only the first entry of each supplied list is removed; any further entries in the same
        ' message are ignored.
        If DataItem.favoriteStandard IsNot Nothing Then
          oFavoriteStandardTemplates.Remove(DataItem.favoriteStandard(0))
        End If
        If DataItem.favoriteCustom IsNot Nothing Then
          oFavoriteCustomTemplates.Remove(DataItem.favoriteCustom(0))
        End If

      ElseIf sKey.Trim.ToLower = "deletetemplate" Then
        ' A name seen for the first time is removed from the custom favorites and queued in
        ' oDeleteTemplates. The whole queue, not just the new name, is then passed to
        ' DeleteTemplateFromWebSite on every deletetemplate message.
        sTemplateName = DataItem.deleteCustomTemplate
        If sTemplateName <> "" Then
          If oDeleteTemplates.Contains(sTemplateName) = False Then
            If oFavoriteCustomTemplates.Contains(sTemplateName) Then oFavoriteCustomTemplates.Remove(sTemplateName)
            oDeleteTemplates.Add(sTemplateName)
          End If
        End If
        If oDeleteTemplates IsNot Nothing AndAlso oDeleteTemplates.Count > 0 Then
          frmMainAppRef.DeleteTemplateFromWebSite(oDeleteTemplates)
        End If
      End If
    Catch ex As Exception
      AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
    End Try
  End Sub

  <DllImport("gdi32.dll")>
  Private Shared Function GetDeviceCaps(hdc As IntPtr, nIndex As Integer) As Integer
  End Function

  ''' <summary>
  ''' Device-capability indexes passed to the gdi32 GetDeviceCaps call below.
  ''' </summary>
  Const DESKTOPVERTRES As Integer = 117
  Const DESKTOPHORZRES As Integer = 118

  ''' <summary>
  ''' Divides the device's horizontal resolution reported by GDI by the primary screen's Bounds
  ''' width, rounds to two decimals and scales by 100. For example, 1920 / 1536 = 1.25 returns 125.
  ''' If the GDI calls throw, the default factor of 1 returns 100.
  ''' </summary>
  Private Function CalculateZoomScreenFactor() As Double
    Dim zoomFactor As Double = 1
    Try
      Using grfx As Graphics = Graphics.FromHwnd(IntPtr.Zero)
        Dim desktop As IntPtr = grfx.GetHdc()
        Dim LogicalScreenHeight As Integer = GetDeviceCaps(desktop, DESKTOPHORZRES)
        Dim PhysicalScreenHeight As Integer = GetDeviceCaps(desktop, DESKTOPVERTRES)

        ' Only the Width of this Size, the horizontal resolution, is used in the ratio; the
        ' vertical value is not used afterwards.
        Dim screenSize = New Size(LogicalScreenHeight, PhysicalScreenHeight)
        Dim screenWidth = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width

        zoomFactor = Math.Round(screenSize.Width / screenWidth, 2)
      End Using
    Catch ex As Exception
      AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
    End Try

    Return zoomFactor * 100

  End Function
  ''' <summary>
  ''' Serialized by Json.NET for setAccount, so each public field name becomes a JSON property name
  ''' that the page reads; renaming a field changes the payload.
  ''' </summary>
  Private Class ParamForWebStandardTemplate
    Public Package As String = ""
    Public sUserId As String = ""
    Public sSessionId As String = ""
    Public iBrokerId As Integer = 0
    Public Resolution As Integer = 100
  End Class


  Private Sub webview2_ObjClick() Handles webBrowserTemplate.ObjClick
  End Sub

  Private Sub webview2_SendErrorMsg(SubName As String, ErrorMsg As String) Handles webBrowserTemplate.SendErrorMsg
  End Sub

  Private Sub webview2_TitleDocChanged(Str As String) Handles webBrowserTemplate.TitleDocChanged
  End Sub

  Private Sub webview2_NavigationCompleted(sender As Object, e As CoreWebView2NavigationCompletedEventArgs, content As String) Handles webBrowserTemplate.NavigationCompleted
    Try
      If e.IsSuccess = True Then
      End If

    Catch ex As Exception
      AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
    End Try
  End Sub

#End Region
#Region "Re-Size when Windows 11"
  ''' <summary>
  ''' bHaveResized makes the width nudge run once per form instance, and dblOriginalWidth uses -1 to
  ''' mean "not captured yet".
  ''' </summary>
  Private bHaveResized As Boolean = False
  Private dblOriginalWidth As Double = -1
  Private Delegate Sub ResizeForProcessHandler()
  ''' <summary>
  ''' Stops the one-shot timer before restoring the width, so it fires only once; the restore is
  ''' marshalled to the UI thread because Timers.Timer raises Elapsed on a pool thread.
  ''' </summary>
  Private Sub tmResize_Elapsed(sender As Object, e As ElapsedEventArgs)
    Try
      CType(sender, Timers.Timer).Stop()
      sender = Nothing
      If Me.InvokeRequired Then
        Me.Invoke(New ResizeForProcessHandler(AddressOf Me.ResizeFormProcess), New Object(-1) {})
      Else
        Me.ResizeFormProcess()
      End If
    Catch ex As Exception
      AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
    End Try
  End Sub
  Private Sub ResizeFormProcess()
    Try
      Me.Width = CInt(dblOriginalWidth)
    Catch ex As Exception
      AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
    End Try
  End Sub
  ''' <summary>
  ''' Widens the form by one pixel and starts a 15 ms timer that sets the captured width back, so
  ''' Resize fires twice and the size labels are redrawn.
  ''' </summary>
  Private Sub ResizeForm()
    Try
      If bHaveResized Then Exit Sub
      bHaveResized = True
      If dblOriginalWidth = -1 Then
        dblOriginalWidth = Me.Width
      End If
      Me.Width = CInt(dblOriginalWidth + 1)
      Dim tm As New Timers.Timer()
      tm.Interval = 15
      AddHandler tm.Elapsed, AddressOf tmResize_Elapsed
      tm.Start()
    Catch ex As Exception
      AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
    End Try
  End Sub
  Private WithEvents tmResize As Timers.Timer = Nothing
#End Region
#Region "Set Display Width/Height"
  Private Sub SetDisplayFormWidthHeight()
    Try
      ' Shows the size as a percentage of the MainVar limits; a width of 1408 with MaxWidth 1600
      ' displays "Width : 1,408 (88%)".
      Dim dblWidthPercent As Double = (Me.Width * 100) / MainVar.MaxWidth
      Dim dblHeightPercent As Double = (Me.Height * 100) / MainVar.MaxHeight

      Me.SetControlText(Me.lblDisplayWidth, "Width : " & Me.Width.ToString("#,##0") & " (" & dblWidthPercent.ToString("###0") & "%)")
      Me.SetControlText(Me.lblDisplayHeight, "Height : " & Me.Height.ToString("#,##0") & " (" & dblHeightPercent.ToString("###0") & "%)")
    Catch ex As Exception
      AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
    End Try
  End Sub

  Private Sub frmStandardTemplateF_Resize(sender As Object, e As EventArgs) Handles Me.Resize
    Try
      SetDisplayFormWidthHeight()
    Catch ex As Exception
      AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
    End Try

  End Sub


#End Region

  ''' <summary>
  ''' The title is set before the width nudge and the conditional page refresh, and this runs on
  ''' every Shown event, not just the first.
  ''' </summary>
  Private Sub frmStandardTemplateF_Shown(sender As Object, e As EventArgs) Handles Me.Shown
    Try
      Me.Text = " [" & MainConfig.UserID.Trim.ToLower & "] - Templates"
      ResizeForm()
      Me.RefreshData()
    Catch ex As Exception
      AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
    End Try
  End Sub

  ''' <summary>
  ''' Stops the timer first so one start gives one refresh, then runs the refresh on the UI thread
  ''' because the browser control must be used from that thread.
  ''' </summary>
  Private Sub tmRefreshTemplates_Elapsed(sender As Object, e As ElapsedEventArgs) Handles tmRefreshTemplates.Elapsed
    Try
      tmRefreshTemplates.Stop()
      If Me.InvokeRequired Then
        Me.Invoke(New RefreshAfterSaveTemplateHandler(AddressOf RefreshAfterSaveTemplateProcess), New Object(-1) {})
      Else
        Me.RefreshAfterSaveTemplateProcess()
      End If
    Catch ex As Exception
      AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
    End Try
  End Sub
End Class
