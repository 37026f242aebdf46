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
''' Holds the display settings of one output series of a technical: its name, color, size, style,
''' how it is drawn and where it is placed. Each technical adds one to its LineSeries in its
''' constructor, and its Calculate rewrites DisplayName on each run while Name keeps the symbol
''' given at construction.
''' </summary>
Public Class LineSerie

    ' Output field type. 
    ' In Image, by default the program will draw vertical bar or lines. 
    ' But some technical indicators such as Buy / Sell Mark should be drawn as pointers or labels
    Enum LineSerieTypes
        ''' <summary>
        ''' Members without an explicit value are numbered from zero in order, so Line is 0 and
        ''' CandleStick is 26; inserting or reordering a member here shifts every later value and
        ''' changes what any stored number means.
        ''' </summary>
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
        ' Names that 056 (TorneRel.Windows.Forms.StockChart) uses
        Arearange = 100
        ''' <summary>
        ''' This block is numbered explicitly from 100 upward, clear of the implicit 0 to 26 range
        ''' above. Entries set to another member's name are aliases with that same value, not new
        ''' kinds.
        ''' </summary>
        Area_From_Point = 101
        Area_From_Point_Close = 102
        arrowdown = 103
        arrowup = 104
        ''' <summary>
        ''' Bar is an alias of BarChart and equals 25; because aliases share a value, turning such a
        ''' value back into text can give either name, so compare by value rather than by string.
        ''' </summary>
        Bar = BarChart
        Barre_Declenchement_Achat_conditionnee = 105
        Barre_Declenchement_Achat_conditionnee2 = 106
        Barre_Declenchement_Achat_conditionnee4 = 107
        Barre_Declenchement_Vente_conditionnee = 108
        Barre_Declenchement_Vente_conditionnee2 = 109
        Barre_Declenchement_Vente_conditionnee4 = 110
        BAR_DOWN = 111
        BAR_UP = 112
        BaseColumn = 113
        BaseLine = 114
        BOX = 115
        BrokerBuy = 116
        BrokerSell = 117
        Buy = BuySignal
        Cancel_Manual = 118
        candle = CandleStick
        CandleDown = 119
        Candlerange = 120
        card = 121
        cardpoint = 122
        Column = 123
        columndot = 124
        columnline = 125
        Columnrange = 126
        Cross = 127
        CurveFill = 128
        dash = 129
        dashdot = 130
        dot = Point
        DotLines = 131
        DotNoLines = 132
        DOTSBOX = 133
        DOTSLINE = 134
        equalizer = 135
        equalizer2 = 136
        Flow = 137
        HiCloseLoBar = 138
        HighLowClose = 139
        HIGH_LOW = 140
        HiLoSmallBar = 141
        Histo = Histogram
        Histo2 = 142
        HistogramDown = 143
        HistogramOutline = 144
        HistogramOutlineDown = 145
        HISTOGRAM_WITHOUT_ZERO = 146
        HistoMacd = 147
        HistoRsi = 148
        HistoVol = 149
        HLC = 150
        HLO = 151
        HorizontalSpine = 152
        LineBreak = 153
        LineHistogramWithNegative = 154
        LineRange = 155
        LineSpine = 156
        Line_Part = 157
        Line_Part_With_Label_1 = 158
        LINE_VALUE = 159
        LTYPE_DIGITAL_ARROW_WAVE = 160
        LTYPE_DIGITAL_CIRCLE_WAVE = 161
        LTYPE_DIGITAL_DOT_WAVE = 162
        LTYPE_DIGITAL_SQUARE_WAVE = 163
        LTYPE_FILLING = Cloud
        LTYPE_HISTOGRAM = Histogram
        LTYPE_KANGAROO_WAVE = 164
        LTYPE_LINE = Line
        LTYPE_POLYLINE_BUY_POINT = 165
        LTYPE_POLYLINE_BUY_POINT_2 = 166
        LTYPE_POLYLINE_BUY_POINT_BAROMETER = 167
        LTYPE_POLYLINE_SELL_POINT = 168
        LTYPE_POLYLINE_SELL_POINT_2 = 169
        LTYPE_POLYLINE_SELL_POINT_BAROMETER = 170
        OK_Manual = 171
        Sell = SellSignal
        signaldown = 172
        signalup = 173
        SIMULATE_BAR_DOWN = 174
        SIMULATE_BAR_UP = 175
        SIMULATE_BOX = 176
        SIMULATE_CANDLESTICK = 177
        SIMULATE_DOTSBOX = 178
        SIMULATE_HIGH_LOW = 179
        Step_Area_Close = 180
        Step_Area_Close_Open = 181
        Step_Area_Open = 182
        Step_Area_Open_Close = 183
        TextSeries = Label
        ThickLine0 = 184
        ThinLine0 = 185
        ThinLine1 = 186
        ThinLine2 = 187
        triangle = 188
        triangleup = 189
        VECTORX_SIGNAL_BUY = 190
        VECTORX_SIGNAL_SELL = 191
        Velocity = 192
        VerticalBar = 193
        Volume = 194
    End Enum


    ''' <summary>
    ''' Public field with no initializer, so it holds 0, which is Line, until something assigns it.
    ''' </summary>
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
    ''' The property is named CreateOnDefaultPane but reads and writes _CreateOnDefaultPanel.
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

    ''' <summary>
    ''' The technicals set this to a period, the symbol and the text from getOptionalString, for
    ''' example ".OBL " followed by that text, while Name stays the plain symbol.
    ''' </summary>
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
        ' Me is needed because the parameter Name hides the property; without it the assignment
        ' would only change the parameter.
        Me.Name = Name
        LineColor = FieldColor
        ' Replaces the field initializer of 99, so every instance built through this constructor
        ' starts Thin.
        LineSize = Technical.LineSizes.Thin
    End Sub

    ' Return the Name of the Field if the object is used as string
    Public Overrides Function ToString() As String
        ' Anything that displays the object through ToString shows its Name; if Nothing was passed
        ' as the name, this returns Nothing.
        Return Name
    End Function

#Region "Private Members"

    Private _Name As String
    Private _LineColor As Color
    ''' <summary>
    ''' The initial 99 never survives the only constructor, which sets LineSize to Thin.
    ''' </summary>
    Private _LineSize As Technical.LineSizes = 99
    ''' <summary>
    ''' With these defaults a new series draws as a solid line until a technical changes DisplayType
    ''' or LineStyle.
    ''' </summary>
    Private _DisplayType As LineSerieTypes = LineSerieTypes.Line
    Private _LineStyle As Technical.LineStyles = Technical.LineStyles.Solid
    Private _DisplayName As String
    Private _CreateOnDefaultPanel As Boolean
    Private _CreateOnActivePanel As Boolean
    Private _HiddenOnPointLine As Boolean


#End Region

End Class
