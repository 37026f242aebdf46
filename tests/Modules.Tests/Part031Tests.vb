Imports TorneRel.Windows.Forms.TradeLog
Imports Xunit

<Collection("SmartWS")>
Public Class Part031Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The trade log as 069 TradeLog.vb sets it up, loaded on one SET symbol.</summary>
    Private Function LoadedLog(ByVal oForm As Form, ByVal strSymbol As String, Optional ByVal strStartTime As String = Nothing,
                               Optional ByVal strEndTime As String = Nothing) As wcTradeLog
        Dim wc As New wcTradeLog With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl, .SetMyTimeOut = 10000, .Dock = DockStyle.Fill,
                                       .StartTime = strStartTime, .EndTime = strEndTime,
                                       .SymbolListSET = New List(Of String) From {"PTT", "AOT", "KBANK"},
                                       .SymbolListTFEX = New List(Of String) From {"S50Z26"}}
        Dim bDone As Boolean
        AddHandler wc.LoadComplete, Sub(s, t) bDone = True
        oForm.Controls.Add(wc)
        oForm.Show()
        wc.TradeLogType = enumTradeLogType.SET
        wc.SymbolList = strSymbol
        wc.LoadControl()
        Assert.True(PumpUntil(Function() bDone))
        Return wc
    End Function

    <Fact>
    Public Sub ListsTheSymbolsTradesNewestFirst()
        Using oForm As New Form With {.Width = 500, .Height = 700}
            Dim wc = LoadedLog(oForm, "PTT")
            ' data/trades.txt: PTT 120000 @ 34.50 B at 10:00:05, 60000 @ 34.25 S, 200000 @ 34.75 B at 10:05:30
            Assert.Equal(3, wc.oGridlist.Rows)
            Assert.StartsWith("10:05:30", wc.oGridlist.TextMatrix(1, 1))
            Assert.Contains("10:00:05", wc.oGridlist.TextMatrix(3, 1))
            Assert.Equal("3", wc.oGridHead.TextMatrix(2, Grid_Col.txtNoTrade))
        End Using
    End Sub

    <Fact>
    Public Sub SwitchingVolumeAndSharesKeepsTheVolumesOfTheTradesShown()
        Using oForm As New Form With {.Width = 500, .Height = 700}
            Dim wc = LoadedLog(oForm, "PTT")
            ' Up to 10:03:00 only: 10:01:40 (60000) is on row 1, 10:05:30 (200000) is left out.
            CType(FieldOf(wc, "dtpEnd"), DateTimePicker).Value = Date.Today.Add(New TimeSpan(10, 3, 0))
            CType(FieldOf(wc, "btnDone"), Button).PerformClick()
            Assert.StartsWith("10:01:40", wc.oGridlist.TextMatrix(1, 1))
            Dim strVolume As String = wc.oGridlist.TextMatrix(1, 2)
            wc.DisplayVolume = Not wc.DisplayVolume
            wc.DisplayVolume = Not wc.DisplayVolume
            Assert.Equal(strVolume, wc.oGridlist.TextMatrix(1, 2))
        End Using
    End Sub

    <Fact>
    Public Sub RefreshWithTheStartAfterTheEndLeavesTheControlsUsable()
        Using oForm As New Form With {.Width = 500, .Height = 700}
            ' Times as the host hands back saved ones, in the pickers' HH:mm form.
            Dim wc = LoadedLog(oForm, "PTT", "09:40", "17:00")
            CType(FieldOf(wc, "dtpStart"), DateTimePicker).Value = Date.Today.Add(New TimeSpan(11, 0, 0))
            CType(FieldOf(wc, "dtpEnd"), DateTimePicker).Value = Date.Today.Add(New TimeSpan(10, 0, 0))
            CType(FieldOf(wc, "btnRefresh"), Button).PerformClick()
            ' The range is rejected and no request is sent, so the next load must still be allowed.
            Assert.True(wc.bGetWs)
            Assert.True(CType(FieldOf(wc, "btnRefresh"), Button).Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub AnUnknownSymbolLeavesTheListEmpty()
        Using oForm As New Form With {.Width = 500, .Height = 700}
            Dim wc = LoadedLog(oForm, "NOPE")
            Assert.Equal(0, wc.oGridlist.Rows)
        End Using
    End Sub

End Class
