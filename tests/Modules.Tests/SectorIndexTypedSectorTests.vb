Imports prjSectorIndex
Imports TorneRel.Libraries.StockGridView
Imports Xunit

''' <summary>
''' Sector Index: a sector typed in the box and Return fills the selected row,
''' and the row's last column shows beside the vertical scroll bar.
''' </summary>
<Collection("SmartWS")>
Public Class SectorIndexTypedSectorTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>Set up as 069 SectorIndex opens it from the menu: 20 blank rows, the box suggesting the sectors.</summary>
    <Fact>
    Public Sub ASectorTypedAndReturnFillsItsRowBesideTheScrollBar()
        Dim wc As New wcSectorIndex With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl, .AutoComplete = True}
        wc.ComboBox.AutoCompleteCustomSource.AddRange({"ENERG", "BANK"})
        Dim oForm As Form = Host(wc)
        wc.SetRow = 20
        wc.dictSectors.Add("ENERG", "1")
        wc.dictSectors.Add("BANK", "3")
        wc.LoadControl()
        Dim oGrid As StockGridList = CType(FieldOf(wc, "oGridList"), StockGridList)
        Assert.True(PumpUntil(Function() oGrid.Rows >= 20))
        wc.ComboBox.Text = "BANK"
        ' Return as the box gives it while its suggestions show: a key press, no key down.
        GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(wc.ComboBox, {New KeyPressEventArgs(ChrW(Keys.Enter))})
        Assert.True(PumpUntil(Function() oGrid.TextMatrix(1, 2) = "398.43"))
        Assert.Equal("BANK", oGrid.TextMatrix(1, 1))
        oForm.Width += 100
        Assert.InRange(Enumerable.Range(1, 9).Sum(Function(c) oGrid.ColumnWidth(c)), 0, wc.PictureBox.Width - oGrid.VScorllBar.Width)
        oForm.Close()
    End Sub

End Class
