' Fills the indicator properties dialog from the indicator held in objProp, and builds the tree of
' custom script indicators. ShowProperties drives the panel. It shows or hides the moving-average,
' source, simulation, alert, signal and parameter controls from objProp's flags and counts, and
' rewrites some objProp values along the way (source name templates, line sizes). It then hands
' each of the eight line-series rows to showObjPropByParam and leaves the buttons in edit state.
' SetPropObjShowDialog maps one line series onto a row's type and size combos, and
' LoadCustomTreeview lists the script folder's .ini files under the "Indicator Custom" group node.
Imports System.IO
Imports TorneRel.Libraries.BroadcastMsg
Imports system.Windows.Forms
Imports TorneRel.OLSAPbds
Imports TorneRel.Libraries.TechnicalAnalysis
Imports TorneRel.Windows.Forms.Passport
Imports System.ComponentModel

Imports System.Web.Services
Imports TorneRel.Libraries.WebServiceAPI
Imports Newtonsoft.Json

Partial Public Class frmIndicatorDialog
    Inherits MasterForm

    ''' <summary>
    ''' Rebuilds TreeViewCustom only when the chart supports scripts; otherwise the tree is left
    ''' untouched. Any exception is swallowed, so a failure leaves the tree as far as it got.
    ''' </summary>
    Private Sub LoadCustomTreeview()
        Try
            If MainChart.SupportTradescript = True Then
                Dim IndGroupCustom As TreeNode = Nothing
                Dim i As Integer
                ' FormStatus stays Loading for the whole rebuild and returns to Ready only after
                ' the tree is sorted and EndUpdate has run.
                FormStatus = PropertiesState.Loading
                Me.TreeViewCustom.BeginUpdate()
                Me.TreeViewCustom.Nodes.Clear()
                ' The loop counter is 1-based, so a group node's key is its 1-based position (the
                ' third group gets key "3"). Only groups whose name equals "Indicator Custom" get
                ' a node; all other groups are left out of this tree.
                For i = 1 To MainChart.TAGlobal.TechnicalGroups.Count
                    Dim TechnicalGroup As IndicatorGroupProperty
                    TechnicalGroup = MainChart.TAGlobal.TechnicalGroups.Item(i - 1)
                    If TechnicalGroup.IndicatorGroupName = "Indicator Custom" Then
                        IndGroupCustom = TreeViewCustom.Nodes.Add(CStr(i), TechnicalGroup.IndicatorGroupName)
                        Try
                            Dim pathFile As String
                            ' GetFiles returns full paths, so each path is split on "\" and its
                            ' last piece is taken as the file name.
                            For Each pathFile In IO.Directory.GetFiles(MainChart.pathTrdescript)
                                Dim temp() As String = Split(pathFile, "\")
                                ' InStr matches ".ini" anywhere in the name, not only at the end.
                                ' Replace removes every ".ini", so "MACross.ini" becomes the key
                                ' and text "MACross", while "a.ini.bak" also passes and becomes
                                ' "a.bak".
                                If InStr(temp(UBound(temp)), ".ini") > 0 Then
                                    Try
                                        ' The file is read in full before its node is added, so a
                                        ' file that cannot be read throws into the empty Catch and
                                        ' gets no node, while the remaining files are still
                                        ' listed.
                                        Dim strScript As String = My.Computer.FileSystem.ReadAllText(pathFile)
                                        Dim tel = IndGroupCustom.Nodes.Add(Replace(temp(UBound(temp)), ".ini", ""), Replace(temp(UBound(temp)), ".ini", ""))
                                    Catch ex As Exception

                                    End Try
                                End If
                            Next
                        Catch ex As Exception

                        End Try

                    End If
                Next i
                ' Sort orders nodes by their text at every level, so script nodes appear
                ' alphabetically rather than in folder order.
                TreeViewCustom.Sort()
                Me.TreeViewCustom.EndUpdate()
                FormStatus = PropertiesState.Ready
                Me.TreeViewCustom.ExpandAll()
                Me.TreeViewCustom.Focus()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets one row's line-type and line-size combos from the line series at i_index. Inside this
    ''' method, cmbLineType1 refers to the passed row's combo, while btnColor1 and lblLineSize are
    ''' the form's own controls.
    ''' </summary>
    Private Sub SetPropObjShowDialog(ByVal i_index As Integer, ByVal cmbLineSizeObj As System.Windows.Forms.ComboBox,
                                     ByVal cmbLineType1 As ComboBox,
                                     ByVal cmbLineTypeObj As System.Windows.Forms.ComboBox)
        ' An i_index at or beyond the series count means the row has no series, and the Else
        ' branch hides it.
        If (objProp.LineSeries.Count > i_index) Then

            If objProp.LineSeries.Item(i_index).DisplayType = LineSerie.LineSerieTypes.line OrElse objProp.LineSeries.Item(i_index).DisplayType = LineSerie.LineSerieTypes.dot OrElse objProp.LineSeries.Item(i_index).DisplayType = LineSerie.LineSerieTypes.dash Then

                ' cmbLineType1 here is the parameter, the passed row's combo, not the form's own
                ' field of the same name.
                cmbLineType1.Visible = True
                ' For line, dot and dash, the combo index is the enum's integer value, so the
                ' combo's items must stay in the same order as those enum members. The other types
                ' below use fixed indexes: dashdot 3, columndot 4, signaldown 5, signalup 6,
                ' triangleup 7.
                cmbLineType1.SelectedIndex = objProp.LineSeries.Item(i_index).DisplayType
                ' LineSize -99 marks a series without its own size, and the indicator-wide
                ' objProp.LineSize is used instead. Sizes are 1-based and combo indexes 0-based,
                ' so size 2 selects item 1.
                If objProp.LineSeries.Item(i_index).LineSize <> -99 Then
                    cmbLineSizeObj.SelectedIndex = objProp.LineSeries.Item(i_index).LineSize - 1
                    cmbLineSizeObj.Visible = True
                    lblLineSize.Visible = True
                Else
                    cmbLineSizeObj.SelectedIndex = objProp.LineSize - 1
                    cmbLineSizeObj.Visible = True
                    lblLineSize.Visible = True
                End If

            End If
            ' This chain is separate from the If above. A display type matches at most one branch
            ' across both blocks, so only one selection is made.
            If objProp.LineSeries.Item(i_index).DisplayType = LineSerie.LineSerieTypes.columndot Then
                cmbLineType1.Visible = True
                cmbLineType1.SelectedIndex = 4
                If objProp.LineSeries.Item(i_index).LineSize <> -99 Then
                    cmbLineSizeObj.SelectedIndex = objProp.LineSeries.Item(i_index).LineSize - 1
                    cmbLineSizeObj.Visible = True
                    lblLineSize.Visible = True
                Else
                    cmbLineSizeObj.SelectedIndex = objProp.LineSize - 1
                    cmbLineSizeObj.Visible = True
                    lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries.Item(i_index).DisplayType = LineSerie.LineSerieTypes.dashdot Then
                cmbLineType1.Visible = True
                cmbLineType1.SelectedIndex = 3
                If objProp.LineSeries.Item(i_index).LineSize <> -99 Then
                    cmbLineSizeObj.SelectedIndex = objProp.LineSeries.Item(i_index).LineSize - 1
                    cmbLineSizeObj.Visible = True
                    lblLineSize.Visible = True
                Else
                    cmbLineSizeObj.SelectedIndex = objProp.LineSize - 1
                    cmbLineSizeObj.Visible = True
                    lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries.Item(i_index).DisplayType = LineSerie.LineSerieTypes.signalup Then
                cmbLineType1.Visible = True
                cmbLineType1.SelectedIndex = 6
                If objProp.LineSeries.Item(i_index).LineSize <> -99 Then
                    cmbLineSizeObj.SelectedIndex = objProp.LineSeries.Item(i_index).LineSize - 1
                    cmbLineSizeObj.Visible = True
                    lblLineSize.Visible = True
                Else
                    cmbLineSizeObj.SelectedIndex = objProp.LineSize - 1
                    cmbLineSizeObj.Visible = True
                    lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries.Item(i_index).DisplayType = LineSerie.LineSerieTypes.signaldown Then
                cmbLineType1.Visible = True
                cmbLineType1.SelectedIndex = 5
                If objProp.LineSeries.Item(i_index).LineSize <> -99 Then
                    cmbLineSizeObj.SelectedIndex = objProp.LineSeries.Item(i_index).LineSize - 1
                    cmbLineSizeObj.Visible = True
                    lblLineSize.Visible = True
                Else
                    cmbLineSizeObj.SelectedIndex = objProp.LineSize - 1
                    cmbLineSizeObj.Visible = True
                    lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries.Item(i_index).DisplayType = LineSerie.LineSerieTypes.triangleup Then
                cmbLineType1.Visible = True
                cmbLineType1.SelectedIndex = 7
                If objProp.LineSeries.Item(i_index).LineSize <> -99 Then
                    cmbLineSizeObj.SelectedIndex = objProp.LineSeries.Item(i_index).LineSize - 1
                    cmbLineSizeObj.Visible = True
                    lblLineSize.Visible = True
                Else
                    cmbLineSizeObj.SelectedIndex = objProp.LineSize - 1
                    cmbLineSizeObj.Visible = True
                    lblLineSize.Visible = True
                End If
            ElseIf objProp.LineSeries.Item(i_index).DisplayType = LineSerie.LineSerieTypes.columnline OrElse objProp.LineSeries.Item(i_index).DisplayType = LineSerie.LineSerieTypes.candle OrElse objProp.LineSeries.Item(i_index).DisplayType = LineSerie.LineSerieTypes.equalizer OrElse objProp.LineSeries.Item(i_index).DisplayType = LineSerie.LineSerieTypes.equalizer2 Then
                If objProp.LineSeries.Item(i_index).LineSize <> -99 Then
                    cmbLineSizeObj.SelectedIndex = objProp.LineSeries.Item(i_index).LineSize - 1
                    cmbLineSizeObj.Visible = True
                    lblLineSize.Visible = True
                Else
                    cmbLineSizeObj.SelectedIndex = objProp.LineSize - 1
                    cmbLineSizeObj.Visible = True
                    lblLineSize.Visible = True
                End If
            End If
        Else
            ' In this branch the hidden color button is always the form's first-row button,
            ' whichever row's combos were passed in.
            btnColor1.Visible = False
            cmbLineType1.Visible = False
            cmbLineSizeObj.Visible = False
            lblLineSize.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Copies objProp into the dialog controls and also writes back to objProp: source names are
    ''' filled in, and line sizes may be moved from the indicator onto its series.
    ''' </summary>
    Private Sub ShowProperties()

        ' An MAType of zero or less means the indicator has no moving-average choice, so the label
        ' and combo are hidden.
        If objProp.MAType > 0 Then
            ShowMAType(objProp.MAType)
        Else
            lblMaType.Visible = False
            cmbMAType.Visible = False
        End If
        If objProp.MAType2 > 0 Then
            ShowMAType2(objProp.MAType2)
        Else
            lblMaType2.Visible = False
            cmbMAType2.Visible = False
        End If

        GroupBox3.Visible = True
        GroupBox2.Visible = True
        If objProp.Source > 0 Then

            ' A source name is derived only when none is set; an existing SourceName is kept as
            ' is. The template keeps a "{0}" placeholder (Source high gives "{0}.high"), and
            ' NormalizeSourceName is applied before ShowSourceByName receives it.
            If objProp.SourceName Is Nothing Then
                Select Case objProp.Source
                    Case Technical.SourceTypes.close
                        objProp.SourceName = "{0}.close"
                    Case Technical.SourceTypes.high
                        objProp.SourceName = "{0}.high"
                    Case Technical.SourceTypes.low
                        objProp.SourceName = "{0}.low"
                    Case Technical.SourceTypes.open
                        objProp.SourceName = "{0}.open"
                    Case Technical.SourceTypes.volume
                        objProp.SourceName = "{0}.volume"
                    Case Technical.SourceTypes.value
                        objProp.SourceName = "{0}.value"
                    Case Technical.SourceTypes.settle
                        objProp.SourceName = "{0}.settle"
                    Case Technical.SourceTypes.openint
                        objProp.SourceName = "{0}.openint"
                    Case Technical.SourceTypes.avg
                        objProp.SourceName = "{0}.avg"

                End Select
            End If
        Else
            ' A non-positive Source clears the name, so the Length test below hides the first
            ' source combo and its label.
            objProp.SourceName = ""
        End If
        Try
            ' btnAdd.Enabled is read before this method disables it at its end. A second call for
            ' the same indicator therefore no longer counts as adding and skips this preselection.
            If btnAdd.Enabled = True Then 'Implement option only while adding
                If objProp.CreateOnActivePanel = True Then
                    If TabControl1.SelectedIndex > 1 Then
                        cmbSource.SelectedIndex = 5
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

        If objProp.SourceName.Length > 0 Then
            ShowSourceByName(1, NormalizeSourceName(objProp.SourceName))
        Else
            cmbSource.Visible = False
            lblSource.Visible = False
        End If
        ' Second source, derived the same way as the first.
        If objProp.Source2 > 0 Then

            If objProp.SourceName2 Is Nothing Then
                Select Case objProp.Source2
                    Case Technical.SourceTypes.close
                        objProp.SourceName2 = "{0}.close"
                    Case Technical.SourceTypes.high
                        objProp.SourceName2 = "{0}.high"
                    Case Technical.SourceTypes.low
                        objProp.SourceName2 = "{0}.low"
                    Case Technical.SourceTypes.open
                        objProp.SourceName2 = "{0}.open"
                    Case Technical.SourceTypes.volume
                        objProp.SourceName2 = "{0}.volume"
                    Case Technical.SourceTypes.value
                        objProp.SourceName2 = "{0}.value"
                    Case Technical.SourceTypes.settle
                        objProp.SourceName2 = "{0}.settle"
                    Case Technical.SourceTypes.openint
                        objProp.SourceName2 = "{0}.openint"
                    Case Technical.SourceTypes.avg
                        objProp.SourceName2 = "{0}.avg"

                End Select
            End If
        Else
            objProp.SourceName2 = ""
        End If

        If objProp.SourceName2.Length > 0 Then
            ShowSourceByName(2, NormalizeSourceName(objProp.SourceName2))
        Else
            cmbSource2.Visible = False
            lblSource2.Visible = False
        End If

        chkTickVisibled.Checked = objProp.TickVisibled
        chkTickVisibled.Visible = True

        GBSimulate.Visible = objProp.SupportSimulation
        cbSimulate.Visible = objProp.SupportSimulation
        chkSimulate.Visible = objProp.SupportSimulation
        ' All eight rows are hidden first, so showObjPropByParam only has to reveal rows that have
        ' a series; rows left over from a previously shown indicator do not stay visible.
        btnColor1.Visible = False
        cmbLineType1.Visible = False
        cmbLineSize1.Visible = False
        lblLineSize.Visible = False

        btnColor2.Visible = False
        cmbLineType2.Visible = False
        cmbLineSize2.Visible = False

        btnColor3.Visible = False
        cmbLineType3.Visible = False
        cmbLineSize3.Visible = False

        btnColor4.Visible = False
        cmbLineType4.Visible = False
        cmbLineSize4.Visible = False

        btnColor5.Visible = False
        cmbLineType5.Visible = False
        cmbLineSize5.Visible = False

        btnColor6.Visible = False
        cmbLineType6.Visible = False
        cmbLineSize6.Visible = False

        btnColor7.Visible = False
        cmbLineType7.Visible = False
        cmbLineSize7.Visible = False

        btnColor8.Visible = False
        cmbLineType8.Visible = False
        cmbLineSize8.Visible = False

        cmbLineTypeVisible1.Visible = False
        cmbLineTypeVisible2.Visible = False
        cmbLineTypeVisible3.Visible = False
        cmbLineTypeVisible4.Visible = False
        cmbLineTypeVisible5.Visible = False
        cmbLineTypeVisible6.Visible = False
        cmbLineTypeVisible7.Visible = False
        cmbLineTypeVisible8.Visible = False

        ' Every series is checked and a later match overwrites an earlier one, so the last
        ' point/triangle (0), arrow (1) or card (2) series decides the selection. If no series
        ' matches, cbSimulate keeps its previous selection.
        If objProp.SupportSimulation = True Then
            chkSimulate.Checked = objProp.Simulation
            cbSimulate.Enabled = True
            Try
                For i As Integer = 0 To objProp.LineSeries.Count - 1
                    If objProp.LineSeries.Item(i).DisplayType = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.point OrElse objProp.LineSeries.Item(i).DisplayType = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.triangle Then
                        cbSimulate.SelectedIndex = 0
                    ElseIf objProp.LineSeries.Item(i).DisplayType = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.arrowup OrElse objProp.LineSeries.Item(i).DisplayType = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.arrowdown Then
                        cbSimulate.SelectedIndex = 1
                    ElseIf objProp.LineSeries.Item(i).DisplayType = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.card OrElse objProp.LineSeries.Item(i).DisplayType = Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.cardpoint Then
                        cbSimulate.SelectedIndex = 2
                    End If
                Next
            Catch ex As Exception
                'error setting Transaction linetype
            End Try
        Else
            cbSimulate.Enabled = False
        End If
        ' Checked is set only when alerts are supported; otherwise the hidden box keeps its
        ' earlier state.
        chkAlertBS.Visible = objProp.SupportAlert
        If objProp.SupportAlert = True Then
            chkAlertBS.Checked = objProp.Alert
        End If
        ' As with alerts, a hidden realtime-portal box keeps whatever check state it had.
        chkRealtimePortal.Visible = objProp.SupportRealtimePortalCalculation
        If (chkRealtimePortal.Visible = True) Then
            chkRealtimePortal.Checked = objProp.EnabledRealtimePortalCalculation
        End If
        'Signal Price

        If MainChart.ChartPermission.EnabledSignalPrice = True Then
            ' With the signal-price permission, the box is enabled and shown only for indicators
            ' that support it.
            chkSignalPrice.Enabled = True
            chkSignalPrice.Text = "Forecast Signal"
            chkSignalPrice.Visible = objProp.SupportSignalPrice
            If objProp.SupportSignalPrice = True Then
                chkSignalPrice.Checked = objProp.DisplaySignalPrice
            End If
        Else
            ' Without the permission, a supporting indicator still shows the box, but disabled and
            ' with its Checked state untouched.
            If objProp.SupportSignalPrice Then
                chkSignalPrice.Visible = True
                chkSignalPrice.Enabled = False
                chkSignalPrice.Text = "Forecast Signal (Optional)"
            Else
                chkSignalPrice.Visible = False
            End If
        End If

        ' Each of the six parameter slots is shown only when that many parameters exist. A Nothing
        ' entry leaves the slot's controls as they were rather than hiding them.
        If objProp.Parameters.Count > 0 Then
            Dim obj As Parameter = objProp.Parameters(0)
            If obj Is Nothing = False Then
                ShowParameter1(objProp.Parameters(0).Name, objProp.Parameters(0).Value)  'show first parameter
            End If
        Else
            lblParam1.Visible = False
            txtParam1.Visible = False
            btnDec1.Visible = False
            btnInc1.Visible = False
        End If
        Try
            ' A failure while showing the histogram color is ignored, so the remaining controls
            ' are still filled.
            CheckShowHistogramColor() 'Show  histogram color
        Catch ex As Exception
            'error show HistogramColor
        End Try

        If objProp.Parameters.Count > 1 Then
            ' With realtime portal calculation on, the FSTO, SSTO and MSTO symbols hide parameter
            ' slots 2 to 4 even when those parameters exist. Slots 1, 5 and 6 are not affected.
            If objProp.EnabledRealtimePortalCalculation = True AndAlso (objProp.Symbol = "FSTO" OrElse objProp.Symbol = "SSTO" OrElse objProp.Symbol = "MSTO") Then
                lblParam2.Visible = False
                txtParam2.Visible = False
                btnDec2.Visible = False
                btnInc2.Visible = False
            Else
                Dim obj As Parameter = objProp.Parameters(1)
                If obj Is Nothing = False Then
                    ShowParameter2(objProp.Parameters(1).Name, objProp.Parameters(1).Value)  'show second parameter
                End If
            End If

        Else
            lblParam2.Visible = False
            txtParam2.Visible = False
            btnDec2.Visible = False
            btnInc2.Visible = False
        End If
        If objProp.Parameters.Count > 2 Then
            If objProp.EnabledRealtimePortalCalculation = True AndAlso (objProp.Symbol = "FSTO" OrElse objProp.Symbol = "SSTO" OrElse objProp.Symbol = "MSTO") Then
                lblParam3.Visible = False
                txtParam3.Visible = False
                btnDec3.Visible = False
                btnInc3.Visible = False
            Else
                Dim obj As Parameter = objProp.Parameters(2)
                If obj Is Nothing = False Then
                    ShowParameter3(objProp.Parameters(2).Name, objProp.Parameters(2).Value)  '3
                End If
            End If

        Else
            lblParam3.Visible = False
            txtParam3.Visible = False
            btnDec3.Visible = False
            btnInc3.Visible = False
        End If
        If objProp.Parameters.Count > 3 Then
            If objProp.EnabledRealtimePortalCalculation = True AndAlso (objProp.Symbol = "FSTO" OrElse objProp.Symbol = "SSTO" OrElse objProp.Symbol = "MSTO") Then
                lblParam4.Visible = False
                txtParam4.Visible = False
                btnDec4.Visible = False
                btnInc4.Visible = False
            Else
                Dim obj As Parameter = objProp.Parameters(3)
                If obj Is Nothing = False Then
                    ShowParameter4(objProp.Parameters(3).Name, objProp.Parameters(3).Value)
                End If
            End If

        Else
            lblParam4.Visible = False
            txtParam4.Visible = False
            btnDec4.Visible = False
            btnInc4.Visible = False
        End If
        If objProp.Parameters.Count > 4 Then
            Dim obj As Parameter = objProp.Parameters(4)
            If obj Is Nothing = False Then
                ShowParameter5(objProp.Parameters(4).Name, objProp.Parameters(4).Value)
            End If
        Else
            lblParam5.Visible = False
            txtParam5.Visible = False
            btnDec5.Visible = False
            btnInc5.Visible = False
        End If
        If objProp.Parameters.Count > 5 Then
            Dim obj As Parameter = objProp.Parameters(5)
            If obj Is Nothing = False Then
                ShowParameter6(objProp.Parameters(5).Name, objProp.Parameters(5).Value)
            End If
        Else
            lblParam6.Visible = False
            txtParam6.Visible = False
            btnDec6.Visible = False
            btnInc6.Visible = False
        End If
        If objProp.LineSeries.Count > 0 Then
            'Default LineSize 1 causes rendering conflicts (ex: FLIP), so the line series take the indicator's LineSize
            If objProp.LineSeries.Item(0).LineSize = Libraries.TechnicalAnalysis.Technical.LineSizes._1 Then
                ' Example: indicator LineSize _3 with series 0 at _1 gives every series _3 and
                ' resets the indicator to _1. Because the indicator ends at _1, a later call finds
                ' this condition false and does not repeat the move.
                If objProp.LineSize <> Libraries.TechnicalAnalysis.Technical.LineSizes._1 Then
                    For i As Integer = 0 To objProp.LineSeries.Count - 1
                        objProp.LineSeries.Item(i).LineSize = objProp.LineSize
                    Next
                    objProp.LineSize = Libraries.TechnicalAnalysis.Technical.LineSizes._1
                End If
            End If
        End If

        ' Runs after the line-size move above, so each row sees the per-series sizes. Each call
        ' gets its series index and that row's four controls.
        showObjPropByParam(0, Me.cmbLineSize1, Me.cmbLineType1, Me.cmbLineTypeVisible1, Me.btnColor1)
        showObjPropByParam(1, Me.cmbLineSize2, Me.cmbLineType2, Me.cmbLineTypeVisible2, Me.btnColor2)
        showObjPropByParam(2, Me.cmbLineSize3, Me.cmbLineType3, Me.cmbLineTypeVisible3, Me.btnColor3)
        showObjPropByParam(3, Me.cmbLineSize4, Me.cmbLineType4, Me.cmbLineTypeVisible4, Me.btnColor4)
        showObjPropByParam(4, Me.cmbLineSize5, Me.cmbLineType5, Me.cmbLineTypeVisible5, Me.btnColor5)
        showObjPropByParam(5, Me.cmbLineSize6, Me.cmbLineType6, Me.cmbLineTypeVisible6, Me.btnColor6)
        showObjPropByParam(6, Me.cmbLineSize7, Me.cmbLineType7, Me.cmbLineTypeVisible7, Me.btnColor7)
        showObjPropByParam(7, Me.cmbLineSize8, Me.cmbLineType8, Me.cmbLineTypeVisible8, Me.btnColor8)

        lblParameter.Visible = True
        lblValue.Visible = True
        lblAdjust.Visible = True
        lblColor.Visible = True
        lblMASource.Visible = True
        lblDisplayType.Visible = True

        ' show Properties FLAG Symbol
        If TextBoxDescription.Text <> objProp.Description Then
            ' The description is assigned only when it differs from the current text.
            TextBoxDescription.Text = objProp.Description
        End If
        If TextBoxDescription.Visible = False Then
            TextBoxDescription.Visible = True
        End If
        ' A non-empty LabelName hides the decimal controls, but cmbDecimal.Text is still set, so
        ' the value stays current.
        If objProp.LabelName <> "" Then
            lblDecimal.Visible = False
            cmbDecimal.Text = objProp.DecimalPlaces
            cmbDecimal.Visible = False
        Else
            lblDecimal.Visible = True
            cmbDecimal.Text = objProp.DecimalPlaces
            cmbDecimal.Visible = True
        End If
        ' The dialog ends in edit state for the shown indicator: Remove is available, and Add and
        ' Add New are shown but disabled.
        btnRemove.Enabled = True
        btnRemove.Visible = True
        btnAdd.Enabled = False
        btnAddNew.Enabled = False
        btnAddNew.Visible = True
        btnAdd.Visible = True

    End Sub

End Class
