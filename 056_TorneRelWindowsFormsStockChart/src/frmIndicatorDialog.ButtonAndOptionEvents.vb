' Handles the indicator dialog's list, button and option events. Picking an indicator in one of
' the tree views puts its property object in the shared field objProp, fills the property controls
' and sets which add buttons are usable. The option handlers write each control's value back into
' objProp, and only push the change to the live chart through MainChart.RefreshActiveIndicator
' when FormStatus is Update. A selection handler must have set objProp before any option handler
' runs, because the option handlers use objProp without a null check. The line-type handlers also
' send the chosen display type to the chart control, then show or hide the histogram up/down
' colour choice.
Imports TorneRel.Libraries.TechnicalAnalysis

Partial Public Class frmIndicatorDialog
    Inherits TorneRel.Windows.Forms.StockChart.MasterForm


    ''' <summary>
    ''' Shows the indicator picked in the custom tree. Nothing happens for a null node, a node with
    ''' a non-empty Tag, or a root node, apart from the focus change at the end. Only paths under
    ''' the "Indicator Custom" root build a new TechnicalIC; for any other root, objProp is left as
    ''' it was and that object is what gets displayed.
    ''' </summary>
    Public Sub ClickTreeView(ByVal n As TreeNode)
        Try
            Dim Name As String = ""
            Dim objTech As IndicatorProperty = Nothing
            ' AddNew is set before the controls are filled, so the option handlers fired while
            ' filling them change objProp but do not refresh the chart, since they only refresh in
            ' the Update state.
            FormStatus = PropertiesState.AddNew

            HideAllControl()
            Select Case n Is Nothing
                Case True
                Case Else
                    ' Search results whose command is missing get the Tag "Disabled" in
                    ' Button1_Click, so this test keeps them from being opened.
                    If n.Tag = "" Then
                        Name = n.FullPath
                        ' FullPath joins node texts with the tree's path separator, so a root node
                        ' has no "\" and is skipped. For example "Indicator Custom\MyFormula"
                        ' splits into tempName(0) = "Indicator Custom" and tempName(1) =
                        ' "MyFormula".
                        If InStr(Name, "\") > 0 Then
                            ' A missing .ini file or a failed calculation is reported here, and
                            ' the indicator cannot then be added.
                            Try
                                Dim tempName() As String = Split(Name, "\", , CompareMethod.Text)
                                If tempName(0) = "Indicator Custom" Then
                                    objProp = New TechnicalIC
                                    ' The output setting is copied from the main chart before
                                    ' Calculate runs.
                                    CType(objProp, TechnicalIC).TS_OUTPUT = MainChart.TS_OUTPUT
                                    objProp.strBIName = tempName(1)
                                    ' The formula is the whole text of <pathTrdescript>\<indicator
                                    ' name>.ini. A missing file throws here and is caught below.
                                    Dim strFormula As String = My.Computer.FileSystem.ReadAllText(MainChart.pathTrdescript & "\" & tempName(1) & ".ini")
                                    objProp.strBIFormular = strFormula
                                    ' Data is taken at the scale type of the active chart's first
                                    ' panel, whatever panel the indicator is later added to.
                                    objProp.Db = MainChart.GetDataIndicatorByScale(MainChart.ActiveChart.Panels(0).ScaleType)
                                    ' Calculating now, inside the Try, makes a bad formula fail
                                    ' here with a message and disabled add buttons, instead of
                                    ' being accepted and added.
                                    CType(objProp, TechnicalIC).Calculate()
                                End If
                            Catch ex As Exception
                                btnAdd.Enabled = False
                                btnAddNew.Enabled = False
                                MessageBox.Show(ex.Message)
                                Exit Sub
                            End Try
                            ' LoadSourceType runs before ShowProperties, so the source choices
                            ' exist before the property values are put into the controls.
                            LoadSourceType()
                            ShowProperties()
                            ' Overlay-only indicators keep Add but lose Add New. That branch
                            ' doesn't touch btnAddNew.Visible, so it stays as HideAllControl or an
                            ' earlier selection left it.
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
                            ' Remove is shown but disabled, because the selection is a catalog
                            ' entry being added, not an indicator already on the chart.
                            btnRemove.Enabled = False
                            btnRemove.Visible = True
                        End If
                    End If

            End Select
            TreeViewCustom.Focus()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Serves both the overlays tree and the search tree. The ListBox1 selection is cleared first,
    ''' so no listed item stays selected while a tree node is shown.
    ''' </summary>
    Private Sub TreeViewOverlays_NodeMouseClick(sender As Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewSearch.NodeMouseClick, TreeViewOverlays.NodeMouseClick
        Try
            ListBox1.SelectedIndex = -1
            Dim Name As String = ""
            Dim objTech As IndicatorProperty = Nothing
            FormStatus = PropertiesState.AddNew

            HideAllControl()
            Select Case e.Node Is Nothing
                Case True
                Case Else
                    If e.Node.Tag = "" Then
                        Name = e.Node.FullPath
                        ' The node Name is the indicator symbol, because Button1_Click adds search
                        ' nodes with the symbol as their key. The "." prefix matches the form of
                        ' the command lookup key used there.
                        objProp = GlobalTechnical.GetTechnical("." & e.Node.Name)
                        LoadSourceType()
                        ShowProperties()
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
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Like the other checkbox handlers, this one marks objProp as changed and only redraws when an
    ''' indicator already on the chart is being edited (Update).
    ''' </summary>
    Private Sub chkTickVisibled_CheckedChanged(sender As Object, e As EventArgs) Handles chkTickVisibled.CheckedChanged
        objProp.TickVisibled = chkTickVisibled.Checked
        objProp.PropertyChanged = True
        If FormStatus = PropertiesState.Update Then
            MainChart.RefreshActiveIndicator(True)
        End If
    End Sub
    ''' <summary>
    ''' Each increment, decrement and colour button forwards its sender, so one shared routine can
    ''' tell which button was pressed.
    ''' </summary>
    Private Sub btnInc1_Click(sender As Object, e As EventArgs) Handles btnInc1.Click
        OnClickIncDec(sender, e)
    End Sub

    Private Sub btnInc2_Click(sender As Object, e As EventArgs) Handles btnInc2.Click
        OnClickIncDec(sender, e)
    End Sub

    Private Sub btnInc3_Click(sender As Object, e As EventArgs) Handles btnInc3.Click
        OnClickIncDec(sender, e)
    End Sub

    Private Sub btnInc4_Click(sender As Object, e As EventArgs) Handles btnInc4.Click
        OnClickIncDec(sender, e)
    End Sub

    Private Sub btnInc5_Click(sender As Object, e As EventArgs)
        OnClickIncDec(sender, e)
    End Sub

    Private Sub btnInc6_Click(sender As Object, e As EventArgs)
        OnClickIncDec(sender, e)
    End Sub

    Private Sub btnDec1_Click(sender As Object, e As EventArgs) Handles btnDec1.Click
        OnClickIncDec(sender, e)
    End Sub

    Private Sub btnDec2_Click(sender As Object, e As EventArgs) Handles btnDec2.Click
        OnClickIncDec(sender, e)
    End Sub

    Private Sub btnDec3_Click(sender As Object, e As EventArgs) Handles btnDec3.Click
        OnClickIncDec(sender, e)
    End Sub

    Private Sub btnDec4_Click(sender As Object, e As EventArgs) Handles btnDec4.Click
        OnClickIncDec(sender, e)
    End Sub

    Private Sub btnDec5_Click(sender As Object, e As EventArgs)
        OnClickIncDec(sender, e)
    End Sub

    Private Sub btnDec6_Click(sender As Object, e As EventArgs) Handles btnDec6.Click
        OnClickIncDec(sender, e)
    End Sub

    ''' <summary>
    ''' Colour buttons share OnClickColor in the same way as the step buttons share OnClickIncDec.
    ''' </summary>
    Private Sub btnColor1_Click(sender As Object, e As EventArgs) Handles btnColor1.Click
        OnClickColor(sender, e)
    End Sub

    Private Sub btnColor2_Click(sender As Object, e As EventArgs) Handles btnColor2.Click
        OnClickColor(sender, e)
    End Sub

    Private Sub btnColor3_Click(sender As Object, e As EventArgs) Handles btnColor3.Click
        OnClickColor(sender, e)
    End Sub

    Private Sub btnColor4_Click(sender As Object, e As EventArgs) Handles btnColor4.Click
        OnClickColor(sender, e)
    End Sub

    Private Sub btnColor6_Click(sender As Object, e As EventArgs)
        OnClickColor(sender, e)
    End Sub

    Private Sub btnColor7_Click(sender As Object, e As EventArgs)
        OnClickColor(sender, e)
    End Sub

    Private Sub btnColor8_Click(sender As Object, e As EventArgs)
        OnClickColor(sender, e)
    End Sub

    Private Sub btnColor5_Click(sender As Object, e As EventArgs) Handles btnColor5.Click
        OnClickColor(sender, e)
    End Sub

    ''' <summary>
    ''' Keeps at most one indicator with signal price display on the active chart. Checking the box
    ''' turns it off on every other indicator that supports it; unchecking changes only objProp.
    ''' Each ObjProperty is cast to Technical, so a property object of another type would throw
    ''' here.
    ''' </summary>
    Private Sub chkSignalPrice_CheckedChanged(sender As Object, e As EventArgs) Handles chkSignalPrice.CheckedChanged
        For Each ind As Indicator In MainChart.ActiveChart.Indicators
            If CType(ind.ObjProperty, Technical).SupportSignalPrice AndAlso Not ind.ObjProperty Is objProp AndAlso chkSignalPrice.Checked Then
                CType(ind.ObjProperty, Technical).DisplaySignalPrice = False
            End If

        Next
        objProp.DisplaySignalPrice = chkSignalPrice.Checked
        If FormStatus = PropertiesState.Update Then
            MainChart.RefreshActiveIndicator(True)
        End If
    End Sub
    Private Sub chkAlertBS_CheckedChanged(sender As Object, e As EventArgs) Handles chkAlertBS.CheckedChanged
        objProp.Alert = chkAlertBS.Checked
        objProp.PropertyChanged = True
        If FormStatus = PropertiesState.Update Then
            MainChart.RefreshActiveIndicator(True)
        End If
    End Sub

    Private Sub chkRealtimePortal_CheckedChanged(sender As Object, e As EventArgs) Handles chkRealtimePortal.CheckedChanged
        objProp.EnabledRealtimePortalCalculation = chkRealtimePortal.Checked
        ' Turning on realtime portal calculation forces the WillSmooth moving-average type for the
        ' FSTO, SSTO and MSTO symbols. Turning it off leaves MAType unchanged.
        If objProp.EnabledRealtimePortalCalculation Then

            If objProp.Symbol = "FSTO" OrElse objProp.Symbol = "SSTO" OrElse objProp.Symbol = "MSTO" Then

                objProp.MAType = Libraries.TechnicalAnalysis.Technical.MATypes.WillSmooth
            End If
        End If
        If FormStatus = PropertiesState.Update Then
            ' The calculation setting changed, so full calculation mode is requested before the
            ' redraw, not just a repaint.
            objProp.CalculateMode = Technical.CalculationModes.fullCalculate
            MainChart.RefreshActiveIndicator(True)
        End If
    End Sub


    ''' <summary>
    ''' Maps the combo index to the up/down colour rule: 1 by close price, 2 by zero, 3 by value,
    ''' and 0 or any other index disables it with an empty type. CheckShowHistogramColor does the
    ''' reverse mapping, so the two must change together.
    ''' </summary>
    Private Sub cbUpDownStyle_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbUpDownStyle.SelectedValueChanged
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
            If FormStatus = PropertiesState.Update Then

                objProp.PropertyChanged = True
                If FormStatus = PropertiesState.Update Then
                    MainChart.RefreshActiveIndicator(True)
                End If
                ' ShowProperties reloads the controls from objProp after the live change, so they
                ' match what the chart now uses.
                ShowProperties()
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The indicator list is refreshed on every tab change, outside the Try, so an error there is
    ''' not swallowed.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        RefreshIndicatorList()
        Try
            If TabControl1.SelectedIndex < 1 Then
                btnAdd.Enabled = False
            Else
                ' Subtraction binds tighter than &, so a SelectedIndex of 2 gives "Add to Panel
                ' 1". Tab 0 disables Add but leaves its caption as it was.
                btnAdd.Text = "Add to Panel " & TabControl1.SelectedIndex - 1

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Fills the search tree with every indicator whose symbol or name contains the search text,
    ''' ignoring case. Empty text just clears the results.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            TabControl2.SelectedIndex = 4
            If TextBoxSearch.Text = "" Then
                TreeViewSearch.Nodes.Clear()
                Exit Sub
            End If

            Dim i, j As Integer
            Dim objTech As IndicatorProperty
            TreeViewSearch.Nodes.Clear()
            Dim parentNote As TreeNode = Nothing


            ' Loading during the rebuild, then Ready, keeps the option handlers from treating the
            ' change as an edit of an indicator on the chart.
            FormStatus = PropertiesState.Loading

            TreeViewSearch.BeginUpdate()
            ' The group count is taken as 1-based and items are read at i - 1, so every group from
            ' index 0 to Count - 1 is visited.
            For i = 1 To MainChart.TAGlobal.TechnicalGroups.Count
                Dim objTG = MainChart.TAGlobal.TechnicalGroups.Item(i - 1)
                For Each objTech In objTG.Indicators
                    If InStr(objTech.IndicatorSymbol, TextBoxSearch.Text, CompareMethod.Text) > 0 OrElse InStr(objTech.IndicatorName, TextBoxSearch.Text, CompareMethod.Text) > 0 Then
                        ' The symbol becomes the node key (its Name), which
                        ' TreeViewOverlays_NodeMouseClick uses to look up the indicator.
                        Dim NewNode = TreeViewSearch.Nodes.Add(objTech.IndicatorSymbol, objTech.IndicatorName)
                        ' Indicators with no registered command stay listed but greyed, labelled
                        ' "(Optional)" and tagged so the click handlers ignore them.
                        If MainChart.CommandList.GetCommand("." & objTech.IndicatorSymbol) = "" Then
                            NewNode.Text += " (Optional)"
                            NewNode.ForeColor = Color.Gray
                            NewNode.Tag = "Disabled"
                        End If
                    End If
                Next
            Next
            ' BeginUpdate/EndUpdate hold back repainting while nodes are added and sorted.
            TreeViewSearch.Sort()
            TreeViewSearch.EndUpdate()

            FormStatus = PropertiesState.Ready
            TreeViewSearch.ExpandAll()
            TreeViewSearch.Focus()
            ' Focus ends in the search box, so the user can keep typing after the results appear.
            TextBoxSearch.Focus()
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' The b_load test keeps selections made while the form loads from being written into objProp.
    ''' </summary>
    Private Sub cmbLineTypeVisible_SelectedValueChanged(sender As Object, e As EventArgs)
        Try
            If b_load = False Then Exit Sub
            Dim index As Integer = 0
            ' Each combo's Tag holds a 1-based series number. For example, Tag 1 edits
            ' LineSeries(0) and the chart's first indicator series.
            index = sender.tag - 1
            ' Index 0 puts back the series' FixType and index 1 switches it to a vertical bar.
            If sender.SelectedIndex = 0 Then
                objProp.LineSeries(index).DisplayType = objProp.LineSeries(index).FixType
            ElseIf sender.SelectedIndex = 1 Then
                objProp.LineSeries(index).DisplayType = LineSerie.LineSerieTypes.VerticalBar
            End If

            If FormStatus = PropertiesState.Update Then
                ' The chart control takes a numeric code for each display type.
                ' cmbLineType1_SelectedValueChanged uses the same codes for the types it handles,
                ' so a change here must be made there too.
                Select Case objProp.LineSeries(index).DisplayType
                    Case LineSerie.LineSerieTypes.Histogram
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(index).Name, False, 0, 503, "")
                    Case LineSerie.LineSerieTypes.Column
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(index).Name, False, 0, 507, "")
                    Case LineSerie.LineSerieTypes.Line
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(index).Name, False, 0, 502, "")
                    Case LineSerie.LineSerieTypes.VerticalBar
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(index).Name, False, 0, 516, "")
                    Case LineSerie.LineSerieTypes.HiCloseLoBar
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(index).Name, False, 0, 517, "")
                    Case LineSerie.LineSerieTypes.HiLoSmallBar
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(index).Name, False, 0, 518, "")
                    Case LineSerie.LineSerieTypes.CandleStick
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(index).Name, False, 0, 524, "")
                    Case LineSerie.LineSerieTypes.LineSpine
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(index).Name, False, 0, 525, "")
                    Case LineSerie.LineSerieTypes.HorizontalSpine
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(index).Name, False, 0, 528, "")
                    Case LineSerie.LineSerieTypes.Arearange
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(index).Name, False, 0, 529, "")
                    Case LineSerie.LineSerieTypes.Columnrange
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(index).Name, False, 0, 530, "")
                    Case LineSerie.LineSerieTypes.Candlerange
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(index).Name, False, 0, 531, "")
                    Case LineSerie.LineSerieTypes.BaseLine
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(index).Name, False, 0, 532, "")
                    Case LineSerie.LineSerieTypes.BaseColumn
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(index).Name, False, 0, 533, "")
                    Case LineSerie.LineSerieTypes.DotLines
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(index).Name, False, 0, 514, "")
                    Case LineSerie.LineSerieTypes.DotNoLines
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(index).Name, False, 0, 514, "")
                End Select
                MainChart.RefreshActiveIndicator(True)
            End If

            ' Runs whatever the form state, because a new display type can add or remove the last
            ' histogram series.
            CheckShowHistogramColor()

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Shared by the five line-type combos. Indexes 3 to 7 are mapped explicitly. Any other index
    ''' is stored as the enum value itself, so items 0 to 2 depend on their list positions equalling
    ''' those enum values; for example, index 1 stores LineSerieTypes value 1.
    ''' </summary>
    Private Sub cmbLineType1_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbLineType1.SelectedValueChanged, cmbLineType4.SelectedValueChanged, cmbLineType3.SelectedValueChanged, cmbLineType2.SelectedValueChanged, cmbLineType5.SelectedValueChanged
        Try
            If b_load = False Then Exit Sub
            Dim index As Integer = 0
            index = sender.tag - 1

            If sender.SelectedIndex = 4 Then
                objProp.LineSeries(index).DisplayType = LineSerie.LineSerieTypes.VerticalBar
            ElseIf sender.SelectedIndex = 3 Then
                objProp.LineSeries(index).DisplayType = LineSerie.LineSerieTypes.HiCloseLoBar
            ElseIf sender.SelectedIndex = 5 Then
                objProp.LineSeries(index).DisplayType = LineSerie.LineSerieTypes.HiLoSmallBar
            ElseIf sender.SelectedIndex = 6 Then
                objProp.LineSeries(index).DisplayType = LineSerie.LineSerieTypes.CandleStick
            ElseIf sender.SelectedIndex = 7 Then
                objProp.LineSeries(index).DisplayType = LineSerie.LineSerieTypes.LineSpine
            Else
                objProp.LineSeries(index).DisplayType = sender.SelectedIndex
            End If

            If FormStatus = PropertiesState.Update Then


                ' Only the types this combo can produce are sent to the chart control. Any other
                ' stored type still gets the redraw but no display-type call.
                Select Case objProp.LineSeries(index).DisplayType
                    Case LineSerie.LineSerieTypes.Histogram
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(index).Name, False, 0, 503, "")
                    Case LineSerie.LineSerieTypes.Column
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(index).Name, False, 0, 507, "")
                    Case LineSerie.LineSerieTypes.Line
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(index).Name, False, 0, 502, "")
                    Case LineSerie.LineSerieTypes.VerticalBar
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(index).Name, False, 0, 516, "")
                    Case LineSerie.LineSerieTypes.HiCloseLoBar
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(index).Name, False, 0, 517, "")
                    Case LineSerie.LineSerieTypes.HiLoSmallBar
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(index).Name, False, 0, 518, "")
                    Case LineSerie.LineSerieTypes.CandleStick
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(index).Name, False, 0, 524, "")
                    Case LineSerie.LineSerieTypes.LineSpine
                        MainChart.AxStockChart.SetSerieProp("SET_DISPLAY_TYPE", MainChart.ActiveChart.ActiveIndicator.Series(index).Name, False, 0, 525, "")
                End Select
                MainChart.RefreshActiveIndicator(True)
            End If

            CheckShowHistogramColor()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the up/down colour choice only when at least one series of objProp is a histogram, and
    ''' selects the entry that matches objProp's current setting. With no series the loop doesn't
    ''' run and the choice stays hidden.
    ''' </summary>
    Private Sub CheckShowHistogramColor()
        Try
            Dim check As Boolean = False


            For n As Integer = 0 To objProp.LineSeries.Count - 1

                ' The loop stops at the first histogram, so check is only left False when no
                ' series is a histogram.
                If objProp.LineSeries(n).DisplayType = LineSerie.LineSerieTypes.Histogram Then
                    check = True
                    Exit For
                Else
                    check = False
                End If


            Next

            If check = True Then
                LabelUpDownStyle.Visible = True
                cbUpDownStyle.Visible = True
                ' The stored type string only counts when EnabledDisplayUpDownColor is also set;
                ' otherwise entry 0 is chosen. A change of SelectedIndex here can fire
                ' cbUpDownStyle_SelectedValueChanged, which writes the same values back and, in
                ' Update state, refreshes the chart and reruns ShowProperties.
                If objProp.DisplayUpDownType = "DISPLAY_COLOR_BY_CLOSE_PRICE" AndAlso objProp.EnabledDisplayUpDownColor = True Then
                    cbUpDownStyle.SelectedIndex = 1

                ElseIf objProp.DisplayUpDownType = "DISPLAY_COLOR_BY_ZERO" AndAlso objProp.EnabledDisplayUpDownColor = True Then
                    cbUpDownStyle.SelectedIndex = 2
                ElseIf objProp.DisplayUpDownType = "DISPLAY_COLOR_BY_VALUE" AndAlso objProp.EnabledDisplayUpDownColor = True Then
                    cbUpDownStyle.SelectedIndex = 3
                Else
                    cbUpDownStyle.SelectedIndex = 0
                End If
            Else
                ' Hiding the controls leaves objProp's up/down settings as they were.
                LabelUpDownStyle.Visible = False
                cbUpDownStyle.Visible = False
            End If


        Catch ex As Exception

        End Try
    End Sub


End Class
