''' <summary>
''' Hosts a wcLastOddLot control inside the portal's module frame and keeps it in step with the
''' host's settings. NewControl builds the control from MainConfig connection values and docks it.
''' Assigning Controller then runs LoadTemplate, which asks the control to load, so NewControl has
''' to run before a Controller is assigned. RefreshProperties pushes this module's font, colors and
''' link flags from the Controller, while UpdateColor pushes the shared MainColor palette; whichever
''' runs last decides BgColor and GridColor. Events raised by the control are passed on to the host,
''' the main form or mdiPortal.
''' </summary>
Public Class LastOddLot
	Public Overrides Sub NewControl()
        Try
            With Me
                ' Each call replaces any earlier instance, and because the handlers below use
                ' Handles, they bind to whichever instance this field currently holds.
                .wcLastOddLot1 = New prjLastOddLot.wcLastOddLot()
                .wcLastOddLot1.Name = "wcLastOddLot1"
                ' All connection settings (credentials, proxy, HTTP and SOAP options, timeout,
                ' URL) come from MainConfig and are set before the control is added to the frame.
                .wcLastOddLot1.KeyAuth = MainConfig.UserID
                .wcLastOddLot1.SetIProxy = MainConfig.Myproxy
                .wcLastOddLot1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcLastOddLot1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcLastOddLot1.SetMySoapVersion = MainConfig.SoapVersion
                .wcLastOddLot1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcLastOddLot1.URL = MainConfig.WebService
                ' Sharing the host's ContextMenuStrip1 lets a right-click on the grid open the
                ' same menu whose link items RefreshProperties marks.
                .wcLastOddLot1.ContextMenuStrip = ContextMenuStrip1
                .wcLastOddLot1.Dock = DockStyle.Fill
                .AddControl(.wcLastOddLot1)
                ' RefControl is given the same instance, so the base class holds a reference to
                ' the hosted control.
                Me.RefControl = .wcLastOddLot1
                MyBase.AddContextMenu()
                .AllowDrop = False
            End With
        Catch ex As Exception
            ' A failure is logged with the declaring type, the method signature, the message and
            ' the line from GetErrorLineNumber; it is not rethrown, so a partly configured control
            ' can remain in place.
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString + _
                          " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    <System.Xml.Serialization.XmlIgnore()> _
	Public Overrides Property Controller() As ModuleController
		Get
			Return MyBase.Controller
		End Get
		Set(ByVal Value As ModuleController)
			' The base value is stored before LoadTemplate runs, so code reading Controller during
			' loading sees the new one; when Authorize is False the control is left unloaded.
			MyBase.Controller = Value
			If Me.Authorize Then
				Me.LoadTemplate()
			End If
		End Set
	End Property

	Public Overrides Sub LoadTemplate()
        ' Dereferences wcLastOddLot1 directly, so this throws if NewControl has not yet created
        ' the control.
        Me.wcLastOddLot1.LoadControl()
	End Sub

    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub
    Public Overrides Sub UpdateAutoComplete()

    End Sub

    Public Overrides Sub UpdateFlash()

    End Sub

    ''' <summary>
    ''' Refresh the control's property after changing
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub RefreshProperties()
        Try
            If Me.wcLastOddLot1 Is Nothing Then Exit Sub
            With Me.wcLastOddLot1
                ' FromHtml turns text such as "#FF0000" into a Color (opaque red here); an
                ' unparsable string throws, the catch logs it, and the link flags below are then
                ' not refreshed.
                .BgColor = System.Drawing.ColorTranslator.FromHtml(Me.Controller.BgColor)
                .GridColor = System.Drawing.ColorTranslator.FromHtml(Me.Controller.GridColor)
                .Fontsize = Me.Controller.FontSize
                .FontName = Me.Controller.FontName
            End With
            ' When change the properties
            Me.FormLink = Me.Controller.Link1
            Me.FormLink2 = Me.Controller.Link2
            Me.FormLink3 = Me.Controller.Link3
            Me.FormLink4 = Me.Controller.Link4

            For Each Item As ToolStripItem In Me.LinkToolStripMenuItem.DropDownItems
                ' Items are matched by their displayed text against the resource strings, so an
                ' item matching none of the four keeps its current image; image index 3 of
                ' ImageList1 is shown beside each enabled link and cleared for disabled ones.
                Select Case Item.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If Me.FormLink Then
                            Item.Image = Me.ImageList1.Images(3)
                        Else
                            Item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If Me.FormLink2 Then
                            Item.Image = Me.ImageList1.Images(3)
                        Else
                            Item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If Me.FormLink3 Then
                            Item.Image = Me.ImageList1.Images(3)
                        Else
                            Item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If Me.FormLink4 Then
                            Item.Image = Me.ImageList1.Images(3)
                        Else
                            Item.Image = Nothing
                        End If
                End Select
            Next

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString + _
                          " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub


	Public Overrides Sub UpdateColor()
        Try
            ' These colors come from the shared MainColor palette, not from this module's
            ' Controller.
            If Me.wcLastOddLot1 Is Nothing Then Exit Sub
            With Me.wcLastOddLot1
                .DateTimeColor = MainColor.DateTime
                .NormalColor = MainColor.Normal
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .ValueColor = MainColor.Value
                .VolumeColor = MainColor.Volume
                .HeaderBgColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
            End With

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString + _
                          " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
	End Sub

    Private Sub wcLastOddLot1_Disableloading() Handles wcLastOddLot1.Disableloading
        If Not Me.wcLastOddLot1 Is Nothing Then
            ' The Nothing check skips the loading indicator once the field has been cleared.
            Me.SetHideLoading()
        End If
    End Sub

    Private Sub wcLastOddLot1_EnableLoading() Handles wcLastOddLot1.EnableLoading
        If Not Me.wcLastOddLot1 Is Nothing Then
            Me.SetShowLoading()
        End If
    End Sub

    Private Sub wcLastOddLot1_Activated() Handles wcLastOddLot1.Activated
        Me.Active()
    End Sub

    Private Sub wcLastOddLot1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcLastOddLot1.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    Private Sub wcLastOddLot1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcLastOddLot1.LoadComplete
        Me.LoadComplete(Symbol, TypeSymbol)
    End Sub

    Private Sub wcLastOddLot1_OpenWith(ByVal Symbol As String) Handles wcLastOddLot1.OpenWith
        ' Calls the base implementation directly, so any override of SetValue_OpenWith is
        ' bypassed.
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    Private Sub wcLastOddLot1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcLastOddLot1.SendErrorMsg
        Me.SendErrorMsg(SubName, ErrorMsg)
    End Sub

    Private Sub wcLastOddLot1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcLastOddLot1.StartGetWs
        Me.StartGetWs(Symbol, TypeSymbol)
    End Sub

    ''' <summary>
    ''' Add specific item to context menu strips
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub

    Private Sub wcLastOddLot1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcLastOddLot1.MouseLeaveColumn
        If Not wcLastOddLot1 Is Nothing Then
            mdiPortal.MouseLeaveColumn(bTooltimActive)
        End If
    End Sub

    Private Sub wcLastOddLot1_MouseOverColumn(ByVal strColumn As String) Handles wcLastOddLot1.MouseOverColumn
        If Not wcLastOddLot1 Is Nothing Then
            ' The control's PictureBox is passed along with the column text, so mdiPortal receives
            ' the surface the pointer is over.
            mdiPortal.MouseOverColumn(wcLastOddLot1.PictureBox, strColumn)
        End If
    End Sub
End Class
