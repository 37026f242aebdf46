' Builds a news-list control, configures it from decoded permission parameters, server settings
' and saved display preferences, and relays the control's events to the main window. NewControl
' calls CreateNewsControl, which fills the control and then calls AddContextMenu before attaching
' ContextMenuStrip1. The menu items are named after their own text, which lets
' SetDisplayContextMenu find them by key and ContextMenuStrip1_ItemClicked match them by text.
' Font and color choices made through the menu are written back to MainGeneral in the same form
' that CreateNewsControl reads on the next build.
Imports TorneRel.Libraries.WebService

Partial Public Class NewsBar
    Inherits SmartPortal.frmMainModule

    Private StrSouceName As String
    Private strMarketName As String
    ''' <summary>
    ''' Holds the symbol from the most recent Drag event from the news control; it keeps that value
    ''' after the drag ends.
    ''' </summary>
    Public CurrentDragSymbol As String
    Private ToolButtonReset As ButtonItem
    Private LabelButtonDate As ButtonItem

    ''' <summary>
    ''' Creates a new control on each call and configures it before attaching the context menu. Any
    ''' exception stops the remaining steps and is logged with the declaring type, the method, the
    ''' message and the line number.
    ''' </summary>
    Public Sub CreateNewsControl()
        Try
            With Me
                ' Passed to NewsNumber further down.
                Dim LimitRow As Integer = 10
                wcNewBareFin = New TorneRel.Windows.Forms.NewsBar.wcNewsBar
                ' Start, end and current date all take the same server time, so the first range
                ' covers a single moment.
                wcNewBareFin.StartDate = MainConfig.DateTimeServer
                wcNewBareFin.EndDate = MainConfig.DateTimeServer
                wcNewBareFin.CurrentDate = MainConfig.DateTimeServer
                ' Without a News permission, both category lists and the column-path table are
                ' left untouched.
                If dictPermission.ContainsKey(FeatureType.News) Then
                    For Each objParam As clsParameters In dictPermission(FeatureType.News).ParamList
                        ' Only the first EXCEPT_CATEGORY entry with a non-empty value is used. For
                        ' example, a decoded value "A;B" adds "A" and "B".
                        If objParam.Name = "EXCEPT_CATEGORY" AndAlso objParam.Value <> "" Then
                            wcNewBareFin.ExceptCatgory.AddRange(Decode(objParam.Value).Split(";"c))
                            Exit For
                        End If
                    Next
                    For Each objParam As clsParameters In dictPermission(FeatureType.News).ParamList
                        ' Same rule as above for the second category list: the first non-empty
                        ' TEXT_NOT_ALLOW_CATEGORY entry wins.
                        If objParam.Name = "TEXT_NOT_ALLOW_CATEGORY" AndAlso objParam.Value <> "" Then
                            wcNewBareFin.CanNotReadCategoryNews.AddRange(Decode(objParam.Value).Split(";"c))
                            Exit For
                        End If
                    Next
                End If
                '######################### Set Control #########################
                wcNewBareFin.Name = "wcNewsBareFin"
                wcNewBareFin.KeyAuth = MainConfig.UserID
                wcNewBareFin.URL = MainConfig.WebService
                wcNewBareFin.SetMyKeepAlive = MainConfig.KeepAlive
                wcNewBareFin.SetMySoapVersion = MainConfig.SoapVersion
                wcNewBareFin.SetMyTimeOut = MainConfig.TimeoutWS
                wcNewBareFin.SetMyHttpVersion = MainConfig.ProtocalVersion
                wcNewBareFin.SetIProxy = MainConfig.Myproxy
                ' Cleared before filling, so the only entries left are those from the current
                ' permission value.
                wcNewBareFin.dictNewsTypeColor.Clear()
                Dim strTextNewsFontColor As String
                Dim strTextNewsFontColors As String()
                Dim i As Integer
                ' The decoded value has the form "type;color|type;color". For example,
                ' "H;#FF0000|N;#000000" maps H and N to their colors. Each non-blank entry needs a
                ' ';', because index 1 is read without a length check; an entry without one throws
                ' and ends setup in the Catch.
                strTextNewsFontColor = Decode(GetValuePermission(FeatureType.News, "TEXT_NEWS_FONT_COLOR"))
                If strTextNewsFontColor <> "" Then
                    strTextNewsFontColors = Split(strTextNewsFontColor, "|", -1, CompareMethod.Text)
                    For i = 0 To UBound(strTextNewsFontColors)
                        If strTextNewsFontColors(i).Trim <> "" Then
                            Dim strTextNewsFontColorSplit() As String = Split(strTextNewsFontColors(i).Trim, ";")
                            If strTextNewsFontColorSplit(0).Trim <> "" Then
                                ' When a type appears more than once, the first entry is kept.
                                If Not wcNewBareFin.dictNewsTypeColor.ContainsKey(strTextNewsFontColorSplit(0).Trim) Then
                                    wcNewBareFin.dictNewsTypeColor.Add(strTextNewsFontColorSplit(0).Trim, strTextNewsFontColorSplit(1).Trim)
                                End If
                            End If
                        End If
                    Next
                End If
                ' The flag is true whenever the SupportTfexOnly permission key exists, whatever
                ' its parameters are.
                wcNewBareFin.SupportTfexOnly = False
                If dictPermission.ContainsKey(FeatureType.SupportTfexOnly) Then
                    wcNewBareFin.SupportTfexOnly = True
                End If
                If dictPermission.ContainsKey(FeatureType.News) Then
                    Dim strColumnDefault() As String = Nothing
                    Dim strDisplayText As String = ""
                    Dim strTextID As String() = Nothing
                    Dim strNewsefinColumnTypeId As String = ""
                    Dim strNewsefinColumnFile As String = ""
                    Dim strNewsefinColumnFileDefault As String = ""
                    Dim strNewsefinColumnTypeName As String = ""
                    Dim strTypeCharFile As String = ""
                    Dim intLoop As Integer
                    ' Entries are separated by '|' and each has the form
                    ' "typeId;file;default;name". Blank entries are skipped.
                    strDisplayText = Decode(GetValuePermission(FeatureType.News, "TEXT_EFIN_COLUMN_TYPE_PATH"))
                    strColumnDefault = Split(strDisplayText, "|", -1, CompareMethod.Text)
                    If strColumnDefault IsNot Nothing AndAlso strColumnDefault.Length > 0 Then
                        For intLoop = 0 To UBound(strColumnDefault)
                            ' Reset on every pass so that a short entry does not inherit fields
                            ' from the previous one.
                            strNewsefinColumnTypeId = ""
                            strNewsefinColumnFile = ""
                            strNewsefinColumnFileDefault = ""
                            strNewsefinColumnTypeName = ""
                            If strColumnDefault(intLoop).Trim() <> "" Then
                                strTextID = Split(strColumnDefault(intLoop).Trim(), ";", -1, CompareMethod.Text)
                                strNewsefinColumnTypeId = strTextID(0).Trim()
                                ' An entry holding only an id stores an empty string as its value.
                                If strTextID.Length >= 2 Then
                                    strNewsefinColumnFile = strTextID(1).Trim()
                                    If strTextID.Length >= 3 Then
                                        strNewsefinColumnFileDefault = strTextID(2).Trim()
                                    End If
                                    If strTextID.Length >= 4 Then
                                        strNewsefinColumnTypeName = strTextID(3).Trim()
                                    End If
                                    strTypeCharFile = If(strNewsefinColumnFile.Length > 0, strNewsefinColumnFile.Substring(0, 1).Trim(), "")
                                    If strTypeCharFile = "/" OrElse strTypeCharFile = "\" Then
                                        ' Only one leading separator is removed, so "//x" becomes
                                        ' "/x".
                                        strNewsefinColumnFile = strNewsefinColumnFile.Substring(1, strNewsefinColumnFile.Length - 1)
                                    End If
                                    ' All three fields are always joined. For example,
                                    ' "5;/news/a.htm;b.htm;Title" stores "news/a.htm;b.htm;Title"
                                    ' under key "5", and "5;a.htm" stores "a.htm;;".
                                    strNewsefinColumnFile = strNewsefinColumnFile & ";" & strNewsefinColumnFileDefault & ";" & strNewsefinColumnTypeName
                                End If
                                ' The first occurrence of an id wins. This method never clears the
                                ' dictionary, so ids added by an earlier call remain and are not
                                ' replaced.
                                If Not dictNewseFinColumnTypePath.ContainsKey(strNewsefinColumnTypeId) Then
                                    dictNewseFinColumnTypePath.Add(strNewsefinColumnTypeId, strNewsefinColumnFile)
                                End If
                            End If
                        Next
                    End If
                End If
                wcNewBareFin.NewsNumber = LimitRow
                wcNewBareFin.NewsSource = MainVar.UserNewsSource
                wcNewBareFin.NewsOptions = MainVar.NewsOption
                wcNewBareFin.FlashColor = MainColor.Flash
                wcNewBareFin.Dock = DockStyle.Fill
                ' Colors are stored as HTML strings, the same form that
                ' ContextMenuStrip1_ItemClicked writes back.
                wcNewBareFin.HotNewsColor = ColorTranslator.FromHtml(MainGeneral.HotNewsColorNewsBareFin)
                wcNewBareFin.BgColor = ColorTranslator.FromHtml(MainGeneral.BgColorNewsBareFin)
                wcNewBareFin.FontColor = ColorTranslator.FromHtml(MainGeneral.FontNewsColoreFin)
                wcNewBareFin.FontName = MainGeneral.FontNameNewsBarefin
                wcNewBareFin.FontSize = MainGeneral.FontSizeNewsBareFin
                RefControl = wcNewBareFin
                ' Must run before SetDisplayContextMenu or ItemClicked can work, because it
                ' creates the named items they look up.
                AddContextMenu()
                wcNewBareFin.ContextMenuStrip = ContextMenuStrip1
                wcNewBareFin.testEnter(1234)
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub BackGroundProcess()
        Try
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Each call builds a new news control through CreateNewsControl.
    ''' </summary>
    Public Overrides Sub NewControl()
        CreateNewsControl()
    End Sub

    Private Sub AddSetColorControls()
    End Sub

    ''' <summary>
    ''' Setting the controller stores it in the base class and then calls LoadTemplate, but only
    ''' when Authorize is true.
    ''' </summary>
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            If Me.Authorize Then
                Me.LoadTemplate()
            End If
        End Set
    End Property

    Public Overrides Sub LoadTemplate()
    End Sub

    Protected Overrides Sub UpdateTemplate()
        Try
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub UpdateColor()
    End Sub

    Public Overrides Sub RefreshProperties()
    End Sub

    Public Overrides Sub UpdateFlash()
    End Sub

    Public Overrides Sub UpdateAutoComplete()
    End Sub

    ''' <summary>
    ''' Records the dragged symbol before forwarding it, with its color, to the main application.
    ''' </summary>
    Private Sub wcNews1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcNewBareFin.Drag
        Try
            CurrentDragSymbol = Symbol
            frmMainAppRef.Drag(Symbol, Color)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the four items by Name through the key indexer. If AddContextMenu has not run, the
    ''' lookup returns Nothing and the exception is discarded without logging.
    ''' </summary>
    Public Sub SetDisplayContextMenu(ByVal IsNewBars As Boolean)
        Try
            With ContextMenuStrip1
                .Items(My.Resources.resContextMenu.TEXT_MENU_FONT).Visible = IsNewBars
                .Items(My.Resources.resContextMenu.TEXT_MENU_FONT_COLOR).Visible = IsNewBars
                .Items(My.Resources.resContextMenu.TEXT_HOTNEWS_COLOR).Visible = IsNewBars
                .Items(My.Resources.resContextMenu.TEXT_MENU_BG_COLOR).Visible = IsNewBars
            End With

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each string argument is trimmed before being passed on. The second and third arguments are
    ''' fixed values rather than event data.
    ''' </summary>
    Private Sub wcNews1_ItemDoubleClick(ByVal NewsID As String, bCanReadNews As Boolean, strTempSymbol As String, strTempNewsefinColumnId As String, strTempNewsefinColumnTypeId As String, strTempNewsefinColumnFile As String) Handles wcNewBareFin.ItemDoubleClick
        Try
            mdiPortal.OpenNewsDetail(NewsID, "EFT", "", bCanReadNews, strTempSymbol.Trim, strTempNewsefinColumnId.Trim, strTempNewsefinColumnTypeId.Trim, strTempNewsefinColumnFile.Trim)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcNews1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcNewBareFin.LoadComplete

    End Sub

    ''' <summary>
    ''' Items.Add returns the new item, and its Name is set to its text. That lets
    ''' SetDisplayContextMenu index by name and ItemClicked compare by text. Calling this twice adds
    ''' duplicate items.
    ''' </summary>
    Protected Overrides Sub AddContextMenu()
        Try
            With ContextMenuStrip1
                .Items.Add(My.Resources.resContextMenu.TEXT_MENU_FONT).Name = My.Resources.resContextMenu.TEXT_MENU_FONT
                .Items.Add(My.Resources.resContextMenu.TEXT_MENU_FONT_COLOR).Name = My.Resources.resContextMenu.TEXT_MENU_FONT_COLOR
                .Items.Add(My.Resources.resContextMenu.TEXT_HOTNEWS_COLOR).Name = My.Resources.resContextMenu.TEXT_HOTNEWS_COLOR
                .Items.Add(My.Resources.resContextMenu.TEXT_MENU_BG_COLOR).Name = My.Resources.resContextMenu.TEXT_MENU_BG_COLOR
            End With

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Ends a drag: stops the timer, hides and clears the symbol label, resets the timer interval
    ''' to 200 ms and clears the drag flag.
    ''' </summary>
    Private Sub wcNewBareFin_MouseUpOnListView() Handles wcNewBareFin.MouseUpOnListView
        Try
            mdiPortal.TimerDragDrop.Stop()
            mdiPortal.LabelSymbol.Text = ""
            mdiPortal.LabelSymbol.Visible = False
            mdiPortal.TimerDragDrop.Interval = 200
            frmMainAppRef.booDragDrop = False
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Symbols are matched after trimming and upper-casing. A symbol in neither dictionary disables
    ''' all four items. One in dicTFEXALL but not dicSET enables only VolumeAnalysis. One in dicSET
    ''' enables all four.
    ''' </summary>
    Private Sub wcNews1_OpenWith(ByVal Symbol As String) Handles wcNewBareFin.OpenWith
        Try
            If Not dicSET.ContainsKey(Symbol.Trim.ToUpper) AndAlso Not dicTFEXALL.ContainsKey(Symbol.Trim.ToUpper) Then
                NetProfitToolStripMenuItem.Enabled = False
                DividendAnalysisToolStripMenuItem.Enabled = False
                FundamentalToolStripMenuItem.Enabled = False
                VolumeAnalysisToolStripMenuItem.Enabled = False
            ElseIf Not dicSET.ContainsKey(Symbol.Trim.ToUpper) Then
                NetProfitToolStripMenuItem.Enabled = False
                DividendAnalysisToolStripMenuItem.Enabled = False
                FundamentalToolStripMenuItem.Enabled = False
                VolumeAnalysisToolStripMenuItem.Enabled = True
            Else
                NetProfitToolStripMenuItem.Enabled = True
                DividendAnalysisToolStripMenuItem.Enabled = True
                FundamentalToolStripMenuItem.Enabled = True
                VolumeAnalysisToolStripMenuItem.Enabled = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        ' Placed outside the Try, so the font and color items are shown and the symbol is passed
        ' to the base even when the enabling step failed.
        Me.SetDisplayContextMenu(True)
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    ''' <summary>
    ''' Passes the control's error straight on to the inherited SendErrorMsg.
    ''' </summary>
    Private Sub wcNews1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcNewBareFin.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub

    Public Overrides Sub Active()
    End Sub

    ''' <summary>
    ''' Menu choices are matched by item text. Each accepted dialog updates the control and also
    ''' saves the value to MainGeneral, so the next CreateNewsControl starts from it.
    ''' </summary>
    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        Try
            Select Case e.ClickedItem.Text
                Case My.Resources.resContextMenu.TEXT_MENU_FONT
                    frmSetFontDialog.Form = wcNewBareFin
                    frmSetFontDialog.isGraph = False
                    ' A temporary Font converts the stored name and size. CInt rounds the size to
                    ' an integer with banker's rounding, so 9.5 becomes 10 and 8.5 becomes 8. The
                    ' font is disposed right after it is read.
                    Dim Tempfont As New Font(wcNewBareFin.FontName, wcNewBareFin.FontSize)
                    frmSetFontDialog.FontName = Tempfont.Name
                    frmSetFontDialog.FontSize = CInt(Tempfont.Size)
                    Tempfont.Dispose()
                    If frmSetFontDialog.ShowDialog = DialogResult.OK Then
                        wcNewBareFin.FontName = frmSetFontDialog.FontName
                        wcNewBareFin.FontSize = frmSetFontDialog.FontSize
                        MainGeneral.FontNameNewsBarefin = frmSetFontDialog.FontName
                        MainGeneral.FontSizeNewsBareFin = frmSetFontDialog.FontSize
                    End If
                Case My.Resources.resContextMenu.TEXT_MENU_BG_COLOR
                    'Main Color
                    Dim MainColorDialog As New ColorDialog
                    ' Each dialog opens on the current color. Cancel changes nothing.
                    MainColorDialog.Color = wcNewBareFin.BgColor
                    If MainColorDialog.ShowDialog = DialogResult.OK Then
                        wcNewBareFin.BgColor = MainColorDialog.Color
                        ' Saved through ColorTranslator.ToHtml. For example, RGB(30,144,255)
                        ' becomes "#1E90FF", which FromHtml reads back in CreateNewsControl.
                        MainGeneral.BgColorNewsBareFin = ColorTranslator.ToHtml(MainColorDialog.Color)
                    End If
                    MainColorDialog = Nothing
                Case My.Resources.resContextMenu.TEXT_MENU_FONT_COLOR
                    Dim FontColorDialog As New ColorDialog
                    FontColorDialog.Color = wcNewBareFin.FontColor
                    If FontColorDialog.ShowDialog = DialogResult.OK Then
                        wcNewBareFin.FontColor = FontColorDialog.Color
                        MainGeneral.FontNewsColoreFin = ColorTranslator.ToHtml(FontColorDialog.Color)
                    End If
                    FontColorDialog = Nothing
                ' Same flow as the font-color case, applied to the hot-news color.
                Case My.Resources.resContextMenu.TEXT_HOTNEWS_COLOR
                    Dim FontColorDialog As New ColorDialog
                    FontColorDialog.Color = wcNewBareFin.HotNewsColor
                    If FontColorDialog.ShowDialog = DialogResult.OK Then
                        wcNewBareFin.HotNewsColor = FontColorDialog.Color
                        MainGeneral.HotNewsColorNewsBareFin = ColorTranslator.ToHtml(FontColorDialog.Color)
                    End If
                    FontColorDialog = Nothing
            End Select
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


End Class
