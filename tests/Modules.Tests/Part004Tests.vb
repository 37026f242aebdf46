' Tests a hosted alert settings control, fed memo presets by the server and trades as LE lines.
' ShownEditor docks the control in a shown form with a settings file in the temp folder. Each test
' adds price conditions with AddCondition and subscribes to OnAlert. It then pushes trades through
' DataIn and compares the alerts raised: none when a trade misses the rule, and one per rule met.
Imports TorneRel.Windows.Forms.AlertSettings
Imports TorneRel.Libraries.BroadcastMsg
Imports Xunit

<Collection("SmartWS")>
Public Class Part004Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    Private Function ShownEditor(ByVal oForm As Form) As AlertSettingsControl
        Dim wc As New AlertSettingsControl With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .Dock = DockStyle.Fill,
                                                 .FilePath = IO.Path.Combine(IO.Path.GetTempPath(), "Part004Tests.xml")}
        oForm.Controls.Add(wc)
        oForm.Show()
        Return wc
    End Function

    ''' <summary>An LE line: the 38 SET_LE fields, then IPO, industry, board lot, type, ceiling, floor, sector.</summary>
    Private Shared Function LeLine(ByVal strSymbol As String, ByVal strLast As String, ByVal strVolume As String) As String
        Dim arr(44) As String
        ' All 45 fields, indexes 0 to 44, default to "0", and only the ones set below differ.
        For i = 0 To 44 : arr(i) = "0" : Next
        arr(Message.SET_LE.Share) = strSymbol
        arr(Message.SET_LE.ExcPrice) = strLast
        arr(Message.SET_LE.ExcVolume) = strVolume
        arr(Message.SET_LE.Timestamp) = "10:15:00"
        arr(Message.SET_LE.Change) = "1.00"
        arr(Message.SET_LE.PChange) = "2.92"
        ' Index 40 is the board lot of 100 shares. The alert value is based on it: 10 lots × 100 ×
        ' 35.25 = 35,250, shown as 35.25.
        arr(40) = "100"
        Return "LE," & String.Join(";", arr)
    End Function

    <Fact>
    Public Sub OffersTheServersMemoPresets()
        Using oForm As New Form With {.Width = 900, .Height = 600}
            Dim wc = ShownEditor(oForm)
            Dim cmbMemo = CType(wc.Controls.Find("cmbMemo", True)(0), ComboBox)
            ' The memo presets arrive from the server after the form is shown, so the test waits
            ' for the combo to fill.
            Assert.True(PumpUntil(Function() cmbMemo.Items.Count > 0))
            ' data/alert_memos.txt
            Assert.Equal({"Take profit", "Cut loss", "Watch", "Buy more"}, cmbMemo.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub APriceRuleFiresOnTheTradeThatMeetsIt()
        Using oForm As New Form With {.Width = 900, .Height = 600}
            Dim wc = ShownEditor(oForm)
            ' Pending messages are handled so the shown editor finishes starting before conditions
            ' are added.
            Application.DoEvents()
            wc.AddCondition("PTT", Condition.ConditionModes.Normal, Condition.AlertTypes.Price, ">=", "35", "Take profit")
            Dim lstFired As New List(Of String)
            AddHandler wc.OnAlert, Sub(sym, exp, memo, price, pchg, chg, value, vol, time, bs, title, id, freq) lstFired.Add(sym & " " & price & " " & memo)
            wc.DataIn(LeLine("PTT", "34.75", "10"))
            wc.DataIn(LeLine("AOT", "61.50", "10"))
            ' A PTT trade at 34.75 is below 35, and an AOT trade belongs to no rule, so neither
            ' raises an alert.
            Assert.Empty(lstFired)
            wc.DataIn(LeLine("PTT", "35.25", "10"))
            Assert.Equal({"PTT 35.25 Take profit"}, lstFired)
        End Using
    End Sub

    <Fact>
    Public Sub TwoRulesMetByOneTradeShowTheSameValueAndVolume()
        Using oForm As New Form With {.Width = 900, .Height = 600}
            Dim wc = ShownEditor(oForm)
            Application.DoEvents()
            wc.AddCondition("PTT", Condition.ConditionModes.Normal, Condition.AlertTypes.Price, ">=", "35", "Take profit")
            ' Both rules use >=, so one trade at 35.25 meets the 35 rule and the 30 rule.
            wc.AddCondition("PTT", Condition.ConditionModes.Normal, Condition.AlertTypes.Price, ">=", "30", "Watch")
            Dim lstFired As New List(Of String)
            AddHandler wc.OnAlert, Sub(sym, exp, memo, price, pchg, chg, value, vol, time, bs, title, id, freq) lstFired.Add(value & " " & vol)
            wc.DataIn(LeLine("PTT", "35.25", "10"))
            ' 10 lots of 100 shares at 35.25 are worth 35.25 K each time, and stay 10 lots.
            Assert.Equal({"35.25 10", "35.25 10"}, lstFired)
        End Using
    End Sub

End Class
