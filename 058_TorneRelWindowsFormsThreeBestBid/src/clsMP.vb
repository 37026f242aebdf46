''' <summary>
''' Does the same window search as clsATOATC, but over its own ListMP. It writes the NameTime of the
''' first item, in list order, whose start-to-end range holds the server's time of day. If nothing
''' matches, strRet keeps its value. Failures are rethrown with a "clsMP Sub GetStringMP" prefix.
''' </summary>
Public Class clsMP
    Private _ListMP As New List(Of clsItemATOATCMP)
    Public Property ListMP() As List(Of clsItemATOATCMP)
        Get
            Return _ListMP
        End Get
        Set(ByVal value As List(Of clsItemATOATCMP))
            _ListMP = value
        End Set
    End Property

    Public Sub GetStringMP(ByRef strRet As String, ByVal strTimeOfServer As String)
        Try
            If strTimeOfServer <> "" AndAlso IsDate(strTimeOfServer) = True Then
                For Each oBO As clsItemATOATCMP In ListMP
                    If (CDate(strTimeOfServer).ToString("HH:mm:ss") >= CDate(oBO.StartTime).ToString("HH:mm:ss")) Then
                        If (CDate(strTimeOfServer).ToString("HH:mm:ss") <= CDate(oBO.EndTime).ToString("HH:mm:ss")) Then
                            strRet = oBO.NameTime
                            Exit For
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Throw New Exception("clsMP Sub GetStringMP " & ex.Message)
        End Try
    End Sub
End Class
