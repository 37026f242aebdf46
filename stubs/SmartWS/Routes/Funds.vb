Imports Newtonsoft.Json

' Stands in for: the vendor's mutual-fund database behind the REST fund API (data/funds.txt and
' data/fund_indicators.txt). Symbols leave the server encoded (Market.Encode), as the clients
' decode them.
Public Module Funds

    ''' <summary>Return periods in the order of their columns in funds.txt (from column 15).</summary>
    Public ReadOnly Periods As String() = {"1D", "1W", "1M", "3M", "6M", "YTD", "1Y", "3Y", "5Y", "10Y", "MAXY"}

    ''' <summary>The 18 measures in the order of fund_indicators.txt (from column 2), numbered from 1 as the clients number them.</summary>
    Public ReadOnly Indicators As String() = {"UpCapture", "ExcessReturn", "Skewness", "StandardDeviation", "DownsideDeviation", "RSquare", "Beta", "DownCapture", "PainRatio", "MaximumDrawdown", "Kurtosis", "ValueAtRisk", "SharpRatio", "SortinoRatio", "Alpha", "InformationRatio", "PainIndex", "Omega"}

    Public Function All() As List(Of String())
        Return DataStore.Rows("funds.txt")
    End Function

    ''' <summary>The fund's row, or Nothing for an unknown or empty symbol.</summary>
    Public Function Find(ByVal strSymbol As String) As String()
        Return All().FirstOrDefault(Function(f) f(0).Equals(strSymbol.Trim(), StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>The fund's fact sheet at this server's address (SmartServer serves it), "-" for a fund that has none.</summary>
    Public Function FactSheetUrl(ByVal arrFund As String(), ByVal oRequest As RouteRequest) As String
        Return If(arrFund(14) = "-", "-", oRequest.Origin & arrFund(14))
    End Function

    ''' <summary>The fund's return (%) over the period, "" when the period is unknown.</summary>
    Public Function PeriodReturn(ByVal arrFund As String(), ByVal strPeriod As String) As String
        Dim i As Integer = Array.IndexOf(Periods, strPeriod.ToUpper())
        Return If(i < 0, "", arrFund(15 + i))
    End Function

    ''' <summary>The measure (1-based index into Indicators) over the period, "" where the data hold none.</summary>
    Public Function Measure(ByVal strSymbol As String, ByVal strPeriod As String, ByVal intIndicator As Integer) As String
        For Each arr As String() In DataStore.Rows("fund_indicators.txt")
            If arr(0) = strSymbol AndAlso arr(1).Equals(strPeriod, StringComparison.OrdinalIgnoreCase) Then Return arr(1 + intIndicator)
        Next
        Return ""
    End Function

    ''' <summary>A figure of the data files as a Decimal, so NAVs keep their four places.</summary>
    Public Function Dec(ByVal strValue As String) As Decimal
        Return Decimal.Parse(strValue, Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The API's envelope: {"status":"200","msg":"","data":...}.</summary>
    Public Function Envelope(ByVal oData As Object) As String
        Return JsonConvert.SerializeObject(New With {.status = "200", .msg = "", .data = oData})
    End Function

End Module
