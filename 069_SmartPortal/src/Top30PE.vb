' Hosts a grid control inside a portal module window and connects it to the application's
' connection settings, colour palette, feature permissions and saved module parameters. NewControl
' builds and docks the control. Assigning Controller runs LoadTemplate when Authorize is set;
' LoadTemplate applies permission parameters, restores or seeds the saved selections, fills the
' sector and industry lists and only then calls LoadControl. The handlers at the end route the
' control's events back to this window and to the portal (loading indicator, symbol linking, drag,
' tooltips, errors) and write changed selections back into the controller. Most methods skip their
' work while the control is still Nothing, and catch blocks log the type, method, message and line
' instead of rethrowing.
Imports System.Reflection

Public Class Top30PE
    Inherits frmMainModule

    ''' <summary>
    ''' InitialParameter compares these member names, as text from ToString, with the permission
    ''' parameter names, so renaming a member changes which permission parameter it matches.
    ''' </summary>
    Public Enum ParameterString
        DISPLAY_ADVANCE_MODE
        DEFAULT_AVGVAL5
        MAX_AVGVAL5
    End Enum

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below bind to it; it stays Nothing until
    ''' NewControl runs, which is why several methods check it first.
    ''' </summary>
    Friend WithEvents wcTop30PE1 As TorneRel.Windows.Forms.Top30PE.wcTop30PE
    
    ''' <summary>
    ''' Copies the user key, proxy, HTTP, SOAP, keep-alive, timeout and URL settings from MainConfig
    ''' onto a new control, docks it, and registers it with the base window as both a child and
    ''' RefControl.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                .wcTop30PE1 = New TorneRel.Windows.Forms.Top30PE.wcTop30PE
                .wcTop30PE1.Name = "wcTop30PE1"
                .wcTop30PE1.KeyAuth = MainConfig.UserID
                .wcTop30PE1.SetIProxy = MainConfig.Myproxy
                .wcTop30PE1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcTop30PE1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcTop30PE1.SetMySoapVersion = MainConfig.SoapVersion
                .wcTop30PE1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcTop30PE1.Url = MainConfig.WebService
                .wcTop30PE1.ContextMenuStrip = ContextMenuStrip1
                .wcTop30PE1.Dock = DockStyle.Fill
                .AddControl(.wcTop30PE1)
                ' RefControl gives the base window a reference to the hosted control.
                .RefControl = .wcTop30PE1
                MyBase.AddContextMenu()
                .AllowDrop = False
            End With
        Catch ex As Exception
            ' The log entry is built as "declaring type, method signature : message, line number".
            AddErrorToLog((MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex)))
        End Try
    End Sub


    ''' <summary>
    ''' XmlIgnore keeps the controller out of XML serialization of this module.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            ' The base value is stored first so that LoadTemplate, triggered next, reads its
            ' parameters from the new controller.
            MyBase.Controller = value
            If Authorize Then LoadTemplate()
        End Set
    End Property

#Region "Event Owner"

#Region "SetParameter"
    ''' <summary>
    ''' Joins every sector as "name;id" with "|" between entries; for example, sectors A (id 1) and
    ''' B (id 2) give "A;1|B;2|", and the trailing pipe is then cut to "A;1|B;2". When dicSector is
    ''' Nothing or empty the string stays empty and ListOfSector keeps its previous value.
    ''' </summary>
    Private Sub SetSector()
        Dim strSector As String = ""
        Try
            If Authorize AndAlso Not (wcTop30PE1 Is Nothing) Then
                If Not dicSector Is Nothing Then
                    Dim sec As clsSector
                    For Each sec In dicSector.Values
                        strSector &= sec.Name & ";" & sec.Id & "|"
                    Next
                End If
                If strSector <> "" Then
                    strSector = strSector.Substring(0, strSector.Length - 1)
                    wcTop30PE1.ListOfSector = strSector
                End If
            End If
        Catch ex As Exception
            AddErrorToLog((MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex)))
        End Try
    End Sub
    ''' <summary>
    ''' Same format as SetSector, built from dicIndustry and sent to ListOfIndustry; an empty or
    ''' missing dictionary leaves the control's list unchanged.
    ''' </summary>
    Private Sub SetIndustry()
        Dim strIndutry As String = ""
        Try
            If Authorize AndAlso Not (wcTop30PE1 Is Nothing) Then
                If Not dicIndustry Is Nothing Then
                    Dim sec As clsIndustry
                    For Each sec In dicIndustry.Values
                        strIndutry &= sec.Name & ";" & sec.Id & "|"
                    Next
                End If
                If strIndutry <> "" Then
                    strIndutry = strIndutry.Substring(0, strIndutry.Length - 1)
                    wcTop30PE1.ListOfIndustry = strIndutry
                End If
            End If
        Catch ex As Exception
            AddErrorToLog((MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex)))
        End Try
    End Sub
    ''' <summary>
    ''' Applies the per-module settings from the controller (volume, flash, background and grid
    ''' colour, font, the four link flags) and marks each enabled link menu item with image 3.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcTop30PE1 Is Nothing Then Exit Sub

            UpdateDisplayVolume()
            UpdateFlash()

            ' FromHtml parses the controller's colour strings; if a string cannot be parsed it
            ' throws, and the catch skips every remaining step, including the link menu images.
            wcTop30PE1.BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
            wcTop30PE1.GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)

            wcTop30PE1.FontSize = Controller.FontSize
            wcTop30PE1.FontName = Controller.FontName

            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4

            ' Menu items are matched by their displayed text, so an item is only updated when its
            ' text equals the resource string exactly.
            For Each tsi As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case tsi.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink Then
                            tsi.Image = Me.ImageList1.Images(3)
                        Else
                            tsi.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 Then
                            tsi.Image = Me.ImageList1.Images(3)
                        Else
                            tsi.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 Then
                            tsi.Image = Me.ImageList1.Images(3)
                        Else
                            tsi.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 Then
                            tsi.Image = Me.ImageList1.Images(3)
                        Else
                            tsi.Image = Nothing
                        End If
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog((MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex)))
        End Try
    End Sub

    ''' <summary>
    ''' Copies the global palette onto the control; BgColor and GridColor are also set by
    ''' RefreshProperties, so the call that runs last decides them.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcTop30PE1 Is Nothing Then Exit Sub
            With Me.wcTop30PE1
                .CeilingColor = MainColor.Ceiling
                .FloorColor = MainColor.Floor
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .DownColor = MainColor.Down

                .ValueColor = MainColor.Value
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .HeaderBgColor = MainColor.HeaderBg
                .SortHeaderBgColor = MainColor.SortHeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .VolumeColor = MainColor.Volume
                .FlashColor = MainColor.Flash

                .ToolStripBgColor = MainColor.BgColorToolStrip
                .ToolStripForeColor = MainColor.FontColorToolStrip

                .TextBoxBgColor = MainColor.BgColorTextBox
                .TextBoxForeColor = MainColor.FontColorTextBox

                .ComboBoxBgColor = MainColor.BgColorComboBox
                .ComboBoxForeColor = MainColor.FontColorComboBox

                .ToolStripRenderMode = MainColor.RenderModeClient
            End With

        Catch ex As Exception
            AddErrorToLog((MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex)))
        End Try
    End Sub

    ''' <summary>
    ''' Only calls the base implementation.
    ''' </summary>
    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub

    Public Overrides Sub UpdateDisplayVolume()
        If Not wcTop30PE1 Is Nothing Then
            ' ConvertFlagOption turns the general setting into the control's flag value; the same
            ' pattern is used for Flash below.
            wcTop30PE1.DisplayVolume = ConvertFlagOption(MainGeneral.DisplayVolume)
        End If
    End Sub

    Public Overrides Sub UpdateFlash()
        If Not wcTop30PE1 Is Nothing Then
            wcTop30PE1.Flash = ConvertFlagOption(MainGeneral.Flash)
        End If
    End Sub

    ''' <summary>
    ''' Has no body, so auto-complete changes have no effect on this module.
    ''' </summary>
    Public Overrides Sub UpdateAutoComplete()

    End Sub

#End Region

#Region "LoadTemplate"
    ''' <summary>
    ''' Looks up this feature's permission entry by FeatureTypeId and applies the recognised
    ''' parameters to the control; unknown names, Nothing entries and blank names are skipped, and
    ''' nothing happens when there is no entry.
    ''' </summary>
    Private Sub InitialParameter()
        Try
            If dictPermission.ContainsKey(Controller.FeatureTypeId) Then
                Dim mPermission As clsPermission = Nothing
                mPermission = dictPermission(Controller.FeatureTypeId)
                If mPermission Is Nothing Then Exit Sub

                For Each ParamInfo As clsParameters In mPermission.ParamList
                    If ParamInfo Is Nothing Then Continue For
                    If ParamInfo.Name = "" Then Continue For

                    With Me.wcTop30PE1
                        Select Case ParamInfo.Name
                            Case ParameterString.DISPLAY_ADVANCE_MODE.ToString
                                '0-Untouch-display  1-Display all advance mode  2-Display basic mode
                                If IsNumeric(ParamInfo.Value) Then

                                    ' The value is read as a Double, so "2.0" counts as 2; any
                                    ' number other than 0, 1 or 2 (for example 3 or 1.5) falls
                                    ' through to the advanced mode, and a value that is not
                                    ' numeric leaves the mode unchanged.
                                    Dim ints As Double = CType(ParamInfo.Value, Double)

                                    If ints = 0 Then
                                        .DisplayAdvanceMode = TorneRel.Windows.Forms.Top30PE.enumPermission.UntouchMode
                                    ElseIf ints = 2 Then
                                        .DisplayAdvanceMode = TorneRel.Windows.Forms.Top30PE.enumPermission.BasicMode
                                    ElseIf ints = 1 Then
                                        .DisplayAdvanceMode = TorneRel.Windows.Forms.Top30PE.enumPermission.AdvancerMode
                                    Else
                                        .DisplayAdvanceMode = TorneRel.Windows.Forms.Top30PE.enumPermission.AdvancerMode
                                    End If
                                End If
                            Case ParameterString.DEFAULT_AVGVAL5.ToString
                                If IsNumeric(ParamInfo.Value) Then
                                    ' A numeric string is converted implicitly on assignment;
                                    ' anything else falls back to 10.
                                    .DefaultAvgVal5 = ParamInfo.Value
                                Else
                                    .DefaultAvgVal5 = 10
                                End If
                            Case ParameterString.MAX_AVGVAL5.ToString
                                If IsNumeric(ParamInfo.Value) Then
                                    .MaxAvgVal5 = ParamInfo.Value
                                Else
                                    ' A value that is not numeric falls back to 1000000.
                                    .MaxAvgVal5 = 1000000
                                End If
                        End Select
                    End With
                Next
            End If
        Catch ex As Exception
            AddErrorToLog((MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex)))
        End Try
    End Sub
    ''' <summary>
    ''' The order matters: permission limits are set first, then saved selections, then the sector
    ''' and industry lists, and LoadControl runs last so the control loads with everything already
    ''' in place.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            If Authorize Then
                InitialParameter()
                Dim symboltype, industrysymbol, sectorsymbol, sorttype, AvgVal5 As String
                symboltype = ""
                industrysymbol = ""
                sectorsymbol = ""
                sorttype = ""
                AvgVal5 = ""
                symboltype = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_TYPE, Nothing)
                industrysymbol = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_INDUSTRY_SYMBOL, Nothing)
                sectorsymbol = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SECTOR_SYMBOL, Nothing)
                sorttype = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SORT_TYPE, Nothing)
                AvgVal5 = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_AVGVAL5_VALUE, Nothing)

                ' An empty saved value means nothing has been stored yet, so the control's current
                ' value is written into the controller as the starting point; otherwise the saved
                ' value is pushed onto the control.
                If symboltype = "" Then
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_TYPE, wcTop30PE1.SymbolType)
                Else
                    ' The saved text must hold the enum's numeric value; a string that is not
                    ' numeric makes the conversion throw, and the catch then skips the remaining
                    ' steps, including LoadControl.
                    wcTop30PE1.SymbolType = CType(symboltype, TorneRel.Windows.Forms.Top30PE.enumSymbolType)
                End If


                If industrysymbol = "" Then
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_INDUSTRY_SYMBOL, wcTop30PE1.Industry)
                Else
                    wcTop30PE1.Industry = industrysymbol
                End If

                If sectorsymbol = "" Then
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SECTOR_SYMBOL, wcTop30PE1.Sector)
                Else
                    wcTop30PE1.Sector = sectorsymbol
                End If

                If sorttype = "" Then
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SORT_TYPE, wcTop30PE1.SortType)
                Else
                    wcTop30PE1.SortType = CType(sorttype, TorneRel.Windows.Forms.Top30PE.enumSortType)
                End If

                ' Unlike the other parameters, a value that is not numeric is overwritten with the
                ' control's current value rather than causing the conversion below to throw.
                If AvgVal5 = "" OrElse Not IsNumeric(AvgVal5) Then
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_AVGVAL5_VALUE, wcTop30PE1.AvgVal5)
                Else
                    wcTop30PE1.AvgVal5 = CType(AvgVal5, Double)
                End If

                SetSector()
                SetIndustry()
                wcTop30PE1.LoadControl()
            End If
        Catch ex As Exception
            AddErrorToLog((MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex)))
        End Try
    End Sub
#End Region

#End Region

#Region "Event Handler"
    ''' <summary>
    ''' Activating the control activates this module window through the base class.
    ''' </summary>
    Private Sub wcTop30PE1_Activated() Handles wcTop30PE1.Activated
        MyBase.Active()
    End Sub

    ''' <summary>
    ''' The control's loading events show and hide the window's loading indicator.
    ''' </summary>
    Private Sub wcTop30PE1_Disableloading() Handles wcTop30PE1.Disableloading
        SetHideLoading()
    End Sub

    ''' <summary>
    ''' Double-clicking column 2 opens a graph for the symbol; any other column sends the symbol to
    ''' linked modules, with the first enabled link from 1 to 4 chosen. An empty symbol does
    ''' nothing.
    ''' </summary>
    Private Sub wcTop30PE1_DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer) Handles wcTop30PE1.DoubleClickColumn
        If Not Symbol = "" Then
            If Col = 2 Then
                mdiPortal.OpenGraph(Symbol)
            Else
                If FormLink Then
                    LinkModuleNumber = 1
                ElseIf FormLink2 Then
                    LinkModuleNumber = 2
                ElseIf FormLink3 Then
                    LinkModuleNumber = 3
                ElseIf FormLink4 Then
                    LinkModuleNumber = 4
                Else
                    LinkModuleNumber = -1
                End If

                ' With no link enabled, LinkModuleNumber is -1 and nothing is sent.
                If Not LinkModuleNumber = -1 Then
                    ' The message is "SET;" plus the trimmed symbol; if the background worker is
                    ' still busy, this click is dropped and is not queued.
                    If Not mdiPortal.bgWorkerSendSymbolLink.IsBusy Then mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET;" + Symbol.Trim)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passes the dragged symbol and its colour to the main application window.
    ''' </summary>
    Private Sub wcTop30PE1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcTop30PE1.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    Private Sub wcTop30PE1_EnableLoading() Handles wcTop30PE1.EnableLoading
        SetShowLoading()
    End Sub

    ''' <summary>
    ''' Writes all five selections back to the controller, so the next LoadTemplate restores what
    ''' the user last chose.
    ''' </summary>
    Private Sub wcTop30PE1_ItemChange(ByVal SymbolType As TorneRel.Windows.Forms.Top30PE.enumSymbolType, ByVal Industry As String, ByVal Sector As String, ByVal SortType As TorneRel.Windows.Forms.Top30PE.enumSortType, ByVal AvgVal5 As Double) Handles wcTop30PE1.ItemChange
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_TYPE, SymbolType)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_INDUSTRY_SYMBOL, Industry)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SECTOR_SYMBOL, Sector)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SORT_TYPE, SortType)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_AVGVAL5_VALUE, AvgVal5)
    End Sub

    ''' <summary>
    ''' Forwards completion, error, column hover and web service start events to the matching base
    ''' window or portal members.
    ''' </summary>
    Private Sub wcTop30PE1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcTop30PE1.LoadComplete
        LoadComplete(Symbol, TypeSymbol)
    End Sub

    Private Sub wcTop30PE1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcTop30PE1.MouseLeaveColumn
        If Not wcTop30PE1 Is Nothing Then
            mdiPortal.MouseLeaveColumn(bTooltimActive)
        End If
    End Sub

    Private Sub wcTop30PE1_MouseOverColumn(ByVal strColumn As String) Handles wcTop30PE1.MouseOverColumn
        If Not wcTop30PE1 Is Nothing Then
            mdiPortal.MouseOverColumn(wcTop30PE1.PictureBox, strColumn)
        End If
    End Sub

    Private Sub wcTop30PE1_OpenWith(ByVal Symbol As String) Handles wcTop30PE1.OpenWith
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    Private Sub wcTop30PE1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcTop30PE1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub

    Private Sub wcTop30PE1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcTop30PE1.StartGetWs
        StartGetWs(Symbol, TypeSymbol)
    End Sub

#End Region
End Class
