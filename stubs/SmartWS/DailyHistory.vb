Imports System.Globalization

' Stands in for: the vendor's daily price history. Daily closes of the symbols come from
' data/closes.txt (consecutive weekdays ending on the weekday before today); the market, industry,
' sector and listed indexes of data/indexes.txt are computed from their members' closes.
Public Module DailyHistory

    ''' <summary>The weekdays that closes.txt covers, oldest first, for a row of intCount closes.</summary>
    Public Function TradingDates(ByVal intCount As Integer) As List(Of Date)
        Dim lst As New List(Of Date)
        Dim dtm As Date = Date.Today
        While lst.Count < intCount
            dtm = dtm.AddDays(-1)
            If dtm.DayOfWeek <> DayOfWeek.Saturday AndAlso dtm.DayOfWeek <> DayOfWeek.Sunday Then lst.Insert(0, dtm)
        End While
        Return lst
    End Function

    ''' <summary>Daily closes of a symbol, oldest first; Nothing for a symbol that closes.txt lacks.</summary>
    Public Function Closes(ByVal strSymbol As String) As Double()
        For Each arr As String() In DataStore.Rows("closes.txt")
            If String.Equals(arr(0), strSymbol, StringComparison.OrdinalIgnoreCase) Then
                Return Array.ConvertAll(arr(1).Split(","c), Function(s) Double.Parse(s, CultureInfo.InvariantCulture))
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>The symbols.txt row of a symbol: Symbol;Secnum;Market;InstrumentType;BoardLot;Prev;IPO;Industry;Sector.</summary>
    Public Function SymbolRow(ByVal strSymbol As String) As String()
        Return DataStore.Rows("symbols.txt").Find(Function(arr) String.Equals(arr(0), strSymbol, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>The indexes.txt row of the given kind (M, I, S, X), market and name; Nothing if none.</summary>
    Public Function IndexRow(ByVal strKind As String, ByVal strMarket As String, ByVal strName As String) As String()
        Return DataStore.Rows("indexes.txt").Find(Function(arr) arr(1) = strKind AndAlso (strMarket = "" OrElse arr(2) = strMarket) AndAlso (strName = "" OrElse String.Equals(arr(0), strName, StringComparison.OrdinalIgnoreCase)))
    End Function

    ''' <summary>The symbols an indexes.txt row is computed from.</summary>
    Public Function Members(ByVal arrIndex As String()) As List(Of String)
        If arrIndex(1) = "X" Then Return New List(Of String)(arrIndex(4).Split(","c))
        Dim lst As New List(Of String)
        For Each arr As String() In DataStore.Rows("symbols.txt")
            If arr(2) = arrIndex(2) AndAlso (arrIndex(1) = "M" OrElse (arrIndex(1) = "I" AndAlso arr(7) = arrIndex(0)) OrElse (arrIndex(1) = "S" AndAlso arr(8) = arrIndex(0))) Then lst.Add(arr(0))
        Next
        Return lst
    End Function

    ''' <summary>
    ''' An index's daily values, oldest first: the members' summed closes, scaled so that the last
    ''' day gives the row's Prev close, rounded to two decimals.
    ''' </summary>
    Public Function IndexValues(ByVal arrIndex As String()) As Double()
        Dim arrSum As Double() = Nothing
        For Each strSymbol As String In Members(arrIndex)
            Dim arrCloses As Double() = Closes(strSymbol)
            If arrSum Is Nothing Then ReDim arrSum(arrCloses.Length - 1)
            For i As Integer = 0 To arrCloses.Length - 1
                arrSum(i) += arrCloses(i)
            Next
        Next
        Dim dblScale As Double = Double.Parse(arrIndex(5), CultureInfo.InvariantCulture) / arrSum(arrSum.Length - 1)
        Return Array.ConvertAll(arrSum, Function(d) Math.Round(d * dblScale, 2))
    End Function

    ''' <summary>
    ''' Today's value so far of a symbol (its last trade, else its previous close, Quotes.SetDay)
    ''' or, given arrIndex, of that index, computed from its members' as IndexValues computes a day.
    ''' </summary>
    Public Function TodayValue(ByVal strSymbol As String, Optional ByVal arrIndex As String() = Nothing) As Double
        Dim dictDay As Dictionary(Of String, DayQuote) = Quotes.SetDay()
        Dim fnToday As Func(Of String, Double) = Function(s) If(dictDay(s).Last = 0, dictDay(s).Prev, dictDay(s).Last)
        If arrIndex Is Nothing Then Return fnToday(strSymbol.ToUpperInvariant())
        Dim lstMembers As List(Of String) = Members(arrIndex)
        Return Math.Round(lstMembers.Sum(fnToday) * Double.Parse(arrIndex(5), CultureInfo.InvariantCulture) / lstMembers.Sum(Function(s) Closes(s).Last()), 2)
    End Function

    ''' <summary>
    ''' "yyyy-MM-dd;value#..." of the days from dtmFrom to dtmTo (both included), or of the last
    ''' intLast days when intLast is above 0; today's value (dblToday, when given) ends a range
    ''' that holds today.
    ''' </summary>
    Public Function SeriesText(ByVal arrValues As Double(), ByVal dtmFrom As Date, ByVal dtmTo As Date, Optional ByVal intLast As Integer = 0, Optional ByVal dblToday As Double = Double.NaN) As String
        Dim lstDates As List(Of Date) = TradingDates(arrValues.Length)
        Dim lst As New List(Of String)
        For i As Integer = If(intLast > 0, Math.Max(0, arrValues.Length - intLast), 0) To arrValues.Length - 1
            If intLast > 0 OrElse (lstDates(i) >= dtmFrom.Date AndAlso lstDates(i) <= dtmTo.Date) Then
                lst.Add(lstDates(i).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & ";" & arrValues(i).ToString("0.00", CultureInfo.InvariantCulture))
            End If
        Next
        If Not Double.IsNaN(dblToday) AndAlso Date.Today >= dtmFrom.Date AndAlso Date.Today <= dtmTo.Date Then lst.Add(Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & ";" & dblToday.ToString("0.00", CultureInfo.InvariantCulture))
        Return String.Join("#", lst)
    End Function

End Module
