Imports prjSectorIndex
Imports prjWarrantMultiPage
Imports TorneRel.Windows.Forms.PePbvAvgAnalysis
Imports Xunit

''' <summary>
''' Sector Index, PE/PBV Average and Warrant answer the host's Space and Esc
''' (frmMainModule.PressHotKey calls OnspaceBar and OnEsc late-bound): Space puts the typing in the
''' symbol box, Esc drops what was typed there for the symbol shown.
''' </summary>
<Collection("SmartWS")>
Public Class SectorPePbvAndWarrantHotKeyTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    <Fact>
    Public Sub SpaceAndEscReachTheSymbolBox()
        ' Sector Index: Esc shows the sector of the row the box would change (the first, none selected).
        Dim oSector As New wcSectorIndex, oOther As New TextBox
        Host(oSector).Controls.Add(oOther)
        oSector.SymbolList(-1) = "ENERG;BANK"
        oOther.Focus()
        Dim oRef As Object = oSector
        oRef.OnspaceBar()
        Assert.True(PumpUntil(Function() oSector.ComboBox.Focused, 2000))
        oSector.ComboBox.Text = "TRA"
        oRef.OnEsc()
        Assert.Equal("ENERG", oSector.ComboBox.Text)
        oSector.FindForm().Close()

        Dim oAvg As New ucPePbvAvgAnalysis With {.SymbolList = "PTT"}
        Host(oAvg)
        CType(FieldOf(oAvg, "gridAvg"), DataGridView).Focus()
        oRef = oAvg
        oRef.OnspaceBar()
        Assert.True(PumpUntil(Function() oAvg.ComboBoxAutoComplete.Focused, 2000))
        oAvg.ComboBoxAutoComplete.Text = "KBA"
        oRef.OnEsc()
        Assert.Equal("PTT", oAvg.ComboBoxAutoComplete.Text)
        oAvg.FindForm().Close()

        ' Warrant: the symbol box opens over the first warrant's symbol; Esc closes it, the cell unchanged.
        Dim oWarrant As wcWarrant = New Part077Tests(oFixture).Loaded()
        oRef = oWarrant
        oRef.OnspaceBar()
        Assert.True(PumpUntil(Function() oWarrant.Combobox.Visible AndAlso oWarrant.Combobox.Focused, 2000))
        Assert.Equal("PTT-W1", oWarrant.Combobox.Text)
        oWarrant.Combobox.Text = "XYZ"
        oRef.OnEsc()
        Assert.False(oWarrant.Combobox.Visible)
        Assert.Equal("PTT-W1", oWarrant.gridlist.TextMatrix(1, 2))
        oWarrant.FindForm().Close()
    End Sub

End Class
