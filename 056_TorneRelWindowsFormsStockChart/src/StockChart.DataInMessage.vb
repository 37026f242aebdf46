' Takes one broadcast market-data message and folds it into the last bar of the chart's single
' active series. The message-type switch pulls out a price, a per-message volume and value,
' cumulative volume and value, and a timestamp. The period switch then decides whether those
' figures start a new bar or merge into the current one. The result is written to the record set
' and the chart control, and indicators, open data forms and listeners are refreshed.
' RecordTimestamp, RecordOpen, RecordAccVolume, RecordAccValue, LastAccVolume and LastAccValue
' carry state from one call to the next.
Imports System.Drawing.Printing
Imports TorneRel.Libraries.BroadcastMsg.Message
Imports TorneRel.Libraries.TechnicalAnalysis.Technical
Imports System.Runtime.InteropServices
Imports System.Threading

Partial Public Class StockChart
    Inherits System.Windows.Forms.UserControl

#Region "DataIn"
    ''' <summary>
    ''' Entry point for each incoming message. nMessage supplies every field, chosen by its MsgType.
    ''' Text is used only in the outer error log. Every Exit Sub inside the outer Try still runs the
    ''' Finally block. That block clears doDataIn and makes the chart control visible again, so an
    ''' early return never leaves the control hidden.
    ''' </summary>
    Public Sub DataInMessage(ByVal nMessage As TorneRel.Libraries.BroadcastMsg.Message, ByVal Text As String)
        Try
            ' Runs before any of the guards below, so it happens even for messages that are later
            ' ignored because of multiple symbols, template loading or a symbol mismatch.
            Call Me.CheckSynServerDate()

            ' Raised for the whole call and cleared on every exit path, including the Catch and
            ' Finally blocks.
            doDataIn = True

            Dim dataIn As String = Text
            ' Gate for the bar update further down. Only a case that recognises the message for
            ' the current symbol type sets it. A message that leaves it False still updates the
            ' Realtime fields, then does nothing more.
            Dim dobNotValue As Boolean = False
            Dim strSymbol As String = ""
            Dim NewLastPrice As Single = 0.0
            Dim OpenPrice As Single = 0.0
            Dim LowPrice As Single = 0.0
            Dim HighPrice As Single = 0.0
            Dim allocateBuy As Decimal = 0.0
            Dim AccVolumeBid As Decimal = 0.0
            Dim AccVolumeOffer As Decimal = 0.0
            Dim AccValueBid As Decimal = 0.0
            Dim AccValueOffer As Decimal = 0.0
            Dim allocateSell As Decimal = 0.0
            Dim OpenInterest As Single = 0
            Dim Settled As Single = 0
            Dim Timestamp As String = ""
            ' Both flags start True. Only the update-existing-bar path can clear doChangedOHLC,
            ' when the close is unchanged. Both values are passed to RefreshIndicator and copied
            ' into the same-named fields.
            Dim doChangedOHLC As Boolean = True
            Dim doChangedVolValue As Boolean = True

            ' Live updates apply only to a chart with one symbol. Comparison charts with more
            ' symbols return at once.
            If ActiveChart.Symbols.Count > 1 Then
                doDataIn = False
                Exit Sub
            End If

            ' While a template is loading the series may be rebuilt, so incoming ticks are dropped
            ' rather than written into a half-built record set.
            If LoadingTemplate = True OrElse userLoadTemplate = True Then
                doDataIn = False
                Exit Sub
            End If

            ' The record set comes from the series at DataIndex, while RecordCount is read from
            ' series 0. RecordCount - 1 is the last-record index used by the seeding below and by
            ' the news and industry branches.
            Dim AxRecordSet As TorneRel.Libraries.TechnicalAnalysis.Recordset = ActiveChart.Data(ActiveChart.DataIndex).GetRecordSet

            Dim RecordCount As Integer = ActiveChart.Data(0).GetRecordCount

            Dim fldClose_Volume As TorneRel.Libraries.TechnicalAnalysis.Field = Nothing
            Dim fldClose_Volume_Ex As TorneRel.Libraries.TechnicalAnalysis.Field = Nothing
            Dim fldClose_Date As TorneRel.Libraries.TechnicalAnalysis.Field = Nothing
            ' A zero RecordAccVolume is treated as "not yet known" and reloaded from the last
            ' stored Volume, so it is re-read on each call while it stays zero. NULL_VALUE is
            ' mapped to 0 so it never enters the sums below.
            If RecordAccVolume = 0 Then
                fldClose_Volume = AxRecordSet.GetField("Volume")
                RecordAccVolume = fldClose_Volume.GetValue(RecordCount - 1)
                If RecordAccVolume = TorneRel.Libraries.TechnicalAnalysis.Technical.NULL_VALUE Then
                    RecordAccVolume = 0
                End If
            End If
            ' Same seeding for the accumulated value, from the last record's Value column, with
            ' NULL_VALUE mapped to 0.
            If RecordAccValue = 0 Then
                fldClose_Volume_Ex = AxRecordSet.GetField("Value")
                RecordAccValue = fldClose_Volume_Ex.GetValue(RecordCount - 1)
                If RecordAccValue = TorneRel.Libraries.TechnicalAnalysis.Technical.NULL_VALUE Then
                    RecordAccValue = 0
                End If
            End If
            ' An empty RecordTimestamp is seeded from the last Date item. The period logic needs a
            ' stored timestamp to compare each new message against.
            If RecordTimestamp = "" Then
                fldClose_Date = AxRecordSet.GetField("Date")
                RecordTimestamp = fldClose_Date.Items(RecordCount - 1)
            End If

            ' Each case fills the locals for one message type. NH, TPB, TPS and 3P finish their
            ' own work and return. Any type not listed falls through with dobNotValue still False.
            Select Case nMessage.MsgType
                Case "NH"
                    Dim i As Integer = 0
                    ' The context field is a semicolon-separated list of tokens. Only the exact
                    ' tokens "6700" and "7300" are acted on.
                    Dim strData As String = nMessage.GetValue(NEWS_NH.FIELD_context)

                    Dim strDataSplit() As String = strData.Split(";")

                    Dim bHotnews As Boolean = False
                    Dim bExclusive As Boolean = False

                    ' Each matching token writes 1 into the flag column of the last record.
                    ' Several matches still write the same value to the same record.
                    For i = 0 To strDataSplit.GetUpperBound(0)
                        If strDataSplit(i) = "6700" Then	'Hotnews
                            AxRecordSet.GetField("Hotnews").SetValue(RecordCount - 1, 1)
                            bHotnews = True
                        ElseIf strDataSplit(i) = "7300" Then 'Exclusive
                            AxRecordSet.GetField("Exclusive").SetValue(RecordCount - 1, 1)
                            bExclusive = True
                        End If
                    Next i

                    ' The generic News marker is written only when neither flag was set and
                    ' AllowNewsIR is on.
                    If bHotnews = False AndAlso bExclusive = False AndAlso AllowNewsIR = True Then 'News Announce
                        AxRecordSet.GetField("News").SetValue(RecordCount - 1, 1)
                    End If

                    ' Each news-type indicator is made the selected one before RefreshIndicator
                    ' runs. Other indicators are left alone, since only marker columns changed.
                    For Each tmpIndicator As Indicator In ActiveChart.Indicators
                        Select Case CType(tmpIndicator.ObjProperty, TorneRel.Libraries.TechnicalAnalysis.Technical).Symbol.ToUpper
                            Case "NEWS", "HOTNEWS", "EXCLUSIVE"
                                ActiveChart.SelectedIndicatorIndex = ActiveChart.Indicators.IndexOf(tmpIndicator)
                                RefreshIndicator(CType(tmpIndicator.ObjProperty, TorneRel.Libraries.TechnicalAnalysis.Technical), True, False, True, True, False)
                        End Select
                    Next tmpIndicator

                    doDataIn = False
                    ' This is the only branch that sets Queue.GetDeQueue before returning. The
                    ' price and bar logic below never runs for NH.
                    Queue.GetDeQueue = True
                    Exit Sub
                Case "LE"

                    ' Trade messages are used only for the SymbolSET, SymbolTFEX and
                    ' SymbolTFEXContinue types. For other types the price stays 0 and the method
                    ' returns at the zero-price check.
                    If ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolSET OrElse _
                        ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolTFEX OrElse _
                        ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolTFEXContinue Then

                        dobNotValue = True

                        strSymbol = nMessage.GetValue(SET_LE.FIELD_symbol)
                        NewLastPrice = CSng(nMessage.GetValue(SET_LE.FIELD_lprice))
                        ' The vol field (this trade's volume) goes into AccVolumeOffer, and the
                        ' cumulative accvol into AccVolumeBid. The same per-message versus
                        ' cumulative split is used by every case below.
                        AccVolumeOffer = CDec(nMessage.GetValue(SET_LE.FIELD_vol))
                        AccVolumeBid = CDec(nMessage.GetValue(SET_LE.FIELD_accvol))
                        AccValueBid = CDec(nMessage.GetValue(SET_LE.FIELD_accval))

                        ' The first trade seen, with LastAccValue still 0, has its value estimated
                        ' as price times volume: 12.5 × 400 = 5,000. After that it is the rise in
                        ' cumulative value, for example 1,005,000 − 1,000,000 = 5,000.
                        If LastAccValue = 0 Then
                            AccValueOffer = CDec(NewLastPrice) * AccVolumeOffer
                        Else
                            AccValueOffer = AccValueBid - LastAccValue
                        End If

                        ' In simulation the message carries its own open, high, low and full time.
                        ' Live data carries only a time of day. That time is prefixed with
                        ' strMaxTimestampDRx, or with ActiveProxy.TradingDate when that string is
                        ' empty.
                        If doSimulated = True Then
                            HighPrice = CSng(nMessage.GetValue(SET_LE.FIELD_high))
                            LowPrice = CSng(nMessage.GetValue(SET_LE.FIELD_low))
                            OpenPrice = CSng(nMessage.GetValue(SET_LE.FIELD_oprice))
                            Timestamp = nMessage.GetValue(SET_LE.FIELD_time)
                        Else
                            Dim tmpTradingDate As String = strMaxTimestampDRx
                            If tmpTradingDate = "" Then
                                tmpTradingDate = ActiveProxy.TradingDate
                            End If

                            Timestamp = String.Format("{0} {1}", tmpTradingDate, nMessage.GetValue(SET_LE.FIELD_time))
                        End If

                        ' Fills the control's quote fields from the message. The change and
                        ' percent change may be replaced just below.
                        LastPrice = NewLastPrice
                        Chg = CDbl(nMessage.GetValue(SET_LE.FIELD_change))
                        PChg = CDbl(nMessage.GetValue(SET_LE.FIELD_pchange))

                        ' With no previous price but a known IPO price, change is measured from
                        ' the IPO price. For IPO 10 and last 12, Chg = 2 and PChg = 2 × 100 / 10 =
                        ' 20. A last price of 0 sets both to 0.
                        If PrevPrice = 0 AndAlso IPOPrice <> 0 Then
                            If LastPrice <> 0 Then
                                Chg = LastPrice - IPOPrice
                                If Chg <> 0 Then
                                    PChg = (Chg * 100) / IPOPrice
                                Else
                                    PChg = 0
                                End If
                            Else 'Suspend
                                Chg = 0
                                PChg = 0
                            End If
                        End If
                    End If

                Case "IU"
                    ' Cumulative volume is divided by 1000 as a Double, turned into a string, then
                    ' parsed as Decimal. "2500000" becomes 2500.
                    AccVolumeBid = Decimal.Parse(CType((CDbl(nMessage.GetValue(SET_IU.FIELD_accvol)) / 1000), String))
                    AccValueBid = Decimal.Parse(nMessage.GetValue(SET_IU.FIELD_accval))

                    ' The index is taken only when both cumulative figures are positive. The
                    ' per-message increments are the differences from LastAccVolume and
                    ' LastAccValue, which the end of this method sets from the previous message's
                    ' cumulative figures. For example, 2,500 − 2,480 gives 20.
                    If ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolSETIndex AndAlso AccVolumeBid > 0 AndAlso AccValueBid > 0 Then
                        strSymbol = "SET"
                        NewLastPrice = nMessage.GetValue(SET_IU.FIELD_Index)
                        AccVolumeOffer = AccVolumeBid - LastAccVolume
                        AccValueOffer = AccValueBid - LastAccValue
                        ' The feed's time is normalised to HH:mm:ss and prefixed with TradingDate,
                        ' producing the "date time" string the period logic parses.
                        Timestamp = String.Format("{0} {1}", ActiveProxy.TradingDate, Format(CDate(nMessage.GetValue(SET_IU.FIELD_time)), "HH:mm:ss"))
                        dobNotValue = True
                    End If
                Case "MIU"
                    AccVolumeBid = Decimal.Parse(CType((CDbl(nMessage.GetValue(SET_MIU.FIELD_accvol)) / 1000), String))
                    AccValueBid = Decimal.Parse(nMessage.GetValue(SET_MIU.FIELD_accval))

                    ' The same handling as IU, for the SymbolMAIIndex type, under the fixed symbol
                    ' "MAI".
                    If ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolMAIIndex AndAlso AccVolumeBid > 0 AndAlso AccValueBid > 0 Then
                        strSymbol = "MAI"
                        NewLastPrice = nMessage.GetValue(SET_MIU.FIELD_Index)
                        AccVolumeOffer = AccVolumeBid - LastAccVolume
                        AccValueOffer = AccValueBid - LastAccValue
                        Timestamp = String.Format("{0} {1}", ActiveProxy.TradingDate, Format(CDate(nMessage.GetValue(SET_MIU.FIELD_time)), "HH:mm:ss"))
                        ' Unlike IU, this case also needs a positive volume increment. A message
                        ' with no new volume never marks the bar for update.
                        If AccVolumeOffer > 0 Then
                            dobNotValue = True
                        End If
                    End If

                Case "IS"
                    ' The group number picks the fixed symbol name used in the membership check
                    ' later. Groups 86, 81 and 80 take configurable names, and any other group
                    ' leaves strSymbol empty.
                    Dim indexGroup As Integer = CInt(nMessage.GetValue(SET_IS.FIELD_index_group))

                    If indexGroup = 95 _
                        OrElse indexGroup = 90 _
                        OrElse indexGroup = 88 _
                        OrElse indexGroup = 89 _
                        OrElse indexGroup = 87 _
                        OrElse indexGroup = 86 _
                        OrElse indexGroup = 85 _
                        OrElse indexGroup = 80 _
                        OrElse indexGroup = 81 _
                        Then
                        Select Case indexGroup
                            Case 95
                                strSymbol = "SET50"
                            Case 90
                                strSymbol = "SET100"
                            Case 88
                                strSymbol = "SETHD"
                            Case 87
                                strSymbol = "SETCLMV"
                            Case 86
                                ' For group 86 the name comes from strSETTHSIUseName when
                                ' bIsSupportSETTHSIChangeName is set.
                                If bIsSupportSETTHSIChangeName = True Then
                                    strSymbol = strSETTHSIUseName
                                Else
                                    strSymbol = "SETTHSI"
                                End If
                            Case 89
                                strSymbol = "SSET"
                            Case 85
                                strSymbol = "SETWB"
                            Case 81
                                strSymbol = strSET50FFUseName
                            Case 80
                                strSymbol = strSET100FFUseName
                        End Select
                    End If

                    ' A parse failure here is logged and not rethrown. Both cumulative figures
                    ' stay 0, and processing continues with them.
                    Try
                        AccVolumeBid = New Decimal(Single.Parse(CType((CDbl(nMessage.GetValue(SET_IS.FIELD_accvol)) / 1000), String)))
                        AccValueBid = New Decimal(Single.Parse(nMessage.GetValue(SET_IS.FIELD_accval)))
                    Catch ex As Exception
                        AddErrorToLog(GetType(StockChart).ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
                    End Try

                    ' The price is read for any of the listed index types, whatever the group. The
                    ' increments are computed only for the known groups, so for other groups
                    ' AccVolumeOffer stays 0 and dobNotValue is never set.
                    If ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolSET50Index OrElse _
                        ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolSET100Index OrElse _
                        ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolSETHDIndex OrElse _
                        ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolSetCLMVIndex OrElse _
                        ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolSetTHSIIndex OrElse _
                        ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolSET50FFIndex OrElse _
                        ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolSET100FFIndex OrElse _
                        ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolSetWBIndex OrElse _
                        ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolsSETIndex Then
                        NewLastPrice = nMessage.GetValue(SET_IS.FIELD_Index)
                        If indexGroup = 95 _
                            OrElse indexGroup = 90 _
                            OrElse indexGroup = 88 _
                            OrElse indexGroup = 89 _
                            OrElse indexGroup = 87 _
                            OrElse indexGroup = 86 _
                            OrElse indexGroup = 85 _
                            OrElse indexGroup = 80 _
                            OrElse indexGroup = 81 _
                            Then
                            AccVolumeOffer = AccVolumeBid - LastAccVolume
                            AccValueOffer = AccValueBid - LastAccValue
                        End If

                        Timestamp = String.Format("{0} {1}", ActiveProxy.TradingDate, Format(CDate(nMessage.GetValue(SET_IS.FIELD_time)), "HH:mm:ss"))
                        If AccVolumeOffer > 0 Then
                            dobNotValue = True
                        End If
                    End If

                Case "IVV"
                    ' SupportIVV is set whenever this message arrives, even if the chart is not
                    ' showing an industry.
                    SupportIVV = True
                    If ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolIndustry Then

                        ' The payload holds one colon-separated entry per industry, chosen by the
                        ' 1-based ActiveSymbolBroadcastIndex. Each entry is split on "#", and
                        ' positions 1 to 4 give cumulative volume, cumulative value, volume and
                        ' value. An empty entry returns at once.
                        Dim tmpSymbol() As String = nMessage.GetValue(SET_IVV.FIELD_msg).Split(":")

                        strSymbol = ActiveChart.ActiveSymbol

                        If tmpSymbol(ActiveChart.ActiveSymbolBroadcastIndex - 1) = "" Then
                            Exit Sub
                        Else
                            AccVolumeBid = tmpSymbol(ActiveChart.ActiveSymbolBroadcastIndex - 1).Split("#")(1)
                            AccValueBid = tmpSymbol(ActiveChart.ActiveSymbolBroadcastIndex - 1).Split("#")(2)
                            AccVolumeOffer = tmpSymbol(ActiveChart.ActiveSymbolBroadcastIndex - 1).Split("#")(3)
                            AccValueOffer = tmpSymbol(ActiveChart.ActiveSymbolBroadcastIndex - 1).Split("#")(4)
                        End If

                        Dim fldClose_IVV As TorneRel.Libraries.TechnicalAnalysis.Field = Nothing
                        fldClose_IVV = AxRecordSet.GetField("Close")
                        ' These messages carry volume and value only. The price is the current
                        ' last close, so the bar's close does not change but its volume and value
                        ' do.
                        NewLastPrice = fldClose_IVV.Items(RecordCount - 1)

                        ' Unlike most cases, both date and time come from the message instead of
                        ' TradingDate.
                        Timestamp = String.Format("{0} {1}", nMessage.GetValue(SET_IVV.FIELD_date), nMessage.GetValue(SET_IVV.FIELD_time))

                        dobNotValue = True
                    End If
                Case "IV"
                    If ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolIndustry Then
                        strSymbol = ActiveChart.ActiveSymbol

                        ' Broadcast indexes 1 to 8 each read a named field. Any other index leaves
                        ' the price at 0, and the method then returns at the zero-price check.
                        If ActiveChart.ActiveSymbolBroadcastIndex = 1 Then
                            NewLastPrice = nMessage.GetValue(SET_IV.FIELD_E)
                        ElseIf ActiveChart.ActiveSymbolBroadcastIndex = 2 Then
                            NewLastPrice = nMessage.GetValue(SET_IV.FIELD_F)
                        ElseIf ActiveChart.ActiveSymbolBroadcastIndex = 3 Then
                            NewLastPrice = nMessage.GetValue(SET_IV.FIELD_G)
                        ElseIf ActiveChart.ActiveSymbolBroadcastIndex = 4 Then
                            NewLastPrice = nMessage.GetValue(SET_IV.FIELD_H)
                        ElseIf ActiveChart.ActiveSymbolBroadcastIndex = 5 Then
                            NewLastPrice = nMessage.GetValue(SET_IV.FIELD_I)
                        ElseIf ActiveChart.ActiveSymbolBroadcastIndex = 6 Then
                            NewLastPrice = nMessage.GetValue(SET_IV.FIELD_J)
                        ElseIf ActiveChart.ActiveSymbolBroadcastIndex = 7 Then
                            NewLastPrice = nMessage.GetValue(SET_IV.FIELD_K)
                        ElseIf ActiveChart.ActiveSymbolBroadcastIndex = 8 Then
                            NewLastPrice = nMessage.GetValue(SET_IV.FIELD_L)
                        End If

                        ' Price-only messages. Zero increments make the bar logic below add
                        ' nothing to volume or value.
                        AccVolumeOffer = 0
                        AccValueOffer = 0
                        AccVolumeBid = 0
                        AccValueBid = 0
                        Timestamp = String.Format("{0} {1}", ActiveProxy.TradingDate, nMessage.GetValue(SET_IV.FIELD_time))

                        dobNotValue = True
                    End If
                Case "IVM"
                    SupportIVV = True
                    If ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolIndustryMAI Then
                        ' Same layout as IVV, but the fields are read by position: 0 holds the
                        ' colon list, and 1 and 2 hold date and time.
                        Dim tmpSymbol() As String = nMessage.GetValue(0).Split(":")

                        strSymbol = ActiveChart.ActiveSymbol

                        If tmpSymbol(ActiveChart.ActiveSymbolBroadcastIndex - 1) = "" Then
                            Exit Sub
                        Else
                            AccVolumeBid = tmpSymbol(ActiveChart.ActiveSymbolBroadcastIndex - 1).Split("#")(1)
                            AccValueBid = tmpSymbol(ActiveChart.ActiveSymbolBroadcastIndex - 1).Split("#")(2)
                            AccVolumeOffer = tmpSymbol(ActiveChart.ActiveSymbolBroadcastIndex - 1).Split("#")(3)
                            AccValueOffer = tmpSymbol(ActiveChart.ActiveSymbolBroadcastIndex - 1).Split("#")(4)
                        End If

                        Dim fldClose_IVV As TorneRel.Libraries.TechnicalAnalysis.Field = Nothing
                        fldClose_IVV = AxRecordSet.GetField("Close")
                        NewLastPrice = fldClose_IVV.Items(RecordCount - 1)

                        Timestamp = String.Format("{0} {1}", nMessage.GetValue(1), nMessage.GetValue(2))

                        dobNotValue = True
                    End If
                Case "IM"
                    If ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolIndustryMAI Then
                        strSymbol = ActiveChart.ActiveSymbol

                        ' Positional fields 5 to 12 hold the prices for broadcast indexes 1 to 8.
                        ' The time is read from position 3.
                        If ActiveChart.ActiveSymbolBroadcastIndex = 1 Then
                            NewLastPrice = nMessage.GetValue(5)
                        ElseIf ActiveChart.ActiveSymbolBroadcastIndex = 2 Then
                            NewLastPrice = nMessage.GetValue(6)
                        ElseIf ActiveChart.ActiveSymbolBroadcastIndex = 3 Then
                            NewLastPrice = nMessage.GetValue(7)
                        ElseIf ActiveChart.ActiveSymbolBroadcastIndex = 4 Then
                            NewLastPrice = nMessage.GetValue(8)
                        ElseIf ActiveChart.ActiveSymbolBroadcastIndex = 5 Then
                            NewLastPrice = nMessage.GetValue(9)
                        ElseIf ActiveChart.ActiveSymbolBroadcastIndex = 6 Then
                            NewLastPrice = nMessage.GetValue(10)
                        ElseIf ActiveChart.ActiveSymbolBroadcastIndex = 7 Then
                            NewLastPrice = nMessage.GetValue(11)
                        ElseIf ActiveChart.ActiveSymbolBroadcastIndex = 8 Then
                            NewLastPrice = nMessage.GetValue(12)
                        End If

                        AccVolumeOffer = 0
                        AccValueOffer = 0
                        AccVolumeBid = 0
                        AccValueBid = 0
                        Timestamp = String.Format("{0} {1}", ActiveProxy.TradingDate, nMessage.GetValue(3))

                        dobNotValue = True
                    End If
                Case "SIV"
                    SupportSIV = True
                    If ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolSector Then
                        Try
                            ' Same colon and "#" layout as IVV, for sectors. Index and parse
                            ' errors inside this block are logged and swallowed, leaving
                            ' dobNotValue False so nothing is written.
                            Dim tmpSymbol() As String = nMessage.GetValue(SET_SIV.FIELD_M).Split(":")

                            strSymbol = ActiveChart.ActiveSymbol

                            If tmpSymbol(ActiveChart.ActiveSymbolBroadcastIndex - 1) = "" Then
                                Exit Sub
                            Else
                                AccVolumeBid = tmpSymbol(ActiveChart.ActiveSymbolBroadcastIndex - 1).Split("#")(1)
                                AccValueBid = tmpSymbol(ActiveChart.ActiveSymbolBroadcastIndex - 1).Split("#")(2)
                                AccVolumeOffer = tmpSymbol(ActiveChart.ActiveSymbolBroadcastIndex - 1).Split("#")(3)
                                AccValueOffer = tmpSymbol(ActiveChart.ActiveSymbolBroadcastIndex - 1).Split("#")(4)
                            End If

                            Dim fldClose_SIV As TorneRel.Libraries.TechnicalAnalysis.Field = Nothing
                            fldClose_SIV = AxRecordSet.GetField("Close")
                            NewLastPrice = fldClose_SIV.Items(RecordCount - 1)

                            ' A price the SI case stored for this sector replaces the last close,
                            ' so volume updates carry the latest sector price.
                            If dictTempSectorClosePrice.ContainsKey(ActiveChart.ActiveSymbolBroadcastIndex - 1) = True Then
                                NewLastPrice = dictTempSectorClosePrice(ActiveChart.ActiveSymbolBroadcastIndex - 1)
                            End If

                            Timestamp = String.Format("{0} {1}", nMessage.GetValue(SET_SIV.FIELD_D), nMessage.GetValue(SET_SIV.FIELD_E))

                            dobNotValue = True
                        Catch ex As Exception
                            AddErrorToLog(GetType(StockChart).ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
                        End Try

                    End If
                Case "SI"
                    Try
                        If ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolSector Then
                            strSymbol = ActiveChart.ActiveSymbol
                            ' The price is read from field position ActiveSymbolBroadcastIndex -
                            ' 1. The time is the second-to-last field of the raw message data.
                            NewLastPrice = nMessage.GetValue(ActiveChart.ActiveSymbolBroadcastIndex - 1)

                            AccVolumeOffer = 0
                            AccValueOffer = 0
                            AccVolumeBid = 0
                            AccValueBid = 0
                            Timestamp = String.Format("{0} {1}", ActiveProxy.TradingDate, nMessage.GetValue((nMessage.m_MsgData.Length) - 2))
                            ' Stores or overwrites the sector price under the zero-based broadcast
                            ' index, for the SIV case to read.
                            If dictTempSectorClosePrice.ContainsKey(ActiveChart.ActiveSymbolBroadcastIndex - 1) = False Then
                                dictTempSectorClosePrice.Add(ActiveChart.ActiveSymbolBroadcastIndex - 1, NewLastPrice)
                            Else
                                dictTempSectorClosePrice(ActiveChart.ActiveSymbolBroadcastIndex - 1) = NewLastPrice
                            End If
                        End If
                    Catch ex As Exception
                        AddErrorToLog(GetType(StockChart).ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
                    End Try

                Case "FRIDX"
                    If ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolForeignIndex Then
                        ' The symbol comes from the message, not the chart. Messages for other
                        ' instruments are dropped by the symbol check after the switch.
                        strSymbol = nMessage.GetValue(FOREIGN_FRIDX.FIELD_S)
                        NewLastPrice = nMessage.GetValue(FOREIGN_FRIDX.FIELD_M)

                        AccVolumeOffer = 0
                        AccValueOffer = 0
                        AccVolumeBid = 0
                        AccValueBid = 0
                        Timestamp = String.Format("{0} {1}", ActiveProxy.TradingDate, nMessage.GetValue(FOREIGN_FRIDX.FIELD_time2))

                        dobNotValue = True
                    End If
                Case "FOREX"
                    If ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolForeignExchange Then
                        strSymbol = nMessage.GetValue(FOREIGN_FOREX.FIELD_C)
                        NewLastPrice = nMessage.GetValue(FOREIGN_FOREX.FIELD_A)

                        AccVolumeOffer = 0
                        AccValueOffer = 0
                        AccVolumeBid = 0
                        AccValueBid = 0
                        Timestamp = String.Format("{0} {1}", ActiveProxy.TradingDate, nMessage.GetValue(FOREIGN_FOREX.FIELD_time))

                        dobNotValue = True
                    End If
                ' Two message-type names share one handler. As with FRIDX and FOREX, the volume
                ' figures are zeroed and only the price moves the bar.
                Case "COMM", "COMMOD"
                    If ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolCommodities Then
                        strSymbol = nMessage.GetValue(FOREIGN_COMMOD.FIELD_DS)
                        NewLastPrice = nMessage.GetValue(FOREIGN_COMMOD.FIELD_CP)

                        AccVolumeOffer = 0
                        AccValueOffer = 0
                        AccVolumeBid = 0
                        AccValueBid = 0
                        Timestamp = String.Format("{0} {1}", ActiveProxy.TradingDate, nMessage.GetValue(FOREIGN_COMMOD.FIELD_time))

                        dobNotValue = True
                    End If
                ' There is no symbol-type check here. Relevance is decided only by the symbol
                ' check after the switch. Value and the FIELD_BVR figure are divided by 1000 after
                ' Decimal parsing.
                Case "3S"
                    'TFEX
                    dobNotValue = True

                    strSymbol = nMessage.GetValue(TFEX_3S.FIELD_ID)
                    NewLastPrice = nMessage.GetValue(TFEX_3S.FIELD_S)
                    AccVolumeOffer = nMessage.GetValue(TFEX_3S.FIELD_VOL)
                    AccVolumeBid = nMessage.GetValue(TFEX_3S.FIELD_ACCVOL)
                    AccValueBid = Decimal.Parse(nMessage.GetValue(TFEX_3S.FIELD_VAL)) / 1000
                    AccValueOffer = Decimal.Parse(nMessage.GetValue(TFEX_3S.FIELD_BVR)) / 1000

                    Dim tmpTradingDate As String = strMaxTimestampDRx
                    If tmpTradingDate = "" Then
                        tmpTradingDate = ActiveProxy.TradingDate
                    End If

                    Timestamp = String.Format("{0} {1}", tmpTradingDate, nMessage.GetValue(TFEX_3S.FIELD_DATE)) 'TFEX
                ' Ignored on intraday and minute charts. On day-based periods it may move
                ' ActiveProxy.TradingDate forward when the message's date is later or none is set.
                Case "3N"
                    If ActiveChart.PeriodType = Chart.Period.Intraday OrElse _
                        ActiveChart.PeriodType = Chart.Period.Minute Then
                        Exit Sub
                    End If

                    Dim tmpTime As String = nMessage.GetValue(TFEX_3N.FIELD_date)
                    If tmpTime <> "" Then
                        If ActiveProxy.TradingDate = "" OrElse CDate(tmpTime) > CDate(ActiveProxy.TradingDate) Then
                            ActiveProxy.TradingDate = tmpTime
                        End If
                    End If

                    dobNotValue = True

                    strSymbol = nMessage.GetValue(TFEX_3N.FIELD_ID)
                    NewLastPrice = nMessage.GetValue(TFEX_3N.FIELD_S)
                    ' The price doubles as the settlement and is stored in the Settle column. The
                    ' open interest is taken from the message.
                    Settled = NewLastPrice
                    OpenInterest = nMessage.GetValue(TFEX_3N.FIELD_IP)

                    AccVolumeOffer = 0
                    AccVolumeBid = 0
                    AccValueBid = 0
                    AccValueOffer = 0
                    Timestamp = String.Format("{0} {1}", ActiveProxy.TradingDate, nMessage.GetValue(TFEX_3N.FIELD_time))
                ' Only updates the values shown on the trade panel and repaints, and only for the
                ' active symbol while PanelTrade is visible. The volume is multiplied by the
                ' message's last field. It then returns without touching bars.
                Case "TPB"
                    If ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolSET Then
                        strSymbol = nMessage.GetValue(SET_TPB.FIELD_symbol)
                        If ActiveChart.ActiveSymbol = strSymbol Then
                            If PanelTrade.Visible = True Then
                                TPBPrice = nMessage.GetValue(SET_TPB.FIELD_pri)
                                TPBVol = nMessage.GetValue(SET_TPB.FIELD_vol) * nMessage.GetValue(nMessage.GetFieldCount - 1)
                                PanelSell.Refresh()
                            End If
                        End If
                    End If
                    Exit Sub
                ' Mirror of TPB for the other side, repainting PanelBuy.
                Case "TPS"
                    If ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolSET Then
                        strSymbol = nMessage.GetValue(SET_TPS.FIELD_symbol)
                        If ActiveChart.ActiveSymbol = strSymbol Then
                            If PanelTrade.Visible = True Then
                                TPSPrice = nMessage.GetValue(SET_TPS.FIELD_pri)
                                TPSVol = nMessage.GetValue(SET_TPS.FIELD_vol) * nMessage.GetValue(nMessage.GetFieldCount - 1)
                                PanelBuy.Refresh()
                            End If
                        End If
                    End If
                    Exit Sub
                ' The side field routes the price and volume to the B or S pair. On continuous
                ' charts a message for ReferredSymbol is accepted as well as one for ActiveSymbol.
                Case "3P"
                    If ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolTFEX Then
                        strSymbol = nMessage.GetValue(TFEX_3P.FIELD_ID)
                        If ActiveChart.ActiveSymbol = strSymbol Then
                            If PanelTrade.Visible = True Then
                                If nMessage.GetValue(TFEX_3P.FIELD_SB) = "B" Then
                                    TPBPrice = nMessage.GetValue(TFEX_3P.FIELD_P)
                                    TPBVol = nMessage.GetValue(TFEX_3P.FIELD_V)
                                    PanelBuy.Refresh()
                                ElseIf nMessage.GetValue(TFEX_3P.FIELD_SB) = "S" Then
                                    TPSPrice = nMessage.GetValue(TFEX_3P.FIELD_P)
                                    TPSVol = nMessage.GetValue(TFEX_3P.FIELD_V)
                                    PanelSell.Refresh()
                                End If
                            End If
                        End If
                    ElseIf ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolTFEXContinue Then
                        strSymbol = nMessage.GetValue(TFEX_3P.FIELD_ID)

                        If ActiveChart.ActiveSymbol = strSymbol OrElse ActiveChart.ReferredSymbol = strSymbol Then
                            If PanelTrade.Visible = True Then
                                If nMessage.GetValue(TFEX_3P.FIELD_SB) = "B" Then
                                    TPBPrice = nMessage.GetValue(TFEX_3P.FIELD_P)
                                    TPBVol = nMessage.GetValue(TFEX_3P.FIELD_V)
                                    PanelBuy.Refresh()
                                ElseIf nMessage.GetValue(TFEX_3P.FIELD_SB) = "S" Then
                                    TPSPrice = nMessage.GetValue(TFEX_3P.FIELD_P)
                                    TPSVol = nMessage.GetValue(TFEX_3P.FIELD_V)
                                    PanelSell.Refresh()
                                End If
                            End If
                        End If
                    End If
                    Exit Sub
            End Select

            ' Set for every message that reaches this point, including ones rejected just below.
            RealtimeAccVolume = AccVolumeBid
            RealtimeExcVolume = AccVolumeOffer
            RealtimeAccValue = AccValueBid
            RealtimeExcValue = AccValueOffer

            ' Every case that did not match the current symbol type leaves the price at 0, so this
            ' check stops those messages before anything is written.
            If NewLastPrice = 0 Then
                Exit Sub
            End If

            If dobNotValue = True Then
                ' The control is hidden during the update. The final block and the Finally make it
                ' visible again.
                AxStockChart.SetControlProp("VISIBLED", False, 0, 0, "")

                ' The message is kept only if its symbol is on the chart, is the underlying
                ' symbol, or is the referred symbol on a SymbolTFEX or SymbolTFEXContinue chart.
                If ActiveChart.Symbols.Contains(strSymbol) = False AndAlso
                    strSymbol <> ActiveChart.UnderlyingSymbol AndAlso
                    (strSymbol <> ActiveChart.ReferredSymbol OrElse
                     (ActiveChart.ActiveSymbolType <> Chart.SymbolTypes.SymbolTFEXContinue AndAlso
                      ActiveChart.ActiveSymbolType <> Chart.SymbolTypes.SymbolTFEX)) Then
                    Exit Sub
                End If

                Dim tmpNewLastPrice As Single = NewLastPrice
                Dim tmpOpenPrice As Single = OpenPrice
                Dim tmpLowPrice As Single = LowPrice
                Dim tmpHighPrice As Single = HighPrice
                ' The swap is deliberate. tmpAccVolumeBid and tmpAccValueBid hold this message's
                ' increment, while tmpAccVolumeOffer and tmpAccValueOffer hold the figure written
                ' as the bar's Volume and Value. The period logic either resets that figure to the
                ' increment or rebuilds it from the stored bar total plus the increment.
                Dim tmpAccVolumeBid As Decimal = AccVolumeOffer
                Dim tmpAccVolumeOffer As Decimal = AccVolumeBid
                Dim tmpAccValueBid As Decimal = AccValueOffer
                Dim tmpAccValueOffer As Decimal = AccValueBid
                Dim tmpTimestamp As String = Timestamp
                Dim tmpOpenInterest As Single = OpenInterest
                Dim tmpSettlement As Single = Settled

                ' A missing open interest falls back to the last stored one. A zero settlement
                ' becomes NULL_VALUE, so later checks treat it as absent.
                If tmpOpenInterest = 0 Then
                    tmpOpenInterest = AxRecordSet.GetField("OpenInt").GetValue(RecordCount - 1)
                End If
                If tmpSettlement = 0 Then
                    tmpSettlement = TorneRel.Libraries.TechnicalAnalysis.Technical.NULL_VALUE
                End If

                ' On continuous charts ActiveSymbol keeps the continuous name even though messages
                ' arrive under a contract symbol.
                If ActiveChart.ActiveSymbolType <> Chart.SymbolTypes.SymbolTFEXContinue AndAlso ActiveChart.ActiveSymbolType <> Chart.SymbolTypes.SymbolTFEXInterestContinue Then
                    ActiveChart.ActiveSymbol = strSymbol
                End If

                ' When the symbol differs from CacheActiveSymbol, ActiveProxy is reloaded from
                ' CacheFilename, or set to Nothing when the file is missing. The fallback just
                ' below then calls into ActiveProxy.
                If CacheActiveSymbol <> strSymbol AndAlso ActiveChart.ActiveSymbolType <> Chart.SymbolTypes.SymbolTFEXContinue AndAlso ActiveChart.ActiveSymbolType <> Chart.SymbolTypes.SymbolTFEXInterestContinue AndAlso ActiveChart.UnderlyingSymbol <> strSymbol Then
                    Dim tmpCache As New System.IO.FileInfo(CacheFilename)

                    If tmpCache.Exists = True Then
                        RaiseEvent SendErrorMsg(CacheFilename, "")
                        ActiveProxy = TorneRel.Libraries.Serialization.Graph.SerializeProvider.Load(CacheFilename, GetType(Proxy))
                    Else
                        ActiveProxy = Nothing
                    End If
                End If

                Dim dobNewRecord As Boolean = False

                If RecordTimestamp = "" Then
                    ' Fallback seeding from the proxy's last row. Positions 0, 1, 5 and 6 give
                    ' timestamp, open, cumulative volume and cumulative value.
                    Dim tmpObjArray() As String = ActiveProxy.GetLastItemArray()
                    RecordTimestamp = tmpObjArray(0)
                    RecordAccVolume = CDec(tmpObjArray(5))
                    RecordAccValue = CDec(tmpObjArray(6))
                    RecordOpen = CDec(tmpObjArray(1))
                End If

                ' Each branch compares the stored bar timestamp with the message timestamp. It
                ' sets dobNewRecord and fixes the volume, value and open to write.
                Select Case ActiveChart.PeriodType
                    Case Chart.Period.Day
                        ' Switches the thread culture to en-GB before the CDate calls. The switch
                        ' is not undone in this method, so it stays on the thread afterwards.
                        If booBudistDate Then
                            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-GB")
                        End If

                        ' In the same year, a later day-of-year starts a new bar with volume reset
                        ' to the increment. Otherwise the increment is added, so a stored 100 plus
                        ' 20 gives 120. On a new bar only the volume is reset, and the value keeps
                        ' the cumulative figure from the message.
                        If DatePart(DateInterval.Year, CDate(RecordTimestamp)) = DatePart(DateInterval.Year, CDate(tmpTimestamp)) Then
                            If DatePart(DateInterval.DayOfYear, CDate(RecordTimestamp)) < DatePart(DateInterval.DayOfYear, CDate(tmpTimestamp)) Then
                                dobNewRecord = True
                                tmpAccVolumeOffer = tmpAccVolumeBid
                            Else
                                tmpAccVolumeOffer = RecordAccVolume + tmpAccVolumeBid
                                tmpAccValueOffer = RecordAccValue + tmpAccValueBid
                            End If
                        ElseIf DatePart(DateInterval.Year, CDate(RecordTimestamp)) < DatePart(DateInterval.Year, CDate(tmpTimestamp)) Then  'New year
                            dobNewRecord = True
                            tmpAccVolumeOffer = tmpAccVolumeBid
                        Else
                            tmpAccVolumeOffer = RecordAccVolume + tmpAccVolumeBid
                            tmpAccValueOffer = RecordAccValue + tmpAccValueBid
                        End If

                        ' Daily and longer bars are stored under a date-only yyyy-MM-dd key.
                        tmpTimestamp = Format(CDate(tmpTimestamp), "yyyy-MM-dd")
                    Case Chart.Period.Week
                        If booBudistDate Then
                            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-GB")
                        End If

                        ' A new bar starts when the year or the week-of-year number increases.
                        ' Otherwise the stored RecordOpen is kept as the open, so later ticks
                        ' never replace it.
                        If Year(CDate(RecordTimestamp)) < Year(CDate(tmpTimestamp)) OrElse _
                            DatePart(DateInterval.WeekOfYear, CDate(RecordTimestamp)) < DatePart(DateInterval.WeekOfYear, CDate(tmpTimestamp)) Then  'New Week
                            dobNewRecord = True
                            tmpAccVolumeOffer = tmpAccVolumeBid
                        Else
                            tmpOpenPrice = Single.Parse(CStr(RecordOpen))
                            tmpAccVolumeOffer = RecordAccVolume + tmpAccVolumeBid
                            tmpAccValueOffer = RecordAccValue + tmpAccValueBid
                        End If

                        tmpTimestamp = Format(CDate(tmpTimestamp), "yyyy-MM-dd")
                    Case Chart.Period.Month
                        If booBudistDate Then
                            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-GB")
                        End If

                        ' A new month starts a bar dated on day 1. Day 17 gives tmpRDay = 16, and
                        ' subtracting 16 days lands on the 1st.
                        If Year(CDate(RecordTimestamp)) < Year(CDate(tmpTimestamp)) OrElse _
                            Month(CDate(RecordTimestamp)) < Month(CDate(tmpTimestamp)) Then  'New Month
                            dobNewRecord = True
                            Dim tmpRDay As Integer = DatePart(DateInterval.Day, CDate(tmpTimestamp)) - 1
                            tmpTimestamp = DateAdd(DateInterval.Day, (-1 * tmpRDay), CDate(tmpTimestamp))
                            tmpAccVolumeOffer = tmpAccVolumeBid
                        Else
                            tmpOpenPrice = Single.Parse(CStr(RecordOpen))
                            tmpAccVolumeOffer = RecordAccVolume + tmpAccVolumeBid
                            tmpAccValueOffer = RecordAccValue + tmpAccValueBid
                        End If

                        tmpTimestamp = Format(CDate(tmpTimestamp), "yyyy-MM-dd")
                    Case Chart.Period.Quarter
                        If booBudistDate Then
                            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-GB")
                        End If

                        ' Same rule by quarter number, keeping the stored open within a quarter.
                        If Year(CDate(RecordTimestamp)) < Year(CDate(tmpTimestamp)) OrElse _
                            DatePart(DateInterval.Quarter, CDate(RecordTimestamp)) < DatePart(DateInterval.Quarter, CDate(tmpTimestamp)) Then  'New Quarter
                            dobNewRecord = True
                            tmpAccVolumeOffer = tmpAccVolumeBid
                        Else
                            tmpOpenPrice = Single.Parse(CStr(RecordOpen))
                            tmpAccVolumeOffer = RecordAccVolume + tmpAccVolumeBid
                            tmpAccValueOffer = RecordAccValue + tmpAccValueBid
                        End If

                        tmpTimestamp = Format(CDate(tmpTimestamp), "yyyy-MM-dd")
                    Case Chart.Period.Year
                        If booBudistDate Then
                            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-GB")
                        End If

                        ' Only a later year starts a new bar. Anything else adds to the current
                        ' yearly bar.
                        If Year(CDate(RecordTimestamp)) < Year(CDate(tmpTimestamp)) Then  'New Year
                            dobNewRecord = True
                            tmpAccVolumeOffer = tmpAccVolumeBid
                        Else
                            tmpOpenPrice = Single.Parse(CStr(RecordOpen))
                            tmpAccVolumeOffer = RecordAccVolume + tmpAccVolumeBid
                            tmpAccValueOffer = RecordAccValue + tmpAccValueBid
                        End If

                        tmpTimestamp = Format(CDate(tmpTimestamp), "yyyy-MM-dd")
                    Case Chart.Period.Intraday, Chart.Period.Minute
                        If ActiveChart.PeriodType = Chart.Period.Intraday Then
                            ' Intraday bars are single ticks. Any message whose GetDateValue is at
                            ' least the stored one appends a new record with open, high, low and
                            ' close all equal to the price. Its volume and value are the
                            ' increments.
                            Dim tmpTimestampValue As Long = GetDateValue(RecordTimestamp)
                            Dim tmpTimestamp2Value As Long = GetDateValue(tmpTimestamp)
                            If tmpTimestamp2Value >= tmpTimestampValue Then
                                dobNewRecord = True
                                tmpOpenPrice = tmpNewLastPrice
                                tmpHighPrice = tmpNewLastPrice
                                tmpLowPrice = tmpNewLastPrice
                                tmpAccVolumeOffer = tmpAccVolumeBid
                                tmpAccValueOffer = tmpAccValueBid
                            End If
                        Else
                            '----------Minute--Start----------
                            tmpHighPrice = 0.0
                            tmpLowPrice = 0.0

                            Dim PDay As Integer = DatePart(DateInterval.Day, CDate(tmpTimestamp))
                            Dim RPDay As Integer = DatePart(DateInterval.Day, CDate(RecordTimestamp))

                            Dim tmpTimestampSecondUnit As Long = GetDateValueSecondUnit(RecordTimestamp)
                            Dim tmpTimestamp2SecondUnit As Long = GetDateValueSecondUnit(tmpTimestamp)

                            ' A new minute bar starts when the elapsed seconds reach
                            ' PeriodIntervals × 60, or when the day-of-year changes. With a
                            ' 5-minute interval, 300 seconds since the bar's start opens the next
                            ' bar.
                            If (tmpTimestamp2SecondUnit - tmpTimestampSecondUnit >= (ActiveChart.PeriodIntervals * 60)) OrElse _
                                DatePart(DateInterval.DayOfYear, CDate(RecordTimestamp)) < DatePart(DateInterval.DayOfYear, CDate(tmpTimestamp)) _
                                Then
                                dobNewRecord = True
                                ' RefreshSnapOptimze runs only when a minute bar boundary is
                                ' crossed, before the new bar's timestamp is rounded.
                                RefreshSnapOptimze()

                                ' The timestamp is rounded down to the interval start. With a
                                ' 5-minute interval, 10:07:42 loses 7 mod 5 = 2 minutes and 42
                                ' seconds, giving 10:05:00.
                                Dim M_MOD_PI As Integer = DatePart(DateInterval.Minute, CDate(tmpTimestamp)) Mod ActiveChart.PeriodIntervals
                                Dim T_MOD_60 As Integer = DatePart(DateInterval.Second, CDate(tmpTimestamp)) Mod 60

                                tmpTimestamp = DateAdd(DateInterval.Minute, -1 * M_MOD_PI, CDate(tmpTimestamp))
                                tmpTimestamp = DateAdd(DateInterval.Second, -1 * T_MOD_60, CDate(tmpTimestamp))
                                tmpTimestamp = Format(CDate(tmpTimestamp), "yyyy-MM-dd HH:mm:ss")

                                ' For 120- and 240-minute intervals, a rounded start of 14:00:00
                                ' becomes 13:00:00, and 16:00:00 becomes 15:00:00.
                                If ActiveChart.PeriodIntervals = 120 OrElse ActiveChart.PeriodIntervals = 240 Then
                                    If Format(CDate(tmpTimestamp), "HH:mm:ss") = "14:00:00" Then
                                        tmpTimestamp = Format(CDate(tmpTimestamp), "yyyy-MM-dd 13:00:00")
                                    End If
                                    If Format(CDate(tmpTimestamp), "HH:mm:ss") = "16:00:00" Then
                                        tmpTimestamp = Format(CDate(tmpTimestamp), "yyyy-MM-dd 15:00:00")
                                    End If
                                End If

                                tmpOpenPrice = tmpNewLastPrice
                                tmpHighPrice = tmpNewLastPrice
                                tmpLowPrice = tmpNewLastPrice
                                tmpAccVolumeOffer = tmpAccVolumeBid
                                tmpAccValueOffer = tmpAccValueBid
                            Else
                                ' Within the current bar the stored start time and open are kept,
                                ' and the increments are added to the stored bar totals.
                                tmpTimestamp = RecordTimestamp
                                tmpOpenPrice = Single.Parse(CStr(RecordOpen))
                                tmpAccVolumeOffer = RecordAccVolume + tmpAccVolumeBid
                                tmpAccValueOffer = RecordAccValue + tmpAccValueBid
                            End If
                            '----------Minute--End----------
                        End If
                End Select

                ' Copies the control's visible range into the chart model before records are added
                ' or shifted.
                ActiveChart.FirstVisibleRecord = AxStockChartX1.FirstVisibleRecord
                ActiveChart.LastVisibleRecord = AxStockChartX1.LastVisibleRecord

                ' New-bar path: a record is appended, the window is shifted, and the control
                ' receives the new values.
                If dobNewRecord = True Then
                    Try
                        ' The side field assigns the whole first volume of the new bar to BuyVol
                        ' or SellVol. Other message types leave both at 0.
                        Select Case nMessage.MsgType
                            Case "LE"
                                Select Case nMessage.GetValue(SET_LE.FIELD_side)
                                    Case "B"
                                        allocateBuy = tmpAccVolumeOffer
                                        allocateSell = 0
                                    Case "S"
                                        allocateSell = tmpAccVolumeOffer
                                        allocateBuy = 0
                                End Select
                            Case "3S"
                                Select Case nMessage.GetValue(TFEX_3S.FIELD_SB)
                                    Case "B"
                                        allocateBuy = tmpAccVolumeOffer
                                        allocateSell = 0
                                    Case "S"
                                        allocateSell = tmpAccVolumeOffer
                                        allocateBuy = 0
                                End Select
                        End Select
                    Catch ex As Exception
                        AddErrorToLog(GetType(StockChart).ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
                    End Try

                    ' A zero open, high or low is replaced by the price, so a new bar never starts
                    ' with a 0 price.
                    If tmpOpenPrice = 0 Then
                        tmpOpenPrice = tmpNewLastPrice
                    End If
                    If tmpHighPrice = 0 Then
                        tmpHighPrice = tmpNewLastPrice
                    End If
                    If tmpLowPrice = 0 Then
                        tmpLowPrice = tmpNewLastPrice
                    End If

                    ' Once GetLimitRecord is reached, the oldest record is removed. For a limit of
                    ' 500 and a control count of 500, 499 < 500 removes the first record.
                    ' Otherwise the visible window grows by one. Both branches advance
                    ' StartLoadRecord.
                    If ActiveChart.AutoDisplayRealtimeRecord = True Then
                        Try
                            If ActiveChart.GetLimitRecord <> 0 AndAlso ActiveChart.GetLimitRecord - 1 < AxStockChartX1.RecordCount Then
                                AxStockChartX1.SetControlProp("REMOVE_FIRST_RECORD", True, 0, 0, 0)
                                ActiveChart.StartLoadRecord += 1
                            Else
                                ActiveChart.LastVisibleRecord += 1
                                AxStockChartX1.LastVisibleRecord = ActiveChart.LastVisibleRecord
                                ActiveChart.StartLoadRecord += 1
                            End If
                        Catch ex As Exception
                            AddErrorToLog(GetType(StockChart).ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
                        End Try
                    End If

                    ' Every drawing tool in every panel has RemovedRecords raised by one for each
                    ' new bar.
                    Try
                        For i As Integer = 0 To ActiveChart.Panels.Count - 1
                            For j As Integer = 0 To ActiveChart.Panels(i).Tools.Count - 1
                                Dim tmpTool As Tool = ActiveChart.Panels(i).Tools(j)
                                tmpTool.RemovedRecords += 1
                            Next
                        Next
                    Catch ex As Exception
                        AddErrorToLog(GetType(StockChart).ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
                    End Try

                    ' For SymbolTFEX and the other futures-type symbol types, a real settlement
                    ' outside the bar's range widens the high or low to include it.
                    If ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolTFEX _
                        OrElse ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolTFEXContinue _
                        OrElse ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolTFEXInterest _
                        OrElse ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolTFEXInterestContinue _
                        OrElse ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolTFEXV Then
                        If tmpSettlement <> 0.0 AndAlso tmpSettlement <> TorneRel.Libraries.TechnicalAnalysis.Technical.NULL_VALUE Then
                            If tmpSettlement > tmpHighPrice Then tmpHighPrice = tmpSettlement
                            If tmpSettlement < tmpLowPrice Then tmpLowPrice = tmpSettlement
                        End If
                    End If

                    Try
                        ' When SupportTradescript is on, the bar is appended to TS_OUTPUT under a
                        ' Julian date built from the timestamp's parts. Failures are logged and do
                        ' not stop the update.
                        If SupportTradescript = True Then
                            Dim julianDate As Double = TS_OUTPUT.ToJulianDate(CDate(tmpTimestamp).ToString("yyyy"), _
                                                    CDate(tmpTimestamp).ToString("MM"), CDate(tmpTimestamp).ToString("dd"),
                                                    CDbl(CDate(tmpTimestamp).ToString("HH")), CDbl(CDate(tmpTimestamp).ToString("mm")),
                                                    CDbl(CDate(tmpTimestamp).ToString("ss")), 1)

                            TS_OUTPUT.AppendRecord(julianDate, tmpOpenPrice, tmpHighPrice, tmpLowPrice, tmpNewLastPrice, tmpAccVolumeOffer)
                        End If
                    Catch ex As Exception
                        AddErrorToLog(GetType(StockChart).ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
                    End Try

                    'Store Recordset
                    AxRecordSet.AddNewRecord(tmpTimestamp, tmpOpenPrice, tmpHighPrice, tmpLowPrice, tmpNewLastPrice, _
                                                tmpAccVolumeOffer, tmpAccValueOffer, tmpOpenInterest, tmpSettlement, _
                                                NULL_VALUE, NULL_VALUE, allocateBuy, allocateSell, _
                                                NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, _
                                                NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, _
                                                NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, _
                                                NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, _
                                                NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, _
                                                NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, _
                                                NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, _
                                                NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, _
                                                NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE, NULL_VALUE)

                    ' The record above takes its prices in the order open, high, low, close.
                    ' Then come volume, value, open interest and settlement, two NULL_VALUE
                    ' slots, then buy and sell volume; every remaining column is NULL_VALUE.
                    ' The new last record is located by re-reading the count after the append.
                    Dim tmpRecordCount As Integer = ActiveChart.Data(ActiveChart.DataIndex).GetRecordCount
                    Dim tmpLatestTimestamp As String = AxRecordSet.GetField("Date").Items(tmpRecordCount - 1)

                    ' With a percent-change scale, the scaled series is rebuilt and AxRecordSet is
                    ' pointed at it. The reads below then return scaled prices, not raw ones.
                    If ActiveChart.Panels(0).ScaleType = Panel.UserScaleType.PChange Then
                        ActiveChart.CalculateScalePChg(ActiveChart.DataIndex, True, False)
                        AxRecordSet = ActiveChart.DataPChg(ActiveChart.DataIndex).GetRecordSet
                    End If
                    If ActiveChart.Panels(0).ScaleType = Panel.UserScaleType.PChangeByTic Then
                        ActiveChart.CalculateScalePChg(ActiveChart.DataIndex, False, True)
                        AxRecordSet = ActiveChart.DataPChgTic(ActiveChart.DataIndex).GetRecordSet
                    End If

                    ' The new bar refreshes every indicator except FT and ICHIMOKU. Those two are
                    ' fully recalculated near the end of the method.
                    Try
                        For Each tmpIndicator As Indicator In ActiveChart.Indicators
                            If tmpIndicator.ObjProperty.IndicatorSymbol <> "FT" AndAlso _
                            (tmpIndicator.ObjProperty.IndicatorSymbol <> "ICHIMOKU") Then
                                RefreshIndicator(CType(tmpIndicator.ObjProperty, TorneRel.Libraries.TechnicalAnalysis.Technical), True, dobNewRecord, doChangedOHLC, doChangedVolValue, False)
                            End If
                        Next tmpIndicator
                    Catch ex As Exception
                        AddErrorToLog(GetType(StockChart).ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
                    End Try

                    ' The appended values are read back and sent to the control's open, high, low
                    ' and close series only if none equals -1.
                    Dim DRec As Double = GetDateValue(tmpLatestTimestamp)
                    Dim ORec As Single = AxRecordSet.GetValue("Open", tmpRecordCount - 1)
                    Dim HRec As Single = AxRecordSet.GetValue("High", tmpRecordCount - 1)
                    Dim LRec As Single = AxRecordSet.GetValue("Low", tmpRecordCount - 1)
                    Dim CRec As Single = AxRecordSet.GetValue("Close", tmpRecordCount - 1)
                    Dim VRec As Single = AxRecordSet.GetValue("Volume", tmpRecordCount - 1)

                    If ORec <> -1 AndAlso HRec <> -1 AndAlso LRec <> -1 AndAlso CRec <> -1 AndAlso VRec <> -1 Then
                        AxStockChartX1.AppendValue(ActiveChart.ActiveSymbol & ".open", DRec, ORec)
                        AxStockChartX1.AppendValue(ActiveChart.ActiveSymbol & ".high", DRec, HRec)
                        AxStockChartX1.AppendValue(ActiveChart.ActiveSymbol & ".low", DRec, LRec)
                        AxStockChartX1.AppendValue(ActiveChart.ActiveSymbol & ".close", DRec, CRec)

                        Dim tmpTimestampSplit As String = ""
                        ' Intraday and minute labels include the time, others only the date. The
                        ' th-TH culture is used when booBudistDate is set. The label is attached
                        ' to the last point of the ".high" series.
                        If ActiveChart.PeriodType = Chart.Period.Intraday OrElse ActiveChart.PeriodType = Chart.Period.Minute Then
                            If booBudistDate Then
                                tmpTimestampSplit = CDate(tmpLatestTimestamp).ToString("dd/MM/yy HH:mm:ss", New System.Globalization.CultureInfo("th-TH"))
                            Else
                                tmpTimestampSplit = CDate(tmpLatestTimestamp).ToString("dd/MM/yy HH:mm:ss")
                            End If
                        Else
                            If booBudistDate Then
                                tmpTimestampSplit = CDate(tmpLatestTimestamp).ToString("dd/MM/yy", New System.Globalization.CultureInfo("th-TH"))
                            Else
                                tmpTimestampSplit = CDate(tmpLatestTimestamp).ToString("dd/MM/yy")
                            End If
                        End If
                        AxStockChartX1.SetSerieProp("SET_SERIEPOINT_TIMESTAMP", ActiveChart.ActiveSymbol & ".high", False, 0, AxStockChartX1.RecordCount - 1, tmpTimestampSplit)

                        Try
                            Call UpdateAllToolPosition()
                        Catch ex As Exception
                            AddErrorToLog(GetType(StockChart).ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
                        End Try
                    End If
                Else
                    ' Update-existing-bar path. A tick for the underlying symbol only writes
                    ' CloseUnderly and leaves the bar's own prices alone.
                    If strSymbol = ActiveChart.UnderlyingSymbol Then
                        AxRecordSet.SetValue("CloseUnderly", ActiveChart.Data(ActiveChart.DataIndex).GetRecordCount - 1, CDbl(NewLastPrice))
                    Else
                        ' The stored open is kept, and high and low are widened by the price, with
                        ' a stored 0 counted as unset. A stored high of 10.5 and a price of 10.7
                        ' give 10.7.
                        tmpOpenPrice = AxRecordSet.GetValue("Open", ActiveChart.Data(ActiveChart.DataIndex).GetRecordCount - 1)
                        tmpHighPrice = AxRecordSet.GetValue("High", ActiveChart.Data(ActiveChart.DataIndex).GetRecordCount - 1)
                        If tmpNewLastPrice > tmpHighPrice OrElse tmpHighPrice = 0 Then
                            tmpHighPrice = tmpNewLastPrice
                        End If
                        tmpLowPrice = AxRecordSet.GetValue("Low", ActiveChart.Data(ActiveChart.DataIndex).GetRecordCount - 1)
                        If tmpNewLastPrice < tmpLowPrice OrElse tmpLowPrice = 0 Then
                            tmpLowPrice = tmpNewLastPrice
                        End If

                        ' beVolume is the bar's stored volume. The buy or sell total grows by the
                        ' new bar volume minus beVolume, and the other side is set to 0. With a
                        ' stored 1,000, a new 1,050 and side B, BuyVol rises by 50.
                        Dim beVolume As Double = 0.0

                        Try
                            beVolume = AxRecordSet.GetValue("Volume", ActiveChart.Data(ActiveChart.DataIndex).GetRecordCount - 1)
                            allocateBuy = AxRecordSet.GetValue("BuyVol", ActiveChart.Data(ActiveChart.DataIndex).GetRecordCount - 1)
                            allocateSell = AxRecordSet.GetValue("SellVol", ActiveChart.Data(ActiveChart.DataIndex).GetRecordCount - 1)

                            If beVolume = TorneRel.Libraries.TechnicalAnalysis.Technical.NULL_VALUE Then
                                beVolume = 0
                            End If
                            If allocateBuy = TorneRel.Libraries.TechnicalAnalysis.Technical.NULL_VALUE Then
                                allocateBuy = 0
                            End If
                            If allocateSell = TorneRel.Libraries.TechnicalAnalysis.Technical.NULL_VALUE Then
                                allocateSell = 0
                            End If

                            Try
                                Select Case nMessage.MsgType
                                    Case "LE"
                                        Select Case nMessage.GetValue(SET_LE.FIELD_side)
                                            Case "B"
                                                allocateBuy += (CDbl(tmpAccVolumeOffer) - beVolume)
                                                allocateSell = 0
                                            Case "S"
                                                allocateSell += (CDbl(tmpAccVolumeOffer) - beVolume)
                                                allocateBuy = 0
                                        End Select
                                    Case "3S"
                                        Select Case nMessage.GetValue(TFEX_3S.FIELD_SB)
                                            Case "B"
                                                allocateBuy += (CDbl(tmpAccVolumeOffer) - beVolume)
                                                allocateSell = 0
                                            Case "S"
                                                allocateSell += (CDbl(tmpAccVolumeOffer) - beVolume)
                                                allocateBuy = 0
                                        End Select
                                End Select
                            Catch ex As Exception
                                AddErrorToLog(GetType(StockChart).ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
                            End Try
                        Catch ex As Exception
                            AddErrorToLog(GetType(StockChart).ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
                        End Try

                        AxRecordSet.SetValue("Open", ActiveChart.Data(ActiveChart.DataIndex).GetRecordCount - 1, CDbl(tmpOpenPrice))
                        AxRecordSet.SetValue("High", ActiveChart.Data(ActiveChart.DataIndex).GetRecordCount - 1, CDbl(tmpHighPrice))
                        AxRecordSet.SetValue("Low", ActiveChart.Data(ActiveChart.DataIndex).GetRecordCount - 1, CDbl(tmpLowPrice))
                        ' Zero allocations are not written, so the stored BuyVol or SellVol stays
                        ' as it was.
                        If allocateBuy <> 0 Then
                            AxRecordSet.SetValue("BuyVol", ActiveChart.Data(ActiveChart.DataIndex).GetRecordCount - 1, allocateBuy)
                        End If
                        If allocateSell <> 0 Then
                            AxRecordSet.SetValue("SellVol", ActiveChart.Data(ActiveChart.DataIndex).GetRecordCount - 1, allocateSell)
                        End If

                        ' An unchanged close is not rewritten and clears doChangedOHLC. Volume,
                        ' value, open interest and settlement are still written on every update.
                        If AxRecordSet.GetValue("Close", ActiveChart.Data(ActiveChart.DataIndex).GetRecordCount - 1) = tmpNewLastPrice Then
                            doChangedOHLC = False
                        Else
                            AxRecordSet.SetValue("Close", ActiveChart.Data(ActiveChart.DataIndex).GetRecordCount - 1, tmpNewLastPrice)
                        End If
                        AxRecordSet.SetValue("Volume", ActiveChart.Data(ActiveChart.DataIndex).GetRecordCount - 1, tmpAccVolumeOffer)
                        AxRecordSet.SetValue("Value", ActiveChart.Data(ActiveChart.DataIndex).GetRecordCount - 1, tmpAccValueOffer)
                        AxRecordSet.SetValue("OpenInt", ActiveChart.Data(ActiveChart.DataIndex).GetRecordCount - 1, tmpOpenInterest)
                        AxRecordSet.SetValue("Settle", ActiveChart.Data(ActiveChart.DataIndex).GetRecordCount - 1, tmpSettlement)

                        ' UpdateAvgValue runs after all columns of the last record are set, so it
                        ' works on the final values.
                        AxRecordSet.UpdateAvgValue(ActiveChart.Data(ActiveChart.DataIndex).GetRecordCount - 1)

                        If ActiveChart.Panels(0).ScaleType = Panel.UserScaleType.PChange Then
                            ActiveChart.CalculateScalePChg(ActiveChart.DataIndex, True, False)
                            AxRecordSet = ActiveChart.DataPChg(ActiveChart.DataIndex).GetRecordSet
                        End If
                        If ActiveChart.Panels(0).ScaleType = Panel.UserScaleType.PChangeByTic Then
                            ActiveChart.CalculateScalePChg(ActiveChart.DataIndex, False, True)
                            AxRecordSet = ActiveChart.DataPChgTic(ActiveChart.DataIndex).GetRecordSet
                        End If
                    End If

                    Dim OpenBRec As Single
                    Dim HighBRec As Single
                    Dim LowBRec As Single
                    Dim CloseBRec As Single
                    Dim VolBRec As Single

                    ' The last bar is read back for both the underlying and normal updates. After
                    ' a percent-change rebuild it is read from the scaled record set.
                    Dim tmpRecordCount As Integer = ActiveChart.Data(ActiveChart.DataIndex).GetRecordCount

                    OpenBRec = AxRecordSet.GetValue("Open", tmpRecordCount - 1)
                    HighBRec = AxRecordSet.GetValue("High", tmpRecordCount - 1)
                    LowBRec = AxRecordSet.GetValue("Low", tmpRecordCount - 1)
                    CloseBRec = AxRecordSet.GetValue("Close", tmpRecordCount - 1)
                    VolBRec = AxRecordSet.GetValue("Volume", tmpRecordCount - 1)

                    Dim tmpTimestamp2 As String = AxRecordSet.GetField("Date").Items(tmpRecordCount - 1)

                    Try
                        ' Existing Tradescript bars are edited in place under the bar's own
                        ' timestamp. The backtest copy is edited too when SupportBackTest is set.
                        If SupportTradescript = True Then
                            Dim julianDate As Double = TS_OUTPUT.ToJulianDate(CDate(tmpTimestamp2).ToString("yyyy"), CDate(tmpTimestamp2).ToString("MM"), CDate(tmpTimestamp2).ToString("dd"), _
                                            CDbl(CDate(tmpTimestamp2).ToString("HH")), CDbl(CDate(tmpTimestamp2).ToString("mm")), CDbl(CDate(tmpTimestamp2).ToString("ss")), 1)

                            TS_OUTPUT.EditRecord(julianDate, OpenBRec, HighBRec, LowBRec, CloseBRec, VolBRec)

                            If SupportBackTest = True Then
                                TS_Backtest.EditRecord(julianDate, OpenBRec, HighBRec, LowBRec, CloseBRec, VolBRec)
                            End If
                        End If
                    Catch ex As Exception
                        AddErrorToLog(GetType(StockChart).ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
                    End Try

                    ' The update path does not call RefreshIndicator. Instead it records
                    ' doRefreshIndi and the three change flags in fields.
                    doRefreshIndi = True
                    Me.dobNewRecord = dobNewRecord
                    Me.doChangedOHLC = doChangedOHLC
                    Me.doChangedVolValue = doChangedVolValue

                    ' Edits are made by record number using the control's RecordCount, and only
                    ' when none of the read-back values is -1.
                    If OpenBRec <> -1 AndAlso HighBRec <> -1 AndAlso LowBRec <> -1 AndAlso CloseBRec <> -1 AndAlso VolBRec <> -1 Then
                        AxStockChartX1.EditValueByRecord(ActiveChart.ActiveSymbol & ".open", AxStockChartX1.RecordCount, OpenBRec)
                        AxStockChartX1.EditValueByRecord(ActiveChart.ActiveSymbol & ".high", AxStockChartX1.RecordCount, HighBRec)
                        AxStockChartX1.EditValueByRecord(ActiveChart.ActiveSymbol & ".low", AxStockChartX1.RecordCount, LowBRec)
                        AxStockChartX1.EditValueByRecord(ActiveChart.ActiveSymbol & ".close", AxStockChartX1.RecordCount, CloseBRec)
                    End If
                End If

                If ActiveChart.AutoPointlineToLastRecord = True Then
                    ActiveChart.PointlineRecord = AxStockChartX1.RecordCount
                End If

                ' Runs for both paths. RecordTimestamp becomes the bucketed bar time, so the next
                ' message is compared against the bar's start, not the last tick's time.
                RecordTimestamp = tmpTimestamp
                RecordOpen = tmpOpenPrice
                RecordAccVolume = tmpAccVolumeOffer
                RecordAccValue = tmpAccValueOffer

                ChartChanged = True
                ForceUpdate = True
                ' Saves this message's cumulative figures as the baseline for the next increment
                ' in the LE, IU, MIU and IS cases. Cases that zero them leave a baseline of 0.
                LastAccValue = AccValueBid
                LastAccVolume = AccVolumeBid

                ' Each open auxiliary form is refreshed so it shows the changed last record.
                If frmDataPoint Is Nothing = False Then
                    frmDataPoint.RefreshPanel()
                End If

                If frmSimulateAnalysis Is Nothing = False Then
                    frmSimulateAnalysis.RefreshAnalysis()
                End If

                If frmData Is Nothing = False Then
                    frmData.RefreshData()
                End If

                If frmSignalPriceData Is Nothing = False Then
                    frmSignalPriceData.RefreshList()
                End If

                RaiseEvent UpdatedLastRecord(GetLastRecordString)

                Try
                    ' On a new bar, FT, ICHIMOKU and any indicator with negative Shifts are
                    ' flagged as changed and fully recalculated with ModeBoth.
                    If dobNewRecord = True Then
                        For Each tmpIndicator As Indicator In ActiveChart.Indicators
                            If tmpIndicator.ObjProperty.IndicatorSymbol = "FT" OrElse _
                                    tmpIndicator.ObjProperty.IndicatorSymbol = "ICHIMOKU" OrElse _
                                    CType(tmpIndicator.ObjProperty, TorneRel.Libraries.TechnicalAnalysis.Technical).Shifts < 0 Then
                                tmpIndicator.ObjProperty.PropertyChanged = True
                                tmpIndicator.ObjProperty.CalculateMode = TorneRel.Libraries.TechnicalAnalysis.Technical.CalculationModes.ModeBoth
                                RefreshIndicator(CType(tmpIndicator.ObjProperty, TorneRel.Libraries.TechnicalAnalysis.Technical), False, False, True, True, False)
                            End If
                        Next tmpIndicator
                    End If
                Catch ex As Exception
                    AddErrorToLog(GetType(StockChart).ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
                End Try

                ' The update timer is started with a 1000 ms interval only if it is stopped, so a
                ' running timer keeps its interval.
                doDataIn = False
                AxStockChart.SetControlProp("VISIBLED", True, 0, 0, "")
                If tmUpdateGraph.Enabled = False Then
                    tmUpdateGraph.Interval = 1000
                    tmUpdateGraph.Enabled = True
                End If
            End If
        Catch ex As Exception
            ' The log line includes the raw message text, so a failing message can be matched in
            ' the log.
            AddErrorToLog(GetType(StockChart).ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", DataIn : " & Text & ", " & GetErrorLineNumber(ex), Nothing)
            doDataIn = False
            AxStockChart.SetControlProp("VISIBLED", True, 0, 0, "")
        Finally
            ' Runs after the Catch as well, repeating the reset so that every exit leaves doDataIn
            ' False and the control visible.
            doDataIn = False
            AxStockChart.SetControlProp("VISIBLED", True, 0, 0, "")
        End Try
    End Sub
#End Region

End Class
