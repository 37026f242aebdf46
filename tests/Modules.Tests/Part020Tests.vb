Imports prjMostActiveByPeriod
Imports Xunit

Public Class Part020Tests
    Implements IDisposable

    Private oControl As wcMostActiveByPeriod

    ''' <summary>
    ''' Created and loaded as 069 MostActiveByPeriod does for the value ranking. The control is
    ''' disposed after the test: its countdown timer Invokes on it every second, which would block
    ''' once no thread pumps its messages.
    ''' </summary>
    Private Function LoadMostActive() As wcMostActiveByPeriod
        oControl = New wcMostActiveByPeriod With {.MostActiveType = MostActType.Value, .Rows = 5}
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

    <Fact>
    Public Sub APeriodOfNinetyMinutesShowsOneHourThirtyWhereTheDecimalSeparatorIsAComma()
        Dim oControl As wcMostActiveByPeriod = LoadMostActive()
        Dim oCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Try
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            oControl.PeriodValue1 = 90
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = oCulture
        End Try
        Assert.Equal("Min(s) - 01:30:00 Min(s)", CType(FieldOf(oControl, "lbMin1"), Label).Text)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        oControl.Dispose()
    End Sub

End Class
