''' <summary>
''' Represents one grid cell: its text, visibility, span and merge flags, alignment, font flags, and
''' the format and colour values of its Matrix region. SetFormat turns the stored Text into display
''' text, using FormatStringMatrix and the column sort type passed in. FontStyle is rebuilt from the
''' bold and underline flags on every read. FlashActive and FlashActiveBidOffVol set BackColorMatrix
''' on an item and call the grid's DrawCell. After a timer tick they write the grid's BackColor back
''' and redraw the cell.
''' </summary>
Public Class clsItem
    Private bVisible As Boolean = True
    Public Property Visible As Boolean
        Get
            Return bVisible
        End Get
        Set(value As Boolean)
            bVisible = value
        End Set
    End Property
    Public RectTemp As Drawing.Rectangle
    Public CanSort As Boolean = True
    Private _doMeargeCol As Boolean
    Private _doMeargeRow As Boolean
    Public Property doMeargeCol As Boolean
        Get
            Return _doMeargeCol
        End Get
        Set(value As Boolean)
            _doMeargeCol = value
        End Set
    End Property

    Public Property doMeargeRow As Boolean
        Get
            Return _doMeargeRow
        End Get
        Set(value As Boolean)
            _doMeargeRow = value
        End Set
    End Property
    Public ColSpan As Integer = 1
    Public RowSpan As Integer = 1
    Private _Text As String = ""
    Public Property Text As String
        Get
            Return _Text
        End Get
        Set(value As String)
            _Text = value
        End Set
    End Property
    Private _CustomDraw As Boolean
    Public Property CustomDraw() As Boolean
        Get
            Return _CustomDraw
        End Get
        Set(ByVal value As Boolean)
            _CustomDraw = value
        End Set
    End Property
    ''' <summary>
    ''' Returns Text unchanged when there is no format, when there is no text, or when the text does
    ''' not parse as the kind the column type asks for. Example: FormatStringMatrix "000", Text "7"
    ''' and IsNumber give Format(7.0, "000") = "007". Text "n/a" with IsNumber fails IsNumeric and
    ''' comes back as "n/a".
    ''' </summary>
    Public Function SetFormat(ByVal TypeColumn As StockGridList.TypeColumnSort) As String
        If FormatStringMatrix = "" OrElse Text = "" Then Return Text
        If TypeColumn = StockGridList.TypeColumnSort.IsNumber AndAlso IsNumeric(Text) Then
            Return Format(CDbl(Text), FormatStringMatrix)
        ElseIf TypeColumn = StockGridList.TypeColumnSort.IsDate AndAlso IsDate(Text) Then
            Return Format(CDate(Text), FormatStringMatrix)
        End If
        Return Text
    End Function
    Private _FontAlign As StockGridList.TextAlign = StockGridList.TextAlign.Left
    Public Property FontAlign As StockGridList.TextAlign
        Get
            Return _FontAlign
        End Get
        Set(value As StockGridList.TextAlign)
            _FontAlign = value
        End Set
    End Property
    Public TextUnderlineMatrix As Boolean
    Public FontBoldMatrix As Boolean
    Private _FontStyle As Drawing.FontStyle = Drawing.FontStyle.Regular
    ''' <summary>
    ''' Uses the same bit-mask rule as clsColumn.FontStyle, but it is decided by this item's own
    ''' flags, not the column's.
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

#Region " Matrix "
    ''' <summary>
    ''' With the default empty format, SetFormat returns Text untouched, so a new item shows its raw
    ''' text.
    ''' </summary>
    Private _FormatStringMatrix As String = ""
    Private _ForeColorMatrix As System.Drawing.Color = System.Drawing.Color.Empty
    Private _BackColorMatrix As System.Drawing.Color = System.Drawing.Color.Empty
    Public Property FormatStringMatrix As String
        Get
            Return _FormatStringMatrix
        End Get
        Set(ByVal value As String)
            _FormatStringMatrix = value
        End Set
    End Property

    Public Property ForeColorMatrix As Drawing.Color
        Get
            Return _ForeColorMatrix
        End Get
        Set(ByVal value As Drawing.Color)
            _ForeColorMatrix = value
        End Set
    End Property
    ''' <summary>
    ''' FlashActive and FlashActiveBidOffVol set this value directly and then call DrawCell on the
    ''' grid.
    ''' </summary>
    Public Property BackColorMatrix As Drawing.Color
        Get
            Return _BackColorMatrix
        End Get
        Set(ByVal value As Drawing.Color)
            _BackColorMatrix = value
        End Set
    End Property

#End Region
End Class
