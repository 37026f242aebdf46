''' <summary>
''' Holds the settings of one StockGridList column: its name, width, visibility, sort type and
''' alignment, span and merge flags, polygon drawing options, the format and colour values of its
''' Matrix region, and the list of clsItem cells that belong to it. Nearly every member is a plain
''' field or a property that wraps a private field, so values are stored exactly as given, with no
''' checks. The only derived value is FontStyle, which is rebuilt from the bold and underline flags
''' on every read. Those two public fields are therefore the settings to change, and FontStyle
''' follows them.
''' </summary>
Public Class clsColumn
    Public RectTemp As Drawing.Rectangle
    Public TextUnderlineMatrix As Boolean
    Public FontBoldMatrix As Boolean
    Private _doMeargeCol As Boolean
    Private _CustomDraw As Boolean
    ''' <summary>
    ''' This field is written and read only inside the FontStyle getter, which overwrites it before
    ''' returning, so its initial Regular value is never returned as it stands.
    ''' </summary>
    Private _FontStyle As Drawing.FontStyle = Drawing.FontStyle.Regular

    Public Property doMeargeCol As Boolean
        Get
            Return _doMeargeCol
        End Get
        Set(value As Boolean)
            _doMeargeCol = value
        End Set
    End Property

    Public Property CustomDraw As Boolean
        Get
            Return _CustomDraw
        End Get
        Set(value As Boolean)
            _CustomDraw = value
        End Set
    End Property

    ''' <summary>
    ''' The two flags combine as a bit mask. Bold plus underline gives Bold Or Underline (1 Or 4 =
    ''' 5), either flag alone gives that one style, and neither gives Regular.
    ''' </summary>
    Public ReadOnly Property FontStyle As Drawing.FontStyle
        Get
            If FontBoldMatrix AndAlso TextUnderlineMatrix Then
                _FontStyle = Drawing.FontStyle.Bold Or Drawing.FontStyle.Underline
            ElseIf FontBoldMatrix Then
                _FontStyle = Drawing.FontStyle.Bold
            ElseIf TextUnderlineMatrix Then
                _FontStyle = Drawing.FontStyle.Underline
            Else
                _FontStyle = Drawing.FontStyle.Regular
            End If
            Return _FontStyle
        End Get
    End Property
    ''' <summary>
    ''' Both spans default to 1, not 0.
    ''' </summary>
    Public ColSpan As Integer = 1
    Public RowSpan As Integer = 1
    Public CanSort As Boolean = True
    Public CanSwapColumn As Boolean = True
    Private _Visible As Boolean = True
    Public Property Visible As Boolean
        Get
            Return _Visible
        End Get
        Set(value As Boolean)
            _Visible = value
        End Set
    End Property

    ''' <summary>
    ''' A new column is typed as a number until TypeColumn is changed. clsItem.SetFormat takes a
    ''' value of this same enum to choose between numeric and date formatting.
    ''' </summary>
    Private _TypeColumn As StockGridList.TypeColumnSort = StockGridList.TypeColumnSort.IsNumber
    Public Property TypeColumn As StockGridList.TypeColumnSort
        Get
            Return _TypeColumn
        End Get
        Set(value As StockGridList.TypeColumnSort)
            _TypeColumn = value
        End Set
    End Property

    Private _Name As String = ""
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property
    Private _Width As Integer
    Public Property Width As Integer
        Get
            Return _Width
        End Get
        Set(value As Integer)
            _Width = value
        End Set
    End Property
    Private _Sorting As Boolean
    Public Property Sorting As Boolean
        Get
            Return _Sorting
        End Get
        Set(value As Boolean)
            _Sorting = value
        End Set
    End Property
    ''' <summary>
    ''' The list is created together with the column, so Items is never Nothing unless a caller
    ''' assigns Nothing through the setter. The setter replaces the whole list instead of copying
    ''' entries into it.
    ''' </summary>
    Private _Items As New List(Of clsItem)
    Public Property Items As List(Of clsItem)
        Get
            Return _Items
        End Get
        Set(value As List(Of clsItem))
            _Items = value
        End Set
    End Property
    Private _FontAlign As StockGridList.TextAlign = StockGridList.TextAlign.Left
    Public Property FontAlign As StockGridList.TextAlign
        Get
            Return _FontAlign
        End Get
        Set(value As StockGridList.TextAlign)
            _FontAlign = value
        End Set
    End Property
#Region " Matrix "
    ''' <summary>
    ''' Both colours default to Color.Empty and the format to an empty string. An empty string is
    ''' the same default that clsItem.SetFormat treats as no formatting for an item.
    ''' </summary>
    Private _ForeColorMatrix As System.Drawing.Color = System.Drawing.Color.Empty
    Private _BackColorMatrix As System.Drawing.Color = System.Drawing.Color.Empty
    Private _FormatStringMatrix As String = ""

    Public Property ForeColorMatrix As Drawing.Color
        Get
            Return _ForeColorMatrix
        End Get
        Set(ByVal value As Drawing.Color)
            _ForeColorMatrix = value
        End Set
    End Property

    Public Property BackColorMatrix As Drawing.Color
        Get
            Return _BackColorMatrix
        End Get
        Set(ByVal value As Drawing.Color)
            _BackColorMatrix = value
        End Set
    End Property

    Public Property FormatStringMatrix As String
        Get
            Return _FormatStringMatrix
        End Get
        Set(ByVal value As String)
            _FormatStringMatrix = value
        End Set
    End Property
#End Region
    Private _DrawPolygon As Boolean = False
    ''' <summary>
    ''' Polygon drawing is off by default, and DESC is the preset direction value.
    ''' </summary>
    Private _TypeDrawPolygon As StockGridList.TypeSort = StockGridList.TypeSort.DESC
    Public Property DrawPolygon As Boolean
        Get
            Return _DrawPolygon
        End Get
        Set(value As Boolean)
            _DrawPolygon = value
        End Set
    End Property
    Public Property TypeDrawPolygon As StockGridList.TypeSort
        Get
            Return _TypeDrawPolygon
        End Get
        Set(value As StockGridList.TypeSort)
            _TypeDrawPolygon = value
        End Set
    End Property
End Class
