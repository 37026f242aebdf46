' Tests the news bar. ShownBar configures the bar for today, adds it to a form and waits until the
' news list is filled from the server. Live "NH" lines passed to DataIn add a headline on top only
' when its source matches the bar's source. The last test builds a row directly with the list view
' helper.
Imports TorneRel.Windows.Forms.NewsBar
Imports Xunit

<Collection("SmartWS")>
Public Class Part045Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The news bar set up as 069 NewsBar.vb does it; showing it loads the headlines.</summary>
    Private Function ShownBar(ByVal oForm As Form, ByVal strFilterSymbol As String, Optional ByVal strSource As String = "0200",
                              Optional ByVal eMultimedia As enumMultimedia = enumMultimedia.With_Multimedia) As ListView
        ' Start, end and current dates are all today, as yyyy-MM-dd. NewsNumber allows up to ten
        ' headlines.
        Dim wc As New wcNewsBar With {.StartDate = Date.Today.ToString("yyyy-MM-dd"), .EndDate = Date.Today.ToString("yyyy-MM-dd"),
                                      .CurrentDate = Date.Today.ToString("yyyy-MM-dd"), .KeyAuth = "USER", .URL = oFixture.ServiceUrl,
                                      .NewsNumber = 10, .FilterSymbol = strFilterSymbol, .Source = strSource, .MultimediaType = eMultimedia, .Dock = DockStyle.Fill}
        oForm.Controls.Add(wc)
        oForm.Show()
        ' The list view is found by its control name inside the bar.
        Dim lv = CType(wc.Controls.Find("ListViewNews", True)(0), ListView)
        ' The wait ends when at least one item is listed. A result is loaded, even if it is only
        ' the "Not Found..." row.
        Assert.True(PumpUntil(Function() lv.Items.Count > 0))
        Return lv
    End Function

    <Fact>
    Public Sub ListsTheHeadlinesNewestFirstWithTheDateOfOlderOnes()
        Using oForm As New Form With {.Width = 700, .Height = 400}
            Dim lv = ShownBar(oForm, "")
            ' data/news.txt: 4 headlines of the bar's default source 0200, the newest at 10:45:55
            ' today, two of yesterday
            Assert.Equal(4, lv.Items.Count)
            ' A headline from today starts with its time alone. Older ones start with dd/MM/yy and
            ' then the time, as the assertion on item 2 shows.
            Assert.StartsWith("10:45:55", lv.Items(0).SubItems(1).Text)
            ' The text ends with the symbol in brackets, two spaces and the title.
            Assert.EndsWith("[ ETRON ]  DELTA announces a board resolution", lv.Items(0).SubItems(1).Text)
            Assert.StartsWith(Date.Today.AddDays(-1).ToString("dd/MM/yy") & " 17:05:30", lv.Items(2).SubItems(1).Text)
        End Using
    End Sub

    <Fact>
    Public Sub LiveHeadlinesOfTheBarsSourceAreInsertedOnTop()
        Using oForm As New Form With {.Width = 700, .Height = 400}
            Dim lv = ShownBar(oForm, "")
            Dim wc = CType(lv.Parent, wcNewsBar)
            Dim strNow = Date.Today.ToString("yyyy-MM-dd") & " 11:45:00"
            ' NH fields: Security#Title#PostDate#NewsID#SourceID#CategoryID#Sector#Language#...#NewsOption(10)
            wc.DataIn("NH,AOT#Other source headline#" & strNow & "#N2001#0500#6800#TRANS#E###0")
            wc.DataIn("NH,PTT#PTT live headline#" & strNow & "#N2002#0200#6800#ENERG#E###0")
            Assert.Equal(5, lv.Items.Count)
            Assert.StartsWith("11:45:00", lv.Items(0).SubItems(1).Text)
            Assert.EndsWith("[ PTT ]  PTT live headline", lv.Items(0).SubItems(1).Text)
        End Using
    End Sub

    <Fact>
    Public Sub ASymbolWithNoNewsShowsNotFound()
        Using oForm As New Form With {.Width = 700, .Height = 400}
            ' A filter symbol with no headlines gives a single placeholder row.
            Dim lv = ShownBar(oForm, "SCC")
            Assert.Equal(1, lv.Items.Count)
            Assert.Equal("Not Found...", lv.Items(0).SubItems(1).Text)
        End Using
    End Sub

    <Fact>
    Public Sub ATvHeadlineLeftOutLeavesTheOthersListed()
        Using oForm As New Form With {.Width = 700, .Height = 400}
            ' data/news.txt, source 0500 newest first: N1007 (TV news), N1005, N1003 (hot news, 6700).
            Dim lv = ShownBar(oForm, "", "0500", enumMultimedia.Without_Multimedia)
            Assert.Equal(2, lv.Items.Count)
            Assert.EndsWith("CPALL opens new stores in the north", lv.Items(0).SubItems(1).Text)
            Assert.Equal(CType(lv.Parent, wcNewsBar).HotNewsColor, lv.Items(1).ForeColor)
        End Using
    End Sub

    <Fact>
    Public Sub ARowWithTwoValuesHasTheNoteAfterBoth()
        Using lv As New ListView
            Dim oListView As New clsListView
            ' The first and last arguments are empty and the position is −1. The item text is
            ' followed by both values, and the row ends with an empty sub-item after them.
            oListView.ListViewMakeRow("", lv, -1, "item", "", "first", "second")
            Assert.Equal({"item", "first", "second", ""}, lv.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(o) o.Text).ToArray())
        End Using
    End Sub

End Class
