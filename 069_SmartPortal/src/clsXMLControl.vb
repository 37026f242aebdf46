' Holds plain settings and lookup data: news bar display settings (clsBCS), broadcast servers with
' an IP lookup over a list of them, and chart display settings. clsBCS and clsChartSetting both
' inherit SerializeProvider. clsBCS takes its font and colour defaults when it is constructed and
' exposes them through properties. clsBoardcastList owns a list of clsBoardcast items that
' ContainValue scans by IP. clsChartSetting is all public fields with inline defaults, plus two
' lists of period and price style entries.
Imports TorneRel.Libraries.Serialization
''' <summary>
''' Broker news bar display settings. Defaults come from MainFont and MainColor at construction
''' time.
''' </summary>
Public Class clsBCS
    Inherits SerializeProvider

    ''' <summary>
    ''' Only Integer and String values are stored, so later changes to MainFont or MainColor do not
    ''' reach an instance that already exists.
    ''' </summary>
    Public Sub New()
        Me.m_FontSizeNewsBarBroker = MainFont.FontSizeProperty
        Me.m_FontNameNewsBarBroker = MainFont.FontNameProperty
        ' Colours are kept as HTML strings. A named colour becomes its name, and any other becomes
        ' "#RRGGBB" with alpha dropped, e.g. RGB 30,30,30 gives "#1E1E1E".
        Me.m_BgColorNewsBarBroker = ColorTranslator.ToHtml(MainColor.Bg)
        Me.m_FontColorNewsBarBroker = ColorTranslator.ToHtml(MainColor.FontNews)
        Me.m_FlashColorNewsBarBroker = ColorTranslator.ToHtml(MainColor.Flash)
        ' Width is left at 0.
        Me.m_HeightNewsBarBroker = 170
    End Sub
    Private m_FontSizeNewsBarBroker As Integer
    Private m_FontNameNewsBarBroker As String
    Private m_BgColorNewsBarBroker As String
    Private m_FontColorNewsBarBroker As String
    Private m_FlashColorNewsBarBroker As String
    ''' <summary>
    ''' Width and height are Doubles, unlike the Integer font size.
    ''' </summary>
    Private m_WidthNewsBarBroker As Double
    Private m_HeightNewsBarBroker As Double

    Private bAlwaysUseDefault As Boolean
    Public Property AlwaysUseDefault() As Boolean
        Get
            Return Me.bAlwaysUseDefault
        End Get
        Set(ByVal Value As Boolean)
            Me.bAlwaysUseDefault = Value
        End Set
    End Property
    ''' <summary>
    ''' The width and height setters store every value directly, with no compare-then-assign step.
    ''' </summary>
    Public Property WidthNewsBarBroker() As Double
        Get
            Return Me.m_WidthNewsBarBroker
        End Get
        Set(ByVal Value As Double)
            Me.m_WidthNewsBarBroker = Value
        End Set
    End Property
    Public Property HeightNewsBarBroker() As Double
        Get
            Return Me.m_HeightNewsBarBroker
        End Get
        Set(ByVal Value As Double)
            Me.m_HeightNewsBarBroker = Value
        End Set
    End Property
    ''' <summary>
    ''' This setter assigns directly, so unlike the font colour and background colour setters,
    ''' assigning "" over Nothing does store "".
    ''' </summary>
    Public Property FlashColorNewsBarBroker() As String
        Get
            Return Me.m_FlashColorNewsBarBroker
        End Get
        Set(ByVal Value As String)
            Me.m_FlashColorNewsBarBroker = Value
        End Set
    End Property
    Public Property FontNameNewsBarBroker() As String
        Get
            Return Me.m_FontNameNewsBarBroker
        End Get
        Set(ByVal Value As String)
            ' VB string <> treats Nothing and "" as equal, so assigning "" while the field is
            ' Nothing leaves it Nothing. The same holds for the other string setters below.
            If Me.m_FontNameNewsBarBroker <> Value Then
                Me.m_FontNameNewsBarBroker = Value
            End If
        End Set
    End Property
    Public Property FontSizeNewsBarBroker() As Integer
        Get
            Return Me.m_FontSizeNewsBarBroker
        End Get
        Set(ByVal Value As Integer)
            ' For an Integer the comparison only skips writing a value that is already equal, so
            ' the result matches a plain assignment.
            If Me.m_FontSizeNewsBarBroker <> Value Then
                Me.m_FontSizeNewsBarBroker = Value
            End If
        End Set
    End Property
    Public Property FontColorNewsBarBroker() As String
        Get
            Return Me.m_FontColorNewsBarBroker
        End Get
        Set(ByVal Value As String)
            If Me.m_FontColorNewsBarBroker <> Value Then
                Me.m_FontColorNewsBarBroker = Value
            End If
        End Set
    End Property
    Public Property BgColorNewsBarBroker() As String
        Get
            Return Me.m_BgColorNewsBarBroker
        End Get
        Set(ByVal Value As String)
            If Me.m_BgColorNewsBarBroker <> Value Then
                Me.m_BgColorNewsBarBroker = Value
            End If
        End Set
    End Property
End Class
''' <summary>
''' Name and IP start as "" rather than Nothing.
''' </summary>
Public Class clsBoardcast
    Private _BoardcastName As String = ""

    Public Property BoardcastName() As String
        Get
            Return _BoardcastName
        End Get
        Set(ByVal Value As String)
            _BoardcastName = Value
        End Set
    End Property

    Private _BoardcastIP As String = ""

    Public Property BoardcastIP() As String
        Get
            Return _BoardcastIP
        End Get
        Set(ByVal Value As String)
            _BoardcastIP = Value
        End Set
    End Property

    ''' <summary>
    ''' Returning the name lets list and combo controls display the server directly.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return BoardcastName
    End Function
End Class
Public Class clsBoardcastList
    ''' <summary>
    ''' The list starts empty but the setter accepts any list, including Nothing. ContainValue walks
    ''' this property, so it needs a non-Nothing list.
    ''' </summary>
    Private _Boardcasts As New List(Of clsBoardcast)
    Public Property Boardcasts() As List(Of clsBoardcast)
        Get
            Return _Boardcasts
        End Get
        Set(ByVal Value As List(Of clsBoardcast))
            _Boardcasts = Value
        End Set
    End Property
    ''' <summary>
    ''' Linear scan in list order that returns the first item whose IP matches, so with duplicate
    ''' IPs the earlier entry wins. It returns Nothing when no item matches or the list is empty. VB
    ''' string equality treats Nothing as "", so ContainValue(Nothing) returns the first item that
    ''' still has the default IP "".
    ''' </summary>
    Public Function ContainValue(Ip As String) As clsBoardcast
        For Each boardcastItem As clsBoardcast In Boardcasts
            If boardcastItem.BoardcastIP = Ip Then
                Return boardcastItem
            End If
        Next
        Return Nothing
    End Function

End Class
''' <summary>
''' Chart display settings. Colour fields start as Nothing, while both lists start empty.
''' </summary>
Public Class clsChartSetting
    Inherits SerializeProvider
    ''' <summary>
    ''' These are public fields with no property logic, so any code can read or replace them
    ''' directly. Any field without an initializer starts at its type default.
    ''' </summary>
    Public BgColor As String
    Public FontColor As String
    Public GridColor As String
    Public autoMoveBoxValue As Boolean = True
    Public autoShowMenuPanel As Boolean = True
    Public BGPointLineBoxColor As String
    Public DatePointLineBoxColor As String
    Public OHLCPointLineBoxColor As String
    Public ActivePointLineBoxColor As String
    Public PanelTitleColor As String
    Public XScaleColor As String
    Public YScaleColor As String
    Public BorderPointLineBoxColor As String
    ''' <summary>
    ''' Both grid type values start at 0, while the XGrid and YGrid flags below start True.
    ''' </summary>
    Public XTypeGrid As Integer = 0
    Public YTypeGrid As Integer = 0
    Public UseThreeDStyle As Boolean = False
    Public XGrid As Boolean = True
    Public YGrid As Boolean = True
    Public UseGradiant As Boolean = False
    Public BgGradiantTop As String
    Public BgGradiantBottom As String
    ''' <summary>
    ''' With default values, an instance carries FontSize 10 and FontSizeNew 14 side by side.
    ''' </summary>
    Public FontSize As Integer = 10
    Public FontNameNew As String = "Arial"
    ''' <summary>
    ''' FontSizeNew (14) and FontNameNew go together; FontSize (10) is a separate setting.
    ''' </summary>
    Public FontSizeNew As Integer = 14
    ''' <summary>
    ''' BarWidth has no initializer, so it starts at 0. AlignAsRight likewise starts False.
    ''' </summary>
    Public BarWidth As Integer
    Public UpColor As String
    Public DownColor As String
    Public NoChgColor As String
    Public UpBgOutlineColor As String
    Public DownBgOutlineColor As String
    Public UseCandleOutline As Boolean = False
    Public UpOutlineColor As String
    Public DownOutlineColor As String
    ''' <summary>
    ''' Both lists are created with the instance, so items can be added without a null check.
    ''' Because the fields are public, they can still be replaced with Nothing.
    ''' </summary>
    Public ListOfPeriodConfigs As List(Of clsPeriodConfig) = New List(Of clsPeriodConfig)
    ''' <summary>
    ''' Four automatic-behaviour flags default to True. DisPlayLastTickUpDown is the only one here
    ''' that defaults to False.
    ''' </summary>
    Public doAwayDefaultRecords As Boolean = True
    Public AutoChangePriceStyleByPeriod As Boolean = True
    Public AutoDisplayRealtimeRecord As Boolean = True
    Public AutoToolChangePeriod As Boolean = True
    Public DisPlayLastTickUpDown As Boolean = False
    Public cbAutoSizeCandle As Boolean = True
    Public ListPriceStyles As List(Of clsPriceStyle) = New List(Of clsPriceStyle)
    Public AlignAsRight As Boolean
    Public useAutoSizeCandle As Boolean = True
    Public useAutoSnapOHLC As Boolean = True
    ''' <summary>
    ''' 0 selects whichever DateType member has the value 0.
    ''' </summary>
    Public DateTypeScaleX As TorneRel.Windows.Forms.StockChart.Chart.DateType = 0
    ''' <summary>
    ''' The last-tick colours have no initializer, so they start as Nothing like the other colour
    ''' strings.
    ''' </summary>
    Public ForeLastTickColor As String
    Public BgLastTickColor As String
    ''' <summary>
    ''' All four price-line tool flags start True. calculateFiboLogscale starts False.
    ''' </summary>
    Public showPLTrendline As Boolean = True
    Public showPLHorlizontal As Boolean = True
    Public showPLFibonacciRet As Boolean = True
    Public showPLFibonacciPro As Boolean = True
    Public calculateFiboLogscale As Boolean = False
End Class
