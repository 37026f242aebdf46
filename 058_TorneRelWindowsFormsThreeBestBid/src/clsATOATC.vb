''' <summary>
''' Picks the name of the first time window in ListATOATC whose start and end times enclose a given
''' server time. Times are formatted as "HH:mm:ss" and compared as text, so only the time of day
''' matters, and a window ending before it starts never matches. strRet is left unchanged when the
''' time is blank, unparseable or outside every window.
''' </summary>
Public Class clsATOATC
    Private oListATOATC As New List(Of clsItemATOATCMP)
    Public Property ListATOATC() As List(Of clsItemATOATCMP)
        Get
            Return oListATOATC
        End Get
        Set(ByVal value As List(Of clsItemATOATCMP))
            oListATOATC = value
        End Set
    End Property

    Public Sub GetStringATOATC(ByRef strRet As String, ByVal strTimeOfServer As String)
        Try
            If strTimeOfServer <> "" AndAlso IsDate(strTimeOfServer) = True Then
                For Each oBO As clsItemATOATCMP In ListATOATC
                    If (CDate(strTimeOfServer).ToString("HH:mm:ss") >= CDate(oBO.StartTime).ToString("HH:mm:ss")) Then
                        If (CDate(strTimeOfServer).ToString("HH:mm:ss") <= CDate(oBO.EndTime).ToString("HH:mm:ss")) Then
                            strRet = oBO.NameTime
                            Exit For
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Throw New Exception("clsATOATC Sub GetStringATOATC " & ex.Message)
        End Try
    End Sub
End Class
