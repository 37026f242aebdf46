Imports prjMostActiveByPeriod
Imports Xunit

' No server is needed; the collection keeps these tests from running beside the other window tests,
' since two threads must not drive WinForms at once.
<Collection("SmartWS")>
Public Class Part020Tests

    ''' <summary>
    ''' An LE line as the real-time port sends it: the 38 SET_LE fields (price at 1, volume in board
    ''' lots at 5, previous close at 9, change at 10), then IPO, industry, board lot, instrument
    ''' type, ceiling, floor and sector.
    ''' </summary>
    Private Shared Function LeLine(ByVal strSymbol As String, ByVal dblPrice As Double, ByVal intLots As Integer, ByVal dblPrev As Double) As String
        Dim f(44) As String
        For i As Integer = 0 To 44
            f(i) = ""
        Next
        f(0) = strSymbol : f(1) = dblPrice.ToString("0.00") : f(5) = intLots.ToString()
        f(9) = dblPrev.ToString("0.00") : f(10) = (dblPrice - dblPrev).ToString("0.00")
        f(38) = "0" : f(40) = "100" : f(41) = "A" : f(42) = (dblPrev * 1.3).ToString("0.00") : f(43) = (dblPrev * 0.7).ToString("0.00")
        Return "LE," & String.Join(";", f)
    End Function

    ''' <summary>Created and loaded as 069 MostActiveByPeriod does for the value ranking.</summary>
    Private Shared Function LoadMostActive() As wcMostActiveByPeriod
        Dim oControl As New wcMostActiveByPeriod With {.MostActiveType = MostActType.Value, .Rows = 5}
        Host(oControl)
        oControl.PeriodValue1 = 1 : oControl.PeriodValue2 = 2 : oControl.PeriodValue3 = 3 : oControl.PeriodValue4 = 4
        oControl.LoadControl()
        Return oControl
    End Function

    <Fact>
    Public Sub RanksTheTradedStocksByTheirValueInThePeriod()
        Dim oControl As wcMostActiveByPeriod = LoadMostActive()
        ' PTT 1,200 + 600 lots (4.14 + 2.06 M฿), AOT 450 lots (2.78 M฿), KBANK 80 lots (1.19 M฿).
        For Each strLine As String In {LeLine("PTT", 34.5, 1200, 34.25), LeLine("AOT", 61.75, 450, 61.5), LeLine("KBANK", 148.5, 80, 148), LeLine("PTT", 34.25, 600, 34.25)}
            oControl.DataIn(strLine)
        Next
        Dim oGrid As clsGridList.clsGridList = oControl.oListsOfGridList.oGrids(0)
        Assert.Equal({"PTT", "AOT", "KBANK", ""}, {oGrid.TextMatrix(2, 1), oGrid.TextMatrix(3, 1), oGrid.TextMatrix(4, 1), oGrid.TextMatrix(5, 1)})
        Assert.Equal("34.25", oGrid.TextMatrix(2, 2))
        Assert.Equal("0.25", oGrid.TextMatrix(3, 3))
        ' Every table gets the same trades until its own period runs out.
        Assert.Equal("PTT", oControl.oListsOfGridList.oGrids(3).TextMatrix(2, 1))
    End Sub

    <Fact>
    Public Sub APeriodWithADecimalPointIsRefused()
        Dim oControl As wcMostActiveByPeriod = LoadMostActive()
        oControl.DataIn(LeLine("AOT", 61.75, 450, 61.5))
        Dim tbSetTime1 As TextBox = CType(FieldOf(oControl, "tbSetTime1"), TextBox)
        tbSetTime1.Text = "1.5"
        Application.DoEvents()
        Assert.Equal(1.0, oControl.PeriodValue1)
        Assert.Equal("1", tbSetTime1.Text)
        Assert.Equal("AOT", oControl.oListsOfGridList.oGrids(0).TextMatrix(2, 1))
    End Sub

End Class
