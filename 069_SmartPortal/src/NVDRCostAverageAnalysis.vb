' Hosts the NVDR cost-average analysis control inside a portal module window and connects it to
' the host's settings, saved parameters and events. NewControl builds and configures the control.
' Assigning Controller then calls LoadTemplate when authorized, which restores saved dates, mode
' and symbols before the control loads. The control's ItemChange event writes those choices back
' through the controller and updates a remark button, created when the form is shown, that shows
' the date range in display form. The other overrides push color, font, flash, auto-complete and
' symbol-list changes from the host to the control.
Imports System.Globalization
Imports System.Reflection
Public Class NVDRCostAverageAnalysis
    Inherits SmartPortal.frmMainModule
    ''' <summary>
    ''' Raises the events handled below. It stays Nothing until NewControl runs, which is why
    ''' several overrides check it first.
    ''' </summary>
    Private WithEvents wcNVDRCostAvgAnalysis As NVDRCostAvgAnalysis.ucNVDRCostAvgAnalysis
    ''' <summary>
    ''' Remark button whose text ItemChange fills with the reported date range; it is added to
    ''' ListButtons only in CreatedTextDay.
    ''' </summary>
    Private ToolButtonTextDay As New ButtonItem
    ''' <summary>
    ''' Zero means the user-culture year has not been computed yet; ConvertShowDate fills it in on
    ''' first use.
    ''' </summary>
    Private YearCurrent As Integer = 0

    ''' <summary>
    ''' Must run before Controller is assigned, because LoadTemplate and initialParameter use the
    ''' control without a Nothing check.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                .wcNVDRCostAvgAnalysis = New NVDRCostAvgAnalysis.ucNVDRCostAvgAnalysis()
                .wcNVDRCostAvgAnalysis.Name = "wcNVDRCostAvgAnalysis"
                ' Hands the control the user id and the web-service connection settings from
                ' MainConfig, so it can fetch its own data.
                .wcNVDRCostAvgAnalysis.KeyAuth = MainConfig.UserID
                .wcNVDRCostAvgAnalysis.SetIProxy = MainConfig.Myproxy
                .wcNVDRCostAvgAnalysis.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcNVDRCostAvgAnalysis.SetMyKeepAlive = MainConfig.KeepAlive
                .wcNVDRCostAvgAnalysis.SetMySoapVersion = MainConfig.SoapVersion
                .wcNVDRCostAvgAnalysis.SetMyTimeOut = MainConfig.TimeoutWS
                .wcNVDRCostAvgAnalysis.URL = MainConfig.WebService
                .wcNVDRCostAvgAnalysis.Dock = DockStyle.Fill
                .wcNVDRCostAvgAnalysis.ComboBoxAutoComplete.AutoCompleteCustomSource = AutoCPCustomSourceSet
                ' The control is added and set as RefControl before the context menu, queue and
                ' color lists are set up, because AddSetColorControls reads the control's child
                ' items.
                .AddControl(.wcNVDRCostAvgAnalysis)
                .RefControl = .wcNVDRCostAvgAnalysis
                AddContextMenu()
                UseQueue(1, False)
                AddSetColorControls()
            End With
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Fills the base class's lists of combo boxes, tool strips and text boxes with the control's
    ''' own parts, only when authorized. Each call replaces the lists instead of adding to them.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Authorize Then
                ControlComboBoxs = New List(Of System.Windows.Forms.ComboBox)
                ControlComboBoxs.Add(Me.wcNVDRCostAvgAnalysis.ComboBoxAutoComplete)
                ControlToolStrips = New List(Of ToolStrip)
                ControlToolStrips.Add(Me.wcNVDRCostAvgAnalysis.ToolStrip_1)
                ControlToolStripComboBoxs = New List(Of ToolStripComboBox)
                ControlToolStripComboBoxs.Add(Me.wcNVDRCostAvgAnalysis.ComboBoxModeType)
                ControlToolStripTextBoxs = New List(Of ToolStripTextBox)
                ControlToolStripTextBoxs.Add(Me.wcNVDRCostAvgAnalysis.TextBoxDay)
                ControlToolStripTextBoxs.Add(Me.wcNVDRCostAvgAnalysis.TextBoxDateStart)
                ControlToolStripTextBoxs.Add(Me.wcNVDRCostAvgAnalysis.TextBoxDateEnd)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Reapplies the controller's saved settings. Colors are stored as HTML color strings and the
    ''' font size is converted with CInt, so a value that does not parse throws and is only logged.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcNVDRCostAvgAnalysis Is Nothing Then
                Exit Sub
            End If

            UpdateFlash()
            wcNVDRCostAvgAnalysis.BgColor = ColorTranslator.FromHtml(Controller.BgColor)
            wcNVDRCostAvgAnalysis.GridColor = ColorTranslator.FromHtml(Controller.GridColor)
            wcNVDRCostAvgAnalysis.FontSize = CInt(Controller.FontSize)
            wcNVDRCostAvgAnalysis.FontName = Controller.FontName
            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4

            ' Menu items are matched by their resource text, so a renamed resource string leaves
            ' that item's icon unchanged. A set link flag shows image 3 from ImageList1, and a
            ' cleared flag removes the icon.
            For Each mnu As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case mnu.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink Then 'Link1
                            mnu.Image = ImageList1.Images(3)
                        Else
                            mnu.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 Then 'Link2
                            mnu.Image = ImageList1.Images(3)
                        Else
                            mnu.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 Then 'Link3
                            mnu.Image = ImageList1.Images(3)
                        Else
                            mnu.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 Then 'Link4
                            mnu.Image = ImageList1.Images(3)
                        Else
                            mnu.Image = Nothing
                        End If
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the symbol drop-down on each background pass. Items are cleared first so the range
    ''' added afterwards does not pile up duplicates.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        Try
            If Not wcNVDRCostAvgAnalysis Is Nothing Then
                wcNVDRCostAvgAnalysis.ComboBoxAutoComplete.Items.Clear()
                wcNVDRCostAvgAnalysis.ComboBoxAutoComplete.AutoCompleteCustomSource = AutoCPCustomSourceSet

                ' Only the exact value "N" selects the full symbol list. Any other value selects
                ' the alternate list.
                If MainGeneral.ExcludeDW = "N" Then
                    wcNVDRCostAvgAnalysis.ComboBoxAutoComplete.Items.AddRange(arrSymbolListSet.ToArray)
                Else
                    wcNVDRCostAvgAnalysis.ComboBoxAutoComplete.Items.AddRange(arrSymbolListSetMaiExcludeDW.ToArray)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Reads the saved parameters and falls back to defaults for empty ones. An empty range becomes
    ''' server time minus 5 days through server time, in yyyy/MM/dd form. The previous-day count
    ''' defaults to 5 and the mode to 1. The symbol list is passed on as stored, even when empty.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            Dim strDateBefor As String = ""
            Dim strDateAfter As String = ""
            Dim strPreviousDay As String = ""
            Dim strModeType As String = ""
            Dim strSymbolList As String = ""
            ' Runs before the control is configured so that LimitDay is set before LoadControl.
            initialParameter()
            wcNVDRCostAvgAnalysis.IsBuddhistYear = booBudistDate
            strDateBefor = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_NVDR_COST_DATE_BEFORE, Nothing)
            strDateAfter = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_NVDR_COST_DATE_AFTER, Nothing)
            strPreviousDay = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_NVDR_COST_PREV_DAY, Nothing)
            strModeType = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_NVDR_COST_MODE_TYPE, Nothing)
            strSymbolList = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_NVDR_COST_SYMBOL_LIST, Nothing)

            If strDateBefor = "" Then
                strDateBefor = CDate(MainConfig.DateTimeServer).AddDays(-5).ToString("yyyy/MM/dd")
            End If

            If strDateAfter = "" Then
                strDateAfter = CDate(MainConfig.DateTimeServer).ToString("yyyy/MM/dd")
            End If

            If strPreviousDay = "" Then
                strPreviousDay = 5
            End If

            If strModeType = "" Then
                strModeType = "1"
            End If

            wcNVDRCostAvgAnalysis.StartDate = strDateBefor
            wcNVDRCostAvgAnalysis.EndDate = strDateAfter
            ' CInt throws on a stored value that is not numeric; the catch below only logs it, and
            ' LoadControl is then not called.
            wcNVDRCostAvgAnalysis.PreviousDay = CInt(strPreviousDay)
            wcNVDRCostAvgAnalysis.ModeType = CInt(strModeType)
            wcNVDRCostAvgAnalysis.SymbolData = strSymbolList
            wcNVDRCostAvgAnalysis.LoadControl()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The setter loads the template as soon as the controller is attached, but only when
    ''' authorized.
    ''' </summary>
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            If Authorize Then
                LoadTemplate()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Copies the global auto-complete option to the control after converting it with
    ''' ConvertFlagOption.
    ''' </summary>
    Public Overrides Sub UpdateAutoComplete()
        If Not wcNVDRCostAvgAnalysis Is Nothing Then
            wcNVDRCostAvgAnalysis.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
        End If
    End Sub
    Public Overrides Sub UpdateFlash()
        If Not wcNVDRCostAvgAnalysis Is Nothing Then
            wcNVDRCostAvgAnalysis.Flash = ConvertFlagOption(MainGeneral.Flash)
        End If
    End Sub
    ''' <summary>
    ''' Copies the global palette to the control. Exit Sub inside the Try also skips
    ''' MyBase.UpdateColor, so the base is updated only when the control exists.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcNVDRCostAvgAnalysis Is Nothing Then Exit Sub
            With Me.wcNVDRCostAvgAnalysis
                .FontHeaderColor = MainColor.FontHeader
                .GridColor = MainColor.Grid
                .BgColor = MainColor.Bg
                .HeadBgColor = MainColor.HeaderBg
                .ValueColor = MainColor.Value
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .DownColor = MainColor.Down
                .CeilingColor = MainColor.Ceiling
                .FloorColor = MainColor.Floor
                .VolumeColor = MainColor.Volume
                .FlashColor = MainColor.Flash
            End With
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        MyBase.UpdateColor()
    End Sub

    ''' <summary>
    ''' Looks up this feature's permission entry by FeatureTypeId. Only a parameter named
    ''' TEXT_LIMIT_DAY is used: its value goes through Decode and is set as the control's LimitDay.
    ''' Other names and a missing entry leave LimitDay unchanged.
    ''' </summary>
    Private Sub initialParameter()
        Try
            If dictPermission.ContainsKey(Controller.FeatureTypeId) Then
                Dim objPermission As clsPermission = dictPermission.Item(Controller.FeatureTypeId)
                For Each objParam As clsParameters In objPermission.ParamList
                    If Not objParam Is Nothing AndAlso objParam.Name <> "" Then
                        Select Case objParam.Name
                            Case "TEXT_LIMIT_DAY"
                                wcNVDRCostAvgAnalysis.LimitDay = Decode(objParam.Value)
                        End Select
                    End If
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcNVDRCostAvgAnalysis_Activated() Handles wcNVDRCostAvgAnalysis.Activated
        Active()
    End Sub

    ''' <summary>
    ''' Loading-indicator events from the control are mapped to the host's show and hide calls.
    ''' </summary>
    Private Sub wcNVDRCostAvgAnalysis_Disableloading() Handles wcNVDRCostAvgAnalysis.Disableloading
        If Not wcNVDRCostAvgAnalysis Is Nothing Then
            SetHideLoading()
        End If
    End Sub

    ''' <summary>
    ''' A double-click opens a graph only for column 2 and a non-empty symbol. All other cells are
    ''' ignored.
    ''' </summary>
    Private Sub wcNVDRCostAvgAnalysis_DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer) Handles wcNVDRCostAvgAnalysis.DoubleClickColumn
        Try
            If Col = 2 AndAlso Symbol <> "" Then
                My.Forms.mdiPortal.OpenGraph(Symbol)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcNVDRCostAvgAnalysis_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcNVDRCostAvgAnalysis.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    Private Sub wcNVDRCostAvgAnalysis_EnableLoading() Handles wcNVDRCostAvgAnalysis.EnableLoading
        If Not wcNVDRCostAvgAnalysis Is Nothing Then
            SetShowLoading()
        End If
    End Sub

    ''' <summary>
    ''' Saves the user's current choices. Mode 1 stores the start and end dates, and mode 2 stores
    ''' the previous-day count. Both modes store the mode and the symbol list, so a reload through
    ''' LoadTemplate restores whichever one was last used.
    ''' </summary>
    Private Sub wcNVDRCostAvgAnalysis_ItemChange(ByVal DateBefor As String, ByVal DateAfter As String) Handles wcNVDRCostAvgAnalysis.ItemChange
        Try
            If wcNVDRCostAvgAnalysis.ModeType = 1 Then
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_NVDR_COST_DATE_BEFORE, wcNVDRCostAvgAnalysis.StartDate)
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_NVDR_COST_DATE_AFTER, wcNVDRCostAvgAnalysis.EndDate)
            ElseIf wcNVDRCostAvgAnalysis.ModeType = 2 Then
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_NVDR_COST_PREV_DAY, CStr(wcNVDRCostAvgAnalysis.PreviousDay))
            End If
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_NVDR_COST_MODE_TYPE, CStr(wcNVDRCostAvgAnalysis.ModeType))
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_NVDR_COST_SYMBOL_LIST, wcNVDRCostAvgAnalysis.GetListSymbol)

            ' The remark text changes only when both reported values are non-empty and pass
            ' IsDate. Otherwise the previous remark stays visible.
            If DateBefor <> "" AndAlso DateAfter <> "" AndAlso IsDate(DateBefor) AndAlso IsDate(DateAfter) Then
                ToolButtonTextDay.Text = "*Remark : " & ConvertShowDate(DateBefor) & " - " & ConvertShowDate(DateAfter)
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Reads the non-public static UserDefaultCulture property of CultureInfo through reflection
    ''' and formats today's year with it, so YearCurrent follows the user's calendar rather than the
    ''' thread culture. If the property cannot be read, the exception is logged and YearCurrent
    ''' stays 0.
    ''' </summary>
    Private Sub SetCurrentYear()
        Try
            Dim cultureInfoType As Type = GetType(CultureInfo)
            Dim pi As PropertyInfo = cultureInfoType.GetProperty("UserDefaultCulture", BindingFlags.GetProperty Or BindingFlags.NonPublic Or BindingFlags.Static)
            Dim cultureInfo As CultureInfo = TryCast(pi.GetValue(Nothing, Nothing), CultureInfo)
            Dim CurrDate As DateTime = DateTime.Now
            YearCurrent = CInt(CurrDate.ToString("yyyy", cultureInfo))

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Expects year-month-day parts joined by "-" and returns them as day/month/year. Input that
    ''' does not split into exactly three parts leaves the parts empty.
    ''' </summary>
    Public Function ConvertShowDate(ByVal timestamp As String) As String
        '17/12/2558
        Dim arrData() As String
        Dim strDay As String = ""
        Dim strMonth As String = ""
        Dim strYear As String = ""
        Dim strInputDate As String = ""
        Dim strShowDate As String = ""
        Try
            strInputDate = timestamp
            arrData = strInputDate.Split(New Char() {"-"c})
            If arrData.Length = 3 Then
                strDay = arrData(2)
                strMonth = arrData(1)
                strYear = arrData(0)
            End If

            ' Computed lazily. While YearCurrent is still 0, the difference below is negative, so
            ' no year is shifted.
            If Me.YearCurrent = 0 Then SetCurrentYear()
            ' Shifts a year to the Buddhist era only when it is at least 500 behind the
            ' user-culture year. With a user year Y+543 and an input year Y, the difference is
            ' 543, so 543 is added and the result is Y+543. An input already in the Buddhist era
            ' gives a difference near 0 and is left as it is.
            If booBudistDate AndAlso (YearCurrent - CInt(strYear)) >= 500 Then strYear = CStr(CInt(strYear) + 543)
            strShowDate = strDay & "/" & strMonth & "/" & strYear

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return strShowDate
    End Function

    ''' <summary>
    ''' Updates the window caption from the feature type before passing completion to the base
    ''' handler.
    ''' </summary>
    Private Sub wcNVDRCostAvgAnalysis_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcNVDRCostAvgAnalysis.LoadComplete
        Controller.Caption = GetWindowCaption(Controller.FeatureTypeId)
        LoadComplete(Symbol, TypeSymbol)
    End Sub

    Private Sub wcNVDRCostAvgAnalysis_OpenWith(ByVal Symbol As String) Handles wcNVDRCostAvgAnalysis.OpenWith
        SetValue_OpenWith(Symbol)
    End Sub

    Private Sub wcNVDRCostAvgAnalysis_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcNVDRCostAvgAnalysis.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub
    Private Sub wcNVDRCostAvgAnalysis_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcNVDRCostAvgAnalysis.StartGetWs
        StartGetWs(Symbol, TypeSymbol)
    End Sub
    ''' <summary>
    ''' The remark button is created on Shown rather than in NewControl, and ItemChange later sets
    ''' its text.
    ''' </summary>
    Private Sub NVDRCostAverageAnalysis_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        CreatedTextDay()
    End Sub

    ''' <summary>
    ''' Sets the button up as a checkbox-style title text with transparent back and border colors
    ''' and the remark font color.
    ''' </summary>
    Private Sub CreatedTextDay()
        Try
            With ToolButtonTextDay
                .Text = ""
                .isCheckbox = True
                .isTitleText = True
                .BackColor = Drawing.Color.Empty
                .BorderColor = Drawing.Color.Empty
                .FontOfText = New Font("TAHOMA", 8)
                .ForeColor = MainColor.FontRemark
            End With
            ListButtons.Add(ToolButtonTextDay)

            ' The button is added first and then removed again when the user is not authorized, so
            ' unauthorized users never see it in ListButtons.
            If Authorize = False Then
                If Not (ToolButtonTextDay Is Nothing) Then
                    ListButtons.Remove(ToolButtonTextDay)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
End Class
