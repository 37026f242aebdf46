' Stands in for: the server's Cmd 0035, which deletes templates that 069 kept there with Cmd 0034
' (a deleted synchronized template, mdiPortal.DeleteTemplateServer, and the template dialog's
' Delete). Param: entries joined by "$", each "CustomerID;TypeID;UserID;Encode(Name)". Reply: the
' encoded names deleted, joined by ";".
<Cmd("0035")>
Public Class Cmd0035
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim lstDeleted As New List(Of String)
        SyncLock Cmd0034.Templates
            For Each strEntry As String In oRequest.Param.Split("$"c)
                Dim arr() As String = strEntry.Split(";"c)
                If arr.Length < 4 Then Continue For
                Dim arrOld() As String = Cmd0034.Find(arr)
                If arrOld Is Nothing Then Continue For
                Cmd0034.Templates.Remove(arrOld)
                lstDeleted.Add(arr(3))
            Next
        End SyncLock
        Return String.Join(";", lstDeleted)
    End Function

End Class
