' Fetches an overlay symbol's chart data from a web service and loads it into the active chart.
' ReturnValue stores the key, command and parameter in fields and starts bgWorker, whose DoWork
' issues the asynchronous service call with them. When the reply arrives, Ws_ReturnValueCompleted
' decompresses it if needed, logs its start through SendLog and passes it to DataProcess.
' DataProcess splits the '#'-separated reply into fields that set chart and proxy properties,
' stores the records in ActiveProxy, reads a range back into ActiveChart's data slot, and ends by
' refreshing indicators and the chart control. MainChart, ActiveChart and ActiveProxy are
' dereferenced throughout, so they must be set before a reply is processed.
Imports TorneRel.Libraries.TechnicalAnalysis
Imports TorneRel.Libraries.Compression
Imports TorneRel.Libraries.WebService
Public Class frmDownloadManagerOverlay


    ''' <summary>
    ''' Chart owner whose settings (compression, key, server date, cache names) and price fields
    ''' DataProcess reads and writes; its RefreshIndicator and UpdateAX run after each reply.
    ''' </summary>
    Public MainChart As StockChart
    ''' <summary>
    ''' Web service proxy; WithEvents lets Ws_ReturnValueCompleted receive its completion event.
    ''' </summary>
    Public WithEvents Ws As New wsRef.Service
    ''' <summary>
    ''' Chart that receives the parsed reply; its DataIndex picks the Data slot the records are
    ''' loaded into.
    ''' </summary>
    Public ActiveChart As Chart
    Private ActiveStatus As Status
    ''' <summary>
    ''' Holds the downloaded records and details for ActiveChart's symbol and answers range queries
    ''' that become ActiveChart.ProxyString.
    ''' </summary>
    Public ActiveProxy As Proxy
    ''' <summary>
    ''' Reset to 0 after each reply that reaches the end of processing.
    ''' </summary>
    Public LastActiveProxyStartDate As Long = 0
    ''' <summary>
    ''' The key, command and parameter are kept here because bgWorker_DoWork runs later and has no
    ''' arguments of its own to carry them.
    ''' </summary>
    Dim mKeyAuth As String
    Dim mCmd As String
    Dim mParam As String
    ''' <summary>
    ''' Passed unchanged to MainChart.RefreshIndicator when processing ends.
    ''' </summary>
    Public ObjectPropRef As Technical
    ''' <summary>
    ''' The fields are set before RunWorkerAsync because the worker reads them once it starts. Ws is
    ''' first asked to cancel a pending call whose user state is Nothing. If bgWorker is still busy,
    ''' RunWorkerAsync throws, and the error is only logged, so that request is dropped.
    ''' </summary>
    Public Sub ReturnValue(ByVal KeyAuth As String, ByVal Cmd As String, ByVal Param As String)
        Try

            mKeyAuth = KeyAuth
            mCmd = Cmd
            mParam = Param
            Ws.CancelAsync(Nothing)
            bgWorker.RunWorkerAsync()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Runs when the service call finishes. A busy DataProcessWorker is asked to cancel, but the
    ''' reply is then processed here by calling DataProcess directly, not through that worker. The
    ''' Finally clears frmMainApp.IsWsLoading on every path, including failures.
    ''' </summary>
    Private Sub Ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles Ws.ReturnValueCompleted
        Dim LogText As String = ""
        Try

            If DataProcessWorker.IsBusy Then DataProcessWorker.CancelAsync()
            Dim ResultString As String = e.Result

            ' With compressed transfer the reply is unpacked as UTF-8 text, using
            ' MainChart.KeyAuth as the passphrase, so the key must match the one the server used.
            If MainChart.UsingCompressionTransfer Then
                Dim oCompressString As New CompressString(System.Text.Encoding.GetEncoding("utf-8"))
                oCompressString.Passphrase = MainChart.KeyAuth
                oCompressString.Compressed = e.Result
                ResultString = oCompressString.UnCompressed
                oCompressString = Nothing
            End If


            ' Only a prefix is logged: a 200-character reply logs its first 150 characters, while
            ' a 155-character reply is logged whole, because the cut applies only from 160
            ' characters up.
            If ResultString <> "" AndAlso ResultString.Length >= 160 Then
                LogText = ResultString.Substring(0, 150)
            Else
                LogText = ResultString
            End If

            RaiseEvent SendLog("Send Log Completed, " & LogText)

            DataProcess(ResultString)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        Finally
            frmMainApp.IsWsLoading = False
        End Try


    End Sub


    ''' <summary>
    ''' Worker entry that runs DataProcess on the text passed as the worker's argument; errors are
    ''' logged, not rethrown.
    ''' </summary>
    Private Sub DataProcessWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles DataProcessWorker.DoWork
        Try
            DataProcess(e.Argument)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    Public Delegate Sub D_DataProcess(ByVal Text As String)

    ''' <summary>
    ''' The reply is '#'-separated: field 0 holds '|'-separated records, fields 1 to 13 hold symbol
    ''' details and fields 17 to 23 hold prices. The outer Finally refreshes the chart on every
    ''' exit, including Exit Sub and Return.
    ''' </summary>
    Public Sub DataProcess(ByVal Text As String)
        Try

            Dim arrString() As String
            Dim ResultString As String
            Dim strData As String
            Dim TextResult As String
            Dim tempFirstRecord As Boolean
            Dim MaxProxyCount As Integer
            Try
                TextResult = Text
                strData = ""
                tempFirstRecord = False

                ' An empty reply or a lone "#" skips all parsing and goes straight to the refresh.
                ' Any other reply needs at least one "#", because field 1 is read next, and a
                ' missing field 1 raises an error that the Catch logs.
                If TextResult <> "" AndAlso TextResult <> "#" Then
                    ResultString = TextResult
                    arrString = ResultString.Split("#")

                    If arrString(1) <> "" Then
                        ' For example, field 1 "ABC" with PeriodTypeString "Daily" gives the title
                        ' "ABC [Daily]". When field 1 is empty, the proxy's own title is used if
                        ' it has one.
                        ActiveChart.Title = String.Format("{0} [{1}]", arrString(1), ActiveChart.PeriodTypeString)

                    ElseIf ActiveProxy.Title <> "" Then

                        ActiveChart.Title = ActiveProxy.Title
                    End If

                    ' Fields 2 to 6 share one rule: a field that is absent resets the value to its
                    ' default, while a field that is present but empty leaves the earlier value in
                    ' place.
                    If arrString.GetUpperBound(0) >= 2 Then
                        If arrString(2) <> "" Then
                            ActiveChart.ActiveSymbolBroadcastIndex = arrString(2)
                        End If
                    Else
                        ActiveChart.ActiveSymbolBroadcastIndex = 0
                    End If

                    If arrString.GetUpperBound(0) >= 3 Then
                        If arrString(3) <> "" Then
                            ActiveChart.ActiveSymbolType = arrString(3)
                        End If
                    Else
                        ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolUnknown
                    End If

                    If arrString.GetUpperBound(0) >= 4 Then
                        If arrString(4) <> "" Then
                            ActiveChart.BoardLot = arrString(4)
                        End If
                    Else
                        ActiveChart.BoardLot = Decimal.One
                    End If

                    If arrString.GetUpperBound(0) >= 5 Then
                        If arrString(5) <> "" Then
                            ActiveChart.Multiplier = arrString(5)
                        End If
                    Else
                        ActiveChart.Multiplier = Decimal.One
                    End If

                    If arrString.GetUpperBound(0) >= 6 Then
                        If arrString(6) <> "" Then
                            ActiveChart.ConversionRatio = arrString(6)
                        End If
                    Else
                        ActiveChart.ConversionRatio = 1
                    End If

                    If arrString.GetUpperBound(0) >= 7 AndAlso arrString(7) <> "" Then
                        ActiveChart.ReferredSymbol = arrString(7)
                    End If

                    ' The event timestamp falls back to the main chart's server date. The log line
                    ' shows the timestamp without its last three characters, so a value shorter
                    ' than three characters throws there.
                    If arrString.GetUpperBound(0) >= 8 AndAlso arrString(8) <> "" Then
                        ActiveProxy.LastEventTimestamp = arrString(8)
                        RaiseEvent SendLog("หุ้นนี้มี Events = " & ActiveProxy.LastEventTimestamp.Substring(0, ActiveProxy.LastEventTimestamp.Length - 3))

                    Else
                        ActiveProxy.LastEventTimestamp = MainChart.ServerDate
                    End If
                    tempFirstRecord = False

                    If arrString.GetUpperBound(0) >= 11 AndAlso arrString(11) <> "" Then
                        ActiveProxy.TradingDate = arrString(11)
                    Else
                        ActiveProxy.TradingDate = ActiveChart.ServerDate
                    End If

                    ' A non-empty field 12 sets the underlying symbol on both chart and proxy and
                    ' clears LastUnderlying. If the field is absent, only the proxy's value is
                    ' cleared.
                    If arrString.GetUpperBound(0) >= 12 Then
                        If arrString(12) <> "" Then
                            ActiveChart.UnderlyingSymbol = arrString(12)
                            ActiveChart.LastUnderlying = ""
                            ActiveProxy.UnderlyingSymbol = arrString(12)
                        Else
                            ActiveChart.UnderlyingSymbol = ""
                            ActiveChart.LastUnderlying = ""
                            ActiveProxy.UnderlyingSymbol = ""
                        End If

                    Else
                        ActiveProxy.UnderlyingSymbol = ""
                    End If

                    If arrString.GetUpperBound(0) >= 13 Then
                        If arrString(13) <> "" Then
                            ActiveChart.EPS_Value = arrString(13)
                        Else
                            ActiveChart.EPS_Value = ""
                        End If

                    Else
                        ActiveChart.EPS_Value = ""
                    End If

                    Try
                        Dim sb As New System.Text.StringBuilder
                        ' Records are rebuilt from last to first, so their order is reversed. A
                        ' record with fewer than 8 or fewer than 10 comma fields is padded with
                        ' empty fields and a "0.00" field. The first record visited with 10 or
                        ' more fields stops the loop. If nothing was padded before that point, the
                        ' raw field 0 is kept. Otherwise the padded text built so far replaces it.
                        Dim arrRecords() As String = arrString(0).Split("|")
                        RaiseEvent SendLog("GetWS arrRecords(0)=" & arrRecords.GetLength(0) & " Record ")
                        For iCount As Integer = arrRecords.GetLength(0) - 1 To 0 Step -1
                            If arrRecords(iCount) <> "" Then
                                If arrRecords(iCount).Split(",").Length < 8 Then
                                    sb.Append(arrRecords(iCount))
                                    sb.Append(",,,,,,,0.00,,,,,,,,,,,,,,,,,,,,,,,,|")
                                ElseIf arrRecords(iCount).Split(",").Length < 10 Then

                                    sb.Append(arrRecords(iCount))
                                    sb.Append(",,,,,0.00,,,,,,,,,,,,,,,,,,,,,,,,,,|")
                                Else
                                    strData = arrString(0)
                                    Exit For
                                End If
                            End If
                        Next
                        If sb.Length > 0 Then
                            strData = sb.ToString
                        End If
                        sb = Nothing

                        GC.Collect()

                    Catch ex As Exception

                    End Try

                    ' A reply of exactly "######" splits into seven empty fields. It still reaches
                    ' UpdateProxyData, with empty data, so the proxy is updated even when no
                    ' records came back.
                    If strData <> "" OrElse ResultString = "######" Then

                        ' The cache file name is set before UpdateProxyData, which runs with it. A
                        ' failure there is logged, and the proxy details are still updated
                        ' afterwards.
                        ActiveProxy.Filename = MainChart.CacheFilenameOverlay(ActiveChart.ActiveSymbol)
                        Try
                            ActiveProxy.UpdateProxyData(strData, True)
                        Catch ex As Exception
                            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
                        End Try
                        ActiveProxy.UpdateProxyDetail(ActiveChart.Title, ActiveChart.ActiveSymbolBroadcastIndex, ActiveChart.ActiveSymbolType, ActiveChart.Multiplier, ActiveChart.ConversionRatio, ActiveChart.StartDate, ActiveChart.EndDate)

                    End If

                    ' Prices are zeroed first, so a reply with fewer than 21 fields leaves them at
                    ' 0. Ceiling, floor and IPO prices are not zeroed and keep their earlier
                    ' values when their fields are absent.
                    MainChart.LastPrice = 0
                    MainChart.Chg = 0
                    MainChart.PChg = 0
                    MainChart.PrevPrice = 0

                    If arrString.Length >= 21 Then
                        MainChart.LastPrice = arrString(17)
                        MainChart.PrevPrice = arrString(18)
                        MainChart.Chg = arrString(19)
                        MainChart.PChg = arrString(20)
                        If arrString.Length >= 22 Then
                            MainChart.CeilingPrice = arrString(21)
                        End If
                        If arrString.Length >= 23 Then
                            MainChart.FloorPrice = arrString(22)
                        End If
                        If arrString.Length >= 24 Then
                            MainChart.IPOPrice = arrString(23)
                        End If

                    End If

                    ' With no proxy records and exactly one symbol, Exit Sub skips the rest, but
                    ' the Finally still refreshes the chart.
                    If ActiveProxy.GetDataItemCount > 0 Then
                        Dim endDate, startDate As String
                        startDate = ActiveChart.StartDate
                        endDate = ActiveChart.EndDate
                        ' Intraday and minute periods get times appended, so that the end date
                        ' covers its whole day, from " 00:00:00" to " 23:59:59".
                        If ActiveChart.PeriodType = Chart.Period.Intraday OrElse ActiveChart.PeriodType = Chart.Period.Minute Then
                            startDate &= " 00:00:00"
                            endDate &= " 23:59:59"
                        End If
                        ' The record count is capped by the chart's limit unless the user is
                        ' compressing the timescale. For example, 500 display records against a
                        ' limit of 300 gives 300.
                        MaxProxyCount = MainChart.ActiveProxy.DisplayRecords
                        If (Not ActiveChart.userCompressingTimescale) AndAlso MaxProxyCount > MainChart.ActiveChart.GetMaxLimitRecord Then
                            MaxProxyCount = MainChart.ActiveChart.GetMaxLimitRecord
                        End If

                        ' The three sources are chosen the same way in every branch: the default
                        ' record count when the chart always shows it and the user has not changed
                        ' the period; the current record count plus the compress limit while
                        ' compressing; otherwise the date range. Only multi-symbol charts of the
                        ' listed symbol types pass True as the last argument for the count and
                        ' date-range calls.
                        If ActiveChart.Symbols.Count > 1 Then
                            If ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolSET OrElse
                                ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolTFEX OrElse
                                ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolTFEXContinue OrElse
                                ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolTFEXInterest OrElse
                                ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolTFEXInterestContinue OrElse
                                ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolIndustry OrElse
                                ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolIndustryMAI OrElse
                                ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolSector OrElse
                                ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolCommodities OrElse
                                ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolForeignExchange OrElse
                                ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolForeignIndex OrElse
                                ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolSETV OrElse
                                ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolFormula OrElse
                                ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolTFEXV Then

                                If ActiveChart.AlwayDisplayDefaultRecord AndAlso Not ActiveChart.userChangePeriod Then
                                    ActiveChart.ProxyString = ActiveProxy.GetProxyStringByRecords(MaxProxyCount, True)
                                ElseIf ActiveChart.userCompressingTimescale Then
                                    ActiveChart.ProxyString = ActiveProxy.GetProxyStringByRecords(ActiveChart.Data.Item(0).GetRecordCount + ActiveChart.GetLimitCompressRecord, False)
                                Else
                                    ActiveChart.ProxyString = ActiveProxy.GetProxyString(startDate, endDate, True)
                                End If

                            Else
                                If ActiveChart.AlwayDisplayDefaultRecord AndAlso Not ActiveChart.userChangePeriod Then
                                    ActiveChart.ProxyString = ActiveProxy.GetProxyStringByRecords(MaxProxyCount, False)
                                ElseIf ActiveChart.userCompressingTimescale Then
                                    ActiveChart.ProxyString = ActiveProxy.GetProxyStringByRecords(ActiveChart.Data.Item(0).GetRecordCount + ActiveChart.GetLimitCompressRecord, False)
                                Else
                                    ActiveChart.ProxyString = ActiveProxy.GetProxyString(startDate, endDate, False)
                                End If
                            End If
                        Else
                            If ActiveChart.AlwayDisplayDefaultRecord AndAlso Not ActiveChart.userChangePeriod Then
                                ActiveChart.ProxyString = ActiveProxy.GetProxyStringByRecords(MaxProxyCount, False)
                            ElseIf ActiveChart.userCompressingTimescale Then
                                ActiveChart.ProxyString = ActiveProxy.GetProxyStringByRecords(ActiveChart.Data.Item(0).GetRecordCount + ActiveChart.GetLimitCompressRecord, False)
                            Else
                                ActiveChart.ProxyString = ActiveProxy.GetProxyString(startDate, endDate, False)
                            End If
                        End If

                    ElseIf ActiveChart.Symbols.Count = 1 Then
                        Exit Sub
                    End If

                    ' Adds a single slot to Data, DataPChg and DataPChgTic together, so DataIndex
                    ' may be at most one past the current end of Data.
                    If ActiveChart.Data.Count <= ActiveChart.DataIndex Then
                        ActiveChart.Data.Add(Nothing)
                        ActiveChart.DataPChg.Add(Nothing)
                        ActiveChart.DataPChgTic.Add(Nothing)
                    End If


                    If ActiveChart.Data(ActiveChart.DataIndex) Is Nothing Then
                        ActiveChart.Data(ActiveChart.DataIndex) = New Database
                    End If
                    ' An overlaid symbol's records of the range become its data, on the dates of the
                    ' main chart's bars, with their percent-change copies.
                    If ActiveChart IsNot MainChart.ActiveChart AndAlso ActiveChart.ProxyString <> "" Then
                        ActiveChart.Data(ActiveChart.DataIndex).OpenDatabase(ActiveChart.ProxyString, ",", MainChart.ActiveChart.Data(0))
                        ActiveChart.CalculateScalePChg(ActiveChart.DataIndex, True, False)
                        ActiveChart.CalculateScalePChg(ActiveChart.DataIndex, False, True)
                    End If

                    Dim GraphIndex As Integer


                    If ActiveChart.Data(0).GetRecordCount <> 0 AndAlso ActiveChart.userCompressingTimescale Then
                        GraphIndex = ActiveChart.Data(0).GetRecordCount
                    End If

                    ' For example, 300 records in Data(0) against 250 in the chart control gives
                    ' InsertRecords of 50. Outside compression or period changes it is 0.
                    If ActiveChart.userCompressingTimescale OrElse ActiveChart.userChangePeriod Then
                        ActiveChart.InsertRecords = ActiveChart.Data(0).GetRecordCount - MainChart.AxStockChartX1.RecordCount
                    Else
                        ActiveChart.InsertRecords = 0
                    End If

                    ActiveChart.UpdateMaxDisplayRecord()

                    LastActiveProxyStartDate = 0

                    ' When more symbols are still to load (DataIndex below the last index),
                    ' processing returns early. The Finally refresh still runs.
                    If strData = "" AndAlso ActiveChart.ProxyString = "" Then

                        If ActiveChart.DataIndex < ActiveChart.Symbols.Count - 1 Then
                            Return
                        End If

                    ElseIf ActiveChart.Symbols.Count > 1 AndAlso ActiveChart.DataIndex < ActiveChart.Symbols.Count - 1 Then
                        Return
                    End If

                ElseIf ActiveChart.DataIndex = ActiveChart.Symbols.Count - 1 AndAlso ActiveChart.Symbols.Count > 1 Then

                ElseIf ActiveChart.DataIndex > ActiveChart.Symbols.Count - 1 Then

                End If

            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)

                ' After a logged error, the same early return applies while DataIndex is not the
                ' last symbol's index.
                If ActiveChart.DataIndex < ActiveChart.Symbols.Count - 1 Then
                    Return
                End If
            End Try


        Finally

            ' Runs after every call, whether it succeeded, failed or returned early, so indicators
            ' and the chart control always reflect whatever data was loaded.
            MainChart.RefreshIndicator(ObjectPropRef, False, False, True, True, False)
            MainChart.UpdateAX()

        End Try
    End Sub

    ''' <summary>
    ''' Raised with progress text, namely the completion log, record counts and event notices, for a
    ''' listener to record.
    ''' </summary>
    Public Event SendLog(ByVal param As String)

    ''' <summary>
    ''' Starts the asynchronous service call with the stored fields. The reply comes back through
    ''' Ws_ReturnValueCompleted, not through this worker's completion.
    ''' </summary>
    Private Sub bgWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgWorker.DoWork
        Try
            Ws.ReturnValueAsync(mKeyAuth, mCmd, mParam)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
End Class
