' Edits the properties of one technical indicator, held in objProp. It fills the source lists and
' reacts to combo, checkbox, tree and button events by writing into objProp. When FormStatus is
' Update, meaning an indicator already on the chart is being edited, most handlers also redraw it
' through MainChart.RefreshActiveIndicator; in AddNew mode the changes stay in objProp. A tree
' click replaces objProp with a fresh instance from GlobalTechnical, then calls LoadSourceType,
' then ShowProperties. That order matters because LoadSourceType reads objProp.Source. Source
' names are stored as "{index}.field" by UnNormalizeSourceName, and NormalizeSourceName turns
' "{index}" back into a chart symbol.
Imports System.ComponentModel
Imports TorneRel.Libraries.TechnicalAnalysis
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.BroadcastMsg

Partial Public Class frmIndicatorDialog2
    Inherits MasterForm

#Region "    Form Load & Init"

    ''' <summary>
    ''' Rebuilds both source combos from scratch; items are Serie objects, so SelectSourceChanged
    ''' can read the real Name while the combo shows DisplayName. For an SP source, only cmbSource
    ''' is filled, with one entry per chart symbol, and cmbSource2 stays empty. Otherwise both
    ''' combos get the same list: four price series, a synthetic "&lt;first symbol&gt;.Avg", then
    ''' every series of every indicator in oListTempIndy.
    ''' </summary>
    Private Sub LoadSourceType()
        cmbSource.Items.Clear()
        cmbSource2.Items.Clear()
        ' Redraw of both combos is suspended until the matching EndUpdate calls at the end of the
        ' method.
        cmbSource.BeginUpdate()
        cmbSource2.BeginUpdate()
        ' A Nothing objProp short-circuits the test and takes the price-series branch.
        If Not objProp Is Nothing AndAlso objProp.Source = Technical.SourceTypes.SP Then
            Dim sSymbol As String
            Dim prompt As Serie
            For Each sSymbol In MainChart.ActiveChart.Symbols
                prompt = New Serie
                prompt.Name = sSymbol
                prompt.DisplayName = prompt.Name
                cmbSource.Items.Add(prompt)
            Next
        Else
            Dim i%
            For i% = 0 To 3 'special for comparison screen
                Dim sser As New Serie
                sser.Name = MainChart.AxStockChartX1.SeriesName(i%)

                ' With a single symbol "ABC", "ABC.close" is shown as "close"; with several
                ' symbols the full name is kept so entries of different symbols stay
                ' distinguishable.
                If MainChart.ActiveChart.Symbols.Count = 1 Then
                    sser.DisplayName = sser.Name.Replace(MainChart.ActiveChart.Symbols(0) & ".", "")
                Else
                    sser.DisplayName = sser.Name
                End If

                cmbSource.Items.Add(sser)
                cmbSource2.Items.Add(sser)
            Next
            ' Symbols(0) is read unconditionally here, so this branch needs at least one chart
            ' symbol.
            Dim prompt As New Serie
            prompt.Name = MainChart.ActiveChart.Symbols(0) & ".Avg"

            If MainChart.ActiveChart.Symbols.Count = 1 Then
                prompt.DisplayName = prompt.Name.Replace(MainChart.ActiveChart.Symbols(0) & ".", "")
            Else
                prompt.DisplayName = prompt.Name
            End If

            cmbSource.Items.Add(prompt)
            cmbSource2.Items.Add(prompt)
            Dim i1%, j1%
            For i1 = 0 To Me.oListTempIndy.Count - 1
                For j1 = 0 To Me.oListTempIndy(i1).Series.Count - 1
                    Dim sser As New Serie
                    ' When a name has no dot, InStr returns 0 and Mid from position 1 keeps the
                    ' whole name as the display text.
                    sser.Name = Me.oListTempIndy(i1).Series(j1).Name

                    Dim bHistogramCondition As Boolean = False

                    If Not bHistogramCondition Then
                        ' Drops the prefix up to the first dot, e.g. "@008." or "@PTT."
                        sser.DisplayName = Mid(sser.Name, InStr(sser.Name, ".") + 1)
                        cmbSource.Items.Add(sser)
                        cmbSource2.Items.Add(sser)
                    End If
                Next
            Next
        End If
        cmbSource.EndUpdate()
        cmbSource2.EndUpdate()
    End Sub

    ''' <summary>
    ''' Combo positions are zero-based and MAType is one-based: position 0 stores MAType 1. Writing
    ''' only on a real change means that setting the combo to the stored value causes no redraw, and
    ''' a cleared selection (-1) is ignored.
    ''' </summary>
    Private Sub cmbMAType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbMAType.SelectedIndexChanged
        If cmbMAType.SelectedIndex > -1 AndAlso objProp.MAType <> cmbMAType.SelectedIndex + 1 Then
            objProp.MAType = cmbMAType.SelectedIndex + 1
            If FormStatus = PropertiesState.Update Then
                MainChart.RefreshActiveIndicator(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same mapping and redraw rule as cmbMAType, applied to MAType2.
    ''' </summary>
    Private Sub cmbMAType2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbMAType2.SelectedIndexChanged
        If cmbMAType2.SelectedIndex > -1 AndAlso objProp.MAType2 <> cmbMAType2.SelectedIndex + 1 Then
            objProp.MAType2 = cmbMAType2.SelectedIndex + 1
            If FormStatus = PropertiesState.Update Then
                MainChart.RefreshActiveIndicator(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns a stored name back into a chart name. With symbols "ABC" and "XYZ", "{1}.close"
    ''' becomes "XYZ.close". A name without braces is kept only if it equals the first symbol or
    ''' starts with "@"; otherwise it is replaced by the first symbol, so "XYZ.close" becomes "ABC".
    ''' That path requires a non-empty name, since Substring(0, 1) throws on an empty string.
    ''' </summary>
    Private Function NormalizeSourceName(ByVal srcName As String) As String

        Dim sRet As String = ""
        If InStr(srcName, "{", CompareMethod.Text) > 0 Then

            Dim stPos%, endPos%, cSerie%

            stPos = InStr(srcName, "{", CompareMethod.Text)
            endPos = InStr(srcName, "}", CompareMethod.Text)
            ' Takes the digits between the first "{" and the first "}". For "{1}.close", stPos is
            ' 1 and endPos is 3, so Mid gives "1" and the replaced text is "{1}". Non-numeric text
            ' fails the Int32 conversion, and an index past the symbol count fails the Item
            ' lookup.
            cSerie = CType(Mid(srcName, stPos + 1, endPos - stPos - 1), Int32)
            sRet = srcName.Replace(Mid(srcName, stPos, endPos - stPos + 1), MainChart.ActiveChart.Symbols.Item(cSerie))
        Else
            If srcName <> MainChart.ActiveChart.Symbols(0) AndAlso srcName.Substring(0, 1) <> "@" Then
                srcName = MainChart.ActiveChart.Symbols(0)
            End If
            sRet = srcName
        End If
        Return sRet
    End Function

    ''' <summary>
    ''' Inverse of NormalizeSourceName, and it also records SymbolSourceIndex. The suffix test is a
    ''' case-insensitive substring check, so any name containing one of these fragments takes the
    ''' first branch. With symbols "ABC" and "XYZ", "XYZ.high" splits into "XYZ" and "high" and
    ''' returns "{1}.high" with SymbolSourceIndex set to 1. Only the first two parts of the split
    ''' are used.
    ''' </summary>
    Private Function UnNormalizeSourceName(ByVal srcName As String) As String
        Dim sRet As String = ""
        If InStr(srcName, ".open", CompareMethod.Text) > 0 OrElse InStr(srcName, ".high", CompareMethod.Text) > 0 OrElse InStr(srcName, ".low", CompareMethod.Text) > 0 OrElse InStr(srcName, ".Avg", CompareMethod.Text) > 0 OrElse InStr(srcName, ".close", CompareMethod.Text) > 0 Then
            Dim strArr() As String = Split(srcName, ".", , CompareMethod.Binary)
            Dim idx%, idx1%
            For idx = 0 To MainChart.ActiveChart.Symbols.Count - 1
                If MainChart.ActiveChart.Symbols.Item(idx) = strArr(0) Then
                    sRet = "{" & idx & "}." & strArr(1)
                    objProp.SymbolSourceIndex = idx
                    Exit For
                End If
            Next

            ' No chart symbol matched the prefix, so the name is returned unchanged. For an SP
            ' source, the index is still recorded if the whole name equals a symbol.
            If sRet = "" Then
                If Me.objProp.Source = Technical.SourceTypes.SP Then
                    For idx1 = 0 To MainChart.ActiveChart.Symbols.Count - 1
                        If MainChart.ActiveChart.Symbols(idx1) = srcName Then
                            objProp.SymbolSourceIndex = idx1
                            Exit For
                        End If
                    Next
                End If
                sRet = srcName
            End If
        Else
            ' Names without a price suffix, such as the bare symbols listed for an SP source, are
            ' returned unchanged. SymbolSourceIndex is set only on an exact symbol match and
            ' otherwise keeps its earlier value.
            Dim idx As Integer
            If Me.objProp.Source = Technical.SourceTypes.SP Then
                For idx = 0 To MainChart.ActiveChart.Symbols.Count - 1
                    If MainChart.ActiveChart.Symbols(idx) = srcName Then
                        objProp.SymbolSourceIndex = idx
                        Exit For
                    End If
                Next
            End If
            sRet = srcName
        End If
        Return sRet
    End Function

    ''' <summary>
    ''' Serves both source combos, told apart by reference: the first writes SourceName, the other
    ''' writes SourceName2. The stored value is the "{index}.field" form where it applies. When
    ''' editing an existing indicator, the chart is redrawn before the indicator list is refreshed.
    ''' </summary>
    Private Sub SelectSourceChanged(ByVal Sender As Object, ByVal e As System.EventArgs)
        Dim cmb As ComboBox = CType(Sender, ComboBox)
        If cmb.SelectedIndex > -1 Then
            objProp.PropertyChanged = True
            If cmb Is cmbSource Then
                objProp.SourceName = UnNormalizeSourceName(CType(cmb.SelectedItem, Serie).Name)
            Else
                objProp.SourceName2 = UnNormalizeSourceName(CType(cmb.SelectedItem, Serie).Name)
            End If
            If FormStatus = PropertiesState.Update Then
                MainChart.RefreshActiveIndicator(True)
                RefreshIndicatorList()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each of the seven size combos maps to one LineSeries slot, 0 through 6, and the size is the
    ''' position plus one, so the first item means size 1. objProp.LineSeries must hold at least as
    ''' many entries as the highest slot in use. Any other sender only sets PropertyChanged.
    ''' </summary>
    Private Sub SelectLineSizeChanged(ByVal Sender As Object, ByVal e As System.EventArgs)
        Dim cmb As ComboBox = CType(Sender, ComboBox)
        If cmb.SelectedIndex > -1 Then
            If cmb Is Me.cmbLineSize1 Then
                objProp.LineSeries(0).LineSize = cmb.SelectedIndex + 1
            ElseIf cmb Is Me.cmbLineSize2 Then
                objProp.LineSeries(1).LineSize = cmb.SelectedIndex + 1
            ElseIf cmb Is Me.cmbLineSize3 Then
                objProp.LineSeries(2).LineSize = cmb.SelectedIndex + 1
            ElseIf cmb Is Me.cmbLineSize4 Then
                objProp.LineSeries(3).LineSize = cmb.SelectedIndex + 1
            ElseIf cmb Is Me.cmbLineSize5 Then
                objProp.LineSeries(4).LineSize = cmb.SelectedIndex + 1
            ElseIf cmb Is Me.cmbLineSize6 Then
                objProp.LineSeries(5).LineSize = cmb.SelectedIndex + 1
            ElseIf cmb Is Me.cmbLineSize7 Then
                objProp.LineSeries(6).LineSize = cmb.SelectedIndex + 1
            End If
            objProp.PropertyChanged = True
            If FormStatus = PropertiesState.Update Then
                MainChart.RefreshActiveIndicator(True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads the combo's text rather than its position, so every item must be an integer string or
    ''' the conversion throws.
    ''' </summary>
    Private Sub SelectDecimalChanged(ByVal Sender As Object, ByVal e As System.EventArgs)
        Dim cmb As ComboBox = CType(Sender, ComboBox)
        If cmb.SelectedIndex > -1 Then
            objProp.DecimalPlaces = CType(cmb.Text, Int32)
            objProp.PropertyChanged = True
            If FormStatus = PropertiesState.Update Then
                MainChart.RefreshActiveIndicator(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A click anywhere in the tree, not only on a node, moves keyboard focus to it.
    ''' </summary>
    Private Sub TreeViewIndicator_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeViewIndicator.Click
        Me.TreeViewIndicator.Focus()
    End Sub
    ''' <summary>
    ''' Switches the dialog to adding a new indicator. AddNew status stops later change handlers
    ''' from redrawing the chart, and the controls are hidden before a node is loaded. Only nodes
    ''' with an empty Tag load; VB compares an untagged (Nothing) Tag as equal to "". FullPath
    ''' contains "\" (the default separator) only below a root, so group roots are ignored. The
    ''' instance comes from GlobalTechnical under "." plus the node's Name. Add is always enabled,
    ''' Add New only for indicators that are not overlay-only, and Remove is shown but disabled. Any
    ''' exception is swallowed.
    ''' </summary>
    Private Sub TreeViewIndicator_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewIndicator.NodeMouseClick
        Try
            Me.ListBox1.SelectedIndex = -1
            Dim key As String = ""
            Dim objGroup As IndicatorProperty = Nothing
            FormStatus = PropertiesState.AddNew
            HideAllControl()
            Dim currentNode As TreeNode
            currentNode = e.Node
            If currentNode IsNot Nothing Then
                If currentNode.Tag = "" Then
                    key = currentNode.FullPath
                    If InStr(key, "\") > 0 Then
                        Me.objProp = GlobalTechnical.GetTechnical("." & currentNode.Name)
                        LoadSourceType()
                        Me.ShowProperties()

                        If objProp.isOverlaysOnly Then
                            btnAdd.Enabled = True
                            btnAdd.Visible = True
                            btnAddNew.Enabled = False
                        Else
                            btnAdd.Enabled = True
                            btnAdd.Visible = True
                            btnAddNew.Enabled = True
                            btnAddNew.Visible = True
                        End If
                        btnRemove.Enabled = False
                        btnRemove.Visible = True
                    End If
                End If
            End If
            TreeViewIndicator.Focus()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as TreeViewIndicator_NodeMouseClick, but without the depth check, because
    ''' Button1_Click adds search results as root nodes. Search results tagged "Disabled" fail the
    ''' empty-Tag test and are not loaded.
    ''' </summary>
    Private Sub TreeViewOverlays_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewOverlays.NodeMouseClick, TreeViewSearch.NodeMouseClick
        Try
            Me.ListBox1.SelectedIndex = -1
            Dim key As String = ""
            Dim objGroup As IndicatorProperty = Nothing
            FormStatus = PropertiesState.AddNew
            HideAllControl()
            Dim currentNode As TreeNode
            currentNode = e.Node
            If currentNode IsNot Nothing Then
                If currentNode.Tag = "" Then
                    key = currentNode.FullPath
                    Me.objProp = GlobalTechnical.GetTechnical("." & currentNode.Name)
                    LoadSourceType()
                    Me.ShowProperties()

                    If objProp.isOverlaysOnly Then
                        btnAdd.Enabled = True
                        btnAdd.Visible = True
                        btnAddNew.Enabled = False
                    Else
                        btnAdd.Enabled = True
                        btnAdd.Visible = True
                        btnAddNew.Enabled = True
                        btnAddNew.Visible = True
                    End If
                    btnRemove.Enabled = False
                    btnRemove.Visible = True
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Like the other property handlers: store the value, flag the change, and redraw only when
    ''' editing an existing indicator.
    ''' </summary>
    Private Sub chkTickVisibled_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTickVisibled.CheckedChanged
        objProp.TickVisibled = chkTickVisibled.Checked
        objProp.PropertyChanged = True
        If FormStatus = PropertiesState.Update Then
            MainChart.RefreshActiveIndicator(True)
        End If
    End Sub

#End Region
#Region "    Buttons"
    ''' <summary>
    ''' Every increment and decrement button passes its sender on, so the single OnClickIncDec
    ''' handler can tell which field to change.
    ''' </summary>
    Private Sub btnInc1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInc1.Click
        OnClickIncDec(sender, e)
    End Sub
    Private Sub btnInc2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInc2.Click
        OnClickIncDec(sender, e)
    End Sub
    Private Sub btnInc3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInc3.Click
        OnClickIncDec(sender, e)
    End Sub
    Private Sub btnInc4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInc4.Click
        OnClickIncDec(sender, e)
    End Sub
    Private Sub btnInc5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInc5.Click
        OnClickIncDec(sender, e)
    End Sub
    Private Sub btnInc6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInc6.Click
        OnClickIncDec(sender, e)
    End Sub

    Private Sub btnDec1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDec1.Click
        OnClickIncDec(sender, e)
    End Sub
    Private Sub btnDec2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDec2.Click
        OnClickIncDec(sender, e)
    End Sub
    Private Sub btnDec3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDec3.Click
        OnClickIncDec(sender, e)
    End Sub
    Private Sub btnDec4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDec4.Click
        OnClickIncDec(sender, e)
    End Sub
    Private Sub btnDec5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDec5.Click
        OnClickIncDec(sender, e)
    End Sub
    Private Sub btnDec6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDec6.Click
        OnClickIncDec(sender, e)
    End Sub

    ''' <summary>
    ''' Every colour button uses the same OnClickColor handler, which receives the sender; the
    ''' handler order here has no effect.
    ''' </summary>
    Private Sub btnColor1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnColor1.Click
        OnClickColor(sender, e)
    End Sub
    Private Sub btnColor2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnColor2.Click
        OnClickColor(sender, e)
    End Sub
    Private Sub btnColor3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnColor3.Click
        OnClickColor(sender, e)
    End Sub
    Private Sub btnColor4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnColor4.Click
        OnClickColor(sender, e)
    End Sub
    Private Sub btnColor6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnColor6.Click
        OnClickColor(sender, e)
    End Sub
    Private Sub btnColor7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnColor7.Click
        OnClickColor(sender, e)
    End Sub
    Private Sub btnColor5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnColor5.Click
        OnClickColor(sender, e)
    End Sub

    ''' <summary>
    ''' Keeps the signal-price display exclusive. Checking the box turns DisplaySignalPrice off on
    ''' every other chart indicator that supports it, compared by reference, while unchecking leaves
    ''' the others alone. Each ObjProperty in the chart's indicators must be a Technical, or the
    ''' CType throws.
    ''' </summary>
    Private Sub chkSignalPrice_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSignalPrice.CheckedChanged
        Dim objInd As Indicator
        For Each objInd In MainChart.ActiveChart.Indicators
            If CType(objInd.ObjProperty, Technical).SupportSignalPrice Then
                If objInd.ObjProperty IsNot objProp Then
                    If chkSignalPrice.Checked Then
                        CType(objInd.ObjProperty, Technical).DisplaySignalPrice = False 'enable only this symbol
                    End If
                End If
            End If
        Next
        objProp.DisplaySignalPrice = chkSignalPrice.Checked
        If FormStatus = PropertiesState.Update Then
            MainChart.RefreshActiveIndicator(True)
        End If
    End Sub

    ''' <summary>
    ''' Stores the alert flag and redraws only when editing an existing indicator.
    ''' </summary>
    Private Sub chkAlertBS_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAlertBS.CheckedChanged
        objProp.Alert = chkAlertBS.Checked
        objProp.PropertyChanged = True
        If FormStatus = PropertiesState.Update Then
            MainChart.RefreshActiveIndicator(True)
        End If
    End Sub

    ''' <summary>
    ''' Enabling the realtime portal calculation on FSTO, SSTO or MSTO forces MAType to 8, and
    ''' unchecking does not restore the previous value. ShowProperties runs in every mode so the
    ''' dialog shows the forced MAType.
    ''' </summary>
    Private Sub chkRealtimePortal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRealtimePortal.CheckedChanged
        objProp.EnabledRealtimePortalCalculation = chkRealtimePortal.Checked
        If objProp.EnabledRealtimePortalCalculation = True Then
            If (objProp.Symbol = "FSTO" OrElse objProp.Symbol = "SSTO" OrElse objProp.Symbol = "MSTO") Then
                objProp.MAType = 8
            End If
        End If
        If FormStatus = PropertiesState.Update Then
            MainChart.RefreshActiveIndicator(True)
        End If
        ShowProperties()
    End Sub

    ''' <summary>
    ''' Position 1 colours by close price, 2 by zero and 3 by value. Position 0, or no selection,
    ''' turns up/down colouring off and clears the type string. ShowProperties then redisplays the
    ''' dialog from the updated objProp.
    ''' </summary>
    Private Sub cbUpDownStyle_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbUpDownStyle.SelectedValueChanged
        Try
            If cbUpDownStyle.SelectedIndex = 1 Then
                objProp.EnabledDisplayUpDownColor = True
                objProp.DisplayUpDownType = "DISPLAY_COLOR_BY_CLOSE_PRICE"
            ElseIf cbUpDownStyle.SelectedIndex = 2 Then
                objProp.EnabledDisplayUpDownColor = True
                objProp.DisplayUpDownType = "DISPLAY_COLOR_BY_ZERO"
            ElseIf cbUpDownStyle.SelectedIndex = 3 Then
                objProp.EnabledDisplayUpDownColor = True
                objProp.DisplayUpDownType = "DISPLAY_COLOR_BY_VALUE"
            Else
                objProp.EnabledDisplayUpDownColor = False
                objProp.DisplayUpDownType = ""
            End If
            objProp.PropertyChanged = True
            If FormStatus = PropertiesState.Update Then
                MainChart.RefreshActiveIndicator(True)
            End If
            ShowProperties()
        Catch ex As Exception
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' The panel number is the tab position minus one, so tab 1 reads "Add to Panel 0". On tab 0
    ''' the Add button is disabled instead.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        RefreshIndicatorList()
        Try
            If Me.TabControl1.SelectedIndex >= 1 Then
                btnAdd.Text = "Add to Panel " & TabControl1.SelectedIndex - 1
            Else
                btnAdd.Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills the search tree with every indicator whose symbol or name contains the search text,
    ''' ignoring case. Results are flat root nodes keyed by symbol, and an indicator listed in
    ''' several groups gets one node per group. An empty search only clears the results. FormStatus
    ''' is Loading while the tree is filled and becomes Ready afterwards.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            TabControl2.SelectedIndex = 2
            If TextBoxSearch.Text = "" Then
                TreeViewSearch.Nodes.Clear()
                Exit Sub
            End If
            TreeViewSearch.Nodes.Clear()
            Dim NewNode As TreeNode
            NewNode = Nothing
            Me.FormStatus = PropertiesState.Loading
            TreeViewSearch.BeginUpdate()
            ' Groups are counted from 1 but read at idx - 1, so all groups are visited; an empty
            ' group list adds nothing.
            For idx As Integer = 1 To MainChart.TAGlobal.TechnicalGroups.Count
                Dim ig As TorneRel.Libraries.TechnicalAnalysis.IndicatorGroupProperty = MainChart.TAGlobal.TechnicalGroups(idx - 1)
                For Each pIND As TorneRel.Libraries.TechnicalAnalysis.IndicatorProperty In ig.Indicators
                    If InStr(pIND.IndicatorSymbol, TextBoxSearch.Text, CompareMethod.Text) > 0 OrElse InStr(pIND.IndicatorName, TextBoxSearch.Text, CompareMethod.Text) > 0 Then
                        Dim newIndy As TreeNode
                        newIndy = TreeViewSearch.Nodes.Add(pIND.IndicatorSymbol, pIND.IndicatorName)
                        ' An indicator without a registered command is greyed out, marked
                        ' "(Optional)" and tagged "Disabled", so TreeViewOverlays_NodeMouseClick
                        ' will not load it.
                        If MainChart.CommandList.GetCommand("." & pIND.IndicatorSymbol) = "" Then
                            newIndy.Text &= " (Optional)"
                            newIndy.ForeColor = Color.Gray
                            newIndy.Tag = "Disabled"
                        End If
                    End If
                Next
            Next
            TreeViewSearch.Sort()
            TreeViewSearch.EndUpdate()
            Me.FormStatus = PropertiesState.Ready
            TreeViewSearch.ExpandAll()
            ' Focus passes through the tree and ends in the search box, ready for the next query.
            TreeViewSearch.Focus()
            TextBoxSearch.Focus()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Does nothing while b_load is False. Positions 3 to 7 map to named line types; any other
    ''' position, including -1, is stored directly as the enum value, so the first combo items must
    ''' follow the enum's numbering. When editing an existing indicator, the chosen type is sent to
    ''' the chart control for the active indicator's first series, then the chart is redrawn.
    ''' CheckShowHistogramColor runs in every mode.
    ''' </summary>
    Private Sub cmbLineType1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLineType1.SelectedValueChanged
        Try
            If Not b_load Then Exit Sub
            If Me.cmbLineType1.SelectedIndex = 4 Then
                objProp.LineSeries.Item(0).DisplayType = LineSerie.LineSerieTypes.LineBreak
            ElseIf Me.cmbLineType1.SelectedIndex = 3 Then
                objProp.LineSeries.Item(0).DisplayType = LineSerie.LineSerieTypes.LineHistogramWithNegative
            ElseIf Me.cmbLineType1.SelectedIndex = 5 Then
                objProp.LineSeries.Item(0).DisplayType = LineSerie.LineSerieTypes.LineRange
            ElseIf Me.cmbLineType1.SelectedIndex = 6 Then
                objProp.LineSeries.Item(0).DisplayType = LineSerie.LineSerieTypes.HighLowClose
            ElseIf Me.cmbLineType1.SelectedIndex = 7 Then
                objProp.LineSeries.Item(0).DisplayType = LineSerie.LineSerieTypes.CurveFill
            Else
                objProp.LineSeries.Item(0).DisplayType = cmbLineType1.SelectedIndex
            End If

            If Me.FormStatus = PropertiesState.Update Then
                ' Each type listed here passes its own numeric code to SetSerieProp; a type not
                ' listed sends nothing before the redraw.
                Select Case objProp.LineSeries.Item(0).DisplayType
                    Case LineSerie.LineSerieTypes.Candle
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series.Item(0).Name, False, 0, 503, "")
                    Case LineSerie.LineSerieTypes.CandleStick
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series.Item(0).Name, False, 0, 507, "")
                    Case LineSerie.LineSerieTypes.Line
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series.Item(0).Name, False, 0, 502, "")
                    Case LineSerie.LineSerieTypes.LineBreak
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series.Item(0).Name, False, 0, 516, "")
                    Case LineSerie.LineSerieTypes.LineHistogramWithNegative
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series.Item(0).Name, False, 0, 517, "")
                    Case LineSerie.LineSerieTypes.LineRange
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series.Item(0).Name, False, 0, 518, "")
                    Case LineSerie.LineSerieTypes.HighLowClose
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series.Item(0).Name, False, 0, 524, "")
                    Case LineSerie.LineSerieTypes.CurveFill
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series.Item(0).Name, False, 0, 525, "")
                End Select
                MainChart.RefreshActiveIndicator(True)
            End If
            CheckShowHistogramColor()
        Catch ex As Exception
        End Try
    End Sub

End Class
