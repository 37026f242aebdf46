' Tests of wcIndustryIndex, which shows one row per industry of the selected tab. Loaded hosts the
' control, enables DisplayIndustryMAI, fills dictIndustrySET with five names numbered 1 to 5 in
' order, and runs LoadControl through Reload. Reload waits for LoadComplete and then detaches its
' own handler. The tests compare seven-column rows with the server's data, feed IV, IVV and IM
' lines to DataIn, hide the volume columns and invoke the private double-click handler.
Imports prjIndustryIndex
Imports TorneRel.Libraries.StockGridView
Imports Xunit

<Collection("SmartWS")>
Public Class Part078Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up and loaded as 069 IndustryIndex does, with the SET industries of the host's INDUSTRY_DATA.</summary>
    Private Function Loaded() As wcIndustryIndex
        Dim wc As New wcIndustryIndex With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl}
        ControlDriver.Host(wc)
        wc.DisplayIndustryMAI = True
        For Each strName As String In {"RESOURC", "SERVICE", "FINCIAL", "TECH", "INDUS"}
            ' Each name's value is its position, "1" to "5". That is the number the IV and IVV
            ' updates use to reach its row.
            wc.dictIndustrySET.Add(strName, CStr(wc.dictIndustrySET.Count + 1))
        Next
        Reload(wc, Sub() wc.LoadControl())
        Return wc
    End Function

    Private Shared Sub Reload(ByVal wc As wcIndustryIndex, ByVal action As Action)
        Dim bLoaded As Boolean
        ' The delegate is kept so that RemoveHandler detaches exactly it, which lets Reload be
        ' called again on the same control.
        Dim handler As wcIndustryIndex.LoadCompleteEventHandler = Sub(s, t) bLoaded = True
        AddHandler wc.LoadComplete, handler
        action()
        Assert.True(ControlDriver.PumpUntil(Function() bLoaded))
        RemoveHandler wc.LoadComplete, handler
    End Sub

    ''' <summary>
    ''' Columns 1 to 7 are name, last, change, percent, volume, value and time.
    ''' </summary>
    Private Shared Function RowText(ByVal oGrid As StockGridList, ByVal intRow As Integer) As String()
        Return Enumerable.Range(1, 7).Select(Function(c) oGrid.TextMatrix(intRow, c)).ToArray()
    End Function

    <Fact>
    Public Sub ShowsTheIndustriesOfEachMarket()
        Using wc As wcIndustryIndex = Loaded()
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            ' data/indexes.txt RESOURC (prev 210.35) moved as PTT's trades in trades.txt.
            Assert.Equal({"RESOURC", "213.42", "+3.07", "+1.46", "380,000", "13,145,000", "10:05:30"}, RowText(oGrid, 1))
            ' One row for each of the five names added to dictIndustrySET.
            Assert.Equal(5, oGrid.Rows)
            ' Switching tabs reloads from the server, so it goes through Reload. The second tab
            ' shows two rows.
            Reload(wc, Sub() wc.TabSelectIdx = 1)
            Assert.Equal({"TECH", "218.80", "+3.50", "+1.63", "16,000", "199,100", "10:08:00"}, RowText(oGrid, 1))
            Assert.Equal(2, oGrid.Rows)
            wc.FindForm().Close()
        End Using
    End Sub

    <Fact>
    Public Sub FollowsTheIndustryUpdates()
        Using wc As wcIndustryIndex = Loaded()
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            ' Industry n is field n + 4 of IV, entry n of IVV.
            wc.DataIn("IV,SET;0;0;13:00:00;14/12/2026;215.00;470.00;;;;;;")
            wc.DataIn("IVV,1#400000#14000000:2#120000#7000000;14/12/2026;13:01:00")
            ' RESOURC moves to 215.00: 215.00 − 210.35 = +4.65, and 4.65 / 210.35 ≈ +2.21%.
            ' Volume, value and time come from IVV entry 1.
            Assert.Equal({"RESOURC", "215.00", "+4.65", "+2.21", "400,000", "14,000,000", "13:01:00"}, RowText(oGrid, 1))
            Assert.Equal({"SERVICE", "470.00", "+1.90"}, RowText(oGrid, 2).Take(3).ToArray())
            ' The IV line leaves industry 3's field empty, and the row shows 153.47 for it.
            Assert.Equal("153.47", oGrid.TextMatrix(3, 2))
            wc.FindForm().Close()
        End Using
    End Sub

    <Fact>
    Public Sub HidesVolumeAndValueWithoutThePermission()
        Using wc As wcIndustryIndex = Loaded()
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            wc.DisplayVolume = False
            ' With DisplayVolume off, only the two columns at ColumnVisible indexes 4 and 5 are
            ' hidden.
            Assert.Equal({True, True, True, True, False, False, True}, Enumerable.Range(0, 7).Select(Function(c) oGrid.ColumnVisible(c)).ToArray())
            wc.FindForm().Close()
        End Using
    End Sub

    <Fact>
    Public Sub DoubleClickGivesTheIndustryAndTheCell()
        Using wc As wcIndustryIndex = Loaded()
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            Dim oClicked As Tuple(Of String, Integer, Integer) = Nothing
            AddHandler wc.DoubleClickColumn, Sub(s, r, c) oClicked = Tuple.Create(s, r, c)
            ' Row 2 is SERVICE, so the event passes that name with the selected row and column.
            oGrid.RowSel = 2
            oGrid.ColSel = 1
            wc.GetType().GetMethod("PictureBox1_DoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(wc, {wc.PictureBox, EventArgs.Empty})
            Assert.Equal(Tuple.Create("SERVICE", 2, 1), oClicked)
            wc.FindForm().Close()
        End Using
    End Sub

    <Fact>
    Public Sub TheOtherMarketsUpdatesAreIgnored()
        Using wc As wcIndustryIndex = Loaded()
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            Dim strError As String = Nothing
            AddHandler wc.SendErrorMsg, Sub(s, m) strError = m
            ' Neither a line for the other market nor an IV line without levels may move RESOURC
            ' from 213.42 or raise SendErrorMsg.
            wc.DataIn("IM,mai;0;0;13:00:00;14/12/2026;300.00;300.00")
            wc.DataIn("IV,SET;0;0;13:00:00;14/12/2026")
            Assert.Equal("213.42", oGrid.TextMatrix(1, 2))
            Assert.Null(strError)
            wc.FindForm().Close()
        End Using
    End Sub

End Class
