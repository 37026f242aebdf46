Imports prjNews
Imports Xunit

''' <summary>
''' 072 wcNews: a right press on a headline offers its symbol ("" for a
''' market headline) to the host's Open With menu (News.vb handles OpenWith: SetValue_OpenWith); frmMainModule.PressHotKey
''' calls OnspaceBar and OnEsc late-bound on a News window's control: Space puts the typing in the
''' symbol box, Esc drops the text typed there for the symbol shown.
''' </summary>
<Collection("SmartWS")>
Public Class NewsOpenWithAndHotKeyTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    <Fact>
    Public Sub ARightPressOnAHeadlineOffersItsSymbolToOpenWith()
        Dim wc = New Part072Tests(oFixture).NewNews()
        wc.oPage = 30
        Dim lstOpenWith As New List(Of String)
        AddHandler wc.OpenWith, Sub(s) lstOpenWith.Add(s)
        Using oForm = Host(wc)
            wc.Button_search_Click(Nothing, EventArgs.Empty)
            Dim lv = CType(FieldOf(wc, "ListViewNews"), ListView)
            ' data/news.txt: N1006 DELTA, N1003 "Market outlook" without a symbol, which offers ""
            For Each strID In {"N1006", "N1003"}
                RightPress(lv, New Point(lv.Items(strID).Bounds.X + 200, lv.Items(strID).Bounds.Y + 3))
            Next
            Assert.Equal({"DELTA", ""}, lstOpenWith)
        End Using
    End Sub

    <Fact>
    Public Sub SpaceOpensTheSymbolBoxAndEscDropsTheTyping()
        Dim wc = New Part072Tests(oFixture).NewNews()
        Using oForm = Host(wc)
            Dim lv = CType(FieldOf(wc, "ListViewNews"), ListView)
            lv.Focus()
            Dim oRef As Object = wc
            oRef.OnspaceBar()
            PumpUntil(Function() False, 200)
            Assert.True(wc.Combobox.Focused)
            wc.Combobox.Text = "PTT"
            wc.Button_search_Click(Nothing, EventArgs.Empty)
            wc.Combobox.Text = "KBA"
            oRef.OnEsc()
            Assert.Equal("PTT", wc.Combobox.Text)
        End Using
    End Sub

End Class
