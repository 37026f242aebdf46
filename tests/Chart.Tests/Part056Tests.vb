Imports TorneRel.Libraries.TechnicalAnalysis
Imports TorneRel.Windows.Forms.StockChart
Imports Xunit

Public Class Part056Tests

    ' Daily records "open,high,low,close" from 2024-01-01, volume 100.
    Private Shared Function Records(ParamArray bars() As String) As Database
        Dim lines As New List(Of String)
        For i As Integer = 0 To bars.Length - 1
            lines.Add(New Date(2024, 1, 1).AddDays(i).ToString("yyyy-MM-dd") & "," & bars(i) & ",100")
        Next
        Dim db As New Database
        db.OpenDatabase(String.Join("|", lines), ",")
        Return db
    End Function

    Private Shared Function Closes(db As Database) As Double()
        Dim rs As Recordset = db.GetRecordSet
        Return Enumerable.Range(0, CInt(db.GetRecordCount)).Select(Function(i) CDbl(rs.GetValue("Close", i))).ToArray()
    End Function

    <Fact>
    Public Sub ControlStartsWithThePeriodSettingsAndAChart()
        Using chart As New StockChart
            chart.CreateControl()
            chart.Initial()
            Assert.NotNull(chart.ActiveChart)
            Assert.Equal(7, chart.ChartPermission.PeriodConfigs.Count)
            Assert.Same(chart.ChartPermission, chart.ActiveChart.ChartPermission)
        End Using
    End Sub
End Class
