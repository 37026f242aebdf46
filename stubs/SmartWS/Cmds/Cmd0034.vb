' Stands in for: the server's Cmd 0034, which keeps the templates that 069 uploads (the quick save
' of a synchronized template, mdiPortal.SaveTemplateServer, and the template dialog's upload,
' frmDialogTemplate.EditTemplateToServer). Param: entries joined by "$", each
' "Encode(CustomerID);TypeID;Encode(UserID);Encode(Name);CompressData(Encode(Value));Encode(Desc);Hotkey;TimeStamp;".
' Each is kept (a template of the same type, user and name is overwritten). Reply: the encoded
' names, joined by ";", that were there already (the dialog asks whether to overwrite them).
' The templates are kept in memory while the server runs.
<Cmd("0034")>
Public Class Cmd0034
    Implements ICmd

    ''' <summary>The TypeID of a user's own template (the others are broker, special and system ones).</summary>
    Public Const UserTemplateType As String = "4"

    ''' <summary>The kept templates, each as its fields of the 0034 entry.</summary>
    Public Shared ReadOnly Templates As New List(Of String())

    ''' <summary>The kept template of the same type, user and name as the fields given, or Nothing.</summary>
    Public Shared Function Find(ByVal arrKey As String()) As String()
        Return Templates.FirstOrDefault(Function(t) t(1) = arrKey(1) AndAlso t(2).ToLower = arrKey(2).ToLower AndAlso t(3).ToLower = arrKey(3).ToLower)
    End Function

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim lstExisting As New List(Of String)
        SyncLock Templates
            For Each strEntry As String In oRequest.Param.Split("$"c)
                Dim arr() As String = strEntry.Split(";"c)
                If arr.Length < 8 Then Continue For
                Dim arrOld() As String = Find(arr)
                If arrOld IsNot Nothing Then
                    lstExisting.Add(arr(3))
                    Templates.Remove(arrOld)
                End If
                Templates.Add(arr)
            Next
        End SyncLock
        Return String.Join(";", lstExisting)
    End Function

End Class
