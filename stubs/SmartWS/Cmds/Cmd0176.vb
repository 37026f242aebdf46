Imports System.Globalization

' Stands in for: the server's returns of a group of symbols over a period, which 089
' wcReturnAnalysis graphs; the request is not in the tree, so 0176 is this project's own code.
' Param: "group|symbols|period|start|end": symbols a comma list, or empty for the members of the
' group (a sector or industry of symbols.txt); group "ALL SECTOR" gives the SET sector indexes of
' indexes.txt. Period 1-5 counts 1, 5, 20, 60 or 120 trading days back (closes.txt); period 0
' (fixed) runs from start to end (yyyy-MM-dd). Reply: "start;end#rows", rows "|"-separated,
' "name;base;last;NVDR net value;volume;value": the close on the start day, the last price of the
' day (or the close on the end day), the NVDR buy less sell value (baht) of nvdr.txt's days of the
' period, and the day's volume and value (K฿, as the LE lines' AccValue that 089 shows live in the
' same column). A symbol without closes is left out.
<Cmd("0176")>
Public Class Cmd0176
    Inherits HistoryCmd
    Implements ICmd

    Private Shared ReadOnly DaysBack As Integer() = {0, 1, 5, 20, 60, 120}

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        Dim intPeriod As Integer = CInt(arrParam(2))
        Dim lstDates As List(Of Date) = DailyHistory.TradingDates(120)
        Dim intBase, intEnd As Integer
        If intPeriod = 0 Then
            Dim dtStart As Date = ParseDate(arrParam(3)), dtEnd As Date = ParseDate(arrParam(4))
            If dtStart > dtEnd Then Throw New ArgumentException("start date after end date")
            intBase = Math.Max(0, lstDates.FindLastIndex(Function(d) d <= dtStart))
            intEnd = lstDates.FindLastIndex(Function(d) d <= dtEnd)
        Else
            intBase = lstDates.Count - DaysBack(intPeriod)
            intEnd = lstDates.Count
        End If
        Dim lstNvdrDays As List(Of Date) = DataStore.Rows("nvdr.txt").Select(Function(r) ParseDate(r(0))).Distinct().OrderBy(Function(d) d).ToList()
        If intPeriod <> 0 Then lstNvdrDays = lstNvdrDays.Skip(Math.Max(0, lstNvdrDays.Count - DaysBack(intPeriod))).ToList()
        Dim dtEndDay As Date = If(intEnd >= lstDates.Count, Date.Today, lstDates(intEnd))
        If intPeriod = 0 Then lstNvdrDays = lstNvdrDays.Where(Function(d) d > lstDates(intBase) AndAlso d <= dtEndDay).ToList()

        Dim lstRows As New List(Of String)
        If arrParam(0) = "ALL SECTOR" Then
            For Each arr As String() In DataStore.Rows("indexes.txt").Where(Function(r) r(1) = "S" AndAlso r(2) = "SET")
                Dim arrValues As Double() = DailyHistory.IndexValues(arr)
                lstRows.Add(arr(0) & ";" & Fmt(arrValues(intBase)) & ";" & Fmt(arrValues(Math.Min(intEnd, arrValues.Length - 1))) & ";0;0;0")
            Next
        Else
            Dim lstSymbols As List(Of String) = If(arrParam(1) = "", Members(arrParam(0)), arrParam(1).Split(","c).ToList())
            Dim dictQuotes As Dictionary(Of String, Market.Quote) = Market.Quotes().ToDictionary(Function(q) q.Symbol, StringComparer.OrdinalIgnoreCase)
            For Each strSymbol As String In lstSymbols
                Dim arrCloses As Double() = DailyHistory.Closes(strSymbol)
                If arrCloses Is Nothing OrElse Not dictQuotes.ContainsKey(strSymbol) Then Continue For
                Dim q As Market.Quote = dictQuotes(strSymbol)
                Dim dblLast As Double = If(intEnd >= arrCloses.Length, q.Price, arrCloses(intEnd))
                Dim dblNvdr As Double = DataStore.Rows("nvdr.txt").Where(Function(r) String.Equals(r(1), strSymbol, StringComparison.OrdinalIgnoreCase) AndAlso lstNvdrDays.Contains(ParseDate(r(0)))).Sum(Function(r) Num(r(3)) - Num(r(5)))
                lstRows.Add(q.Symbol & ";" & Fmt(arrCloses(intBase)) & ";" & Fmt(dblLast) & ";" & Fmt(dblNvdr, "0") & ";" & Fmt(q.Volume, "0") & ";" & Fmt(q.Value / 1000))
            Next
        End If
        Return DayText(lstDates(intBase)) & ";" & DayText(dtEndDay) & "#" & String.Join("|", lstRows)
    End Function

End Class
