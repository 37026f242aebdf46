Imports System.Net
Imports Xunit

''' <summary>
''' FundFactSheetUrl gives each fund's fact sheet at the address the request came
''' to, and a GET of that address gives the stand-in's placeholder document.
''' </summary>
<Collection("SmartWS")>
Public Class FundFactSheetAddressTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    <Fact>
    Public Sub TheFactSheetAddressIsThisServersAndGivesTheDocument()
        Dim strSite As String = "http://127.0.0.1:" & oFixture.Port
        Using oClient As New WebClient()
            Dim oReply As Newtonsoft.Json.Linq.JObject = Newtonsoft.Json.Linq.JObject.Parse(oClient.DownloadString(strSite & "/FundAPI/FundFactSheetUrl"))
            Dim strUrl As String = CStr(oReply.SelectToken("data.symbols[?(@.symbol == 'KFSDIV')].url"))
            Assert.Equal(strSite & "/factsheet/KFSDIV.pdf", strUrl)
            Assert.StartsWith("%PDF-", Text.Encoding.ASCII.GetString(oClient.DownloadData(strUrl)))
        End Using
    End Sub

End Class
