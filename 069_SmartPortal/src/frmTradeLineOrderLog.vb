' Hosts a news web control configured to show a trade-line order log, and connects it to the
' portal's shared configuration, colors, context menu and main application window. NewControl
' builds and configures wcNews1 from MainConfig and MainVar, and loads a per-type font color table
' from a permission string. Assigning Controller triggers LoadTemplate when authorized, and every
' template, color and flag method returns early until wcNews1 exists, so creation must come before
' them. UpdateColor writes colors to both the control and Controller, and RefreshProperties reads
' them back along with font and link settings. The Handles methods forward wcNews1 events (drag,
' double-click, open-with, RSS, URLs, loading state) to the main window and the portal.
Imports System.IO
Imports System.ComponentModel
Imports System.Data.SqlClient

Partial Public Class frmTradeLineOrderLog
    Inherits frmMainModule

    Dim StrSouceName As String = ""
    Dim strMarketName As String = ""
    ' != "" ถ้าลากหุ้นอยู่ค่าจะเป็น ชื่อหุ้น , = "" ถ้าไม่ได้ลากค่าจะเป็นค่าว่าง
    Public CurrentDragSymbol As String = ""
    Private doReset As Boolean
    Private ShowTitleBar As Boolean = False

    ''' <summary>
    ''' The member names are used as permission keys through ToString, not their numeric values, so
    ''' renaming a member changes the key that is looked up; only TEXT_NEWS_FONT_COLOR is read here.
    ''' </summary>
    Public Enum PermissionString
        TEXT_LIMIT_ROW_PER_PAGE
        SUPPORT_RSS
        STR_DEFAULT_RSS
        INTERVAL_LIST_RSS
        TEXT_NEWS_FONT_COLOR
    End Enum


    ''' <summary>
    ''' Builds a new wcNews1 and configures it in a fixed order: connection settings, then the host
    ''' control, then news options, then the menu and color lists, then the type-color table. Any
    ''' exception is logged and swallowed, so the control can be left partly configured.
    ''' </summary>
    Private Sub CreateNewsControl()

        Dim arrNewsType() As String
        Dim arr_sub() As String
        Dim strNewsTypeColor As String
        Dim I As Integer

        Try


            wcNews1 = New prjNews.wcNews()

            wcNews1.DisplayStockInsight = False
            wcNews1.IsSupportTradLineOrderLog = True
            wcNews1.Name = "wcNews1"


            wcNews1.KeyAuth = MainConfig.UserID
            wcNews1.SetIProxy = MainConfig.Myproxy
            wcNews1.SetMyHttpVersion = MainConfig.ProtocalVersion
            wcNews1.SetMyKeepAlive = MainConfig.KeepAlive
            wcNews1.SetMySoapVersion = MainConfig.SoapVersion
            wcNews1.SetMyTimeOut = MainConfig.TimeoutWS
            wcNews1.URL = MainConfig.WebService


            wcNews1.ScriptErrorsSuppressed = MainConfig.ScriptErrorsSuppressed
            wcNews1.WebBrowserHeader = strWebBrowserHeader
            wcNews1.ContextMenuStrip = ContextMenuStrip1
            wcNews1.Dock = DockStyle.Fill


            wcNews1.HighLightColor = MainColor.HighLight
            wcNews1.CustomerID = MainConfig.Customer_UserID
            wcNews1.XMLPath = MainConfig.LocalConfigPath
            ' Passes the form's own dictTradeLineStatus to the control, so both refer to that
            ' table rather than to separate ones.
            wcNews1.dictTradeLineStatus = dictTradeLineStatus


            wcNews1.CurrentDate = MainConfig.DateTimeServer

            ' The control is added to the form and recorded as RefControl before news options and
            ' sources are set on it.
            AddControl(wcNews1)
            RefControl = wcNews1

            wcNews1.NewsOptions = MainVar.NewsOption
            wcNews1.NewsSource = MainVar.UserNewsSource


            wcNews1.Combobox.AutoCompleteCustomSource = AutoCPCustomSourceNews
            wcNews1.ComboboxHL.AutoCompleteCustomSource = AutoCPCustomSourceNews


            ' AddContextMenu appends items on every call, so running CreateNewsControl twice on
            ' the same form would duplicate the Arrange, Link and Appearance entries.
            AddContextMenu()
            AddSetColorControls()


            ' Cleared first so a rebuilt control does not keep entries from an earlier permission
            ' string.
            wcNews1.dictNewsTypeColor.Clear()
            ' The decoded value is a list of "type;color" pairs split by "|". For example, " A;Red
            ' | | A;Blue|B;Green" gives A→Red and B→Green: blank segments are skipped, keys and
            ' values are trimmed, and the first value for a duplicate key wins.
            strNewsTypeColor = Decode(GetValuePermission(FeatureType.News, PermissionString.TEXT_NEWS_FONT_COLOR.ToString))
            If Not strNewsTypeColor = "" Then


                arrNewsType = Split(strNewsTypeColor, "|")

                For I = 0 To UBound(arrNewsType)
                    If Not arrNewsType(I).Trim = "" Then
                        ' A non-blank segment without ";" has no second element, so arr_sub(1)
                        ' throws, the outer Catch logs the error, and any segments after it are
                        ' not read.
                        arr_sub = Split(arrNewsType(I).Trim, ";")
                        If Not arr_sub(0).Trim = "" AndAlso Not wcNews1.dictNewsTypeColor.ContainsKey(arr_sub(0).Trim) Then
                            wcNews1.dictNewsTypeColor.Add(arr_sub(0).Trim, arr_sub(1).Trim)
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the control's date in step with the server time. If wcNews1 has not been created, the
    ''' null access is caught and logged.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()

        Try

            wcNews1.CurrentDate = MainConfig.DateTimeServer
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub NewControl()
        CreateNewsControl()
    End Sub

    ''' <summary>
    ''' Only authorized users get the two search text boxes registered in ControlTextBoxs, and each
    ''' call replaces the earlier list.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Authorize = True Then
                ControlTextBoxs = New List(Of TextBox)
                ControlTextBoxs.Add(wcNews1.Combobox)
                ControlTextBoxs.Add(wcNews1.ComboboxHL)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The setter loads the template only when authorized. If Controller is set before NewControl
    ''' runs, LoadTemplate returns early because wcNews1 is still Nothing.
    ''' </summary>
    Public Overrides Property Controller() As ModuleController
        Get

            Return MyBase.Controller
        End Get
        Set(ByVal Value As ModuleController)

            MyBase.Controller = Value
            If Authorize = True Then
                LoadTemplate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The account is set on the order-log forms before wcNews1.LoadControl runs, and this form's
    ''' log is passed on to the other order-log forms only after the load.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try

            If wcNews1 Is Nothing Then
                Return
            End If
            wcNews1.UserId = MainConfig.UserID
            wcNews1.MainWebUrl = MainConfig.MainWeb
            wcNews1.XMLPath = MainConfig.LocalConfigPath

            SetAccountToTradeLineOrderLogs(Me)
            wcNews1.LoadControl()
            LoadTradeLineOrderLogToAllOtherTradeLineOrderLog(Me)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Protected Overrides Sub UpdateTemplate()

        Try
            If wcNews1 Is Nothing Then
                Return
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try

    End Sub 'UpdateTemplate

    ''' <summary>
    ''' Pushes the shared MainColor values into the control, then stores background, font and
    ''' hot-news colors on Controller as HTML strings, which RefreshProperties turns back into
    ''' colors with FromHtml. MyBase.UpdateColor sits outside the Try, so it runs even when the
    ''' color step fails.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcNews1 Is Nothing Then
                Return

            End If
            With wcNews1

                .HotNewsColor = MainColor.HotNews
                .BgColor = MainColor.Bg
                .FontColor = MainColor.FontNews
                .FlashColor = MainColor.Flash
                .BgToolStripColor = MainColor.BgColorToolStrip
                .FontToolStripColor = MainColor.FontColorToolStrip
                .BgTextBoxColor = MainColor.BgColorTextBox
                .FontTextBoxColor = MainColor.FontColorTextBox

            End With
            ' Controller can still be Nothing when colors change before the form is bound to a
            ' controller.
            If Controller IsNot Nothing Then
                Controller.BgColor = ColorTranslator.ToHtml(MainColor.Bg)
                Controller.FontColor = ColorTranslator.ToHtml(MainColor.FontNews)
                Controller.HotnewsColor = ColorTranslator.ToHtml(MainColor.HotNews)

            End If


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
        MyBase.UpdateColor()
    End Sub

    ''' <summary>
    ''' Pulls colors, font and link flags from Controller into the control and menu. Controller is
    ''' read without a null check, so calling this before Controller is set ends in the logged
    ''' Catch.
    ''' </summary>
    Public Overrides Sub RefreshProperties()

        Dim TS As ToolStripItem
        Dim TSName As String

        Try


            If wcNews1 Is Nothing Then
                Return

            End If

            wcNews1.FlashColor = ColorTranslator.FromHtml(Controller.FlashColor)
            wcNews1.BgColor = ColorTranslator.FromHtml(Controller.BgColor)
            wcNews1.FontColor = ColorTranslator.FromHtml(Controller.FontColor)
            wcNews1.HotNewsColor = ColorTranslator.FromHtml(Controller.HotnewsColor)

            ' FIX_FONT marks that the font was already normalized. On the first refresh it is
            ' empty, so a stored 10-point "Microsoft Sans Serif" or "MS Sans Serif" (any case)
            ' becomes 12-point "Microsoft Sans Serif" on both control and Controller; an 11-point
            ' font is passed through unchanged.
            If Not Controller.GetParameter("FIX_FONT") = "" Then
                wcNews1.FontSize = Controller.FontSize
                wcNews1.FontName = Controller.FontName
            Else
                'Fix default font
                If (Controller.FontName = "Microsoft Sans Serif" OrElse (Controller.FontName.Trim.ToLower = "Ms Sans Serif".Trim.ToLower)) AndAlso Controller.FontSize = 10 Then
                    Controller.FontName = "Microsoft Sans Serif"
                    wcNews1.FontSize = 12
                    wcNews1.FontName = Controller.FontName
                    Controller.FontSize = 12
                Else
                    wcNews1.FontSize = Controller.FontSize
                    wcNews1.FontName = Controller.FontName
                End If
            End If
            ' Set on every refresh, so the 10-to-12 upgrade happens at most once per stored
            ' controller, and a user who later picks 10 points keeps it.
            Controller.SetParameter("FIX_FONT", "TRUE")

            ' The four link flags are copied to the base form's fields before the menu check marks
            ' are drawn from them.
            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4

            '1. Linking Parameter Color from Adjust Color To Menu
            For Each TS In LinkToolStripMenuItem.DropDownItems
                TSName = TS.Text
                ' Items are matched by their displayed text against the same resource strings
                ' AddContextMenu used to create them. Image 3 marks a link as on, and Nothing
                ' clears the mark.
                Select Case TSName
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink = True Then
                            TS.Image = ImageList1.Images(3)

                        Else
                            TS.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2


                        If FormLink2 = True Then
                            TS.Image = ImageList1.Images(3)

                        Else
                            TS.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3

                        If FormLink3 = True Then
                            TS.Image = ImageList1.Images(3)

                        Else
                            TS.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4

                        If FormLink4 = True Then
                            TS.Image = ImageList1.Images(3)

                        Else
                            TS.Image = Nothing
                        End If
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))

        End Try
    End Sub

    Public Overrides Sub UpdateFont()
        Try


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The shared option passes through ConvertFlagOption before it reaches the control; nothing
    ''' happens until the control exists.
    ''' </summary>
    Public Overrides Sub UpdateFlash()
        If wcNews1 IsNot Nothing Then
            wcNews1.Flash = ConvertFlagOption(MainGeneral.Flash)
        End If
    End Sub

    Public Overrides Sub UpdateAutoComplete()
        If wcNews1 IsNot Nothing Then
            wcNews1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
        End If
    End Sub

    Private Sub wcNews1_Activeted() Handles wcNews1.Activeted
        Active()
    End Sub

    ''' <summary>
    ''' The symbol is kept in CurrentDragSymbol before the main window starts its drag, so other
    ''' code can read what is being dragged.
    ''' </summary>
    Private Sub wcNews1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcNews1.Drag
        CurrentDragSymbol = Symbol
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    Private Sub wcNews1_Disableloading() Handles wcNews1.Disableloading
        If wcNews1 IsNot Nothing Then
            SetHideLoading()
        End If
    End Sub

    Private Sub wcNews1_EnableLoading() Handles wcNews1.EnableLoading
        If wcNews1 IsNot Nothing Then
            SetShowLoading()
        End If
    End Sub

    ''' <summary>
    ''' Only the item object is passed to the main window; strID is not used.
    ''' </summary>
    Private Sub wcWew1_ItemDoubleClickBCS(ByVal strID As String, ByVal oitem As Object) Handles wcNews1.ItemDoubleClickBCS

        Try


            frmMainAppRef.InitialDisplayTradeLineOrderLog(oitem)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try

    End Sub

    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)

        MyBase.ContextMenuStrip1_ItemClicked(sender, e)

    End Sub

    ''' <summary>
    ''' Runs UpdateTemplate once the control reports that a load has finished.
    ''' </summary>
    Private Sub wcNews1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcNews1.LoadComplete

        Try


            UpdateTemplate()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))

        End Try
    End Sub

    ''' <summary>
    ''' Appends Arrange, SendLink, Link, Clone and Appearance entries. The Link item texts must stay
    ''' equal to the strings RefreshProperties matches on, or their check images stop updating.
    ''' </summary>
    Protected Overrides Sub AddContextMenu()
        Try
            With ContextMenuStrip1

                RangeToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_BRING_TO_FRONT, ImageList1.Images(0), AddressOf ArrangeToolStriptMenuItem_Click)
                RangeToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_SEND_TO_BACK, ImageList1.Images(1), AddressOf ArrangeToolStriptMenuItem_Click)

                ' The item is named "SendLink" so other code can find it by name, not by its
                ' position in the menu.
                .Items.Add("SendLink", ImageList1.Images(5)).Name = "SendLink"

                .Items.Add("-")
                LinkToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_LINK_1, Nothing, AddressOf LinkToolStripMenuItem_Click)
                LinkToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_LINK_2, Nothing, AddressOf LinkToolStripMenuItem_Click)
                LinkToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_LINK_3, Nothing, AddressOf LinkToolStripMenuItem_Click)
                LinkToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_LINK_4, Nothing, AddressOf LinkToolStripMenuItem_Click)
                ' The Clone item's Name is set to its own display text.
                .Items.Add(My.Resources.resContextMenu.TEXT_MENU_CLONE).Name = My.Resources.resContextMenu.TEXT_MENU_CLONE
                AppearanceToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_FONT, Nothing, AddressOf AppearanceToolStripMenuItem_Click)
                AppearanceToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_FONT_COLOR, Nothing, AddressOf AppearanceToolStripMenuItem_Click)
                AppearanceToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_HOTNEWS_COLOR, Nothing, AddressOf AppearanceToolStripMenuItem_Click)
                AppearanceToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_BG_COLOR, Nothing, AddressOf AppearanceToolStripMenuItem_Click)
                CreateCommunity()
                CreateMenuHelpOnline()

            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Enables open-with menu items by market, using the trimmed upper-case symbol. A symbol in
    ''' neither dictionary disables all four. A symbol only in dicTFEXALL enables only Volume
    ''' Analysis. A symbol in dicSET enables all four. SetValue_OpenWith runs after the Try, so it
    ''' still runs if this step fails.
    ''' </summary>
    Private Sub wcNews1_OpenWith(ByVal Symbol As String) Handles wcNews1.OpenWith

        Try


            If dicSET.ContainsKey(Symbol.Trim.ToUpper) = False AndAlso dicTFEXALL.ContainsKey(Symbol.Trim.ToUpper) = False Then
                'false
                NetProfitToolStripMenuItem.Enabled = False
                DividendAnalysisToolStripMenuItem.Enabled = False
                FundamentalToolStripMenuItem.Enabled = False
                VolumeAnalysisToolStripMenuItem.Enabled = False
            ElseIf dicSET.ContainsKey(Symbol.Trim.ToUpper) = False Then
                'false
                NetProfitToolStripMenuItem.Enabled = False
                DividendAnalysisToolStripMenuItem.Enabled = False
                FundamentalToolStripMenuItem.Enabled = False
                VolumeAnalysisToolStripMenuItem.Enabled = True
            Else
                'true
                NetProfitToolStripMenuItem.Enabled = True
                DividendAnalysisToolStripMenuItem.Enabled = True
                FundamentalToolStripMenuItem.Enabled = True
                VolumeAnalysisToolStripMenuItem.Enabled = True

            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try


        SetValue_OpenWith(Symbol)
    End Sub

    Private Sub wcNews1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcNews1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub

    Public Overrides Sub Active()

        MyBase.Active()
    End Sub

    Private Sub News_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            Me.Invalidate()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcNews1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcNews1.StartGetWs
        Try


            ' The symbol is looked up as received, without the trim and upper-casing used in
            ' OpenWith. SET takes precedence over TFEX, and an unknown symbol falls back to the
            ' TypeSymbol sent by the control.
            If dicSET.ContainsKey(Symbol) Then
                StartGetWs(Symbol, "SET")

            ElseIf dicTFEXALL.ContainsKey(Symbol) Then
                StartGetWs(Symbol, "TFEX")
            Else
                StartGetWs(Symbol, TypeSymbol)
            End If

            ' The portal's IR link is updated for the symbol after the request is started,
            ' whichever market was chosen.
            My.Forms.mdiPortal.SetLinkIR(Symbol)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Ends a drag started from the list: it stops the drag timer, hides and clears the floating
    ''' symbol label, resets the timer interval to 200, and clears the main window's drag flag.
    ''' </summary>
    Private Sub wcNews1_MouseUpOnListView() Handles wcNews1.MouseUpOnListView
        Try
            My.Forms.mdiPortal.TimerDragDrop.Stop()
            My.Forms.mdiPortal.LabelSymbol.Text = ""
            My.Forms.mdiPortal.LabelSymbol.Visible = False
            My.Forms.mdiPortal.TimerDragDrop.Interval = 200
            frmMainAppRef.booDragDrop = False
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcNews1_RegisSpacebar() Handles wcNews1.RegisSpacebar
        RegisSpacebar()
    End Sub

    Private Sub wcNews1_UnRegisSpacebar() Handles wcNews1.UnRegisSpacebar
        UnRegisSpacebar()
    End Sub

    ''' <summary>
    ''' The RSS detail form is created once and then reused. The portal's WebBrowser1 document is
    ''' reset with OpenNew(True) before the new feed is opened and brought to the front.
    ''' </summary>
    Private Sub wcNews1_OpenRSS(ByVal RSSPATH As String) Handles wcNews1.OpenRSS
        Try
            If My.Forms.mdiPortal.frmRSS Is Nothing Then
                My.Forms.mdiPortal.frmRSS = New frmShowDetailRSS
            End If

            My.Forms.mdiPortal.WebBrowser1.Document.OpenNew(True)
            My.Forms.mdiPortal.frmRSS.OpenRSS(RSSPATH)
            My.Forms.mdiPortal.frmRSS.Show()
            My.Forms.mdiPortal.frmRSS.BringToFront()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try


    End Sub

    ''' <summary>
    ''' Saves the interval string under the resource-defined key on Controller, so it is stored with
    ''' this module's parameters.
    ''' </summary>
    Private Sub wcNews1_SaveIntervalRSS(ByVal Interval As String) Handles wcNews1.SaveIntervalRSS
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_RSS_INTERVAL, Interval)

    End Sub

    ''' <summary>
    ''' Url is lower-cased, but the search also ignores case, so any URL whose path contains
    ''' /StockInsight/File/ in any casing opens in the insight viewer. Every other URL goes to
    ''' DetectOpenLinkUrl.
    ''' </summary>
    Private Sub wcNews1_OpenNewWindowWithUrl(ByVal Url As String, ByVal UrlContext As String) Handles wcNews1.OpenNewWindowWithUrl
        If InStr(Url.ToLower, "/StockInsight/File/", CompareMethod.Text) > 0 Then
            My.Forms.mdiPortal.OpenNewsDetailInsight(Url)
        Else
            DetectOpenLinkUrl(Url)
        End If

    End Sub

    ''' <summary>
    ''' Only authorized users persist the setting. CStr turns the Boolean into "True" or "False" for
    ''' the stored parameter.
    ''' </summary>
    Private Sub wcNews1_DisplayStockInsightChange() Handles wcNews1.DisplayStockInsightChange
        If Authorize = True Then
            Controller.SetParameter("DisplayStockInsight", CStr(wcNews1.DisplayStockInsight))
        End If
    End Sub

End Class
