''' <summary>
''' Hosts a ranking control inside a module window derived from frmMainModule and relays the
''' control's events to the base form, the main application window or the portal. NewControl builds
''' the control and registers it with the base. Assigning Controller then calls LoadTemplate, but
''' only when Authorize is true. LoadTemplate restores the saved AvgVal5 value before the control
''' loads, and the ItemChange handler writes changes back, so the value round-trips through the
''' controller's parameters. RefreshProperties applies per-module settings from the controller,
''' while UpdateColor applies the shared MainColor palette. Most members catch exceptions and log
''' them instead of rethrowing.
''' </summary>
Public Class XDRanking
    Inherits frmMainModule

    Public Overrides Sub NewControl()
        Try
            With Me
                ' The control receives the user ID, proxy, HTTP, SOAP, keep-alive, timeout and URL
                ' settings from MainConfig, so it makes its own web service calls with the
                ' portal's connection settings.
                .wcXDRanking = New TorneRel.Windows.Forms.XDRanking.wcXDRanking()
                .wcXDRanking.Name = "wcVolumeAtPrice1"
                .wcXDRanking.KeyAuth = MainConfig.UserID
                .wcXDRanking.SetIProxy = MainConfig.Myproxy
                .wcXDRanking.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcXDRanking.SetMyKeepAlive = MainConfig.KeepAlive
                .wcXDRanking.SetMySoapVersion = MainConfig.SoapVersion
                .wcXDRanking.SetMyTimeOut = MainConfig.TimeoutWS
                .wcXDRanking.Url = MainConfig.WebService
                ' The context menu is attached to the control before MyBase.AddContextMenu runs,
                ' so the base sets up the same strip the control shows.
                .wcXDRanking.ContextMenuStrip = Me.ContextMenuStrip1
                .wcXDRanking.Dock = DockStyle.Fill
                .AddControl(.wcXDRanking)
                Me.RefControl = .wcXDRanking
                MyBase.AddContextMenu()
                .AllowDrop = False
                ' This has to follow the control's creation, because AddSetColorControls reads the
                ' control's ToolStrip and ToolStripTextBox.
                AddSetColorControls()
            End With
        Catch ex As Exception
            ' The log entry joins declaring type, method signature, message and
            ' GetErrorLineNumber. The exception is swallowed, so a failure part-way skips the
            ' remaining setup steps without the caller knowing.
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Property Controller() As ModuleController
        Get
            Return (MyBase.Controller)
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            ' Without authorization the controller is stored but no template is loaded.
            If Me.Authorize Then
                LoadTemplate()
            End If
        End Set
    End Property

#Region "notice change color or font"
    Public Sub AddSetColorControls()
        Try
            ' Fresh lists are created on every call, so calling this again replaces the
            ' registration instead of adding duplicates. Each list then holds exactly one item
            ' from the hosted control.
            ControlToolStrips = New System.Collections.Generic.List(Of System.Windows.Forms.ToolStrip)
            ControlToolStrips.Add(wcXDRanking.ToolStrip)

            ControlToolStripTextBoxs = New System.Collections.Generic.List(Of System.Windows.Forms.ToolStripTextBox)
            ControlToolStripTextBoxs.Add(Me.wcXDRanking.ToolStripTextBox)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Left empty for this module, so a call to UpdateAutoComplete does nothing.
    ''' </summary>
    Public Overrides Sub UpdateAutoComplete()

    End Sub

    ''' <summary>
    ''' Left empty for this module, so a call to UpdateFlash does nothing.
    ''' </summary>
    Public Overrides Sub UpdateFlash()

    End Sub

    ''' <summary>
    ''' Left empty, so the call to UpdateDisplayVolume in RefreshProperties has no effect.
    ''' </summary>
    Public Overrides Sub UpdateDisplayVolume()

    End Sub

    Public Overrides Sub RefreshProperties()
        Try
            ' Returns quietly when NewControl has not created the control yet.
            If wcXDRanking Is Nothing Then Exit Sub
            Me.UpdateDisplayVolume()
            ' FromHtml accepts strings such as "#000000" or a named color. An unparsable value
            ' throws, and the remaining settings, including the link flags, are then skipped.
            wcXDRanking.BgColor = ColorTranslator.FromHtml(Me.Controller.BgColor)
            wcXDRanking.GridColor = ColorTranslator.FromHtml(Me.Controller.GridColor)
            ' CInt turns a font size of "9" into 9. A non-numeric value throws into the catch.
            wcXDRanking.FontSize = CInt(Me.Controller.FontSize)
            wcXDRanking.FontName = Me.Controller.FontName
            Me.FormLink = Me.Controller.Link1
            Me.FormLink2 = Me.Controller.Link2
            Me.FormLink3 = Me.Controller.Link3
            Me.FormLink4 = Me.Controller.Link4
            ' Menu entries are matched by their displayed text against resource strings. An
            ' enabled link gets image 3 from ImageList1 and a disabled one gets no image; entries
            ' with any other text are left unchanged.
            For Each ToolStripMenuItem1 As ToolStripItem In Me.LinkToolStripMenuItem.DropDownItems
                Select Case ToolStripMenuItem1.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If Me.FormLink Then
                            ToolStripMenuItem1.Image = Me.ImageList1.Images(3)
                        Else
                            ToolStripMenuItem1.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If Me.FormLink2 Then
                            ToolStripMenuItem1.Image = Me.ImageList1.Images(3)
                        Else
                            ToolStripMenuItem1.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If Me.FormLink3 Then
                            ToolStripMenuItem1.Image = Me.ImageList1.Images(3)
                        Else
                            ToolStripMenuItem1.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If Me.FormLink4 Then
                            ToolStripMenuItem1.Image = Me.ImageList1.Images(3)
                        Else
                            ToolStripMenuItem1.Image = Nothing
                        End If
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' SortHeaderBg feeds both HeaderSortColor and SortBgColor, so the two always follow the same
    ''' palette entry.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcXDRanking Is Nothing Then Exit Sub
            With wcXDRanking
                .AvgColor = MainColor.Avg
                .ValueColor = MainColor.Value
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .HeaderBgColor = MainColor.HeaderBg
                .HeaderSortColor = MainColor.SortHeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .NormalColor = MainColor.Normal
                .DateTimeColor = MainColor.DateTime
                .PrevColor = MainColor.Prev
                .TextBoxBgColor = MainColor.BgColorTextBox
                .FontTextBoxColor = MainColor.FontColorTextBox
                .ToolStripBgColor = MainColor.BgColorToolStrip
                .FontColorToolStrip = MainColor.FontColorToolStrip
                .ToolStripRenderMode = MainColor.RenderModeClient
                .SortBgColor = MainColor.SortHeaderBg
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Overrides Sub LoadTemplate()
        Try
            ' In VB a Nothing string compares equal to "", so the test below skips both a missing
            ' and an empty parameter and keeps the control's own AvgVal5.
            Dim strAvgVal5 As String = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_AVGVAL5_VALUE, Nothing)
            If strAvgVal5 <> "" Then
                wcXDRanking.AvgVal5 = strAvgVal5
            End If
            ' LoadControl runs after AvgVal5 is assigned, so the first load uses the restored
            ' value. There is no null check here, so if the control does not exist yet the call
            ' fails and is only logged.
            wcXDRanking.LoadControl()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcXDRanking_Activated() Handles wcXDRanking.Activated
        MyBase.Active()
    End Sub

    ''' <summary>
    ''' This handler and EnableLoading let the control switch the window's loading indicator off and
    ''' on during its requests.
    ''' </summary>
    Private Sub wcXDRanking_DisableLoading() Handles wcXDRanking.DisableLoading
        If Me.wcXDRanking Is Nothing Then Exit Sub
        Me.SetHideLoading()
    End Sub

    Private Sub wcXDRanking_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcXDRanking.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    Private Sub wcXDRanking_EnableLoading() Handles wcXDRanking.EnableLoading
        If Me.wcXDRanking Is Nothing Then Exit Sub
        Me.SetShowLoading()
    End Sub

    ''' <summary>
    ''' Storing the new value under the same key that LoadTemplate reads makes the selection survive
    ''' the next template load.
    ''' </summary>
    Private Sub wcXDRanking_ItemChange(ByVal strAvgVal5 As String) Handles wcXDRanking.ItemChange
        Try
            Me.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_AVGVAL5_VALUE, strAvgVal5)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcXDRanking_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcXDRanking.LoadComplete
        Me.LoadComplete(Symbol, TypeSymbol)
    End Sub

    Private Sub wcXDRanking_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcXDRanking.MouseLeaveColumn
        If Me.wcXDRanking Is Nothing Then Exit Sub
        ' The flag from the control passes unchanged to the portal's tooltip handling.
        mdiPortal.MouseLeaveColumn(bTooltimActive)
    End Sub

    ''' <summary>
    ''' The control's PictureBox goes along as the anchor for the portal's column tooltip.
    ''' </summary>
    Private Sub wcXDRanking_MouseOverColumn(ByVal strColumn As String) Handles wcXDRanking.MouseOverColumn
        If Me.wcXDRanking Is Nothing Then Exit Sub
        mdiPortal.MouseOverColumn(Me.wcXDRanking.PictureBox, strColumn)
    End Sub

    Private Sub wcXDRanking_OpenWith(ByVal Symbol As String) Handles wcXDRanking.OpenWith
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    Private Sub wcXDRanking_SendErrorMsg(ByVal strMethod As String, ByVal strErrorMsg As String) Handles wcXDRanking.SendErrorMsg
        Me.SendErrorMsg(strMethod, strErrorMsg)
    End Sub

    ''' <summary>
    ''' The start of a web service request and the LoadComplete handler report the symbol and its
    ''' type to the base module, so the base can track each load from start to finish.
    ''' </summary>
    Private Sub wcXDRanking_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcXDRanking.StartGetWs
        Me.StartGetWs(Symbol, TypeSymbol)
    End Sub

End Class
