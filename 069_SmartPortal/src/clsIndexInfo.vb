''' <summary>
''' Holds one index snapshot entirely as strings: name, level, change, percent change, accumulated
''' volume and value, and a time stamp. Nothing is parsed or checked on assignment, so callers must
''' convert and format the numbers themselves.
''' </summary>
Public Class clsIndexInfo
    ''' <summary>
    ''' The backing fields start as Nothing, not as empty strings, so reading a property before it
    ''' has been set returns Nothing.
    ''' </summary>
    Dim _NameIndex As String
    Dim _Chg As String
    Dim _AccVol As String
    Dim _AccVal As String
    Dim _Index As String
    Dim _PChg As String
    Dim _TimeStamp As String

    Public Property Index() As String
        Get
            Return _Index
        End Get
        Set(ByVal value As String)
            _Index = value
        End Set
    End Property

    Public Property Chg() As String
        Get
            Return _Chg
        End Get
        Set(ByVal value As String)
            Try
                _Chg = value
            Catch ex As Exception
                Throw New ArgumentException(ex.Message)
            End Try

        End Set
    End Property


    Public Property PChg() As String
        Get
            Return _PChg
        End Get
        Set(ByVal value As String)
            Try
                _PChg = value
            Catch ex As Exception
                Throw New ArgumentException(ex.Message)
            End Try

        End Set
    End Property


    Public Property AccVol() As String
        Get
            Return _AccVol
        End Get
        Set(ByVal value As String)
            _AccVol = value
        End Set
    End Property

    Public Property AccVal() As String
        Get
            Return _AccVal
        End Get
        Set(ByVal value As String)
            _AccVal = value
        End Set
    End Property

    Public Property TimeStamp() As String
        Get
            Return _TimeStamp
        End Get
        Set(ByVal value As String)
            _TimeStamp = value
        End Set
    End Property

    Public Property NameIndex() As String
        Get
            Return _NameIndex
        End Get
        Set(ByVal value As String)
            _NameIndex = value
        End Set
    End Property

End Class
