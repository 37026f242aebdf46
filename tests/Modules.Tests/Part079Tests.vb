' Tests of wcSectorIndex with a saved layout of four rows: ENERG, an empty row, the unknown NOSUCH
' and BANK. Loaded sets the row count and layout, fills dictSectors with seven names numbered 1 to
' 7, sets DisplayVolume and loads through Reload. Reload waits for LoadComplete and then detaches
' its handler. The tests compare nine-column rows, feed SI and SIV lines before and after doAction
' is set, type names into the combo through the private key handler, and invoke the private
' double-click handler.
Imports System.Globalization
Imports prjSectorIndex
Imports TorneRel.Libraries.StockGridView
Imports Xunit

<Collection("SmartWS")>
Public Class Part079Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>
    ''' The control set up and loaded as 069 SectorIndex's LoadTemplate does for a saved layout of
    ''' four rows, with the SET sectors of the host's SECTOR_DATA.
    ''' </summary>
    Private Function Loaded(Optional ByVal bDisplayVolume As Boolean = True) As wcSectorIndex
        Dim wc As New wcSectorIndex With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl}
        ControlDriver.Host(wc)
        wc.SetRow = "4"
        wc.DisplayAllSectors = "False"
        ' SymbolList(-1) holds the whole layout as ';'-separated entries, one per row, so the
        ' empty entry is row 2.
        wc.SymbolList(-1) = "ENERG;;NOSUCH;BANK"
        For Each strName As String In {"ENERG", "TRANS", "BANK", "COMM", "ICT", "ETRON", "CONMAT"}
            ' Each sector's value is its position, "1" to "7", so BANK is 3. SI fields and SIV
            ' entries reach sectors by this number.
            wc.dictSectors.Add(strName, CStr(wc.dictSectors.Count + 1))
        Next
        wc.DisplayVolume = bDisplayVolume
        Reload(wc, Sub() wc.LoadControl())
        Return wc
    End Function

    Private Shared Sub Reload(ByVal wc As wcSectorIndex, ByVal action As Action)
        Dim bLoaded As Boolean
        Dim handler As wcSectorIndex.LoadCompleteEventHandler = Sub(s, t) bLoaded = True
        AddHandler wc.LoadComplete, handler
        action()
        Assert.True(ControlDriver.PumpUntil(Function() bLoaded))
        RemoveHandler wc.LoadComplete, handler
    End Sub

    Private Shared Function RowText(ByVal oGrid As StockGridList, ByVal intRow As Integer) As String()
        Return Enumerable.Range(1, 9).Select(Function(c) oGrid.TextMatrix(intRow, c)).ToArray()
    End Function

    Private Shared Sub PressEnter(ByVal wc As wcSectorIndex, ByVal strText As String)
        wc.ComboBox.Text = strText
        ' Sends the Enter character to the private KeyPress handler, as pressing Enter in the
        ' combo would.
        wc.GetType().GetMethod("ComboBox1_KeyPress", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(wc, {wc.ComboBox, New KeyPressEventArgs(ChrW(Keys.Enter))})
    End Sub

    <Fact>
    Public Sub ShowsTheSectorOfEachRow()
        Using wc As wcSectorIndex = Loaded(False)
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            ' data/indexes.txt ENERG (prev 20512.30) moved as PTT's trades; P/E and P/BV from financials.txt.
            Assert.Equal({"ENERG", "20,811.75", "+299.45", "+1.46", "20,512.30", "12.28", "0.90", "380,000", "13,145,000"}, RowText(oGrid, 1))
            ' The empty entry gives an entirely blank row, and NOSUCH shows its name with no
            ' figures.
            Assert.Equal(Enumerable.Repeat("", 9).ToArray(), RowText(oGrid, 2))
            Assert.Equal({"NOSUCH", ""}, RowText(oGrid, 3).Take(2).ToArray())
            Assert.Equal({"BANK", "398.43", "+2.67", "+0.67"}, RowText(oGrid, 4).Take(4).ToArray())
            ' MaxDate is the last weekday before today in dd/MM/yyyy; the loop steps back over
            ' Saturday and Sunday.
            Dim dtm As Date = Date.Today.AddDays(-1)
            While dtm.DayOfWeek = DayOfWeek.Saturday OrElse dtm.DayOfWeek = DayOfWeek.Sunday
                dtm = dtm.AddDays(-1)
            End While
            Assert.Equal(dtm.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture), wc.MaxDate)
            ' Loaded(False) set DisplayVolume off, so columns 7 and 8 are hidden.
            Assert.False(oGrid.ColumnVisible(7) OrElse oGrid.ColumnVisible(8))
            wc.FindForm().Close()
        End Using
    End Sub

    <Fact>
    Public Sub FollowsTheSectorUpdatesOnceShown()
        Using wc As wcSectorIndex = Loaded()
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            ' Sector n is field n - 1 of SI (34 levels, time, date), entry n of SIV.
            Dim strSI As String = "SI," & String.Join(";", {"20900.00", "", "400.00"}.Concat(Enumerable.Repeat("", 31))) & ";13:00:00;14/12/2026"
            wc.DataIn(strSI)
            ' Before doAction is set, the SI line leaves ENERG unchanged.
            Assert.Equal("20,811.75", oGrid.TextMatrix(1, 2))
            wc.doAction = True
            wc.DataIn(strSI)
            ' The empty middle SIV entry is sector 2, which has no row in this layout.
            wc.DataIn("SIV,1#400000#14000000::3#20000#8000000;14/12/2026;13:01:00")
            ' ENERG now shows 20,900.00 − 20,512.30 = +387.70, and 387.70 / 20,512.30 ≈ +1.89%.
            Assert.Equal({"ENERG", "20,900.00", "+387.70", "+1.89", "20,512.30", "12.28", "0.90", "400,000", "14,000,000"}, RowText(oGrid, 1))
            Assert.Equal({"BANK", "400.00", "+4.24"}, RowText(oGrid, 4).Take(3).ToArray())
            Assert.Equal({"20,000", "8,000,000"}, RowText(oGrid, 4).Skip(7).ToArray())
            wc.FindForm().Close()
        End Using
    End Sub

    <Fact>
    Public Sub ASectorTypedInTheBoxTakesTheSelectedRow()
        Using wc As wcSectorIndex = Loaded()
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            Dim oChange As Tuple(Of Single, String, Byte) = Nothing
            AddHandler wc.ItemChange, Sub(p, s, r) oChange = Tuple.Create(p, s, r)
            ' Row 2 is the blank row. Pressing Enter on "trans" puts TRANS there, ItemChange
            ' reports 0, "TRANS" and 1, and the layout string changes its second entry.
            oGrid.RowSel = 2
            Reload(wc, Sub() PressEnter(wc, "trans"))
            Assert.Equal(Tuple.Create(0.0F, "TRANS", CByte(1)), oChange)
            Assert.Equal("ENERG;TRANS;NOSUCH;BANK", wc.SymbolList(-1))
            Assert.Equal({"TRANS", "402.18", "0.00"}, RowText(oGrid, 2).Take(3).ToArray())
            wc.FindForm().Close()
        End Using
    End Sub

    <Fact>
    Public Sub DoubleClickGivesTheSectorAndTheCell()
        Using wc As wcSectorIndex = Loaded()
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            Dim oClicked As Tuple(Of String, String, String) = Nothing
            AddHandler wc.DoubleClickColumn, Sub(s, r, c) oClicked = Tuple.Create(s, r, c)
            ' Row 4, column 2 is BANK's last, and this event passes the row and column as strings.
            oGrid.RowSel = 4
            oGrid.ColSel = 2
            wc.GetType().GetMethod("PictureBox1_DoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(wc, {wc.PictureBox, EventArgs.Empty})
            Assert.Equal(Tuple.Create("BANK", "4", "2"), oClicked)
            wc.FindForm().Close()
        End Using
    End Sub

    <Fact>
    Public Sub ANameThatIsNoSectorOrAFixedListChangesNoRow()
        Using wc As wcSectorIndex = Loaded()
            Dim bChanged As Boolean
            AddHandler wc.ItemChange, Sub(p, s, r) bChanged = True
            ' NOSUCH is not in dictSectors, so it is refused. Once DisplayAllSectors is True, even
            ' TRANS is refused, and the layout stays as loaded.
            PressEnter(wc, "NOSUCH")
            wc.DisplayAllSectors = True
            PressEnter(wc, "TRANS")
            Assert.False(bChanged)
            Assert.Equal("ENERG;;NOSUCH;BANK", wc.SymbolList(-1))
            wc.FindForm().Close()
        End Using
    End Sub

End Class
