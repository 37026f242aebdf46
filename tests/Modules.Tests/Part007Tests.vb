' Checks how the alert popup places alerts in its grid under each display mode. A helper docks the
' control in a form, shows the form, loads the controls and only then sets the mode. Each test
' adds two alerts and reads the grid cells back.
Imports TorneRel.Windows.Forms.AlertPopup
Imports Xunit

Public Class Part007Tests

    ''' <summary>
    ''' Every test goes through the same order: the control is added to the form, the form is shown,
    ''' LoadControls runs, and DisplayMode is set last, before any alert is added.
    ''' </summary>
    Private Shared Function ShownPopup(ByVal oForm As Form, ByVal oMode As enumDisplayMode) As wcAlertPopup
        Dim wc As New wcAlertPopup With {.Dock = DockStyle.Fill}
        oForm.Controls.Add(wc)
        oForm.Show()
        wc.LoadControls()
        wc.DisplayMode = oMode
        Return wc
    End Function

    <Fact>
    Public Sub WaterfallPutsTheNewestAlertOnTop()
        Using oForm As New Form With {.Width = 900, .Height = 400}
            Dim wc = ShownPopup(oForm, enumDisplayMode.Waterfall)
            ' In Waterfall the second alert (AOT) is expected in row 2 and the first is pushed to
            ' row 3. The symbol and comment cells carry a leading space, while the condition cell
            ' in column 2 has none.
            wc.AddAlert("PTT", "Price >= 35", "35.25", "1.00", "1000", "35250", "10:15:00", "Take profit", "B", "", "")
            wc.AddAlert("AOT", "Price <= 61", "60.75", "-0.75", "500", "30375", "10:16:00", "Cut loss", "S", "", "")
            Assert.Equal(" AOT", wc.oGridList.TextMatrix(2, 1))
            Assert.Equal(" PTT", wc.oGridList.TextMatrix(3, 1))
            Assert.Equal("Price >= 35", wc.oGridList.TextMatrix(3, 2))
            Assert.Equal(" Take profit", wc.oGridList.TextMatrix(3, 9))
        End Using
    End Sub

    <Fact>
    Public Sub ReplaceWritesInTurnAndMarksTheNewest()
        Using oForm As New Form With {.Width = 900, .Height = 400}
            Dim wc = ShownPopup(oForm, enumDisplayMode.Replace)
            wc.AddAlert("PTT", "Price >= 35", "35.25", "1.00", "1000", "35250", "10:15:00", "", "B", "", "")
            wc.AddAlert("AOT", "Price <= 61", "60.75", "-0.75", "500", "30375", "10:16:00", "", "S", "", "")
            ' Rows are found by searching column 1 rather than by fixed index, because Replace
            ' only has to put AOT directly after PTT. Only the newest row gets the DimGray back
            ' colour.
            Dim intPtt = Enumerable.Range(1, wc.oGridList.Rows).First(Function(r) wc.oGridList.TextMatrix(r, 1) = " PTT")
            Dim intAot = Enumerable.Range(1, wc.oGridList.Rows).First(Function(r) wc.oGridList.TextMatrix(r, 1) = " AOT")
            Assert.Equal(intPtt + 1, intAot)
            Assert.Equal(Color.DimGray, wc.oGridList.BackColorMatrix(intAot, 1))
            Assert.NotEqual(Color.DimGray, wc.oGridList.BackColorMatrix(intPtt, 1))
        End Using
    End Sub

End Class
