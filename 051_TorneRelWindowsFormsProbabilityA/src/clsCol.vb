''' <summary>
''' Holds one column's settings as five independent values: a name, an integer index, a display text
''' and two flags. Nothing checks that the index or name is unique or in range.
''' </summary>
Public Class clsCol
    Dim strName As String
    Dim intIdx As Integer
    ''' <summary>
    ''' Starts True, so a new column counts as shown until Display is set False; the other fields
    ''' start as Nothing, 0 or False.
    ''' </summary>
    Dim bDisplay As Boolean = True
    Dim bDefault As Boolean
    Dim strText As String


    Public Property [Default]() As Boolean
        Get
            Return Me.bDefault
        End Get
        Set(ByVal Value As Boolean)
            Me.bDefault = Value
        End Set
    End Property

    Public Property Text() As String
        Get
            Return Me.strText
        End Get
        Set(ByVal Value As String)
            Me.strText = Value
        End Set
    End Property

    Public Property Display() As Boolean
        Get
            Return Me.bDisplay
        End Get
        Set(ByVal Value As Boolean)
            Me.bDisplay = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return Me.strName
        End Get
        Set(ByVal Value As String)
            Me.strName = Value
        End Set
    End Property

    Public Property Idx() As Integer
        Get
            Return Me.intIdx
        End Get
        Set(ByVal Value As Integer)
            Me.intIdx = Value
        End Set
    End Property
End Class
