''' <summary>
''' "Net Profit Analysis" of one symbol: its consolidated net profit per quarter in million baht,
''' from FromYear to ToYear (Cmd 0175, asked from the year before FromYear), charted above the
''' table; each year is compared by the growth of its net profit (the sum of the quarters held)
''' over the year before. A quarter the reply lacks shows "N/A".
''' </summary>
Public Class wcNetProfitAnalysis
    Inherits TorneRel.Windows.Forms.PercentNetProfitMarginAnalysis.wcQuarterlyResults

    ''' <summary>The SET and mai symbols, which have statements; one of them or of the ComboBox items is asked for.</summary>
    Public oListOfSymbolSetMai As New List(Of String)
    Private m_TypeValue As DisplayValue = DisplayValue.NetProfit
    Private m_TypeCompare As CompareBy = CompareBy.Growth

    Public Property TypeValue() As DisplayValue
        Get
            Return m_TypeValue
        End Get
        Set(ByVal value As DisplayValue)
            m_TypeValue = value
            If bLoaded Then ShowData()
        End Set
    End Property

    Public Property TypeCompare() As CompareBy
        Get
            Return m_TypeCompare
        End Get
        Set(ByVal value As CompareBy)
            m_TypeCompare = value
            If bLoaded Then ShowData()
        End Set
    End Property

    Protected Overrides Function Accepts(ByVal strSymbol As String) As Boolean
        Return MyBase.Accepts(strSymbol) OrElse oListOfSymbolSetMai.Contains(strSymbol)
    End Function

    ''' <summary>The year before FromYear gives the growth of the first year.</summary>
    Protected Overrides Function FirstYearAsked() As Integer
        Return CInt(FromYear) - 1
    End Function

    Protected Overrides Function ValueText(ByVal dbl As Double) As String
        Return If(Double.IsNaN(dbl), "N/A", dbl.ToString("#,##0.00"))
    End Function

    ''' <summary>Net profit in million baht of a year's quarter (1-4); NaN where lacking.</summary>
    Private Shared Function Profit(ByVal arrYear As String(), ByVal intQuarter As Integer) As Double
        Dim str As String = arrYear(intQuarter + 1).Split(","c)(0)
        Return If(IsNumeric(str), Val(str) / 1000000, Double.NaN)
    End Function

    ''' <summary>A year's net profit: the sum of the quarters held; NaN with none.</summary>
    Private Shared Function YearProfit(ByVal arrYear As String()) As Double
        Dim dblSum As Double = Double.NaN
        For q As Integer = 1 To 4
            If Not Double.IsNaN(Profit(arrYear, q)) Then dblSum = If(Double.IsNaN(dblSum), 0, dblSum) + Profit(arrYear, q)
        Next
        Return dblSum
    End Function

    ''' <summary>
    ''' The table (a row a year: Q1-Q4, the year's net profit and its growth in percent over the
    ''' year before, N/A where either is lacking or the year before made none) and a bar a quarter.
    ''' </summary>
    Protected Overrides Sub ShowData()
        gridData.Columns.Clear()
        For Each strName As String In {"Year", "Q1", "Q2", "Q3", "Q4", "Net Profit", "% Growth", "As of"}
            gridData.Columns.Add(strName, strName)
            gridData.Columns(gridData.Columns.Count - 1).SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        gridData.Columns(7).Visible = ShowFiscalYearEnd
        lstBars.Clear()
        Dim dblBefore As Double = Double.NaN
        For Each arrYear As String() In lstYears
            Dim dblYear As Double = YearProfit(arrYear)
            Dim dblGrowth As Double = If(dblBefore > 0, (dblYear - dblBefore) * 100 / dblBefore, Double.NaN)
            dblBefore = dblYear
            If CInt(arrYear(0)) < CInt(FromYear) Then Continue For
            Dim strYear As String = YearText(CInt(arrYear(0)))
            gridData.Rows.Add(strYear, ValueText(Profit(arrYear, 1)), ValueText(Profit(arrYear, 2)), ValueText(Profit(arrYear, 3)),
                              ValueText(Profit(arrYear, 4)), ValueText(dblYear), ValueText(dblGrowth), arrYear(1))
            For q As Integer = 1 To 4
                lstBars.Add(Tuple.Create("Q" & q & "/" & strYear, Profit(arrYear, q), RectangleF.Empty))
            Next
        Next
        For Each oRow As DataGridViewRow In gridData.Rows
            For i As Integer = 1 To 6
                oRow.Cells(i).Style.ForeColor = If(Val(CStr(oRow.Cells(i).Value).Replace(",", "")) < 0, DownColor, UpColor)
            Next
        Next
        PictureBox.Invalidate()
    End Sub

End Class
