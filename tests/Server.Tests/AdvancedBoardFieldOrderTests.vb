Imports Xunit

''' <summary>
''' #092_C sends a row's Last (column 2) before its listed shares (54), as 048's
''' SetValueToList works the market cap out of ListedShare x the Last it already holds.
''' </summary>
<Collection("SmartWS")>
Public Class AdvancedBoardFieldOrderTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    <Fact>
    Public Sub TheAdvancedBoardsRowGivesTheLastBeforeTheListedShares()
        Dim oPack As New TorneRel.Libraries.Compression.CompressString(Text.Encoding.UTF8) With {.Passphrase = "USER"}
        oPack.UnCompressed = "'KBANK'|'2','43'|True"
        oPack.Compressed = oFixture.NewService().ReturnValue("USER", "#092_C", oPack.Compressed)
        Dim lstColumns As List(Of String) = oPack.UnCompressed.Split("#"c).Select(Function(f) f.Split(";"c)(0)).ToList()
        Assert.InRange(lstColumns.IndexOf("2"), 0, lstColumns.IndexOf("54") - 1)
    End Sub

End Class
