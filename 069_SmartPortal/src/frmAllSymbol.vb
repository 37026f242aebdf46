''' <summary>
''' Shows a tree of symbols inside the panel inherited from MasterForm and turns user actions on a
''' node into navigation in the main portal window. Each node's Name carries a category key and its
''' Text carries the symbol, so every handler branches on Name and passes Text on. Double-clicking a
''' node opens index or price windows, queues a "market;symbol" string on the portal's background
''' worker, opens a market info window, or opens a graph for foreign items. The two toolbar buttons
''' act on the selected node instead, and only when its Text is in AutoCPCustomSourceGraph: the
''' first opens a graph, the second pushes the symbol to the active template. Closing only hides the
''' form unless the application is restarting, so the same instance and its tree are kept between
''' uses.
''' </summary>
Public Class frmAllSymbol
    Inherits MasterForm
    ''' <summary>
    ''' Cancelling the close and hiding the form keeps it and its tree alive for the next time it is
    ''' shown. Only when bIsRestartApplication is set is the close allowed through; otherwise the
    ''' form would refuse to close during a restart.
    ''' </summary>
    Private Sub frmTreeviewAllSymbol_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If bIsRestartApplication Then Exit Sub
        Me.Visible = False
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Created with the form, so it already exists when Load configures it. WithEvents lets the
    ''' double-click handler bind through Handles, and both toolbar handlers read its SelectedNode.
    ''' </summary>
    Friend WithEvents TreeViewCustom As New CustomTreeView
    ''' <summary>
    ''' Sets up the tree and the form's size and caption, moves the tree into Panel1 as pnlClient,
    ''' and calls the base Load last, after pnlClient already holds the docked tree.
    ''' </summary>
    Protected Overrides Sub MasterForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            'treeview SET all symbol
            Me.SuspendLayout()

            ' The fixed location and 300x414 size stop mattering once Dock is set to Fill below,
            ' because a filled control is sized to its parent's free area.
            Me.TreeViewCustom.Location = New System.Drawing.Point(0, 0)
            Me.TreeViewCustom.Name = "TreeView1"
            Me.TreeViewCustom.Size = New System.Drawing.Size(300, 414)
            Me.TreeViewCustom.TabIndex = 30
            Me.TreeViewCustom.ShowRootLines = True
            Me.TreeViewCustom.ShowLines = True

            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(450, 500)
            Me.Name = "frmTreeviewAllSymbol"
            Me.Text = " All Symbol(s)"
            ' TopMost keeps this window above other windows, including the portal that it drives.
            Me.TopMost = True
            Me.ResumeLayout(False)

            ' pnlClient must point at Panel1 before the tree is added, so the tree lands in that
            ' panel.
            Me.pnlClient = Panel1
            Me.pnlClient.Controls.Add(Me.TreeViewCustom)
            Me.TreeViewCustom.Dock = System.Windows.Forms.DockStyle.Fill
            ' In WinForms, docking is laid out in reverse z-order, so bringing the Fill control to
            ' the front makes it take only the space left by any other docked controls in the
            ' panel.
            Me.TreeViewCustom.BringToFront()

            MyBase.MasterForm_Load(sender, e)
        Catch ex As Exception
            ' Log lines read "declaring type, method signature : message, line", for example
            ' "frmAllSymbol, Void MasterForm_Load(System.Object, System.EventArgs) : <message>,
            ' <line>".
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Tests the node's Name against each category in turn, and the first match wins. A Name that
    ''' matches no branch does nothing. Any exception is caught at the end and logged, so a bad node
    ''' never reaches the user as an error.
    ''' </summary>
    Private Sub TreeViewCustom_NodeMouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewCustom.NodeMouseDoubleClick
        Try
            ' A node with an empty Name takes no action, whatever its text.
            If e.Node.Name <> "" Then
                If e.Node.Name = My.Resources.resTypeSymbol.TEXT_INDUSTRY Then
                    ' The node text is the key into dicIndustry. If the lookup fails for a text
                    ' that is not present, the exception goes to the outer catch and no window
                    ' opens.
                    mdiPortal.OpenSectorIndex(dicIndustry.Item(e.Node.Text).GetAllSector())
                ElseIf e.Node.Name = My.Resources.resTypeSymbol.TEXT_SECTOR Then
                    ' A sector name is mapped through m_SET to the name of its industry index
                    ' form, and that name is opened as a price window.
                    mdiPortal.OpenPrice(m_SET.GetIndexIndustryFormNameOfSector(e.Node.Text))
                ElseIf dictShareTypeSymbol.ContainsKey(e.Node.Name) Then
                    ' RunWorkerAsync throws if the worker is already running. This check drops a
                    ' double-click made while an earlier send is still in progress; it is not
                    ' queued.
                    If Not mdiPortal.bgWorkerSendSymbolLink.IsBusy = True Then
                        ' The worker argument is a market prefix, a semicolon, then the node text;
                        ' a node with text "ABC" sends "SET;ABC".
                        mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET" & ";" & e.Node.Text)
                    End If
                ElseIf e.Node.Name = str1L_ETFKey OrElse e.Node.Name = str2L_ETFKey OrElse e.Node.Name = str1R_ETFKey OrElse e.Node.Name = str2R_ETFKey Then
                    If Not mdiPortal.bgWorkerSendSymbolLink.IsBusy = True Then
                        mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET" & ";" & e.Node.Text)
                    End If
                ElseIf e.Node.Name = My.Resources.resTypeSymbol.TEXT_SYMBOLMAI Then
                    If Not mdiPortal.bgWorkerSendSymbolLink.IsBusy = True Then
                        mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET" & ";" & e.Node.Text)
                    End If
                ElseIf e.Node.Name = My.Resources.resTypeSymbol.TEXT_SETHD Then
                    If Not mdiPortal.bgWorkerSendSymbolLink.IsBusy = True Then
                        mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET" & ";" & e.Node.Text)
                    End If
                ElseIf e.Node.Name = My.Resources.resTypeSymbol.TEXT_SSET Then
                    If Not mdiPortal.bgWorkerSendSymbolLink.IsBusy = True Then
                        mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET" & ";" & e.Node.Text)
                    End If
                ElseIf e.Node.Name = My.Resources.resTypeSymbol.TEXT_SETCLMV Then
                    If Not mdiPortal.bgWorkerSendSymbolLink.IsBusy = True Then
                        mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET" & ";" & e.Node.Text)
                    End If
                ElseIf e.Node.Name = My.Resources.resTypeSymbol.TEXT_SETTHSI OrElse e.Node.Name = strSETTHSIUseName Then
                    If Not mdiPortal.bgWorkerSendSymbolLink.IsBusy = True Then
                        mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET" & ";" & e.Node.Text)
                    End If
                ElseIf e.Node.Name = strSET50FFUseName Then
                    If Not mdiPortal.bgWorkerSendSymbolLink.IsBusy = True Then
                        mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET" & ";" & e.Node.Text)
                    End If
                ElseIf e.Node.Name = strSET100FFUseName Then
                    If Not mdiPortal.bgWorkerSendSymbolLink.IsBusy = True Then
                        mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET" & ";" & e.Node.Text)
                    End If
                ElseIf e.Node.Name = My.Resources.resTypeSymbol.TEXT_SETWB Then
                    If Not mdiPortal.bgWorkerSendSymbolLink.IsBusy = True Then
                        mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET" & ";" & e.Node.Text)
                    End If
                ElseIf e.Node.Name = My.Resources.resTypeSymbol.TEXT_SYMBOLSET Then
                    If Not mdiPortal.bgWorkerSendSymbolLink.IsBusy = True Then
                        mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET" & ";" & e.Node.Text)
                    End If
                ElseIf e.Node.Name = My.Resources.resTypeSymbol.TEXT_FUND Then
                    If Not mdiPortal.bgWorkerSendSymbolLink.IsBusy = True Then
                        ' Fund nodes use a "FUND" prefix instead, so text "XYZ" sends "FUND;XYZ".
                        mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("FUND" & ";" & e.Node.Text)
                    End If
                ElseIf e.Node.Name = My.Resources.resTypeSymbol.TEXT_MAI Then
                    ' The node text is not used here: every node with this Name opens the same
                    ' market info window on the active template. The inner catch logs with the
                    ' same format, so the outer catch is not reached.
                    Try
                        ' Failures here are logged, and the market info window does not open.
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.MarketInfo, 0, 0, 40, 100, False, "", False)
                    Catch Ex As Exception
                        AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & Ex.Message & ", " & GetErrorLineNumber(Ex))
                    End Try
                ElseIf e.Node.Name = My.Resources.resTypeSymbol.TEXT_SYMBOLTFEX Then
                    If Not mdiPortal.bgWorkerSendSymbolLink.IsBusy = True Then
                        ' Derivatives nodes use a "TFEX" prefix, so text "ABC" sends "TFEX;ABC".
                        mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("TFEX" & ";" & e.Node.Text)
                    End If
                ElseIf e.Node.Name = My.Resources.resTypeSymbol.TEXT_FOREIGN_INDEX Then
                    ' Foreign nodes skip the worker and its busy check. GetNameSymbol converts the
                    ' displayed text into the name opened as a graph, and the three foreign
                    ' branches differ only in the intForeignType value passed.
                    mdiPortal.OpenGraph(m_FOREIGN.GetNameSymbol(intForeignType.Index, e.Node.Text))
                ElseIf e.Node.Name = My.Resources.resTypeSymbol.TEXT_FOREIGN_EXCHANGE Then
                    mdiPortal.OpenGraph(m_FOREIGN.GetNameSymbol(intForeignType.Exchange, e.Node.Text))
                ElseIf e.Node.Name = My.Resources.resTypeSymbol.TEXT_FOREIGN_COMODITIES Then
                    mdiPortal.OpenGraph(m_FOREIGN.GetNameSymbol(intForeignType.Comodities, e.Node.Text))
                End If
            End If
        Catch ex As Exception
            ' Same log format as in Load, carrying this handler's own signature.
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' InitializeComponent builds the designer controls, including Panel1 and both toolbar buttons,
    ''' before Load runs.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            ' Theme colors are applied only when MainColor exists. Any exception here is swallowed
            ' without logging, so construction goes on with whatever colors had already been set.
            If MainColor IsNot Nothing Then
                FormColor = MainColor.ActiveFormColor
                BorderColor = MainColor.BorderFormColor
                Me.ForeColor = MainColor.TitleFontColor
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens a graph for the selected node. SET-side categories pass the node text straight to
    ''' OpenGraph, while foreign categories first convert it through GetNameSymbol, as the
    ''' double-click does. With no node selected, reading SelectedNode.Text throws, and the
    ''' exception is logged.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Try
            ' A node whose text is not in AutoCPCustomSourceGraph is ignored, even when its Name
            ' matches a category.
            If AutoCPCustomSourceGraph.Contains(TreeViewCustom.SelectedNode.Text) Then
                If TreeViewCustom.SelectedNode.Name <> "" Then
                    If TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_INDUSTRY Then
                        mdiPortal.OpenGraph(TreeViewCustom.SelectedNode.Text)
                    ElseIf TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_FUND Then
                        mdiPortal.OpenGraph(TreeViewCustom.SelectedNode.Text)
                    ElseIf TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_SECTOR Then
                        mdiPortal.OpenGraph(TreeViewCustom.SelectedNode.Text)
                    ElseIf dictShareTypeSymbol.ContainsKey(TreeViewCustom.SelectedNode.Name) Then
                        mdiPortal.OpenGraph(TreeViewCustom.SelectedNode.Text)
                    ElseIf TreeViewCustom.SelectedNode.Name = str1L_ETFKey OrElse TreeViewCustom.SelectedNode.Name = str2L_ETFKey OrElse TreeViewCustom.SelectedNode.Name = str1R_ETFKey OrElse TreeViewCustom.SelectedNode.Name = str2R_ETFKey Then
                        mdiPortal.OpenGraph(TreeViewCustom.SelectedNode.Text)
                    ElseIf TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_SETHD Then
                        mdiPortal.OpenGraph(TreeViewCustom.SelectedNode.Text)
                    ElseIf TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_SSET Then
                        mdiPortal.OpenGraph(TreeViewCustom.SelectedNode.Text)
                    ElseIf TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_SETCLMV Then
                        mdiPortal.OpenGraph(TreeViewCustom.SelectedNode.Text)
                    ElseIf TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_SETTHSI OrElse TreeViewCustom.SelectedNode.Name = strSETTHSIUseName OrElse TreeViewCustom.SelectedNode.Name = strSET50FFUseName OrElse TreeViewCustom.SelectedNode.Name = strSET100FFUseName Then
                        mdiPortal.OpenGraph(TreeViewCustom.SelectedNode.Text)
                    ElseIf TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_SETWB Then
                        mdiPortal.OpenGraph(TreeViewCustom.SelectedNode.Text)
                    ElseIf TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_SYMBOLSET Then
                        mdiPortal.OpenGraph(TreeViewCustom.SelectedNode.Text)
                    ElseIf TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_SYMBOLMAI Then
                        mdiPortal.OpenGraph(TreeViewCustom.SelectedNode.Text)
                    ElseIf TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_SYMBOLTFEX Then
                        mdiPortal.OpenGraph(TreeViewCustom.SelectedNode.Text)
                    ElseIf TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_FOREIGN_INDEX Then
                        ' As with the double-click, foreign text is converted to the graph name
                        ' before opening.
                        mdiPortal.OpenGraph(m_FOREIGN.GetNameSymbol(intForeignType.Index, TreeViewCustom.SelectedNode.Text))
                    ElseIf TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_FOREIGN_EXCHANGE Then
                        mdiPortal.OpenGraph(m_FOREIGN.GetNameSymbol(intForeignType.Exchange, TreeViewCustom.SelectedNode.Text))
                    ElseIf TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_FOREIGN_COMODITIES Then
                        mdiPortal.OpenGraph(m_FOREIGN.GetNameSymbol(intForeignType.Comodities, TreeViewCustom.SelectedNode.Text))
                    End If
                End If
            End If
        Catch ex As Exception
            ' Same log format, naming this click handler.
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Pushes the selected node's symbol to the active template, with the same
    ''' AutoCPCustomSourceGraph gate and the same null behaviour as the first button. Every matched
    ''' branch makes the same two calls, link first, so if the link call throws, the bar send is
    ''' skipped and the error is logged.
    ''' </summary>
    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        Try
            ' Only symbols known to the graph autocomplete source are sent; any other text is
            ' ignored.
            If AutoCPCustomSourceGraph.Contains(TreeViewCustom.SelectedNode.Text) Then
                If TreeViewCustom.SelectedNode.Name <> "" Then
                    If TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_INDUSTRY Then
                        TemplateList.ActiveTemplate.SendSymbolSETLink(TreeViewCustom.SelectedNode.Text, False)
                        ' The link call gets the text as is, while the bar gets it trimmed and
                        ' uppercased; text " abc " reaches the link unchanged and the bar as
                        ' "ABC".
                        TemplateList.ActiveTemplate.SendSymbolToefinBarTrade(TreeViewCustom.SelectedNode.Text.Trim.ToUpper)
                    ElseIf TreeViewCustom.SelectedNode.Name = str1L_ETFKey OrElse TreeViewCustom.SelectedNode.Name = str2L_ETFKey OrElse TreeViewCustom.SelectedNode.Name = str1R_ETFKey OrElse TreeViewCustom.SelectedNode.Name = str2R_ETFKey Then
                        TemplateList.ActiveTemplate.SendSymbolSETLink(TreeViewCustom.SelectedNode.Text, False)
                        TemplateList.ActiveTemplate.SendSymbolToefinBarTrade(TreeViewCustom.SelectedNode.Text.Trim.ToUpper)
                    ElseIf TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_FUND Then
                        TemplateList.ActiveTemplate.SendSymbolSETLink(TreeViewCustom.SelectedNode.Text, False)
                        TemplateList.ActiveTemplate.SendSymbolToefinBarTrade(TreeViewCustom.SelectedNode.Text.Trim.ToUpper)
                    ElseIf TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_SECTOR Then
                        TemplateList.ActiveTemplate.SendSymbolSETLink(TreeViewCustom.SelectedNode.Text, False)
                        TemplateList.ActiveTemplate.SendSymbolToefinBarTrade(TreeViewCustom.SelectedNode.Text.Trim.ToUpper)
                    ElseIf dictShareTypeSymbol.ContainsKey(TreeViewCustom.SelectedNode.Name) Then
                        TemplateList.ActiveTemplate.SendSymbolSETLink(TreeViewCustom.SelectedNode.Text, False)
                        TemplateList.ActiveTemplate.SendSymbolToefinBarTrade(TreeViewCustom.SelectedNode.Text.Trim.ToUpper)
                    ElseIf TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_SETHD Then
                        TemplateList.ActiveTemplate.SendSymbolSETLink(TreeViewCustom.SelectedNode.Text, False)
                        TemplateList.ActiveTemplate.SendSymbolToefinBarTrade(TreeViewCustom.SelectedNode.Text.Trim.ToUpper)
                    ElseIf TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_SSET Then
                        TemplateList.ActiveTemplate.SendSymbolSETLink(TreeViewCustom.SelectedNode.Text, False)
                        TemplateList.ActiveTemplate.SendSymbolToefinBarTrade(TreeViewCustom.SelectedNode.Text.Trim.ToUpper)
                    ElseIf TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_SETCLMV Then
                        TemplateList.ActiveTemplate.SendSymbolSETLink(TreeViewCustom.SelectedNode.Text, False)
                        TemplateList.ActiveTemplate.SendSymbolToefinBarTrade(TreeViewCustom.SelectedNode.Text.Trim.ToUpper)
                    ElseIf TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_SETWB Then
                        TemplateList.ActiveTemplate.SendSymbolSETLink(TreeViewCustom.SelectedNode.Text, False)
                        TemplateList.ActiveTemplate.SendSymbolToefinBarTrade(TreeViewCustom.SelectedNode.Text.Trim.ToUpper)
                    ElseIf TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_SETTHSI OrElse TreeViewCustom.SelectedNode.Name = strSETTHSIUseName OrElse TreeViewCustom.SelectedNode.Name = strSET50FFUseName OrElse TreeViewCustom.SelectedNode.Name = strSET100FFUseName Then
                        TemplateList.ActiveTemplate.SendSymbolSETLink(TreeViewCustom.SelectedNode.Text, False)
                        TemplateList.ActiveTemplate.SendSymbolToefinBarTrade(TreeViewCustom.SelectedNode.Text.Trim.ToUpper)
                    ElseIf TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_SYMBOLSET Then
                        TemplateList.ActiveTemplate.SendSymbolSETLink(TreeViewCustom.SelectedNode.Text, False)
                        TemplateList.ActiveTemplate.SendSymbolToefinBarTrade(TreeViewCustom.SelectedNode.Text.Trim.ToUpper)
                    ElseIf TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_SYMBOLMAI Then
                        TemplateList.ActiveTemplate.SendSymbolSETLink(TreeViewCustom.SelectedNode.Text, False)
                        TemplateList.ActiveTemplate.SendSymbolToefinBarTrade(TreeViewCustom.SelectedNode.Text.Trim.ToUpper)
                    ElseIf TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_SYMBOLTFEX Then
                        TemplateList.ActiveTemplate.SendSymbolSETLink(TreeViewCustom.SelectedNode.Text, False)
                        TemplateList.ActiveTemplate.SendSymbolToefinBarTrade(TreeViewCustom.SelectedNode.Text.Trim.ToUpper)
                    ElseIf TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_FOREIGN_INDEX Then
                        ' Unlike the graph button, foreign names are sent as displayed, with no
                        ' GetNameSymbol conversion.
                        TemplateList.ActiveTemplate.SendSymbolSETLink(TreeViewCustom.SelectedNode.Text, False)
                        TemplateList.ActiveTemplate.SendSymbolToefinBarTrade(TreeViewCustom.SelectedNode.Text.Trim.ToUpper)
                    ElseIf TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_FOREIGN_EXCHANGE Then
                        TemplateList.ActiveTemplate.SendSymbolSETLink(TreeViewCustom.SelectedNode.Text, False)
                        TemplateList.ActiveTemplate.SendSymbolToefinBarTrade(TreeViewCustom.SelectedNode.Text.Trim.ToUpper)
                    ElseIf TreeViewCustom.SelectedNode.Name = My.Resources.resTypeSymbol.TEXT_FOREIGN_COMODITIES Then
                        TemplateList.ActiveTemplate.SendSymbolSETLink(TreeViewCustom.SelectedNode.Text, False)
                        TemplateList.ActiveTemplate.SendSymbolToefinBarTrade(TreeViewCustom.SelectedNode.Text.Trim.ToUpper)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Same log format, naming this click handler.
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
End Class
