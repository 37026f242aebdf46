' Fills the ticker properties form from the settings object oTicker and keeps the user from
' choosing markets they have no permission for. The constructor runs a fixed chain: it sets row
' limits, then filter flags, ticker style, visible columns and buy/sell display choices, then
' applies permission gates that uncheck and disable boxes. Filling the symbol combo is deferred
' through a one-shot System.Timers.Timer, whose Elapsed handler runs on a pool thread and marshals
' back to the UI thread with Invoke. Permissions come from two sources,
' oTicker.PermissionSET/PermissionTFEX and the dictPermission feature table, and both are applied
' after the saved flags so permission wins. Most methods catch and log exceptions, so a failure
' leaves the form partly filled instead of throwing.
Option Strict Off
Imports System.Windows.Forms
Imports TorneRel.Windows.Forms
Imports System.Drawing
Imports System.Collections.Generic
Partial Public Class frmTickerProperties
    Inherits MasterForm
    ''' <summary>
    ''' Rebuilds cmbSymbol from scratch: the auto-complete source is chosen by permission, and the
    ''' item list is then built from the SET and TFEX lists the user may see. With neither
    ''' permission the auto-complete source is left as it was and the list ends up empty. It touches
    ''' controls, so it reaches here through InitialAutoCompleteProcess after the timer handler has
    ''' marshalled to the UI thread.
    ''' </summary>
    Private Sub InitialAutoComplete()
        Try
            cmbSymbol.Items.Clear()
            ' The combined case must be tested first; otherwise the TFEX-only branch would catch a
            ' user holding both permissions and hide SET symbols from auto-complete.
            If oTicker.PermissionSET = True AndAlso oTicker.PermissionTFEX = True Then
                cmbSymbol.AutoCompleteCustomSource = AutoCPCustomSourceSetAndTFEX
            ElseIf oTicker.PermissionTFEX = True Then
                cmbSymbol.AutoCompleteCustomSource = AutoCPCustomSourceTFEX
            ElseIf oTicker.PermissionSET = True Then
                cmbSymbol.AutoCompleteCustomSource = AutoCPCustomSourceSet
            End If

            If oTicker.PermissionSET = True Then
                ' Only the exact value "N" selects the full SET list; any other value uses the
                ' list whose name ends in ExcludeDW, matching how ChkCheckBoxPermission and
                ' SetFilter treat the derivative warrant box.
                If MainGeneral.ExcludeDW = "N" Then
                    cmbSymbol.Items.AddRange(arrSymbolListSet.ToArray())
                Else
                    cmbSymbol.Items.AddRange(arrSymbolListSetMaiExcludeDW.ToArray())
                End If
            End If
            ' TFEX lists are appended after the SET ones, so a user with both permissions sees SET
            ' symbols first, then futures, then options.
            If oTicker.PermissionTFEX = True Then
                cmbSymbol.Items.AddRange(arrListTfexFutureSymbol.ToArray())
                cmbSymbol.Items.AddRange(arrListTfexOptionSymbol.ToArray())
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Unchecks and disables every box tied to a market the ticker has no permission for, so a
    ''' disabled box never shows as checked. The constructor calls it after SetFilter, so these
    ''' rules override any saved flag values.
    ''' </summary>
    Private Sub ChkCheckBoxPermission()
        Try
            If oTicker.PermissionTFEX = False Then
                ckbtfexfuture.Checked = False
                ckbtfexfuture.Enabled = False
                ckbTfexOption.Checked = False
                ckbTfexOption.Enabled = False
            End If
            If oTicker.PermissionSET = False Then
                ckbSet.Checked = False
                ckbSet.Enabled = False
                ckbForeign.Checked = False
                ckbForeign.Enabled = False
                ckbWarrant.Checked = False
                ckbWarrant.Enabled = False
                chkDR.Checked = False
                chkDR.Enabled = False
                chkETF.Checked = False
                chkETF.Enabled = False
                chkLIETF.Checked = False
                chkLIETF.Enabled = False
                ckbDerivativeWarrant.Checked = False
                ckbDerivativeWarrant.Enabled = False
                ckbSet50.Checked = False
                ckbSet50.Enabled = False
                chkSETHD.Checked = False
                chkSETHD.Enabled = False
                chkSETWB.Checked = False
                chkSETWB.Enabled = False
                chksSET.Checked = False
                chksSET.Enabled = False
                chkSETCLMV.Checked = False
                chkSETCLMV.Enabled = False
                chkSETTHSI.Checked = False
                chkSETTHSI.Enabled = False
                chkSET50FF.Checked = False
                chkSET50FF.Enabled = False
                chkSET100FF.Checked = False
                chkSET100FF.Enabled = False
                ckbSet100.Checked = False
                ckbSet100.Enabled = False
                ckbMai.Checked = False
                ckbMai.Enabled = False
                ckbIndustry.Checked = False
                ckbIndustry.Enabled = False
            End If




            ' The derivative warrant box is locked whenever ExcludeDW is not "N", even for users
            ' with SET permission, in step with the symbol list chosen in InitialAutoComplete.
            If MainGeneral.ExcludeDW <> "N" Then
                ckbDerivativeWarrant.Checked = False
                ckbDerivativeWarrant.Enabled = False
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Elapsed handler for the timer started in InitializeSymbolToComboBox; it runs on a
    ''' thread-pool thread, so the control work is sent to the UI thread through Invoke, which waits
    ''' until the UI thread has run it.
    ''' </summary>
    Private Sub InitialAutoComplete_Timer(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Try
            ' Stopping and disposing here makes the timer fire once; left running, an AutoReset
            ' timer would reload the combo every 500 ms.
            DirectCast(sender, System.Timers.Timer).Stop()
            DirectCast(sender, System.Timers.Timer).Dispose()
            sender = Nothing
            If Me.InvokeRequired = True Then
                ' ThreadLoadHandler must be a parameterless delegate type to match
                ' InitialAutoCompleteProcess.
                Me.Invoke(New ThreadLoadHandler(AddressOf InitialAutoCompleteProcess))
            Else
                InitialAutoCompleteProcess()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Gives the delegate a parameterless target; it has no handler of its own and relies on the
    ''' catch inside InitialAutoComplete.
    ''' </summary>
    Private Sub InitialAutoCompleteProcess()
        InitialAutoComplete()
    End Sub
    ''' <summary>
    ''' Schedules the combo fill 500 ms later instead of doing it inline, so the constructor returns
    ''' before the symbol lists are loaded. The timer is only held by a local variable; the handler
    ''' reaches it again through sender to stop and dispose it.
    ''' </summary>
    Public Sub InitializeSymbolToComboBox()  ' Initialize symbol to ticker properties
        Try
            Dim clockTimer As New System.Timers.Timer
            clockTimer.Enabled = True
            clockTimer.Interval = 500
            AddHandler clockTimer.Elapsed, New System.Timers.ElapsedEventHandler(AddressOf InitialAutoComplete_Timer)
            clockTimer.Start()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Splits oTicker.FilterSymbol on ";" into ListBoxSymbol, e.g. "A;B" gives two items "A" and
    ''' "B". A null value or one made only of separators and spaces leaves the list untouched rather
    ''' than cleared. Add and Remove always start disabled; Clear is enabled only when the list
    ''' holds items, including items already there before this call.
    ''' </summary>
    Private Sub LoadSymbolToListBox()  ' Load symbol to listbox in filter group
        Try
            Try
                If Not oTicker.FilterSymbol Is Nothing Then
                    ' Removing the separators before trimming means a value such as ";;" counts as
                    ' empty and does not replace the list.
                    If Trim(oTicker.FilterSymbol.Replace(";", "")) <> "" Then
                        Dim ArrSymbol() As String = oTicker.FilterSymbol.Split(";")
                        ListBoxSymbol.Items.Clear()
                        ListBoxSymbol.Items.AddRange(ArrSymbol)
                    End If
                End If
                btnAdd.Enabled = False
                btnRemove.Enabled = False
                btnClear.Enabled = False
                If ListBoxSymbol.Items.Count > 0 Then btnClear.Enabled = True
            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            End Try
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Maps the saved FilterType 0 to 4 onto the All, Filter, Stock, Board and Portfolio radio
    ''' buttons; any other value changes nothing and leaves whichever button was already checked.
    ''' </summary>
    Private Sub SetFilterType()
        Try
            If oTicker.FilterType = 0 Then
                rdbAll.Checked = True
            ElseIf oTicker.FilterType = 1 Then
                rdbFilter.Checked = True
            ElseIf oTicker.FilterType = 2 Then
                rdbStock.Checked = True
            ElseIf oTicker.FilterType = 3 Then
                rdbBoard.Checked = True
            ElseIf oTicker.FilterType = 4 Then
                rdbPortfolio.Checked = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Copies each saved filter flag onto its box, where only the value 1 means checked and any
    ''' other number means unchecked. For the index boxes it also sets the matching b-prefixed field
    ''' so that field and box agree once this method finishes.
    ''' </summary>
    Private Sub SetFilter() 'Set Filter
        Try
            If oTicker.FilterUp = 1 Then
                ckbChgUp.Checked = True
            Else
                ckbChgUp.Checked = False
            End If
            If oTicker.FilterNoChg = 1 Then
                ckbNoChg.Checked = True
            Else
                ckbNoChg.Checked = False
            End If
            If oTicker.FilterDown = 1 Then
                ckbChgDown.Checked = True
            Else
                ckbChgDown.Checked = False
            End If
            If oTicker.FilterForeign = 1 Then
                ckbForeign.Checked = True
            Else
                ckbForeign.Checked = False
            End If
            ' Checking SET disables the industry tree here; the industry block further down reads
            ' ckbSet.Checked again, so this block must run before it.
            If oTicker.FilterSet = 1 Then
                ckbSet.Checked = True
                TreeViewIndustry.Enabled = False
            Else
                ckbSet.Checked = False
            End If
            If oTicker.FilterWarrant = 1 Then
                ckbWarrant.Checked = True
            Else
                ckbWarrant.Checked = False
            End If
            If oTicker.FilterDR = 1 Then
                chkDR.Checked = True
            Else
                chkDR.Checked = False
            End If
            If oTicker.FilterETF = 1 Then
                chkETF.Checked = True
            Else
                chkETF.Checked = False
            End If
            If oTicker.FilterLIETF = 1 Then
                chkLIETF.Checked = True
            Else
                chkLIETF.Checked = False
            End If
            ' The saved derivative warrant flag is honoured only when ExcludeDW is "N"; otherwise
            ' the box is forced unchecked whatever was saved.
            If MainGeneral.ExcludeDW = "N" Then
                If oTicker.FilterDerivativeWarrant = 1 Then
                    ckbDerivativeWarrant.Checked = True
                Else
                    ckbDerivativeWarrant.Checked = False
                End If
            Else
                ckbDerivativeWarrant.Checked = False
            End If
            If oTicker.FilterSet50 = 1 Then
                ckbSet50.Checked = True
                bSet50 = True
            Else
                ckbSet50.Checked = False
                bSet50 = False
            End If
            If oTicker.FilterSETHD = 1 Then
                chkSETHD.Checked = True
                bSETHD = True
            Else
                chkSETHD.Checked = False
                bSETHD = False
            End If
            If oTicker.FilterSETWB = 1 Then
                chkSETWB.Checked = True
                bSETWB = True
            Else
                chkSETWB.Checked = False
                bSETWB = False
            End If
            If oTicker.FiltersSET = 1 Then
                chksSET.Checked = True
                bsSET = True
            Else
                chksSET.Checked = False
                bsSET = False
            End If
            If oTicker.FilterSETCLMV = 1 Then
                chkSETCLMV.Checked = True
                bSETCLMV = True
            Else
                chkSETCLMV.Checked = False
                bSETCLMV = False
            End If
            If oTicker.FilterSETTHSI = 1 Then
                chkSETTHSI.Checked = True
                bSETTHSI = True
            Else
                chkSETTHSI.Checked = False
                bSETTHSI = False
            End If
            If oTicker.FilterSET50FF = 1 Then
                chkSET50FF.Checked = True
                bSET50FF = True
            Else
                chkSET50FF.Checked = False
                bSET50FF = False
            End If
            If oTicker.FilterSET100FF = 1 Then
                chkSET100FF.Checked = True
                bSET100FF = True
            Else
                chkSET100FF.Checked = False
                bSET100FF = False
            End If
            If oTicker.FilterSet100 = 1 Then
                ckbSet100.Checked = True
                bSet100 = True
            Else
                ckbSet100.Checked = False
                bset100 = False
            End If
            If oTicker.FilterMai = 1 Then
                ckbMai.Checked = True
            Else
                ckbMai.Checked = False
            End If
            If oTicker.FilterTfexFuture = 1 Then
                ckbtfexfuture.Checked = True
            Else
                ckbtfexfuture.Checked = False
            End If
            If oTicker.FilterTfexOption = 1 Then
                ckbTfexOption.Checked = True
            Else
                ckbTfexOption.Checked = False
            End If


            ' The tree state depends on both flags, e.g. FilterIndustry 1 with FilterSet 0 enables
            ' the tree and sets bLoadedIndustry False, while FilterIndustry 1 with FilterSet 1
            ' keeps it disabled and sets bLoadedIndustry True. With industry off the tree is
            ' disabled whatever SET is.
            If oTicker.FilterIndustry = 1 Then
                ckbIndustry.Checked = True
                bIndustry = True
                If Me.ckbSet.Checked = False Then
                    TreeViewIndustry.Enabled = True
                    bLoadedIndustry = False
                Else
                    TreeViewIndustry.Enabled = False
                    bLoadedIndustry = True
                End If
            Else
                ckbIndustry.Checked = False
                bIndustry = False
                TreeViewIndustry.Enabled = False
            End If

            ' Second gate from the feature table: the TFEX boxes are cleared and locked only when
            ' neither TFEX feature key is present. ChkCheckBoxPermission runs later in the
            ' constructor and can still lock them from oTicker.PermissionTFEX.
            If Not dictPermission.ContainsKey(FeatureType.TickerTFEX) AndAlso Not dictPermission.ContainsKey(FeatureType.TickerTFEXExpand) Then
                ckbtfexfuture.Checked = False
                ckbTfexOption.Checked = False
                ckbtfexfuture.Enabled = False
                ckbTfexOption.Enabled = False
            End If
            ' Without either normal ticker feature, every SET-side box is unchecked; the
            ' derivative warrant box is unchecked but not disabled here, leaving its enabled state
            ' to ChkCheckBoxPermission.
            If Not dictPermission.ContainsKey(FeatureType.TickerNormal) AndAlso Not dictPermission.ContainsKey(FeatureType.TickerExpand) Then
                ckbForeign.Checked = False
                ckbSet.Checked = False
                ckbWarrant.Checked = False
                ckbSet50.Checked = False
                chkDR.Checked = False
                chkETF.Checked = False
                chkLIETF.Checked = False
                chkDR.Enabled = False
                chkETF.Enabled = False
                chkLIETF.Enabled = False
                ckbDerivativeWarrant.Checked = False
                chkSETHD.Checked = False
                chkSETWB.Checked = False
                chksSET.Checked = False
                chkSETCLMV.Checked = False
                chkSETTHSI.Checked = False
                chkSET50FF.Checked = False
                chkSET100FF.Checked = False
                ckbSet100.Checked = False
                ckbMai.Checked = False
                ckbIndustry.Checked = False

                ckbForeign.Enabled = False
                ckbSet.Enabled = False
                ckbWarrant.Enabled = False
                ckbSet50.Enabled = False
                chkSETHD.Enabled = False
                chkSETWB.Enabled = False
                chksSET.Enabled = False
                chkSETCLMV.Enabled = False
                chkSETTHSI.Enabled = False
                chkSET50FF.Enabled = False
                chkSET100FF.Enabled = False
                ckbSet100.Enabled = False
                ckbMai.Enabled = False
                ckbIndustry.Enabled = False
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' TickerType 1 forces the style text to "Replace" and locks the combo; TickerType 0 unlocks it
    ''' and selects index 0 or 1 from ModeDisplay. Any other TickerType or ModeDisplay value leaves
    ''' the combo as it was.
    ''' </summary>
    Private Sub SetTickerStyle() ' Set ticker style
        Try
            If oTicker.TickerType = 1 Then
                cmbStyle.Text = "Replace"
            End If
            If oTicker.TickerType = 1 Then
                cmbStyle.Enabled = False
            ElseIf oTicker.TickerType = 0 Then
                cmbStyle.Enabled = True
                If oTicker.ModeDisplay = 0 Then
                    cmbStyle.SelectedIndex = 0
                ElseIf oTicker.ModeDisplay = 1 Then
                    cmbStyle.SelectedIndex = 1
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Reads oTicker.VisibleCol, a ";"-separated list in which only the exact text "True" counts as
    ''' visible, and sets cklbColumn from positions 2 to 8. Item 0 is always checked. Positions map
    ''' to items as 2 to 6, 3 to 1, 4 to 7, 5 to 2, 6 to 3, 7 to 4 and 8 to 5, e.g.
    ''' "x;x;True;False;..." checks item 6 and unchecks item 1. A list with fewer than nine parts
    ''' raises an index error that is logged, keeping the items set before it.
    ''' </summary>
    Private Sub SetColStyle() ' Set Column style

        Try
            Dim VisColumn() As String = Nothing
            Dim Temp As String = ""
            cklbColumn.SetItemChecked(0, True)
            If oTicker.VisibleCol <> "" Then
                Temp = oTicker.VisibleCol
                VisColumn = Split(Temp, ";")
                ' The Single counter only takes whole values 2 to 8 here; with Option Strict Off
                ' it converts implicitly when used as an array index.
                For i As Single = 2 To 8
                    If VisColumn(i) = "True" Then
                        If i = 0 Then
                            cklbColumn.SetItemChecked(0, True)
                        ElseIf i = 1 Then
                            cklbColumn.SetItemChecked(0, True)
                        ElseIf i = 2 Then 'Side
                            cklbColumn.SetItemChecked(6, True)
                            ' The side column also decides whether the side and color combos and
                            ' their labels are shown, so hiding the column hides those choices
                            ' too.
                            cmbSide.Visible = True
                            lblSideStyle.Visible = True
                            lblColor.Visible = True
                            cmbColorStyle.Visible = True
                        ElseIf i = 3 Then ' ex
                            cklbColumn.SetItemChecked(1, True)
                        ElseIf i = 4 Then 'Vol
                            cklbColumn.SetItemChecked(7, True)
                        ElseIf i = 5 Then ' Value
                            cklbColumn.SetItemChecked(2, True)
                        ElseIf i = 6 Then 'Chg
                            cklbColumn.SetItemChecked(3, True)
                        ElseIf i = 7 Then '%Chg
                            cklbColumn.SetItemChecked(4, True)
                        ElseIf i = 8 Then
                            cklbColumn.SetItemChecked(5, True)
                        End If
                    Else
                        If i = 0 Then
                            cklbColumn.SetItemChecked(0, True)
                        ElseIf i = 1 Then
                            cklbColumn.SetItemChecked(0, True)
                        ElseIf i = 2 Then
                            cklbColumn.SetItemChecked(6, False)
                            cmbSide.Visible = False
                            lblColor.Visible = False
                            lblSideStyle.Visible = False
                            cmbColorStyle.Visible = False
                        ElseIf i = 3 Then 'ex
                            cklbColumn.SetItemChecked(1, False)
                        ElseIf i = 4 Then 'Vol
                            cklbColumn.SetItemChecked(7, False)
                        ElseIf i = 5 Then ' Value
                            cklbColumn.SetItemChecked(2, False)
                        ElseIf i = 6 Then 'Chg
                            cklbColumn.SetItemChecked(3, False)
                        ElseIf i = 7 Then '%Chg
                            cklbColumn.SetItemChecked(4, False)
                        ElseIf i = 8 Then
                            cklbColumn.SetItemChecked(5, False)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' Only DisplayBuySellStyle 1 selects index 1; every other value falls back to index 0.
    ''' </summary>
    Private Sub SetBuySellColorStyle() 'Set buy sell color style
        Try
            If oTicker.DisplayBuySellStyle = 1 Then
                cmbColorStyle.SelectedIndex = 1
            Else
                cmbColorStyle.SelectedIndex = 0
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Only 0 and 1 change the side combo; any other saved value keeps its current selection.
    ''' </summary>
    Private Sub SetBuySellStyle() 'Set buy sell style
        Try
            If oTicker.BuySellStyle = 1 Then
                cmbSide.SelectedIndex = 1
            ElseIf oTicker.BuySellStyle = 0 Then
                cmbSide.SelectedIndex = 0
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Sets the row spinner limits from resource strings chosen by TickerType, with fallbacks of 35
    ''' and 5 for type 0 and 30 and 3 for type 1 when a string is not numeric. Example: type 0 with
    ''' a non-numeric max resource gives strMaxRow 35 and the label "(Between 5 - 35)". bLoaded
    ''' stays False while the limits change and becomes True only after both are applied, so it is
    ''' left False if anything throws.
    ''' </summary>
    Private Sub GetDefaultRowAndColumn() 'Get default row and column
        Try
            bLoaded = False
            If oTicker.TickerType = 0 Then
                strMaxRow = My.Resources.resStrRowsColumn.TEXT_TICKER_MAX_ROW
                strMinRow = My.Resources.resStrRowsColumn.TEXT_TICKER_MIN_ROW
            ElseIf oTicker.TickerType = 1 Then
                strMaxRow = My.Resources.resStrRowsColumn.TEXT_TICKER_EXPAND_MAX_ROW
                strMinRow = My.Resources.resStrRowsColumn.TEXT_TICKER_EXPAND_MIN_ROW
            End If
            ' A TickerType other than 0 or 1 reads no resource and gets no fallback, so the
            ' strings keep whatever values they held before.
            If IsNumeric(strMaxRow) = False Then
                If oTicker.TickerType = 0 Then
                    strMaxRow = 35
                ElseIf oTicker.TickerType = 1 Then
                    strMaxRow = 30
                End If
            End If
            If IsNumeric(strMinRow) = False Then
                If oTicker.TickerType = 0 Then
                    strMinRow = 5
                ElseIf oTicker.TickerType = 1 Then
                    strMinRow = 3
                End If
            End If
            lbBetween.Text = "(Between " & strMinRow & " - " & strMaxRow & ")"
            ' Maximum is set before Minimum; NumericUpDown moves the other bound if a new one
            ' crosses it, so the final range is the one read above.
            updRow.Maximum = CDec(strMaxRow)
            updRow.Minimum = CDec(strMinRow)

            bLoaded = True
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Builds the form for one ticker. The order is required: oTicker must be stored before any Set
    ''' method reads it, the row limits must exist before updRow.Value is assigned, and the
    ''' permission checks must follow SetFilter so they override saved flags.
    ''' </summary>
    Public Sub New(ByVal wcTicker As TorneRel.Windows.Forms.Tickers.wcTickers, ByVal frmMain As frmMainModule)

        Try
            ' This call is required by the Windows Form Designer.
            InitializeComponent()
            ' Add any initialization after the InitializeComponent() call.
            Me.Width = 489
            oTicker = wcTicker
            ModuleController = frmMain
            GetDefaultRowAndColumn()
            ' The flag is raised before LoadFilterCondition runs.
            bLoadFilterCondition = True
            LoadFilterCondition()
            SetFilter()
            SetTickerStyle()
            SetColStyle()
            SetBuySellStyle()
            SetBuySellColorStyle()
            ' Only starts the delayed load; cmbSymbol is still empty when the constructor returns.
            InitializeSymbolToComboBox()
            ChkCheckBoxPermission()
            CheckTickerBigLotPermission()
            ' The industry tree is filled after SetFilter has already decided whether it is
            ' enabled.
            Call m_SET.GetStructureTreeviewForTicker(Me.TreeViewIndustry)
            ' The saved row count must lie within the limits from GetDefaultRowAndColumn;
            ' otherwise the NumericUpDown setter throws, the catch logs it, and the two color
            ' lines after it are skipped.
            updRow.Value = oTicker.Rows
            Me.FormColor = MainColor.ActiveFormColor
            Me.BorderColor = MainColor.BorderFormColor

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
