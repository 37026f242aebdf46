' Stands in for: the server's Cmd #109, the features a user has bought (069 mdiPortal.GetAuthorization;
' Param: user|version). Reply: one record a feature, joined by "|": the feature's name (069
' FeatureType) and its parameters "NAME=value", joined by ";". A feature bought by its name alone
' carries its line of data/features.txt; "{root}" in a value is this server's address as the
' caller reached it. A user who has bought nothing gets an empty reply.
<Cmd("#109")>
Public Class Cmd109
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim lstFeatures As List(Of String()) = DataStore.Rows("features.txt")
        Return String.Join("|", Entitlements.OfUser(User(oRequest)).Features.Select(
            Function(f)
                Dim arr As String() = If(f.Contains(";"), Nothing, lstFeatures.Find(Function(r) r(0) = f))
                Return If(arr Is Nothing, f, String.Join(";", arr)).Replace("{root}", oRequest.Root)
            End Function))
    End Function

    Public Shared Function User(ByVal oRequest As CmdRequest) As String
        Return If(oRequest.Param, "").Split("|"c)(0).Trim()
    End Function

End Class
