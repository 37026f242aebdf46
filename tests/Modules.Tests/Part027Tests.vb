Imports TorneRel.Windows.Forms.eInvestorChanel
Imports Xunit

''' <summary>
''' Mono has no browser engine, so no page is drawn here: the tests check the address the control
''' navigates to and the notice it shows.
''' </summary>
<Collection("SmartWS")>
Public Class Part027Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control as 069 eInvestorChannel.vb sets it up: Url from the permission, then LoadControl.</summary>
    Private Shared Function NewChannel(ByVal strUrl As String, ByVal lstErrors As List(Of String)) As wceInvestorchanel
        Dim wc As New wceInvestorchanel With {.Name = "wcEInvestorChannel"}
        AddHandler wc.SendErrorMsg, Sub(n, m) lstErrors.Add(n & ": " & m)
        wc.Url = strUrl
        Return wc
    End Function

    <Fact>
    Public Sub LoadControlOpensTheChannelAddressAsAWebPage()
        Dim lstErrors As New List(Of String)
        Dim wc = NewChannel("127.0.0.1:" & oFixture.Port & "/einvestor", lstErrors)
        Dim intTickThread As Integer = -1
        AddHandler CType(FieldOf(wc, "tmTimer"), Timers.Timer).Elapsed, Sub() intTickThread = Threading.Thread.CurrentThread.ManagedThreadId
        Using oForm = Host(wc)
            wc.LoadControl()
            Assert.True(PumpUntil(Function() wc.Url.StartsWith("http://"), 5000))
            ' The timer's tick, which navigates, runs on the window's thread, where a browser control lives.
            Assert.True(PumpUntil(Function() intTickThread <> -1, 5000))
            Assert.Equal(Threading.Thread.CurrentThread.ManagedThreadId, intTickThread)
            Assert.Equal("http://127.0.0.1:" & oFixture.Port & "/einvestor", wc.Url)
            Assert.False(CType(FieldOf(wc, "lblInfo"), Label).Visible)
            Assert.Empty(lstErrors)
        End Using
    End Sub

    <Fact>
    Public Sub WithoutAnAddressItShowsTheComingSoonNoticeAndGoesNowhere()
        Dim lstErrors As New List(Of String)
        Dim wc = NewChannel("", lstErrors)
        Using oForm = Host(wc)
            wc.LoadControl()
            PumpUntil(Function() False, 1000)
            Assert.True(CType(FieldOf(wc, "lblInfo"), Label).Visible)
            Assert.Equal("", wc.Url)
            Assert.Empty(lstErrors)
        End Using
    End Sub

End Class
