' Hosts a grid control that shows one of three market views (foreign index, foreign exchange or
' commodities) and switches between them according to the user's permissions. NewControl must run
' first: it creates and configures wcForeign1, and LoadTemplate returns at once while that field
' is Nothing. Assigning Controller then runs LoadTemplate. LoadTemplate picks a view from the
' saved button parameter or the controller's feature type, writes the choice back as a parameter,
' sets the caption and finally loads the control. The toolbar buttons switch views later by the
' same route. strFeatureType holds the current view until wcForeign1_LoadComplete copies it to the
' controller once data has arrived, and the grid's other events are passed on to the portal and
' main form.
Imports System.Reflection
Imports prjForeign
Imports TorneRel.Windows.Forms
Imports TorneRel.Libraries.Serialization

Public Class Foreign
    Inherits SmartPortal.frmMainModule

    ''' <summary>
    ''' Despite its prefix, this holds a FeatureType value rather than a string. It stays None until
    ''' a view is chosen, and wcForeign1_LoadComplete publishes it only when it is not None.
    ''' </summary>
    Dim strFeatureType As FeatureType = FeatureType.None

    ''' <summary>
    ''' Builds the grid control, copies connection settings and the user id from MainConfig into it,
    ''' and adds it together with the hidden authorization panel. Any exception is written to the
    ''' log and not rethrown, so the form can be left only partly built.
    ''' </summary>
    Public Overrides Sub NewControl()

        Try
            InitializeComponent()
            With Me
                wcForeign1 = New prjForeign.wcForeign()
                wcForeign1.Name = "wcForeign1"
                wcForeign1.KeyAuth = MainConfig.UserID

                ' The proxy, HTTP, keep-alive, SOAP and timeout settings and the service URL are
                ' all set before the control is added or loaded.
                wcForeign1.SetIProxy = MainConfig.Myproxy
                wcForeign1.SetMyHttpVersion = MainConfig.ProtocalVersion
                wcForeign1.SetMyKeepAlive = MainConfig.KeepAlive
                wcForeign1.SetMySoapVersion = MainConfig.SoapVersion
                wcForeign1.SetMyTimeOut = MainConfig.TimeoutWS
                wcForeign1.URL = MainConfig.WebService
                wcForeign1.ContextMenuStrip = ContextMenuStrip1
                .AddControl(Me.wcForeign1)
                .AddControl(Me.pnlAuthorize)
                ' The panel starts hidden. It appears only when ShowPnlAuthorize finds that the
                ' selected view is not permitted.
                Me.pnlAuthorize.Visible = False
                .RefControl = wcForeign1
                wcForeign1.Dock = DockStyle.Fill
                ' Each of the three grids starts below the toolbar. For example, a button height
                ' of 25 gives a TopPos of 29, the same offset ShowPnlAuthorize uses for the panel.
                wcForeign1.oGridIndex.TopPos = ToolStripButtonForeign3.Height + 4
                wcForeign1.oGridExChg.TopPos = ToolStripButtonForeign3.Height + 4
                wcForeign1.oGridComm.TopPos = ToolStripButtonForeign3.Height + 4

                AddContextMenu()
                UseQueue(1, False)
                .AllowDrop = False
                ' The toolbar is registered last, and only when Authorize is true.
                AddToolStrip()
            End With
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try


    End Sub

    ''' <summary>
    ''' When Authorize is true, ControlToolStrips is replaced with a new list that holds only
    ''' ToolStripForeign. When it is false, the list is left as it was.
    ''' </summary>
    Private Sub AddToolStrip()
        Try
            If Authorize Then
                ControlToolStrips = New List(Of ToolStrip)
                ControlToolStrips.Add(ToolStripForeign)
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Kept out of XML serialization. The setter stores the value in the base class before it calls
    ''' LoadTemplate, because LoadTemplate reads its parameters and feature type through
    ''' Me.Controller.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Overrides Property Controller As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(value As ModuleController)
            MyBase.Controller = value
            LoadTemplate()
        End Set
    End Property

    ''' <summary>
    ''' Passes the tooltip state to the portal. The check on wcForeign1 skips forwarding if the
    ''' control has not been created.
    ''' </summary>
    Private Sub wcForeign1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcForeign1.MouseLeaveColumn

        Try
            If wcForeign1 IsNot Nothing Then

                mdiPortal.MouseLeaveColumn(bTooltimActive)

            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try


    End Sub

    ''' <summary>
    ''' Passes the hovered column name to the portal, along with the control's picture box so the
    ''' portal has something to anchor the hover display to.
    ''' </summary>
    Private Sub wcForeign1_MouseOverColumn(ByVal strColumn As String) Handles wcForeign1.MouseOverColumn
        Try
            If wcForeign1 IsNot Nothing Then

                mdiPortal.MouseOverColumn(wcForeign1.PictureBox, strColumn)

            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub


    ''' <summary>
    ''' Disables the volume-analysis and fundamental menu items before the base class handles the
    ''' OpenWith request for the symbol.
    ''' </summary>
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcForeign1.OpenWith
        Me.VolumeAnalysisToolStripMenuItem.Enabled = False
        Me.FundamentalToolStripMenuItem.Enabled = False
        Call MyBase.SetValue_OpenWith(Symbol)
    End Sub

    ''' <summary>
    ''' Maps a view name, matched without regard to case, to the feature type, window caption and
    ''' the single checked button. Nothing is treated as an empty string. A non-empty name that
    ''' matches no case changes neither the state nor the buttons, but the current Me.Text is still
    ''' pushed to the controller caption and the form title below.
    ''' </summary>
    Private Sub SetForeignType(ByVal strForeignType As String)

        Dim str As String = If(strForeignType, "").ToLower()
        Select Case str

            Case "foreignindex"
                Me.strFeatureType = FeatureType.ForeignIndex
                Me.Text = GetWindowCaption(FeatureType.ForeignIndex)
                ToolStripButtonForeign1.Checked = True
                ToolStripButtonForeign2.Checked = False
                ToolStripButtonForeign3.Checked = False

            Case "foreignexchange"
                Me.strFeatureType = FeatureType.ForeignExchange
                Me.Text = GetWindowCaption(FeatureType.ForeignExchange)
                ToolStripButtonForeign1.Checked = False
                ToolStripButtonForeign2.Checked = True
                ToolStripButtonForeign3.Checked = False

            Case "commodities"
                Me.strFeatureType = FeatureType.Commodities
                Me.Text = GetWindowCaption(FeatureType.Commodities)
                ToolStripButtonForeign1.Checked = False
                ToolStripButtonForeign2.Checked = False
                ToolStripButtonForeign3.Checked = True

            ' With no name, the form's own FeatureTypeID decides the view. Any value other than
            ' the three views falls back to ForeignIndex.
            Case ""
                If Me.FeatureTypeID = FeatureType.ForeignIndex Then

                    Me.strFeatureType = FeatureType.ForeignIndex
                    Me.Text = GetWindowCaption(FeatureType.ForeignIndex)
                    ToolStripButtonForeign1.Checked = True
                    ToolStripButtonForeign2.Checked = False
                    ToolStripButtonForeign3.Checked = False

                ElseIf Me.FeatureTypeID = FeatureType.ForeignExchange Then

                    Me.strFeatureType = FeatureType.ForeignExchange
                    Me.Text = GetWindowCaption(FeatureType.ForeignExchange)
                    ToolStripButtonForeign1.Checked = False
                    ToolStripButtonForeign2.Checked = True
                    ToolStripButtonForeign3.Checked = False

                ElseIf Me.FeatureTypeID = FeatureType.Commodities Then

                    Me.strFeatureType = FeatureType.Commodities
                    Me.Text = GetWindowCaption(FeatureType.Commodities)
                    ToolStripButtonForeign1.Checked = False
                    ToolStripButtonForeign2.Checked = False
                    ToolStripButtonForeign3.Checked = True
                Else

                    Me.strFeatureType = FeatureType.ForeignIndex
                    Me.Text = GetWindowCaption(FeatureType.ForeignIndex)
                    ToolStripButtonForeign1.Checked = True
                    ToolStripButtonForeign2.Checked = False
                    ToolStripButtonForeign3.Checked = False

                End If

        End Select
        ' This runs for every input, including names that matched no case.
        Me.Controller.Caption = Me.Text
        Me.SetTextForm(Me.Text)

    End Sub

    ''' <summary>
    ''' Returns early until NewControl has created the grid. If no button was saved, the view comes
    ''' from Controller.FeatureTypeId, but only when that feature is permitted. The chosen name is
    ''' then saved, so later loads take the second branch. If nothing permitted matches, the panel
    ''' is shown and no type or parameter is set. If a name was saved, it is trimmed and lower-cased
    ''' before comparison; for example "ForeignExchange" with exchange permission calls
    ''' SetForeignExChange.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            If wcForeign1 Is Nothing Then Return
            Dim ButtonSelected As String = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_BUTTON_SELECTED, Nothing)
            ' The permission flags are set on the control before LoadControl runs at the end of
            ' this method.
            CheckAuthorize()
            If Trim(ButtonSelected) = "" Then

                If dictPermission.ContainsKey(FeatureType.ForeignIndex) AndAlso Me.Controller.FeatureTypeId = FeatureType.ForeignIndex Then

                    wcForeign1.TypeForeign = prjForeign.ForeignType.Index
                    ToolStripButtonForeign1.Checked = True
                    ToolStripButtonForeign2.Checked = False
                    ToolStripButtonForeign3.Checked = False
                    Me.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_BUTTON_SELECTED, "foreignindex")
                ElseIf dictPermission.ContainsKey(FeatureType.ForeignExchange) AndAlso Me.Controller.FeatureTypeId = FeatureType.ForeignExchange Then

                    wcForeign1.TypeForeign = prjForeign.ForeignType.Exchange
                    ToolStripButtonForeign1.Checked = False
                    ToolStripButtonForeign2.Checked = True
                    ToolStripButtonForeign3.Checked = False
                    Me.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_BUTTON_SELECTED, "foreignexchange")

                ElseIf dictPermission.ContainsKey(FeatureType.Commodities) AndAlso Me.Controller.FeatureTypeId = FeatureType.Commodities Then

                    wcForeign1.TypeForeign = prjForeign.ForeignType.Commod
                    ToolStripButtonForeign1.Checked = False
                    ToolStripButtonForeign2.Checked = False
                    ToolStripButtonForeign3.Checked = True
                    Me.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_BUTTON_SELECTED, "commodities")

                Else

                    ' Only the panel is shown here. TypeForeign stays as it was and no button name
                    ' is saved, so the next load repeats this check.
                    Call ShowPnlAuthorize()

                End If
                ' ButtonSelected is still empty on this path, so SetForeignType falls back to the
                ' form's FeatureTypeID to set the caption and buttons.
                Call SetForeignType(ButtonSelected)
            Else
                If Trim(ButtonSelected).ToLower() = "foreignindex" AndAlso
                    dictPermission.ContainsKey(FeatureType.ForeignIndex) Then
                    Call SetForeignIndex()
                ElseIf Trim(ButtonSelected).ToLower() = "foreignexchange" AndAlso
                    dictPermission.ContainsKey(FeatureType.ForeignExchange) Then
                    Call SetForeignExChange()
                ElseIf Trim(ButtonSelected).ToLower() = "commodities" AndAlso
                    dictPermission.ContainsKey(FeatureType.Commodities) Then
                    Call SetForeignCommod()
                Else
                    Call ShowPnlAuthorize()
                End If
                Call SetForeignType(ButtonSelected)
            End If

            ' This fills SupportSymbolPrefixForeignIndex, which must be copied into the control
            ' before LoadControl.
            Call GetSupportSymbolPrefixForeignIndex()
            wcForeign1.SymbolPrefixForeignIndex = SupportSymbolPrefixForeignIndex

            ' Runs last, after the type, permission flags and symbol prefix have all been set.
            wcForeign1.LoadControl()

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Sets a flag on the control for each of the three features present in dictPermission. Flags
    ''' are only ever set to True here, so a flag already True is never cleared by this method.
    ''' </summary>
    Private Sub CheckAuthorize()
        If wcForeign1 IsNot Nothing Then

            If dictPermission.ContainsKey(FeatureType.ForeignIndex) Then
                wcForeign1.bForIdxAuth = True
            End If
            If dictPermission.ContainsKey(FeatureType.ForeignExchange) Then
                wcForeign1.bForExChgAuth = True
            End If
            If dictPermission.ContainsKey(FeatureType.Commodities) Then
                wcForeign1.bForCommAuth = True
            End If

        End If
    End Sub

    ''' <summary>
    ''' Places the panel directly under the toolbar, at the same offset as the grids, and brings it
    ''' in front of the grid. wcForeign1_Resize keeps its size matched to the control. Nothing
    ''' happens while wcForeign1 is Nothing.
    ''' </summary>
    Private Sub ShowPnlAuthorize()

        Try

            If wcForeign1 IsNot Nothing Then

                pnlAuthorize.Top = ToolStripButtonForeign3.Height + 4
                pnlAuthorize.Left = 0
                pnlAuthorize.Visible = True
                Me.pnlAuthorize.BringToFront()

            End If

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Converts the controller's HTML colour strings with ColorTranslator.FromHtml, so "#000000"
    ''' becomes black, and copies the font settings. It then marks each link menu item by its
    ''' displayed text: image 3 of ImageList1 when that link is on, no image when it is off. Items
    ''' whose text matches none of the four resource strings are left unchanged.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcForeign1 IsNot Nothing Then
                wcForeign1.BgColor = ColorTranslator.FromHtml(Controller.BgColor)
                wcForeign1.GridColor = ColorTranslator.FromHtml(Controller.GridColor)
                wcForeign1.FontSize = Controller.FontSize
                wcForeign1.FontName = Controller.FontName

                FormLink = Controller.Link1
                FormLink2 = Controller.Link2
                FormLink3 = Controller.Link3
                FormLink4 = Controller.Link4

                For Each item As ToolStripItem In LinkToolStripMenuItem.DropDownItems

                    Select Case item.Text
                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                            If FormLink Then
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
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Left empty, so this form has no autocomplete data to refresh.
    ''' </summary>
    Public Overrides Sub UpdateAutoComplete()

    End Sub

    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub

    ''' <summary>
    ''' Copies the global palette into the control. The base call sits outside the Try, so it still
    ''' runs if an assignment throws. It does not run when wcForeign1 is Nothing, because Exit Sub
    ''' leaves the whole method.
    ''' </summary>
    Public Overrides Sub UpdateColor()

        Try

            If wcForeign1 Is Nothing Then Exit Sub

            With wcForeign1
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .DownColor = MainColor.Down
                .PrevColor = MainColor.Prev
                .DateTimeColor = MainColor.DateTime
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .FlashColor = MainColor.Flash
                .HeaderBgColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .NormalColor = MainColor.Normal
            End With
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        MyBase.UpdateColor()
    End Sub

    ''' <summary>
    ''' Opens a graph only for a double-click on column 6 whose cell text is not blank, using that
    ''' text as the symbol.
    ''' </summary>
    Private Sub wcForeign1_DoubleClickColumn(ByVal Text As String, ByVal Row As Integer, ByVal Col As Integer) Handles wcForeign1.DoubleClickColumn
        If Trim(Text) <> "" Then
            ' The string "6" is converted to a number to compare with the Integer Col, so only
            ' column index 6 matches.
            If Col = "6" Then
                mdiPortal.OpenGraph(Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns the global flash option into the control's Flash setting through ConvertFlagOption.
    ''' </summary>
    Public Overrides Sub UpdateFlash()
        If wcForeign1 Is Nothing Then Exit Sub
        wcForeign1.Flash = ConvertFlagOption(MainGeneral.Flash)
    End Sub

    Private Sub wcForeign1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcForeign1.SendErrorMsg
        Call SendErrorMsg(SubName, ErrorMsg)
    End Sub

    ''' <summary>
    ''' Runs the base LoadComplete first. Once a view has been chosen, it then records it as the
    ''' controller's FeatureTypeId and sets the title from the CStr form of strFeatureType, so the
    ''' saved feature matches the view that actually loaded.
    ''' </summary>
    Private Sub wcForeign1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcForeign1.LoadComplete
        Call LoadComplete(Symbol, TypeSymbol)
        If strFeatureType <> FeatureType.None AndAlso Trim(CStr(strFeatureType)) <> "" Then
            Dim str As String = GetWindowCaption(Trim(CStr(strFeatureType)))
            Me.Controller.FeatureTypeId = Me.strFeatureType
            Me.SetTextForm(str)
        End If
    End Sub

    ''' <summary>
    ''' Passes the start of a web-service fetch to the base handler unchanged.
    ''' </summary>
    Private Sub wcForeign1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcForeign1.StartGetWs
        Call StartGetWs(Symbol, TypeSymbol)
    End Sub


    ''' <summary>
    ''' Changes only the control's type. The caption, button checks and saved parameter are handled
    ''' by the callers.
    ''' </summary>
    Private Sub SetForeignIndex()
        Try
            If wcForeign1 IsNot Nothing Then
                wcForeign1.TypeForeign = prjForeign.ForeignType.Index
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' While the user holds any of the three permissions, the click is ignored until the control's
    ''' FlagGetWsComplete is true. A user with none of them has the flag forced to true, so the
    ''' click goes on to show the panel. The button, caption and saved "foreignindex" are updated
    ''' even without index permission. For example, a user with only exchange rights sees the panel,
    ''' and the next LoadTemplate shows it again.
    ''' </summary>
    Private Sub ToolStripButtonForeign1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonForeign1.Click
        If dictPermission.ContainsKey(FeatureType.ForeignIndex) OrElse _
           dictPermission.ContainsKey(FeatureType.Commodities) OrElse dictPermission.ContainsKey(FeatureType.ForeignExchange) Then
        Else
            wcForeign1.FlagGetWsComplete = True
        End If
        If wcForeign1.FlagGetWsComplete Then
            ToolStripButtonForeign1.Checked = True
            ToolStripButtonForeign2.Checked = False
            ToolStripButtonForeign3.Checked = False

            ' Both the controller's and the form's feature type are updated, so SetForeignType's
            ' fallback and the controller agree. Hiding the panel clears any earlier denial.
            If dictPermission.ContainsKey(FeatureType.ForeignIndex) Then
                Me.Controller.FeatureTypeId = FeatureType.ForeignIndex
                Me.FeatureTypeID = FeatureType.ForeignIndex
                Me.strFeatureType = FeatureType.ForeignIndex
                Me.pnlAuthorize.Visible = False
                Call SetForeignIndex()
            Else
                Call ShowPnlAuthorize()
            End If
            Me.Controller.Caption = GetWindowCaption(FeatureType.ForeignIndex)
            Me.SetTextForm(Me.Controller.Caption)
            Me.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_BUTTON_SELECTED, "foreignindex")
        End If
    End Sub


    ''' <summary>
    ''' Exchange counterpart of SetForeignIndex. It changes only the control's type.
    ''' </summary>
    Private Sub SetForeignExChange()

        Try
            If wcForeign1 IsNot Nothing Then
                wcForeign1.TypeForeign = prjForeign.ForeignType.Exchange
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the index button, checking exchange permission and saving "foreignexchange".
    ''' </summary>
    Private Sub ToolStripButtonForeign2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonForeign2.Click
        If dictPermission.ContainsKey(FeatureType.ForeignIndex) OrElse _
                   dictPermission.ContainsKey(FeatureType.Commodities) OrElse dictPermission.ContainsKey(FeatureType.ForeignExchange) Then
        Else
            wcForeign1.FlagGetWsComplete = True
        End If
        If wcForeign1.FlagGetWsComplete Then
            ToolStripButtonForeign1.Checked = False
            ToolStripButtonForeign2.Checked = True
            ToolStripButtonForeign3.Checked = False

            If dictPermission.ContainsKey(FeatureType.ForeignExchange) Then
                Me.Controller.FeatureTypeId = FeatureType.ForeignExchange
                Me.FeatureTypeID = FeatureType.ForeignExchange
                Me.strFeatureType = FeatureType.ForeignExchange
                Me.pnlAuthorize.Visible = False
                Call SetForeignExChange()
            Else
                Call ShowPnlAuthorize()
            End If
            Me.Controller.Caption = GetWindowCaption(FeatureType.ForeignExchange)
            Me.SetTextForm(Me.Controller.Caption)
            Me.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_BUTTON_SELECTED, "foreignexchange")
        End If
    End Sub

    ''' <summary>
    ''' Commodities counterpart of SetForeignIndex. It changes only the control's type.
    ''' </summary>
    Private Sub SetForeignCommod()
        Try
            If wcForeign1 IsNot Nothing Then
                wcForeign1.TypeForeign = prjForeign.ForeignType.Commod
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the index button, checking commodities permission and saving "commodities".
    ''' </summary>
    Private Sub ToolStripButtonForeign3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonForeign3.Click
        If dictPermission.ContainsKey(FeatureType.ForeignIndex) OrElse _
               dictPermission.ContainsKey(FeatureType.Commodities) OrElse dictPermission.ContainsKey(FeatureType.ForeignExchange) Then
        Else
            wcForeign1.FlagGetWsComplete = True
        End If
        If wcForeign1.FlagGetWsComplete Then
            ToolStripButtonForeign1.Checked = False
            ToolStripButtonForeign2.Checked = False
            ToolStripButtonForeign3.Checked = True
            If dictPermission.ContainsKey(FeatureType.Commodities) Then

                Me.Controller.FeatureTypeId = FeatureType.Commodities
                Me.FeatureTypeID = FeatureType.Commodities
                Me.strFeatureType = FeatureType.Commodities
                Me.pnlAuthorize.Visible = False
                Call SetForeignCommod()
            Else
                Call ShowPnlAuthorize()
            End If
            Me.Controller.Caption = GetWindowCaption(FeatureType.Commodities)
            Me.SetTextForm(Me.Controller.Caption)
            Me.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_BUTTON_SELECTED, "commodities")
        End If
    End Sub

    ''' <summary>
    ''' An empty URL is ignored. Any other URL is passed to DetectOpenLinkUrl.
    ''' </summary>
    Private Sub wcForeign1_OpenReference(ByVal Url As String) Handles wcForeign1.OpenReference
        If Url <> "" Then
            Call DetectOpenLinkUrl(Url)
        End If
    End Sub

    ''' <summary>
    ''' Passes the dragged symbol and its colour to the main application form.
    ''' </summary>
    Private Sub wcForeign1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcForeign1.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    ''' <summary>
    ''' Activates this form when the grid control reports it was activated.
    ''' </summary>
    Private Sub wcForeign1_Activated() Handles wcForeign1.Activated
        Me.Active()
    End Sub

    ''' <summary>
    ''' Clicking the toolbar also activates this form.
    ''' </summary>
    Private Sub ToolStripForeign_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripForeign.Click
        Me.Active()
    End Sub

    ''' <summary>
    ''' Keeps the panel the full width of the control and as tall as the space below its Top. For
    ''' example, a control 400 high with the panel's Top at 29 gives a panel height of 371.
    ''' </summary>
    Private Sub wcForeign1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles wcForeign1.Resize
        If wcForeign1 IsNot Nothing AndAlso pnlAuthorize IsNot Nothing Then
            Me.pnlAuthorize.Size = New Size(wcForeign1.Width, wcForeign1.Height - pnlAuthorize.Top)
        End If
    End Sub


End Class
