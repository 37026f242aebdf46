''' <summary>
''' Public integer fields describing a period's historical load and display limits; all start at
''' zero, with no checks.
''' </summary>
Public Class clsPeriodConfig
    Public NamePeriod As Integer
    Public LimitLoadHistorical As Integer
    Public DisplayHistorical As Integer
    Public LoadHistoricalUnit As Integer
    Public DisplayHistoricalUnit As Integer
    Public LoadHistorical As Integer
    Public MaxLoadHistorical As Integer
    Public PeriodPriceStyle As Integer
    Public LimitLoadCompressHistorical As Integer
End Class
