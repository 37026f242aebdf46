Imports System.Drawing
Imports System.Windows.Forms
Imports TorneRel.Libraries.TechnicalAnalysis
Imports TorneRel.Windows.Forms.StockChart
Imports Xunit

''' <summary>The chart stand-in draws the price style the Graph sets as it is named.</summary>
Public Class ChartStandInPriceStyleTests

    <Fact>
    Public Sub BarStyleDrawsEachRecordAsAnOpenHighLowCloseBar()
        Using host As New Form With {.Size = New Size(800, 600)}
            Dim control As New StockChart With {.Dock = DockStyle.Fill}
            host.Controls.Add(control)
            host.Show()
            control.CommandString = ".BAR;SYS_BAR"
            control.Initial()
            control.AddSymbol("AAA")
            ' Daily records open,high,low,close.
            Dim bars As String() = {"10,13,9,12", "12,14,10,11", "11,13,9,10", "10,12,8,11", "11,14,10,13"}
            Dim db As New Database
            db.OpenDatabase(String.Join("|", bars.Select(Function(b, i) New Date(2024, 1, 1).AddDays(i).ToString("yyyy-MM-dd") & "," & b & ",100,1000")), ",")
            control.ActiveChart.Data.Add(db)
            control.EnterCommand(".BAR")

            Dim chart = control.AxStockChart
            Using bmp As New Bitmap(chart.Width, chart.Height)
                chart.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
                ' The third record (open 11, high 13, low 9, close 10), at the middle of its fifth of the plot.
                Dim count As Integer = chart.LastVisibleRecord - chart.FirstVisibleRecord + 1
                Dim sngStep As Single = CSng((chart.GetXScalePosition() - chart.RightDrawingSpacePixels) / count)
                Dim x As Integer = CInt((3 - chart.FirstVisibleRecord + 0.5) * sngStep)
                Dim inked As Func(Of Integer, Integer, Boolean) =
                    Function(px, py) (From dx In {-1, 0, 1} From dy In {-1, 0, 1}
                                      Select bmp.GetPixel(px + dx, py + dy).ToArgb()).Any(Function(c) c <> chart.ChartBackColor.ToArgb())
                ' Its high-low line above the close, and the open's tick left of it.
                Assert.True(inked(x, chart.GetYPixel(12.5)))
                Assert.True(inked(CInt(x - sngStep / 5), chart.GetYPixel(11)))
            End Using
        End Using
    End Sub
End Class
