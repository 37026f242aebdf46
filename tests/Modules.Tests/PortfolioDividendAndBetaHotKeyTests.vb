' Calls the hot-key handlers on an Object reference, as the host does, on controls built by other
' test classes or here. After Space the message loop is pumped briefly so the focus can settle
' before the symbol box is checked. Esc must hide the box or restore its text to the symbol shown.
Imports prjDividendAnalysis
Imports prjPortfolioSet
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Windows.Forms.BetaView
Imports Xunit

''' <summary>
''' frmMainModule.PressHotKey calls OnspaceBar (Space) and OnEsc (Esc, also on
''' deactivation) late-bound on the window's control; Portfolio, Dividend Analysis and Beta View
''' lacked them. Space puts the typing in the symbol box, Esc puts back the symbol shown.
''' </summary>
<Collection("SmartWS")>
Public Class PortfolioDividendAndBetaHotKeyTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    <Fact>
    Public Sub PortfolioOpensTheSymbolBoxOnSpaceAndDropsItOnEsc()
        Dim oControl As wcPortfolioSet = New Part026Tests(oFixture).NewControl()
        ' Calls through an Object are late-bound, so a missing OnspaceBar or OnEsc fails at run
        ' time with a MissingMemberException.
        Dim oRef As Object = oControl
        oRef.OnspaceBar()
        ' The condition is never true, so this only pumps messages for the given time, and its
        ' result is ignored.
        PumpUntil(Function() False, 200)
        Assert.True(oControl.ComboBox.Visible AndAlso oControl.ComboBox.Focused)
        Assert.Equal("PTT", oControl.ComboBox.Text)
        oControl.ComboBox.Text = "KBA"
        oRef.OnEsc()
        Assert.False(oControl.ComboBox.Visible)
        ' The portfolio row must still show PTT, so the typed text was dropped rather than
        ' applied.
        Assert.Equal("PTT", CType(FieldOf(oControl, "oGridlist"), StockGridList).TextMatrix(2, PortfolioColumn.Symbol))
        ' The next Space: the symbol box of the same row again, then of the next.
        oRef.OnspaceBar()
        ' The first Space reopens the same row's box and the second moves to the next row, which
        ' holds KBANK.
        oRef.OnspaceBar()
        Assert.Equal("KBANK", oControl.ComboBox.Text)
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub DividendAnalysisPutsTheTypingInTheSymbolBoxOnSpace()
        Dim oControl As New wcDividendAnalysis With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl}
        oControl.ComboBox.Items.AddRange({"PTT", "KBANK"})
        Host(oControl)
        oControl.SymbolList = "PTT"
        oControl.LoadControl()
        Dim oGrid As DataGridView = CType(FieldOf(oControl, "gridYear"), DataGridView)
        Assert.True(PumpUntil(Function() oGrid.Rows.Count > 0))
        ' The grid takes focus first, so the check shows that Space moved the focus into the
        ' symbol box.
        oGrid.Focus()
        Dim oRef As Object = oControl
        oRef.OnspaceBar()
        PumpUntil(Function() False, 200)
        Assert.True(oControl.ComboBox.Focused)
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub BetaViewPutsBackTheSymbolShownOnEsc()
        Dim oControl As New wcBetaView With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .AutoComplete = True}
        oControl.DefaultStartDate = Date.Today.AddMonths(-6).ToString("yyyy-MM-dd")
        oControl.ComboBox.AutoCompleteCustomSource.AddRange({"PTT", "KBANK"})
        Dim bLoaded As Boolean = False
        ' The handler is attached before the load starts, so its completion cannot be missed.
        AddHandler oControl.LoadComplete, Sub(s, t) bLoaded = True
        Host(oControl)
        oControl.LoadControl()
        oControl.SymbolList = "PTT"
        Assert.True(PumpUntil(Function() bLoaded))
        oControl.ComboBox.Text = "KBA"
        Dim oRef As Object = oControl
        oRef.OnEsc()
        ' Esc must replace the typed text with the symbol being shown.
        Assert.Equal("PTT", oControl.ComboBox.Text)
        oControl.FindForm().Close()
    End Sub

End Class
