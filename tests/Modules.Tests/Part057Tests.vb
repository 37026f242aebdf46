' Checks the technical-analysis scanner: which symbols of a group meet a condition list, how a
' default criteria filters them, and how criteria are removed or named. Scan hosts a new control,
' sets the group and either a condition ID or an explicit list, loads it and returns its scan grid
' once LoadComplete fires. Shown reads one column by header name. Each Scan opens its own form, so
' every test closes the forms it made. The last two tests work the condition and input forms
' directly, without the server.
Imports TorneRel.Windows.Forms.TechnicalAnalysis
Imports Xunit

<Collection("SmartWS")>
Public Class Part057Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up as 069 TechnicalAnalysis's NewControl and LoadTemplate do, scanning a group.</summary>
    Private Function Scan(ByVal intGroup As enumSymbolGroupType, ByVal strConditionID As String, ByVal strConditionList As String) As DataGridView
        Dim oControl As New wcTechnicalAnalysis With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .IsSupportDRGroup = True}
        Host(oControl)
        oControl.SetParameter("")
        oControl.SymbolGroup = intGroup
        oControl.SectorName = ""
        oControl.ConditionID = strConditionID
        ' Nothing leaves ConditionList untouched, so only the ConditionID's stored criteria apply;
        ' an empty string sets an empty list.
        If strConditionList IsNot Nothing Then oControl.ConditionList = strConditionList
        Dim bLoaded As Boolean = False
        AddHandler oControl.LoadComplete, Sub(s, t) bLoaded = True
        oControl.LoadControl()
        Assert.True(PumpUntil(Function() bLoaded))
        ' The grid is a private field, read with FieldOf after loading has finished.
        Return CType(FieldOf(oControl, "gridScan"), DataGridView)
    End Function

    Private Shared Function Shown(ByVal oGrid As DataGridView, ByVal strColumn As String) As List(Of String)
        ' Cells are addressed by column name, so the headers must match the condition text
        ' exactly.
        Return oGrid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(strColumn).Value)).ToList()
    End Function

    <Fact>
    Public Sub TheScanListsTheGroupsSymbolsThatMeetTheConditionsWithTheirColumns()
        Dim oGrid As DataGridView = Scan(enumSymbolGroupType.SET50, "", "Prev AccVal(K฿) > 20000")
        ' SET50's members traded above 20 million baht the day before (data/daily.txt).
        Assert.Equal({"PTT", "AOT", "CPALL"}, Shown(oGrid, "Symbol"))
        Assert.Equal({"34.25", "61.50", "58.75"}, Shown(oGrid, "Last"))
        ' Values are in thousand baht, so 22,466 is above 20000 and the three symbols pass in this
        ' order.
        Assert.Equal({"126,862", "68,855", "22,466"}, Shown(oGrid, "Prev AccVal(K฿)"))
        ' RSI must fall within 0 to 100.
        Assert.All(Shown(oGrid, "RSI(14)"), Sub(s) Assert.InRange(CDbl(s), 0, 100))
        oGrid.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ADefaultCriteriaPicksTheSymbolsWhoseColumnsMeetIt()
        ' @Short Term Speculate: SSTOK(9) > SSTOD(9) and RSI(14) < 70, over the whole SET.
        Dim oGrid As DataGridView = Scan(enumSymbolGroupType.SET, "@Short Term Speculate", Nothing)
        ' An empty condition list filters nothing, so this gives every SET symbol, seven of them.
        Dim oAll As DataGridView = Scan(enumSymbolGroupType.SET, "", "")
        Assert.Equal(7, oAll.Rows.Count)
        For Each oRow As DataGridViewRow In oGrid.Rows
            Assert.True(CDbl(oRow.Cells("SSTOK(9)").Value) > CDbl(oRow.Cells("SSTOD(9)").Value) AndAlso CDbl(oRow.Cells("RSI(14)").Value) < 70)
        Next
        Dim oOthers As DataGridView = Scan(enumSymbolGroupType.SET, "", "SSTOK(9) <= SSTOD(9)")
        ' Together with the default criteria these two lists split the SET three ways: K <= D; K >
        ' D with RSI < 70; K > D with RSI >= 70. None overlaps, so the counts add up to the whole.
        Dim oOverbought As DataGridView = Scan(enumSymbolGroupType.SET, "", "SSTOK(9) > SSTOD(9);RSI(14) >= 70")
        Assert.Equal(oAll.Rows.Count, oGrid.Rows.Count + oOthers.Rows.Count + oOverbought.Rows.Count)
        For Each oShown As DataGridView In {oGrid, oAll, oOthers, oOverbought}
            oShown.FindForm().Close()
        Next
    End Sub

    <Fact>
    Public Sub AConditionOnAnUnknownColumnListsNoSymbol()
        ' A condition naming a column the scan does not have matches nothing instead of raising an
        ' error.
        Dim oGrid As DataGridView = Scan(enumSymbolGroupType.SET50, "", "PE(14) > 0")
        Assert.Equal(0, oGrid.Rows.Count)
        oGrid.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ASavedProfileIsRemovedThroughTheHostButADefaultCriteriaIsNot()
        Dim oControl As New wcTechnicalAnalysis
        Dim lstRemoved As New List(Of String)
        AddHandler oControl.RemoveProfile, Sub(s) lstRemoved.Add(s)
        ' One user-saved criteria, "mine", besides the built-in ones whose names start with "@".
        oControl.ofrmCondition.Criteria = New Dictionary(Of String, String) From {{"mine", "mine"}}
        oControl.ofrmCondition.Show()
        Dim oCombo As ComboBox = oControl.ofrmCondition.ComboBoxCriteria
        Dim oRemove As Button = CType(FieldOf(oControl.ofrmCondition, "btnRemove"), Button)
        oCombo.SelectedItem = "@Oversold"
        ' Removing "@Oversold" must not raise RemoveProfile; only the user criteria below reaches
        ' the host.
        oRemove.PerformClick()
        oCombo.SelectedItem = "mine"
        oRemove.PerformClick()
        Assert.Equal({"mine"}, lstRemoved)
        Assert.False(oCombo.Items.Contains("mine"))
        ' The removal also clears the entry from the shared dictFileCriteriaXML dictionary.
        Assert.False(dictFileCriteriaXML.ContainsKey("mine"))
        oControl.Dispose()
    End Sub

    Private Shared Function NameCriteria(ByVal strName As String) As frmInput
        Dim frm As New frmInput
        frm.Show()
        CType(FieldOf(frm, "txtInput"), TextBox).Text = strName
        ' Clicking OK must pop a message box whose caption is "Alert Warning"; CloseNextMessageBox
        ' closes it so the click can return.
        Assert.Equal("Alert Warning", CloseNextMessageBox(Sub() CType(FieldOf(frm, "btnOK"), Button).PerformClick()))
        Return frm
    End Function

    <Fact>
    Public Sub ACriteriaNameWithAnAtSignIsRefused()
        Using frm As frmInput = NameCriteria("my@scan")
            ' A refused name leaves DialogResult not OK and Input empty.
            Assert.NotEqual(DialogResult.OK, frm.DialogResult)
            Assert.Equal("", frm.Input)
        End Using
    End Sub

End Class
