''' <summary>
''' "% Net Profit Margin Analysis" of one symbol: net profit as a percent of revenue per quarter
''' (CompareBy.Quarter) or per year (CompareBy.Year), consolidated or company-only (DisplayValue),
''' from FromYear to ToYear (Cmd 0175), charted above the table. A year's margin is its summed net
''' profit over its summed revenue; a quarter the reply lacks shows "N/A".
''' </summary>
Public Class wcPercentNetProfitMarginAnalysis
    Inherits wcQuarterlyResults

    Private WithEvents cboValueType As New ComboBox With {.Width = 110, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private WithEvents cboCompareBy As New ComboBox With {.Width = 80, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private m_TypeValue As DisplayValue = DisplayValue.Cons
    Private m_TypeCompare As CompareBy = CompareBy.Quarter
    Private bSetting As Boolean

    Public Sub New()
        cboValueType.Items.AddRange({"Consolidated", "Company"})
        cboCompareBy.Items.AddRange({"Quarter", "Year"})
        pnlTop.Controls.AddRange({cboValueType, cboCompareBy})
        pnlTop.Controls.SetChildIndex(cboValueType, 3)
        pnlTop.Controls.SetChildIndex(cboCompareBy, 4)
        ShowChoices()
    End Sub

    Public Property TypeValue() As DisplayValue
        Get
            Return m_TypeValue
        End Get
        Set(ByVal value As DisplayValue)
            m_TypeValue = value
            ShowChoices()
            If bLoaded Then ShowData()
        End Set
    End Property

    Public Property TypeCompare() As CompareBy
        Get
            Return m_TypeCompare
        End Get
        Set(ByVal value As CompareBy)
            m_TypeCompare = value
            ShowChoices()
            If bLoaded Then ShowData()
        End Set
    End Property

    Private Sub ShowChoices()
        bSetting = True
        cboValueType.SelectedIndex = CInt(m_TypeValue)
        cboCompareBy.SelectedIndex = CInt(m_TypeCompare)
        bSetting = False
    End Sub

    ''' <summary>Net profit and revenue of a year's quarter (1-4) of the shown DisplayValue; NaN where lacking.</summary>
    Private Function Figure(ByVal arrYear As String(), ByVal intQuarter As Integer, ByVal intItem As Integer) As Double
        Dim arr As String() = arrYear(intQuarter + 1).Split(","c)
        Dim intIndex As Integer = CInt(m_TypeValue) * 2 + intItem
        If intIndex >= arr.Length OrElse Not IsNumeric(arr(intIndex)) Then Return Double.NaN
        Return Val(arr(intIndex))
    End Function

    ''' <summary>The margin in percent of the quarters from intFirst to intLast of a year; NaN without figures.</summary>
    Private Function Margin(ByVal arrYear As String(), ByVal intFirst As Integer, ByVal intLast As Integer) As Double
        Dim dblProfit, dblRevenue As Double
        Dim bAny As Boolean
        For q As Integer = intFirst To intLast
            Dim dblP As Double = Figure(arrYear, q, 0), dblR As Double = Figure(arrYear, q, 1)
            If Double.IsNaN(dblP) OrElse Double.IsNaN(dblR) Then Continue For
            dblProfit += dblP : dblRevenue += dblR : bAny = True
        Next
        If Not bAny OrElse dblRevenue = 0 Then Return Double.NaN
        Return dblProfit * 100 / dblRevenue
    End Function

    ''' <summary>The table (a row a year: Q1-Q4 and the year) and the bars of the chosen comparison.</summary>
    Protected Overrides Sub ShowData()
        gridData.Columns.Clear()
        For Each strName As String In {"Year", "Q1", "Q2", "Q3", "Q4", "Year %", "As of"}
            gridData.Columns.Add(strName, strName)
            gridData.Columns(gridData.Columns.Count - 1).SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        gridData.Columns(6).Visible = ShowFiscalYearEnd
        lstBars.Clear()
        For Each arrYear As String() In lstYears
            Dim strYear As String = YearText(CInt(arrYear(0)))
            gridData.Rows.Add(strYear, ValueText(Margin(arrYear, 1, 1)), ValueText(Margin(arrYear, 2, 2)), ValueText(Margin(arrYear, 3, 3)),
                              ValueText(Margin(arrYear, 4, 4)), ValueText(Margin(arrYear, 1, 4)), arrYear(1))
            If m_TypeCompare = CompareBy.Year Then
                lstBars.Add(Tuple.Create(strYear, Margin(arrYear, 1, 4), RectangleF.Empty))
            Else
                For q As Integer = 1 To 4
                    lstBars.Add(Tuple.Create("Q" & q & "/" & strYear, Margin(arrYear, q, q), RectangleF.Empty))
                Next
            End If
        Next
        For Each oRow As DataGridViewRow In gridData.Rows
            For i As Integer = 1 To 5
                oRow.Cells(i).Style.ForeColor = If(Val(CStr(oRow.Cells(i).Value)) < 0, DownColor, UpColor)
            Next
        Next
        PictureBox.Invalidate()
    End Sub

    Private Sub cboValueType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboValueType.SelectedIndexChanged, cboCompareBy.SelectedIndexChanged
        If bSetting OrElse Not bLoaded Then Exit Sub
        m_TypeValue = CType(cboValueType.SelectedIndex, DisplayValue)
        m_TypeCompare = CType(cboCompareBy.SelectedIndex, CompareBy)
        ShowData()
        RaiseLoadComplete()
    End Sub

End Class
