' Fills the indicator dialog's controls from the current indicator's properties in objProp, and
' handles the dialog's list, add, remove and parameter step actions against MainChart.ActiveChart.
' Load wires the handlers, puts the parameter controls into lists grouped by slot, and adds one
' tab per chart panel after the first tab. Picking a list row looks up the chart indicator through
' oListTempIndy, copies its ObjProperty into objProp, and redraws the controls through
' LoadSourceType and ShowProperties. Adding only runs in the AddNew state and then moves to the
' new indicator, while removing selects a neighbour row. FormStatus and b_load are the shared
' state the other handlers can read.
Imports TorneRel.Libraries.TechnicalAnalysis

Partial Public Class frmIndicatorDialog
    Inherits MasterForm

    ''' <summary>
    ''' Shows the colour button, type combo and size combo for series i_index of objProp. If objProp
    ''' has no such series, those three controls are hidden. The shared lblLineSize label is shown
    ''' whenever a size gets selected. In every branch, a series LineSize of -99 means the series
    ''' has no size of its own, so the indicator-wide objProp.LineSize is used. Sizes are 1-based
    ''' and combo items 0-based, so a size of 3 selects item 2.
    ''' </summary>
    Private Sub showObjPropByParam(ByVal i_index As Int32, ByRef cmbLineSizeObj As ComboBox, ByRef cmbLineTypeObj As ComboBox, ByRef cmbLineTypeShowHideObj As ComboBox, ByRef buttonObj As Button)
        'IF have lineSeries THEN
        If objProp.LineSeries.Count > i_index Then
            ShowColorObj(buttonObj, objProp.LineSeries.Item(i_index).Name, objProp.LineSeries(i_index).LineColor)
            ' For Bar, Dot and Line the combo item index is the enum value itself. The Histo kinds
            ' below map to fixed item numbers instead.
            If objProp.LineSeries(i_index).DisplayType = LineSerie.LineSerieTypes.Bar Or objProp.LineSeries(i_index).DisplayType = LineSerie.LineSerieTypes.Dot Or objProp.LineSeries(i_index).DisplayType = LineSerie.LineSerieTypes.Line Then
                cmbLineTypeObj.Visible = True
                cmbLineTypeObj.SelectedIndex = objProp.LineSeries(i_index).DisplayType '0=bar, 1=line, 2=dot
                If CInt(objProp.LineSeries(i_index).LineSize) <> -99 Then
                    cmbLineSizeObj.SelectedIndex = CInt(objProp.LineSeries(i_index).LineSize) - 1
                    cmbLineSizeObj.Visible = True
                    lblLineSize.Visible = True
                Else
                    cmbLineSizeObj.SelectedIndex = CInt(objProp.LineSize) - 1
                    cmbLineSizeObj.Visible = True
                    lblLineSize.Visible = True
                End If

            End If
            '1.b) IF ShowHideOnly THEN (bb_line)
            If objProp.LineSeries(i_index).ShowHideOnly Then
                cmbLineTypeShowHideObj.Visible = True
                cmbLineTypeObj.Visible = False '0=Show, 1=hide
                ' A ShowHideOnly series stored as Histo counts as hidden (item 1), and any other
                ' display type counts as shown (item 0).
                If objProp.LineSeries(i_index).DisplayType = LineSerie.LineSerieTypes.Histo Then
                    cmbLineTypeShowHideObj.SelectedIndex = 1
                Else
                    cmbLineTypeShowHideObj.SelectedIndex = 0
                End If
            Else
                cmbLineTypeShowHideObj.Visible = False '0=Show, 1=hide
                '2) IF LineType=4 THEN
                If objProp.LineSeries(i_index).DisplayType = LineSerie.LineSerieTypes.Histo Then
                    cmbLineTypeObj.Visible = True
                    cmbLineTypeObj.SelectedIndex = 4 'bb_line
                    If CInt(objProp.LineSeries(i_index).LineSize) <> -99 Then
                        cmbLineSizeObj.SelectedIndex = CInt(objProp.LineSeries(i_index).LineSize) - 1
                        cmbLineSizeObj.Visible = True
                        lblLineSize.Visible = True
                    Else
                        cmbLineSizeObj.SelectedIndex = CInt(objProp.LineSize) - 1
                        cmbLineSizeObj.Visible = True
                        lblLineSize.Visible = True
                    End If
                ElseIf objProp.LineSeries(i_index).DisplayType = LineSerie.LineSerieTypes.Histo2 Then
                    cmbLineTypeObj.Visible = True
                    cmbLineTypeObj.SelectedIndex = 3 'histo2
                    If CInt(objProp.LineSeries(i_index).LineSize) <> -99 Then
                        cmbLineSizeObj.SelectedIndex = CInt(objProp.LineSeries(i_index).LineSize) - 1
                        cmbLineSizeObj.Visible = True
                        lblLineSize.Visible = True
                    Else
                        cmbLineSizeObj.SelectedIndex = CInt(objProp.LineSize) - 1
                        cmbLineSizeObj.Visible = True
                        lblLineSize.Visible = True
                    End If
                ElseIf objProp.LineSeries(i_index).DisplayType = LineSerie.LineSerieTypes.HistoMacd Then
                    cmbLineTypeObj.Visible = True
                    cmbLineTypeObj.SelectedIndex = 6 'HistoMacd
                    If CInt(objProp.LineSeries(i_index).LineSize) <> -99 Then
                        cmbLineSizeObj.SelectedIndex = CInt(objProp.LineSeries(i_index).LineSize) - 1
                        cmbLineSizeObj.Visible = True
                        lblLineSize.Visible = True
                    Else
                        cmbLineSizeObj.SelectedIndex = CInt(objProp.LineSize) - 1
                        cmbLineSizeObj.Visible = True
                        lblLineSize.Visible = True
                    End If
                ElseIf objProp.LineSeries(i_index).DisplayType = LineSerie.LineSerieTypes.HistoRsi Then
                    cmbLineTypeObj.Visible = True
                    cmbLineTypeObj.SelectedIndex = 7 'HistoRsi
                    If CInt(objProp.LineSeries(i_index).LineSize) <> -99 Then
                        cmbLineSizeObj.SelectedIndex = CInt(objProp.LineSeries(i_index).LineSize) - 1
                        cmbLineSizeObj.Visible = True
                        lblLineSize.Visible = True
                    Else
                        cmbLineSizeObj.SelectedIndex = CInt(objProp.LineSize) - 1
                        cmbLineSizeObj.Visible = True
                        lblLineSize.Visible = True
                    End If
                ElseIf objProp.LineSeries(i_index).DisplayType = LineSerie.LineSerieTypes.HistoVol Then
                    cmbLineTypeObj.Visible = True
                    cmbLineTypeObj.SelectedIndex = 5 'HistoVol
                    If CInt(objProp.LineSeries(i_index).LineSize) <> -99 Then
                        cmbLineSizeObj.SelectedIndex = CInt(objProp.LineSeries(i_index).LineSize) - 1
                        cmbLineSizeObj.Visible = True
                        lblLineSize.Visible = True
                    Else
                        cmbLineSizeObj.SelectedIndex = CInt(objProp.LineSize) - 1
                        cmbLineSizeObj.Visible = True
                        lblLineSize.Visible = True
                    End If
                ElseIf objProp.LineSeries(i_index).DisplayType = LineSerie.LineSerieTypes.ThickLine0 _
                    Or objProp.LineSeries(i_index).DisplayType = LineSerie.LineSerieTypes.ThinLine0 _
                    Or objProp.LineSeries(i_index).DisplayType = LineSerie.LineSerieTypes.ThinLine1 _
                    Or objProp.LineSeries(i_index).DisplayType = LineSerie.LineSerieTypes.ThinLine2 Then
                    If CInt(objProp.LineSeries(i_index).LineSize) <> -99 Then
                        cmbLineSizeObj.SelectedIndex = CInt(objProp.LineSeries(i_index).LineSize) - 1
                        cmbLineSizeObj.Visible = True
                        lblLineSize.Visible = True
                    Else
                        cmbLineSizeObj.SelectedIndex = CInt(objProp.LineSize) - 1
                        cmbLineSizeObj.Visible = True
                        lblLineSize.Visible = True
                    End If
                End If
            End If
        Else
            ' lblLineSize is not hidden here because it is shared with the other series rows.
            buttonObj.Visible = False
            cmbLineTypeObj.Visible = False
            cmbLineSizeObj.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' MATypes values start one above the combo's item indexes, so a MATypes value of 3 selects
    ''' item 2. The index is only written when it differs, which avoids raising SelectedIndexChanged
    ''' for nothing.
    ''' </summary>
    Private Sub ShowMAType(ByVal MAType As TorneRel.Libraries.TechnicalAnalysis.Technical.MATypes)
        If cmbMAType.SelectedIndex <> CInt(MAType) - 1 Then
            cmbMAType.SelectedIndex = CInt(MAType) - 1
        End If
        If lblMaType.Visible = False Then
            lblMaType.Visible = True
        End If
        If cmbMAType.Visible = False Then
            cmbMAType.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Same as ShowMAType, but for the second moving-average combo and label.
    ''' </summary>
    Private Sub ShowMAType2(ByVal MAType As TorneRel.Libraries.TechnicalAnalysis.Technical.MATypes)
        If cmbMAType2.SelectedIndex <> CInt(MAType) - 1 Then
            cmbMAType2.SelectedIndex = CInt(MAType) - 1
        End If
        If lblMaType2.Visible = False Then
            lblMaType2.Visible = True
        End If
        If cmbMAType2.Visible = False Then
            cmbMAType2.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Selects, in the first (SourceIndex 1) or second (SourceIndex 2) source combo, the item whose
    ''' Name matches SourceName, and makes the combo and its label visible. For any other
    ''' SourceIndex the combo stays Nothing, the first use of it throws, and the empty Catch turns
    ''' the call into a no-op.
    ''' </summary>
    Private Sub ShowSourceByName(ByVal SourceIndex As Int32, ByVal SourceName As String)
        Try
            Dim oTempSerie As Serie
            Dim itemIndex As Int32 = 0
            Dim oTempcmbSource As ComboBox = Nothing
            Dim oTempLbl As Label = Nothing
            If SourceIndex = 1 Then
                oTempcmbSource = cmbSource
                oTempLbl = lblSource
            ElseIf SourceIndex = 2 Then
                oTempcmbSource = cmbSource2
                oTempLbl = lblSource2
            End If
            ' The selection is cleared first, so if no item matches, the combo is left with
            ' nothing selected.
            oTempcmbSource.SelectedIndex = -1
            ' Each combo item is read as a Serie, and the loop keeps its own counter because For
            ' Each gives no position.
            For Each oTempSerie In oTempcmbSource.Items
                ' UCase on both sides makes the match case-insensitive, and Exit For keeps the
                ' first match when names repeat.
                If UCase(oTempSerie.Name) = UCase(SourceName) Then
                    oTempcmbSource.SelectedIndex = itemIndex
                    Exit For
                End If
                itemIndex += 1
            Next
            If oTempcmbSource.Visible = False Then
                oTempcmbSource.Visible = True
            End If
            If oTempLbl.Visible = False Then
                oTempLbl.Visible = True
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub HideAllControl()
    End Sub

    Private Sub frmIndicatorDialog_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave

    End Sub

    Private Sub frmIndicatorDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' SelectedIndicatorIndex starts at -1 so that nothing counts as selected until a list row
        ' is picked.
        userResizable = False
        SelectedIndicatorIndex = -1
        LoadMovingAverageType()

        ' All six parameter boxes share these three handlers, which tell the boxes apart by
        ' sender.
        AddHandler txtParam1.Click, AddressOf OnClickTextParam
        AddHandler txtParam2.Click, AddressOf OnClickTextParam
        AddHandler txtParam3.Click, AddressOf OnClickTextParam
        AddHandler txtParam4.Click, AddressOf OnClickTextParam
        AddHandler txtParam5.Click, AddressOf OnClickTextParam
        AddHandler txtParam6.Click, AddressOf OnClickTextParam


        AddHandler txtParam1.TextChanged, AddressOf OnTextChangedParam
        AddHandler txtParam2.TextChanged, AddressOf OnTextChangedParam
        AddHandler txtParam3.TextChanged, AddressOf OnTextChangedParam
        AddHandler txtParam4.TextChanged, AddressOf OnTextChangedParam
        AddHandler txtParam5.TextChanged, AddressOf OnTextChangedParam
        AddHandler txtParam6.TextChanged, AddressOf OnTextChangedParam

        AddHandler txtParam1.KeyDown, AddressOf OnTextKeyDownParam
        AddHandler txtParam2.KeyDown, AddressOf OnTextKeyDownParam
        AddHandler txtParam3.KeyDown, AddressOf OnTextKeyDownParam
        AddHandler txtParam4.KeyDown, AddressOf OnTextKeyDownParam
        AddHandler txtParam5.KeyDown, AddressOf OnTextKeyDownParam
        AddHandler txtParam6.KeyDown, AddressOf OnTextKeyDownParam

        AddHandler btnAdd.Click, AddressOf OnClickAdd
        AddHandler btnAddNew.Click, AddressOf OnClickAdd
        AddHandler btnRemove.Click, AddressOf OnClickRemove

        ' Both Click and SelectedIndexChanged go to OnChangeListBox, so clicking the row that is
        ' already selected reloads it too.
        AddHandler ListBox1.Click, AddressOf OnChangeListBox
        AddHandler ListBox1.SelectedIndexChanged, AddressOf OnChangeListBox

        ' Typing in a source combo raises TextChanged as well as SelectedIndexChanged, so both
        ' call SelectSourceChanged.
        AddHandler cmbSource.SelectedIndexChanged, AddressOf SelectSourceChanged
        AddHandler cmbSource.TextChanged, AddressOf SelectSourceChanged
        AddHandler cmbSource2.SelectedIndexChanged, AddressOf SelectSourceChanged
        AddHandler cmbSource2.TextChanged, AddressOf SelectSourceChanged

        AddHandler cmbLineSize1.SelectedIndexChanged, AddressOf SelectLineSizeChanged
        AddHandler cmbLineSize2.SelectedIndexChanged, AddressOf SelectLineSizeChanged
        AddHandler cmbLineSize3.SelectedIndexChanged, AddressOf SelectLineSizeChanged
        AddHandler cmbLineSize4.SelectedIndexChanged, AddressOf SelectLineSizeChanged
        AddHandler cmbLineSize5.SelectedIndexChanged, AddressOf SelectLineSizeChanged
        AddHandler cmbLineSize6.SelectedIndexChanged, AddressOf SelectLineSizeChanged
        AddHandler cmbLineSize7.SelectedIndexChanged, AddressOf SelectLineSizeChanged
        AddHandler cmbLineSize8.SelectedIndexChanged, AddressOf SelectLineSizeChanged


        AddHandler cmbDecimal.SelectedIndexChanged, AddressOf SelectDecimalChanged

        'group control
        txtParams.Add(txtParam1)
        txtParams.Add(txtParam2)
        txtParams.Add(txtParam3)
        txtParams.Add(txtParam4)
        txtParams.Add(txtParam5)
        txtParams.Add(txtParam6)

        lblParams.Add(lblParam1)
        lblParams.Add(lblParam2)
        lblParams.Add(lblParam3)
        lblParams.Add(lblParam4)
        lblParams.Add(lblParam5)
        lblParams.Add(lblParam6)

        btnIncParams.Add(btnInc1)
        btnIncParams.Add(btnInc2)
        btnIncParams.Add(btnInc3)
        btnIncParams.Add(btnInc4)
        btnIncParams.Add(btnInc5)
        btnIncParams.Add(btnInc6)

        btnDecParams.Add(btnDec1)
        btnDecParams.Add(btnDec2)
        btnDecParams.Add(btnDec3)
        btnDecParams.Add(btnDec4)
        btnDecParams.Add(btnDec5)
        btnDecParams.Add(btnDec6)

        ' There are eight colour buttons against six parameter slots, matching the eight line-size
        ' combos wired above.
        btnColorParams.Add(btnColor1)
        btnColorParams.Add(btnColor2)
        btnColorParams.Add(btnColor3)
        btnColorParams.Add(btnColor4)
        btnColorParams.Add(btnColor5)
        btnColorParams.Add(btnColor6)
        btnColorParams.Add(btnColor7)
        btnColorParams.Add(btnColor8)


        RefreshIndicatorList()
        LoadIndicatorGroup()
        Try
            'Create More Tab For Panel
            Dim i As Int32
            Dim tp As TabPage
            ' Chart panel i goes to tab i+1, because the tabs added here come after the first tab.
            ' With 2 panels, tabs "Panel 0" and "Panel 1" are added at tab indexes 1 and 2. The
            ' tab Name is the panel number as text.
            For i = 0 To MainChart.ActiveChart.Panels.Count - 1
                tp = New TabPage
                tp.Name = i
                tp.Text = "Panel " & i

                TabControl1.TabPages.Add(tp)
            Next

            ' When the active panel is 0, the tab selection is left where it is.
            If MainChart.ActiveChart.ActivePanelIndex <> 0 Then
                TabControl1.SelectedIndex = MainChart.ActiveChart.ActivePanelIndex + 1

            End If

            If MainChart.SupportTradescript = False Then
                TreeViewCustom.Enabled = False
                Button3.Enabled = False
            End If
            If MainChart.SupportBackTest = False Then
                TreeViewExpert.Enabled = False
                Button4.Enabled = False
            End If
            ' A preset maker name selects that node by key under the first root node and opens it
            ' as if clicked. If the key is not found, any exception raised is swallowed by the
            ' Catch below.
            If autoSelectMaker <> "" Then
                TabControl2.SelectedTab = TabPage5
                TreeViewCustom.SelectedNode = TreeViewCustom.Nodes(0).Nodes(autoSelectMaker)


                ClickTreeView(TreeViewCustom.SelectedNode)

            End If

            If autoSelectExpert <> "" Then
                TabControl2.SelectedTab = TabPage8
                TreeViewExpert.SelectedNode = TreeViewExpert.Nodes(0).Nodes(autoSelectExpert)


                ClickTreeViewExpert(TreeViewExpert.SelectedNode)
            End If

        Catch ex As Exception

        End Try

        ' This flag is set even when the Try above stopped early, because the Catch ignores the
        ' error.
        b_load = True ' Tells other code that the Indicator Dialog Box has finished loading.
    End Sub


    ''' <summary>
    ''' Loads the indicator for the picked row into the controls. A row index only means something
    ''' through oListTempIndy, and IndexOf turns that object into its position in the chart's
    ''' Indicators. FormStatus is Ready while LoadSourceType and ShowProperties refill the controls,
    ''' and becomes Update only afterwards. A row of -1 (no selection) does nothing.
    ''' </summary>
    Private Sub OnChangeListBox(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim listTemp As System.Windows.Forms.ListBox = CType(sender, System.Windows.Forms.ListBox)
            If listTemp.SelectedIndex <> -1 Then
                FormStatus = PropertiesState.Ready
                MainChart.ActiveChart.SelectedIndicatorIndex = MainChart.ActiveChart.Indicators.IndexOf(oListTempIndy.Item(listTemp.SelectedIndex))
                SelectedIndicatorIndex = MainChart.ActiveChart.SelectedIndicatorIndex
                objProp = CType(MainChart.ActiveChart.Indicators(MainChart.ActiveChart.SelectedIndicatorIndex).ObjProperty, Technical)
                LoadSourceType()
                ShowProperties()
                btnAdd.Enabled = False
                btnAddNew.Enabled = False
                btnRemove.Enabled = True
                FormStatus = PropertiesState.Update
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Selects all of a parameter box's text on click, so the next keystroke replaces the value. An
    ''' empty box is left alone.
    ''' </summary>
    Private Sub OnClickTextParam(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim txtParam As TextBox = CType(sender, TextBox)
        If txtParam.Text.Length > 0 Then
            txtParam.SelectionStart = 0
            txtParam.SelectionLength = txtParam.Text.Length + 1
        End If

    End Sub

    ''' <summary>
    ''' Removes the selected indicator from the chart and the list, then selects the row above it.
    ''' Removing row 3 selects row 2, and removing row 0 selects the new row 0. Setting
    ''' SelectedIndex fires OnChangeListBox, which loads that indicator.
    ''' </summary>
    Private Sub OnClickRemove(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim ListBoxXX As ListBox = ListBox1
            ' The row index is kept before removal, because SelectedIndex no longer points at it
            ' afterwards.
            Dim ListBoxIndex As Int32 = ListBoxXX.SelectedIndex
            If ListBoxXX.SelectedIndex <> -1 Then

                ' The chart index has to be looked up while the row still exists, because
                ' oListTempIndy is indexed by list row.
                MainChart.ActiveChart.SelectedIndicatorIndex = MainChart.ActiveChart.Indicators.IndexOf(oListTempIndy.Item(ListBoxXX.SelectedIndex))
                SelectedIndicatorIndex = MainChart.ActiveChart.SelectedIndicatorIndex
                MainChart.RemoveIndicator(SelectedIndicatorIndex)

                ListBoxXX.Items.RemoveAt(ListBoxXX.SelectedIndex)
                MainChart.RecycleIndicator()
                ' Reset to -1 because the removed indicator's index no longer refers to it.
                SelectedIndicatorIndex = -1

                RefreshIndicatorList()

            End If


            If ListBoxXX.Items.Count > 0 Then
                ListBoxIndex = ListBoxIndex - 1
                If ListBoxIndex < 0 Then
                    ListBoxXX.SelectedIndex = 0
                Else
                    ListBoxXX.SelectedIndex = ListBoxIndex

                End If


            Else
                HideAllControl()
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Creates the indicator described by objProp, but only when the form is in AddNew state.
    ''' Symbol and Submitted are set before that check, so they change on every click. btnAdd
    ''' creates on the active panel and btnAddNew does not. The clicked button is disabled at the
    ''' end.
    ''' </summary>
    Private Sub OnClickAdd(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Symbol = objProp.Symbol
            Submitted = True

            If FormStatus = PropertiesState.AddNew Then

                If CheckLimitAddIndicator(MainChart, "") = False Then
                    Exit Sub
                End If
                ' Tab n+1 shows panel n, so the tab index minus one gives the panel. The first tab
                ' (index 0) also maps to panel 0.
                If TabControl1.SelectedIndex <> 0 Then
                    MainChart.ActiveChart.ActivePanelIndex = TabControl1.SelectedIndex - 1
                Else
                    MainChart.ActiveChart.ActivePanelIndex = 0
                End If
                Try
                    If sender Is btnAdd Then
                        objProp.CreateOnActivePanel = True
                    Else
                        objProp.CreateOnActivePanel = False
                    End If
                Catch ex As Exception

                End Try

                ' CreateIndicator logs its own errors and then adds nothing, so the last indicator
                ' below would be an older one; that failure is told here instead.
                Dim nIndicators As Integer = MainChart.ActiveChart.Indicators.Count
                MainChart.CreateIndicator(objProp, Nothing)
                If MainChart.ActiveChart.Indicators.Count = nIndicators Then
                    Submitted = False
                    MessageBox.Show("The indicator could not be created.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                Try
                    ' Some symbols also get reference lines through the chart helper that matches
                    ' the symbol, always called with False. A symbol that is not listed gets none.
                    ' Errors here are ignored, so the indicator stays added even if its lines
                    ' fail.
                    If objProp.Symbol = "RSI" OrElse objProp.Symbol = "ULO" Then
                        MainChart.CreateOBLOSLRSI(False)
                    ElseIf objProp.Symbol = "CMO" Then
                        MainChart.CreateOBLOSLCMO(False)
                    ElseIf objProp.Symbol = "AROON" Then
                        MainChart.CreateOBLOSLAROON(False)
                    ElseIf objProp.Symbol = "AROONO" Then
                        MainChart.CreateVLINEZERO(False)
                    ElseIf objProp.Symbol = "MAVO" Then
                        MainChart.CreateVLINEZERO(False)
                    ElseIf objProp.Symbol = "BULL_P" Then
                        MainChart.CreateVLINEZERO(False)
                    ElseIf objProp.Symbol = "BEAR_P" Then
                        MainChart.CreateVLINEZERO(False)
                    ElseIf objProp.Symbol = "ACCDL" Then
                        MainChart.CreateVLINEZERO(False)
                    ElseIf objProp.Symbol = "III" Then
                        MainChart.CreateVLINEZERO(False)
                    ElseIf objProp.Symbol = "CPC" Then
                        MainChart.CreateVLINEZERO(False)
                    ElseIf objProp.Symbol = "CCI" Then
                        MainChart.CreateOBLOSLCCI(False)
                    ElseIf objProp.Symbol = "AC" OrElse objProp.Symbol = "URP_F" OrElse objProp.Symbol = "URP_B" OrElse objProp.Symbol = "URP_I" OrElse objProp.Symbol = "URP_C" OrElse _
                    objProp.Symbol = "GO" OrElse objProp.Symbol = "FT" OrElse objProp.Symbol = "MACD" OrElse objProp.Symbol = "MACDO" _
                    OrElse objProp.Symbol = "MACDIH" OrElse objProp.Symbol = "QSTICK_EMA" OrElse objProp.Symbol = "QSTICK_SMA" _
                    OrElse objProp.Symbol = "BVS_GROWTH_PERCENT" OrElse objProp.Symbol = "TEPS_GROWTH_PERCENT" Then
                        MainChart.CreateVLINEZERO(False)
                    ElseIf objProp.Symbol = "PBO" OrElse objProp.Symbol = "STO" OrElse objProp.Symbol = "FSTO" _
                    OrElse objProp.Symbol = "SSTO" OrElse objProp.Symbol = "MSTO" Then
                        MainChart.CreateOBLOSLSTO(False)
                    ElseIf objProp.Symbol = "BB_PERCENT_B" Then
                        MainChart.CreateOBLOSLBBPB(False)
                    End If
                Catch ex As Exception
                End Try


                Dim panelIndex As Int32
                Dim tp As TabPage
                ' Creating the indicator may have added panels. Tabs are added from the current
                ' tab count minus one up to the last panel. With 3 tabs and 3 panels, the loop
                ' runs only for panelIndex 2 and adds "Panel 2".
                If TabControl1.TabPages.Count - 1 < MainChart.ActiveChart.Panels.Count Then
                    For panelIndex = TabControl1.TabPages.Count - 1 To MainChart.ActiveChart.Panels.Count - 1

                        tp = New TabPage
                        tp.Name = panelIndex
                        tp.Text = "Panel " & panelIndex

                        TabControl1.TabPages.Add(tp)
                    Next
                End If
                ' The new indicator is the last one in the list, and its first series' panel index
                ' plus one is its tab. The tab only changes when the current tab is not the first
                ' one.
                If MainChart.ActiveChart.Indicators(MainChart.ActiveChart.Indicators.Count - 1).Series(0).Panel.Index + 1 <> TabControl1.SelectedIndex Then
                    If TabControl1.SelectedIndex <> 0 Then
                        TabControl1.SelectedIndex = MainChart.ActiveChart.Indicators(MainChart.ActiveChart.Indicators.Count - 1).Series(0).Panel.Index + 1
                    End If
                End If

                ' Selecting the new last indicator in both the chart and the form keeps them in
                ' step before the list is rebuilt and the properties are shown.
                MainChart.ActiveChart.SelectedIndicatorIndex = MainChart.ActiveChart.Indicators.Count - 1
                SelectedIndicatorIndex = MainChart.ActiveChart.Indicators.Count - 1
                RefreshIndicatorList()
                LoadSourceType()
                ShowProperties()

                ' sender is late-bound here, so this disables whichever of btnAdd or btnAddNew was
                ' clicked.
                sender.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Cancel becomes the dialog result before Close, so a caller of ShowDialog sees Cancel.
    ''' </summary>
    Private Sub OnClickClose(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Steps a parameter up or down by its StepIncDec. The button's text ("+" or otherwise) picks
    ''' the list to search, and the clicked button's position in that list is the parameter slot. A
    ''' value outside the parameter's Min..Max is still written to the box, but also produces a
    ''' range message.
    ''' </summary>
    Private Sub OnClickIncDec(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim btn As Button
        ' index starts at -1 so the first increment makes it 0 for the first button.
        Dim index As Int16 = -1
        Dim newValue As Single = 0
        Dim MinValue As Single = 0
        Dim MaxValue As Single = 0
        Dim btnParams As List(Of Button) = Nothing

        If CType(sender, Button).Text = "+" Then
            btnParams = btnIncParams
        Else
            btnParams = btnDecParams
        End If

        For Each btn In btnParams
            index += 1
            If btn Is sender Then
                'Input for "-"
                If txtParams(index).Text = "" Then
                    txtParams(index).Text = 0
                End If

                If Not IsNumeric(txtParams(index).Text) Then
                    MessageBox.Show("Invalid parameter value.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    txtParams(index).Focus()
                    Exit Sub
                End If

                Dim currVal As Decimal
                Dim incdecVal As Decimal

                ' The arithmetic is done in Decimal and the result is stored in a Single. Current
                ' value 14 with step 1 gives 15 on "+" or 13 on "-".
                currVal = CDec(txtParams(index).Text)
                incdecVal = objProp.Parameters(index).StepIncDec

                If btn.Text = "+" Then
                    newValue = currVal + incdecVal
                Else
                    newValue = currVal - incdecVal
                End If

                MinValue = objProp.Parameters(index).Min
                MaxValue = objProp.Parameters(index).Max

                'In range
                If (MinValue <= newValue AndAlso newValue <= MaxValue) Then
                    txtParams(index).Text = newValue.ToString()
                    lblParamDetail.Text = ""
                Else
                    'Out of range
                    txtParams(index).Text = newValue
                    lblParamDetail.Text = String.Format("Value is out of range ({0}-{1}).", objProp.Parameters(index).Min, objProp.Parameters(index).Max)
                End If
                ' Only the first matching button is processed.
                Exit For
            End If
        Next


    End Sub

End Class
