'================================================================================
' Title:       LineSerie.vb
' Description: Line settings object inside a definition object. This lets 
'              the program to store the line fields created / modified at design time. 
'              Multiple Lines can be stored inside a definition. 
'              for each Technical.
' Created:     03-20-2007
'================================================================================

Imports System.Drawing

''' <summary>
''' Display settings for one output line of a Technical. A Technical can hold several of these, one
''' per drawn series.
''' </summary>
Public Class LineSerie

    ' Output field type. 
    ' In Image, by default the program will draw vertical bar or lines. 
    ' But some technical indicators such as Buy / Sell Mark should be drawn as pointers or labels
    Enum LineSerieTypes
        Line
        Histogram
        Point
        BuySignal
        SellSignal
        Label
        ZigZag
        Hide
        Cloud
        HistogramCon
        CandleBuySignal
        CandleSellSignal
        AreaBuySignal
        AreaSellSignal
        Stair
        LineUpDown
        ZigZagEFin
        TDUP
        TDDOWN
        TDSTup
        TDSTdown
        tdTextup
        tdTextdown
        MarkUp
        MarkDown
        BarChart
        CandleStick
    End Enum


    Public FixType As LineSerieTypes
    Public ShowHideOnly As Boolean = False

    Public Property HiddenOnPointLine() As Boolean
        Get
            Return _HiddenOnPointLine
        End Get
        Set(ByVal value As Boolean)
            _HiddenOnPointLine = value
        End Set
    End Property

    ''' <summary>
    ''' This property is backed by _CreateOnDefaultPanel, a field kept separate from the one behind
    ''' CreateOnActivePanel.
    ''' </summary>
    Public Property CreateOnDefaultPane() As Boolean
        Get
            Return _CreateOnDefaultPanel
        End Get
        Set(ByVal Val As Boolean)
            _CreateOnDefaultPanel = Val
        End Set
    End Property

    Public Property CreateOnActivePanel() As Boolean
        Get
            Return _CreateOnActivePanel
        End Get
        Set(ByVal value As Boolean)
            _CreateOnActivePanel = value
        End Set
    End Property

    Public Property DisplayName() As String
        Get
            Return _DisplayName
        End Get
        Set(ByVal Val As String)
            _DisplayName = Val
        End Set
    End Property

    ' How the line is displayed
    Public Property DisplayType() As LineSerieTypes
        Get
            Return _DisplayType
        End Get
        Set(ByVal Val As LineSerieTypes)
            _DisplayType = Val
        End Set
    End Property

    'Color of the line
    Public Property LineColor() As Color
        Get
            Return _LineColor
        End Get
        Set(ByVal Val As Color)
            _LineColor = Val
        End Set
    End Property

    ' Line Size
    Public Property LineSize() As Technical.LineSizes
        Get
            Return _LineSize
        End Get
        Set(ByVal Val As Technical.LineSizes)
            _LineSize = Val
        End Set
    End Property

    ' Line style
    Public Property LineStyle() As Technical.LineStyles
        Get
            Return _LineStyle
        End Get
        Set(ByVal Val As Technical.LineStyles)
            _LineStyle = Val
        End Set
    End Property

    ' Just the name and description
    ' This is mainly used for presentation purposes.
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Val As String)
            _Name = Val
        End Set
    End Property

    ' Create the line with its name and color
    Public Sub New(ByVal Name As String, ByVal FieldColor As Color)
        ' ToString returns this Name, so it is also the text lists show for the line.
        Me.Name = Name
        LineColor = FieldColor
        ' Every instance starts Thin whatever the field initializer holds.
        LineSize = Technical.LineSizes.Thin
    End Sub

    ' Return the Name of the Field if the object is used as string
    Public Overrides Function ToString() As String
        Return Name
    End Function

#Region "Private Members"

    Private _Name As String
    Private _LineColor As Color
    ''' <summary>
    ''' The only constructor sets LineSize to Thin, so this initial value never survives
    ''' construction.
    ''' </summary>
    Private _LineSize As Technical.LineSizes = 99
    ''' <summary>
    ''' New lines draw as plain lines with solid strokes unless these are changed.
    ''' </summary>
    Private _DisplayType As LineSerieTypes = LineSerieTypes.Line
    Private _LineStyle As Technical.LineStyles = Technical.LineStyles.Solid
    Private _DisplayName As String
    Private _CreateOnDefaultPanel As Boolean
    Private _CreateOnActivePanel As Boolean
    Private _HiddenOnPointLine As Boolean


#End Region

End Class
