' Runs two rounds of Space, a symbol and Return on a hosted news control. It checks that the list
' ends up holding only the headlines of the second symbol.
Imports prjNews
Imports Xunit

''' <summary>
''' 072 wcNews: after a search, Space and a typed symbol replace the symbol shown.
''' </summary>
<Collection("SmartWS")>
Public Class NewsSymbolReplaceTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    <Fact>
    Public Sub SpaceThenASymbolReplacesTheSymbolShown()
        Dim wc = New Part072Tests(oFixture).NewNews()
        Using oForm = Host(wc)
            Dim oKeyDown = GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            For Each strSymbol In {"PTT", "KBANK"}
                wc.OnSpaceBar()
                ' SelectedText writes over the current selection, so each round types into
                ' whatever OnSpaceBar left selected.
                wc.Combobox.SelectedText = strSymbol
                oKeyDown.Invoke(wc.Combobox, {New KeyEventArgs(Keys.Return)})
            Next
            Dim lv = CType(FieldOf(wc, "ListViewNews"), ListView)
            ' N1002 alone means the KBANK search replaced the PTT results rather than adding to
            ' them.
            Assert.Equal({"N1002"}, lv.Items.Cast(Of ListViewItem).Select(Function(i) i.Name))
        End Using
    End Sub

End Class
