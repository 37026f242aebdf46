' Loads the indicator held in objProp into this dialog's controls and switches the dialog to edit
' mode. The steps run top to bottom over objProp alone: moving-average rows, the two source rows,
' the option checkboxes, parameter rows 1 to 6, line rows 1 to 7 for LineSeries(0) to
' LineSeries(6), then description, decimals and buttons. objProp must be set before the call, and
' it is changed along the way: source templates are written into SourceName and SourceName2, and
' line sizes may move from the indicator onto its series. Control state from an earlier call can
' carry over, because several checkbox values and the simulate selection are written only under a
' condition, and btnAdd.Enabled from before the call decides the source preset.
Imports TorneRel.Libraries.TechnicalAnalysis

Partial Public Class frmIndicatorDialog2
    Inherits MasterForm

    ''' <summary>
    ''' Copies the settings of the selected indicator (objProp) into the dialog, then leaves it in
    ''' edit mode with Remove enabled and Add disabled. It also writes back to objProp: source names
    ''' are filled in, and line sizes may be moved from the indicator onto its series.
    ''' </summary>
    Private Sub ShowProperties()
        ' An MAType of zero or less means the indicator has no moving-average choice, so its label
        ' and combo are hidden rather than left showing an old selection.
        If objProp.MAType > 0 Then
            ' Only the value is handed over. This branch sets no Visible flag for lblMaType or
            ' cmbMAType, so their state in the positive case is whatever ShowMAType leaves it as.
            Me.ShowMAType(objProp.MAType)
        Else
            ' Label and combo are hidden as a pair so the row never shows a caption without its
            ' list. A hidden combo keeps its old SelectedIndex; only visibility changes here.
            Me.lblMaType.Visible = False
            Me.cmbMAType.Visible = False
        End If

        ' Same rule for the second moving average. Its row is independent of the first, so either
        ' can be shown alone.
        If objProp.MAType2 > 0 Then
            ' Only the second value is passed, with the same split of work as the first row:
            ' ShowMAType2 decides what the row shows, and this method touches the row's visibility
            ' only in the branch below.
            Me.ShowMAType2(objProp.MAType2)
        Else
            ' Hiding the second row leaves the first row as it was set above. For example, an
            ' indicator with a positive MAType and an MAType2 of 0 shows only the first
            ' moving-average row.
            Me.lblMaType2.Visible = False
            Me.cmbMAType2.Visible = False
        End If

        ' Both group boxes are forced visible whatever an earlier call left them as.
        Me.GroupBox3.Visible = True
        ' Making a box visible does not change the Visible flags of the controls inside it. Each
        ' row within is shown or hidden by its own step further down.
        Me.GroupBox2.Visible = True

        ' A Source of zero or less means no price source. SourceName is then cleared to "" so the
        ' check below hides the source row.
        If objProp.Source > 0 Then
            ' A SourceName that is already set is kept even if Source would map to a different
            ' field. The name wins over the enum value.
            If objProp.SourceName Is Nothing Then
                ' Each known source becomes a template with a "{0}" placeholder plus a field
                ' suffix. NormalizeSourceName receives this template unchanged.
                Select Case objProp.Source
                    ' Source is matched against the Technical.SourceTypes values. A positive
                    ' Source that matches none of these cases leaves SourceName as it was, which
                    ' is Nothing at this point.
                    Case Technical.SourceTypes.CLOSE
                        objProp.SourceName = "{0}.close"
                    Case Technical.SourceTypes.HIGH
                        objProp.SourceName = "{0}.high"
                    Case Technical.SourceTypes.LOW
                        objProp.SourceName = "{0}.low"
                    Case Technical.SourceTypes.OPEN
                        objProp.SourceName = "{0}.open"
                    Case Technical.SourceTypes.VOLUME
                        objProp.SourceName = "{0}.volume"
                    Case Technical.SourceTypes.VALUE
                        objProp.SourceName = "{0}.value"
                    Case Technical.SourceTypes.SETTLE
                        objProp.SourceName = "{0}.settle"
                    Case Technical.SourceTypes.OPENINT
                        objProp.SourceName = "{0}.openint"
                    Case Technical.SourceTypes.AVERAGE
                        ' The suffix need not match the enum name. AVERAGE is stored with the
                        ' shorter suffix shown here, so code that reads SourceName must expect
                        ' that spelling, not one built from the enum.
                        objProp.SourceName = "{0}.avg"
                End Select
            End If
        Else
            ' An empty string is used rather than Nothing so the Length test below can be read
            ' without an exception. Because "" is not Nothing, the template mapping above is also
            ' skipped on any later call with this objProp, even if Source has become positive by
            ' then.
            objProp.SourceName = ""
        End If

        ' The empty Catch swallows any exception from the preset, such as the
        ' ArgumentOutOfRangeException that SelectedIndex throws when cmbSource holds fewer than
        ' six items, and the method carries on. btnAdd.Enabled is read before this method disables
        ' it at the end, so the test sees what the caller or a previous call left. Right after an
        ' earlier ShowProperties it is False and the preset is skipped.
        Try
            ' Preset applies only when adding, with CreateOnActivePanel set and a tab after the
            ' second one selected. ShowSourceByName runs afterwards for a non-empty SourceName and
            ' is given the stored name.
            If Me.btnAdd.Enabled AndAlso objProp.CreateOnActivePanel AndAlso TabControl1.SelectedIndex > 1 Then
                ' Index 5 is the sixth entry of cmbSource. Assigning SelectedIndex raises the
                ' combo's SelectedIndexChanged event whenever the index actually changes, so any
                ' handler attached to it runs at this point.
                cmbSource.SelectedIndex = 5
            End If
        Catch ex As Exception

        End Try

        If objProp.SourceName.Length > 0 Then
            ' The first argument selects source row 1, and the second row is filled the same way
            ' with 2 further down. Only the value returned by NormalizeSourceName is passed on.
            ' objProp.SourceName itself is not reassigned, so it stays in its stored form, such as
            ' a "{0}" template.
            Call Me.ShowSourceByName(1, Me.NormalizeSourceName(objProp.SourceName))
        Else
            ' If the preset above selected an item, that item stays selected in the hidden combo,
            ' because hiding does not clear SelectedIndex.
            Me.cmbSource.Visible = False
            Me.lblSource.Visible = False
        End If

        ' The second source follows the same rules as the first: an existing name wins, and zero
        ' or less clears it to "".
        If objProp.Source2 > 0 Then
            If objProp.SourceName2 Is Nothing Then
                ' This uses the same template table as the first source. A change to one table
                ' needs the same change in the other, or the two rows will name the same source
                ' differently.
                Select Case objProp.Source2
                    Case Technical.SourceTypes.CLOSE
                        objProp.SourceName2 = "{0}.close"
                    Case Technical.SourceTypes.HIGH
                        objProp.SourceName2 = "{0}.high"
                    Case Technical.SourceTypes.LOW
                        objProp.SourceName2 = "{0}.low"
                    Case Technical.SourceTypes.OPEN
                        objProp.SourceName2 = "{0}.open"
                    Case Technical.SourceTypes.VOLUME
                        objProp.SourceName2 = "{0}.volume"
                    Case Technical.SourceTypes.VALUE
                        objProp.SourceName2 = "{0}.value"
                    Case Technical.SourceTypes.SETTLE
                        objProp.SourceName2 = "{0}.settle"
                    Case Technical.SourceTypes.OPENINT
                        objProp.SourceName2 = "{0}.openint"
                    Case Technical.SourceTypes.AVERAGE
                        objProp.SourceName2 = "{0}.avg"
                End Select
            End If
        Else
            ' The name is cleared unconditionally, so a Source2 of zero or less empties the second
            ' row even when a name had been stored. As with the first source, "" also blocks the
            ' mapping on later calls.
            objProp.SourceName2 = ""
        End If

        ' An empty second name hides only the second source row. The first row is unaffected.
        If objProp.SourceName2.Length > 0 Then
            ' No preset runs for the second row. Its combo is positioned only through
            ' ShowSourceByName with row number 2.
            Call Me.ShowSourceByName(2, Me.NormalizeSourceName(objProp.SourceName2))
        Else
            ' The row's combo and label are hidden together. As with the first row, the combo
            ' keeps its selection while hidden.
            Me.cmbSource2.Visible = False
            Me.lblSource2.Visible = False
        End If

        ' The tick checkbox is always shown, unlike most options here that depend on a Support
        ' flag.
        chkTickVisibled.Checked = objProp.TickVisibled
        chkTickVisibled.Visible = True

        ' Visibility of the simulation controls follows SupportSimulation. Their values are set
        ' further down only when it is True.
        GBSimulate.Visible = objProp.SupportSimulation
        ' GBSimulate and both of its controls take the same flag, so the simulation group appears
        ' or disappears as one unit. The enabled state of cbSimulate is set separately further
        ' down.
        cbSimulate.Visible = objProp.SupportSimulation
        chkSimulate.Visible = objProp.SupportSimulation

        ' Every colour, line-type and line-size control is hidden first. The per-series blocks
        ' below show only what applies, so a row left from a previously shown indicator with more
        ' series cannot stay visible.
        Me.btnColor1.Visible = False
        Me.cmbLineType1.Visible = False
        Me.cmbLineSize1.Visible = False
        ' lblLineSize is one label shared by all seven line rows. Apart from this reset and row
        ' 1's empty branch, the code here only ever sets it True. After the method it is therefore
        ' visible exactly when at least one row showed its size combo.
        Me.lblLineSize.Visible = False

        ' Rows 2 to 7 have no size label of their own. They all rely on the shared lblLineSize
        ' that is hidden in the row 1 group above.
        Me.btnColor2.Visible = False
        Me.cmbLineType2.Visible = False
        Me.cmbLineSize2.Visible = False

        Me.btnColor3.Visible = False
        Me.cmbLineType3.Visible = False
        Me.cmbLineSize3.Visible = False

        Me.btnColor4.Visible = False
        Me.cmbLineType4.Visible = False
        Me.cmbLineSize4.Visible = False

        Me.btnColor5.Visible = False
        Me.cmbLineType5.Visible = False
        Me.cmbLineSize5.Visible = False

        Me.btnColor6.Visible = False
        Me.cmbLineType6.Visible = False
        Me.cmbLineSize6.Visible = False

        Me.btnColor7.Visible = False
        Me.cmbLineType7.Visible = False
        Me.cmbLineSize7.Visible = False

        ' Without simulation support, chkSimulate is neither checked nor cleared and keeps its
        ' earlier state. Only cbSimulate is disabled.
        If objProp.SupportSimulation = True Then
            ' The checkbox takes objProp.Simulation directly. cbSimulate is only enabled here, and
            ' its selection comes from the series scan that follows.
            Me.chkSimulate.Checked = objProp.Simulation
            ' cbSimulate is enabled even if the scan finds no simulate series. In that case it
            ' shows the selection left from an earlier call.
            Me.cbSimulate.Enabled = True
            Try
                ' Every series is scanned and each match overwrites the selection, so the last
                ' simulate-type series wins. A series with no simulate type leaves cbSimulate's
                ' previous selection in place. The Catch sits outside the loop, so an exception
                ' stops the scan and keeps whatever was selected so far.
                For i As Integer = 0 To objProp.LineSeries.Count - 1
                    ' Each series is tested against the six simulate display types, and any other
                    ' type is skipped. For example, series of types LINE_VALUE, SIMULATE_BOX and
                    ' SIMULATE_BAR_UP set index 1 at the second series and index 0 at the third,
                    ' so the combo ends at 0.
                    If objProp.LineSeries(i).DisplayType = LineSerie.LineSerieTypes.SIMULATE_BAR_DOWN OrElse objProp.LineSeries(i).DisplayType = LineSerie.LineSerieTypes.SIMULATE_BAR_UP Then
                        cbSimulate.SelectedIndex = 0 'LineValue
                    ElseIf objProp.LineSeries(i).DisplayType = LineSerie.LineSerieTypes.SIMULATE_DOTSBOX OrElse objProp.LineSeries(i).DisplayType = LineSerie.LineSerieTypes.SIMULATE_BOX Then
                        ' SIMULATE_DOTSBOX and SIMULATE_BOX both map to index 1, so the selection
                        ' alone does not say which of the two the series uses.
                        cbSimulate.SelectedIndex = 1 'Box
                    ElseIf objProp.LineSeries(i).DisplayType = LineSerie.LineSerieTypes.SIMULATE_CANDLESTICK OrElse objProp.LineSeries(i).DisplayType = LineSerie.LineSerieTypes.SIMULATE_HIGH_LOW Then
                        ' Candlestick and high-low simulation share index 2.
                        cbSimulate.SelectedIndex = 2
                    End If
                Next
            Catch ex As Exception

            End Try
        Else
            ' cbSimulate keeps its selection while disabled. Only its Enabled state changes.
            cbSimulate.Enabled = False
        End If


        ' Alert state is loaded only when supported. Otherwise the hidden checkbox keeps whatever
        ' Checked value it had.
        Me.chkAlertBS.Visible = objProp.SupportAlert
        ' Visibility is set first and unconditionally, so the checkbox cannot stay on screen for
        ' an indicator without alert support.
        If objProp.SupportAlert = True Then
            Me.chkAlertBS.Checked = objProp.Alert
        End If

        ' Same pattern as alerts: the hidden checkbox is left untouched when realtime portal
        ' calculation is unsupported.
        Me.chkRealtimePortal.Visible = objProp.SupportRealtimePortalCalculation
        ' The condition reads the control's Visible property, not the objProp flag. Windows Forms
        ' reports Visible as False while the form or any parent container is not displayed.
        ' EnabledRealtimePortalCalculation is therefore loaded only when the checkbox is actually
        ' on screen at the time of the call.
        If Me.chkRealtimePortal.Visible Then
            Me.chkRealtimePortal.Checked = objProp.EnabledRealtimePortalCalculation
        End If

        ' With the signal-price permission, the option follows SupportSignalPrice and loads
        ' DisplaySignalPrice. The text is reset here because the branch without permission changes
        ' it.
        If MainChart.ChartPermission.EnabledSignalPrice Then
            ' Enabled is restored for the same reason as the caption: the branch without
            ' permission sets it to False, and nothing else here sets it back.
            Me.chkSignalPrice.Enabled = True
            Me.chkSignalPrice.Text = "Forecast Signal"
            ' Visible follows SupportSignalPrice directly, so within this branch the option is
            ' hidden again for an indicator that does not support it.
            Me.chkSignalPrice.Visible = objProp.SupportSignalPrice
            If objProp.SupportSignalPrice Then
                ' Checked is loaded only for a supporting indicator. An unsupported one hides the
                ' box and leaves its Checked value untouched.
                Me.chkSignalPrice.Checked = objProp.DisplaySignalPrice
            End If
        Else
            ' Without the permission, a supporting indicator still shows the option, but disabled
            ' and relabelled. Its Checked value is not loaded in this case.
            If objProp.SupportSignalPrice Then
                Me.chkSignalPrice.Visible = True
                Me.chkSignalPrice.Enabled = False
                Me.chkSignalPrice.Text = "Forecast Signal (Optional)"
            Else
                ' Across both branches, the option is hidden for any indicator with
                ' SupportSignalPrice False. Permission only decides whether a supporting indicator
                ' gets an enabled box with its value loaded, or a disabled one with the other
                ' caption.
                Me.chkSignalPrice.Visible = False
            End If
        End If

        ' Parameter rows are filled by position: row n shows Parameters(n-1). A list shorter than
        ' n hides row n's label, text box and +/- buttons.
        If objProp.Parameters.Count > 0 Then
            ' Row 1 is filled from the first entry's Name and Value only. This branch sets no
            ' Visible flags, so whether the row shows is left to ShowParameter1.
            Dim oParam As Parameter = objProp.Parameters(0)
            ' A Nothing entry leaves row 1's controls as they were. It neither fills nor hides
            ' them.
            If oParam IsNot Nothing Then
                Me.ShowParameter1(objProp.Parameters(0).Name, objProp.Parameters(0).Value)
            End If
        Else
            ' All four controls of row 1 are hidden together. Without this, the +/- buttons of a
            ' previously shown indicator would stay on screen when the list is empty.
            Me.lblParam1.Visible = False
            Me.txtParam1.Visible = False
            Me.btnDec1.Visible = False
            Me.btnInc1.Visible = False
        End If

        ' Failures in CheckShowHistogramColor are ignored so that the parameter and line rows
        ' below still get filled.
        Try
            Call Me.CheckShowHistogramColor()
        Catch ex As Exception

        End Try


        ' For FSTO, SSTO and MSTO with realtime portal calculation enabled, rows 2 to 4 are hidden
        ' however many parameters exist. For example, an FSTO with three parameters and realtime
        ' enabled shows only row 1.
        Dim isFSTO As Boolean = objProp.EnabledRealtimePortalCalculation AndAlso (objProp.Symbol = "FSTO" OrElse objProp.Symbol = "SSTO" OrElse objProp.Symbol = "MSTO")

        ' The isFSTO check applies only to rows 2 to 4. Rows 5 and 6 still follow the parameter
        ' count alone.
        If objProp.Parameters.Count > 1 AndAlso isFSTO = False Then
            ' Row 2 is filled only when a second entry exists and the indicator does not fall
            ' under the isFSTO rule. For example, an MSTO with three parameters shows rows 1 to 3
            ' when realtime calculation is disabled, and only row 1 when it is enabled.
            Dim oParam As Parameter = objProp.Parameters(1)
            If oParam IsNot Nothing Then
                Me.ShowParameter2(objProp.Parameters(1).Name, objProp.Parameters(1).Value)
            End If
        Else
            ' This hide branch serves both cases, a list with fewer than two entries and the
            ' isFSTO rule. The row is hidden the same way whichever one applies.
            Me.lblParam2.Visible = False
            Me.txtParam2.Visible = False
            Me.btnDec2.Visible = False
            Me.btnInc2.Visible = False
        End If

        If objProp.Parameters.Count > 2 AndAlso isFSTO = False Then
            Dim oParam As Parameter = objProp.Parameters(2)
            If oParam IsNot Nothing Then
                Me.ShowParameter3(objProp.Parameters(2).Name, objProp.Parameters(2).Value)
            End If
        Else
            Me.lblParam3.Visible = False
            Me.txtParam3.Visible = False
            Me.btnDec3.Visible = False
            Me.btnInc3.Visible = False
        End If

        If objProp.Parameters.Count > 3 AndAlso isFSTO = False Then
            Dim oParam As Parameter = objProp.Parameters(3)
            If oParam IsNot Nothing Then
                Me.ShowParameter4(objProp.Parameters(3).Name, objProp.Parameters(3).Value)
            End If
        Else
            Me.lblParam4.Visible = False
            Me.txtParam4.Visible = False
            Me.btnDec4.Visible = False
            Me.btnInc4.Visible = False
        End If

        ' Rows 5 and 6 ignore isFSTO. An FSTO-family indicator with five or more parameters shows
        ' row 5 while rows 2 to 4 stay hidden.
        If objProp.Parameters.Count > 4 Then
            Dim oParam As Parameter = objProp.Parameters(4)
            If oParam IsNot Nothing Then
                Me.ShowParameter5(objProp.Parameters(4).Name, objProp.Parameters(4).Value)
            End If
        Else
            ' A list of four or fewer entries hides row 5. For example, four parameters show rows
            ' 1 to 4 (subject to the isFSTO rule) and hide rows 5 and 6.
            Me.lblParam5.Visible = False
            Me.txtParam5.Visible = False
            Me.btnDec5.Visible = False
            Me.btnInc5.Visible = False
        End If

        ' Row 6 is the last parameter row. A seventh or later entry in Parameters gets no row, and
        ' its value is not shown in this dialog.
        If objProp.Parameters.Count > 5 Then
            Dim oParam As Parameter = objProp.Parameters(5)
            If oParam IsNot Nothing Then
                Me.ShowParameter6(objProp.Parameters(5).Name, objProp.Parameters(5).Value)
            End If
        Else
            Me.lblParam6.Visible = False
            Me.txtParam6.Visible = False
            Me.btnDec6.Visible = False
            Me.btnInc6.Visible = False
        End If


        ' Line rows 1 to 7 map to LineSeries(0) to LineSeries(6). Series beyond the seventh get no
        ' row.
        If objProp.LineSeries.Count > 0 Then
            ' Only series 0 is checked. If it is at SIZE_1 while the indicator-level LineSize
            ' differs, every series takes the indicator-level size.
            If objProp.LineSeries(0).LineSize = Technical.LineSizes.SIZE_1 AndAlso objProp.LineSize <> Technical.LineSizes.SIZE_1 Then
                ' Every series is overwritten, including any that was not at SIZE_1. Series sizes
                ' SIZE_1 and Y with indicator size X both become X.
                For i As Integer = 0 To objProp.LineSeries.Count - 1
                    ' The size is written into the series held by objProp itself, not only into
                    ' the combos below.
                    objProp.LineSeries(i).LineSize = objProp.LineSize
                Next
                ' The indicator-level size is then reset to SIZE_1, so the move happens once. For
                ' example, indicator size X with series at SIZE_1 becomes every series at X and
                ' indicator SIZE_1. After this, the fallback size used for NONE series below is
                ' SIZE_1.
                objProp.LineSize = Technical.LineSizes.SIZE_1
            End If

            ' Row 1's colour is always loaded for an existing series. Whether its type and size
            ' controls appear depends on DisplayType below.
            Me.ShowColor1(objProp.LineSeries(0).Name, objProp.LineSeries(0).LineColor)
            ' Row 1's type and size controls are shown only by the type checks from here on. A
            ' DisplayType outside both groups, such as one of the simulate types, leaves
            ' cmbLineType1 and cmbLineSize1 hidden from the reset, so only ShowColor1 has touched
            ' the row.
            If objProp.LineSeries(0).DisplayType = LineSerie.LineSerieTypes.LINE_VALUE OrElse objProp.LineSeries(0).DisplayType = LineSerie.LineSerieTypes.CANDLESTICK OrElse objProp.LineSeries(0).DisplayType = LineSerie.LineSerieTypes.HIGH_LOW Then
                Me.cmbLineType1.Visible = True
                ' For these three types, the enum value itself is used as the combo index. The
                ' cmbLineType items must stay in that enum order. Positions 3 to 7 are assigned
                ' explicitly below.
                Me.cmbLineType1.SelectedIndex = objProp.LineSeries(0).DisplayType
                ' This chooses between the series' own size and the indicator-level size. Both
                ' branches show cmbLineSize1 and the shared lblLineSize, so a size is always
                ' displayed once the type combo is shown.
                If objProp.LineSeries(0).LineSize <> Technical.LineSizes.NONE Then
                    ' Size combo index is the LineSize enum value minus one, so NONE has no entry.
                    ' The size whose value is 1 lands at index 0.
                    Me.cmbLineSize1.SelectedIndex = CType(objProp.LineSeries(0).LineSize, Integer) - 1
                    Me.cmbLineSize1.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    ' A series with LineSize NONE shows the indicator-level size instead.
                    Me.cmbLineSize1.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize1.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            End If
            ' Fixed combo positions used for every line row: BAR_DOWN is 3, BAR_UP is 4, BOX is 5,
            ' DOTSLINE is 6, DOTSBOX is 7. Reordering cmbLineType items requires changing every
            ' one of these.
            If objProp.LineSeries(0).DisplayType = LineSerie.LineSerieTypes.BAR_UP Then
                Me.cmbLineType1.Visible = True
                ' BAR_UP gets index 4 even though it is tested first, because the combo lists
                ' BAR_DOWN before BAR_UP, at positions 3 and 4.
                Me.cmbLineType1.SelectedIndex = 4
                If objProp.LineSeries(0).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize1.SelectedIndex = CType(objProp.LineSeries(0).LineSize, Integer) - 1
                    Me.cmbLineSize1.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize1.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize1.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(0).DisplayType = LineSerie.LineSerieTypes.BAR_DOWN Then
                Me.cmbLineType1.Visible = True
                Me.cmbLineType1.SelectedIndex = 3
                If objProp.LineSeries(0).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize1.SelectedIndex = CType(objProp.LineSeries(0).LineSize, Integer) - 1
                    Me.cmbLineSize1.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize1.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize1.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(0).DisplayType = LineSerie.LineSerieTypes.DOTSLINE Then
                Me.cmbLineType1.Visible = True
                Me.cmbLineType1.SelectedIndex = 6
                If objProp.LineSeries(0).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize1.SelectedIndex = CType(objProp.LineSeries(0).LineSize, Integer) - 1
                    Me.cmbLineSize1.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize1.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize1.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(0).DisplayType = LineSerie.LineSerieTypes.BOX Then
                Me.cmbLineType1.Visible = True
                Me.cmbLineType1.SelectedIndex = 5
                If objProp.LineSeries(0).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize1.SelectedIndex = CType(objProp.LineSeries(0).LineSize, Integer) - 1
                    Me.cmbLineSize1.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize1.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize1.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(0).DisplayType = LineSerie.LineSerieTypes.DOTSBOX Then
                Me.cmbLineType1.Visible = True
                ' Seven is the highest type index used on any row, so cmbLineType1 to cmbLineType7
                ' each need at least eight items. A shorter list makes this assignment throw
                ' ArgumentOutOfRangeException, which nothing in this method catches.
                Me.cmbLineType1.SelectedIndex = 7
                If objProp.LineSeries(0).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize1.SelectedIndex = CType(objProp.LineSeries(0).LineSize, Integer) - 1
                    Me.cmbLineSize1.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize1.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize1.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(0).DisplayType = LineSerie.LineSerieTypes.HISTOGRAM OrElse objProp.LineSeries(0).DisplayType = LineSerie.LineSerieTypes.HISTOGRAM_WITHOUT_ZERO Then
                ' Histogram series show no type combo. cmbLineType1 stays hidden from the reset,
                ' so only the size can be edited on such a row, and HISTOGRAM and
                ' HISTOGRAM_WITHOUT_ZERO look the same in the dialog.
                If objProp.LineSeries(0).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize1.SelectedIndex = CType(objProp.LineSeries(0).LineSize, Integer) - 1
                    Me.cmbLineSize1.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize1.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize1.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            End If
        Else
            ' This matches the state from the reset above, so with no series at all, row 1 and the
            ' shared lblLineSize stay hidden.
            Me.btnColor1.Visible = False
            Me.cmbLineType1.Visible = False
            Me.cmbLineSize1.Visible = False
            Me.lblLineSize.Visible = False
        End If

        If objProp.LineSeries.Count > 1 Then
            ' Row 2 uses LineSeries(1) and repeats row 1's mapping line for line. A change to the
            ' type or size mapping has to be made in all seven row blocks.
            Me.ShowColor2(objProp.LineSeries(1).Name, objProp.LineSeries(1).LineColor)
            If objProp.LineSeries(1).DisplayType = LineSerie.LineSerieTypes.LINE_VALUE OrElse objProp.LineSeries(1).DisplayType = LineSerie.LineSerieTypes.CANDLESTICK OrElse objProp.LineSeries(1).DisplayType = LineSerie.LineSerieTypes.HIGH_LOW Then
                Me.cmbLineType2.Visible = True
                ' Combo positions 3 to 7 belong to the fixed types below. The enum values of
                ' LINE_VALUE, CANDLESTICK and HIGH_LOW must therefore lie between 0 and 2 for
                ' these rows to select the matching item.
                Me.cmbLineType2.SelectedIndex = objProp.LineSeries(1).DisplayType
                If objProp.LineSeries(1).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize2.SelectedIndex = CType(objProp.LineSeries(1).LineSize, Integer) - 1
                    Me.cmbLineSize2.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize2.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize2.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            End If
            If objProp.LineSeries(1).DisplayType = LineSerie.LineSerieTypes.BAR_UP Then
                Me.cmbLineType2.Visible = True
                Me.cmbLineType2.SelectedIndex = 4
                If objProp.LineSeries(1).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize2.SelectedIndex = CType(objProp.LineSeries(1).LineSize, Integer) - 1
                    Me.cmbLineSize2.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize2.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize2.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(1).DisplayType = LineSerie.LineSerieTypes.BAR_DOWN Then
                Me.cmbLineType2.Visible = True
                Me.cmbLineType2.SelectedIndex = 3
                If objProp.LineSeries(1).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize2.SelectedIndex = CType(objProp.LineSeries(1).LineSize, Integer) - 1
                    Me.cmbLineSize2.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize2.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize2.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(1).DisplayType = LineSerie.LineSerieTypes.DOTSLINE Then
                Me.cmbLineType2.Visible = True
                Me.cmbLineType2.SelectedIndex = 6
                If objProp.LineSeries(1).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize2.SelectedIndex = CType(objProp.LineSeries(1).LineSize, Integer) - 1
                    Me.cmbLineSize2.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize2.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize2.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(1).DisplayType = LineSerie.LineSerieTypes.DOTSBOX Then
                Me.cmbLineType2.Visible = True
                Me.cmbLineType2.SelectedIndex = 7
                If objProp.LineSeries(1).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize2.SelectedIndex = CType(objProp.LineSeries(1).LineSize, Integer) - 1
                    Me.cmbLineSize2.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize2.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize2.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(1).DisplayType = LineSerie.LineSerieTypes.BOX Then
                Me.cmbLineType2.Visible = True
                Me.cmbLineType2.SelectedIndex = 5
                If objProp.LineSeries(1).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize2.SelectedIndex = CType(objProp.LineSeries(1).LineSize, Integer) - 1
                    Me.cmbLineSize2.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize2.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize2.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(1).DisplayType = LineSerie.LineSerieTypes.HISTOGRAM OrElse objProp.LineSeries(1).DisplayType = LineSerie.LineSerieTypes.HISTOGRAM_WITHOUT_ZERO Then
                If objProp.LineSeries(1).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize2.SelectedIndex = CType(objProp.LineSeries(1).LineSize, Integer) - 1
                    Me.cmbLineSize2.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize2.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize2.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            End If
        Else
            ' lblLineSize is not hidden here because row 1 may already have shown it for the same
            ' shared size column.
            Me.btnColor2.Visible = False
            Me.cmbLineType2.Visible = False
            Me.cmbLineSize2.Visible = False
        End If

        ' Row 3 uses the same type and size mapping as row 1.
        If objProp.LineSeries.Count > 2 Then
            ' ShowColor3 runs before any type test, so the colour step happens for every existing
            ' third series, whatever its display type.
            Me.ShowColor3(objProp.LineSeries(2).Name, objProp.LineSeries(2).LineColor)
            If objProp.LineSeries(2).DisplayType = LineSerie.LineSerieTypes.LINE_VALUE OrElse objProp.LineSeries(2).DisplayType = LineSerie.LineSerieTypes.CANDLESTICK OrElse objProp.LineSeries(2).DisplayType = LineSerie.LineSerieTypes.HIGH_LOW Then
                Me.cmbLineType3.Visible = True
                Me.cmbLineType3.SelectedIndex = objProp.LineSeries(2).DisplayType
                If objProp.LineSeries(2).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize3.SelectedIndex = CType(objProp.LineSeries(2).LineSize, Integer) - 1
                    Me.cmbLineSize3.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize3.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize3.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            End If
            If objProp.LineSeries(2).DisplayType = LineSerie.LineSerieTypes.BAR_UP Then
                Me.cmbLineType3.Visible = True
                Me.cmbLineType3.SelectedIndex = 4
                If objProp.LineSeries(2).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize3.SelectedIndex = CType(objProp.LineSeries(2).LineSize, Integer) - 1
                    Me.cmbLineSize3.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize3.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize3.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(2).DisplayType = LineSerie.LineSerieTypes.BAR_DOWN Then
                Me.cmbLineType3.Visible = True
                Me.cmbLineType3.SelectedIndex = 3
                If objProp.LineSeries(2).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize3.SelectedIndex = CType(objProp.LineSeries(2).LineSize, Integer) - 1
                    Me.cmbLineSize3.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize3.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize3.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(2).DisplayType = LineSerie.LineSerieTypes.DOTSLINE Then
                Me.cmbLineType3.Visible = True
                Me.cmbLineType3.SelectedIndex = 6
                If objProp.LineSeries(2).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize3.SelectedIndex = CType(objProp.LineSeries(2).LineSize, Integer) - 1
                    Me.cmbLineSize3.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize3.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize3.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(2).DisplayType = LineSerie.LineSerieTypes.DOTSBOX Then
                Me.cmbLineType3.Visible = True
                Me.cmbLineType3.SelectedIndex = 7
                If objProp.LineSeries(2).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize3.SelectedIndex = CType(objProp.LineSeries(2).LineSize, Integer) - 1
                    Me.cmbLineSize3.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize3.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize3.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(2).DisplayType = LineSerie.LineSerieTypes.BOX Then
                Me.cmbLineType3.Visible = True
                Me.cmbLineType3.SelectedIndex = 5
                If objProp.LineSeries(2).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize3.SelectedIndex = CType(objProp.LineSeries(2).LineSize, Integer) - 1
                    Me.cmbLineSize3.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize3.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize3.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(2).DisplayType = LineSerie.LineSerieTypes.HISTOGRAM OrElse objProp.LineSeries(2).DisplayType = LineSerie.LineSerieTypes.HISTOGRAM_WITHOUT_ZERO Then
                If objProp.LineSeries(2).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize3.SelectedIndex = CType(objProp.LineSeries(2).LineSize, Integer) - 1
                    Me.cmbLineSize3.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize3.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize3.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            End If
        Else
            ' Only row 3's own controls are hidden here. Rows 1 and 2 keep whatever their blocks
            ' set.
            Me.btnColor3.Visible = False
            Me.cmbLineType3.Visible = False
            Me.cmbLineSize3.Visible = False
        End If

        ' Row 4 uses the same type and size mapping as row 1.
        If objProp.LineSeries.Count > 3 Then
            Me.ShowColor4(objProp.LineSeries(3).Name, objProp.LineSeries(3).LineColor)
            If objProp.LineSeries(3).DisplayType = LineSerie.LineSerieTypes.LINE_VALUE OrElse objProp.LineSeries(3).DisplayType = LineSerie.LineSerieTypes.CANDLESTICK OrElse objProp.LineSeries(3).DisplayType = LineSerie.LineSerieTypes.HIGH_LOW Then
                Me.cmbLineType4.Visible = True
                Me.cmbLineType4.SelectedIndex = objProp.LineSeries(3).DisplayType
                If objProp.LineSeries(3).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize4.SelectedIndex = CType(objProp.LineSeries(3).LineSize, Integer) - 1
                    Me.cmbLineSize4.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize4.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize4.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            End If
            If objProp.LineSeries(3).DisplayType = LineSerie.LineSerieTypes.BAR_UP Then
                Me.cmbLineType4.Visible = True
                Me.cmbLineType4.SelectedIndex = 4
                If objProp.LineSeries(3).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize4.SelectedIndex = CType(objProp.LineSeries(3).LineSize, Integer) - 1
                    Me.cmbLineSize4.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize4.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize4.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(3).DisplayType = LineSerie.LineSerieTypes.BAR_DOWN Then
                Me.cmbLineType4.Visible = True
                Me.cmbLineType4.SelectedIndex = 3
                If objProp.LineSeries(3).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize4.SelectedIndex = CType(objProp.LineSeries(3).LineSize, Integer) - 1
                    Me.cmbLineSize4.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize4.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize4.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(3).DisplayType = LineSerie.LineSerieTypes.DOTSLINE Then
                Me.cmbLineType4.Visible = True
                Me.cmbLineType4.SelectedIndex = 6
                If objProp.LineSeries(3).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize4.SelectedIndex = CType(objProp.LineSeries(3).LineSize, Integer) - 1
                    Me.cmbLineSize4.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize4.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize4.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(3).DisplayType = LineSerie.LineSerieTypes.DOTSBOX Then
                Me.cmbLineType4.Visible = True
                Me.cmbLineType4.SelectedIndex = 7
                If objProp.LineSeries(3).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize4.SelectedIndex = CType(objProp.LineSeries(3).LineSize, Integer) - 1
                    Me.cmbLineSize4.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize4.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize4.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(3).DisplayType = LineSerie.LineSerieTypes.BOX Then
                Me.cmbLineType4.Visible = True
                Me.cmbLineType4.SelectedIndex = 5
                If objProp.LineSeries(3).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize4.SelectedIndex = CType(objProp.LineSeries(3).LineSize, Integer) - 1
                    Me.cmbLineSize4.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize4.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize4.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(3).DisplayType = LineSerie.LineSerieTypes.HISTOGRAM OrElse objProp.LineSeries(3).DisplayType = LineSerie.LineSerieTypes.HISTOGRAM_WITHOUT_ZERO Then
                ' For a histogram fourth series, the size still falls back to the indicator-level
                ' value when the series' own size is NONE, just as for the drawn-line types.
                If objProp.LineSeries(3).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize4.SelectedIndex = CType(objProp.LineSeries(3).LineSize, Integer) - 1
                    Me.cmbLineSize4.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize4.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize4.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            End If
        Else
            Me.btnColor4.Visible = False
            Me.cmbLineType4.Visible = False
            Me.cmbLineSize4.Visible = False
        End If

        ' Row 5 uses the same type and size mapping as row 1.
        If objProp.LineSeries.Count > 4 Then
            Me.ShowColor5(objProp.LineSeries(4).Name, objProp.LineSeries(4).LineColor)
            If objProp.LineSeries(4).DisplayType = LineSerie.LineSerieTypes.LINE_VALUE OrElse objProp.LineSeries(4).DisplayType = LineSerie.LineSerieTypes.CANDLESTICK OrElse objProp.LineSeries(4).DisplayType = LineSerie.LineSerieTypes.HIGH_LOW Then
                Me.cmbLineType5.Visible = True
                Me.cmbLineType5.SelectedIndex = objProp.LineSeries(4).DisplayType
                If objProp.LineSeries(4).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize5.SelectedIndex = CType(objProp.LineSeries(4).LineSize, Integer) - 1
                    Me.cmbLineSize5.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize5.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize5.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            End If
            If objProp.LineSeries(4).DisplayType = LineSerie.LineSerieTypes.BAR_UP Then
                Me.cmbLineType5.Visible = True
                Me.cmbLineType5.SelectedIndex = 4
                If objProp.LineSeries(4).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize5.SelectedIndex = CType(objProp.LineSeries(4).LineSize, Integer) - 1
                    Me.cmbLineSize5.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize5.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize5.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(4).DisplayType = LineSerie.LineSerieTypes.BAR_DOWN Then
                Me.cmbLineType5.Visible = True
                Me.cmbLineType5.SelectedIndex = 3
                If objProp.LineSeries(4).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize5.SelectedIndex = CType(objProp.LineSeries(4).LineSize, Integer) - 1
                    Me.cmbLineSize5.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize5.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize5.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(4).DisplayType = LineSerie.LineSerieTypes.DOTSLINE Then
                Me.cmbLineType5.Visible = True
                Me.cmbLineType5.SelectedIndex = 6
                If objProp.LineSeries(4).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize5.SelectedIndex = CType(objProp.LineSeries(4).LineSize, Integer) - 1
                    Me.cmbLineSize5.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize5.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize5.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(4).DisplayType = LineSerie.LineSerieTypes.DOTSBOX Then
                Me.cmbLineType5.Visible = True
                Me.cmbLineType5.SelectedIndex = 7
                If objProp.LineSeries(4).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize5.SelectedIndex = CType(objProp.LineSeries(4).LineSize, Integer) - 1
                    Me.cmbLineSize5.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize5.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize5.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(4).DisplayType = LineSerie.LineSerieTypes.BOX Then
                Me.cmbLineType5.Visible = True
                Me.cmbLineType5.SelectedIndex = 5
                If objProp.LineSeries(4).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize5.SelectedIndex = CType(objProp.LineSeries(4).LineSize, Integer) - 1
                    Me.cmbLineSize5.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize5.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize5.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(4).DisplayType = LineSerie.LineSerieTypes.HISTOGRAM OrElse objProp.LineSeries(4).DisplayType = LineSerie.LineSerieTypes.HISTOGRAM_WITHOUT_ZERO Then
                If objProp.LineSeries(4).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize5.SelectedIndex = CType(objProp.LineSeries(4).LineSize, Integer) - 1
                    Me.cmbLineSize5.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize5.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize5.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            End If
        Else
            ' Row 5 hides its three controls when there are four or fewer series. Rows 6 and 7
            ' then hide theirs through the same test with higher counts.
            Me.btnColor5.Visible = False
            Me.cmbLineType5.Visible = False
            Me.cmbLineSize5.Visible = False
        End If

        ' Row 6 uses the same type and size mapping as row 1.
        If objProp.LineSeries.Count > 5 Then
            Me.ShowColor6(objProp.LineSeries(5).Name, objProp.LineSeries(5).LineColor)
            If objProp.LineSeries(5).DisplayType = LineSerie.LineSerieTypes.LINE_VALUE OrElse objProp.LineSeries(5).DisplayType = LineSerie.LineSerieTypes.CANDLESTICK OrElse objProp.LineSeries(5).DisplayType = LineSerie.LineSerieTypes.HIGH_LOW Then
                Me.cmbLineType6.Visible = True
                Me.cmbLineType6.SelectedIndex = objProp.LineSeries(5).DisplayType
                If objProp.LineSeries(5).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize6.SelectedIndex = CType(objProp.LineSeries(5).LineSize, Integer) - 1
                    Me.cmbLineSize6.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize6.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize6.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            End If
            If objProp.LineSeries(5).DisplayType = LineSerie.LineSerieTypes.BAR_UP Then
                Me.cmbLineType6.Visible = True
                Me.cmbLineType6.SelectedIndex = 4
                If objProp.LineSeries(5).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize6.SelectedIndex = CType(objProp.LineSeries(5).LineSize, Integer) - 1
                    Me.cmbLineSize6.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize6.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize6.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(5).DisplayType = LineSerie.LineSerieTypes.BAR_DOWN Then
                Me.cmbLineType6.Visible = True
                Me.cmbLineType6.SelectedIndex = 3
                If objProp.LineSeries(5).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize6.SelectedIndex = CType(objProp.LineSeries(5).LineSize, Integer) - 1
                    Me.cmbLineSize6.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize6.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize6.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(5).DisplayType = LineSerie.LineSerieTypes.DOTSLINE Then
                Me.cmbLineType6.Visible = True
                Me.cmbLineType6.SelectedIndex = 6
                If objProp.LineSeries(5).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize6.SelectedIndex = CType(objProp.LineSeries(5).LineSize, Integer) - 1
                    Me.cmbLineSize6.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize6.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize6.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(5).DisplayType = LineSerie.LineSerieTypes.DOTSBOX Then
                Me.cmbLineType6.Visible = True
                Me.cmbLineType6.SelectedIndex = 7
                If objProp.LineSeries(5).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize6.SelectedIndex = CType(objProp.LineSeries(5).LineSize, Integer) - 1
                    Me.cmbLineSize6.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize6.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize6.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(5).DisplayType = LineSerie.LineSerieTypes.BOX Then
                Me.cmbLineType6.Visible = True
                Me.cmbLineType6.SelectedIndex = 5
                If objProp.LineSeries(5).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize6.SelectedIndex = CType(objProp.LineSeries(5).LineSize, Integer) - 1
                    Me.cmbLineSize6.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize6.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize6.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(5).DisplayType = LineSerie.LineSerieTypes.HISTOGRAM OrElse objProp.LineSeries(5).DisplayType = LineSerie.LineSerieTypes.HISTOGRAM_WITHOUT_ZERO Then
                If objProp.LineSeries(5).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize6.SelectedIndex = CType(objProp.LineSeries(5).LineSize, Integer) - 1
                    Me.cmbLineSize6.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize6.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize6.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            End If
        Else
            Me.btnColor6.Visible = False
            Me.cmbLineType6.Visible = False
            Me.cmbLineSize6.Visible = False
        End If


        ' Row 7 is the last line row. Any eighth or later series is not shown.
        If objProp.LineSeries.Count > 6 Then
            Me.ShowColor7(objProp.LineSeries(6).Name, objProp.LineSeries(6).LineColor)
            If objProp.LineSeries(6).DisplayType = LineSerie.LineSerieTypes.LINE_VALUE OrElse objProp.LineSeries(6).DisplayType = LineSerie.LineSerieTypes.CANDLESTICK OrElse objProp.LineSeries(6).DisplayType = LineSerie.LineSerieTypes.HIGH_LOW Then
                Me.cmbLineType7.Visible = True
                ' The enum value is used as the combo index here as well, so row 7 depends on the
                ' same item order as rows 1 to 6.
                Me.cmbLineType7.SelectedIndex = objProp.LineSeries(6).DisplayType
                If objProp.LineSeries(6).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize7.SelectedIndex = CType(objProp.LineSeries(6).LineSize, Integer) - 1
                    Me.cmbLineSize7.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize7.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize7.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            End If
            If objProp.LineSeries(6).DisplayType = LineSerie.LineSerieTypes.BAR_UP Then
                Me.cmbLineType7.Visible = True
                Me.cmbLineType7.SelectedIndex = 4
                If objProp.LineSeries(6).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize7.SelectedIndex = CType(objProp.LineSeries(6).LineSize, Integer) - 1
                    Me.cmbLineSize7.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize7.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize7.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(6).DisplayType = LineSerie.LineSerieTypes.BAR_DOWN Then
                Me.cmbLineType7.Visible = True
                Me.cmbLineType7.SelectedIndex = 3
                If objProp.LineSeries(6).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize7.SelectedIndex = CType(objProp.LineSeries(6).LineSize, Integer) - 1
                    Me.cmbLineSize7.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize7.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize7.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(6).DisplayType = LineSerie.LineSerieTypes.DOTSLINE Then
                Me.cmbLineType7.Visible = True
                Me.cmbLineType7.SelectedIndex = 6
                If objProp.LineSeries(6).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize7.SelectedIndex = CType(objProp.LineSeries(6).LineSize, Integer) - 1
                    Me.cmbLineSize7.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize7.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize7.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(6).DisplayType = LineSerie.LineSerieTypes.DOTSBOX Then
                Me.cmbLineType7.Visible = True
                Me.cmbLineType7.SelectedIndex = 7
                If objProp.LineSeries(6).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize7.SelectedIndex = CType(objProp.LineSeries(6).LineSize, Integer) - 1
                    Me.cmbLineSize7.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize7.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize7.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(6).DisplayType = LineSerie.LineSerieTypes.BOX Then
                Me.cmbLineType7.Visible = True
                Me.cmbLineType7.SelectedIndex = 5
                If objProp.LineSeries(6).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize7.SelectedIndex = CType(objProp.LineSeries(6).LineSize, Integer) - 1
                    Me.cmbLineSize7.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize7.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize7.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries(6).DisplayType = LineSerie.LineSerieTypes.HISTOGRAM OrElse objProp.LineSeries(6).DisplayType = LineSerie.LineSerieTypes.HISTOGRAM_WITHOUT_ZERO Then
                If objProp.LineSeries(6).LineSize <> Technical.LineSizes.NONE Then
                    Me.cmbLineSize7.SelectedIndex = CType(objProp.LineSeries(6).LineSize, Integer) - 1
                    Me.cmbLineSize7.Visible = True
                    Me.lblLineSize.Visible = True
                Else
                    Me.cmbLineSize7.SelectedIndex = CType(objProp.LineSize, Integer) - 1
                    Me.cmbLineSize7.Visible = True
                    Me.lblLineSize.Visible = True
                End If
            End If
        Else
            ' With six or fewer series, row 7 is hidden. lblLineSize is left as set by the rows
            ' that did show a size.
            Me.btnColor7.Visible = False
            Me.cmbLineType7.Visible = False
            Me.cmbLineSize7.Visible = False
        End If


        ' Column headers are shown unconditionally, even when every row under them is hidden.
        Me.lblParameter.Visible = True
        ' These headers are set visible on every call, so the captions appear even for an
        ' indicator with no parameters and no series.
        Me.lblValue.Visible = True
        Me.lblAdjust.Visible = True
        Me.lblColor.Visible = True
        Me.lblMASource.Visible = True
        Me.lblDisplayType.Visible = True

        ' The text box is assigned only when its text differs from objProp.Description. An equal
        ' value leaves it untouched.
        If TextBoxDescription.Text <> objProp.Description Then
            ' VB string comparison treats Nothing as an empty string. A Nothing Description with
            ' an empty box therefore counts as equal, and no assignment happens.
            TextBoxDescription.Text = objProp.Description
        End If
        If TextBoxDescription.Visible = False Then
            ' Windows Forms reads Visible as False while the form itself is not displayed, so
            ' before the form is shown this assignment always runs. Either way, the box ends up
            ' visible.
            TextBoxDescription.Visible = True
        End If

        ' A non-empty LabelName hides the decimal-places option. The value is still written in
        ' both branches, so cmbDecimal always mirrors objProp.DecimalPlaces.
        If objProp.LabelName <> "" Then
            ' The test uses VB string inequality, under which Nothing equals "". An indicator
            ' whose LabelName is Nothing is therefore treated as having no label and keeps the
            ' decimal option visible.
            Me.lblDecimal.Visible = False
            ' Text is assigned rather than SelectedIndex, so the combo holds DecimalPlaces in its
            ' text form even while hidden. The same value is already in place if a later call
            ' makes the option visible again.
            cmbDecimal.Text = objProp.DecimalPlaces
            cmbDecimal.Visible = False
        Else
            Me.lblDecimal.Visible = True
            cmbDecimal.Text = objProp.DecimalPlaces
            cmbDecimal.Visible = True
        End If

        ' The final button state has Remove enabled and Add disabled. This disabled btnAdd is what
        ' the preset test near the top reads on the next call, so a second ShowProperties never
        ' applies the source preset unless the caller re-enables Add.
        Me.btnRemove.Enabled = True
        Me.btnRemove.Visible = True
        Me.btnAdd.Enabled = False
        ' btnAddNew and btnAdd are made visible but left disabled, so both still appear in the
        ' dialog while the loaded indicator is being edited.
        Me.btnAddNew.Enabled = False
        Me.btnAddNew.Visible = True
        Me.btnAdd.Visible = True
    End Sub

End Class
