Imports System.Globalization

' Stands in for: the vendor's end-of-day database, read from data/history.txt (prices),
' data/nvdr.txt (NVDR trading), data/quarters.txt (quarterly results), data/names.txt and
' data/index_members.txt. The ranking Cmds inherit these helpers; "today" is the last day of
' history.txt.
Public MustInherit Class HistoryCmd

    Protected Shared Function Num(ByVal str As String) As Double
        Return Double.Parse(str, CultureInfo.InvariantCulture)
    End Function

    Protected Shared Function Fmt(ByVal dbl As Double, Optional ByVal strFormat As String = "0.00") As String
        Return dbl.ToString(strFormat, CultureInfo.InvariantCulture)
    End Function

    Protected Shared Function ParseDate(ByVal str As String) As Date
        Return Date.ParseExact(str.Trim(), "yyyy-MM-dd", CultureInfo.InvariantCulture)
    End Function

    Protected Shared Function DayText(ByVal dt As Date) As String
        Return dt.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Daily bars {date, open, high, low, close, volume, value}, oldest first, grouped into one
    ''' bar a week (period 4; weeks from Sunday, as the chart counts them), month (5), quarter (6)
    ''' or year (7): the first open, the highest high, the lowest low, the last close and the sums.
    ''' A month bar is dated on the month's first day, the others on their first trading day, as
    ''' the chart dates the bars it opens from live trades. Other periods keep the days.
    ''' </summary>
    Public Shared Function GroupByPeriod(ByVal lstDays As List(Of String()), ByVal intPeriod As Integer) As List(Of String())
        If intPeriod < 4 OrElse intPeriod > 7 Then Return lstDays
        Dim lstBars As New List(Of String())
        Dim strKey As String = Nothing
        For Each arr As String() In lstDays
            Dim dt As Date = ParseDate(arr(0))
            Dim strDayKey As String = PeriodKey(intPeriod, dt)
            If strDayKey <> strKey Then
                strKey = strDayKey
                lstBars.Add(CType(arr.Clone(), String()))
                If intPeriod = 5 Then lstBars.Last()(0) = DayText(New Date(dt.Year, dt.Month, 1))
                Continue For
            End If
            Dim bar As String() = lstBars.Last()
            If Num(arr(2)) > Num(bar(2)) Then bar(2) = arr(2)
            If Num(arr(3)) < Num(bar(3)) Then bar(3) = arr(3)
            bar(4) = arr(4)
            bar(5) = Fmt(Num(bar(5)) + Num(arr(5)), "0")
            bar(6) = Fmt(Num(bar(6)) + Num(arr(6)), "0")
        Next
        Return lstBars
    End Function

    ''' <summary>The week (its Sunday), month, quarter or year a day falls in.</summary>
    Private Shared Function PeriodKey(ByVal intPeriod As Integer, ByVal dt As Date) As String
        Select Case intPeriod
            Case 4 : Return DayText(dt.AddDays(-CInt(dt.DayOfWeek)))
            Case 5 : Return dt.ToString("yyyy-MM", CultureInfo.InvariantCulture)
            Case 6 : Return dt.Year & "Q" & ((dt.Month - 1) \ 3)
            Case Else : Return CStr(dt.Year)
        End Select
    End Function

    ''' <summary>The symbols.txt row of each symbol.</summary>
    Protected Shared Function Symbols() As Dictionary(Of String, String())
        Dim dict As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase)
        For Each arr As String() In DataStore.Rows("symbols.txt")
            dict(arr(0)) = arr
        Next
        Return dict
    End Function

    ''' <summary>history.txt rows by symbol, in date order.</summary>
    Protected Shared Function Daily() As Dictionary(Of String, List(Of String()))
        Dim dict As New Dictionary(Of String, List(Of String()))(StringComparer.OrdinalIgnoreCase)
        For Each arr As String() In DataStore.Rows("history.txt").OrderBy(Function(r) r(0))
            If Not dict.ContainsKey(arr(1)) Then dict(arr(1)) = New List(Of String())
            dict(arr(1)).Add(arr)
        Next
        Return dict
    End Function

    ''' <summary>The trading days of history.txt, latest first.</summary>
    Protected Shared Function TradingDays() As List(Of Date)
        Return DataStore.Rows("history.txt").Select(Function(r) ParseDate(r(0))).Distinct().OrderByDescending(Function(d) d).ToList()
    End Function

    ''' <summary>The history.txt row of the symbol on the last day on or before dtDay, or Nothing.</summary>
    Protected Shared Function DayRow(ByVal lstRows As List(Of String()), ByVal dtDay As Date) As String()
        Dim arrFound As String() = Nothing
        For Each arr As String() In lstRows
            If ParseDate(arr(0)) <= dtDay Then arrFound = arr
        Next
        Return arrFound
    End Function

    ''' <summary>Close of the symbol on the last day on or before dtDay (0 when none).</summary>
    Protected Shared Function CloseOn(ByVal lstRows As List(Of String()), ByVal dtDay As Date) As Double
        Dim arr As String() = DayRow(lstRows, dtDay)
        Return If(arr Is Nothing, 0, Num(arr(5)))
    End Function

    ''' <summary>
    ''' The symbols of a group: an index of index_members.txt, a market (SET, mai), or a sector or
    ''' industry of symbols.txt. Empty for an unknown group.
    ''' </summary>
    Protected Shared Function Members(ByVal strGroup As String) As List(Of String)
        strGroup = strGroup.Trim()
        For Each arr As String() In DataStore.Rows("index_members.txt")
            If String.Equals(arr(0), strGroup, StringComparison.OrdinalIgnoreCase) Then Return arr(1).Split(","c).ToList()
        Next
        Return DataStore.Rows("symbols.txt").Where(Function(r) String.Equals(r(2), strGroup, StringComparison.OrdinalIgnoreCase) OrElse
                                                               String.Equals(r(7), strGroup, StringComparison.OrdinalIgnoreCase) OrElse
                                                               String.Equals(r(8), strGroup, StringComparison.OrdinalIgnoreCase)).Select(Function(r) r(0)).ToList()
    End Function

    ''' <summary>The symbol's quarters of quarters.txt, oldest first.</summary>
    Protected Shared Function Quarters(ByVal strSymbol As String) As List(Of String())
        Return DataStore.Rows("quarters.txt").Where(Function(r) r(0) = strSymbol).OrderBy(Function(r) CInt(r(1)) * 10 + CInt(r(2))).ToList()
    End Function

    Protected Shared Function CompanyName(ByVal strSymbol As String) As String
        For Each arr As String() In DataStore.Rows("names.txt")
            If arr(0) = strSymbol Then Return arr(1)
        Next
        Return strSymbol
    End Function

End Class
