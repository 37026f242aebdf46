' Turns text typed into the symbol box into an action on the active chart. The upper-cased text
' goes through CommandList.GetCommand, and the resulting command string picks one branch of a
' large Select Case. Indicator commands build a Technical object and either queue it on
' ActiveChart.TechnicalWaiting with CacheCheckingData or create it at once with CreateIndicator.
' Style, scale and zoom commands act on the loaded chart. Period commands, minute numbers and
' symbols, including the reloads the refresh commands trigger, set ControlState to
' UserRequestSymbol and start the Worker background load.
Imports TorneRel.Libraries.TechnicalAnalysis
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.crossapp.appcode.mdlGlobal
Imports TorneRel.Libraries.MySettings
Imports TorneRel.Windows.Forms.Chart
Partial Public Class StockChart
    Inherits System.Windows.Forms.UserControl

#Region "Methods"
    ''' <summary>
    ''' Entry point for everything typed into the symbol box. The input can be a plain symbol, a
    ''' period command, a price-style or scale command, or an indicator command. Only the symbol and
    ''' period paths start Worker to load data in the background; the others act on the chart
    ''' already loaded. strBuilder and strFormular are read only by the IND_IC and IND_IEC cases,
    ''' and bIsAction only affects the numeric-24 rule below. Errors anywhere in the body are logged
    ''' by the outer Catch and never reach the caller.
    ''' </summary>
    Friend Sub LoadSymbol(ByVal strSymbol As String, Optional ByVal OverlayIndy As Boolean = False, Optional ByVal strBuilder As String = "", Optional ByVal strFormular As String = "", Optional ByVal bIsAction As Boolean = False)
        ' The outer Try covers the whole body, including the recursive LoadSymbol calls made by
        ' the two refresh commands. A recursive call logs its own failures in its own outer Catch
        ' and then returns normally. The calling level therefore carries on to the symbol-box
        ' refresh. The nested Try blocks further down work the same way: they log and continue, so
        ' an error inside them never reaches this outer handler.
        Try
            ' Retring is cleared on every call, before any early exit, so even an empty input
            ' resets it.
            Retring = False
            ' abort becomes True only in the minute-number branch of the load path, when the value
            ' is outside 1 to 500 or the chart does not hold exactly one symbol. It is read once,
            ' at the end of the load path, to choose between starting Worker and putting
            ' ControlState back to Idle. Every other path leaves it False.
            Dim abort As Boolean = False
            ' newSymbol gets the upper-cased input only after the state test passes. The command
            ' lookup, the leading-dot test, the existence check, the minute test and the new
            ' ActiveSymbol all read this copy. The 24 rule reads the trimmed strSymbol instead,
            ' which gives the same numeric result because upper-casing does not change digits.
            Dim newSymbol As String
            ' In Visual Basic a Nothing string compares equal to "", so a null argument also
            ' leaves here. That exit comes before the timing, the state test and the symbol-box
            ' refresh at the end.
            If strSymbol = "" Then Exit Sub
            ' Debug timing starts here and is written out just before Worker is started. Paths
            ' that never start Worker leave StartTicks set but write nothing.
            If Debugging = True Then
                ' StartTicks holds a start time until the load path subtracts it from a second
                ' Now().Ticks reading. From then on it holds the elapsed time of this call.
                ' Command paths that never reach the load path leave it holding the start time.
                StartTicks = Now().Ticks
                ' SumTicks is zeroed on every call made while Debugging is on. After the load path
                ' adds one elapsed value, it therefore equals StartTicks for this call. A refresh
                ' command's recursive call zeroes it again before its own load adds to it, so the
                ' outer call's timing is not included.
                SumTicks = 0
            End If
            ' FORCE_FROM_TORDANO keeps the entry 24 from being read as a minute interval further
            ' down, so it falls through to being used as a symbol name instead.
            Dim FORCE_FROM_TORDANO As Boolean = False

            ' Trim is applied only for this test. The value compared with commands and stored as
            ' the symbol is the untrimmed, upper-cased newSymbol.
            If strSymbol.Trim() <> "" Then
                ' Only an entry whose trimmed text is numeric can trigger the 24 rule. Text such
                ' as "AB24" fails IsNumeric and never reaches CDbl, so CDbl is only given text
                ' that IsNumeric has already accepted.
                If IsNumeric(strSymbol.Trim()) Then
                    ' Because of CDbl, "24", "24.0" and " 24 " all match, while "24.5" does not.
                    ' When bIsAction is True the flag stays False, and 24 is treated like any
                    ' other number.
                    If CDbl(strSymbol.Trim()) = 24 Then
                        ' bIsAction defaults to False. Any caller that passes only the symbol,
                        ' including the recursive calls from the two refresh commands, therefore
                        ' gets the 24 rule, while a caller that passes True lets 24 act as a
                        ' minute count.
                        If bIsAction = False Then
                            ' With the flag set, an entry of "24" later skips the minute branch
                            ' and becomes ActiveSymbol, so the chart loads a symbol named 24.
                            ' Numbers also skip the auto-complete existence check, so that symbol
                            ' is never tested against the list. With bIsAction True on a
                            ' single-symbol chart, the same entry would instead set 24-minute
                            ' bars.
                            FORCE_FROM_TORDANO = True
                        End If
                    End If
                End If
            End If


            ' Initial runs only while the control is still Initializing. After that, the state
            ' test below decides whether the input is handled at all.
            If ControlState = ControlStates.Initializing Then Initial()
            ' Input is handled only when the control is Idle or already loading a symbol. In any
            ' other state, such as UserChangePriceStyle, the whole body is skipped. The symbol box
            ' is still reset to the chart's current symbols at the end of the method.
            If ControlState = ControlStates.Idle OrElse ControlState = ControlStates.UserRequestSymbol Then
                ' Upper-casing here makes the command lookup, the auto-complete check and the
                ' stored ActiveSymbol case-insensitive from the user's side.
                newSymbol = UCase(strSymbol)
                If newSymbol <> "" Then
                    ' strCommand is read by two Select Case statements. The outer one picks
                    ' indicator, style, scale and system commands. The inner one, on the load
                    ' path, separates the period commands from minute numbers and symbol names, so
                    ' a period constant has to stay out of the outer list for the inner match to
                    ' be reached.
                    Dim strCommand As String = ""
                    ' An empty result from CommandList means the text is taken as a symbol or a
                    ' number rather than a command.
                    strCommand = CommandList.GetCommand(newSymbol)
                    ' A leading dot marks a command, so a dotted entry that CommandList does not
                    ' know is rejected instead of being loaded as a symbol. newSymbol is non-empty
                    ' here, so Substring(0, 1) is always in range.
                    If newSymbol.Substring(0, 1) = "." AndAlso strCommand = "" Then
                        ' No Nothing check guards ActiveStatus on this path. If it were Nothing,
                        ' the assignment would throw, the outer Catch would log it, and the box
                        ' reset and OnSpacebar below would not run.
                        ActiveStatus.Message = "Invalid command."
                        ' Me.Invoke runs SetTextSymbol on the thread that owns the control and
                        ' waits for it. The box therefore shows the current symbol again before
                        ' the method returns.
                        Me.Invoke(New SetTextSymbolHandler(AddressOf SetTextSymbol), ActiveChart.ActiveSymbol)
                        ' OnSpacebar is the last step on both rejection paths. It is called after
                        ' the status text and the symbol box have been reset, and before the early
                        ' exit.
                        Call OnSpacebar()
                        ' Leaving here skips the symbol-box refresh and the focus call at the end
                        ' of the method. The Invoke above has already restored the box.
                        ' ControlState keeps its value, Idle or UserRequestSymbol, so the next
                        ' input still passes the state test.
                        Exit Sub
                    End If

                    ' The existence check applies only when it is switched on, the current symbol
                    ' has no "=", and the auto-complete list has entries. The input must also be
                    ' neither a command nor a number. An empty auto-complete list lets any text
                    ' through, since there is nothing to compare against. Contains is an exact
                    ' test on the upper-cased input.
                    If _CheckExistSymbol = True AndAlso InStr(ActiveChart.ActiveSymbol, "=", CompareMethod.Text) = 0 AndAlso cmbSymbol.AutoCompleteCustomSource.Count > 0 AndAlso _
                    cmbSymbol.AutoCompleteCustomSource.Contains(newSymbol) = False AndAlso strCommand = "" AndAlso Not IsNumeric(newSymbol) Then
                        ' As with an unknown dotted command, nothing is loaded and ControlState is
                        ' unchanged. Apart from the box reverting, this status text is the only
                        ' sign of the rejection.
                        ActiveStatus.Message = "Invalid symbol."
                        ' Rejection rolls both ActiveSymbol and the first entry of Symbols back to
                        ' PrevSymbol. This keeps the two in step before the box is refreshed.
                        ActiveChart.ActiveSymbol = ActiveChart.PrevSymbol
                        ' Only the first entry of Symbols is rolled back. On a chart with overlaid
                        ' symbols, the later entries keep their values.
                        ActiveChart.Symbols.Item(0) = ActiveChart.PrevSymbol
                        ' Example: with PrevSymbol ABC and an input XYZ that is missing from a
                        ' non-empty auto-complete list, ActiveSymbol and Symbols(0) both become
                        ' ABC. The box then shows ABC rather than XYZ, and OnSpacebar runs before
                        ' the exit.
                        Me.Invoke(New SetTextSymbolHandler(AddressOf SetTextSymbol), ActiveChart.ActiveSymbol)
                        Call OnSpacebar()
                        Exit Sub
                    End If

                    ' technical holds the indicator the command creates. The SIM cases reuse it
                    ' for the companion indicators they add after the first one.
                    Dim technical As Technical = Nothing
                    ' Indicator cases share one shape: a permission check, the optional overlay
                    ' flag, and the data index. They then either queue the indicator on
                    ' TechnicalWaiting with CacheCheckingData or call CreateIndicator at once.
                    ' Whether a case takes the selected series as its source, and whether it then
                    ' clears ActiveSerie, is decided case by case.
                    Select Case strCommand
                        ' Select Case tests the constants in the order written and runs only the
                        ' first case that matches. A command string that matches none of them
                        ' falls through to Case Else, which holds the load path. Moving a case
                        ' therefore changes nothing unless two constants share a value.
                        Case IND_BB
                            ' A refused permission ends the whole method with Exit Sub. Nothing is
                            ' created, ControlState is unchanged, and the symbol-box refresh and
                            ' focus at the end do not run. Every indicator case starts with this
                            ' same check.
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' technical is declared as the base type Technical. Every case can
                            ' therefore set CreateOnActivePanel, SymbolSourceIndex, SourceName,
                            ' Parameters and LineSeries without a cast. Only members that
                            ' Technical lacks, such as TS_OUTPUT and TS_Backtest, need CType to
                            ' the concrete class.
                            technical = New TechnicalBB
                            ' OverlayIndy asks for the indicator on the active panel. When it is
                            ' False the property keeps whatever value the new object already has.
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            ' DataIndex picks which of the chart's symbols feeds the indicator. On
                            ' a multi-symbol chart the indicator follows the symbol currently
                            ' selected.
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ' When a series is selected, its name becomes the indicator's input,
                            ' so the band is built on that series instead of the symbol data.
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            End If
                            ' ActiveSerie is cleared once its name has been copied. The next
                            ' indicator command then does not reuse the same source without a
                            ' fresh selection.
                            ActiveChart.ActiveSerie = Nothing
                            ' The indicator is queued, not drawn here. Queuing before
                            ' CacheCheckingData is the order every queued case keeps.
                            ActiveChart.TechnicalWaiting.Add(technical)
                            ' CacheCheckingData is given the same object that was just added to
                            ' TechnicalWaiting. Technical is a class, so the queue entry and the
                            ' argument are one instance, and any change CacheCheckingData makes to
                            ' it is visible through the queue.
                            Call CacheCheckingData(technical)
                        ' RB repeats the BB steps one for one: permission, overlay flag, data
                        ' index, selected series copied and then cleared, queue, cache check. The
                        ' cases share no helper, so a change to how band cases take their source
                        ' has to be made in BB, RB, DC, ENV and KC separately.
                        Case IND_RB
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' IND_RB creates TechnicalRainbow. The command constant and the class
                            ' name differ, so a text search for one will not find the other.
                            technical = New TechnicalRainbow
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            ' DataIndex is used as an index into ActiveChart.Symbols elsewhere in
                            ' this method. Example: on a chart with Symbols A and B and DataIndex
                            ' 1, this indicator is given index 1, the position of B.
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            End If
                            ' The clear runs even when nothing was selected. ActiveSerie is
                            ' therefore Nothing after this case whatever it held before.
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_DC
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' TechnicalDC is set up exactly like BB and RB. With no series
                            ' selected, SourceName is not assigned and keeps the value the new
                            ' object was constructed with.
                            technical = New TechnicalDC
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        ' Unlike the band cases above, HL never reads ActiveSerie but still clears
                        ' it, so a selected series is dropped without being used.
                        Case IND_HL
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalHL
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ' Because ActiveSerie is now Nothing, an averaging command such as
                            ' EMAV typed next finds no selection. When ActivePanelIndex is not 0,
                            ' that command then searches the active panel for a source instead of
                            ' reusing a series.
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_ENV
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' TechnicalENV takes a selected series in the same way as the band
                            ' cases. With nothing selected, only the DataIndex symbol is set on
                            ' it.
                            technical = New TechnicalENV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_KC
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' KC is the last case in this opening run that both copies and clears
                            ' the selected series. ACCUM and ACCDL, which follow, clear it without
                            ' copying.
                            technical = New TechnicalKC
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        ' ACCUM and ACCDL, like HL, clear ActiveSerie without taking its name.
                        Case IND_ACCUM
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' ACCUM reads no input series here, yet the selection is still
                            ' dropped. A user who selects a series and then types this command
                            ' loses that selection without it being used.
                            technical = New TechnicalACCUM
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_ACCDL
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' ACCDL is the first case in the list that adds a zero line after its
                            ' indicator. The zero-line cases are spread through the list rather
                            ' than grouped, so each one has to be found by its CreateVLINEZERO
                            ' call.
                            technical = New TechnicalACCDL
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            ' CacheCheckingData has returned before the zero-line helper is
                            ' called. The queued indicator and its zero line are therefore both
                            ' set up within this one LoadSymbol call.
                            Call CacheCheckingData(technical)
                            ' CreateVLINEZERO is called after the indicator is queued, with the
                            ' same OverlayIndy flag the indicator received. Every case that adds a
                            ' zero line does it in this order.
                            CreateVLINEZERO(OverlayIndy)
                        ' From here on, many cases neither read nor clear ActiveSerie. A series
                        ' selected before such a command stays selected for the next one.
                        Case IND_AVGOHLC
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' AVGOHLC through MDP assign no SourceName. Each new object reaches
                            ' CacheCheckingData with the SourceName it was constructed with,
                            ' whatever series the user selected.
                            technical = New TechnicalAVGOHLC
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_ADLINE
                            ' ADLINE, ADLINEB, ADLINEV, ADRATIO and ADIS are five separate classes
                            ' with identical setup steps. A new indicator of this kind needs its
                            ' own constant, its own Case and the same five steps: permission
                            ' check, overlay flag, data index, queue, cache check.
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalADLINE
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            ' The data index is copied when the object is built. Nothing later in
                            ' this method changes SymbolSourceIndex, so a period command that
                            ' resets DataIndex to 0 afterwards does not alter the index this
                            ' indicator holds.
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_ADLINEB
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalADLINEB
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_ADLINEV
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalADLINEV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_ADRATIO
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalADRATIO
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_ADIS
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalADIS
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_MDP
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' MDP is set up like its neighbours, with no source series and no
                            ' helper lines. Typing the command twice adds two MDP objects to
                            ' TechnicalWaiting. Apart from the permission check, nothing here
                            ' looks for an entry already queued.
                            technical = New TechnicalMDP
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_PROC
                            ' PROC returns to the copy-then-clear handling of the band cases. A
                            ' series selected before typing PROC becomes its SourceName and is
                            ' then deselected.
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalPROC
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_STD
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' STD uses the same copy-then-clear handling as PROC. These two are
                            ' the only cases between MDP and TYP that look at ActiveSerie.
                            technical = New TechnicalSTD
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_TYP
                            ' TYP, VROC and the cases down to D_MACD take no series and leave
                            ' ActiveSerie as it is. A series selected before any of them is still
                            ' selected for the command after.
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalTYP
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_VROC
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalVROC
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_WC
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalWC
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_PREMIUM
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalPREMIUM
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_AVGHL
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' AVGHL and AVGOC are separate from AVGOHLC near the top and from
                            ' IND_AVG further down, which creates TechnicalAVGPrice. The four are
                            ' independent cases, and a change to one does not reach the others.
                            technical = New TechnicalAVGHL
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_AVGOC
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalAVGOC
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_BBW
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' TechnicalBBW takes no selected series, unlike IND_BB, which copies
                            ' ActiveSerie into SourceName and then clears it.
                            technical = New TechnicalBBW
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_D_MACD
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' D_MACD is queued. The MACD, MACDO, MACDOH, MACDH and MACDIH cases
                            ' further down are instead created at once with CreateIndicator. All
                            ' of them are followed by a zero line.
                            technical = New TechnicalDMACD
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            CreateVLINEZERO(OverlayIndy)

                        Case IND_BVS
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' BVS, T_EPS and GSCORE are plain queued cases. Their growth-percent
                            ' variants further on add a zero line, while these do not.
                            technical = New TechnicalBVS
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_T_EPS
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalT_EPS
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_GSCORE
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalGSCORE
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case "IND_FSCORE"
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalFSCORE
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_TEPS_GROWTH_PERCENT
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' TEPS_GROWTH_PERCENT and BVS_GROWTH_PERCENT are the only cases in
                            ' this stretch given a zero line. Their base forms, T_EPS and BVS, are
                            ' queued without one.
                            technical = New TechnicalTEPS_GROWTH_PERCENT
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            CreateVLINEZERO(OverlayIndy)

                        Case IND_BVS_GROWTH_PERCENT
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalBVS_GROWTH_PERCENT
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            CreateVLINEZERO(OverlayIndy)

                        Case IND_EP_PE
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' The ten EP_ cases from here to EP_PBV_SECTOR each create their own
                            ' class with identical steps and no helper lines. None reads
                            ' ActiveSerie or sets SourceName, so each takes its data from the
                            ' DataIndex symbol alone.
                            technical = New TechnicalEP_PE
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_EP_PE_BAND
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalEP_PE_BAND
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)


                            '******************* EP_PBV_BAND *********************
                        Case IND_EP_PBV_BAND
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalEP_PBV_BAND
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_EP_PE_MARKET
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalEP_PE_MARKET
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                            '******************* EP_PE_INDUS *********************
                        Case IND_EP_PE_INDUS
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalEP_PE_INDUS
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                            '******************* EP_PE_SECTOR *********************
                        Case IND_EP_PE_SECTOR
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalEP_PE_SECTOR
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                            '******************* EP_PBV *********************
                        Case IND_EP_PBV
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalEP_PBV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_EP_PBV_MARKET
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalEP_PBV_MARKET
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                            '******************* EP_PBV_INDUS *********************
                        Case IND_EP_PBV_INDUS
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalEP_PBV_INDUS
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                            '******************* EP_PBV_SECTOR *********************
                        Case IND_EP_PBV_SECTOR
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalEP_PBV_SECTOR
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_BS_VOL
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' IND_BS_VOL creates TechnicalBuySellVolume. The class name is spelled
                            ' out in words while the constant is abbreviated, so the two cannot be
                            ' matched by a plain search.
                            technical = New TechnicalBuySellVolume
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_DIO
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' DIO is queued and then given a zero line. FRACTALS, which follows,
                            ' is queued without one.
                            technical = New TechnicalDIO
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            CreateVLINEZERO(OverlayIndy)
                        Case IND_FRACTALS
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalFractals
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_FISHER
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' FISHER is queued and then given a zero line, in the same order as
                            ' ACCDL and DIO: queue, cache check, line.
                            technical = New TechnicalFISHER
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            CreateVLINEZERO(OverlayIndy)
                        Case IND_ZIGZAG
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' This case creates TechnicalZIGZAG. The separate IND_ZIGZAG_TORDANO
                            ' case further down creates TechnicalZIGZAGEFIN, a different class.
                            technical = New TechnicalZIGZAG
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_AO
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' AO and THEZONE are queued without a line. AC and GO, which come
                            ' after them, each add a zero line.
                            technical = New TechnicalAO
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_THEZONE
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalTheZone
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_AC
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalAC
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            CreateVLINEZERO(OverlayIndy)
                        Case IND_GO
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalGO
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            CreateVLINEZERO(OverlayIndy)
                        Case IND_SQUEEZE
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalSqueeze
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_URP_I
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' URP_I, URP_B, URP_C and URP_F create the UnRealizedProfit classes
                            ' and each add a zero line. The matching RP_I, RP_B, RP_C and RP_F
                            ' cases further down create RealizedProfit classes and add none.
                            technical = New TechnicalUnRealizedProfitInstitutuions
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            CreateVLINEZERO(OverlayIndy)
                        Case IND_URP_B
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalUnRealizedProfitProp
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            CreateVLINEZERO(OverlayIndy)
                        Case IND_URP_C
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalUnRealizedProfitInvestors
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            CreateVLINEZERO(OverlayIndy)
                        Case IND_URP_F
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalUnRealizedProfitForeign
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            CreateVLINEZERO(OverlayIndy)
                        Case IND_RP_TXIUF
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' The three RP_TXIU cases add no zero line. The three URP_TXIU cases
                            ' right after them each add one.
                            technical = New TechnicalRealizedProfitTXIUF
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_RP_TXIUC
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalRealizedProfitTXIUC
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_RP_TXIUI
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalRealizedProfitTXIUI
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_URP_TXIUC
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalUnRealizedTXIUC
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            CreateVLINEZERO(OverlayIndy)
                        Case IND_URP_TXIUF
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalUnRealizedTXIUF
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            CreateVLINEZERO(OverlayIndy)
                        Case IND_URP_TXIUI
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalUnRealizedTXIUI
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            CreateVLINEZERO(OverlayIndy)


                        Case IND_COSTAVG_TXIUC
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' The three COSTAVG_TXIU cases are plain queued cases. They are
                            ' separate from the CostAVGForeign, CostAVGLocalInstitutions,
                            ' CostAVGLocalInvestors and CostAVGProprietary cases further down.
                            technical = New TechnicalCostAVGTXIUC
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_COSTAVG_TXIUI
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalCostAVGTXIUI
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_COSTAVG_TXIUF
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalCostAVGTXIUF
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_RP_I
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalRealizedProfitInstitutions
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_RP_B
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalRealizedProfitProp
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_RP_C
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalRealizedProfitInvestors
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_RP_F
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalRealizedProfitForeign
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_ALG
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalALG
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_ZIGZAG_TORDANO
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' The ZIGZAG_TORDANO constant creates TechnicalZIGZAGEFIN. The
                            ' constant and the class are named differently, so the class cannot be
                            ' found from the constant by name alone.
                            technical = New TechnicalZIGZAGEFIN
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_QSTICK_EMA
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' QSTICK_EMA and QSTICK_SMA are separated by PPO and PVO. All four are
                            ' queued and then given a zero line.
                            technical = New TechnicalQSTICK_EMA
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            CreateVLINEZERO(OverlayIndy)
                        Case IND_PPO
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalPPO
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            CreateVLINEZERO(OverlayIndy)
                        Case IND_PVO
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalPVO
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            CreateVLINEZERO(OverlayIndy)
                        Case IND_QSTICK_SMA
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalQSTICK_SMA
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            CreateVLINEZERO(OverlayIndy)

                        Case IND_PB
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' PB is queued without helpers. PBO, right after it, adds level lines
                            ' through CreateOBLOSLSTO.
                            technical = New TechnicalPB
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_PBO
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalPBO
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            ' PBO reuses CreateOBLOSLSTO, the same level-line helper the
                            ' stochastic cases call, after the indicator is queued.
                            CreateOBLOSLSTO(OverlayIndy)

                        Case IND_BB_PERCENT_B
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' IND_BB_PERCENT_B creates TechnicalBBPB, not a TechnicalBB. It
                            ' therefore has none of BB's ActiveSerie handling and takes no
                            ' selected series.
                            technical = New TechnicalBBPB
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            ' BBPB has its own level-line helper, called after queuing with the
                            ' same overlay flag.
                            CreateOBLOSLBBPB(OverlayIndy)


                        Case IND_PIVOT
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalPIVOT
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_AROON
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalAROON
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            ' AROON also has its own helper; AROONO below gets a zero line
                            ' instead.
                            CreateOBLOSLAROON(OverlayIndy)

                        Case IND_BEAR_P
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' BEAR_P and BULL_P are queued and each get a zero line, in the same
                            ' order as the other zero-line cases.
                            technical = New TechnicalBEARP
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            CreateVLINEZERO(OverlayIndy)
                        Case IND_BULL_P
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalBULLP
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            CreateVLINEZERO(OverlayIndy)
                        Case IND_AROONO
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalAROONO
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            CreateVLINEZERO(OverlayIndy)
                        Case IND_ICHIMOKU_KINKO_HYO
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' IND_ICHIMOKU_KINKO_HYO creates TechnicalICHIMOKU. It is queued like
                            ' the plain cases, with no helper line and no series handling.
                            technical = New TechnicalICHIMOKU
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                            '********************************* SEQUENTIAL *********************************
                        Case IND_TD
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalTD
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                            '********************************* MAVO ***************************************
                        Case IND_MAVO
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' MAVO is queued and given a zero line. It takes no selected series,
                            ' even though EMAV and the other averages further down do.
                            technical = New TechnicalMAVO
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            CreateVLINEZERO(OverlayIndy)

                        Case IND_SUM_OPENINT
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' SUM_OPENINT is separate from OPENINT further down; each creates its
                            ' own class, and neither reads ActiveSerie.
                            technical = New TechnicalSumOpenInt
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_HHV
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' HHV, HML and LLV are set up identically. Each is an independent
                            ' case, so adding a series source to one does not affect the others.
                            technical = New TechnicalHHV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_HML
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalHML
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_LLV
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalLLV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_PFLUCT
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalPFLUCT
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            ' SymbolSourceIndex is not assigned for PFLUCT, so it does not take
                            ' DataIndex the way the neighbouring cases do.
                            ActiveChart.TechnicalWaiting.Add(technical)
                            ' Example: with DataIndex 1 on a two-symbol chart, PFLUCT is still
                            ' queued with the SymbolSourceIndex it was constructed with, not 1.
                            Call CacheCheckingData(technical)

                        Case IND_HHP
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalHHP
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_HLP
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalHLP
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_AVG
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' IND_AVG creates TechnicalAVGPrice. That class is separate from those
                            ' created by the AVGOHLC, AVGHL and AVGOC cases earlier in the list.
                            technical = New TechnicalAVGPrice
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_VOL
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' IND_VOL creates TechnicalVolume and is a plain queued case. VOLO,
                            ' further down, creates a different class.
                            technical = New TechnicalVolume
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_NVDR
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' The eight NVDR cases from here to NVDR_AVGPRICE each create their
                            ' own class with the same steps and no helper lines. The last four map
                            ' to class names spelled out in words, such as
                            ' TechnicalPerNVDRTradeValue for IND_PNVDR_TRADE_VAL.
                            technical = New TechnicalNVDR
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_NVDR_VAL
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalNVDR_VAL
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_PNVDR_VOL
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalPNVDR_VOL
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_PNVDR_VAL
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalPNVDR_VAL
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_NVDR_TRADE_VAL
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalNVDRTradeValue
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_PNVDR_TRADE_VAL
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalPerNVDRTradeValue
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_PNVDR_TRADE_VOL
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalPerNVDRTradeVolume
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_NVDR_AVGPRICE
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalNVDRAvgPrice
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_VAL
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalValue
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_BASIS
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' BASIS and PBASIS are independent queued cases. OPENINT, just after
                            ' them, is separate from SUM_OPENINT earlier in the list.
                            technical = New TechnicalBasis
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_PBASIS
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalPBasis
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_OPENINT
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalOpenInt
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_SETTLE
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalSettle
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_PE
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' IND_PE creates TechnicalPE. This case is separate from IND_EP_PE in
                            ' the EP_ group above, which creates TechnicalEP_PE.
                            technical = New TechnicalPE
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_ALPHA
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' ALPHA and BETA are queued with the usual steps, each against the
                            ' symbol index held in DataIndex when the command is typed.
                            technical = New TechnicalALPHA
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_BETA
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalBETA
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_DCT
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' DCT and the cases after it down to VAR are plain queued cases, with
                            ' no series handling and no helper lines.
                            technical = New TechnicalDCT
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_DD
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalDD
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_ER
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalER
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_INFOR
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalINFOR
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_KTS
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalKTS
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_MXD
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalMXD
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_OMG
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalOMG
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_PI
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalPI
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_PR
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalPR
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)


                        Case IND_RSQ
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalRSQ
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_SHR
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalSHR
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_SKN
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalSKN
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_STR
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalSTR
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_SD
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalSD
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_UCAP
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalUCAP
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_VAR
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalVAR
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_NBSV
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' IND_NBSV creates TechnicalDiffBuySell and, unlike IND_BS_VOL with
                            ' TechnicalBuySellVolume, is followed by a zero line.
                            technical = New TechnicalDiffBuySell
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            CreateVLINEZERO(OverlayIndy)
                        Case IND_DIVIDEND
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalDividend
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_CostAVGForeign
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' These four CostAVG cases differ from the COSTAVG_TXIU cases above
                            ' only in the class created. None of them reads ActiveSerie.
                            technical = New TechnicalCostAVGForeign
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_CostAVGLocalInstitutions
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalCostAVGLocalInstitutions
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_CostAVGLocalInvestors
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' IND_CostAVGLocalInvestors creates TechnicalCostAVGInvestor. The
                            ' constant and the class name do not match word for word.
                            technical = New TechnicalCostAVGInvestor
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_CostAVGProprietary
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalCostAVGProprietary
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_CVI
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalCVI
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_CVL
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalCVL
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_IC
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalIC
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ' The cast reaches TS_OUTPUT through the TechnicalIC type. It always
                            ' succeeds, since technical was just created as one.
                            CType(technical, TechnicalIC).TS_OUTPUT = TS_OUTPUT
                            ' strBuilder and strFormular reach an indicator only in this case and
                            ' IND_IEC; every other command ignores them.
                            technical.strBIName = strBuilder
                            ' With the defaults, both strBIName and strBIFormular are set to empty
                            ' strings. The values are copied as given, without the trimming or
                            ' upper-casing applied to newSymbol.
                            technical.strBIFormular = strFormular
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_IEC
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalEC
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ' The same pattern applies to TechnicalEC and TS_Backtest, even though
                            ' the command constant is IND_IEC.
                            CType(technical, TechnicalEC).TS_Backtest = TS_Backtest
                            technical.strBIName = strBuilder
                            ' IND_IEC copies strBuilder and strFormular exactly as IND_IC does.
                            ' Only the concrete class and the cast member differ between the two.
                            technical.strBIFormular = strFormular
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_PBV
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalPBV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_ADV
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalADV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_DEC
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalDEC
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_ACCS
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' IND_ACCS is a separate case from IND_ACC further down, which copies
                            ' and clears the selected series; ACCS takes none.
                            technical = New TechnicalACCS
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_CCI
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalCCI
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            ' CCI gets its own level-line helper after it is queued.
                            CreateOBLOSLCCI(OverlayIndy)
                        Case IND_CMF
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalCMF
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_CRS
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalCRS
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_MASS
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalMASS
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_MOF
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalMOF
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_NEGV
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalNEGV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ' NEGV, OBV and PRO take the selected series as their source but leave
                            ' ActiveSerie set. The same series is still selected after the
                            ' command.
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            End If
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_OBV
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalOBV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            End If
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_PERF
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' PERF copies and then clears the selected series. NEGV and OBV, just
                            ' before it, copy it but keep it selected.
                            technical = New TechnicalPERF
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_POST
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' POST and PVT take no series and leave ActiveSerie untouched.
                            technical = New TechnicalPOST
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_PVT
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalPVT
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_RSI
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' RSI copies ActiveSerie before clearing it, like the band cases, but
                            ' is then created at once rather than queued.
                            technical = New TechnicalRSI
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ' RSI is created at once with CreateIndicator instead of going through
                            ' TechnicalWaiting and CacheCheckingData. ActiveSerie is cleared
                            ' first, but SourceName was already copied above, so the source is
                            ' kept.
                            CreateIndicator(technical, Nothing)
                            ' The RSI level lines are added after the indicator exists, with the
                            ' same overlay flag. ULO and the SIM RSI cases reuse this helper.
                            CreateOBLOSLRSI(OverlayIndy)
                        Case IND_STOM
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' STOM, SWG and TV are plain queued cases. STOM is separate from STO,
                            ' SSTO, FSTO and MSTO, which are all created at once.
                            technical = New TechnicalSTOM
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_SWG
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalSWG
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_TV
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalTV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_FORC
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' FORC, ITCP, SLOP and SQAR all copy and then clear the selected
                            ' series. None of them falls back to a panel search the way the
                            ' averaging cases below do.
                            technical = New TechnicalFORC
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_ITCP
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalITCP
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_SLOP
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalSLOP
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_SQAR
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalSQAR
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_EMAV
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' EMAV and the averaging cases after it add a fallback. With no
                            ' selection, a series already on the active panel can become the
                            ' source.
                            technical = New TechnicalEMAV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            ElseIf ActiveChart.ActivePanelIndex <> 0 Then
                                ' Example: with nothing selected and ActivePanelIndex 2, the loop
                                ' looks for the first indicator whose first series is on panel 2
                                ' and uses that series' name as SourceName. With ActivePanelIndex
                                ' 0 this block is skipped and SourceName stays unset.
                                Try
                                    ' The loop stops at the first match, so when several
                                    ' indicators sit on the active panel, the one with the lowest
                                    ' index in Indicators is used.
                                    For i As Integer = 0 To ActiveChart.Indicators.Count - 1
                                        ' Each indicator is judged only by Series(0). One whose
                                        ' first series lies on another panel is skipped, even if a
                                        ' later series lies on the active panel. An indicator with
                                        ' no series makes Series(0) throw, and the Catch below
                                        ' logs it.
                                        If ActiveChart.Indicators(i).Series(0).Panel.Index = ActiveChart.ActivePanelIndex Then
                                            ' The match is stored in ActiveSerie itself, so the
                                            ' single Name read after the loop serves both the
                                            ' found and the not-found outcome.
                                            ActiveChart.ActiveSerie = ActiveChart.Indicators(i).Series(0)
                                            Exit For
                                        End If
                                    Next
                                    ' If no indicator sits on the active panel, ActiveSerie is
                                    ' still Nothing here and reading Name throws. The Catch logs
                                    ' it, and the indicator is still queued below without a
                                    ' SourceName.
                                    technical.SourceName = ActiveChart.ActiveSerie.Name
                                Catch ex As Exception
                                    ' The log entry joins the declaring type, the method
                                    ' signature, the exception message and GetErrorLineNumber.
                                    ' Every Catch in this method builds it the same way.
                                    AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                                End Try
                            End If
                            ' Clearing here also drops the series picked by the panel search
                            ' above, so that series does not stay selected.
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_BMAV
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' BMAV repeats the EMAV source logic exactly. The averaging cases
                            ' share no helper, so any change to that logic has to be copied into
                            ' each of them.
                            technical = New TechnicalBMAV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            ElseIf ActiveChart.ActivePanelIndex <> 0 Then
                                Try
                                    For i As Integer = 0 To ActiveChart.Indicators.Count - 1
                                        If ActiveChart.Indicators(i).Series(0).Panel.Index = ActiveChart.ActivePanelIndex Then
                                            ActiveChart.ActiveSerie = ActiveChart.Indicators(i).Series(0)
                                            Exit For
                                        End If
                                    Next
                                    technical.SourceName = ActiveChart.ActiveSerie.Name
                                Catch ex As Exception
                                    AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                                End Try
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_HMAV
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' HMAV uses the same search. When several panels hold indicators,
                            ' ActivePanelIndex alone decides which panel is searched.
                            technical = New TechnicalHMAV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            ElseIf ActiveChart.ActivePanelIndex <> 0 Then
                                Try
                                    For i As Integer = 0 To ActiveChart.Indicators.Count - 1
                                        If ActiveChart.Indicators(i).Series(0).Panel.Index = ActiveChart.ActivePanelIndex Then
                                            ActiveChart.ActiveSerie = ActiveChart.Indicators(i).Series(0)
                                            Exit For
                                        End If
                                    Next
                                    technical.SourceName = ActiveChart.ActiveSerie.Name
                                Catch ex As Exception
                                    AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                                End Try
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_MMAV
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalMMAV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            ElseIf ActiveChart.ActivePanelIndex <> 0 Then
                                Try
                                    For i As Integer = 0 To ActiveChart.Indicators.Count - 1
                                        If ActiveChart.Indicators(i).Series(0).Panel.Index = ActiveChart.ActivePanelIndex Then
                                            ActiveChart.ActiveSerie = ActiveChart.Indicators(i).Series(0)
                                            Exit For
                                        End If
                                    Next
                                    technical.SourceName = ActiveChart.ActiveSerie.Name
                                Catch ex As Exception
                                    AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                                End Try
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_SMAV
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' This is the standalone SMAV case. The SIM cases create TechnicalSMAV
                            ' objects directly and skip this source search.
                            technical = New TechnicalSMAV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            ElseIf ActiveChart.ActivePanelIndex <> 0 Then
                                Try
                                    For i As Integer = 0 To ActiveChart.Indicators.Count - 1
                                        If ActiveChart.Indicators(i).Series(0).Panel.Index = ActiveChart.ActivePanelIndex Then
                                            ActiveChart.ActiveSerie = ActiveChart.Indicators(i).Series(0)
                                            Exit For
                                        End If
                                    Next
                                    technical.SourceName = ActiveChart.ActiveSerie.Name
                                Catch ex As Exception
                                    AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                                End Try
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_SMAV_SMOOTH
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' IND_SMAV_SMOOTH creates TechnicalSMAVSMOOTH, a class separate from
                            ' both SMAV and SMOOTH.
                            technical = New TechnicalSMAVSMOOTH
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            ElseIf ActiveChart.ActivePanelIndex <> 0 Then
                                Try
                                    For i As Integer = 0 To ActiveChart.Indicators.Count - 1
                                        If ActiveChart.Indicators(i).Series(0).Panel.Index = ActiveChart.ActivePanelIndex Then
                                            ActiveChart.ActiveSerie = ActiveChart.Indicators(i).Series(0)
                                            Exit For
                                        End If
                                    Next
                                    technical.SourceName = ActiveChart.ActiveSerie.Name
                                Catch ex As Exception
                                    AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                                End Try
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_SMOOTH
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalSMOOTH
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            ElseIf ActiveChart.ActivePanelIndex <> 0 Then
                                Try
                                    For i As Integer = 0 To ActiveChart.Indicators.Count - 1
                                        If ActiveChart.Indicators(i).Series(0).Panel.Index = ActiveChart.ActivePanelIndex Then
                                            ActiveChart.ActiveSerie = ActiveChart.Indicators(i).Series(0)
                                            Exit For
                                        End If
                                    Next
                                    technical.SourceName = ActiveChart.ActiveSerie.Name
                                Catch ex As Exception
                                    AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                                End Try
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_TAMAV
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalTAMAV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            ElseIf ActiveChart.ActivePanelIndex <> 0 Then
                                Try
                                    For i As Integer = 0 To ActiveChart.Indicators.Count - 1
                                        If ActiveChart.Indicators(i).Series(0).Panel.Index = ActiveChart.ActivePanelIndex Then
                                            ActiveChart.ActiveSerie = ActiveChart.Indicators(i).Series(0)
                                            Exit For
                                        End If
                                    Next
                                    technical.SourceName = ActiveChart.ActiveSerie.Name
                                Catch ex As Exception
                                    AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                                End Try
                            End If
                            ' TAMAV does not clear ActiveSerie after using it, even when the
                            ' series came from the panel search. That series remains selected
                            ' afterwards.
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_TSMAV
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' TSMAV clears ActiveSerie after the search, as EMAV does, so a series
                            ' found on the panel is not left selected.
                            technical = New TechnicalTSMAV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            ElseIf ActiveChart.ActivePanelIndex <> 0 Then
                                Try
                                    For i As Integer = 0 To ActiveChart.Indicators.Count - 1
                                        If ActiveChart.Indicators(i).Series(0).Panel.Index = ActiveChart.ActivePanelIndex Then
                                            ActiveChart.ActiveSerie = ActiveChart.Indicators(i).Series(0)
                                            Exit For
                                        End If
                                    Next
                                    technical.SourceName = ActiveChart.ActiveSerie.Name
                                Catch ex As Exception
                                    AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                                End Try
                            End If

                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_VIDYA
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalVIDYA
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            ElseIf ActiveChart.ActivePanelIndex <> 0 Then
                                Try
                                    For i As Integer = 0 To ActiveChart.Indicators.Count - 1
                                        If ActiveChart.Indicators(i).Series(0).Panel.Index = ActiveChart.ActivePanelIndex Then
                                            ActiveChart.ActiveSerie = ActiveChart.Indicators(i).Series(0)
                                            Exit For
                                        End If
                                    Next
                                    technical.SourceName = ActiveChart.ActiveSerie.Name
                                Catch ex As Exception
                                    AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                                End Try
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_VMAV
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalVMAV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            ElseIf ActiveChart.ActivePanelIndex <> 0 Then
                                Try
                                    For i As Integer = 0 To ActiveChart.Indicators.Count - 1
                                        If ActiveChart.Indicators(i).Series(0).Panel.Index = ActiveChart.ActivePanelIndex Then
                                            ActiveChart.ActiveSerie = ActiveChart.Indicators(i).Series(0)
                                            Exit For
                                        End If
                                    Next
                                    technical.SourceName = ActiveChart.ActiveSerie.Name
                                Catch ex As Exception
                                    AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                                End Try
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_WWS
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalWWS
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            ElseIf ActiveChart.ActivePanelIndex <> 0 Then
                                Try
                                    For i As Integer = 0 To ActiveChart.Indicators.Count - 1
                                        If ActiveChart.Indicators(i).Series(0).Panel.Index = ActiveChart.ActivePanelIndex Then
                                            ActiveChart.ActiveSerie = ActiveChart.Indicators(i).Series(0)
                                            Exit For
                                        End If
                                    Next
                                    technical.SourceName = ActiveChart.ActiveSerie.Name
                                Catch ex As Exception
                                    AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                                End Try
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_WMAV
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' The standalone WMAV does the source search. The WMAV companions in
                            ' SIM_WSMAV and SIM_WEMAV do not.
                            technical = New TechnicalWMAV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            ElseIf ActiveChart.ActivePanelIndex <> 0 Then
                                Try
                                    For i As Integer = 0 To ActiveChart.Indicators.Count - 1
                                        If ActiveChart.Indicators(i).Series(0).Panel.Index = ActiveChart.ActivePanelIndex Then
                                            ActiveChart.ActiveSerie = ActiveChart.Indicators(i).Series(0)
                                            Exit For
                                        End If
                                    Next
                                    technical.SourceName = ActiveChart.ActiveSerie.Name
                                Catch ex As Exception
                                    AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                                End Try
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_ACC
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' ACC copies and clears the selected series but has no panel-search
                            ' fallback.
                            technical = New TechnicalACC
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_ADX
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' ADX here is the standalone, queued case. SIM_ADX creates a
                            ' TechnicalADX at once instead.
                            technical = New TechnicalADX
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_ATR
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalATR
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_CMO
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalCMO
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            ' CMO both clears the selected series and adds its own level lines
                            ' after queuing.
                            CreateOBLOSLCMO(OverlayIndy)
                        Case IND_CVO
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalCVO
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_DPO
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalDPO
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            ' DPO, CPC and UL set no SymbolSourceIndex; only the selected series,
                            ' if any, is copied.
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_CPC
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' CPC is the only one of DPO, CPC and UL that adds a zero line.
                            technical = New TechnicalCPC
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            CreateVLINEZERO(OverlayIndy)
                        Case IND_UL
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalUL
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_DIN
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' DIN and DIP are plain queued cases. II, which follows, adds a zero
                            ' line.
                            technical = New TechnicalDIN
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_DIP
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalDIP
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_II
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalII
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            CreateVLINEZERO(OverlayIndy)
                        Case IND_DX
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalDX
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_EOM
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalEOM
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_FSTO
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalFSTO
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ' FSTO is created at once, like RSI, and takes its level lines from
                            ' the stochastic helper.
                            CreateIndicator(technical, Nothing)
                            CreateOBLOSLSTO(OverlayIndy)
                        Case IND_MACD
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalMACD
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ' The MACD variants are all created at once with CreateIndicator and
                            ' then given a zero line.
                            CreateIndicator(technical, Nothing)
                            CreateVLINEZERO(OverlayIndy)
                        Case IND_MACDO
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalMACDO
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            CreateIndicator(technical, Nothing)
                            CreateVLINEZERO(OverlayIndy)
                        Case IND_MACDOH
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' IND_MACDOH creates the same TechnicalMACDO type as IND_MACDO, and
                            ' IND_MACDH the same TechnicalMACD type as IND_MACD. Each pair differs
                            ' only in the command constant matched.
                            technical = New TechnicalMACDO
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            CreateIndicator(technical, Nothing)
                            CreateVLINEZERO(OverlayIndy)
                        Case IND_MACDH
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalMACD
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            CreateIndicator(technical, Nothing)
                            CreateVLINEZERO(OverlayIndy)
                        Case IND_MACDIH
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' TechnicalMACDIH is a class of its own, unlike MACDOH and MACDH,
                            ' which reuse MACDO and MACD.
                            technical = New TechnicalMACDIH
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            CreateIndicator(technical, Nothing)
                            CreateVLINEZERO(OverlayIndy)
                        Case IND_MOM
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' MOM copies and clears the selected series and is queued, unlike the
                            ' MACD cases just before it, which are created at once.
                            technical = New TechnicalMOM
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_MSTO
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' MSTO, SSTO and STO are created at once and then given the stochastic
                            ' level lines, the same pattern as FSTO.
                            technical = New TechnicalMSTO
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            CreateIndicator(technical, Nothing)
                            CreateOBLOSLSTO(OverlayIndy)
                        Case IND_PRAB
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' PRAB on its own is queued. SIM_PRAB creates its PRAB companion at
                            ' once.
                            technical = New TechnicalPRAB
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_PRO
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalPRO
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            End If
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_SSTO
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalSSTO
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            CreateIndicator(technical, Nothing)
                            CreateOBLOSLSTO(OverlayIndy)
                        Case IND_STO
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalSTO
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            CreateIndicator(technical, Nothing)
                            CreateOBLOSLSTO(OverlayIndy)
                        Case IND_TRIX
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' TRIX copies and clears the selected series in the same way as MOM.
                            technical = New TechnicalTRIX
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            End If
                            ActiveChart.ActiveSerie = Nothing
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_TR
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalTR
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_ULO
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalULO
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            ' ULO is queued but takes its level lines from CreateOBLOSLRSI, the
                            ' same helper as RSI.
                            CreateOBLOSLRSI(OverlayIndy)
                        Case IND_VAD
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalVAD
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_VHF
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalVHF
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            End If
                            ' VHF queues first and clears ActiveSerie last. The name was already
                            ' copied, so this order does not change the source.
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            ActiveChart.ActiveSerie = Nothing
                        Case IND_VOLO
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalVOLO
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_WILLR
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' WILLR on its own is queued. SIM_WILLR creates its WILLR companion at
                            ' once.
                            technical = New TechnicalWILLR
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_WLAD
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalWLAD
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_SIM_ADX
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' A refused permission exits before either object is built, so a
                            ' refusal leaves neither the SIM indicator nor its companion behind.
                            technical = New TechnicalSIMADX
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            ' SIM commands add two or more indicators from one command, after a
                            ' single permission check. The SIM indicator is queued first. The
                            ' reused technical variable then holds a plain ADX that is created
                            ' immediately, with no parameters set here.
                            technical = New TechnicalADX
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            ' The companion takes the same DataIndex and overlay flag as the SIM
                            ' object, so both are tied to the same symbol index.
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            CreateIndicator(technical, Nothing)
                        Case IND_SIM_MACD
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' SIM_MACD queues the SIM object and then adds a MACD followed by its
                            ' zero line, matching what IND_MACD does on its own.
                            technical = New TechnicalSIMMACD
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            technical = New TechnicalMACD
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            CreateIndicator(technical, Nothing)
                            CreateVLINEZERO(OverlayIndy)

                        Case IND_SIM_RSI
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalSIMRSI
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ' SIM_RSI differs from the other SIM cases: the SIM indicator itself
                            ' goes straight to CreateIndicator instead of being queued.
                            CreateIndicator(technical, Nothing)
                            ' The companion RSI gets no SourceName and leaves ActiveSerie alone.
                            ' IND_RSI, by contrast, copies the selected series and then clears it.
                            technical = New TechnicalRSI
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            CreateIndicator(technical, Nothing)
                            ' The level lines are added after both RSI objects have been created.
                            CreateOBLOSLRSI(OverlayIndy)

                        Case IND_SIM_PRAB
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalSIMPRAB
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            technical = New TechnicalPRAB
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ' Only the PRAB companion is created here. SIM_PRAB adds no level or
                            ' zero lines.
                            CreateIndicator(technical, Nothing)

                        Case IND_SIM_WILLR
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalSIMWILLR
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            technical = New TechnicalWILLR
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ' Like SIM_PRAB, SIM_WILLR ends with the companion and adds no helper
                            ' lines.
                            CreateIndicator(technical, Nothing)

                        Case IND_SIM_FSTO
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalSIMFSTO
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            technical = New TechnicalFSTO
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            CreateIndicator(technical, Nothing)
                            ' The stochastic lines follow the FSTO companion, as they do in
                            ' IND_FSTO.
                            CreateOBLOSLSTO(OverlayIndy)
                        Case IND_SIM_SSTO
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalSIMSSTO
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            technical = New TechnicalSSTO
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            CreateIndicator(technical, Nothing)
                            ' SIM_SSTO mirrors SIM_FSTO with the SSTO classes, ending with the
                            ' same stochastic level lines.
                            CreateOBLOSLSTO(OverlayIndy)
                        Case IND_SIM_SMAV
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalSIMSMAV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            ' The periods are read back from the queued SIM object and copied into
                            ' the two companion SMAV lines. CInt rounds half to even, so a stored
                            ' 2.5 becomes 2 and 3.5 becomes 4. SIM parameters 5 and 20 give one
                            ' SMAV of period 5 and one of period 20.
                            Dim iPar1 As Integer = CInt(technical.Parameters(0).Value)
                            Dim iPar2 As Integer = CInt(technical.Parameters(1).Value)
                            technical = New TechnicalSMAV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            ' Parameters(0) is set before CreateIndicator, so the line is created
                            ' with the SIM object's first period rather than TechnicalSMAV's
                            ' starting value.
                            technical.Parameters(0).Value = CSng(iPar1)
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            CreateIndicator(technical, Nothing)
                            technical = New TechnicalSMAV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.Parameters(0).Value = CSng(iPar2)
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ' The second SMAV differs from the first only in its period. Neither
                            ' receives a SourceName, so both carry only the DataIndex symbol.
                            CreateIndicator(technical, Nothing)

                        Case IND_SIM_RSISMAV
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalSIMRSISMAV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ' Here the SIM indicator is created at once, and its Parameters are
                            ' read only after CreateIndicator returns.
                            CreateIndicator(technical, Nothing)
                            ' Example: if the SIM object holds 14 and 9 after creation, the RSI
                            ' gets period 14 and the SMAV built on that RSI gets period 9.
                            Dim iPar1 As Integer = CInt(technical.Parameters(0).Value)
                            Dim iPar2 As Integer = CInt(technical.Parameters(1).Value)
                            technical = New TechnicalRSI
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.Parameters(0).Value = CSng(iPar1)
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            CreateIndicator(technical, Nothing)
                            ' The SMAV that follows is built on the first series of the last entry
                            ' in Indicators, read straight after the RSI was created.
                            ActiveChart.ActiveSerie = ActiveChart.Indicators(ActiveChart.Indicators.Count - 1).Series(0)
                            technical = New TechnicalSMAV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.Parameters(0).Value = CSng(iPar2)
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ' ActiveSerie was set from Series(0) on the line before, so this test
                            ' fails only when that entry is Nothing.
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            End If
                            ' ActivePanelIndex is forced to 1 before the SMAV is created, and it
                            ' is left at 1 after this command.
                            ActiveChart.ActivePanelIndex = 1
                            ' ActiveSerie is not cleared in this case. The RSI series stays
                            ' selected, so a later band or average command picks it up as its
                            ' source.
                            CreateIndicator(technical, Nothing)
                            ' The RSI level lines are added last, after the SMAV, using the same
                            ' helper as IND_RSI.
                            CreateOBLOSLRSI(OverlayIndy)
                        Case IND_SIM_EMAV
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalSIMEMAV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            ' Example: stored values 10.0 and 30.0 give iPar1 10 and iPar2 30,
                            ' which become the periods of the two EMAV lines.
                            Dim iPar1 As Integer = CInt(technical.Parameters(0).Value)
                            Dim iPar2 As Integer = CInt(technical.Parameters(1).Value)
                            ' The companion EMAV does no panel search and ignores any selected
                            ' series, unlike IND_EMAV.
                            technical = New TechnicalEMAV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            technical.Parameters(0).Value = CSng(iPar1)
                            CreateIndicator(technical, Nothing)
                            technical = New TechnicalEMAV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ' Both EMAV lines here use the symbol data, not a selected series. The
                            ' first takes iPar1 and the second iPar2.
                            technical.Parameters(0).Value = CSng(iPar2)
                            CreateIndicator(technical, Nothing)
                        Case IND_SIM_ESMAV
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalSIMESMAV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            Dim iPar1 As Integer = CInt(technical.Parameters(0).Value)
                            Dim iPar2 As Integer = CInt(technical.Parameters(1).Value)
                            technical = New TechnicalEMAV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ' Example: SIM values 12 and 26 give an EMAV of period 12, followed by
                            ' an SMAV of period 26.
                            technical.Parameters(0).Value = CSng(iPar1)
                            CreateIndicator(technical, Nothing)
                            technical = New TechnicalSMAV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            technical.Parameters(0).Value = CSng(iPar2)
                            CreateIndicator(technical, Nothing)
                        Case IND_SIM_WSMAV
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalSIMWSMAV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            Dim iPar1 As Integer = CInt(technical.Parameters(0).Value)
                            Dim iPar2 As Integer = CInt(technical.Parameters(1).Value)
                            technical = New TechnicalWMAV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ' In the WSMAV and WEMAV cases the weighted average takes the second
                            ' SIM parameter and the other average takes the first. This is the
                            ' reverse of the ESMAV case above.
                            technical.Parameters(0).Value = CSng(iPar2)
                            CreateIndicator(technical, Nothing)
                            ' This SMAV is created without the OverlayIndy flag, unlike the other
                            ' companion indicators.
                            technical = New TechnicalSMAV
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            technical.Parameters(0).Value = CSng(iPar1)
                            ' Example: SIM values 5 and 20 give a WMAV of period 20, followed by
                            ' an SMAV of period 5.
                            CreateIndicator(technical, Nothing)
                        Case IND_SIM_WEMAV
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalSIMWEMAV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            Dim iPar1 As Integer = CInt(technical.Parameters(0).Value)
                            Dim iPar2 As Integer = CInt(technical.Parameters(1).Value)
                            technical = New TechnicalWMAV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            technical.Parameters(0).Value = CSng(iPar2)
                            CreateIndicator(technical, Nothing)
                            technical = New TechnicalEMAV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            technical.Parameters(0).Value = CSng(iPar1)
                            ' Example: SIM values 5 and 20 give a WMAV of period 20, followed by
                            ' an EMAV of period 5, both with OverlayIndy applied.
                            CreateIndicator(technical, Nothing)

                        Case IND_OBL
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' OBL and OSL are standalone queued cases. They are separate from the
                            ' CreateOBLOSL helpers that other cases call after their indicators.
                            technical = New TechnicalOBL
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_OSL
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalOSL
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_PREV
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalPREV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_PCHG
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalPCHG
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_VLINE
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' IND_VLINE queues a TechnicalVLINE with the usual steps. SIM_ROP
                            ' instead creates one directly, without SymbolSourceIndex.
                            technical = New TechnicalVLINE
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_ROP
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' ROP on its own is queued without a colour change; only the SIM_ROP
                            ' path paints it in the background colour.
                            technical = New TechnicalROP
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_SIM_ROP
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalSIMROP
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                            ' Only the first SIM parameter is read, since SIM_ROP has one
                            ' companion period, the one the SMAV below uses.
                            Dim iPar1 As Integer = CInt(technical.Parameters(0).Value)
                            technical = New TechnicalROP
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ' ROP's line is drawn in the chart background colour, so it blends
                            ' into the background. Only what is built from it below stands out.
                            technical.LineSeries(0).LineColor = ActiveChart.BgColor
                            ' The ROP is created at once, and GetLastestSerie is read straight
                            ' after, before any other indicator is added.
                            CreateIndicator(technical, Nothing)
                            ' GetLastestSerie supplies the source for the SMAV that follows.
                            ' ActivePanelIndex 1 places both the SMAV and the VLINE, and it stays
                            ' 1 afterwards.
                            ActiveChart.ActiveSerie = ActiveChart.GetLastestSerie
                            technical = New TechnicalSMAV
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            If ActiveChart.ActiveSerie IsNot Nothing Then
                                technical.SourceName = ActiveChart.ActiveSerie.Name
                            End If
                            ' The SMAV period comes from the first SIM parameter. Passing it
                            ' through CInt and back through CSng drops any fraction, so 9.6
                            ' becomes 10.0.
                            technical.Parameters(0).Value = CSng(iPar1)
                            ActiveChart.ActivePanelIndex = 1
                            CreateIndicator(technical, Nothing)
                            ' This VLINE gets no SymbolSourceIndex and no overlay flag; it relies
                            ' on ActivePanelIndex alone for placement.
                            technical = New TechnicalVLINE
                            ActiveChart.ActivePanelIndex = 1
                            ' ActivePanelIndex is set to 1 again just before the VLINE. Whatever
                            ' creating the SMAV did to it, the value is 1 when the VLINE is
                            ' created.
                            CreateIndicator(technical, Nothing)
                        Case IND_PHPC
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' PHPC, PLPC and PHLPC are separate classes with identical queued
                            ' steps.
                            technical = New TechnicalPHPC
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_PLPC
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalPLPC
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_PHLPC
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalPHLPC
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_FPS
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalFPS
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_NEWS
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' NEWS, ACTIVITY, HOTNEWS and EXCLUSIVE are queued like indicators and
                            ' pass the same permission check as any other.
                            technical = New TechnicalNEWS
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_ACTIVITY
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalActivity
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)
                        Case IND_HOTNEWS
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalHotnews
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_EXCLUSIVE
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalExclusive
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_HAMMER
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            ' HAMMER and BEAR_ENGULF are the last indicator cases. The price-style
                            ' commands follow them.
                            technical = New TechnicalHammer
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                        Case IND_BEAR_ENGULF
                            If Not ActiveChart.ChartPermission.CheckAllowAddIndicator(ActiveChart.Symbols) Then Exit Sub
                            technical = New TechnicalBearishEngulfing
                            If OverlayIndy Then
                                technical.CreateOnActivePanel = True
                            End If
                            technical.SymbolSourceIndex = ActiveChart.DataIndex
                            ActiveChart.TechnicalWaiting.Add(technical)
                            Call CacheCheckingData(technical)

                            ''''''''''''''''''''''Price style'''''''''''''''''''''''''
                        Case SYS_CANDLE
                            ' Price-style commands act on the loaded data and never start Worker.
                            ' This method sets ControlState to UserChangePriceStyle and does not
                            ' set it back. The state test at the top ignores input in that state,
                            ' including SYS_RESETSTATE; ChangePriceStyle(True) returns it to Idle
                            ' once the bars are drawn.
                            ControlState = ControlStates.UserChangePriceStyle
                            ' ChartType is the view style of ordinary bars and is kept apart from
                            ' ChartPriceStyle. The six view-style commands set ChartType. Point &
                            ' Figure, Renko and the other derived styles set ChartPriceStyle
                            ' instead.
                            ActiveChart.ChartType = Chart.ChartViewStyleType.Candle
                            ' SelectPriceStyle receives the PriceStyles value that matches the
                            ' ChartViewStyleType just set. Each view-style case pairs the two the
                            ' same way, for example Line with Line.
                            ActiveChart.SelectPriceStyle(PriceStyle.PriceStyles.Candle)
                            ' A non-standard price style is first reset to Standard with
                            ' ChangePriceStyle(False). The new view type is therefore applied with
                            ' ChartPriceStyle at Standard.
                            If ActiveChart.ChartPriceStyle <> Chart.ChartPriceStyleType.Standard Then
                                ActiveChart.ChartPriceStyle = Chart.ChartPriceStyleType.Standard
                                ' ChangePriceStyle(False) runs only when leaving a derived style;
                                ' from Standard it is skipped. Example: on a Renko chart,
                                ' SYS_CANDLE sets Standard, calls ChangePriceStyle(False), then
                                ' converts the series to candles.
                                ChangePriceStyle(False)
                            End If
                            ActiveChart.ChartState = Chart.ChartStateType.ChartTypeChanged
                            ActiveChart.ChartState = Chart.ChartStateType.ChartTypeChanged
                            ' Every symbol's series is converted, not just the active one, so
                            ' overlaid symbols switch style too.
                            For i As Integer = 0 To ActiveChart.Symbols.Count - 1
                                ' ChangeSerieTypeToChart receives the symbol index, from 0 to
                                ' Count - 1; with three symbols it runs for 0, 1 and 2.
                                ChangeSerieTypeToChart(i)
                            Next
                            ' The panel 0 bounds held by ActiveChart are copied to the ActiveX
                            ' control before ChangePriceStyle(True). CInt rounds half to even, so
                            ' 120.5 becomes 120 and 121.5 becomes 122.
                            AxStockChartX1.PanelY1(0) = CInt(ActiveChart.Panels(0).PanelY1)
                            ' PanelY2 is copied along with PanelY1, so the control has both
                            ' vertical bounds of panel 0 before the redraw.
                            AxStockChartX1.PanelY2(0) = CInt(ActiveChart.Panels(0).PanelY2)
                            ' Each style case ends its chart work with ChangePriceStyle(True),
                            ' after the series type and the panel bounds are set.
                            Call ChangePriceStyle(True)
                            ' This flag is cleared after an explicit style choice. The period
                            ' commands below test ActiveChart.AutoChangePriceStyleByPeriod, which
                            ' is a different member from this one.
                            AutoChangePriceStyleByPeriod = False

                        Case SYS_HEIKIN_ASHI

                            ControlState = ControlStates.UserChangePriceStyle
                            ' Heikin Ashi is handled as a view style like Candle, so it runs the
                            ' reset to Standard and the per-symbol series conversion.
                            ActiveChart.ChartType = Chart.ChartViewStyleType.HEIKINASHI
                            ActiveChart.SelectPriceStyle(PriceStyle.PriceStyles.HEIKINASHI)
                            If ActiveChart.ChartPriceStyle <> Chart.ChartPriceStyleType.Standard Then
                                ActiveChart.ChartPriceStyle = Chart.ChartPriceStyleType.Standard
                                ChangePriceStyle(False)
                            End If
                            ActiveChart.ChartState = Chart.ChartStateType.ChartTypeChanged
                            ActiveChart.ChartState = Chart.ChartStateType.ChartTypeChanged
                            For i As Integer = 0 To ActiveChart.Symbols.Count - 1
                                ChangeSerieTypeToChart(i)
                            Next
                            AxStockChartX1.PanelY1(0) = CInt(ActiveChart.Panels(0).PanelY1)
                            AxStockChartX1.PanelY2(0) = CInt(ActiveChart.Panels(0).PanelY2)
                            ChangePriceStyle(True)
                            AutoChangePriceStyleByPeriod = False
                        Case SYS_BREAK_STRONG_TREND

                            ControlState = ControlStates.UserChangePriceStyle
                            ' This case pairs ChartViewStyleType.BREAK_STRONG_TREND with
                            ' PriceStyles.BreakStrongTrend; the two enums spell the name
                            ' differently.
                            ActiveChart.ChartType = Chart.ChartViewStyleType.BREAK_STRONG_TREND
                            ActiveChart.SelectPriceStyle(PriceStyle.PriceStyles.BreakStrongTrend)
                            If ActiveChart.ChartPriceStyle <> Chart.ChartPriceStyleType.Standard Then
                                ActiveChart.ChartPriceStyle = Chart.ChartPriceStyleType.Standard
                                ChangePriceStyle(False)
                            End If
                            ActiveChart.ChartState = Chart.ChartStateType.ChartTypeChanged
                            ActiveChart.ChartState = Chart.ChartStateType.ChartTypeChanged
                            For i As Integer = 0 To ActiveChart.Symbols.Count - 1
                                ChangeSerieTypeToChart(i)
                            Next
                            AxStockChartX1.PanelY1(0) = CInt(ActiveChart.Panels(0).PanelY1)
                            AxStockChartX1.PanelY2(0) = CInt(ActiveChart.Panels(0).PanelY2)
                            ChangePriceStyle(True)
                            AutoChangePriceStyleByPeriod = False

                        Case SYS_LINE
                            ControlState = ControlStates.UserChangePriceStyle
                            ' Line, Bar and OpenClose follow the Candle sequence: view type,
                            ' PriceStyles selection, optional reset to Standard, series
                            ' conversion, bounds copy, redraw.
                            ActiveChart.ChartType = Chart.ChartViewStyleType.Line
                            ActiveChart.SelectPriceStyle(PriceStyle.PriceStyles.Line)
                            If ActiveChart.ChartPriceStyle <> Chart.ChartPriceStyleType.Standard Then
                                ActiveChart.ChartPriceStyle = Chart.ChartPriceStyleType.Standard
                                ChangePriceStyle(False)
                            End If
                            ActiveChart.ChartState = Chart.ChartStateType.ChartTypeChanged
                            For i As Integer = 0 To ActiveChart.Symbols.Count - 1
                                ChangeSerieTypeToChart(i)
                            Next
                            AxStockChartX1.PanelY1(0) = CInt(ActiveChart.Panels(0).PanelY1)
                            AxStockChartX1.PanelY2(0) = CInt(ActiveChart.Panels(0).PanelY2)
                            ChangePriceStyle(True)
                            AutoChangePriceStyleByPeriod = False

                        Case SYS_BAR
                            ControlState = ControlStates.UserChangePriceStyle
                            ActiveChart.ChartType = Chart.ChartViewStyleType.Bar
                            ActiveChart.SelectPriceStyle(PriceStyle.PriceStyles.Bar)
                            If ActiveChart.ChartPriceStyle <> Chart.ChartPriceStyleType.Standard Then
                                ActiveChart.ChartPriceStyle = Chart.ChartPriceStyleType.Standard
                                ChangePriceStyle(False)
                            End If
                            ActiveChart.ChartState = Chart.ChartStateType.ChartTypeChanged
                            For i As Integer = 0 To ActiveChart.Symbols.Count - 1
                                ChangeSerieTypeToChart(i)
                            Next
                            AxStockChartX1.PanelY1(0) = CInt(ActiveChart.Panels(0).PanelY1)
                            AxStockChartX1.PanelY2(0) = CInt(ActiveChart.Panels(0).PanelY2)
                            ChangePriceStyle(True)
                            AutoChangePriceStyleByPeriod = False

                        Case SYS_OPEN_CLOSE
                            ControlState = ControlStates.UserChangePriceStyle
                            ' OpenClose is the last of the view styles. The scale commands and
                            ' then the derived price styles come after it.
                            ActiveChart.ChartType = Chart.ChartViewStyleType.OpenClose
                            ActiveChart.SelectPriceStyle(PriceStyle.PriceStyles.OpenClose)
                            If ActiveChart.ChartPriceStyle <> Chart.ChartPriceStyleType.Standard Then
                                ActiveChart.ChartPriceStyle = Chart.ChartPriceStyleType.Standard
                                ChangePriceStyle(False)
                            End If
                            ActiveChart.ChartState = Chart.ChartStateType.ChartTypeChanged
                            For i As Integer = 0 To ActiveChart.Symbols.Count - 1
                                ChangeSerieTypeToChart(i)
                            Next
                            AxStockChartX1.PanelY1(0) = CInt(ActiveChart.Panels(0).PanelY1)
                            AxStockChartX1.PanelY2(0) = CInt(ActiveChart.Panels(0).PanelY2)
                            ChangePriceStyle(True)
                            AutoChangePriceStyleByPeriod = False
                        Case SYS_SCALE
                            ' Scale settings target panel 0, so ActivePanelIndex is moved there
                            ' before the openScaleY event is raised.
                            ActiveChart.ActivePanelIndex = 0
                            If modeTablets = False Then
                                ' RaiseEvent calls the openScaleY handlers synchronously, so they
                                ' finish before the symbol-box refresh at the end of this method.
                                RaiseEvent openScaleY()
                            Else
                                RaiseEvent openScaleY()
                            End If
                        Case SYS_SCALELINEAR
                            ' The current max, min, tick and max tick of panel 0 are passed along
                            ' with the chosen scale type. The four scale commands differ only in
                            ' the scale type.
                            UpdateScale(AxStockChartX1.GetMaxY(0), AxStockChartX1.GetMinY(0), AxStockChartX1.GetTickY(0), AxStockChartX1.YScaleMaxTick(0), ActiveChart.Panels(0).AutoScale, Panel.UserScaleType.Linear)
                        Case SYS_SCALELOG
                            ' Each scale case reads the panel 0 values from AxStockChartX1 at the
                            ' moment of the command, so a switch from Linear to Log starts from
                            ' the range currently shown. AutoScale is passed through unchanged.
                            UpdateScale(AxStockChartX1.GetMaxY(0), AxStockChartX1.GetMinY(0), AxStockChartX1.GetTickY(0), AxStockChartX1.YScaleMaxTick(0), ActiveChart.Panels(0).AutoScale, Panel.UserScaleType.Log)
                        Case SYS_SCALEPERCENT
                            UpdateScale(AxStockChartX1.GetMaxY(0), AxStockChartX1.GetMinY(0), AxStockChartX1.GetTickY(0), AxStockChartX1.YScaleMaxTick(0), ActiveChart.Panels(0).AutoScale, Panel.UserScaleType.PChange)
                        Case SYS_SCALEPERCENTTIC
                            UpdateScale(AxStockChartX1.GetMaxY(0), AxStockChartX1.GetMinY(0), AxStockChartX1.GetTickY(0), AxStockChartX1.YScaleMaxTick(0), ActiveChart.Panels(0).AutoScale, Panel.UserScaleType.PChangeByTic)
                        Case SYS_STANDARD
                            ControlState = ControlStates.UserChangePriceStyle
                            ' SYS_STANDARD neither selects a PriceStyle nor clears
                            ' AutoChangePriceStyleByPeriod, unlike the other style commands.
                            ActiveChart.ChartPriceStyle = Chart.ChartPriceStyleType.Standard
                            AxStockChartX1.PanelY1(0) = CInt(ActiveChart.Panels(0).PanelY1)
                            AxStockChartX1.PanelY2(0) = CInt(ActiveChart.Panels(0).PanelY2)
                            ChangePriceStyle(True)
                        Case SYS_PF
                            ControlState = ControlStates.UserChangePriceStyle
                            ' PF sets ChartPriceStyle and leaves ChartType alone. A later
                            ' view-style command such as SYS_CANDLE therefore finds a non-Standard
                            ' style and resets it first.
                            ActiveChart.ChartPriceStyle = Chart.ChartPriceStyleType.PointFigure
                            ActiveChart.SelectPriceStyle(PriceStyle.PriceStyles.PointFigure)
                            ' With AutoParameter on, the chart derives the Point & Figure settings
                            ' before the style is applied.
                            If ActiveChart.CurrentPriceStyle.AutoParameter Then
                                ActiveChart.AutoPriceStylePointFigure()
                            End If
                            AxStockChartX1.PanelY1(0) = CInt(ActiveChart.Panels(0).PanelY1)
                            AxStockChartX1.PanelY2(0) = CInt(ActiveChart.Panels(0).PanelY2)
                            ' Point & Figure, Renko, Kagi and Three Line Break reset the zoom
                            ' before redrawing. Candle Volume and the EquiVolume styles keep the
                            ' current zoom.
                            ResetZoom()
                            ChangePriceStyle(True)
                            AutoChangePriceStyleByPeriod = False

                        Case SYS_RENKO
                            ControlState = ControlStates.UserChangePriceStyle
                            ' Renko has no AutoParameter step, unlike PF; Kagi and Three Line
                            ' Break below leave it out too.
                            ActiveChart.ChartPriceStyle = Chart.ChartPriceStyleType.Renko
                            ActiveChart.SelectPriceStyle(PriceStyle.PriceStyles.Renko)
                            AxStockChartX1.PanelY1(0) = CInt(ActiveChart.Panels(0).PanelY1)
                            AxStockChartX1.PanelY2(0) = CInt(ActiveChart.Panels(0).PanelY2)
                            ResetZoom()
                            ChangePriceStyle(True)
                            AutoChangePriceStyleByPeriod = False

                        Case SYS_KAGI
                            ControlState = ControlStates.UserChangePriceStyle
                            ActiveChart.ChartPriceStyle = Chart.ChartPriceStyleType.Kagi
                            ActiveChart.SelectPriceStyle(PriceStyle.PriceStyles.Kagi)
                            AxStockChartX1.PanelY1(0) = CInt(ActiveChart.Panels(0).PanelY1)
                            AxStockChartX1.PanelY2(0) = CInt(ActiveChart.Panels(0).PanelY2)
                            ResetZoom()
                            ChangePriceStyle(True)
                            AutoChangePriceStyleByPeriod = False
                        Case SYS_CANDLE_VOL
                            ControlState = ControlStates.UserChangePriceStyle
                            ' Candle Volume sets only ChartPriceStyle and the PriceStyles
                            ' selection; ChartType keeps its current view style.
                            ActiveChart.ChartPriceStyle = Chart.ChartPriceStyleType.CandleVolume
                            ActiveChart.SelectPriceStyle(PriceStyle.PriceStyles.CandleVolume)
                            AxStockChartX1.PanelY1(0) = CInt(ActiveChart.Panels(0).PanelY1)
                            AxStockChartX1.PanelY2(0) = CInt(ActiveChart.Panels(0).PanelY2)
                            ChangePriceStyle(True)
                            AutoChangePriceStyleByPeriod = False
                        Case SYS_3LB
                            ControlState = ControlStates.UserChangePriceStyle
                            ActiveChart.ChartPriceStyle = Chart.ChartPriceStyleType.ThreeLineBreak
                            ActiveChart.SelectPriceStyle(PriceStyle.PriceStyles.ThreeLineBreak)
                            AxStockChartX1.PanelY1(0) = CInt(ActiveChart.Panels(0).PanelY1)
                            AxStockChartX1.PanelY2(0) = CInt(ActiveChart.Panels(0).PanelY2)
                            ResetZoom()
                            ChangePriceStyle(True)
                            AutoChangePriceStyleByPeriod = False
                        Case SYS_EQ_VOL
                            ControlState = ControlStates.UserChangePriceStyle
                            ' EQVolume and EQVolumeShadow are separate ChartPriceStyle values,
                            ' paired with EquiVolume and EquiVolumeShadow in PriceStyles.
                            ActiveChart.ChartPriceStyle = Chart.ChartPriceStyleType.EQVolume
                            ActiveChart.SelectPriceStyle(PriceStyle.PriceStyles.EquiVolume)
                            AxStockChartX1.PanelY1(0) = CInt(ActiveChart.Panels(0).PanelY1)
                            AxStockChartX1.PanelY2(0) = CInt(ActiveChart.Panels(0).PanelY2)
                            ChangePriceStyle(True)
                            AutoChangePriceStyleByPeriod = False

                        Case SYS_EQ_VOL_SHADOW
                            ControlState = ControlStates.UserChangePriceStyle
                            ActiveChart.ChartPriceStyle = Chart.ChartPriceStyleType.EQVolumeShadow
                            ActiveChart.SelectPriceStyle(PriceStyle.PriceStyles.EquiVolumeShadow)
                            AxStockChartX1.PanelY1(0) = CInt(ActiveChart.Panels(0).PanelY1)
                            AxStockChartX1.PanelY2(0) = CInt(ActiveChart.Panels(0).PanelY2)
                            ChangePriceStyle(True)
                            AutoChangePriceStyleByPeriod = False
                        Case SYS_REFRESH
                            ' Refresh asks first; choosing No leaves the data and the cache
                            ' untouched.
                            If MessageBox.Show("Do you want to refresh active data?", "Confirm refresh active data", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                                ' UpdateCurrentUsingData runs before the cache is touched. The
                                ' recursive reload then reaches the load path and calls it once
                                ' more.
                                ActiveChart.UpdateCurrentUsingData()
                                ' The cache file is removed only when ActiveProxy exists. Without
                                ' a proxy the reload still runs, but nothing is deleted.
                                If ActiveProxy IsNot Nothing Then
                                    ' An empty Filename is filled from CacheFilename before the
                                    ' proxy is released.
                                    If ActiveProxy.Filename = "" Then
                                        ActiveProxy.Filename = CacheFilename
                                    End If

                                    If ActiveChart.Symbols.Count = 1 Then
                                        ' The file removed is CacheFilename with "_TORDANO"
                                        ' appended. Delete is attempted only when the file exists,
                                        ' so a missing file is not an error.
                                        Dim cacheinfo As New FileInfo(CacheFilename & "_TORDANO")
                                        If cacheinfo.Exists Then
                                            cacheinfo.Delete()
                                        End If
                                    Else
                                        ' ActiveSymbol is set to each symbol in turn before
                                        ' CacheFilename is read. The loop leaves ActiveSymbol on
                                        ' the last symbol, and the reload below starts again from
                                        ' Symbols(0).
                                        For ii As Integer = 0 To ActiveChart.Symbols.Count - 1
                                            ' Example: with Symbols A and B, the loop sets
                                            ' ActiveSymbol to A and removes that file if present,
                                            ' then does the same for B, leaving ActiveSymbol on B.
                                            ActiveChart.ActiveSymbol = ActiveChart.Symbols(ii)
                                            Dim cacheinfo As New FileInfo(CacheFilename & "_TORDANO")
                                            If cacheinfo.Exists Then
                                                cacheinfo.Delete()
                                            End If
                                        Next
                                    End If
                                    ' ActiveProxy is dropped whether or not a cache file was
                                    ' found.
                                    ActiveProxy = Nothing
                                End If
                                ' DataIndex is reset to 0 before the reload, so the reload reads
                                ' Symbols(0), and indicator commands typed afterwards also take
                                ' index 0.
                                ActiveChart.DataIndex = 0
                                ActiveChart.userChangePeriod = False
                                ' The reload is a recursive call to this method. ControlState was
                                ' Idle or UserRequestSymbol on entry and is unchanged in this
                                ' case, so the inner call passes the state test and goes down the
                                ' symbol path. An empty Symbols(0) would make it return at once.
                                LoadSymbol(ActiveChart.Symbols(ActiveChart.DataIndex))
                            End If
                        Case SYS_REFRESH_ALL
                            ' The confirmation works as for SYS_REFRESH. Choosing No leaves the
                            ' cache folder and the data as they are.
                            If MessageBox.Show("Do you want to refresh all data?", "Confirm refresh all data", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                                ActiveChart.UpdateCurrentUsingData()
                                Dim cacheinfo As New DirectoryInfo(CachePath)
                                If cacheinfo.Exists Then
                                    ' Delete(True) removes the whole cache folder and everything
                                    ' under it, for every symbol.
                                    cacheinfo.Delete(True)
                                End If
                                ' ActiveProxy is dropped here without the Filename step
                                ' SYS_REFRESH performs, whether or not the folder existed.
                                ActiveProxy = Nothing
                                ActiveChart.DataIndex = 0
                                ActiveChart.userChangePeriod = False
                                ' Unlike SYS_REFRESH, this reloads ActiveSymbol rather than
                                ' Symbols(0).
                                LoadSymbol(ActiveChart.ActiveSymbol)
                            End If
                        Case SYS_ZOOM
                            ' ZoomIn and ResetZoom do not change ControlState, so the next input
                            ' is accepted at once.
                            ZoomIn()
                        Case SYS_UNZOOM
                            ResetZoom()
                        Case SYS_RESETSTATE
                            ' Every load sets UserRequestSymbol, and this method does not clear
                            ' it. This command forces the state back to Idle. ActiveStatus is
                            ' checked for Nothing before use here.
                            ControlState = ControlStates.Idle
                            If ActiveStatus IsNot Nothing Then
                                ActiveStatus.Message = "Ready."
                            End If
                        Case Else
                            ' A failure while repositioning tools is logged and does not stop the
                            ' load.
                            Try
                                ' UpdateAllToolPosition runs before the period or symbol is
                                ' decided, so it also runs for a minute entry that is then
                                ' rejected.
                                UpdateAllToolPosition()
                            Catch ex As Exception
                                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                            End Try

                            ' Everything from here on is the load path. The status and state are
                            ' set before the period or symbol is decided, and Worker is started at
                            ' the end unless the input is rejected.
                            ActiveChart.UpdateCurrentUsingData()
                            ' The status and state are set before the minute check. A rejected
                            ' number therefore passes through Loading... and UserRequestSymbol
                            ' before the abort branch clears the text and restores Idle.
                            ActiveStatus.Message = "Loading..."
                            ' A later call while this load is pending still passes the state test
                            ' at the top, so a new symbol can replace the one being loaded.
                            ControlState = ControlStates.UserRequestSymbol
                            ' UseFixedDisplayPosition is dropped only once m_Started is True.
                            ' Loads before that keep the fixed position.
                            If m_Started = True Then
                                ' Nothing in this method sets UseFixedDisplayPosition back to
                                ' True.
                                ActiveChart.UseFixedDisplayPosition = False
                            End If
                            ' Period commands change the period and reload; Case Else handles
                            ' minute numbers and symbol names.
                            Select Case strCommand
                                Case SYS_TIC
                                    ' Tick data applies only to a single-symbol chart. With
                                    ' several symbols nothing changes here, but the load below
                                    ' still runs with the current settings.
                                    If ActiveChart.Symbols.Count = 1 Then
                                        ' DataIndex is set to 0, but ActiveSymbol is not
                                        ' reassigned here, unlike the Day to Year cases.
                                        ActiveChart.DataIndex = 0
                                        ' PeriodIntervals is not set here, unlike the minute
                                        ' branch, so the interval stored on the chart is left as
                                        ' it was.
                                        ActiveChart.PeriodType = Chart.Period.Intraday
                                        ' userChangePeriod here is the control's own member. The
                                        ' refresh commands reset ActiveChart.userChangePeriod,
                                        ' which is a separate one.
                                        userChangePeriod = True
                                        ' In this case the style follows the period only on
                                        ' single-symbol charts, because the call sits inside the
                                        ' Count = 1 test. The Day to Year cases call it whatever
                                        ' the count.
                                        If ActiveChart.AutoChangePriceStyleByPeriod = True Then
                                            ActiveChart.ChangePriceStyleByPeriod()
                                        End If
                                    End If

                                Case SYS_DAY
                                    ' Period changes always make the first symbol, Symbols(0), the
                                    ' active one before reloading.
                                    ActiveChart.DataIndex = 0
                                    ' DataIndex was just set to 0, so this reads Symbols(0). An
                                    ' empty Symbols list makes it throw, and the outer Catch logs
                                    ' it with ControlState already UserRequestSymbol.
                                    ActiveChart.ActiveSymbol = ActiveChart.Symbols(ActiveChart.DataIndex)
                                    ActiveChart.PeriodType = Chart.Period.Day
                                    userChangePeriod = True
                                    ' The control's AlwayDisplayDefaultRecord is only ever set to
                                    ' True here, when the chart asks for it; this method never
                                    ' clears it. As for a new symbol, the start date of the view
                                    ' before (a minute view's one day) is not carried over.
                                    If ActiveChart.AlwayDisplayDefaultRecord Then
                                        AlwayDisplayDefaultRecord = True
                                        ActiveChart.StartDate = ""
                                    End If
                                    If ActiveChart.AutoChangePriceStyleByPeriod = True Then
                                        ' ChangePriceStyleByPeriod is called after PeriodType is
                                        ' set, so the new period is already on the chart when it
                                        ' runs.
                                        ActiveChart.ChangePriceStyleByPeriod()
                                    End If
                                Case SYS_WEEK
                                    ActiveChart.DataIndex = 0
                                    ActiveChart.ActiveSymbol = ActiveChart.Symbols(ActiveChart.DataIndex)
                                    ' Week repeats the Day steps exactly except for the PeriodType
                                    ' value. Month, Quarter and Year do the same.
                                    ActiveChart.PeriodType = Chart.Period.Week
                                    userChangePeriod = True
                                    If ActiveChart.AlwayDisplayDefaultRecord Then
                                        AlwayDisplayDefaultRecord = True
                                        ActiveChart.StartDate = ""
                                    End If
                                    If ActiveChart.AutoChangePriceStyleByPeriod = True Then
                                        ActiveChart.ChangePriceStyleByPeriod()
                                    End If
                                Case SYS_MONTH
                                    ActiveChart.DataIndex = 0
                                    ActiveChart.ActiveSymbol = ActiveChart.Symbols(ActiveChart.DataIndex)
                                    ActiveChart.PeriodType = Chart.Period.Month
                                    userChangePeriod = True
                                    If ActiveChart.AlwayDisplayDefaultRecord Then
                                        AlwayDisplayDefaultRecord = True
                                        ActiveChart.StartDate = ""
                                    End If
                                    If ActiveChart.AutoChangePriceStyleByPeriod = True Then
                                        ActiveChart.ChangePriceStyleByPeriod()
                                    End If
                                Case SYS_QUARTER
                                    ActiveChart.DataIndex = 0
                                    ActiveChart.ActiveSymbol = ActiveChart.Symbols(ActiveChart.DataIndex)
                                    ActiveChart.PeriodType = Chart.Period.Quarter
                                    userChangePeriod = True
                                    If ActiveChart.AlwayDisplayDefaultRecord Then
                                        AlwayDisplayDefaultRecord = True
                                        ActiveChart.StartDate = ""
                                    End If
                                    If ActiveChart.AutoChangePriceStyleByPeriod = True Then
                                        ActiveChart.ChangePriceStyleByPeriod()
                                    End If
                                Case SYS_YEAR
                                    ActiveChart.DataIndex = 0
                                    ActiveChart.ActiveSymbol = ActiveChart.Symbols(ActiveChart.DataIndex)
                                    ActiveChart.PeriodType = Chart.Period.Year
                                    userChangePeriod = True
                                    If ActiveChart.AlwayDisplayDefaultRecord Then
                                        AlwayDisplayDefaultRecord = True
                                        ActiveChart.StartDate = ""
                                    End If
                                    If ActiveChart.AutoChangePriceStyleByPeriod = True Then
                                        ActiveChart.ChangePriceStyleByPeriod()
                                    End If
                                Case Else
                                    ' An empty EndDate is filled with globalServerDate before the
                                    ' load.
                                    If ActiveChart.EndDate = "" Then
                                        ' globalServerDate is copied only when EndDate is empty.
                                        ' An EndDate already set is kept for both a minute reload
                                        ' and a new symbol.
                                        ActiveChart.EndDate = globalServerDate
                                    End If
                                    ' Whole numbers are minute intervals unless the 24 rule above
                                    ' applies. An entry beyond the Integer range makes CInt throw
                                    ' an OverflowException, which the outer Catch logs. By then
                                    ' ControlState is already UserRequestSymbol.
                                    If IsNumeric(newSymbol) AndAlso FORCE_FROM_TORDANO = False Then
                                        ' The accepted range is 1 to 500, on single-symbol charts
                                        ' only. "15" gives 15-minute bars. CInt rounds half to
                                        ' even, so "2.5" gives 2 and "0.6" gives 1. "0", "501", or
                                        ' any number on a multi-symbol chart aborts the load.
                                        If CInt(newSymbol) > 0 AndAlso CInt(newSymbol) <= 500 AndAlso ActiveChart.Symbols.Count = 1 Then
                                            ' PeriodIntervals is set before PeriodType, so both
                                            ' are in place when ChangePriceStyleByPeriod runs.
                                            ' Example: "5" gives PeriodIntervals 5 with PeriodType
                                            ' Minute.
                                            ActiveChart.PeriodIntervals = CInt(newSymbol)
                                            ActiveChart.PeriodType = Chart.Period.Minute
                                            userChangePeriod = True
                                            If ActiveChart.AlwayDisplayDefaultRecord Then
                                                ' Unlike the Day to Year cases, this branch does not
                                                ' clear StartDate, so a start date already on the
                                                ' chart is kept for the interval reload.
                                                AlwayDisplayDefaultRecord = True
                                            End If
                                            If ActiveChart.AutoChangePriceStyleByPeriod = True Then
                                                ActiveChart.ChangePriceStyleByPeriod()
                                            End If
                                            ' DataIndex is reset last and ActiveSymbol is left
                                            ' alone, so the reload uses the symbol already shown
                                            ' with the new interval.
                                            ActiveChart.DataIndex = 0
                                        Else
                                            ' On abort the status text is cleared, Worker is not
                                            ' started, and ControlState returns to Idle below.
                                            ActiveStatus.Message = ""
                                            ' With abort set, Worker is not started, and
                                            ' PeriodType, PeriodIntervals and ActiveSymbol stay as
                                            ' they were.
                                            abort = True
                                        End If
                                    Else
                                        ' Anything else becomes the active symbol, upper-cased,
                                        ' including a number when the 24 rule applies.
                                        ActiveChart.ActiveSymbol = newSymbol
                                        If ActiveChart.AlwayDisplayDefaultRecord Then
                                            ' Clearing StartDate keeps the previous symbol's start
                                            ' date from carrying over to this load.
                                            ActiveChart.StartDate = ""
                                        End If
                                    End If
                            End Select

                            If abort = False Then
                                ' CreatingChart is set only when a load is about to start; an
                                ' aborted number leaves ChartState as it was.
                                ActiveChart.ChartState = Chart.ChartStateType.CreatingChart
                                Try
                                    ' CancelAsync only requests cancellation, so messages are
                                    ' pumped until the running load has finished. RunWorkerAsync
                                    ' is then free to start the new one. Any exception is logged
                                    ' below and followed by another cancel request.
                                    If Worker.IsBusy Then
                                        Worker.CancelAsync()
                                        Do While Worker.IsBusy
                                            Application.DoEvents()
                                            ' Each pass sleeps 10 ms after DoEvents, so a load
                                            ' that needs half a second to stop gives about 50
                                            ' passes. DoEvents runs queued UI messages, so other
                                            ' handlers of this control can run while it waits.
                                            System.Threading.Thread.Sleep(10)
                                        Loop
                                    End If
                                    If Debugging = True Then
                                        ' Ticks are 100-nanosecond units, so dividing by
                                        ' 10,000,000 gives seconds; 25,000,000 ticks is written as
                                        ' 2.5 seconds. The file is overwritten on every load,
                                        ' while SumTicks keeps a running total.
                                        StartTicks = Now().Ticks - StartTicks
                                        SumTicks = SumTicks + StartTicks
                                        ' Opening with append False replaces whatever Debug.txt
                                        ' held, so the file keeps only the latest load's time.
                                        Dim objWriter As New System.IO.StreamWriter(CachePath & "Debug.txt", False)
                                        objWriter.WriteLine("LoadSymbol : " & (StartTicks / 10000000.0) & " seconds.")
                                        objWriter.Close()
                                    End If
                                    ' Loading continues on the background worker; this method
                                    ' returns without waiting for it.
                                    Worker.RunWorkerAsync()
                                Catch ex As Exception
                                    AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                                    ' CancelAsync is requested whatever failed. ControlState stays
                                    ' UserRequestSymbol, so the next input still passes the state
                                    ' test.
                                    Worker.CancelAsync()
                                End Try
                            Else
                                ' A rejected numeric entry returns the control to Idle, so the
                                ' next input is accepted.
                                ControlState = ControlStates.Idle
                            End If
                    End Select
                End If
            End If
            ' This runs for every path that reaches here, including ignored input and command
            ' paths. The box therefore ends up showing the chart's symbols rather than the typed
            ' text.
            If ActiveChart.Symbols.Count = 1 Then
                ' With one symbol the box shows ActiveSymbol rather than Symbols(0). After a
                ' rejection both were set to PrevSymbol, so they agree.
                Me.Invoke(New SetTextSymbolHandler(AddressOf SetTextSymbol), ActiveChart.ActiveSymbol)
            Else
                ' With several symbols the box shows them comma-separated, skipping empty entries.
                ' Symbols A, "" and B are shown as "A,B".
                Dim symbols As New System.Text.StringBuilder
                ' If nothing is appended, because Symbols is empty or every entry is empty, Length
                ' is 0 and Remove is given a start of -1, which throws. The outer Catch logs it,
                ' and the focus call is skipped.
                For pp As Integer = 0 To ActiveChart.Symbols.Count - 1
                    If ActiveChart.Symbols(pp) <> "" Then
                        symbols.Append(ActiveChart.Symbols(pp)).Append(",")
                    End If
                Next
                ' Drops the trailing comma appended after the last symbol.
                symbols = symbols.Remove(symbols.Length - 1, 1)
                ' Example: Symbols A, B and C give the text A,B,C once the trailing comma is
                ' removed, and that text goes through the same Invoke as the single-symbol case.
                Me.Invoke(New SetTextSymbolHandler(AddressOf SetTextSymbol), symbols.ToString())
            End If
            ' Focus goes back to the chart control after the box text is reset.
            Me.AxStockChartX1.Focus()
        Catch ex As Exception
            ' Any failure in the body is logged here and swallowed. ControlState keeps whatever
            ' value it had when the failure happened.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

End Class
