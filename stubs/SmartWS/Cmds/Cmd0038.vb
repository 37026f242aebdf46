Imports System.Globalization

' Stands in for: the server's Cmd 0038, the top 30 warrants that 028 wcTop30Warrant shows, from
' data/warrants.txt and each underlying's price today (Market).
' Param "measure|'TYPE1','TYPE2'|date": measure 0 ranks by %discount/premium, highest first; only
' the listed share types are taken, named as Cmd 0127 names them (W, V a derivative warrant); the
' date is the client's and is not needed here.
' Reply: "|"-separated records of 17 ";" fields: encodedSymbol;Last;Chg;%Chg;%Discount/Premium;
' %Premium on the underlying's previous close;%In/Out of money;AccVol (board lots);AccVal (K฿);
' AvgVal5 (K฿);Prev;(unused);Ceiling;Floor;BoardLot;Remaining days;Expiration date.
' Premium = (Last / ratio + exercise price - underlying price) / underlying price * 100, where the
' ratio is the shares one warrant gives; in/out of money = (underlying - exercise) / exercise * 100.
<Cmd("0038")>
Public Class Cmd0038
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        If arrParam(0) <> "0" Then Throw New ArgumentException("no measure " & arrParam(0))
        Dim lstTypes As List(Of String) = arrParam(1).Split(","c).Select(Function(s) s.Trim("'"c, " "c)).ToList()
        Dim dictUnderlying As Dictionary(Of String, Market.Quote) = Market.Quotes().ToDictionary(Function(q) q.Symbol)
        Dim lstRows As New List(Of KeyValuePair(Of Double, String))
        For Each arr As String() In DataStore.Rows("warrants.txt")
            ' Symbol;Underlying;ShareType;Exercise;Ratio;ExpirationDays;Prev;Last;Volume;Value;BoardLot;AvgVal5
            If Not lstTypes.Contains(If(arr(2) = "DW", "V", arr(2))) Then Continue For
            Dim oUnderlying As Market.Quote = dictUnderlying(arr(1))
            Dim dblExercise As Double = Market.Num(arr(3)), dblRatio As Double = Market.Num(arr(4)), intDays As Integer = CInt(arr(5))
            Dim dblPrev As Double = Market.Num(arr(6)), dblLast As Double = Market.Num(arr(7)), dblLot As Double = Market.Num(arr(10))
            Dim dblPremium As Double = (dblLast / dblRatio + dblExercise - oUnderlying.Price) * 100 / oUnderlying.Price
            Dim dblPremiumOnPrev As Double = (dblLast / dblRatio + dblExercise - oUnderlying.Prev) * 100 / oUnderlying.Prev
            Dim dblChg As Double = If(dblPrev = 0, 0, dblLast - dblPrev)
            Dim f As String() = {Encode(arr(0)), Market.Fmt(dblLast), Market.Fmt(dblChg), Market.Fmt(If(dblPrev = 0, 0, dblChg * 100 / dblPrev)),
                                 Market.Fmt(dblPremium), Market.Fmt(dblPremiumOnPrev), Market.Fmt((oUnderlying.Price - dblExercise) * 100 / dblExercise),
                                 Market.Fmt(Market.Num(arr(8)) / dblLot, "0"), Market.Fmt(Market.Num(arr(9)) / 1000, "#,##0.00"), Market.Fmt(Market.Num(arr(11)) / 1000, "#,##0.00"),
                                 Market.Fmt(dblPrev), "", Market.Fmt(RealtimeFeed.ToTick(dblPrev * 1.3, False)), Market.Fmt(RealtimeFeed.ToTick(dblPrev * 0.7, True)),
                                 Market.Fmt(dblLot, "0"), CStr(intDays), Date.Today.AddDays(intDays).ToString("dd MMM yyyy", CultureInfo.InvariantCulture)}
            lstRows.Add(New KeyValuePair(Of Double, String)(dblPremium, String.Join(";", f)))
        Next
        Return String.Join("|", lstRows.OrderByDescending(Function(x) x.Key).Take(30).Select(Function(x) x.Value))
    End Function

End Class
