Public Class clsItemATOATCMP
    Private _strNameTime As String
    Private _strStartTime As String
    Private _strEndTime As String
    Private strMarketStatus As String
    Public Property MarketStatus() As String
        Get
            Return strMarketStatus
        End Get
        Set(ByVal value As String)
            strMarketStatus = value
        End Set
    End Property
    Public Property EndTime() As String
        Get
            Return _strEndTime
        End Get
        Set(ByVal value As String)
            _strEndTime = value
        End Set
    End Property

    Public Property StartTime() As String
        Get
            Return _strStartTime
        End Get
        Set(ByVal value As String)
            _strStartTime = value
        End Set
    End Property

    Public Property NameTime() As String
        Get
            Return _strNameTime
        End Get
        Set(ByVal value As String)
            _strNameTime = value
        End Set
    End Property

End Class
Public Class clsMP
    Public Property ListMP() As List(Of clsItemATOATCMP)
        Get
            Return _ListMP
        End Get
        Set(ByVal value As List(Of clsItemATOATCMP))
            _ListMP = value
        End Set
    End Property
    Dim _ListMP As New List(Of clsItemATOATCMP)
    Public Sub GetStringMP(ByRef strRet As String, _
                           ByVal strTimeOfServer As String)
        Try
            If strTimeOfServer <> "" AndAlso IsDate(strTimeOfServer) Then
                For Each obj In ListMP
                    If CDate(strTimeOfServer).ToString("HH:mm:ss") >= CDate(obj.StartTime).ToString("HH:mm:ss") Then
                        If CDate(strTimeOfServer).ToString("HH:mm:ss") <= CDate(obj.EndTime).ToString("HH:mm:ss") Then
                            strRet = obj.NameTime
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
