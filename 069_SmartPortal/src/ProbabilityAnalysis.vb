' Hosts a probability-analysis grid control inside a portal module window and connects it to
' configuration, permissions, colours and the rest of the portal. NewControl builds the control
' and copies connection settings onto it. Assigning Controller on an authorized module runs
' LoadTemplate, which reads the saved options, applies permission parameters and the industry and
' sector lists, then calls LoadControl. Control events are forwarded to base-class or portal
' methods, and ItemChange writes the user's choices back to the controller so the next
' LoadTemplate restores them. The remark button showing the end-of-day value is created when the
' form is shown and refreshed on each LoadComplete.
Imports PortalState
Imports TorneRel.Windows.Forms.ProbabilityAnalysis
Imports TorneRel.Windows.Forms

Public Class ProbabilityAnalysis
    Inherits frmMainModule

    ''' <summary>
    ''' Created in NewControl. Until then it is Nothing, and the Handles clauses below receive
    ''' events only from the instance assigned there.
    ''' </summary>
    Friend WithEvents wcProbabilityAnalysis1 As TorneRel.Windows.Forms.ProbabilityAnalysis.ProbabilityAnalysis
    ''' <summary>
    ''' Remark button, created once by SetShowDescriptionText when the form is shown. Until then it
    ''' is Nothing, so SetTitleText does nothing.
    ''' </summary>
    Private ToolButton As ButtonItem
    ''' <summary>
    ''' Fallback day average, initially 3. InitialParameters may overwrite it from
    ''' TEXT_SELECTED_DAY_AVG, and LoadTemplate uses it only when the saved day average is not
    ''' numeric.
    ''' </summary>
    Private dblSelectedDayAvg As Double = 3

    ''' <summary>
    ''' Members are matched as text: InitialParameters compares pr.Name.ToUpper with each member's
    ''' ToString, so a member name must equal the upper-cased parameter name exactly to be
    ''' recognised.
    ''' </summary>
    Public Enum ParameterString
        TEXT_MAX_DAY_AVG

        TEXT_SECTOR_OPTION
        TEXT_INDUSTRY_OPTION
        TEXT_MARKET_OPTION

        TEXT_SELECTED_DAY_AVG

    End Enum

    ''' <summary>
    ''' Builds the grid control, gives it the user key and the proxy, HTTP, SOAP, timeout and URL
    ''' settings from MainConfig, then adds it to the module as the reference control, docked to
    ''' fill.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                Me.wcProbabilityAnalysis1 = New TorneRel.Windows.Forms.ProbabilityAnalysis.ProbabilityAnalysis
                Me.wcProbabilityAnalysis1.Name = "wcProbabilityAnalysis1"

                Me.wcProbabilityAnalysis1.KeyAuth = MainConfig.UserID

                Me.wcProbabilityAnalysis1.SetIProxy = MainConfig.Myproxy
                Me.wcProbabilityAnalysis1.SetMyHttpVersion = MainConfig.ProtocalVersion
                Me.wcProbabilityAnalysis1.SetMyKeepAlive = MainConfig.KeepAlive
                Me.wcProbabilityAnalysis1.SetMySoapVersion = MainConfig.SoapVersion
                Me.wcProbabilityAnalysis1.SetMyTimeOut = MainConfig.TimeoutWS
                Me.wcProbabilityAnalysis1.Url = MainConfig.WebService

                ' The shared context menu is attached before the control is added, and
                ' MyBase.AddContextMenu runs after AddControl and RefControl have been set.
                Me.wcProbabilityAnalysis1.ContextMenuStrip = Me.ContextMenuStrip1

                Me.AddControl(Me.wcProbabilityAnalysis1)
                Me.RefControl = Me.wcProbabilityAnalysis1

                Me.wcProbabilityAnalysis1.Dock = DockStyle.Fill

                MyBase.AddContextMenu()

                Me.AllowDrop = False

                ' Runs last because it reads the control's tool strip and combo box, which exist
                ' only after the control is created above.
                Me.AddSetColorControls()
            End With
        Catch ex As Exception
            ' Any failure is logged with the type, method, message and error line, and is not
            ' rethrown. A control half-configured at that point stays in place.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + _
                          System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + _
                          ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' XmlIgnore keeps the controller out of XML serialization of the module.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(value As ModuleController)
            MyBase.Controller = value
            ' Each assignment of Controller on an authorized module reloads the template.
            ' Parameter loading therefore can run more than once on the same control, which is why
            ' InitialParameters guards its option keys.
            If Me.Authorize = True Then
                Me.LoadTemplate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Joins all sector names with ";" and sets them on the control. For example, sectors A and B
    ''' give "A;B;", which the trim below turns into "A;B". When the dictionary is Nothing or empty,
    ''' Sectors is left unchanged.
    ''' </summary>
    Private Sub InitialSectors()
        Try
            If dicSector IsNot Nothing Then
                If dicSector.Count > 0 Then
                    Dim strSectors As String = ""
                    Dim pnt As clsSector
                    For Each pnt In dicSector.Values
                        strSectors = strSectors + pnt.Name + ";"
                    Next

                    If strSectors <> "" Then
                        strSectors = strSectors.Substring(0, strSectors.Length - 1)
                    End If

                    Me.wcProbabilityAnalysis1.Sectors = strSectors
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + _
                          System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + _
                         ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Adds strDisplay to AuthenOptions, as both key and value, only when the fourth ";"-separated
    ''' field of strParam is "1". For example, "x;y;z;1" adds the option and "x;y;z;0" does not. A
    ''' string with fewer than four fields throws IndexOutOfRange, which is logged, and no option is
    ''' added.
    ''' </summary>
    Private Sub AddAuthen(ByVal strDisplay As String, ByVal strParam As String)
        Try
            Dim strTemps() As String = Split(strParam, ";")
            If strTemps(3) = "1" Then
                ' Skipping an existing key avoids the duplicate-key exception from Add when
                ' parameters are applied again.
                If Not Me.wcProbabilityAnalysis1.AuthenOptions.ContainsKey(strDisplay) Then
                    Me.wcProbabilityAnalysis1.AuthenOptions.Add(strDisplay, strDisplay)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + _
                          System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + _
                         ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Reads the permission record for this module's FeatureTypeId and applies each named parameter
    ''' to the control or to dblSelectedDayAvg. When the feature type has no entry, nothing is set.
    ''' When the entry exists but is Nothing, only MaxDayAvg is reset to 5.
    ''' </summary>
    Private Sub InitialParameters()
        Try
            If Me.Authorize Then
                Dim strLevel As String = ""
                If dictPermission.ContainsKey(Controller.FeatureTypeId) Then
                    Dim pmt As clsPermission = dictPermission(Controller.FeatureTypeId)
                    If pmt IsNot Nothing Then
                        Dim pr As clsParameters
                        For Each pr In pmt.ParamList
                            If pr Is Nothing = False Then
                                If pr.Name <> "" Then
                                    ' Names are upper-cased before matching, so "text_max_day_avg"
                                    ' is treated the same as TEXT_MAX_DAY_AVG. Unknown names are
                                    ' ignored.
                                    Select Case pr.Name.ToUpper
                                        Case ParameterString.TEXT_MAX_DAY_AVG.ToString
                                            If IsNumeric(pr.Value) Then
                                                ' CInt rounds to the nearest even number on a tie,
                                                ' so "4.6" gives 5 and "2.5" gives 2. A non-numeric
                                                ' value falls back to 5.
                                                Me.wcProbabilityAnalysis1.MaxDayAvg = CInt(pr.Value)
                                            Else
                                                Me.wcProbabilityAnalysis1.MaxDayAvg = 5
                                            End If
                                        Case ParameterString.TEXT_MARKET_OPTION.ToString
                                            ' Only the first MARKET parameter is used; later ones,
                                            ' or a second LoadTemplate, are skipped by this key
                                            ' check. AllOptions always receives the decoded value,
                                            ' while AuthenOptions receives MARKET only if its
                                            ' fourth field is "1".
                                            If Me.wcProbabilityAnalysis1.AllOptions.ContainsKey("MARKET") = False Then
                                                Me.AddAuthen("MARKET", Decode(pr.Value))
                                                Me.wcProbabilityAnalysis1.AllOptions.Add("MARKET", Decode(pr.Value))
                                            End If
                                        Case ParameterString.TEXT_INDUSTRY_OPTION.ToString
                                            ' Same rule as MARKET: the first INDUSTRY entry wins,
                                            ' and the authorization flag in the decoded value
                                            ' decides whether it also enters AuthenOptions.
                                            If Me.wcProbabilityAnalysis1.AllOptions.ContainsKey("INDUSTRY") = False Then
                                                Me.AddAuthen("INDUSTRY", Decode(pr.Value))
                                                Me.wcProbabilityAnalysis1.AllOptions.Add("INDUSTRY", Decode(pr.Value))
                                            End If
                                        Case ParameterString.TEXT_SECTOR_OPTION.ToString
                                            ' Same rule for SECTOR options.
                                            If Me.wcProbabilityAnalysis1.AllOptions.ContainsKey("SECTOR") = False Then
                                                Me.AddAuthen("SECTOR", Decode(pr.Value))
                                                Me.wcProbabilityAnalysis1.AllOptions.Add("SECTOR", Decode(pr.Value))
                                            End If
                                        Case ParameterString.TEXT_SELECTED_DAY_AVG.ToString
                                            If IsNumeric(pr.Value) Then
                                                ' Stored as a Double here and converted back to text
                                                ' by LoadTemplate with CStr. A non-numeric value
                                                ' resets it to 3.
                                                dblSelectedDayAvg = CDbl(pr.Value)
                                            Else
                                                dblSelectedDayAvg = 3
                                            End If
                                    End Select
                                End If
                            End If
                        Next
                    Else
                        Me.wcProbabilityAnalysis1.MaxDayAvg = 5
                    End If

                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + _
                          System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + _
                         ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Copies the controller's background and grid colours, font and link flags onto the control
    ''' and form. ColorTranslator.FromHtml accepts forms such as "#RRGGBB" or named colours. A
    ''' colour or font size that does not convert throws, which skips every later step, including
    ''' the menu icons.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If Me.Authorize Then
                With Me
                    .wcProbabilityAnalysis1.BgColor = ColorTranslator.FromHtml(.Controller.BgColor)
                    .wcProbabilityAnalysis1.GridColor = ColorTranslator.FromHtml(.Controller.GridColor)
                    .wcProbabilityAnalysis1.FontSize = CInt(.Controller.FontSize)
                    .wcProbabilityAnalysis1.FontName = .Controller.FontName
                    .FormLink = .Controller.Link1
                    .FormLink2 = .Controller.Link2
                    .FormLink3 = .Controller.Link3
                    .FormLink4 = .Controller.Link4

                    Dim tsItem As ToolStripItem

                    ' Link menu items are found by comparing their text with the resource strings.
                    ' An item whose link flag is set gets image index 3 from ImageList1, and the
                    ' others lose their image.
                    For Each tsItem In Me.LinkToolStripMenuItem.DropDownItems
                        Select Case tsItem.Text
                            Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                                If FormLink Then
                                    tsItem.Image = ImageList1.Images(3)
                                Else
                                    tsItem.Image = Nothing
                                End If
                            Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                                If FormLink2 Then
                                    tsItem.Image = ImageList1.Images(3)
                                Else
                                    tsItem.Image = Nothing
                                End If
                            Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                                If FormLink3 Then
                                    tsItem.Image = ImageList1.Images(3)
                                Else
                                    tsItem.Image = Nothing
                                End If
                            Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                                If FormLink4 Then
                                    tsItem.Image = ImageList1.Images(3)
                                Else
                                    tsItem.Image = Nothing
                                End If
                        End Select
                    Next
                End With
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + _
                          System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + _
                         ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the remark text after data loads. An empty EndOfDay shows "[ - ]". It has no
    ''' effect before the button exists.
    ''' </summary>
    Private Sub SetTitleText()
        Try
            If Me.ToolButton IsNot Nothing Then
                If Me.wcProbabilityAnalysis1.EndOfDay <> "" Then
                    Me.ToolButton.Text = "* Remark : End Of Day [ " + Me.wcProbabilityAnalysis1.EndOfDay + " ]"
                Else
                    Me.ToolButton.Text = "* Remark : End Of Day [ - ]"
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + _
                          System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + _
                         ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Creates the remark button on first call and adds it to ListButtons, so ListButtons holds a
    ''' single button per module. Later calls only refresh its text. Unauthorized modules get no
    ''' button at all.
    ''' </summary>
    Private Sub SetShowDescriptionText()
        Try
            If Me.Authorize Then
                If Me.ToolButton Is Nothing Then

                    Me.ToolButton = New ButtonItem
                    With Me.ToolButton

                        If Me.wcProbabilityAnalysis1.EndOfDay <> "" Then
                            .Text = "* Remark : End Of Day [ " + Me.wcProbabilityAnalysis1.EndOfDay + " ]"
                        Else
                            .Text = "* Remark : End Of Day [ - ]"
                        End If

                        ' The button is flagged as a title-text checkbox with empty back and
                        ' border colours, so it renders as plain remark text in the remark font
                        ' colour.
                        .isCheckbox = True
                        .isTitleText = True

                        .BackColor = Color.Empty
                        .BorderColor = Color.Empty
                        .FontOfText = New System.Drawing.Font("Arial", 8)
                        .ForeColor = MainColor.FontRemark
                    End With

                    ListButtons.Add(Me.ToolButton)
                Else
                    If Me.wcProbabilityAnalysis1.EndOfDay <> "" Then
                        Me.ToolButton.Text = "* Remark : End Of Day [ " + Me.wcProbabilityAnalysis1.EndOfDay + " ]"
                    Else
                        Me.ToolButton.Text = "* Remark : End Of Day [ - ]"
                    End If

                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + _
                          System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + _
                         ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub

    'Draw volume
    Public Overrides Sub UpdateDisplayVolume()

    End Sub

    'Flash value
    Public Overrides Sub UpdateFlash()

    End Sub

    ''' <summary>
    ''' Activating the grid activates the hosting module.
    ''' </summary>
    Private Sub wcProbabilityAnalysis1_Activated() Handles wcProbabilityAnalysis1.Activated
        MyBase.Active()
    End Sub

    ''' <summary>
    ''' Opens a related form for an index or group symbol double-clicked in the grid. The symbol is
    ''' trimmed and upper-cased, so " set50 " matches "SET50". The checks run in a fixed order, and
    ''' each opened form gets a parameter "NAME#" followed by its member symbols. Symbols matching
    ''' no case do nothing.
    ''' </summary>
    Private Sub wcProbabilityAnalysis1_DoubleClickColumn(ByVal strSymbol As String, ByVal Row As Integer, ByVal Col As Integer) Handles wcProbabilityAnalysis1.DoubleClickColumn
        strSymbol = strSymbol.Trim.ToUpper
        If strSymbol = "" = False Then
            If strSymbol = "SET" Then
                ' "SET" opens the industry index form with an empty parameter string and different
                ' size arguments from the other cases.
                CreateClientForm(TemplateList.ActiveTemplate, FeatureType.IndustryIndex, 0, 0, 30, 80, False, "", False)
            Else
                If strSymbol = "SET50" Then
                    CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceSET50, 0, 0, 80, 50, False, "SET50#" & m_SET.SET50.GetAllSymbol(), False)
                Else
                    If strSymbol = "SET100" Then
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceSET100, 0, 0, 80, 50, False, "SET100#" & m_SET.SET100.GetAllSymbol(), False)
                    Else
                        If strSymbol = "MAI" Then
                            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceMAI, 0, 0, 80, 50, False, "MAI#" & m_MAI.GetAllSymbol(), False)
                        Else
                            If strSymbol = "SETHD" Then
                                CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceSETHD, 0, 0, 80, 50, False, _
                                    "SETHD#" & String.Join(";", strListSETHD.ToArray), False)
                            Else
                                If strSymbol = "SSET" Then
                                    ' The comparison is against the upper-cased "SSET", while the
                                    ' parameter prefix keeps the mixed-case "sSET".
                                    CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PricesSET, 0, 0, 80, 50, False, _
                                        "sSET#" & String.Join(";", strListsSET.ToArray), False)
                                Else
                                    If strSymbol = "SETCLMV" Then
                                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceSETCLMV, 0, 0, 80, 50, False, _
                                            "SETCLMV#" & String.Join(";", strListSETCLMV.ToArray), False)
                                    Else
                                        ' Matches either the literal name or the configured
                                        ' display name. When the name-change support flag is set,
                                        ' the display name becomes the parameter prefix.
                                        If strSymbol = "SETTHSI" OrElse strSymbol = strSETTHSIUseName Then
                                            If bIsSupportSETTHSIChangeName = False Then
                                                CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceSETTHSI, 0, 0, 80, 50, False, _
                                                       "SETTHSI#" & String.Join(";", strListSETTHSI.ToArray), False)
                                            Else
                                                CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceSETTHSI, 0, 0, 80, 50, False, _
                                                      strSETTHSIUseName & "#" & String.Join(";", strListSETTHSI.ToArray), False)
                                            End If
                                        Else
                                            ' The free-float index cases match only when their
                                            ' support flags are on. Otherwise the symbol falls
                                            ' through to the sector and industry lookups.
                                            If bIsSupportSET50FF AndAlso strSymbol = strSET50FFUseName Then
                                                CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceSET50FF, 0, 0, 80, 50, False, _
                                                       strSET50FFUseName & "#" & String.Join(";", strListSET50FF.ToArray), False)
                                            Else
                                                If bIsSupportSET100FF AndAlso strSymbol = strSET100FFUseName Then
                                                    CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceSET100FF, 0, 0, 80, 50, False, _
                                                           strSET100FFUseName & "#" & String.Join(";", strListSET100FF.ToArray), False)
                                                Else
                                                    If strSymbol = "SETWB" Then
                                                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceSETWB, 0, 0, 80, 50, False, _
                                                                  "SETWB#" & String.Join(";", strListSETWB.ToArray), False)
                                                    Else
                                                        ' Sectors are checked before industries, so a key
                                                        ' present in both dictionaries opens the sector
                                                        ' price form.
                                                        If dicSector.ContainsKey(strSymbol) Then
                                                            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceSector, 0, 0, 80, 50, False, strSymbol & "#" & m_SET.GetIndexIndustryFormNameOfSector(strSymbol).GetAllSymbol, False)
                                                        Else
                                                            If dicIndustry.ContainsKey(strSymbol) Then
                                                                ' An industry opens the sector index view for all of
                                                                ' its sectors instead of a price form.
                                                                My.Forms.mdiPortal.OpenSectorIndex(dicIndustry(strSymbol).GetAllSector)

                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Drag data is handed to the main application window unchanged.
    ''' </summary>
    Private Sub wcProbabilityAnalysis1_Drag(strSymbol As String, oColor As Color) Handles wcProbabilityAnalysis1.Drag
        frmMainAppRef.Drag(strSymbol, oColor)
    End Sub


    ''' <summary>
    ''' The control's loading events switch the module's loading indicator off and on.
    ''' </summary>
    Private Sub wcProbabilityAnalysis1_Disableloading() Handles wcProbabilityAnalysis1.Disableloading
        Me.SetHideLoading()
    End Sub

    Private Sub wcProbabilityAnalysis1_EnableLoading() Handles wcProbabilityAnalysis1.EnableLoading
        Me.SetShowLoading()
    End Sub

    ''' <summary>
    ''' The base LoadComplete runs first, then the remark text is refreshed so it shows the EndOfDay
    ''' of the data just loaded.
    ''' </summary>
    Private Sub wcProbabilityAnalysis1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcProbabilityAnalysis1.LoadComplete
        Me.LoadComplete(Symbol, TypeSymbol)
        Me.SetTitleText()
    End Sub

    ''' <summary>
    ''' Tooltip handling is delegated to the portal's main form.
    ''' </summary>
    Private Sub wcProbabilityAnalysis1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcProbabilityAnalysis1.MouseLeaveColumn
        If Me.wcProbabilityAnalysis1 IsNot Nothing Then
            My.Forms.mdiPortal.MouseLeaveColumn(bTooltimActive)
        End If
    End Sub

    Private Sub wcProbabilityAnalysis1_MouseOverColumn(ByVal strColumn As String) Handles wcProbabilityAnalysis1.MouseOverColumn
        If Me.wcProbabilityAnalysis1 IsNot Nothing Then
            ' The grid's picture box is passed so the portal can position the column tooltip over
            ' it.
            My.Forms.mdiPortal.MouseOverColumn(Me.wcProbabilityAnalysis1.PictureBox, strColumn)
        End If
    End Sub

    ''' <summary>
    ''' Passes the chosen symbol to the base Open With handling.
    ''' </summary>
    Private Sub wcProbabilityAnalysis1_OpenWith(ByVal strSymbol As String) Handles wcProbabilityAnalysis1.OpenWith
        MyBase.SetValue_OpenWith(strSymbol)
    End Sub

#Region "CustomColor"
    ''' <summary>
    ''' Copies the global palette onto the control, then lets the base class recolour the frame.
    ''' When the control is Nothing, the base update is skipped as well.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If Me.wcProbabilityAnalysis1 Is Nothing = False Then

                With Me.wcProbabilityAnalysis1

                    .ValueColor = MainColor.Value
                    .BgColor = MainColor.Bg
                    .GridColor = MainColor.Grid
                    .HeaderBgColor = MainColor.HeaderBg
                    .SortHeaderBgColor = MainColor.SortHeaderBg
                    .FontHeaderColor = MainColor.FontHeader
                    .NormalColor = MainColor.Normal
                    .NoChgColor = MainColor.NoChg
                    .UpColor = MainColor.Up
                    .DownColor = MainColor.Down
                    .VolumeColor = MainColor.Volume

                End With

                MyBase.UpdateColor()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + _
                          System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + _
                         ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    '----------------------------------------------------------
    'Set Control with ContorlTemplateEx

    Private Sub AddSetColorControls()
        ' Registers the control's top tool strip and combo box so the base template styling can
        ' recolour them. New lists replace any earlier registration, and an unauthorized module
        ' registers nothing.
        Try
            If Me.Authorize Then

                Me.ControlToolStrips = New List(Of ToolStrip)
                Me.ControlToolStrips.Add(Me.wcProbabilityAnalysis1.ToolStripTopMenu)

                Me.ControlToolStripComboBoxs = New List(Of ToolStripComboBox)
                Me.ControlToolStripComboBoxs.Add(Me.wcProbabilityAnalysis1.ToolStripComboBox)

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + _
                          System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + _
                         ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Same joining as InitialSectors, applied to industry names. For example, industries X, Y and
    ''' Z give "X;Y;Z".
    ''' </summary>
    Private Sub InitialIndustry()
        Try
            If dicIndustry IsNot Nothing Then
                If dicIndustry.Count > 0 Then
                    Dim strIndustrys As String = ""
                    Dim pnt As clsIndustry
                    For Each pnt In dicIndustry.Values
                        strIndustrys = strIndustrys + pnt.Name + ";"
                    Next

                    If strIndustrys <> "" Then
                        strIndustrys = strIndustrys.Substring(0, strIndustrys.Length - 1)
                    End If

                    Me.wcProbabilityAnalysis1.Industries = strIndustrys
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + _
                          System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + _
                          ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Reads the saved options, day average and column list, applies the permission parameters and
    ''' the industry and sector lists, and then loads the control. It does not check Authorize
    ''' itself; the Controller setter does.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            Dim strSaveOptions As String
            Dim strSaveColumn As String
            Dim strDayAvg As String
            strSaveOptions = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SAVE_OPTIONS, Nothing)
            strDayAvg = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_DAY_AVG, Nothing)
            strSaveColumn = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_COLUMN_LIST, Nothing)
            ' InitialParameters must run before the day-average fallback below, because it may
            ' change dblSelectedDayAvg.
            Me.InitialParameters()
            Me.InitialIndustry()
            Me.InitialSectors()
            ' For example, a saved value "10" is used as is, while a missing or non-numeric saved
            ' value with TEXT_SELECTED_DAY_AVG "5" gives DayAvg "5".
            If IsNumeric(strDayAvg) Then
                Me.wcProbabilityAnalysis1.DayAvg = strDayAvg
            Else
                Me.wcProbabilityAnalysis1.DayAvg = CStr(dblSelectedDayAvg)
            End If
            ' SaveOptions is always assigned, even when nothing was saved. SaveColumn is replaced
            ' only by a non-empty saved list, so the control otherwise keeps its current columns.
            Me.wcProbabilityAnalysis1.SaveOptions = strSaveOptions
            If strSaveColumn <> "" Then
                Me.wcProbabilityAnalysis1.SaveColumn = strSaveColumn
            End If
            ' Called last so the control loads with every setting above already applied.
            Me.wcProbabilityAnalysis1.LoadControl()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + _
                        System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + _
                       ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Errors raised inside the control are passed to the module's error handling.
    ''' </summary>
    Private Sub wcProbabilityAnalysis1_SendErrorMsg(ByVal strMethodName As String, ByVal strErrorMsg As String) Handles wcProbabilityAnalysis1.SendErrorMsg
        Me.SendErrorMsg(strMethodName, strErrorMsg)
    End Sub

    Private Sub wcProbabilityAnalysis1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcProbabilityAnalysis1.StartGetWs
        ' Notifies the module when the control starts a web-service request for a symbol.
        Me.StartGetWs(Symbol, TypeSymbol)
    End Sub

    ''' <summary>
    ''' Persists the day average, the options and the control's current column list on every change,
    ''' so the next LoadTemplate restores them. Changes in an unauthorized module are not saved.
    ''' </summary>
    Private Sub wcProbabilityAnalysis1_ItemChange(ByVal strDayAvg As String, ByVal strSaveOptions As String) Handles wcProbabilityAnalysis1.ItemChange
        If Me.Authorize = True Then
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SAVE_OPTIONS, strSaveOptions)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_DAY_AVG, strDayAvg)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_COLUMN_LIST, Me.wcProbabilityAnalysis1.SaveColumn)
        End If
    End Sub

    ''' <summary>
    ''' The remark button is created only once the form is shown. A LoadComplete that arrives
    ''' earlier leaves the title unchanged, since SetTitleText skips while ToolButton is Nothing.
    ''' </summary>
    Private Sub ProbabilityAnalysis_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Me.SetShowDescriptionText()
    End Sub
End Class
