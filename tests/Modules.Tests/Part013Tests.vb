' Checks the odd-lot trade list. LoadedControl hosts the control with five rows a page, loads it
' and waits for LoadComplete, and the tests read the private grid through FieldOf. They cover
' paging over 12 trades, refusing a page number out of range, and a one-record reply passed
' straight to the private completion handler.
Imports TorneRel.Libraries.StockGridView
Imports Xunit

<Collection("SmartWS")>
Public Class Part013Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up as 069 LastOddLot.vb sets it, loaded and left to show its first page.</summary>
    Private Function LoadedControl(ByVal oForm As Form) As prjLastOddLot.wcLastOddLot
        ' Rows = 5 is the page size, so 12 trades give pages of 5, 5 and 2.
        Dim wc As New prjLastOddLot.wcLastOddLot() With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .Dock = DockStyle.Fill, .Rows = 5}
        Dim bDone As Boolean
        AddHandler wc.LoadComplete, Sub(s, t) bDone = True
        oForm.Controls.Add(wc)
        oForm.Show()
        wc.LoadControl()
        Assert.True(PumpUntil(Function() bDone))
        Return wc
    End Function

    <Fact>
    Public Sub ShowsTheLatestOddLotTradesNewestFirstAndPages()
        Using oForm As New Form With {.Width = 800, .Height = 400}
            Dim wc = LoadedControl(oForm)
            Dim oGrid = CType(FieldOf(wc, "oGridlist"), StockGridList)
            ' data/oddlots.txt: 12 trades, the last is 500112 KBANK 10 @ 149.00 at 14:48:27
            Assert.Equal(3, wc.MaxPages)
            Assert.Equal("500112", oGrid.TextMatrix(2, 1))
            Assert.Equal("KBANK", oGrid.TextMatrix(2, 2))
            ' Column 5 holds price times volume: 149.00 x 10 = 1490.
            Assert.Equal(1490.0, CDbl(oGrid.TextMatrix(2, 5)))
            Assert.EndsWith("14:48:27", oGrid.TextMatrix(2, 7))

            CType(wc.Controls.Find("btnNext", True)(0), Button).PerformClick()
            Assert.Equal(2, wc.CurPage)
            ' Page 2 starts with the sixth newest trade: 500112 less 5 gives 500107.
            Assert.Equal("500107", oGrid.TextMatrix(2, 1))
        End Using
    End Sub

    <Fact>
    Public Sub APageNumberOutOfRangeIsRefusedWithAMessage()
        Using oForm As New Form With {.Width = 800, .Height = 400}
            Dim wc = LoadedControl(oForm)
            wc.Controls.Find("txtPage", True)(0).Text = "9"
            ' CloseNextMessageBox dismisses the box that Go raises and returns its caption. The
            ' page stays at 1.
            Dim strCaption = CloseNextMessageBox(Sub() CType(wc.Controls.Find("btnGo", True)(0), Button).PerformClick())
            Assert.Equal("Alert Warning", strCaption)
            Assert.Equal(1, wc.CurPage)
        End Using
    End Sub

    <Fact>
    Public Sub AReplyOfASingleTradeIsListed()
        Using oForm As New Form With {.Width = 800, .Height = 400}
            Dim wc = LoadedControl(oForm)
            Dim oGrid = CType(FieldOf(wc, "oGridlist"), StockGridList)
            ' One record, so the reply has no "|".
            Dim strReply = "500001;" & New TorneRel.Libraries.EncryptCharacter.EncryptCharacter().Encode("PTT") & ";34.50;10;345.00;R1;" & Date.Today.ToString("dd/MM/yyyy") & " 09:55:00"
            ' The event args' constructor is non-public, so Activator builds them. They carry a
            ' results array holding the reply, no error, no cancel and no user state.
            Dim oArgs = Activator.CreateInstance(GetType(TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, {New Object() {strReply}, Nothing, False, Nothing}, Nothing)
            ' The private handler is invoked as if the web service call had just completed.
            wc.GetType().GetMethod("ws_ReturnValueCompleted", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(wc, {Nothing, oArgs})
            Assert.Equal("500001", oGrid.TextMatrix(2, 1))
            Assert.Equal("PTT", oGrid.TextMatrix(2, 2))
        End Using
    End Sub

End Class
