''' <summary>
''' The MP sessions set through SetMPTime. CompareMP asks it for the wording of the server's time.
''' </summary>
Public Class clsListsOfMP
    Public Property ListsOfTimeMP As New List(Of clsTimeMP)

    ''' <summary>
    ''' Sets strRet to the wording of the first session that holds the time of strTimeOfServer;
    ''' strRet is left unchanged when the time is empty, not a date, or in no session.
    ''' </summary>
    Public Sub GetStringMP(ByRef strRet As String, ByVal strTimeOfServer As String)
        Try
            If strTimeOfServer <> "" AndAlso IsDate(strTimeOfServer) Then
                Dim strTime As String = CDate(strTimeOfServer).ToString("HH:mm:ss")
                For Each oMP As clsTimeMP In ListsOfTimeMP
                    If strTime >= CDate(oMP.StartTime).ToString("HH:mm:ss") AndAlso strTime <= CDate(oMP.EndTime).ToString("HH:mm:ss") Then
                        strRet = oMP.Wording
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            Throw New Exception("clsListsOfMP Sub GetStringMP " & ex.Message)
        End Try
    End Sub
End Class
