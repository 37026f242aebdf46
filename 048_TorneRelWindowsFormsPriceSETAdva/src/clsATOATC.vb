''' <summary>
''' Picks the Wording of the first ListTimeItem entry whose start-to-end window contains a server
''' time and writes it into a caller-supplied string. The string is left unchanged when the time is
''' empty, cannot be parsed or matches no entry.
''' </summary>
Public Class clsATOATC

    Private oListTimeItem As New List(Of clsTimeItem)

    Public Property ListTimeItem() As List(Of clsTimeItem)
        Get
            Return oListTimeItem
        End Get
        Set(value As List(Of clsTimeItem))
            oListTimeItem = value
        End Set
    End Property

    Public Sub GetStringDisplay(ByRef strRet As String, ByVal strTimeOfServer As String)
        Try
            If strTimeOfServer = "" Then Exit Sub
            If Not IsDate(strTimeOfServer) Then Exit Sub
            For Each oclsTimeItem As clsTimeItem In ListTimeItem
                ' Comparing zero-padded 24-hour strings keeps text order equal to clock order, so
                ' 09:30:00 matches 09:00:00–12:00:00, with both ends inclusive.
                If CDate(strTimeOfServer).ToString("HH:mm:ss") >= CDate(oclsTimeItem.StartTime).ToString("HH:mm:ss") Then
                    If CDate(strTimeOfServer).ToString("HH:mm:ss") <= CDate(oclsTimeItem.EndTime).ToString("HH:mm:ss") Then
                        strRet = oclsTimeItem.Wording
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("clsATOATC Sub GetStringDisplay " + ex.Message)
        End Try
    End Sub

End Class
