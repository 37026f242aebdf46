Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Windows.Forms.TotalScan
Imports Xunit

<Collection("SmartWS")>
Public Class Part063Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>
    ''' Loaded as 069 TotalScan does (LoadTemplate; the host answers ReCheckMyFavoriteForGetWebService
    ''' with GetWebServiceProcess), with saved conditions, or with the server's default criteria when
    ''' none are given. Returns once the scan has answered.
    ''' </summary>
    Private Function Scan(ByVal strConditions As String, ByVal eSymbolType As enumSymbolType, ByRef bScanned As Boolean) As wcTotalScan
        Dim oControl As New wcTotalScan With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl, .UserId = "USER", .MainAppVersion = "1.0"}
        Dim bAsked As Boolean
        AddHandler oControl.ReCheckMyFavoriteForGetWebService, Sub(strFavorite)
                                                                   bAsked = True
                                                                   oControl.GetWebServiceProcess("")
                                                               End Sub
        Host(oControl)
        oControl.IsFirst = strConditions = ""
        oControl.Conditions = strConditions
        oControl.SymbolType = eSymbolType
        oControl.LoadControl()
        PumpUntil(Function() Result(oControl).StartsWith("Matched") OrElse NoMatched(oControl.oGridlist) <> "")
        bScanned = bAsked
        Return oControl
    End Function

    ''' <summary>The "No Matched." line the grid shows in place of rows, or "".</summary>
    Private Shared Function NoMatched(ByVal oGrid As StockGridList) As String
        If oGrid.Cols = 0 OrElse oGrid.Rows < 2 OrElse Not oGrid.TextMatrix(2, 1).StartsWith("No Matched") Then Return ""
        Return oGrid.TextMatrix(2, 1)
    End Function

    Private Shared Function Result(ByVal oControl As wcTotalScan) As String
        Return CType(FieldOf(oControl, "lblResult"), ToolStripLabel).Text
    End Function

    ''' <summary>The field texts the control keeps for its condition dialog (mdlMain.dictInformations).</summary>
    Private Shared Function Informations() As Dictionary(Of String, String)
        Dim oModule As Type = GetType(wcTotalScan).Assembly.GetType("TorneRel.Windows.Forms.TotalScan.mdlMain")
        Return CType(oModule.GetField("dictInformations", Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).GetValue(Nothing), Dictionary(Of String, String))
    End Function

    Private Shared Function Row(ByVal oGrid As StockGridList, ByVal intRow As Integer) As String()
        Return Enumerable.Range(1, oGrid.Cols).Select(Function(c) oGrid.TextMatrix(intRow, c)).ToArray()
    End Function

    <Fact>
    Public Sub TheDefaultCriteriaScanShowsTheMatchingSymbolsWithTheirFields()
        ' Default criteria of scan_criteria.txt: Last > 50 and P/E < 30; Last is always a column.
        Dim oControl As wcTotalScan = Scan("", enumSymbolType.ALL_MARKET, Nothing)
        Dim lstExpected = SmartWS.Market.Quotes().Where(Function(q) q.Price > 50 AndAlso q.EPS > 0 AndAlso q.Price / q.EPS < 30).OrderBy(Function(q) q.Symbol, StringComparer.Ordinal).ToList()
        Assert.InRange(lstExpected.Count, 2, 8)
        Dim oGrid As StockGridList = oControl.oGridlist
        Assert.Equal("Matched " & lstExpected.Count & " Record(s)", Result(oControl))
        Assert.Equal({"Symbol", "Last", "P/E"}, Row(oGrid, 1))
        For i As Integer = 0 To lstExpected.Count - 1
            Dim q As SmartWS.Market.Quote = lstExpected(i)
            Assert.Equal({q.Symbol, q.Price.ToString("0.00"), (q.Price / q.EPS).ToString("0.00")}, Row(oGrid, i + 2))
        Next
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub SavedConditionsWithARenamedFieldScanTheChosenIndex()
        ' "Price" was renamed "Last" (scan_renames.txt); SET50 members above 100: ADVANC, KBANK.
        Dim oControl As wcTotalScan = Scan("True;Price > 100;;2;2;2;4;;", enumSymbolType.SET50, Nothing)
        Dim oGrid As StockGridList = oControl.oGridlist
        Assert.Equal("Matched 2 Record(s)", Result(oControl))
        Assert.Equal({"ADVANC", "KBANK"}, {oGrid.TextMatrix(2, 1), oGrid.TextMatrix(3, 1)})
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub TechnicalConditionsOverWeeksShowAndHoldOnTheWeeklyFields()
        Dim oControl As wcTotalScan = Scan("True;SMA(5) > SMA(25);;0;0;0;0;;|True;RSI(14) Between 20 to 80;;0;0;0;4;;:Week:Week", enumSymbolType.ALL_MARKET, Nothing)
        Dim oGrid As StockGridList = oControl.oGridlist
        Assert.Equal({"Symbol", "Last", "SMA(5) : Week", "SMA(25) : Week", "RSI(14) : Week"}, Row(oGrid, 1))
        Assert.True(oGrid.Rows >= 2)
        For r As Integer = 2 To oGrid.Rows
            Dim arr As String() = Row(oGrid, r)
            Assert.True(CDbl(arr(2)) > CDbl(arr(3)) AndAlso CDbl(arr(4)) >= 20 AndAlso CDbl(arr(4)) <= 80, String.Join(" ", arr))
        Next
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub TheFieldTextsOfTheConditionDialogComeFromTheServer()
        Dim oControl As wcTotalScan = Scan("True;Price > 100;;2;2;2;4;;", enumSymbolType.SET50, Nothing)
        oControl.GetSmartWsInformation()
        Assert.True(PumpUntil(Function() Informations() IsNot Nothing AndAlso Informations().ContainsKey("RSI")))
        Assert.Equal(SmartWS.DataStore.Rows("scan_info.txt").First(Function(r) r(0) = "P/E")(1), Informations()("P/E"))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub AConditionOnAnUnknownFieldIsNotSentAndShowsNoMatched()
        Dim bScanned As Boolean
        Dim oControl As wcTotalScan = Scan("True;Colour > 3;;2;2;2;4;;", enumSymbolType.ALL_MARKET, bScanned)
        Assert.False(bScanned)
        Assert.StartsWith("No Matched. ", NoMatched(oControl.oGridlist))
        Assert.Contains("Colour", NoMatched(oControl.oGridlist))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ConditionsSavedToATemplateTakeTheOldFieldNames()
        ' The template keeps the old names (P/E -> PE), which LoadConditions maps back to the new.
        Using oControl As New wcTotalScan
            Assert.Equal("True;PE < 30;;2;2;2;4;;|True;RSI(14) > 50;;0;0;0;0;;:Day:Week",
                         CStr(oControl.ReplaceIndicatorToOld("True;P/E < 30;;2;2;2;4;;|True;RSI(14) > 50;;0;0;0;0;;:Day:Week")))
        End Using
    End Sub

End Class
