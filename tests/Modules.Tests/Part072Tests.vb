Imports System.Reflection
Imports prjNews
Imports Xunit

<Collection("SmartWS")>
Public Class Part072Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The news control set up as 069 News.vb sets it, the rows per page from its permission.</summary>
    Friend Function NewNews() As wcNews
        Return New wcNews With {.Name = "wcNews1", .KeyAuth = "USER", .URL = oFixture.ServiceUrl, .SetMyTimeOut = 10000,
                                .CurrentDate = Date.Today.ToString("yyyy-MM-dd"), .oPage = 3}
    End Function

    Private Shared Function Rows(ByVal wc As wcNews) As List(Of String)
        Dim lv = CType(FieldOf(wc, "ListViewNews"), ListView)
        Return lv.Items.Cast(Of ListViewItem).Select(Function(i) i.Name & " " & i.SubItems(2).Text).ToList()
    End Function

    <Fact>
    Public Sub ListsTheFilteredHeadlinesPageByPage()
        Dim wc = NewNews()
        Using oForm = Host(wc)
            wc.Button_search_Click(Nothing, EventArgs.Empty)
            ' data/news.txt: 7 headlines, 3 a page, newest first
            Assert.Equal({"N1007 Oil prices rise on supply concerns", "N1006 DELTA announces a board resolution", "N1005 CPALL opens new stores in the north"}, Rows(wc))
            CType(FieldOf(wc, "ButtonNext"), Button).PerformClick()
            Assert.Equal({"N1004", "N1003", "N1002"}, Rows(wc).Select(Function(r) r.Split(" "c)(0)))
            CType(FieldOf(wc, "ButtonNext"), Button).PerformClick()
            Assert.Equal({"N1001"}, Rows(wc).Select(Function(r) r.Split(" "c)(0)))
            ' the symbol and language filters
            wc.FilterSymbol = "PTT"
            wc.Button_search_Click(Nothing, EventArgs.Empty)
            Assert.Equal({"N1007", "N1001"}, Rows(wc).Select(Function(r) r.Split(" "c)(0)))
            wc.FilterSymbol = ""
            wc.Language = wcNews.LanguageType.Thai
            wc.Button_search_Click(Nothing, EventArgs.Empty)
            Assert.Equal({"N1005", "N1002"}, Rows(wc).Select(Function(r) r.Split(" "c)(0)))
            ' one day, as the chart's news marker asks for it
            wc.Language = wcNews.LanguageType.All
            wc.WhereDate = wcNews.TypeDate.StartEndDate
            wc.StartDate = Date.Today.AddDays(-1).ToString("yyyy-MM-dd")
            wc.EndDate = wc.StartDate
            wc.Button_search_Click(Nothing, EventArgs.Empty)
            Assert.Equal({"N1002", "N1001"}, Rows(wc).Select(Function(r) r.Split(" "c)(0)))
        End Using
    End Sub

    <Fact>
    Public Sub LiveHeadlinesOfTheShownSymbolGoOnTop()
        Dim wc = NewNews()
        Using oForm = Host(wc)
            wc.FilterSymbol = "PTT"
            wc.Button_search_Click(Nothing, EventArgs.Empty)
            Dim strNow = Date.Today.ToString("yyyy-MM-dd") & " 11:30:00"
            ' NH fields: Security#Title#PostDate#NewsID#SourceID#CategoryID#Sector#Language#...
            wc.DataIn("NH,AOT#AOT other news#" & strNow & "#N2001#0200#6800#TRANS#E#")
            wc.DataIn("NH,PTT#PTT signs a gas contract#" & strNow & "#N2002#0200#6800#ENERG#E#")
            Assert.Equal({"N2002 PTT signs a gas contract", "N1007 Oil prices rise on supply concerns", "N1001 PTT notifies the dividend payment date"}, Rows(wc))
        End Using
    End Sub

    <Fact>
    Public Sub DoubleClickAsksTheHostToOpenTheStory()
        Dim wc = NewNews()
        wc.CanNotReadCategoryNews.Add("6900")
        Dim lstOpened As New List(Of String)
        AddHandler wc.ItemDoubleClick, Sub(id, source, bCanRead, symbol, a, b, c) lstOpened.Add(id & ";" & source & ";" & bCanRead & ";" & symbol)
        Using oForm = Host(wc)
            wc.Button_search_Click(Nothing, EventArgs.Empty)
            CType(FieldOf(wc, "ButtonNext"), Button).PerformClick()
            Dim lv = CType(FieldOf(wc, "ListViewNews"), ListView)
            Dim mi = GetType(ListView).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic)
            For Each strID In {"N1004", "N1002"}
                lv.Items(strID).Selected = True
                mi.Invoke(lv, {EventArgs.Empty})
            Next
            ' The story as the reader takes it, "id;yyyy/MM/dd;folder" (data/news.txt: N1004 today, N1002 the day before);
            ' KBANK's story is of category 6900, which this user may not read
            Dim fnStory As Func(Of String, Integer, String) = Function(id, days) id & ";" & Date.Today.AddDays(-days).ToString("yyyy/MM/dd") & ";" & id
            Assert.Equal({fnStory("N1004", 0) & ";0200;True;AOT", fnStory("N1002", 1) & ";0200;False;KBANK"}, lstOpened)
        End Using
    End Sub

    <Fact>
    Public Sub TheOrderLogListsTheOrderNoticesOfTheUsersAccounts()
        Dim wc = NewNews()
        wc.IsSupportTradLineOrderLog = True
        wc.CustomerID = "07"
        wc.XMLPath = IO.Path.Combine(IO.Path.GetTempPath(), "Part072Tests")
        Using oForm = Host(wc)
            wc.UserId = "USER"
            wc.oListAccountId.Add("A1")
            wc.LoadControl()
            Dim lv = CType(wc.Controls.Find("ListViewNews", True)(0), ListView)
            Assert.True(PumpUntil(Function() lv.Items.Count > 0))
            Dim lstRows = lv.Items.Cast(Of ListViewItem).Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))).ToList()
            ' data/tradeline_orders.txt: account A1 has TL001 and TL002; A2's TL003 is not listed
            Assert.Contains(lstRows, Function(r) r.Contains("Order sent: B PTT 1000 @ 34.50"))
            Assert.Contains(lstRows, Function(r) r.Contains("Order rejected: S AOT 500 @ 61.50"))
            Assert.DoesNotContain(lstRows, Function(r) r.Contains("KBANK"))
        End Using
    End Sub

    <Fact>
    Public Sub LinesThatAreNoHeadlineAndAPageBeyondTheLastChangeNothing()
        Dim wc = NewNews()
        Dim lstErrors As New List(Of String)
        AddHandler wc.SendErrorMsg, Sub(s, m) lstErrors.Add(s & m)
        Using oForm = Host(wc)
            wc.FilterSymbol = "PTT"
            wc.Button_search_Click(Nothing, EventArgs.Empty)
            wc.DataIn("")
            wc.DataIn("LE,PTT;34.50")
            ' the same story again
            wc.DataIn("NH,PTT#Oil prices rise on supply concerns#" & Date.Today.ToString("yyyy-MM-dd") & " 11:20:05#N1007#0500#6700#ENERG#E#")
            CType(FieldOf(wc, "ButtonNext"), Button).PerformClick()
            Assert.Equal({"N1007", "N1001"}, Rows(wc).Select(Function(r) r.Split(" "c)(0)))
            Assert.Empty(lstErrors)
        End Using
    End Sub

End Class
