' Drives the spread price analysis control with trade lines through DataIn and reads back its
' three result panels and one setting box by reflection. NewControl sets spread thresholds of 1, 2
' and 3 and a time of 3. It also excludes one listed DW symbol, then loads the control and starts
' its timer. Panel turns one panel grid into "symbol move xcount" strings, so a whole panel is
' checked in one assertion. Each test closes the hosting form when done.
Imports prjSpreadPriceAnalysis
Imports Xunit

Public Class Part021Tests

    ''' <summary>The control set up as 069 SpreadPriceAnalysis does (NewControl, LoadTemplate, VisibleChanged).</summary>
    Friend Shared Function NewControl() As wcSpreadPriceAnalysis
        Dim oControl As New wcSpreadPriceAnalysis With {.KeyAuth = "USER"}
        Host(oControl)
        oControl.Row = 20
        oControl.DiffLeft = 1
        oControl.DiffCenter = 2
        oControl.DiffRight = 3
        oControl.ContinueCount = True
        oControl.Time = 3
        oControl.ExcludeDW = True
        ' With ExcludeDW on, trades in this symbol must not reach any panel; the first test sends
        ' one and expects it left out.
        oControl.oSymbolsDW.AddRange({"PTT13C2601A"})
        oControl.LoadControl()
        oControl.StartTimer()
        Return oControl
    End Function

    Private Shared Function Panel(ByVal oControl As wcSpreadPriceAnalysis, ByVal intPanel As Integer) As String()
        ' arrGrids holds the panels as Object, so each entry is cast; index 0 is the left panel,
        ' as the tests' expectations show.
        Dim arrGrids As Object() = CType(FieldOf(oControl, "arrGrids"), Object())
        Dim oGrid As DataGridView = CType(arrGrids(intPanel), DataGridView)
        Dim lst As New List(Of String)
        For Each r As DataGridViewRow In oGrid.Rows
            ' Cells 1, 3 and 4 give symbol, spread move and count. The count grows on each new
            ' qualifying move of a symbol, e.g. PTT goes from x1 to x2 in the left panel.
            lst.Add(String.Format("{0} {1} x{2}", r.Cells(1).Value, r.Cells(3).Value, r.Cells(4).Value))
        Next
        Return lst.ToArray()
    End Function

    <Fact>
    Public Sub APriceMoveOfSpreadsWithinTheTimeGoesToEachPanelItReaches()
        Dim oControl As wcSpreadPriceAnalysis = NewControl()
        oControl.DataIn(LeLine("PTT", 34, 10, 34.25))
        oControl.DataIn(LeLine("PTT13C2601A", 0.5, 10, 0.5))
        oControl.DataIn(LeLine("PTT", 34.5, 10, 34.25))      ' two spreads of 0.25
        oControl.DataIn(LeLine("PTT13C2601A", 0.6, 10, 0.5)) ' a DW, left out
        ' PTT went 34 to 34.5, that is 0.50 at 0.25 a spread, so +2 spreads. This reaches
        ' thresholds 1 and 2 but not 3, so panels 0 and 1 get it and panel 2 stays empty.
        Assert.Equal({"PTT +2 x1"}, Panel(oControl, 0))
        Assert.Equal({"PTT +2 x1"}, Panel(oControl, 1))
        Assert.Empty(Panel(oControl, 2))
        ' The next move counts from the last one: one spread down reaches the left panel only.
        oControl.DataIn(LeLine("KBANK", 148, 10, 148))
        oControl.DataIn(LeLine("PTT", 34.25, 10, 34.25))
        oControl.DataIn(LeLine("KBANK", 149.5, 10, 148))     ' three spreads of 0.50
        ' KBANK 148 to 149.5 is +3 spreads of 0.50, enough for all three panels. PTT 34.5 to 34.25
        ' is only -1, so just the left row changes, to -1 x2, while the center panel keeps +2 x1.
        Assert.Equal({"KBANK +3 x1", "PTT -1 x2"}, Panel(oControl, 0))
        Assert.Equal({"KBANK +3 x1", "PTT +2 x1"}, Panel(oControl, 1))
        Assert.Equal({"KBANK +3 x1"}, Panel(oControl, 2))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ASpreadThatIsNoNumberIsNotTakenAndTheSettingIsShownAgain()
        Dim oControl As wcSpreadPriceAnalysis = NewControl()
        Dim bChanged As Boolean = False
        ' ItemChange must stay silent when the typed value is refused.
        AddHandler oControl.ItemChange, Sub(t, s1, s2, s3, b, d) bChanged = True
        Dim oBox As ToolStripTextBox = CType(FieldOf(oControl, "txtSpread2"), ToolStripTextBox)
        oBox.Text = "two"
        ' The key handler is private, so it is reached by reflection and handed Enter as a real
        ' key press would.
        Dim oKeyDown = oControl.GetType().GetMethod("txtSetting_KeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        oKeyDown.Invoke(oControl, {oBox, New KeyEventArgs(Keys.Enter)})
        Assert.False(bChanged)
        ' The refused text is replaced by the current value, and DiffCenter stays 2.
        Assert.Equal("2", oBox.Text)
        Assert.Equal(2.0F, oControl.DiffCenter)
        oControl.FindForm().Close()
    End Sub

End Class
