' More shared helpers that the program's files call through mdlFunctions and that no file
' declared: hot keys, order-book flags, URLs, dates, screen modes.

Partial Module mdlFunctions

#Region "Hot keys (user32; under Mono the calls fail and are only logged)"

    Private Declare Function RegisterHotKeyWin Lib "user32.dll" Alias "RegisterHotKey" (ByVal hWnd As IntPtr, ByVal id As Integer, ByVal fsModifier As Integer, ByVal vk As Integer) As Integer
    Private Declare Function UnregisterHotKeyWin Lib "user32.dll" Alias "UnregisterHotKey" (ByVal hWnd As IntPtr, ByVal id As Integer) As Integer

    ''' <summary>Space (200) and Esc (300) reach the active window's PressHotKey (OnspaceBar, OnEsc).</summary>
    Public Const HOTKEY_SPACEBAR As Integer = 200
    Public Const HOTKEY_ESC As Integer = 300

    ''' <summary>
    ''' The modifier and virtual key of a hot-key code as 042 names them: groups of 48 codes
    ''' (none, Alt, Ctrl, Alt+Ctrl, Alt+Shift, Shift+Ctrl from 0, 48, 96, 200, 248, 300), each
    ''' F1-F12, then 0-9, then A-Z.
    ''' </summary>
    Private Function GetHotKeyModifierAndKey(ByVal id As Integer, ByRef fsModifier As Integer, ByRef vk As Integer) As Boolean
        If id = HOTKEY_SPACEBAR Then fsModifier = 0 : vk = Keys.Space : Return True
        If id = HOTKEY_ESC Then fsModifier = 0 : vk = Keys.Escape : Return True
        Dim bases() As Integer = {300, 248, 200, 96, 48, 0}
        Dim modifiers() As Integer = {6, 5, 3, 2, 1, 0}
        For i As Integer = 0 To bases.Length - 1
            Dim offset As Integer = id - bases(i)
            If offset >= 1 AndAlso offset <= 48 Then
                fsModifier = modifiers(i)
                If offset <= 12 Then
                    vk = Keys.F1 + offset - 1
                ElseIf offset <= 22 Then
                    vk = Keys.D0 + offset - 13
                Else
                    vk = Keys.A + offset - 23
                End If
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>The codes the program registers: the templates' hot keys, Space and Esc.</summary>
    Public Function GetHotKeyCodes() As List(Of Integer)
        Dim codes As New List(Of Integer) From {HOTKEY_SPACEBAR, HOTKEY_ESC}
        If TemplateList IsNot Nothing AndAlso TemplateList.HotKeys IsNot Nothing Then
            For Each oHotKey As HotKey In TemplateList.HotKeys
                If oHotKey.cb > 0 AndAlso Not codes.Contains(oHotKey.cb) Then codes.Add(oHotKey.cb)
            Next
        End If
        Return codes
    End Function

    ''' <summary>Registers the hot-key codes on the window; WM_HOTKEY then reaches its WndProc.</summary>
    Public Sub RegisterHotKeyCodes(ByVal hWnd As IntPtr)
        Try
            Dim fsModifier, vk As Integer
            For Each id As Integer In GetHotKeyCodes()
                If GetHotKeyModifierAndKey(id, fsModifier, vk) Then RegisterHotKeyWin(hWnd, id, fsModifier, vk)
            Next
        Catch ex As Exception
            bHotKeyNotRegistered = True
            AddErrorToLog("RegisterHotKey : " & ex.Message)
        End Try
    End Sub

    ''' <summary>Set when the system has no RegisterHotKey (no user32): the portal's key handling then reaches PressHotKey.</summary>
    Public bHotKeyNotRegistered As Boolean = False

    ''' <summary>The registered hot-key code (or, given codes, the one of those) of a key with its modifiers (Alt, Ctrl, Shift); 0 when none.</summary>
    Public Function GetHotKeyCodeOfKeys(ByVal keyData As Keys, Optional ByVal codes As IEnumerable(Of Integer) = Nothing) As Integer
        Dim intModifier As Integer = If((keyData And Keys.Alt) = Keys.Alt, 1, 0) Or If((keyData And Keys.Control) = Keys.Control, 2, 0) Or If((keyData And Keys.Shift) = Keys.Shift, 4, 0)
        Dim fsModifier, vk As Integer
        For Each id As Integer In If(codes, GetHotKeyCodes())
            If GetHotKeyModifierAndKey(id, fsModifier, vk) AndAlso fsModifier = intModifier AndAlso vk = (keyData And Keys.KeyCode) Then Return id
        Next
        Return 0
    End Function

    ''' <summary>Releases the program's hot keys from the window (a top-level or hidden window gives them back).</summary>
    Public Sub UnregisterHotKey(ByVal hWnd As IntPtr)
        Try
            For Each id As Integer In GetHotKeyCodes()
                UnregisterHotKeyWin(hWnd, id)
            Next
        Catch ex As Exception
            AddErrorToLog("UnregisterHotKey : " & ex.Message)
        End Try
    End Sub

    ''' <summary>A web page has the keyboard: Space and Esc go to the page, not to the portal.</summary>
    Public Sub UnRegisterHotKeyForWebBrowser()
        Try
            UnregisterHotKeyWin(frmMainAppRef.Handle, HOTKEY_SPACEBAR)
            UnregisterHotKeyWin(frmMainAppRef.Handle, HOTKEY_ESC)
        Catch ex As Exception
            AddErrorToLog("UnRegisterHotKeyForWebBrowser : " & ex.Message)
        End Try
    End Sub

    Public Sub RegisterHotKeyForWebBrowser()
        RegisterHotKey(frmMainAppRef.Handle)
    End Sub

#End Region

#Region "Order book state (BidOffer windows)"

    ''' <summary>The order-book state (pre-open, ATO, ...) is shown when the BidOffer permission asks for it.</summary>
    Public Function GetFlagSupportOrderBookState() As Boolean
        Return Decode(GetValuePermission(FeatureType.ThreeBestBidOffer, "SUPPORT_ORDER_BOOK_STATE")).ToUpper = "Y"
    End Function

    Public Function GetFlagDisplayColumnOrderBookState() As Boolean
        Return Decode(GetValuePermission(FeatureType.ThreeBestBidOffer, "DISPLAY_COLUMN_ORDER_BOOK_STATE")).ToUpper = "Y"
    End Function

#End Region

    ''' <summary>A URL of the portal's site takes the scheme that the portal was started with (https when its site is https).</summary>
    Public Function ConvertUrlToHttps(ByVal strUrl As String) As String
        If strUrl Is Nothing Then Return ""
        If MainConfig.MainWeb IsNot Nothing AndAlso MainConfig.MainWeb.StartsWith("https://", StringComparison.OrdinalIgnoreCase) AndAlso strUrl.StartsWith("http://", StringComparison.OrdinalIgnoreCase) Then
            Return "https://" & strUrl.Substring(7)
        End If
        Return strUrl
    End Function

    ''' <summary>The server's date and time (MainConfig.DateTimeServer) in the given format; the local clock when it is not set.</summary>
    Public Function FormatDateForDateTimeServer(ByVal strDateTimeServer As String, ByVal strFormat As String) As String
        Dim dt As DateTime
        If Not DateTime.TryParse(strDateTimeServer, dt) Then dt = Now
        Return dt.ToString(strFormat)
    End Function

    ''' <summary>Stock Analysis is licensed through field 7 of the 0025 reply.</summary>
    Public Function CheckPermissionStockAnalysis() As Boolean
        Return bStockAnalysisPermission
    End Function

    ''' <summary>A check box's state as the "Y"/"N" the web service takes.</summary>
    Public Function ConvertFlagOption2(ByVal bFlag As Boolean) As String
        Return If(bFlag, "Y", "N")
    End Function

    ''' <summary>
    ''' The template name of a template button or tab: "2 : [F5]-Name" and "[F5]-Name" give
    ''' "Name".
    ''' </summary>
    Public Function GetSplitTemplateName(ByVal strText As String) As String
        If strText Is Nothing Then Return ""
        Dim intPos As Integer = strText.IndexOf(" : ")
        If intPos >= 0 Then strText = strText.Substring(intPos + 3)
        If strText.StartsWith("[") AndAlso strText.Contains("]-") Then strText = strText.Substring(strText.IndexOf("]-") + 2)
        Return strText.Trim
    End Function

    ''' <summary>The screen width class that chooses default bars and font sizes.</summary>
    Friend Function IsResolution() As EnumResolution
        Dim intWidth As Integer = Screen.PrimaryScreen.Bounds.Width
        If intWidth <= 800 Then Return EnumResolution.Mode0
        If intWidth <= 1024 Then Return EnumResolution.Mode1
        If intWidth <= 1280 Then Return EnumResolution.Mode2
        If intWidth <= 1600 Then Return EnumResolution.Mode3
        Return EnumResolution.Mode4
    End Function

    ''' <summary>The default font size: smaller on small screens.</summary>
    Public Function CalculateFontSize() As Short
        Return If(IsResolution() <= EnumResolution.Mode1, 9S, 11S)
    End Function

    ''' <summary>A module uses the advanced (superior) mode of its feature: counted in the hit statistics.</summary>
    Public Sub UpdateSuperiorFeature(ByVal FeatureTypeId As FeatureType)
        SendTrueHitsStat(GetWindowCaption(FeatureTypeId) & " Superior")
    End Sub

    ''' <summary>
    ''' A window that a template or a clone creates takes part in symbol linking only as its saved
    ''' link says (the form's link flag follows its controller's).
    ''' </summary>
    Public Sub DisableLinkProcess(ByVal oController As ModuleController, ByVal intIndex As Integer)
        If oController Is Nothing OrElse oController.Form Is Nothing Then Exit Sub
        oController.Form.FormLink = oController.Link1
    End Sub

    ''' <summary>
    ''' Any other window or quick-bar button used: the standard-template store, when shown, goes
    ''' away ("Template" is the store's own button).
    ''' </summary>
    Public Sub CheckVisibleStandardTemplate(ByVal strCaption As String, ByRef hWnd As IntPtr)
        If frmStandardTemplate Is Nothing OrElse strCaption = "Template" Then Exit Sub
        If frmStandardTemplate.Visible Then frmStandardTemplate.HideForm()
    End Sub

    ''' <summary>A profile or favourite file (path under the user's server folder) is deleted on the server too (Cmd 0035).</summary>
    Public Sub DeleteTemplateFormServer(ByVal strServerPath As String)
        frmMainAppRef.DeleteTemplateServer(strServerPath)
    End Sub

End Module
