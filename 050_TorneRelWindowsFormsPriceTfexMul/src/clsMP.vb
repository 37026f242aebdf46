''' <summary>
''' Maps a server time to a market phase name. GetStringMP scans ListMP in order and writes the
''' NameTime of the first item whose inclusive StartTime to EndTime range holds the time; for
''' example, 10:15:00 falls in 09:30:00 to 12:30:00. Times are compared as zero-padded HH:mm:ss
''' strings, so text order matches time order, and a range that crosses midnight never matches. On
''' empty, non-date or unmatched input, strRet stays unchanged, and any error is rethrown with a
''' class prefix.
''' </summary>
Public Class clsMP

    Public Property ListMP() As List(Of clsItemMP)
        Get
            Return _ListMP
        End Get
        Set(ByVal Value As List(Of clsItemMP))
            _ListMP = Value
        End Set
    End Property
    Dim _ListMP As New List(Of clsItemMP)
    Public Overloads Sub GetStringMP(ByRef strRet As String, ByVal strTimeOfServer As String)
        Try
            If strTimeOfServer = "" Then Exit Sub
            If Not IsDate(strTimeOfServer) Then
                Exit Sub
            End If
            For Each oMarketPhase As clsItemMP In ListMP
                If CDate(strTimeOfServer).ToString("HH:mm:ss") >= CDate(oMarketPhase.StartTime).ToString("HH:mm:ss") Then
                    If CDate(strTimeOfServer).ToString("HH:mm:ss") <= CDate(oMarketPhase.EndTime).ToString("HH:mm:ss") Then
                        strRet = oMarketPhase.NameTime
                        Exit For
                    End If
                End If
            Next oMarketPhase
        Catch ex As Exception
            Throw New Exception("clsMP Sub GetStringMP " & ex.Message)
        End Try
    End Sub

End Class
