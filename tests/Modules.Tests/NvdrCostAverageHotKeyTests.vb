Imports NVDRCostAvgAnalysis
Imports Xunit

''' <summary>
''' NVDR Cost Average answers the host's Space and Esc (frmMainModule.PressHotKey
''' calls OnspaceBar and OnEsc late-bound): Space puts the typing in the symbol box, Esc drops what
''' was typed there and the symbols shown stay.
''' </summary>
<Collection("SmartWS")>
Public Class NvdrCostAverageHotKeyTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    <Fact>
    Public Sub NvdrCostAverageAnswersSpaceAndEsc()
        Dim oControl As New ucNVDRCostAvgAnalysis With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .SymbolData = "PTT", .StartDate = "2026/12/01", .EndDate = "2026/12/11"}
        oControl.ComboBoxAutoComplete.Items.AddRange({"PTT", "KBANK"})
        Host(oControl)
        Dim bLoaded As Boolean = False
        AddHandler oControl.LoadComplete, Sub(s, t) bLoaded = True
        oControl.LoadControl()
        Assert.True(PumpUntil(Function() bLoaded))
        Dim oGrid As DataGridView = CType(FieldOf(oControl, "gridCost"), DataGridView)
        oGrid.Focus()
        Dim oRef As Object = oControl
        oRef.OnspaceBar()
        PumpUntil(Function() False, 200)
        Assert.True(oControl.ComboBoxAutoComplete.Focused)
        oControl.ComboBoxAutoComplete.Text = "KBA"
        oRef.OnEsc()
        Assert.Equal("", oControl.ComboBoxAutoComplete.Text)
        Assert.Equal("PTT", CStr(oGrid.Rows(0).Cells(1).Value))
        oControl.FindForm().Close()
    End Sub

End Class
