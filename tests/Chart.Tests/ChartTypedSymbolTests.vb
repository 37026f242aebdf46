Imports TorneRel.Windows.Forms.StockChart
Imports System.Windows.Forms
Imports Xunit

''' <summary>A symbol typed in the Graph's box and Return loads it.</summary>
Partial Public Class Part056Tests

    ''' <summary>Return while the box suggests comes as a key press only (Mono): the chart loads the typed symbol.</summary>
    <Fact>
    Public Sub ASymbolTypedAndReturnAsAKeyPressLoads()
        Using control As StockChart = ServerControl()
            Open(control, "PTT", Function() HasBars(control))
            Dim cmbSymbol = CType(control.Controls.Find("cmbSymbol", True)(0), ComboBox)
            cmbSymbol.Text = "DELTA"
            GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(cmbSymbol, {New KeyPressEventArgs(ChrW(Keys.Enter))})
            WaitFor(Function() control.ActiveChart.ActiveSymbol = "DELTA" AndAlso HasBars(control))
            Assert.Equal("DELTA", control.ActiveChart.ActiveSymbol)
        End Using
    End Sub

End Class
