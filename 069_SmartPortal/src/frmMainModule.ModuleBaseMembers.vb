' The members of the module base that the module windows override or call and that no part of
' frmMainModule declared (lifecycle: ModuleController.LoadElementContent runs NewControl, the
' Controller setter runs LoadTemplate, Template calls UpdateController before it saves).

Partial Public Class frmMainModule

    ''' <summary>Creates the hosted control; each module overrides it.</summary>
    Public Overridable Sub NewControl()
    End Sub

    ''' <summary>Reads Controller.Parameters and Pages into the control; each module overrides it.</summary>
    Public Overridable Sub LoadTemplate() Implements IFormModule.LoadTemplate
    End Sub

    ''' <summary>
    ''' The page layout of a new multi-page window (Title and Name say which). No layout dialog
    ''' exists in the program, so the window takes the default rows, columns and pages.
    ''' </summary>
    Public Sub SetMatrixCollection(ByVal Title As String, ByVal Name As String, Optional ByVal DefaultRows As Integer = 0, Optional ByVal MinR As Integer = 0, Optional ByVal MaxR As Integer = 0, Optional ByVal DefaultCols As Integer = 0, Optional ByVal MinC As Integer = 0, Optional ByVal MaxC As Integer = 0, Optional ByVal DefaultPages As Integer = 0, Optional ByVal MinPage As Integer = 0, Optional ByVal MaxPage As Integer = 0, Optional ByVal isSectorIndex As Boolean = False) Implements IFormModule.SetMatrixCollection
        SetRows = DefaultRows
        SetColumns = DefaultCols
        SetPages = DefaultPages
        _DialogCancelled = False
    End Sub

    ''' <summary>Writes the control's state back into Controller before the template is saved.</summary>
    Public Overridable Sub UpdateController()
    End Sub

    ''' <summary>Runs after a symbol-list refresh (mdiPortal) and when the window loads.</summary>
    Public Overridable Sub BackGroundProcess()
    End Sub

    ''' <summary>Keeps the control's state in Controller and marks the active template as changed.</summary>
    Protected Overridable Sub UpdateTemplate()
        UpdateController()
        If TemplateList IsNot Nothing AndAlso TemplateList.ActiveTemplate IsNot Nothing Then
            TemplateList.ActiveTemplate.IsCanUpdate = True
        End If
    End Sub

    ''' <summary>The symbol the Open-With menu items act on (the control's OpenWith event).</summary>
    Protected Overridable Sub SetValue_OpenWith(ByVal Symbol As String)
        OpenWithSymbol = Symbol
    End Sub

    ''' <summary>The window's standard menu: arrange, link 1-4, clone and appearance, on the hosted control.</summary>
    Protected Overridable Sub AddContextMenu()
        Try
            With Me.ContextMenuStrip1
                Me.RangeToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_BRING_TO_FRONT, Nothing, AddressOf ArrangeToolStriptMenuItem_Click)
                Me.RangeToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_SEND_TO_BACK, Nothing, AddressOf ArrangeToolStriptMenuItem_Click)
                LinkToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_LINK_1, Nothing, AddressOf Me.LinkToolStripMenuItem_Click)
                LinkToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_LINK_2, Nothing, AddressOf Me.LinkToolStripMenuItem_Click)
                LinkToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_LINK_3, Nothing, AddressOf Me.LinkToolStripMenuItem_Click)
                LinkToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_LINK_4, Nothing, AddressOf Me.LinkToolStripMenuItem_Click)
                .Items.Add(My.Resources.resContextMenu.TEXT_MENU_CLONE).Name = My.Resources.resContextMenu.TEXT_MENU_CLONE
                Me.AppearanceToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_FONT, Nothing, AddressOf Me.AppearanceToolStripMenuItem_Click)
                Me.AppearanceToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_FONT_COLOR, Nothing, AddressOf Me.AppearanceToolStripMenuItem_Click)
                Me.AppearanceToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_BG_COLOR, Nothing, AddressOf Me.AppearanceToolStripMenuItem_Click)
            End With
            If TypeOf RefControl Is Control Then
                CType(RefControl, Control).ContextMenuStrip = ContextMenuStrip1
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Protected Sub ArrangeToolStriptMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        If CType(sender, ToolStripItem).Text = My.Resources.resContextMenu.TEXT_MENU_BRING_TO_FRONT Then
            Me.BringToFront()
        Else
            Me.SendToBack()
        End If
    End Sub

    ''' <summary>
    ''' The window's menu is about to open: Open With shows when the window has a symbol to open
    ''' (OpenWithSymbol); modules with symbol-dependent items override it.
    ''' </summary>
    Protected Overridable Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        OpenWtthToolStripMenuItem.Visible = Not String.IsNullOrEmpty(OpenWithSymbol)
    End Sub

    ''' <summary>The help item (ContextMenuStrip1_ItemClicked opens the help page for it).</summary>
    Protected Sub CreateMenuHelpOnline()
        ContextMenuStrip1.Items.Add(My.Resources.resContextMenu.TEXT_HELP)
    End Sub

    ''' <summary>The knowledge-community item (ContextMenuStrip1_ItemClicked opens its page).</summary>
    Protected Sub CreateCommunity()
        ContextMenuStrip1.Items.Add(My.Resources.resContextMenu.TEXT_EFIN_KNOWLEDGE)
    End Sub

    ''' <summary>
    ''' Puts a control in pnlControl, the window's client panel (pnlClient: MasterForm lays it out
    ''' under the title band with its buttons, inside the grip border), under the loading panel (it
    ''' holds the under-construction label that MasterForm_Load centres on the window).
    ''' </summary>
    Protected Sub AddControl(ByVal ctrl As Control)
        pnlClient = pnlControl
        pnlControl.BorderStyle = BorderStyle.None
        pnlControl.Controls.Add(ctrl)
        ResizepnlClient()
        pnlLoading.BringToFront()
    End Sub

    Protected Sub SetShowLoading()
        If Me.InvokeRequired Then
            Me.BeginInvoke(New MethodInvoker(AddressOf SetShowLoading))
            Return
        End If
        pnlLoading.Left = (Me.Width - pnlLoading.Width) \ 2
        pnlLoading.Top = (Me.Height - pnlLoading.Height) \ 2
        pnlLoading.Visible = True
        pnlLoading.BringToFront()
    End Sub

    Protected Sub SetHideLoading()
        If Me.InvokeRequired Then
            Me.BeginInvoke(New MethodInvoker(AddressOf SetHideLoading))
            Return
        End If
        pnlLoading.Visible = False
    End Sub

    ''' <summary>
    ''' The control has loaded data for a symbol: the loading panel goes and the title shows the
    ''' caption and symbol. Returns the symbol's full name (SET symbols), for controls that show it.
    ''' FullName keeps the symbol for the title built when the window is activated or left again.
    ''' </summary>
    Protected Function LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) As String
        SetHideLoading()
        If Controller IsNot Nothing Then
            Controller.FullName = Symbol
            SetTextForm(Controller.Caption & If(String.IsNullOrEmpty(Symbol), "", " " & Symbol))
        End If
        If Symbol IsNot Nothing AndAlso dicSET IsNot Nothing AndAlso dicSET.ContainsKey(Symbol.Trim.ToUpper) Then Return dicSET(Symbol.Trim.ToUpper).Title
        Return ""
    End Function

    ''' <summary>A ranking group chosen for the template; windows without ranking groups keep theirs.</summary>
    Public Overridable Sub SetRankingType(ByVal GroupName As String)
    End Sub

    ''' <summary>Gives the space bar back to the program's hot keys (a text box lost the focus).</summary>
    Protected Sub RegisSpacebar()
        RegisterHotKey(frmMainAppRef.Handle)
    End Sub

    ''' <summary>Frees the space bar for typing (a text box has the focus).</summary>
    Protected Sub UnRegisSpacebar()
        UnregisterHotKey(frmMainAppRef.Handle)
    End Sub

    ''' <summary>An error the hosted control reports goes to the program's error log.</summary>
    Protected Sub SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
        AddErrorToLog(Me.GetType.ToString & ", " & SubName & " : " & ErrorMsg)
    End Sub

    ''' <summary>Compare Graph With: a graph comparing the symbols of the chosen item ("SYMBOL,MARKET" or the two TFEX series).</summary>
    Private Sub OpenCompareGraph_Click(ByVal sender As Object, ByVal e As EventArgs)
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.Graph, 5, 5, 60, 60, False, CType(sender, ToolStripItem).Text, True)
    End Sub

End Class
