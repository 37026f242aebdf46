''' <summary>
''' Holds how one plotted line of an indicator is drawn: its name, its color and a thickness from
''' Technical.LineSizes. The constructor sets the name and color and fixes the thickness at Thin,
''' which callers can change later through LineSize. ToString returns Name, so anything that shows
''' the object as text displays the line's name.
''' </summary>
Public Class LineSerie
    Private _Name As String
    Private _LineColor As System.Drawing.Color
    Private _LineSize As Technical.LineSizes

    Public Property LineColor() As System.Drawing.Color
        Get
            Return Me._LineColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me._LineColor = Value
        End Set
    End Property

    Public Property LineSize() As Technical.LineSizes
        Get
            Return Me._LineSize
        End Get
        Set(ByVal Value As Technical.LineSizes)
            Me._LineSize = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return Me._Name
        End Get
        Set(ByVal Value As String)
            Me._Name = Value
        End Set
    End Property

    Public Sub New(ByVal Name As String, ByVal FieldColor As System.Drawing.Color)
        MyBase.New()
        Me.Name = Name
        Me.LineColor = FieldColor
        Me.LineSize = Technical.LineSizes.Thin
    End Sub

    Public Overrides Function ToString() As String
        Return Me.Name
    End Function
End Class
