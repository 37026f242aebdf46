' Stands in for: the server's foreign boards that 081 prjForeign.wcForeign loads before the
' real-time FRIDX, FOREX and COMMOD (and IU) messages update them. No request code for it is in the
' tree; 0166 is this stand-in's. Param: the board (Index, Exchange or Commod, any case). Reply:
' "|"-separated rows in the order of data/foreign.txt, one per symbol of that group whose day
' indices.txt holds (the SET's moved by its members' trades, Quotes.Indices):
' symbol;name;prev;open;high;low;last;chg;%chg;time. Another param: empty.
<Cmd("0166")>
Public Class Cmd0166
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim dictIndices As Dictionary(Of String, String()) = Quotes.Indices()
        Dim strGroup As String = Quotes.Key(oRequest.Param)
        Dim lstRows As New List(Of String)
        For Each arr As String() In DataStore.Rows("foreign.txt")
            ' Group;Symbol;Name, and the day: Symbol;Prev;Open;High;Low;Last;Time
            Dim arrDay As String() = Nothing
            If arr(0) <> strGroup OrElse Not dictIndices.TryGetValue(arr(1), arrDay) Then Continue For
            Dim dblPrev As Double = Num(arrDay(1)), dblLast As Double = Num(arrDay(5))
            lstRows.Add(String.Join(";", {arr(1), arr(2), arrDay(1), arrDay(2), arrDay(3), arrDay(4), arrDay(5),
                Fmt(dblLast - dblPrev, "0.0000"), Fmt(If(dblPrev = 0, 0, (dblLast - dblPrev) * 100 / dblPrev)), arrDay(6)}))
        Next
        Return String.Join("|", lstRows)
    End Function

End Class
