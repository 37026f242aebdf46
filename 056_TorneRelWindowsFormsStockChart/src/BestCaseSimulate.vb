' Runs a grid of back-tests over the records in db and keeps one SimulateAnalysisItem of win and
' loss statistics per parameter setting. For most IndSymbol values every pair (i, j) from 1 to
' MaxPeriods is tried; for "SIM_ROP" a single parameter from 1 to MaxPeriods is tried. Each run
' builds a fresh indicator, points it at db and calls Calculate. It then scans the buy and sell
' columns of Ind.Result row by row, scoring each sell against the price of the signal before it.
' Progress is reported through ProgressChanged after each run, and Completed fires once at the
' end.
Imports TorneRel.Libraries.TechnicalAnalysis
Imports ErrLog.mdlGlobal

Public Class BestCaseSimulate

    ''' <summary>
    ''' Raised once, after every run has finished; an exception is logged instead and this event is
    ''' then not raised.
    ''' </summary>
    Public Event Completed()
    ''' <summary>
    ''' Raised after each run, with a percentage and a count of runs done so far.
    ''' </summary>
    Public Event ProgressChanged(ByVal Text As String)

    ''' <summary>
    ''' Must be assigned before SimulateBest is called; its record count caps MaxPeriods and it is
    ''' handed to every indicator that is built.
    ''' </summary>
    Public db As Database
    ''' <summary>
    ''' Each run appends one item here; SimulateBest never clears the list, so a second call adds to
    ''' the earlier results.
    ''' </summary>
    Public SimulateResults As New System.Collections.Generic.List(Of SimulateAnalysisItem)

    ''' <summary>
    ''' Taken at the start of SimulateBest so that ExecuteTime can be measured from it.
    ''' </summary>
    Private StartTicks As Long

    ''' <summary>
    ''' Upper bound for each period parameter; SimulateBest lowers it in place, so the clamped value
    ''' stays for later calls.
    ''' </summary>
    Public MaxPeriods As Integer = 100
    Public Const MaxLimitPeriod As Integer = 90
    ''' <summary>
    ''' Starts far below any likely average so the first run's AvgPL replaces it; afterwards it only
    ''' rises, ending at the best AvgPL seen across all calls.
    ''' </summary>
    Public MaxValue As Decimal = -999999
    ''' <summary>
    ''' Elapsed seconds since StartTicks, refreshed after every run.
    ''' </summary>
    Public ExecuteTime As Long
    ''' <summary>
    ''' Picks the indicator class; "SIM_ROP" takes the one-parameter path, and every other value the
    ''' two-parameter grid.
    ''' </summary>
    Public IndSymbol As String

    Public Sub SimulateBest()
        Try
            Me.StartTicks = Now.Ticks

            Dim i, j As Integer
            Dim SIMTMP As SimulateAnalysisItem = Nothing
            Dim Ind As Technical = Nothing
            Dim Len As Integer
            Dim IndCount As Integer
            Dim cntProgress As Integer

            ' Clamps to the record count, then to MaxLimitPeriod. With 60 records MaxPeriods
            ' becomes 60; with 500 records it stays 100 and is then cut to 90.
            If MaxPeriods > db.GetRecordCount Then
                MaxPeriods = db.GetRecordCount
            End If

            If MaxPeriods > MaxLimitPeriod Then
                MaxPeriods = MaxLimitPeriod
            End If

            Dim cnt As Decimal = 0
            If Me.IndSymbol <> "SIM_ROP" Then

                ' Total runs for the progress text: with MaxPeriods 90 the grid holds 90 * 90 =
                ' 8100 runs.
                cnt = (MaxPeriods * MaxPeriods)
                For i = 1 To MaxPeriods
                    For j = 1 To MaxPeriods
                        cntProgress += 1
                        Select Case Me.IndSymbol
                            Case "SIM_SMAV"
                                Ind = New TechnicalSIMSMAV
                            Case "SIM_EMAV"
                                Ind = New TechnicalSIMEMAV
                            Case "SIM_ESMAV"
                                Ind = New TechnicalSIMESMAV
                            Case "SIM_WSMAV"
                                Ind = New TechnicalSIMWSMAV
                            Case "SIM_WEMAV"
                                Ind = New TechnicalSIMWEMAV
                            Case "SIM_ROP"
                                Ind = New TechnicalSIMROP
                        End Select

                        IndCount = Ind.Parameters.Count

                        If Ind IsNot Nothing Then
                            SIMTMP = New SimulateAnalysisItem
                            ' The first two indicator parameters take the loop values; Params1 and
                            ' Params2 keep them as text so a result row can be traced back to its
                            ' pair.
                            Ind.Parameters(0).Value = i
                            Ind.Parameters(1).Value = j
                            SIMTMP.Params1 = CStr(i)
                            SIMTMP.Params2 = CStr(j)
                            ' The data source is set before Calculate, which fills Ind.Result, the
                            ' table scanned below.
                            Ind.Db = Me.db
                            Ind.Calculate()

                            Dim NN As Decimal = 0
                            Dim NNP As Decimal = 0
                            Dim NNPT As Decimal = 0
                            Dim NW As Decimal = 0
                            Dim NWP As Decimal = 0
                            Dim NWPT As Decimal = 0
                            Dim rst As Recordset
                            Dim bBUY As Boolean = False
                            Dim bSELL As Boolean = False
                            Dim Sig As String = ""
                            Dim PriceSig As Decimal = 0
                            Dim PriceSigPre As Decimal = 0
                            Dim Profit As Decimal = 0
                            Dim ProfitP As Decimal = 0
                            Dim cnt1 As Integer = 0
                            Dim RealPriceSigPre As Decimal = 0

                            Dim SigAnt As String = "-"
                            Dim cntSim As Integer = 1
                            rst = db.GetRecordSet()
                            ' Walks every record; a row counts as a signal when the buy or sell
                            ' column holds something other than Technical.NULL_VALUE.
                            For xx As Integer = 0 To db.GetRecordCount - 1
                                ' The buy column is checked first, so a row with values in both
                                ' columns is treated as a buy.
                                If Ind.Result.Fields(Ind.BuyFieldIndex).GetValue((xx)) <> Technical.NULL_VALUE Then
                                    PriceSig = Ind.Result.Fields(Ind.BuyFieldIndex).GetValue((xx))
                                    Sig = "Buy"
                                    bBUY = True
                                    bSELL = False
                                ElseIf Ind.Result.Fields(Ind.SellFieldIndex).GetValue((xx)) <> Technical.NULL_VALUE Then
                                    PriceSig = Ind.Result.Fields(Ind.SellFieldIndex).GetValue((xx))
                                    Sig = "Sell"
                                    bBUY = False
                                    bSELL = True
                                Else
                                    bBUY = False
                                    bSELL = False
                                End If

                                ''TRADE>>>>>>>>\\\\\\\
                                If bBUY OrElse bSELL Then

                                    ' Only a sell closes a trade. A buy merely records its price
                                    ' as the reference for the next sell.
                                    If bSELL = True Then
                                        ' A sell is scored only when an earlier signal price
                                        ' exists and is above zero; the first sell with no earlier
                                        ' signal just sets the reference.
                                        If RealPriceSigPre > 0 Then
                                            Profit = PriceSig - RealPriceSigPre
                                            If RealPriceSigPre <> 0 Then
                                                ' Gain as a percent of the reference price. For
                                                ' example, a buy at 50 and then a sell at 55 gives a
                                                ' Profit of 5 and a ProfitP of 10, which counts as a
                                                ' win. A change of exactly zero counts as neither a
                                                ' win nor a loss.
                                                ProfitP = (Profit * 100) / RealPriceSigPre
                                            Else
                                                ProfitP = 0
                                            End If
                                            If ProfitP > 0 Then
                                                'W
                                                SigAnt = "Win"
                                                NW = NW + 1
                                                NWP = NWP + ProfitP
                                            ElseIf ProfitP < 0 Then
                                                'L
                                                SigAnt = "Loss"
                                                NN = NN + 1
                                                NNP = NNP + ProfitP
                                            Else
                                                SigAnt = ""
                                            End If
                                            cntSim += 1
                                        End If
                                    End If
                                    ' Updated on every signal, buy or sell. A sell that follows a
                                    ' sell is therefore measured against the earlier sell: 55 and
                                    ' then 44 gives -20 percent, a loss.
                                    RealPriceSigPre = PriceSig
                                    cnt1 = cnt1 + 1
                                End If

                                'TRADE<<<<<<<<<<<<<<

                            Next

                            ' Number of scored trades; trades with zero change are not included.
                            Dim allNum As Integer = CInt(NW + NN)
                            Dim NWPT_NNPT As Decimal = 0
                            Dim NWP_NNP As Decimal = 0
                            Dim PL_AverageAll As Decimal = 0
                            Dim NWPTNNPT As Decimal = 0
                            Dim PL_AverageAllPercent As Decimal = 0
                            ' Average winning percent, left at 0 when there are no wins, so the
                            ' division is never by zero.
                            If NW <> 0 Then
                                NWP_NNP = NWP / NW
                            End If
                            ' Average losing percent, which is negative because NNP sums only
                            ' negative values.
                            If NN <> 0 Then
                                NWPT_NNPT = NNP / NN
                            End If
                            ' Net sum of all trade percents, wins and losses together.
                            NWPTNNPT = NWP + NNP
                            If allNum <> 0 Then
                                ' Average percent per scored trade. With wins of 10 and 6 and a
                                ' loss of -4, the sum is 12 over 3 trades, which gives 4.
                                PL_AverageAll = NWPTNNPT / allNum
                            End If

                            ' Tracks the best average across every run, for all parameter pairs.
                            If PL_AverageAll > Me.MaxValue Then
                                Me.MaxValue = PL_AverageAll
                            End If

                            ''percentReturn
                            Dim percentReturn As Decimal = 0
                            If NW + NN <> 0 Then
                                ' Win rate times average win, plus loss rate times average
                                ' loss. For example, NW 3, NN 1, an average win of 4 and an
                                ' average loss of -2 give 75*4 + 25*(-2) = 250. Because the
                                ' average loss is negative, adding it lowers the result.
                                percentReturn = (((NW * 100) / (NW + NN)) * NWP_NNP) + (((NN * 100) / (NW + NN)) * NWPT_NNPT)
                            End If
                            'SIGNAL RESULT>>>>>>>>
                            SIMTMP.NumWin = CInt(NW)
                            SIMTMP.NumLoss = CInt(NN)
                            SIMTMP.AvgProfit = NWP_NNP
                            ' PercentProfit and PercentLoss hold summed percents, not averages;
                            ' AvgProfit and AvgLoss hold the averages.
                            SIMTMP.PercentProfit = NWP
                            SIMTMP.AvgLoss = NWPT_NNPT
                            SIMTMP.PercentLoss = NNP
                            SIMTMP.PL = NWPTNNPT
                            SIMTMP.AvgPL = PL_AverageAll

                            SIMTMP.PReturn = percentReturn
                            Me.SimulateResults.Add(SIMTMP)

                        End If

                        ' cnt is Decimal, so the ratio keeps its fraction; 4050 of 8100 shows as
                        ' 50%.
                        RaiseEvent ProgressChanged("Progess " & Format(cntProgress / cnt, "##0%") & " (" & cntProgress & " of " & cnt & ")")
                        ' Ticks are 100-nanosecond units, so dividing by ten million gives
                        ' seconds, stored as a whole number in a Long.
                        Me.ExecuteTime = (Now.Ticks - Me.StartTicks) / 10000000
                        ' Each run builds its own indicator, and that indicator is released here
                        ' before the next pair.
                        Ind.Dispose()
                    Next
                Next
            Else
                ' One parameter only, so the number of runs equals MaxPeriods.
                cnt = MaxPeriods
                For j = 1 To MaxPeriods
                    cntProgress += 1

                    Select Case Me.IndSymbol

                        Case "SIM_ROP"
                            Ind = New TechnicalSIMROP
                    End Select

                    IndCount = Ind.Parameters.Count

                    If Ind IsNot Nothing Then
                        SIMTMP = New SimulateAnalysisItem

                        ' Only the first parameter is set here, and Params2 is left unset in these
                        ' results.
                        Ind.Parameters(0).Value = j
                        SIMTMP.Params1 = CStr(j)

                        Ind.Db = Me.db
                        Ind.Calculate()

                        Dim NN As Decimal = 0
                        Dim NNP As Decimal = 0
                        Dim NNPT As Decimal = 0
                        Dim NW As Decimal = 0
                        Dim NWP As Decimal = 0
                        Dim NWPT As Decimal = 0
                        Dim rst As Recordset
                        Dim bBUY As Boolean = False
                        Dim bSELL As Boolean = False
                        Dim Sig As String = ""
                        Dim PriceSig As Decimal = 0
                        Dim PriceSigPre As Decimal = 0
                        Dim Profit As Decimal = 0
                        Dim ProfitP As Decimal = 0
                        Dim cnt1 As Integer = 0
                        Dim RealPriceSigPre As Decimal = 0

                        Dim SigAnt As String = "-"
                        Dim cntSim As Integer = 1
                        rst = db.GetRecordSet()
                        ' Same signal scan and scoring as in the two-parameter branch: a buy sets
                        ' the reference price, and a sell is scored against the price of the
                        ' previous signal.
                        For xx As Integer = 0 To db.GetRecordCount - 1
                            If Ind.Result.Fields(Ind.BuyFieldIndex).GetValue((xx)) <> Technical.NULL_VALUE Then
                                PriceSig = Ind.Result.Fields(Ind.BuyFieldIndex).GetValue((xx))
                                Sig = "Buy"
                                bBUY = True
                                bSELL = False
                            ElseIf Ind.Result.Fields(Ind.SellFieldIndex).GetValue((xx)) <> Technical.NULL_VALUE Then
                                PriceSig = Ind.Result.Fields(Ind.SellFieldIndex).GetValue((xx))
                                Sig = "Sell"
                                bBUY = False
                                bSELL = True
                            Else
                                bBUY = False
                                bSELL = False
                            End If

                            ''TRADE>>>>>>>>\\\\\\\
                            If bBUY OrElse bSELL Then

                                If bSELL = True Then
                                    If RealPriceSigPre > 0 Then
                                        Profit = PriceSig - RealPriceSigPre
                                        If RealPriceSigPre <> 0 Then
                                            ProfitP = (Profit * 100) / RealPriceSigPre
                                        Else
                                            ProfitP = 0
                                        End If
                                        If ProfitP > 0 Then
                                            'W
                                            SigAnt = "Win"
                                            NW = NW + 1
                                            NWP = NWP + ProfitP
                                        ElseIf ProfitP < 0 Then
                                            'L
                                            SigAnt = "Loss"
                                            NN = NN + 1
                                            NNP = NNP + ProfitP
                                        Else
                                            SigAnt = ""
                                        End If
                                        cntSim += 1
                                    End If
                                End If
                                RealPriceSigPre = PriceSig
                                cnt1 = cnt1 + 1
                            End If

                            'TRADE<<<<<<<<<<<<<<

                        Next

                        Dim allNum As Integer = CInt(NW + NN)
                        Dim NWPT_NNPT As Decimal = 0
                        Dim NWP_NNP As Decimal = 0
                        Dim PL_AverageAll As Decimal = 0
                        Dim NWPTNNPT As Decimal = 0
                        Dim PL_AverageAllPercent As Decimal = 0
                        If NW <> 0 Then
                            NWP_NNP = NWP / NW
                        End If
                        If NN <> 0 Then
                            NWPT_NNPT = NNP / NN
                        End If
                        NWPTNNPT = NWP + NNP
                        If allNum <> 0 Then
                            PL_AverageAll = NWPTNNPT / allNum
                        End If

                        If PL_AverageAll > Me.MaxValue Then
                            Me.MaxValue = PL_AverageAll
                        End If

                        ''percentReturn
                        Dim percentReturn As Decimal = 0
                        If NW + NN <> 0 Then
                            ' Same weighting as in the two-parameter branch, with the win and loss
                            ' shares as percentages of the scored trades.
                            percentReturn = (((NW * 100) / (NW + NN)) * NWP_NNP) + (((NN * 100) / (NW + NN)) * NWPT_NNPT)
                        End If
                        'SIGNAL RESULT>>>>>>>>
                        SIMTMP.NumWin = CInt(NW)
                        SIMTMP.NumLoss = CInt(NN)
                        SIMTMP.AvgProfit = NWP_NNP
                        SIMTMP.PercentProfit = NWP
                        SIMTMP.AvgLoss = NWPT_NNPT
                        SIMTMP.PercentLoss = NNP
                        SIMTMP.PL = NWPTNNPT
                        SIMTMP.AvgPL = PL_AverageAll

                        SIMTMP.PReturn = percentReturn
                        ' One result per period value, in ascending order of j.
                        Me.SimulateResults.Add(SIMTMP)

                    End If

                    RaiseEvent ProgressChanged("Progess " & Format(cntProgress / cnt, "##0%") & " (" & cntProgress & " of " & cnt & ")")
                    Me.ExecuteTime = (Now.Ticks - Me.StartTicks) / 10000000
                    Ind.Dispose()
                Next

            End If

            ' Reached only when every run has finished without an exception.
            RaiseEvent Completed()

        Catch ex As Exception
            ' Logs the declaring type, the method, the message and the line number reported by
            ' GetErrorLineNumber. The results added before the failure stay in SimulateResults.
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

End Class
