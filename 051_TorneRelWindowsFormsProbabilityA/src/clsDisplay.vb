''' <summary>
''' Holds one display entry: a numeric Double index, its display text, a color kept as plain text,
''' and Checked and Authen flags. Each setter assigns only when the new value differs from the
''' stored one, which leaves the same stored value a plain assignment would.
''' </summary>
Public Class clsDisplay

    Dim dblIdx As Double
    Dim strDisplay As String
    Dim strColor As String
    Dim bChecked As Boolean
    Dim bAuthen As Boolean

    Public Property Authen() As Boolean
        Get
            Return Me.bAuthen
        End Get
        Set(ByVal Value As Boolean)
            If Me.bAuthen <> Value Then Me.bAuthen = Value
        End Set
    End Property

    Public Property Idx() As Double
        Get
            Return Me.dblIdx
        End Get
        Set(ByVal Value As Double)
            If Me.dblIdx <> Value Then Me.dblIdx = Value
        End Set
    End Property
    Public Property Checked() As Boolean
        Get
            Return Me.bChecked
        End Get
        Set(ByVal Value As Boolean)
            If Me.bChecked <> Value Then Me.bChecked = Value
        End Set
    End Property
    Public Property Color() As String
        Get
            Return Me.strColor
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and an empty string as equal, so setting ""
            ' while the field is still Nothing skips the assignment, and the getter keeps
            ' returning Nothing; Display behaves the same way.
            If Me.strColor <> Value Then Me.strColor = Value
        End Set
    End Property
    Public Property Display() As String
        Get
            Return Me.strDisplay
        End Get
        Set(ByVal Value As String)
            If Me.strDisplay <> Value Then Me.strDisplay = Value
        End Set
    End Property

End Class
