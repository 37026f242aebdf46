Imports prjSectoralIndices
Imports prjWarrantMultiPage
Imports TorneRel.Libraries.StockGridView
Imports Xunit

''' <summary>
''' Sectoral Indices and Warrant read an IS line's index as the
''' chart does, by its group number (95 SET50, 89 sSET ...) with market A.
''' </summary>
<Collection("SmartWS")>
Public Class SectoralIndicesAndWarrantIndexLineTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    <Fact>
    Public Sub SectoralIndicesMovesTheIndexOfTheGroupNumber()
        Using wc As wcSectoralIndices = New Part080Tests(oFixture).Loaded()
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            ' sSET (the SSET row, prev 842.67) is the second index of row 4; only IS lines move it.
            wc.DataIn("IS,A;13:00:00;A;89;;850.67;8.00;0.95;12;20000;1000000;0;0;0;2;0;0;851.00;842.00")
            Assert.Equal({"SSET", "850.67", "+8.00", "+0.95", "20,000", "1,000,000"}, Enumerable.Range(7, 6).Select(Function(c) oGrid.TextMatrix(4, c)).ToArray())
            wc.FindForm().Close()
        End Using
    End Sub

    <Fact>
    Public Sub WarrantMovesAnUnderlyingIndexByItsGroupNumber()
        Dim wc As wcWarrant = New Part077Tests(oFixture).Loaded()
        Try
            ' A warrant on SET50, as a SET50 derivative warrant has it (the stand-in's warrants are on stocks).
            Dim lstPage As List(Of clsWarrantColumn) = wc.GetType().GetProperty("CurrentPage", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(wc)
            lstPage(0).Underlying = "SET50"
            wc.DataIn("IS,A;13:00:00;A;95;;880.15;8.00;0.92;25;300000;15000000;0;0;0;3;1;1;881.00;871.00")
            Assert.Equal("880.15", wc.gridlist.TextMatrix(5, 2))
        Finally
            wc.FindForm().Close()
        End Try
    End Sub

End Class
