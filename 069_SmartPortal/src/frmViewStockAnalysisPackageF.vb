' Hosts a web browser control in a resizable form. The form opens a package page built from a base
' address plus session parameters, and closes with DialogResult OK when the page or Button1
' reports an unlock. Loading goes through ShowForm: it sizes the window to a share of the MainVar
' bounds and makes it visible. On the first call only, it also creates the browser, shows the
' diagnostics panels for matching user IDs, and navigates. Shown unregisters the spacebar and
' browser hotkeys and nudges the width, which a timer later restores. FormClosing registers those
' hotkeys again. Updates from timer threads reach the controls through Invoke wrappers.
Imports efinTools.Utillities.WebBrowser
Imports System.Threading
Imports System.Runtime.InteropServices

Imports iveFreeStockChart
Imports System.Text

Public Class frmViewStockAnalysisPackageF
	Inherits frmMainModule

#Region "Variable"
	''' <summary>
	''' Set to True in ShowForm's Finally block, even after an exception, so browser creation and
	''' navigation are tried once per form instance.
	''' </summary>
	Private bLoaded As Boolean = False
	Public frmParent As frmStockAnalysisWebF = Nothing
	''' <summary>
	''' Percentages of MainVar.MaxWidth and MainVar.MaxHeight that SetSizeWindow uses for the
	''' initial window size.
	''' </summary>
	Private dblFixPercentWidth As Double = 70
	Private dblFixPercentHight As Double = 90

	''' <summary>
	''' Public so a caller can replace the base address before the form loads; LoadWebBrowser
	''' appends the query parameters to it.
	''' </summary>
	Public strDefaultUrl As String = "https://www.stockportal.example"
	''' <summary>
	''' Makes ResizeForm run its one-pixel nudge only once per instance.
	''' </summary>
	Private bHaveResized As Boolean = False
	''' <summary>
	''' -1 means the width has not been captured yet; ResizeForm stores the real width here the
	''' first time it runs.
	''' </summary>
	Private dblOriginalWidth As Double = -1
#End Region

#Region "Constructor"
	Public Sub New()
		' This call is required by the Windows Form Designer.
		Try
			InitializeComponent()

			' The authorize panel starts hidden, and nothing else in this class shows it again.
			SetControlVisibled(pnlAuthorize, False)
			Me.userResizable = True

			'------UI-------
			Me.FormColor = MainColor.ActiveFormColor
			Me.BorderColor = MainColor.BorderFormColor
			' Centers lblWebSiteUrl using the width the designer gave the form, before any
			' resizing happens.
			SetFixBugPanelPosition()

		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub
#End Region

#Region "Private Overridable"
	Public Overrides Sub Active()

	End Sub
#End Region

#Region "Private Delegate Sub SetSizeWindow()"
	Private Delegate Sub SetSizeWindowHandler()
	''' <summary>
	''' Runs on the UI thread; a call from another thread re-enters itself through Invoke.
	''' </summary>
	Private Sub SetSizeWindow()
		Try
			BuildIn = True

			If Me.InvokeRequired Then
				Me.Invoke(New SetSizeWindowHandler(AddressOf SetSizeWindow))
			Else
				' Example: with MaxWidth 1920 and MaxHeight 1080, the form becomes 1344 x 972. The
				' Double results are converted to Integer by VB rounding.
				Dim iWidth As Integer = (MainVar.MaxWidth * dblFixPercentWidth / 100)
				Dim iHeight As Integer = (MainVar.MaxHeight * dblFixPercentHight / 100)

				Me.MaximumSize = New Size(MainVar.MaxWidth, MainVar.MaxHeight)

				Me.Width = iWidth
				Me.Height = iHeight

				' Centers the form horizontally inside MaxWidth and pins it to MainVar.TopPos
				' vertically; for the example above, Left = (1920 - 1344) / 2 = 288.
				Me.Left = (MainVar.MaxWidth - Me.Width) / 2
				Me.Top = MainVar.TopPos
			End If
		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub
#End Region

	Private Sub InitialWebBrowser()
		Try
			' Creates the browser only once. Assigning the instance to oWebBrowser attaches the
			' Handles-based ClickOpenLinkNewWindow, ItemChanged, SendErrorMsg and
			' WebMessageReceived handlers below.
			If oWebBrowser Is Nothing Then
				With Me
					.oWebBrowser = New ucWebBrowserWebView2
					.oWebBrowser.Dock = DockStyle.Fill
					.oWebBrowser.ShowToolStrip = False
					.oWebBrowser.AllowZoom = False
					.oWebBrowser.AllowRightClick = False
					.oWebBrowser.AllowDevToolsEnabled = False
					.oWebBrowser.AreScriptErrorsSuspended = True
					' Developer tools are switched back on only when the user ID contains the
					' "98-" prefix (case-insensitive) or equals one specific lowercase ID.
					If InStr(MainConfig.UserID, "98-", CompareMethod.Text) > 0 OrElse MainConfig.UserID.ToLower = "88-user01" Then
						.oWebBrowser.AllowDevToolsEnabled = True
					End If
					' Docked Fill inside pnlControls, so the page follows every resize of that
					' panel.
					pnlControls.Controls.Add(.oWebBrowser)
				End With
			End If
		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub

#Region "Private Delegate Sub SetControlVisibled(ByVal oitem As Object, ByVal bRet As Boolean)"
	Private Delegate Sub SetControlVisibledHandler(ByVal oitem As Object, ByVal bRet As Boolean)
	''' <summary>
	''' Callable from any thread; the actual change is made by SetControlVisibledProcess on the UI
	''' thread.
	''' </summary>
	Private Sub SetControlVisibled(ByVal oitem As Object, ByVal bRet As Boolean)
		Try
			If Me.InvokeRequired Then
				Me.Invoke(New SetControlVisibledHandler(AddressOf SetControlVisibledProcess), oitem, bRet)
			Else
				SetControlVisibledProcess(oitem, bRet)
			End If
		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub

	''' <summary>
	''' Only the listed control types are handled; an object of any other type is silently ignored.
	''' </summary>
	Private Sub SetControlVisibledProcess(ByVal oitem As Object, ByVal bRet As Boolean)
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
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub
#End Region

#Region "Private Delegate Sub SetControlText(ByVal oitem As Object, ByVal strRet As String)"
	Private Delegate Sub SetControlTextHandler(ByVal oitem As Object, ByVal strRet As String)
	Private Sub SetControlText(ByVal oitem As Object, ByVal strRet As String)
		Try
			' Nothing is a no-op. A Nothing text becomes an empty string, and text is trimmed
			' before it is marshaled to the UI thread.
			If oitem Is Nothing Then Exit Sub
			If strRet Is Nothing Then strRet = ""
			strRet = strRet.Trim()

			If Me.InvokeRequired Then
				Me.Invoke(New SetControlTextHandler(AddressOf SetControlTextProcess), oitem, strRet)
			Else
				SetControlTextProcess(oitem, strRet)
			End If
		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub

	Private Sub SetControlTextProcess(ByVal oitem As Object, ByVal strRet As String)
		Try
			If TypeOf oitem Is Label Then
				CType(oitem, Label).Text = strRet
			ElseIf TypeOf oitem Is ToolStripStatusLabel Then
				CType(oitem, ToolStripStatusLabel).Text = strRet
			ElseIf TypeOf oitem Is Form Then
				CType(oitem, Form).Text = strRet
				' Refresh repaints the form immediately, so a title set from a browser event shows
				' without waiting for the next paint.
				CType(oitem, Form).Refresh()
			ElseIf TypeOf oitem Is ToolStripLabel Then
				CType(oitem, ToolStripLabel).Text = strRet
			ElseIf TypeOf oitem Is TabPage Then
				CType(oitem, TabPage).Text = strRet
			ElseIf TypeOf oitem Is Button Then
				CType(oitem, Button).Text = strRet
			ElseIf TypeOf oitem Is TextBox Then
				CType(oitem, TextBox).Text = strRet
			ElseIf TypeOf oitem Is ComboBox Then
				' Selecting by value only takes effect when an item equal to the string exists in
				' the list.
				CType(oitem, ComboBox).SelectedItem = strRet
			ElseIf TypeOf oitem Is DateTimePicker Then
				' Sets the value only for text that parses as a date. Formatting as yyyy-MM-dd
				' with oGlobalCulture and parsing back drops the time part, so "2024-03-05 14:30"
				' becomes midnight of that day.
				If strRet <> "" AndAlso IsDate(strRet) Then CType(oitem, DateTimePicker).Value = CDate(CDate(strRet).ToString("yyyy-MM-dd", oGlobalCulture))
			End If
		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub
#End Region

	Private Sub SetControlsProperties()
		Try
			' The width/height panel is hidden by default and shown only for the user IDs checked
			' below.
			SetControlVisibled(pnlWidthHeight, False)

			' Each test is a substring match on the trimmed, lowercased user ID, so longer IDs
			' that contain one of these values also qualify.
			If InStr(MainConfig.UserID.Trim.ToLower, "98-user.a", CompareMethod.Text) > 0 OrElse _
				InStr(MainConfig.UserID.Trim.ToLower, "98-user.b", CompareMethod.Text) > 0 OrElse _
					InStr(MainConfig.UserID.Trim.ToLower, "98-user.c", CompareMethod.Text) > 0 OrElse _
						InStr(MainConfig.UserID.Trim.ToLower, "98-user.d", CompareMethod.Text) > 0 OrElse _
							InStr(MainConfig.UserID.Trim.ToLower, "98-user.e", CompareMethod.Text) > 0 OrElse _
								InStr(MainConfig.UserID.Trim.ToLower, "88-user01", CompareMethod.Text) > 0 OrElse _
								 InStr(MainConfig.UserID.Trim.ToLower, "98-user.f", CompareMethod.Text) > 0 OrElse _
									InStr(MainConfig.UserID.Trim.ToLower, "98-user.g", CompareMethod.Text) > 0 Then
				SetControlVisibled(pnlWidthHeight, True)
				SetControlVisibled(lblWebSiteUrl, True)
			End If

		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub
	Private Sub frmBuyPackageF_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Try
			' During an application restart the hotkeys are left as they are.
			If bIsRestartApplication Then Exit Sub
			' Registers the spacebar and browser hotkeys again; frmBuyPackageF_Shown unregistered
			' them while this form is open.
			RegisSpacebar()
			RegisterHotKeyForWebBrowser()
		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub
	Private Sub frmRestartApplicationF_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Try
			ShowForm()
		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub

	''' <summary>
	''' Public, so it can be called again after Load. Later calls only resize, show and re-center
	''' the form, because the browser setup is guarded by bLoaded.
	''' </summary>
	Public Sub ShowForm()
		Try
			SetSizeWindow()
			DisplayThisForm()

			If Not bLoaded Then
				InitialWebBrowser()
				SetControlsProperties()
				' Navigation must follow InitialWebBrowser, because LoadWebBrowser calls
				' oWebBrowser.Navigate directly.
				LoadWebBrowser()
			End If
			Me.Show()
			SetFocus()
		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		Finally
			bLoaded = True
		End Try
	End Sub
#Region "Set Focus"
	''' <summary>
	''' Does not move keyboard focus. It starts a 1 ms System.Timers.Timer whose handler re-centers
	''' lblWebSiteUrl after Show has returned and the form has its final width.
	''' </summary>
	Private Sub SetFocus()
		Try
			Dim tmSetFocus As New System.Timers.Timer
			AddHandler tmSetFocus.Elapsed, New System.Timers.ElapsedEventHandler(AddressOf tmSetFocus_Elapsed)
			tmSetFocus.Interval = 1
			tmSetFocus.Start()
		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub
	Private Delegate Sub SetFocusHandler()
	Private Sub SetFocusProcess()
		Try
			If Me.InvokeRequired Then
				' The timer fires on a thread-pool thread, so this call is marshaled back to the
				' UI thread.
				Me.Invoke(New SetFocusHandler(AddressOf SetFocusProcess))
			Else
				SetFixBugPanelPosition()
			End If
		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub

	Private Delegate Sub SetFixBugPanelPositionHandler()
	Private Sub SetFixBugPanelPosition()
		Try
			If Me.InvokeRequired Then
				Me.Invoke(New SetFixBugPanelPositionHandler(AddressOf SetFixBugPanelPosition))
			Else
				' Example: form width 1344 and label width 400 give Left = 472. The label is
				' re-centered only when this is called, not on every resize.
				lblWebSiteUrl.Left = (Me.Width - lblWebSiteUrl.Width) / 2
			End If
		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub

	Private Sub tmSetFocus_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
		Try
			Dim tm As System.Timers.Timer = CType(sender, System.Timers.Timer)
			' Timers.Timer repeats by default (AutoReset), so it is stopped first to make the
			' callback run once.
			tm.Stop()
			sender = Nothing

			SetFocusProcess()

		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub
#End Region

	Private Delegate Sub DisplayThisFormHandler()
	Private Sub DisplayThisForm()
		Try
			If Me.InvokeRequired Then
				Me.Invoke(New DisplayThisFormHandler(AddressOf DisplayThisForm))
			Else
				Me.Visible = True
				Me.BringToFront()
			End If
		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub

	Private Sub LoadWebBrowser()
		Dim strUrl As String = ""
		Dim sb As New StringBuilder
		Try
			strUrl = strDefaultUrl
			' The result is the base address, then the parameter string from
			' InitialParamForWebobviNex, then a fixed via_form value. A new GUID as refreshToken
			' makes each load's address unique.
			strUrl = strUrl & InitialParamForWebobviNex(strUrl, False) & "&via_form=STP&refreshToken=" & Guid.NewGuid.ToString

			If strUrl <> "" Then

				sb.Clear()
				' Labels treat a single & as a mnemonic prefix, so each & is doubled to show the
				' address as written; lblWebSiteUrl_Click reverses this.
				sb.Append(strUrl.Replace("&", "&&"))
				SetControlText(lblWebSiteUrl, sb.ToString.Trim)
				oWebBrowser.Navigate(strUrl)
			End If
		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub

	Private Delegate Sub SetDisplayFormWidthHeightHandler()
	Private Sub SetDisplayFormWidthHeight()
		Try
			If Me.InvokeRequired Then
				Me.Invoke(New SetDisplayFormWidthHeightHandler(AddressOf SetDisplayFormWidthHeight))
			Else
				' Example: width 1344 on MaxWidth 1920 gives 70, shown as "Width : 1,344 (70%)".
				Dim dblPercentWidth As Double = (Me.Width * 100) / MainVar.MaxWidth
				Dim dblPercentHeight As Double = (Me.Height * 100) / MainVar.MaxHeight

				SetControlText(lblDisplayWidth, "Width : " & Me.Width.ToString("#,##0") & " (" & dblPercentWidth.ToString("###0") & "%)")
				SetControlText(lblDisplayHeight, "Height : " & Me.Height.ToString("#,##0") & " (" & dblPercentHeight.ToString("###0") & "%)")
			End If
		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub

	Private Sub frmBuyPackageF_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
		Try
			' Every resize, including the two made by ResizeForm, refreshes the size labels.
			SetDisplayFormWidthHeight()
		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub

	Private Sub frmBuyPackageF_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
		Try
			' Clears the shared activation flag each time this form is shown.
			bIsActivateSuccess = False
			' Temporary title until the browser's ItemChanged event replaces it with the page
			' title.
			Me.Text = " [" & MainConfig.UserID.Trim.ToLower & "] - " & "View Package"
			ResizeForm()
			' Paired with the registration calls in frmBuyPackageF_FormClosing.
			UnRegisSpacebar()
			UnRegisterHotKeyForWebBrowser()
		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub

	Private Delegate Sub ResizeForProcessHandler()
	Private Sub tmResize_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
		Try
			Dim tm As System.Timers.Timer = CType(sender, System.Timers.Timer)
			tm.Stop()
			sender = Nothing

			' Runs on a thread-pool thread, so the width is restored through Invoke.
			If Me.InvokeRequired Then
				Me.Invoke(New ResizeForProcessHandler(AddressOf ResizeFormProcess))
			Else
				ResizeFormProcess()
			End If

			' Re-centers the label once the width is back to the original value.
			SetFixBugPanelPosition()
		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub
	Private Sub ResizeFormProcess()
		Try
			' Writes the Double back to the Integer Width, undoing the one-pixel increase from
			' ResizeForm.
			Me.Width = dblOriginalWidth
			SetDisplayFormWidthHeight()
		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub
	Private Sub ResizeForm()
		Try
			If bHaveResized Then Exit Sub
			bHaveResized = True

			' The width is captured only the first time, so the restored width is always the width
			' the form had when it was first shown.
			If dblOriginalWidth = -1 Then dblOriginalWidth = Me.Width
			' Widens the form by one pixel, and the timer restores it after 50 ms. Each change
			' raises Resize, so the browser panel and size labels are laid out twice.
			Me.Width = dblOriginalWidth + 1
			Dim tmResize As New System.Timers.Timer
			tmResize.Interval = 50
			AddHandler tmResize.Elapsed, New System.Timers.ElapsedEventHandler(AddressOf tmResize_Elapsed)
			tmResize.Start()

		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub

	Private WithEvents tmResize As System.Timers.Timer = Nothing
	Private Sub oWebBrowser_ClickOpenLinkNewWindow(strUrl As String, IsActionNewWindow As Boolean, IsActionHideTopMenu As Boolean) Handles oWebBrowser.ClickOpenLinkNewWindow
		Try
			' DetectOpenLinkUrl receives the address and decides how to open it; the two flags are
			' not used here.
			DetectOpenLinkUrl(strUrl)
		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub

	Private Sub oWebBrowser_ItemChanged(url As String, title As String, uc As UserControl) Handles oWebBrowser.ItemChanged
		Try
			' Called from the browser's event, so text changes go through SetControlText; Form
			' titles are refreshed immediately there.
			SetControlText(Me, " [" & MainConfig.UserID.Trim.ToLower & "] - " & title.Trim)
			SetControlText(lblWebSiteUrl, url.Replace("&", "&&"))
		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub

	Private Sub lblWebSiteUrl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblWebSiteUrl.Click
		Try
			' Undoes the ampersand doubling so the clipboard holds the real address.
			Clipboard.SetText(CType(sender, Label).Text.Replace("&&", "&"))
			MsgBox("Copy url link is successfully.", MsgBoxStyle.Information, "Information")
		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub

	Private Sub oWebBrowser_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles oWebBrowser.SendErrorMsg
		Try
			' Navigation-starting and process-failure errors are logged only for user IDs
			' containing "98-"; every other browser error is always logged.
			If InStr(SubName, "_NavigationStarting", CompareMethod.Text) > 0 OrElse InStr(SubName, "_ProcessFailed", CompareMethod.Text) > 0 Then
				If InStr(MainConfig.UserID, "98-", CompareMethod.Text) > 0 Then
					AddErrorToLog("DebugLog (Only 98-xxx) : " & GetType(frmViewStockAnalysisPackageF).ToString & ", " & SubName & " : " & ErrorMsg)
				End If
			Else
				AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & SubName & " : " & ErrorMsg)
			End If
		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub

	Private Sub webview2_WebMessageReceived(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2WebMessageReceivedEventArgs) Handles oWebBrowser.WebMessageReceived
		Try
			' TryGetWebMessageAsString throws when the page posted a non-string message; the Catch
			' below logs that.
			Dim strMsg As String = e.TryGetWebMessageAsString()
			Dim model As TemplateDataItem = Nothing
			' JSON parsing is tried only when the text has both braces. Other strings leave model
			' as Nothing, and the key stays empty.
			If strMsg <> "" AndAlso
				InStr(strMsg, "}", CompareMethod.Text) > 0 AndAlso
					InStr(strMsg, "{", CompareMethod.Text) > 0 Then
				model = Newtonsoft.Json.JsonConvert.DeserializeObject(Of TemplateDataItem)(strMsg)
			End If
			Dim strKey As String = ""
			If Not model Is Nothing Then
				strKey = model.key
			End If
			If strKey Is Nothing Then strKey = ""
			strKey = strKey.Trim.ToLower
			' The key is compared trimmed and lowercased, so "UnlockSuccess" from the page matches
			' too.
			Select Case strKey.Trim.ToLower
				Case "unlocksuccess"
					mdlMain.frmMainAppRef.GetWebServiceRefreshStockAnalysis()
					' Setting DialogResult closes the form when it was opened with ShowDialog, and
					' lets the caller see OK.
					Me.DialogResult = Windows.Forms.DialogResult.OK
			End Select
		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub

	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
		Try
			' Does the same thing as an "unlocksuccess" message from the page: refreshes stock
			' analysis on the main form and returns OK.
			mdlMain.frmMainAppRef.GetWebServiceRefreshStockAnalysis()
			Me.DialogResult = Windows.Forms.DialogResult.OK
		Catch ex As Exception
			AddErrorToLog(GetType(frmViewStockAnalysisPackageF).ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub

End Class
