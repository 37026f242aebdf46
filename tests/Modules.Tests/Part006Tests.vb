' Tests a hosted trade line order list. The helper loads the control, adds account A1, adds one
' PTT buy order as a first load and marks the trading login on. Tests then check the grid and the
' order counter. They toggle an order through the grid's cell-click handler, turn the login off,
' or record acceptance of the terms on the server.
Imports TorneRel.Windows.Forms.TradeLineOrder
Imports Xunit

<Collection("SmartWS")>
Public Class Part006Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The order list as 069 frmTradeLineOrder fills it: one saved order of account A1, logged in.</summary>
    Private Function ListWithOneOrder(ByVal oForm As Form, ByRef oItem As TradeLineOrderItem) As ucTradeLineOrder
        Dim wc As New ucTradeLineOrder With {.KeyAuth = "USER", .UserId = "USER", .Url = oFixture.ServiceUrl, .SetMyTimeOut = 10000,
                                             .SetMyHttpVersion = Net.HttpVersion.Version11, .Dock = DockStyle.Fill}
        oForm.Controls.Add(wc)
        oForm.Show()
        wc.LoadControl()
        ' The account is added before the order, which belongs to A1.
        wc.oListAccountId.Add("A1")
        oItem = New TradeLineOrderItem With {.account_id = "A1", .side = "B", .symbol = "PTT", .price = 34.25, .vol = 1000, .user_id = "USER"}
        wc.AddTradeLineOrder(oItem, enumActionAddTradeLineOrder.FirstLoad)
        ' The login state is set after the order is added. The second test turns it back off to
        ' see the grid cleared.
        wc.CheckefinBarTradeIsLogin(True)
        Application.DoEvents()
        Return wc
    End Function

    <Fact>
    Public Sub ShowsTheOrdersAndTogglesOneOnAndOff()
        Using oForm As New Form With {.Width = 900, .Height = 300}
            Dim oItem As TradeLineOrderItem = Nothing
            Dim wc = ListWithOneOrder(oForm, oItem)
            Assert.Equal(1, wc.dgvTradeLineOrders.Rows.Count)
            Assert.Equal("PTT", wc.dgvTradeLineOrders.Rows(0).Cells(enumTradeLineCol.symbol).Value)
            ' The counter must show one order; the total after the slash is not checked.
            Assert.StartsWith("Trade Line Order : 1 / ", wc.Controls.Find("lblBuySellOrderTransectionNumber", True)(0).Text)

            Dim oUpdated As TradeLineOrderItem = Nothing
            AddHandler wc.SendUpdateStatusTradeLineOrders, Sub(i, r) oUpdated = i
            ' a click on the Status cell, as the grid raises it
            wc.GetType().GetMethod("dgvBuySellOrders_CellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                Invoke(wc, New Object() {wc.dgvTradeLineOrders, New DataGridViewCellEventArgs(enumTradeLineCol.status, 0)})
            ' The event hands back the same item object, and the click set its active flag to N.
            Assert.Same(oItem, oUpdated)
            Assert.Equal("N", oItem.active)
        End Using
    End Sub

    <Fact>
    Public Sub WithoutTheTradingLoginTheListIsClearedAndDisabled()
        Using oForm As New Form With {.Width = 900, .Height = 300}
            ' Passing Nothing for the ByRef item discards it.
            Dim wc = ListWithOneOrder(oForm, Nothing)
            wc.CheckefinBarTradeIsLogin(False)
            Assert.Equal(0, wc.dgvTradeLineOrders.Rows.Count)
            Assert.False(wc.dgvTradeLineOrders.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub AcceptingTheTermsIsRecordedByTheServer()
        Using oForm As New Form With {.Width = 900, .Height = 300}
            Dim wc = ListWithOneOrder(oForm, Nothing)
            wc.SaveUserAcceptTermsAndConditions(Nothing)
            ' The server records the acceptance asynchronously, keyed by user and holding the
            ' lowercased product version.
            Assert.True(PumpUntil(Function() SmartWS.CmdTRADE_LINE_0009.Accepted.ContainsKey("USER")))
            Assert.Equal(Application.ProductVersion.ToLower(), SmartWS.CmdTRADE_LINE_0009.Accepted("USER"))
        End Using
    End Sub

End Class
