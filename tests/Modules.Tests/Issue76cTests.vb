Imports prjNews
Imports Xunit

''' <summary>
''' Issue 76 (items 3 and 4) for 072 wcNews: a right press on a headline without a symbol (a market
''' headline) offers "" to the host's Open With, so the previous headline's symbol is not kept there;
''' Return in the symbol box searches as the Search button does.
''' </summary>
<Collection("SmartWS")>
Public Class Issue76cTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    <Fact>
    Public Sub ARightPressOnAMarketHeadlineOffersNoSymbol()
        Dim wc = New Part072Tests(oFixture).NewNews()
        wc.oPage = 30
        Dim lstOpenWith As New List(Of String)
        AddHandler wc.OpenWith, Sub(s) lstOpenWith.Add(s)
        Using oForm = Host(wc)
            wc.Button_search_Click(Nothing, EventArgs.Empty)
            Dim lv = CType(FieldOf(wc, "ListViewNews"), ListView)
            ' data/news.txt: N1007 PTT, N1003 "Market outlook" without a symbol
            For Each strID In {"N1007", "N1003"}
                RightPress(lv, New Point(lv.Items(strID).Bounds.X + 200, lv.Items(strID).Bounds.Y + 3))
            Next
            Assert.Equal({"PTT", ""}, lstOpenWith)
        End Using
    End Sub

    <Fact>
    Public Sub ReturnInTheSymbolBoxSearches()
        Dim wc = New Part072Tests(oFixture).NewNews()
        Using oForm = Host(wc)
            wc.Button_search_Click(Nothing, EventArgs.Empty)
            wc.Combobox.Text = "PTT"
            GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(wc.Combobox, {New KeyEventArgs(Keys.Return)})
            Dim lv = CType(FieldOf(wc, "ListViewNews"), ListView)
            Assert.Equal({"N1007", "N1001"}, lv.Items.Cast(Of ListViewItem).Select(Function(i) i.Name))
        End Using
    End Sub

End Class
