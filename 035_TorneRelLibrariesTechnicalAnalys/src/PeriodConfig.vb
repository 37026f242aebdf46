''' <summary>
''' Describes how much history to load and how much to display, each as a count paired with a unit
''' from PeriodUnits, which offers plain record counts besides time spans.
''' </summary>
Public Class PeriodConfig
    Public Enum PeriodUnits
        HourUnit
        DayUnit
        MonthUnit
        YearUnit
        Records
        Min ' minutes (069 StockChart SetValueToPeriod)
    End Enum
    Public Property DisplayHistoricalUnit As PeriodUnits
    Public Property LoadHistoricalUnit As PeriodUnits
    Public Property LoadHistorical As Integer
    Public Property DisplayHistorical As Integer

    Sub New()
    End Sub
End Class
