' Hosts a prjCompareAVGVol.wcCompareAVGVol grid inside a portal module and keeps its filter
' settings in the module's ModuleController between sessions. NewControl must run first: it
' creates the control, hands it connection settings from MainConfig and the symbol lists, and
' docks it. Assigning Controller then triggers LoadTemplate. LoadTemplate applies permission
' parameters, orientation, exclude flags and the saved filter values, then calls LoadControl.
' Going the other way, the control's ItemChange and ExcludeFilter events write values back through
' SetParameter under the same keys LoadTemplate reads. Its other events are forwarded to the base
' module or to mdiPortal.
Imports System.Xml.Serialization
Public Class CompareAvgVol
    Inherits frmMainModule

    ''' <summary>
    ''' Members are matched against permission parameter names through ToString in InitialParameter,
    ''' so renaming a member changes the name it matches.
    ''' </summary>
    Public Enum ParameterString
        DISPLAY_ADVANCE_MODE
        TEXT_DEFAULT_AVGVAL5
        TEXT_MAX_AVGVAL5
        TEXT_MAX_PCMPR
        TEXT_DEFAULT_PCHG
        TEXT_MAX_PCHG

        TEXT_DEFAULT_PBUY_VOL
        TEXT_DEFAULT_PSELL_VOL
        TEXT_DEFAULT_PCMPR
    End Enum


    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below bind once NewControl assigns the instance;
    ''' before that it is Nothing, which several methods guard against.
    ''' </summary>
    Friend WithEvents wcCompareAvgVol1 As prjCompareAVGVol.wcCompareAVGVol


    ''' <summary>
    ''' Stays Nothing until SetShowDescriptionText adds the remark button, and then keeps the button
    ''' from being added again on later LoadComplete events.
    ''' </summary>
    Private ToolButton As ButtonItem

    ''' <summary>
    ''' ContextMenuStrip is assigned before AddContextMenu runs, because the override reads
    ''' wcCompareAvgVol1.ContextMenuStrip.Items and would fail on Nothing. Any exception is logged
    ''' and swallowed, which can leave the control half configured.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                .wcCompareAvgVol1 = New prjCompareAVGVol.wcCompareAVGVol
                .wcCompareAvgVol1.Name = "wcCompareAvgVol1"
                .wcCompareAvgVol1.KeyAuth = MainConfig.UserID
                .wcCompareAvgVol1.SetIProxy = MainConfig.Myproxy
                .wcCompareAvgVol1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcCompareAvgVol1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcCompareAvgVol1.SetMySoapVersion = MainConfig.SoapVersion
                .wcCompareAvgVol1.SetMyTimeOut = MainConfig.TimeoutWS

                .wcCompareAvgVol1.URL = MainConfig.WebService
                .wcCompareAvgVol1.ContextMenuStrip = ContextMenuStrip1
                .AddControl(.wcCompareAvgVol1)
                RefControl = .wcCompareAvgVol1
                .wcCompareAvgVol1.Dock = DockStyle.Fill
                AddContextMenu()


                .wcCompareAvgVol1.CurDate = MainConfig.DateTimeServer
                .wcCompareAvgVol1.SymbolDWList = arrListCoverWarrantSymbol
                .wcCompareAvgVol1.SymbolDRList = arrListOfSymbolDR
                .wcCompareAvgVol1.SymbolWList = arrListWarrantSymbol
                ' The ETF list is cleared and rebuilt as the union of both ETF source lists, so
                ' repeated calls do not pile up entries; the other three lists are assigned
                ' directly.
                .wcCompareAvgVol1.SymbolETFList.Clear()
                .wcCompareAvgVol1.SymbolETFList.AddRange(arrListOfSymbolETF)
                .wcCompareAvgVol1.SymbolETFList.AddRange(arrListOfSymbolLIETF)


                UseQueue(1, False)
                .AllowDrop = False

            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' XmlIgnore keeps the controller out of the module's XML serialization. The setter calls
    ''' LoadTemplate only when Authorize is true, so with an unauthorized module the control is
    ''' never loaded with its settings.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal Value As ModuleController)
            MyBase.Controller = Value
            If Authorize Then
                LoadTemplate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the permission entry for the controller's feature type and copies each recognized
    ''' parameter onto the control. Entries that are Nothing or have an empty name are skipped,
    ''' unknown names fall through the Select without effect, and a feature id missing from
    ''' dictPermission leaves every property untouched.
    ''' </summary>
    Private Sub InitialParameter()
        Dim oPer As clsPermission = Nothing
        Dim oPerm As clsParameters
        Try
            If dictPermission.ContainsKey(Controller.FeatureTypeId) Then
                oPer = dictPermission(Controller.FeatureTypeId)
                If Not oPer Is Nothing Then

                    For Each oPerm In oPer.ParamList
                        If oPerm Is Nothing Then
                            Continue For
                        End If
                        If oPerm.Name = "" Then
                            Continue For
                        End If
                        With wcCompareAvgVol1
                            Select Case oPerm.Name
                                Case ParameterString.DISPLAY_ADVANCE_MODE.ToString
                                    .DisplayAdvanceMode = oPerm.Value
                                Case ParameterString.TEXT_DEFAULT_AVGVAL5.ToString
                                    .DefaultAvgVal5 = oPerm.Value
                                Case ParameterString.TEXT_MAX_AVGVAL5.ToString
                                    .MaxAvgVal5 = oPerm.Value
                                Case ParameterString.TEXT_MAX_PCMPR.ToString
                                    .MaxPCMPR = oPerm.Value
                                Case ParameterString.TEXT_DEFAULT_PCHG.ToString
                                    .DefaultPChg = oPerm.Value
                                Case ParameterString.TEXT_MAX_PCHG.ToString
                                    .MaxPChg = oPerm.Value
                                Case ParameterString.TEXT_DEFAULT_PBUY_VOL.ToString
                                    .DefaultPBuyVol = oPerm.Value
                                Case ParameterString.TEXT_DEFAULT_PSELL_VOL.ToString
                                    .DefaultPSellVol = oPerm.Value
                                Case ParameterString.TEXT_DEFAULT_PCMPR.ToString
                                    .DefaultPCMPR = oPerm.Value
                            End Select
                        End With

                    Next
                End If
                ' This check runs even when the dictionary entry was Nothing, in which case it
                ' sees whatever DisplayAdvanceMode the control already held.
                If wcCompareAvgVol1.DisplayAdvanceMode = prjCompareAVGVol.enumPermission.NOT_ALLOW Then
                    UpdateSuperiorFeature(FeatureTypeID)
                End If
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Order matters: permission defaults and maximums are applied first, then orientation, exclude
    ''' flags and saved values, and LoadControl comes last so it sees every property already set.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            InitialParameter()


            ' A feature type that is neither horizontal nor vertical leaves Type as the control
            ' had it.
            If Controller.FeatureTypeId = FeatureType.CompareAvgVol5Horizontal Then
                wcCompareAvgVol1.Type = prjCompareAVGVol.enumCompareAvgType.HORIZONTAL
            ElseIf Controller.FeatureTypeId = FeatureType.CompareAvgVol5Vertical Then
                wcCompareAvgVol1.Type = prjCompareAVGVol.enumCompareAvgType.VERTICAL
            End If
            Try
                ' An empty string means the flag was never saved, so the control keeps its
                ' default; a saved string such as "True" is converted implicitly to the property's
                ' type. Each flag has its own Try, so one bad value does not skip the rest.
                If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_AVGVAL5_EXCLUDE_DW, Nothing) <> "" Then
                    wcCompareAvgVol1.ExcludeDW = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_AVGVAL5_EXCLUDE_DW, Nothing)
                End If
            Catch Exp As Exception
            End Try
            Try
                ' The literal key must match the one ExcludeFilter writes, or saved flags are
                ' never read back.
                If Controller.GetParameter("ExcludeDR", Nothing) <> "" Then
                    wcCompareAvgVol1.ExcludeDR = Controller.GetParameter("ExcludeDR", Nothing)
                End If
            Catch Exp As Exception
            End Try
            Try
                If Controller.GetParameter("ExcludeW", Nothing) <> "" Then
                    wcCompareAvgVol1.ExcludeW = Controller.GetParameter("ExcludeW", Nothing)
                End If
            Catch Exp As Exception
            End Try
            Try
                If Controller.GetParameter("ExcludeETF", Nothing) <> "" Then
                    wcCompareAvgVol1.ExcludeETF = Controller.GetParameter("ExcludeETF", Nothing)
                End If
            Catch Exp As Exception
            End Try

            Dim AvgVal5 As String
            Dim PCMPR As String
            Dim PBuyVol As String
            Dim PSellVol As String
            Dim PChg As String
            Dim sFirstLoad As String
            Dim sPChgSymbol As String


            ' Unlike the exclude flags, these values are assigned without an emptiness check, so
            ' whatever GetParameter returns for an unsaved key reaches the control.
            AvgVal5 = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_AVGVAL5_VALUE, Nothing)
            PCMPR = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_PCMPR, Nothing)
            PBuyVol = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_PBUY_VOL, Nothing)
            PSellVol = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_PSELL_VOL, Nothing)
            PChg = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_PCHG, Nothing)

            sFirstLoad = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FIRST_LOAD, Nothing)
            sPChgSymbol = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_PCHG_SYMBOL, Nothing)
            ' ItemChange stores True under TEXT_FIRST_LOAD, so any module whose filters were
            ' changed once loads with bFirstLoad False; a module never edited keeps the control's
            ' default.
            If sFirstLoad <> "" Then
                wcCompareAvgVol1.bFirstLoad = False
            End If
            wcCompareAvgVol1.AvgVal5 = AvgVal5
            wcCompareAvgVol1.PCMPR = PCMPR
            wcCompareAvgVol1.PBuyVol = PBuyVol
            wcCompareAvgVol1.PSellVol = PSellVol
            wcCompareAvgVol1.PChg = PChg
            wcCompareAvgVol1.PChgSymbol = sPChgSymbol

            wcCompareAvgVol1.LoadControl()
        Catch ex As Exception

            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Runs from the LoadComplete handler. The permission check only happens while ToolButton is
    ''' Nothing, so once the remark button is added it is not removed if permissions later change.
    ''' </summary>
    Private Sub SetShowDescriptionText()
        Try
            If ToolButton Is Nothing Then
                If wcCompareAvgVol1.DisplayAdvanceMode = prjCompareAVGVol.enumPermission.NOT_ALLOW Then
                    Exit Sub
                End If
                ToolButton = New ButtonItem
                With ToolButton
                    .Text = "* Remark : Excluding stock having average value 5 consecutive days < Bt 10 Million."
                    .isCheckbox = True
                    .isTitleText = True
                    .BackColor = Drawing.Color.Empty
                    .BorderColor = Drawing.Color.Empty
                    .FontOfText = New Font("Arial", 8)
                    .ForeColor = MainColor.FontRemark
                End With

                ' ListButtons receives the same instance that ToolButton holds, which is what
                ' stops duplicates on later calls.
                Me.ListButtons.Add(ToolButton)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Adds nothing to the base handling; menu clicks behave as in frmMainModule.
    ''' </summary>
    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)

    End Sub

    ''' <summary>
    ''' Empty override: this module does nothing when autocomplete or flash updates are pushed to
    ''' it.
    ''' </summary>
    Public Overrides Sub UpdateAutoComplete()

    End Sub

    Public Overrides Sub UpdateFlash()

    End Sub
    ''' <summary>
    ''' The guard lets this run safely when called before NewControl; the global volume option
    ''' passes through ConvertFlagOption before it reaches the control.
    ''' </summary>
    Public Overrides Sub UpdateDisplayVolume()
        If Not wcCompareAvgVol1 Is Nothing Then
            wcCompareAvgVol1.DisplayVolume = ConvertFlagOption(MainGeneral.DisplayVolume)
        End If

    End Sub

    ''' <summary>
    ''' Applies the controller's own colours, font and link flags, then marks each enabled link with
    ''' image 3 in the link menu. Menu items are matched by their display text, so an item whose
    ''' text differs from the resource strings is left alone.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcCompareAvgVol1 Is Nothing Then Exit Sub
            UpdateDisplayVolume()
            ' FromHtml throws on a colour string it cannot parse; the catch then logs it and skips
            ' the font and link updates that follow.
            wcCompareAvgVol1.BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
            wcCompareAvgVol1.GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)
            wcCompareAvgVol1.FontSize = Controller.FontSize
            wcCompareAvgVol1.FontName = Controller.FontName

            formLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4


            For Each item As ToolStripItem In LinkToolStripMenuItem.DropDownItems

                Select Case item.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If formLink Then
                            item.Image = ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 Then
                            item.Image = ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 Then
                            item.Image = ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 Then
                            item.Image = ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If
                End Select


            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Pushes the global palette onto the control. BgColor and GridColor are also set from the
    ''' controller in RefreshProperties, so whichever of the two runs last decides those colours.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcCompareAvgVol1 Is Nothing Then Exit Sub
            With wcCompareAvgVol1
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .DownColor = MainColor.Down
                .AverageColor = MainColor.Avg
                .VolumeColor = MainColor.Volume
                .ValueColor = MainColor.Value
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .CeilingColor = MainColor.Ceiling
                .FloorColor = MainColor.Floor

                .HeaderBgColor = MainColor.HeaderBg
                .SortHeaderBgColor = MainColor.SortHeaderBg

                .FontHeaderColor = MainColor.FontHeader
                .FontRemarkColor = MainColor.FontRemark


                .TextBoxBgColor = MainColor.BgColorTextBox
                .TextBoxForeColor = MainColor.FontColorTextBox


                .ToolStripBgColor = MainColor.BgColorToolStrip
                .ToolStripForeColor = MainColor.FontColorToolStrip
                .ToolStripRenderMode = MainColor.RenderModeClient


            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' The clone item is looked up by its resource key on the control's menu and disabled, so this
    ''' module cannot be cloned from the context menu.
    ''' </summary>
    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
        wcCompareAvgVol1.ContextMenuStrip.Items(My.Resources.resContextMenu.TEXT_MENU_CLONE).Enabled = False

    End Sub

    ''' <summary>
    ''' The control's DisableLoading and EnableLoading events map directly to the host's hide and
    ''' show loading indicators.
    ''' </summary>
    Private Sub wcCompareAvgVol1_DisableLoading() Handles wcCompareAvgVol1.DisableLoading
        SetHideLoading()
    End Sub

    Private Sub wcCompareAvgVol1_EnableLoading() Handles wcCompareAvgVol1.EnableLoading
        SetShowLoading()
    End Sub


    ''' <summary>
    ''' Tooltip state is forwarded to mdiPortal. MouseOverColumn below passes the control's
    ''' PictureBox so the portal can place the tooltip over it.
    ''' </summary>
    Private Sub wcCompareAvgVol1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcCompareAvgVol1.MouseLeaveColumn
        Try
            If Not wcCompareAvgVol1 Is Nothing Then
                mdiPortal.MouseLeaveColumn(bTooltimActive)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcCompareAvgVol1_MouseOverColumn(ByVal strColumn As String) Handles wcCompareAvgVol1.MouseOverColumn
        Try
            If Not wcCompareAvgVol1 Is Nothing Then
                mdiPortal.MouseOverColumn(wcCompareAvgVol1.PictureBox, strColumn)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' The base handler is bound straight to the control's OpenWith event, so opening a symbol with
    ''' another module behaves as in frmMainModule.
    ''' </summary>
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcCompareAvgVol1.OpenWith
        MyBase.SetValue_OpenWith(Symbol)
    End Sub


    Private Sub wcCompareAvgVol1_Activated() Handles wcCompareAvgVol1.Activated
        Active()
    End Sub

    ''' <summary>
    ''' Double-clicking column 6 opens a graph for the row's symbol. Column 7 sends the symbol to a
    ''' linked module; links are checked in order 1 to 4 and the first enabled one wins, so with
    ''' links 2 and 3 on, LinkModuleNumber becomes 2. An empty symbol does nothing.
    ''' </summary>
    Private Sub wcCompareAvgVol1_DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer) Handles wcCompareAvgVol1.DoubleClickColumn


        If Symbol <> "" AndAlso Col = 6 Then
            mdiPortal.OpenGraph(Symbol)
        ElseIf Symbol <> "" AndAlso Col = 7 Then

            If FormLink Then
                LinkModuleNumber = 1
            ElseIf formLink2 Then
                LinkModuleNumber = 2
            ElseIf FormLink3 Then
                LinkModuleNumber = 3
            ElseIf formLink4 Then
                LinkModuleNumber = 4
            Else
                LinkModuleNumber = -1
            End If
            ' When no link is enabled, or the send worker is still busy, the symbol is dropped
            ' silently. Otherwise the worker gets a "SET;symbol" argument, for example "SET;ABC".
            If LinkModuleNumber <> -1 AndAlso mdiPortal.bgWorkerSendSymbolLink.IsBusy = False Then
                Dim sArg As String = ""

                sArg = "SET"
                mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync(sArg & ";" & Symbol)
            End If

        End If

    End Sub

    Private Sub wcCompareAvgVol1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcCompareAvgVol1.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    Public Overrides Sub Active()
        MyBase.Active()
    End Sub

    Public Overrides Sub Deactive()
        MyBase.Deactive()

    End Sub

    ''' <summary>
    ''' Base LoadComplete handling runs first, then the remark button is added if permitted.
    ''' </summary>
    Private Sub wcCompareAvgVol1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcCompareAvgVol1.LoadComplete
        LoadComplete(Symbol, TypeSymbol)

        SetShowDescriptionText()
    End Sub

    Private Sub wcCompareAvgVol1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcCompareAvgVol1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub

    Private Sub wcCompareAvgVol1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcCompareAvgVol1.StartGetWs
        StartGetWs(Symbol, TypeSymbol)
    End Sub

    ''' <summary>
    ''' Saves the six filter values the user picked, plus True under TEXT_FIRST_LOAD, under the keys
    ''' LoadTemplate reads, so the next load restores them and treats the module as not
    ''' first-loaded.
    ''' </summary>
    Private Sub wcCompareAvgVol1_ItemChange(ByVal strAvgVal5 As String, ByVal strPCMPR As String, ByVal strPBuyVol As String, ByVal strPSellVol As String, ByVal strPChg As String, ByVal strPChgSymbol As String) Handles wcCompareAvgVol1.ItemChange
        If Not wcCompareAvgVol1 Is Nothing AndAlso Not Controller Is Nothing Then
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_AVGVAL5_VALUE, strAvgVal5)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_PCMPR, strPCMPR)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_PBUY_VOL, strPBuyVol)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_PSELL_VOL, strPSellVol)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_PCHG, strPChg)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FIRST_LOAD, True)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_PCHG_SYMBOL, strPChgSymbol)
        End If


    End Sub

    Private Sub CompareAvgVol_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
    End Sub

    ''' <summary>
    ''' Saves the four exclude flags for LoadTemplate to read back. The three literal keys must stay
    ''' identical to those in LoadTemplate. Exceptions here are swallowed without being logged.
    ''' </summary>
    Private Sub wcCompareAvgVol1_ExcludeFilter(ByVal bExcludeDW As Boolean, ByVal bExcludeDR As Boolean, ByVal bExcludeW As Boolean, ByVal bExcludeETF As Boolean) Handles wcCompareAvgVol1.ExcludeFilter
        Try
            If Not wcCompareAvgVol1 Is Nothing AndAlso Not Controller Is Nothing Then
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_AVGVAL5_EXCLUDE_DW, bExcludeDW)
                Controller.SetParameter("ExcludeDR", bExcludeDR)
                Controller.SetParameter("ExcludeW", bExcludeW)
                Controller.SetParameter("ExcludeETF", bExcludeETF)

            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
