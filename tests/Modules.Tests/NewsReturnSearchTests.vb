Imports prjNews
Imports Xunit

''' <summary>
''' 072 wcNews: Return in the symbol box searches as the Search button does (a market headline's
''' right press is in NewsOpenWithAndHotKeyTests).
''' </summary>
<Collection("SmartWS")>
Public Class NewsReturnSearchTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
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
