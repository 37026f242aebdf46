' Checks the broker-news list. LoadedList builds the control for customer 07 with account A1,
' shows it, calls InitialBCS and waits for ListViewNews to fill. RowText joins a row's sub-item
' texts with "|" so an assertion can search the whole row. The tests cover the loaded news, the
' order notices of the user's accounts, live NH messages filtered by their post-to field, and
' parsing a raw record string.
Imports TorneRel.Windows.Forms.NewsBCS
Imports Xunit

<Collection("SmartWS")>
Public Class Part011Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    Private Shared Function RowText(ByVal oItem As ListViewItem) As String
        ' Joining the sub-items lets Contains match text whichever column it lands in.
        Return String.Join("|", oItem.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
    End Function

    ''' <summary>The broker-news list of customer 07, started with InitialBCS as its host does.</summary>
    Private Function LoadedList(ByVal oForm As Form, ByRef lv As ListView, Optional ByVal bTradeLine As Boolean = False) As wcNewsBCS
        Dim wc As New wcNewsBCS With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .CustomerID = "07",
                                      .XMLPath = IO.Path.Combine(IO.Path.GetTempPath(), "Part011Tests"), .Dock = DockStyle.Fill,
                                      .IsSupportTradeLineOrder = bTradeLine, .strUserId = "USER"}
        ' A1 is the only account given, so notices of any other account are expected to be left
        ' out.
        wc.oListAccountId.Add("A1")
        oForm.Controls.Add(wc)
        oForm.Show()
        wc.InitialBCS()
        ' The list is found by name among all nested controls; index 0 throws if it is not there.
        Dim lvNews = CType(wc.Controls.Find("ListViewNews", True)(0), ListView)
        ' The list fills asynchronously, so the test waits until at least one item is present.
        Assert.True(PumpUntil(Function() lvNews.Items.Count > 0))
        ' The list is returned through ByRef, alongside the control.
        lv = lvNews
        Return wc
    End Function

    <Fact>
    Public Sub ListsTheCustomersBrokerNewsNewestFirst()
        Using oForm As New Form With {.Width = 700, .Height = 400}
            Dim lv As ListView = Nothing
            LoadedList(oForm, lv)
            ' data/broker_news.txt: customer 07 has 4 messages, the newest 7004 at 11:05:10 today
            Assert.Equal(4, lv.Items.Count)
            ' Item 0 is the newest. A message from today shows only its time, while the one from
            ' yesterday is prefixed with a dd/MM/yy date.
            Assert.Contains("11:05 [ Research ] Mid-day market wrap", RowText(lv.Items(0)))
            Assert.Contains(Date.Today.AddDays(-1).ToString("dd/MM/yy") & " 16:20 [ Research ] Daily strategy: energy sector", RowText(lv.Items(3)))
        End Using
    End Sub

    <Fact>
    Public Sub ListsTheOrderNoticesOfTheUsersAccounts()
        Using oForm As New Form With {.Width = 700, .Height = 400}
            Dim lv As ListView = Nothing
            LoadedList(oForm, lv, True)
            ' data/tradeline_orders.txt: account A1 has TL001 (sent) and TL002 (rejected); A2 is not listed
            Dim lstRows = lv.Items.Cast(Of ListViewItem).Select(Function(i) RowText(i)).ToList()
            ' The expected 6 rows are the 4 news messages plus A1's 2 order notices.
            Assert.Equal(6, lstRows.Count)
            Assert.Contains(lstRows, Function(r) r.Contains("Order sent: B PTT 1000 @ 34.50"))
            Assert.Contains(lstRows, Function(r) r.Contains("Order rejected: S AOT 500 @ 61.50"))
        End Using
    End Sub

    <Fact>
    Public Sub LiveNewsOfThisCustomerIsAddedAndOfAnotherIgnored()
        Using oForm As New Form With {.Width = 700, .Height = 400}
            Dim lv As ListView = Nothing
            Dim wc = LoadedList(oForm, lv)
            Dim strToday = Date.Today.ToString("yyyy-MM-dd")
            ' NH fields: Security#Title#PostDate#NewsID#...#Alert(13)#ServiceID(14)#PostTo(15)#
            wc.DataIn("NH,#Other broker news#" & strToday & " 11:29:00#8010##########N#S02#BC08#")
            wc.DataIn("NH,#PTT block deal#" & strToday & " 11:30:00#7010##########N#S01#BC07#")
            Assert.Equal(5, lv.Items.Count)
            ' A live item shows its time with seconds, unlike the loaded items.
            Assert.Contains("11:30:00 [ Research ] PTT block deal", RowText(lv.Items(0)))
        End Using
    End Sub

    <Fact>
    Public Sub AnEmptyOrUndatedRecordDropsOnlyItself()
        Using oForm As New Form With {.Width = 700, .Height = 400}
            Dim lv As ListView = Nothing
            Dim wc = LoadedList(oForm, lv)
            Dim strToday = Date.Today.ToString("yyyy-MM-dd")
            ' Records are split on "|" and fields on ";". The "||" leaves an empty record, and
            ' 7102's date cannot be read; each is skipped on its own. Only 7101 and 7103 are
            ' expected afterwards, so the four loaded items are replaced.
            wc.AsignDataToListView("7101;First;" & strToday & " 10:00:00;;E;N;S01||7102;Second;no date;;E;N;S01|7103;Third;" & strToday & " 11:00:00;;E;N;S01")
            Assert.Equal(2, lv.Items.Count)
            Assert.Contains("11:00 [ Research ] Third", RowText(lv.Items(1)))
        End Using
    End Sub

End Class
