' Stands in for: the vendor's record of what a user has bought (permissions, package, expiry).
' Every user has bought nothing: no feature, no package, expired. Only a test's own in-process
' call to SetFor changes that; no start option, setting or data file does.
Public Class Entitlements

    Private Shared ReadOnly dictUsers As New Dictionary(Of String, Entitlements)

    Public ReadOnly Features As New List(Of String)
    Public Package As String = ""
    Public Expiry As Date = Date.MinValue

    Public Shared Function OfUser(ByVal strKey As String) As Entitlements
        SyncLock dictUsers
            If strKey IsNot Nothing AndAlso dictUsers.ContainsKey(strKey) Then Return dictUsers(strKey)
        End SyncLock
        Return New Entitlements()
    End Function

    Public Shared Sub SetFor(ByVal strKey As String, ByVal oEntitlements As Entitlements)
        SyncLock dictUsers
            dictUsers(strKey) = oEntitlements
        End SyncLock
    End Sub

End Class
