Imports System.Globalization

' Stands in for: the server's Cmd 083, the stocks whose volume on a trading day beats their average
' of the five trading days before it, which 066 wcCompareAVGVol shows.
' Param "date|AvgVal5 (K฿)|%CMPR|%BuyVol|%SellVol|%Chg|ExcludeDW|>= or <=|ExcludeDR|ExcludeW|
' ExcludeETF": date "" is today (the day's trades), else one of the days Cmd 028 gives (daily.txt);
' a blank filter is none; %CMPR = the day's volume * 100 / AvgVol5; %Chg is compared with the
' given sign; DW, DR, warrants and ETFs are not among symbols.txt's stocks. Buyer- and
' seller-initiated volume is known for today only.
' Reply: "|"-separated records "encodedSymbol;Prev;AvgVol5;AvgVal5 (K฿);TradeVol;%CMPR;Last;Chg;
' %Chg;%BuyVol;%SellVol;AccVol (today);Ceiling;Floor;BoardLot;IPO", volumes in board lots, highest
' %CMPR first, at most 30.
<Cmd("083")>
Public Class Cmd083
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        Dim intDay As Integer = 0
        If arrParam(0).Trim() <> "" Then
            Dim dtm As Date = Date.Parse(arrParam(0), CultureInfo.InvariantCulture).Date
            intDay = Enumerable.Range(0, 5).First(Function(n) Market.TradingDay(n) = dtm)
        End If
        ' daily.txt: DaysBack;Symbol;Close;Volume;Value
        Dim lstDaily As List(Of String()) = DataStore.Rows("daily.txt")
        Dim lstRows As New List(Of KeyValuePair(Of Double, String))
        For Each q As Market.Quote In Market.Quotes()
            Dim arrDays = lstDaily.Where(Function(a) a(1) = q.Symbol).ToDictionary(Function(a) CInt(a(0)))
            Dim lstBefore = Enumerable.Range(intDay + 1, 5).Select(Function(n) arrDays(n)).ToList()
            Dim dblAvgVol5 As Double = lstBefore.Average(Function(a) Num(a(3))) / q.BoardLot
            Dim dblAvgVal5 As Double = lstBefore.Average(Function(a) Num(a(4))) / 1000
            Dim dblPrev As Double = Num(lstBefore(0)(2))
            Dim dblVolume, dblLast, dblBuy, dblSell As Double
            If intDay = 0 Then
                dblVolume = q.Volume / q.BoardLot : dblLast = q.Last : dblBuy = q.BuyVolume : dblSell = q.SellVolume
            Else
                dblVolume = Num(arrDays(intDay)(3)) / q.BoardLot : dblLast = Num(arrDays(intDay)(2))
            End If
            Dim dblChg As Double = If(dblLast = 0, 0, dblLast - dblPrev), dblPChg As Double = dblChg * 100 / dblPrev
            Dim dblPCMPR As Double = dblVolume * 100 / dblAvgVol5
            Dim dblPBuy As Double = If(q.Volume = 0, 0, dblBuy * 100 / q.Volume), dblPSell As Double = If(q.Volume = 0, 0, dblSell * 100 / q.Volume)
            If Not (AtLeast(dblAvgVal5, arrParam(1)) AndAlso AtLeast(dblPCMPR, arrParam(2)) AndAlso AtLeast(dblPBuy, arrParam(3)) AndAlso
                    AtLeast(dblPSell, arrParam(4))) Then Continue For
            If arrParam(5).Trim() <> "" Then
                Dim dblLimit As Double = Double.Parse(arrParam(5), NumberStyles.Number, CultureInfo.InvariantCulture)
                If If(arrParam(7) = ">=", dblPChg < dblLimit, dblPChg > dblLimit) Then Continue For
            End If
            lstRows.Add(New KeyValuePair(Of Double, String)(dblPCMPR, String.Join(";", {Encode(q.Symbol), Fmt(dblPrev), Fmt(dblAvgVol5), Fmt(dblAvgVal5),
                Fmt(dblVolume, "0"), Fmt(dblPCMPR), Fmt(dblLast), Fmt(dblChg), Fmt(dblPChg), Fmt(dblPBuy), Fmt(dblPSell), Fmt(q.Volume / q.BoardLot, "0"),
                Fmt(q.Ceiling), Fmt(q.Floor), Fmt(q.BoardLot, "0"), Fmt(q.IPO)})))
        Next
        Return String.Join("|", lstRows.OrderByDescending(Function(x) x.Key).Take(30).Select(Function(x) x.Value))
    End Function

    ''' <summary>A blank minimum lets every value through.</summary>
    Private Function AtLeast(ByVal dblValue As Double, ByVal strMinimum As String) As Boolean
        Return strMinimum.Trim() = "" OrElse dblValue >= Double.Parse(strMinimum, NumberStyles.Number, CultureInfo.InvariantCulture)
    End Function

End Class
