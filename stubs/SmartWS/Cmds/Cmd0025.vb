' Stands in for: the server's Cmd 0025, the title and package of a user (069 mdiPortal.GetWsTitleAuthen;
' Param: user|new|version). Reply: display name|package|group id|valid location|JWT token|Trademan
' token|stock analysis permission (Y/N). A user who has bought nothing has no package, no tokens and N.
<Cmd("0025")>
Public Class Cmd0025
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim strUser As String = Cmd109.User(oRequest)
        Dim oBought As Entitlements = Entitlements.OfUser(strUser)
        Return String.Join("|", {strUser, oBought.Package, "", "", "", "", If(oBought.Features.Any(Function(f) f.Split(";"c)(0) = "StockAnalysisWeb"), "Y", "N")})
    End Function

End Class
