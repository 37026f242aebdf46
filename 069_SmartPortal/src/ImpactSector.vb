''' <summary>
''' Hosts a sector-impact grid control inside a portal module window and connects it to the module's
''' settings and the main portal. NewControl builds the control from the global MainConfig
''' connection settings and docks it. Assigning Controller then runs LoadTemplate when Authorize is
''' set; LoadTemplate reads the refresh parameters and permission values and loads the control's
''' data. Because LoadTemplate uses the control, NewControl has to run before Controller is
''' assigned, or the load fails and is only logged. The event handlers at the end pass the control's
''' notifications to the base module, the portal or the main application.
''' </summary>
Public Class ImpactSector
    Inherits SmartPortal.frmMainModule

    ''' <summary>
    ''' Created in NewControl; declared WithEvents so the Handles clauses below attach to whichever
    ''' instance is assigned here.
    ''' </summary>
    Friend WithEvents wcImpactBySector1 As prjImpactBySector.wcImpactBySector

    Public Overrides Sub NewControl()
        Try
            With Me
                .wcImpactBySector1 = New prjImpactBySector.wcImpactBySector
                .wcImpactBySector1.Name = "wcImpactBySector1"
                ' The user ID from MainConfig is the control's authorization key for its web
                ' service calls.
                .wcImpactBySector1.KeyAuth = MainConfig.UserID

                ' Proxy, HTTP and SOAP versions, keep-alive, timeout and URL are all copied before
                ' any load, so the first request uses the configured connection.
                .wcImpactBySector1.SetIProxy = MainConfig.Myproxy
                .wcImpactBySector1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcImpactBySector1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcImpactBySector1.SetMySoapVersion = MainConfig.SoapVersion
                .wcImpactBySector1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcImpactBySector1.URL = MainConfig.WebService

                ' The context menu is attached before AddContextMenu runs, so the base menu setup
                ' applies to the menu this control shows.
                .wcImpactBySector1.ContextMenuStrip = ContextMenuStrip1
                .wcImpactBySector1.Dock = DockStyle.Fill
                AddControl(.wcImpactBySector1)
                ' RefControl lets the base module reach the hosted control without knowing its
                ' concrete type.
                RefControl = .wcImpactBySector1

                MyBase.AddContextMenu()

                .AllowDrop = False

                ' Runs last because it needs the control's Panel, which only exists once the
                ' control has been created.
                AddSetColorControls()
            End With

        Catch ex As Exception
            ' Each handler in this class logs the type, method, message and line number, then
            ' swallows the exception, so a failure part-way through leaves the control partly
            ' configured.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Only when Authorize is set, ControlPanels is replaced by a new list holding just the
    ''' control's panel; otherwise the existing list is left as it is.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Authorize = True Then
                ControlPanels = New List(Of System.Windows.Forms.Panel)()
                ControlPanels.Add(wcImpactBySector1.Panel)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the permission entry for the current feature type and copies recognised parameters
    ''' onto the control. Missing entries, Nothing entries and parameters with empty names are
    ''' skipped. If several parameters share a recognised name, the last one in ParamList wins.
    ''' </summary>
    Private Sub InitialParameter()
        Try
            If dictPermission.ContainsKey(Controller.FeatureTypeId) = True Then
                Dim oPer As clsPermission = dictPermission(Controller.FeatureTypeId)
                If oPer IsNot Nothing Then
                    For Each oPram As clsParameters In oPer.ParamList
                        If oPram IsNot Nothing Then
                            If Not oPram.Name = "" Then
                                With wcImpactBySector1
                                    Select Case oPram.Name
                                        ' The enum member's name text, "DISPLAY_ADVANCE_MODE", is
                                        ' the key compared against the parameter name.
                                        Case ParameterString.DISPLAY_ADVANCE_MODE.ToString
                                            .Permission = oPram.Value
                                    End Select
                                End With
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Enum ParameterString
        DISPLAY_ADVANCE_MODE
    End Enum

    ''' <summary>
    ''' Excluded from XML serialization, so saving the layout does not write the controller through
    ''' this property.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> _
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            ' The base value is stored first, because LoadTemplate reads its parameters through
            ' Controller.
            MyBase.Controller = value
            ' Assigning Controller is what triggers loading, so an unauthorized module gets a
            ' controller but never loads data.
            If Authorize = True Then
                LoadTemplate()
            End If
        End Set
    End Property

    Public Overrides Sub UpdateColor()
        Try
            ' Exit Sub leaves the whole method, so when there is no control the base UpdateColor
            ' call at the end is skipped too.
            If wcImpactBySector1 Is Nothing Then Exit Sub
            With wcImpactBySector1
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .DownColor = MainColor.Down

                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .SortHeaderBgColor = MainColor.SortHeaderBg
                .HeaderBgColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .ComboBoxBgColor = MainColor.BgColorComboBox
                .ComboBoxForeColor = MainColor.FontColorComboBox
            End With

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        ' Placed outside the Try, so the base colours are still applied even if one of the
        ' control's colour assignments threw.
        MyBase.UpdateColor()
    End Sub

    Public Overrides Sub RefreshProperties()
        Try
            If wcImpactBySector1 Is Nothing Then Exit Sub
            ' FromHtml accepts strings such as "#FF0000" or a named colour; an unparsable value
            ' throws and the rest of the refresh, including the link icons, is skipped.
            wcImpactBySector1.BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
            wcImpactBySector1.GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)
            wcImpactBySector1.FontSize = Controller.FontSize
            wcImpactBySector1.FontName = Controller.FontName

            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4

            ' Menu items are matched by their display text from the resource file. Image 3 marks a
            ' link that is switched on, and a switched-off link has its image cleared.
            For Each ctl As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case ctl.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink = True Then
                            ctl.Image = ImageList1.Images(3)
                        Else
                            ctl.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 = True Then
                            ctl.Image = ImageList1.Images(3)
                        Else
                            ctl.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 = True Then
                            ctl.Image = ImageList1.Images(3)
                        Else
                            ctl.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 = True Then
                            ctl.Image = ImageList1.Images(3)
                        Else
                            ctl.Image = Nothing
                        End If
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub LoadTemplate()
        Try
            Dim autoRefresh As Boolean
            ' Nothing is passed as the default, so an absent parameter comes back empty.
            Dim strAutoRefresh As String = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_AUTO_REFRESH, Nothing)
            Dim strRefreshTime As String = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_REFRESH_TIME, Nothing)

            ' In VB, comparing Nothing to "" is True, so a missing parameter also takes this
            ' branch and is saved back as False.
            If strAutoRefresh = "" Then
                autoRefresh = False
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_AUTO_REFRESH, autoRefresh)
            Else
                ' Only "true" in any letter case turns auto-refresh on; any other text, such as
                ' "yes", leaves it off.
                If strAutoRefresh.ToLower = "true" Then
                    autoRefresh = True
                Else
                    autoRefresh = False
                End If
            End If
            wcImpactBySector1.AutoRefresh = autoRefresh

            If strRefreshTime = "" Then
                ' An unset refresh time defaults to 60 and is written back to the controller, so
                ' the next load finds a stored value.
                wcImpactBySector1.RefreshTime = 60
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_REFRESH_TIME, wcImpactBySector1.RefreshTime)
            Else
                ' If this assignment throws, InitialParameter and LoadControl are skipped and only
                ' the error is logged.
                wcImpactBySector1.RefreshTime = strRefreshTime
            End If
            ' Permission values are applied before LoadControl, so the first load already uses
            ' them.
            InitialParameter()
            wcImpactBySector1.LoadControl()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Left empty, so this module does nothing on flash updates.
    ''' </summary>
    Public Overrides Sub UpdateFlash()

    End Sub

    ''' <summary>
    ''' Left empty, so this module does nothing on auto-complete updates.
    ''' </summary>
    Public Overrides Sub UpdateAutoComplete()

    End Sub

    Private Sub wcImpactBySector1_Active() Handles wcImpactBySector1.Active
        MyBase.Active()
    End Sub

    ''' <summary>
    ''' Only a double-click on column 1 with a non-empty symbol acts: the sector is mapped through
    ''' m_SET to its index form name, and the portal opens a price window for it.
    ''' </summary>
    Private Sub wcImpactBySector1_DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer) Handles wcImpactBySector1.DoubleClickColumn
        Try
            If Not Symbol = "" Then
                If Col = 1 Then
                    mdiPortal.OpenPrice(m_SET.GetIndexIndustryFormNameOfSector(Symbol))
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcImpactBySector1_Drag(ByVal strSymbol As String, ByVal oColor As System.Drawing.Color) Handles wcImpactBySector1.Drag
        frmMainAppRef.Drag(strSymbol, oColor)
    End Sub

    Private Sub wcImpactBySector1_ItemChange(ByVal bRefresh As Boolean, ByVal strRefreshTime As String) Handles wcImpactBySector1.ItemChange
        ' Saves the user's refresh choices to the controller, so the next LoadTemplate restores
        ' them.
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_AUTO_REFRESH, bRefresh)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_REFRESH_TIME, strRefreshTime)
    End Sub

    Private Sub wcImpactBySector1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcImpactBySector1.LoadComplete
        LoadComplete(Symbol, TypeSymbol)
    End Sub

    Private Sub wcImpactBySector1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcImpactBySector1.MouseLeaveColumn
        If Not wcImpactBySector1 Is Nothing Then mdiPortal.MouseLeaveColumn(bTooltimActive)
    End Sub

    Private Sub wcImpactBySector1_MouseOverColumn(ByVal strColumn As String) Handles wcImpactBySector1.MouseOverColumn
        ' The control's PictureBox is passed to the portal so the column tooltip can be placed
        ' relative to it.
        If Not wcImpactBySector1 Is Nothing Then mdiPortal.MouseOverColumn(wcImpactBySector1.PictureBox, strColumn)
    End Sub

    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcImpactBySector1.OpenWith
        ' Fundamental and Volume Analysis are disabled before the base open-with handling runs, so
        ' those two choices are not offered for this module.
        MyBase.FundamentalToolStripMenuItem.Enabled = False
        MyBase.VolumeAnalysisToolStripMenuItem.Enabled = False
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    Private Sub wcImpactBySector1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcImpactBySector1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub

    Private Sub wcImpactBySector1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcImpactBySector1.StartGetWs
        StartGetWs(Symbol, TypeSymbol)
    End Sub
End Class
