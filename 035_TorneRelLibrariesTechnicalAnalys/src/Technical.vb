' Defines the abstract base that every technical indicator derives from. It holds the input
' recordset, the parameter list, the output line series and the chart display settings. Subclasses
' override Calculate and FindSignalPrice. When no custom field is set, they read their input
' through FieldSource, which looks up a column of Rs from the Source setting, and they write into
' FieldResult. Shared factory methods create a moving-average subclass, configure it and run it at
' once. Helpers find the first and last non-null records and shift a field, using NULL_VALUE as
' the missing-value marker. Assign Db before reading FieldSource, because that setter also loads
' Rs.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Design

''' <summary>
''' Subclasses such as TechnicalSMAV and TechnicalEMAV are created by the factories below and
''' handled only through this type. Calculate can run directly or on the background worker through
''' DoCalculate, and the calculating flag shows whether a background run is in progress.
''' </summary>
Public MustInherit Class Technical
    Implements IDisposable

#Region "CONSTANT"
    ''' <summary>
    ''' These constants come in max, min and step groups per kind of input setting. The period and
    ''' shift bounds of 65500 and -65500 sit just inside the Short range.
    ''' </summary>
    Public Const DEFAULT_MAX_PERIODS As Integer = 65500
    Public Const DEFAULT_MIN_PERIODS As Integer = 1
    Public Const DEFAULT_STEP_PERIODS As Integer = 1
    Public Const DEFAULT_MAX_SHIFTS As Integer = 65500
    Public Const DEFAULT_MIN_SHIFTS As Integer = -65500
    Public Const DEFAULT_STEP_SHIFTS As Integer = 1
    Public Const DEFAULT_MAX_STD As Integer = 100
    Public Const DEFAULT_MIN_STD As Double = 0.01
    Public Const DEFAULT_STEP_STD As Double = 0.01
    Public Const DEFAULT_MAX_MOVEVALUE As Integer = 30000
    Public Const DEFAULT_MIN_MOVEVALUE As Double = 0.05
    Public Const DEFAULT_STEP_MOVEVALUE As Double = 0.05
    Public Const DEFAULT_MAX_TIMEPERIODS As Integer = 120
    Public Const DEFAULT_MIN_TIMEPERIODS As Integer = 1
    Public Const DEFAULT_STEP_TIMEPERIODS As Integer = 1
    Public Const DEFAULT_MAX_R2SIZE As Integer = 99
    Public Const DEFAULT_MIN_R2SIZE As Integer = 0
    Public Const DEFAULT_STEP_R2SIZE As Double = 0.01
    Public Const DEFAULT_MAX_RATESOFCHANGE As Integer = 65500
    Public Const DEFAULT_MIN_RATESOFCHANGE As Integer = 1
    Public Const DEFAULT_STEP_RATESOFCHANGE As Integer = 1
    Public Const DEFAULT_MAX_SHORTCYCLE As Integer = 999
    Public Const DEFAULT_MIN_SHORTCYCLE As Integer = 1
    Public Const DEFAULT_STEP_SHORTCYCLE As Integer = 1
    Public Const DEFAULT_MAX_LONGCYCLE As Integer = 999
    Public Const DEFAULT_MIN_LONGCYCLE As Integer = 1
    Public Const DEFAULT_STEP_LONGCYCLE As Integer = 1
    Public Const DEFAULT_MAX_SIGNAL As Integer = 999
    Public Const DEFAULT_MIN_SIGNAL As Integer = 1
    Public Const DEFAULT_STEP_SIGNAL As Integer = 1
    Public Const DEFAULT_MAX_LEVEL As Integer = 9999
    Public Const DEFAULT_MIN_LEVEL As Integer = -9999
    Public Const DEFAULT_STEP_LEVEL As Integer = 1
    Public Const DEFAULT_MAX_VALUE As Integer = 999999
    Public Const DEFAULT_MIN_VALUE As Integer = -999999
    Public Const DEFAULT_STEP_VALUE As Integer = 1
    ''' <summary>
    ''' This is the sentinel for a missing value. GetStartRecord, GetEndRecord and ReplaceShift test
    ''' against it with exact equality, so a gap must hold exactly -900,000,000 to be treated as
    ''' empty.
    ''' </summary>
    Public Shared NULL_VALUE As Double = -9.0E+08
#End Region


#Region "DECLARE ENUM"
    ''' <summary>
    ''' The alias members below reuse the numeric values of the first block; for example MAType_EMA,
    ''' ExponentialMA and Exponential are all 2. Converting such a value to text may give any one of
    ''' its alias names. Members 100 to 110 have no counterpart in the first block.
    ''' </summary>
    Public Enum MATypes
        None
        Simple
        Exponential
        TimeSeries
        Variable
        Triangular
        Weighted
        VIDYA
        Modified
        SimpleSmooth
        Smooth
        ' Names that 056 (TorneRel.Windows.Forms.StockChart) uses
        SimpleMA = Simple
        ArithmeticMA = Simple
        SimpleMovingAverage = Simple
        MAType_SMA = Simple
        MAType_Prc_SMA = Simple
        ExponentialMA = Exponential
        ExponentialMovingAverage = Exponential
        MAType_EMA = Exponential
        WeightedMA = Weighted
        WeightedMovingAverage = Weighted
        LinearMA = Weighted
        MAType_LWMA = Weighted
        TimeSeriesMovingAverage = TimeSeries
        MAType_LSMA = TimeSeries
        TriangularMovingAverage = Triangular
        VelocityMovingAverage = Variable
        MAType_VAMA = Variable
        KAMA = VIDYA
        MAType_ADAP = VIDYA
        ModifiedMA = Modified
        WildersMovingAverage = Smooth
        MAType_SMMA = Smooth
        WillSmooth = Smooth
        GeometricMA = 100
        HarmonicMA = 101
        LogarithmicMA = 102
        QuadraticMA = 103
        MAType_T3 = 104
        EnvelopeHigherThousands = 105
        EnvelopeHigherTenthousands = 106
        EnvelopeHigherOneHundredthousands = 107
        EnvelopeLowerThousands = 108
        EnvelopeLowerTenthousands = 109
        EnvelopeLowerOneHundredthousands = 110
    End Enum

    ''' <summary>
    ''' Numbering runs None=0 through Settle=9, skips 10, then BuyVol=11, SellVol=12, Symbol=99 and
    ''' Custom=100. GetFieldSource maps only the price, volume, value, open-interest, settle, BuyVol
    ''' and SellVol members to recordset columns. Average, Symbol, Custom and None resolve to no
    ''' field.
    ''' </summary>
    Public Enum SourceTypes
        None
        High
        Low
        Open
        Close
        Volume
        Average
        Value
        OpenInt
        Settle
        BuyVol = 11
        SellVol
        Symbol = 99
        ' Names that 056 (TorneRel.Windows.Forms.StockChart) uses
        avg = Average
        OpenInterest = OpenInt
        Comparison = Symbol
        SP = Symbol
        Custom = 100
        UserDefined = Custom
    End Enum

    ''' <summary>
    ''' Values run from None=0 to Thickest4=8. The three aliases all equal Thin, which is 1.
    ''' </summary>
    Public Enum LineSizes
        None
        Thin
        Medium
        Thick
        VeryThick
        Thickest1
        Thickest2
        Thickest3
        Thickest4
        ' Names that 056 (TorneRel.Windows.Forms.StockChart) uses
        _1 = Thin
        SIZE_1 = Thin
        Normal = Thin
    End Enum

    Public Enum LineStyles
        Solid
        Dot
        DashDot
    End Enum

    Public Enum GroupTypes
        None
        Band
        General
        Index
        Linear
        MovingAverage
        Oscillator
        Simulate
        Miscellaneous
        Data
        Custom
        Candle
        eFin
        ' Names that 056 (TorneRel.Windows.Forms.StockChart) uses
        Simulation = Simulate
        FundamentalAnalysis = eFin
    End Enum

    Public Enum SymbolTypes
        SymbolUnknown
        SymbolSET           'หุ้นทั่วไป
        SymbolTFEX          'อนุพันธ์
        SymbolForeignIndex  'ดัชนีสำคัญในประเทศ
        SymbolForeignExchange 'อัตราแลกเปลี่ยนต่างประเทศ
        SymbolCommodities   'สินค้าโภคภัณฑ์
        SymbolSector        'Sector
        SymbolIndustry      'กลุ่มอุตสาหหกรรม
        SymbolSETV          'View หุ้น ก.ล.ต.
        SymbolSETIndex      'ดัชนี ก.ล.ต.
        SymbolSET50Index    'ดัชนี ก.ล.ต. 50
        SymbolSET100Index   'ดัชนี ก.ล.ต. 100
        SymbolMAIIndex      'ดัชนี ก.ล.ต. mai
        SymbolTFEXV         'View อนุพันธ์
        SymbolTFEXContinue  'สัญญา Continue อนุพันธ์
        SymbolAFET          'หุ้นเลิกซื้อขาย
        SymbolAFETContinue  'หุ้นเลิกซื้อขาย (Continue)
        SymbolTFEXInterest
        SymbolTFEXInterestContinue
        SymbolSETHDIndex
        SymbolFormula
    End Enum

    ''' <summary>
    ''' PartialRecords is the only mode that lets GetStartRecord reuse a previously cached start
    ''' index. Every alias here equals AllRecords except CALCULATE_CURRENT_DATA, which equals
    ''' PartialRecords.
    ''' </summary>
    Public Enum CalculationModes
        AllRecords
        PartialRecords
        ' Names that 056 (TorneRel.Windows.Forms.StockChart) uses
        CALCULATE_ALL = AllRecords
        fullCalculate = AllRecords
        Normal = AllRecords
        ModeBoth = AllRecords
        CALCULATE_CURRENT_DATA = PartialRecords
    End Enum

    ''' <summary>
    ''' None is 0, PresentMode is 1 and FutureMode is 2. Each alias equals one of the two non-None
    ''' modes.
    ''' </summary>
    Public Enum SignalPriceModes
        None
        PresentMode
        FutureMode
        ' Names that 056 (TorneRel.Windows.Forms.StockChart) uses
        Preview = PresentMode
        Forecast = FutureMode
        CAL_ALL_DAYS_NO_RESULT = PresentMode
        CAL_ONLY_LAST_DAY = FutureMode
    End Enum

    Public Enum LabelTypes
        RoundRect
        Ellipse
        UpArrow
        DownArrow
        Bullish
        Bearish
    End Enum

    Public Enum EnumTypeSimulate
        BuySell
        Candle
        Area
    End Enum
#End Region
#Region "DECLARE varible"
    Protected _IndicatorName As String
    Protected _IndicatorGroup As GroupTypes
    Protected _IndicatorSymbol As String
    Private _Description As String
    Private _Name As String
    Public ESP_Value As String
    Public ChartPeriod As String = ""
    Protected _MAType As MATypes
    Protected _MAType2 As MATypes
    Protected _Source As SourceTypes
    Protected _SourceName As String
    Protected _Source2 As SourceTypes
    Protected _SourceName2 As String
    ''' <summary>
    ''' The position in this list matters. GetMovingTechnical and GetMovingRecord write the period
    ''' into index 0 and the second setting into index 1, so a moving-average subclass must fill at
    ''' least two entries in that order.
    ''' </summary>
    Protected _Parameters As New List(Of Parameter)
    Protected _LineSeries As New List(Of LineSerie)
    Protected _TopLine As Short
    Protected _ColorTopLine As Color = Color.Cyan
    Protected _ShowTopLine As Boolean
    Protected _BottomLine As Short
    Protected _ColorBottomLine As Color = Color.Purple
    Protected _ShowBottomLine As Boolean
    ''' <summary>
    ''' The initial value -99 matches no LineSizes member. Until a value is assigned, LineSize
    ''' reports this raw number.
    ''' </summary>
    Protected _LineSize As LineSizes = -99
    Protected _LineStyle As LineStyles
    Protected _Panel As Integer
    Protected _CreateOnDefaultPanel As Boolean
    Protected _CreateOnActivePanel As Boolean
    Protected _Simulation As Boolean
    Private _SupportSimulation As Boolean
    Private _BuyFieldIndex As Integer
    Private _SellFieldIndex As Integer
    Private _SupportSignalPrice As Boolean
    Private _EnabledSignalPrice As Boolean
    Private _DisplaySignalPrice As Boolean
    Private _LastSignalPrice As Decimal
    Private _LastSignalColor As Color
    Private _LastSignalKey As String
    Private _SignalPriceMode As SignalPriceModes
    Private _Disabled As Boolean
    Private _Alert As Boolean
    Private _labelName As String
    Private _labelType As LabelTypes
    Private _SupportAlert As Boolean
    Private _SupportBestCase As Boolean

    Public firstStep As Boolean = False
    Public UseFixScale As Boolean = True
    Public SupportRealtimePortalCalculation As Boolean = False
    Public EnabledRealtimePortalCalculation As Boolean = False
    Public isSTO As Boolean = False
    Public SupportDisplayUpDownColor As Boolean = False
    Public SupportOverlays As Boolean = True
    Public isOverlaysOnly As Boolean = False
    Public EnabledDisplayUpDownColor As Boolean = False
    Public DisplayUpDownType As String = "DISPLAY_COLOR_BY_VALUE"   ' Value "DISPLAY_COLOR_BY_DELTA"
    Public SerieNameToDisplayUpDown As String
    Public SymbolOverlay As String
    Public MaxFixed As Double
    Public MinFixed As Double
    Public MajorUnit As Double
    Public MinorUnit As Double
    Public booFixScale As Boolean = False
    Public usingOHLC As Boolean = False
    Public usingVolVal As Boolean = False
    Public exceptUsing As Boolean = True
    Public calculating As Boolean = False
    Public PropertyChanged As Boolean = False
    Public Refreshing As Boolean = False
    Public usingUnderlyingSymbol As Boolean = False
    Public usingAccumOpentInt As Boolean = False
    Public usingBuySell As Boolean = False
    ''' <summary>
    ''' This worker runs Calculate off the calling thread when DoCalculate is used. The constructor
    ''' enables progress reporting and cancellation on it.
    ''' </summary>
    Private WithEvents bgCalculate As New System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Sets a fixed axis range for bounded oscillators based on the current Symbol. For example,
    ''' "RSI" gets a range of -10 to 120 in steps of 10, and "WILLR" gets -110 to 10. For any other
    ''' symbol, booFixScale and the four range fields keep whatever values they already had. The
    ''' Symbol setter calls this each time it is assigned.
    ''' </summary>
    Public Sub FixIndicatorScale()
        If Symbol = "RSI" OrElse Symbol = "STO" OrElse Symbol = "MOF" OrElse Symbol = "FSTO" OrElse Symbol = "SSTO" OrElse Symbol = "MSTO" Then
            booFixScale = True
            MaxFixed = 120
            MinFixed = -10
            MajorUnit = 10
            MinorUnit = 0
        ElseIf Symbol = "WILLR" Then
            booFixScale = True
            MaxFixed = 10
            MinFixed = -110
            MajorUnit = 10
            MinorUnit = 0
        ElseIf Symbol = "GSCORE" OrElse Symbol = "FSCORE" Then
            booFixScale = True
            MaxFixed = 11
            MinFixed = -1
            MajorUnit = 1
            MinorUnit = 0
        End If
    End Sub
    Public strBIName As String = ""
    Public strBIFormular As String = ""
    ''' <summary>
    ''' The Db setter always replaces _Rs with the database's recordset, so an Rs assigned earlier
    ''' is lost when Db is set afterwards.
    ''' </summary>
    Private _Db As Database
    Private _Rs As Recordset
    ''' <summary>
    ''' This holds extra recordsets keyed by string for overlay symbols. The designer hides it
    ''' through the Browsable attribute.
    ''' </summary>
    <Browsable(False)> _
    Public RsOverlay As New Dictionary(Of String, Recordset)

    Private _Result As Recordset


    Private _FieldSource As Field
    Private _FieldSource2 As Field

    Private _CustomFieldSource As Field
    Private _CustomFieldSource2 As Field
    Private _FieldResult As Field
    Private _SymbolSourceIndex As Integer
    Private _BoardLot As Short
    Private _DisplayAsBoardLot As Boolean
    ''' <summary>
    ''' The base Calculate resets this flag to False at the start of each run.
    ''' </summary>
    Private _IsNotNullResult As Boolean = False
    Private _TickVisibled As Boolean
    Private _Recordcount As Integer

    Public Shadows IsBuySignalPoint As Boolean = False
    Public Shadows IsSellSignalPoint As Boolean = False

    Public DecimalPlaces As Integer = 4
    Public DisplayParamInfo As Boolean = False
    Public NextBuySellFlag As String = "B"
    ''' <summary>
    ''' RemoveFirst applies to every field registered here, so each working field a subclass adds is
    ''' trimmed along with the others.
    ''' </summary>
    Public CalculateFields As New Dictionary(Of String, Field)
    Public CalculateTechnicals As New Dictionary(Of String, Technical)
    ''' <summary>
    ''' This is AllRecords by default. GetMovingTechnical copies its caller's mode here before
    ''' calculating, while GetMovingRecord leaves the default in place.
    ''' </summary>
    Public CalculateMode As CalculationModes = CalculationModes.AllRecords
    ''' <summary>
    ''' GetStartRecord caches its result here under the key "StartRecord". In PartialRecords mode, a
    ''' cached entry is returned without rescanning the source.
    ''' </summary>
    Public CalculateValues As New Dictionary(Of String, Double)
    Public CalculateBoolean As New Dictionary(Of String, Boolean)
    Public UsingPRSTFEX As Boolean = False
    Public UsingPSIMS As Boolean = False
    Public UsingReference As Boolean = False
    Public UsingNews As Boolean = False
    Public UsingIR As Boolean = False
    Public UsingRIGHTS As Boolean = False
    Public UsingCostAVGFundFlow As Boolean = False
    Public UsingFUNDAMENTAL As Boolean = False
    Public UsingCostAVGFundFlowTFEX As Boolean = False
    Public UsingFundDataIndi As Boolean = False
    Public RequiredPremium As Boolean = False
    Public isSignal As Boolean = False
    Public SymbolType As SymbolTypes
    Public DisplayAsNullValue As Boolean = False
    Public HasChanged As Boolean = False


#End Region

#Region "PROPERTIES"

    Public Property SignalPriceMode() As SignalPriceModes
        Get
            Return _SignalPriceMode
        End Get
        Set(ByVal value As SignalPriceModes)
            _SignalPriceMode = value
        End Set
    End Property


    Public Property LabelType() As LabelTypes
        Get
            Return _labelType
        End Get
        Set(ByVal value As LabelTypes)
            _labelType = value
        End Set
    End Property

    Public Property Alert() As Boolean
        Get
            Return _Alert
        End Get
        Set(ByVal value As Boolean)
            _Alert = value
        End Set
    End Property

    Public Property SupportAlert() As Boolean
        Get
            Return _SupportAlert
        End Get
        Set(ByVal value As Boolean)
            _SupportAlert = value
        End Set
    End Property

    ''' <summary>
    ''' The value is stored as a Boolean and exposed as an Integer. Any nonzero assignment becomes
    ''' True, which VB converts back to -1, so assigning 5 reads back as -1 and assigning 0 reads
    ''' back as 0.
    ''' </summary>
    Public Property SupportBestCase() As Integer
        Get
            Return CType(_SupportBestCase, Integer)
        End Get
        Set(ByVal value As Integer)
            _SupportBestCase = CType(value, Boolean)
        End Set
    End Property

    Public Property Disabled() As Boolean
        Get
            Return _Disabled
        End Get
        Set(ByVal value As Boolean)
            _Disabled = value
        End Set
    End Property

    Public Property EnabledSignalPrice() As Boolean
        Get
            Return _EnabledSignalPrice
        End Get
        Set(ByVal value As Boolean)
            _EnabledSignalPrice = value
        End Set
    End Property

    Public Property SupportSignalPrice() As Boolean
        Get
            Return _SupportSignalPrice
        End Get
        Set(ByVal value As Boolean)
            _SupportSignalPrice = value
        End Set
    End Property


    Public Property DisplaySignalPrice() As Boolean
        Get
            Return _DisplaySignalPrice
        End Get
        Set(ByVal value As Boolean)
            _DisplaySignalPrice = value
        End Set
    End Property

    Public Property LastSignalKey() As String
        Get
            Return _LastSignalKey
        End Get
        Set(ByVal value As String)
            _LastSignalKey = value
        End Set
    End Property

    Public Property LastSignalColor() As Color
        Get
            Return _LastSignalColor
        End Get
        Set(ByVal value As Color)
            _LastSignalColor = value
        End Set
    End Property

    Public Property LastSignalPrice() As Decimal
        Get
            Return _LastSignalPrice
        End Get
        Set(ByVal value As Decimal)
            _LastSignalPrice = value
        End Set
    End Property

    ''' <summary>
    ''' This shares its backing field with Symbol. Assigning through this property does not call
    ''' FixIndicatorScale, so the fixed axis range is not refreshed.
    ''' </summary>
    Public Property IndicatorSymbol() As String
        Get
            Return _IndicatorSymbol
        End Get
        Set(ByVal value As String)
            _IndicatorSymbol = value
        End Set
    End Property


    Public Property BuyFieldIndex() As Integer
        Get
            Return _BuyFieldIndex
        End Get
        Set(ByVal value As Integer)
            _BuyFieldIndex = value
        End Set
    End Property

    Public Property SellFieldIndex() As Integer
        Get
            Return _SellFieldIndex
        End Get
        Set(ByVal value As Integer)
            _SellFieldIndex = value
        End Set
    End Property

    Public Property SupportSimulation() As Boolean
        Get
            Return _SupportSimulation
        End Get
        Set(ByVal value As Boolean)
            _SupportSimulation = value
        End Set
    End Property


    Public Property Simulation() As Boolean
        Get
            Return _Simulation
        End Get
        Set(ByVal value As Boolean)
            _Simulation = value
        End Set
    End Property

    Public Property Recordcount() As Integer
        Get
            Return _Recordcount
        End Get
        Set(ByVal value As Integer)
            _Recordcount = value
        End Set
    End Property

    Public Property TickVisibled() As Boolean
        Get
            Return _TickVisibled
        End Get
        Set(ByVal value As Boolean)
            _TickVisibled = value
        End Set
    End Property

    Public Property IsNotNullResult() As Boolean
        Get
            Return _IsNotNullResult
        End Get
        Set(ByVal value As Boolean)
            _IsNotNullResult = value
        End Set
    End Property


    Public Property SymbolSourceIndex() As Integer
        Get
            Return _SymbolSourceIndex
        End Get
        Set(ByVal value As Integer)
            _SymbolSourceIndex = value
        End Set
    End Property

    Public ReadOnly Property LineSeries() As List(Of LineSerie)
        Get
            Return _LineSeries
        End Get
    End Property

    Public ReadOnly Property Parameters() As List(Of Parameter)
        Get
            Return _Parameters
        End Get
    End Property

    <Description("The name of indicator."), Category("Details"), Browsable(False)> _
    Public Property NameString() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property


    <Description("The name of indicator."), Category("Details"), Browsable(False)> _
    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal Value As String)
            _Description = Value
        End Set
    End Property


    <[ReadOnly](True), [Category]("Details"), Description("The name of indicator.")> _
     Public Property Name() As String
        Get
            Return _IndicatorName
        End Get
        Set(ByVal value As String)
            _IndicatorName = value
        End Set
    End Property


    <Description("The group of indicator."), [ReadOnly](True), Category("Details")> _
    Public Property Group() As GroupTypes
        Get
            Return _IndicatorGroup
        End Get
        Set(ByVal Value As GroupTypes)
            _IndicatorGroup = Value
        End Set
    End Property

    ''' <summary>
    ''' Each assignment immediately recomputes the fixed scale through FixIndicatorScale.
    ''' </summary>
    <Description("The symbol that use reference."), [ReadOnly](True), Category("Details")> _
     Public Property Symbol() As String
        Get
            Return _IndicatorSymbol
        End Get
        Set(ByVal Value As String)
            _IndicatorSymbol = Value
            FixIndicatorScale()
        End Set
    End Property

    <Description("Line Size"), Category("Panel")> _
    Public Property LineSize() As LineSizes
        Get
            Return _LineSize
        End Get
        Set(ByVal Value As LineSizes)
            _LineSize = Value
        End Set
    End Property

    <Description("Line Style"), Category("Panel")> _
    Public Property LineStyle() As LineStyles
        Get
            Return _LineStyle
        End Get
        Set(ByVal Value As LineStyles)
            _LineStyle = Value
        End Set
    End Property

    ''' <summary>
    ''' The property is a Double but the backing field is a Short. An assignment is rounded to a
    ''' whole number (70.6 is stored as 71) and fails for values outside the Short range.
    ''' </summary>
    <Category("Top Line"), Description("TopLine"), DisplayName("Value")> _
    Public Property TopLine() As Double
        Get
            Return _TopLine
        End Get
        Set(ByVal Value As Double)
            _TopLine = Value
        End Set
    End Property

    <Category("Top Line"), Description("ShowTopLine"), DisplayName("Display")> _
    Public Property ShowTopLine() As Boolean
        Get
            Return _ShowTopLine
        End Get
        Set(ByVal Value As Boolean)
            _ShowTopLine = Value
        End Set
    End Property

    <Category("Top Line"), Description("TopLineColor"), DisplayName("Color")> _
    Public Property ColorTopLine() As Color
        Get
            Return _ColorTopLine
        End Get
        Set(ByVal Value As Color)
            _ColorTopLine = Value
        End Set
    End Property

    ''' <summary>
    ''' Like TopLine, this is stored as a Short. The fractional part is rounded away and values
    ''' beyond the Short range cannot be stored.
    ''' </summary>
    <Category("Bottom Line"), Description("BottomLine"), DisplayName("Value")> _
    Public Property BottomLine() As Double
        Get
            Return _BottomLine
        End Get
        Set(ByVal Value As Double)
            _BottomLine = Value
        End Set
    End Property

    <Category("Bottom Line"), Description("ShowBottomLine"), DisplayName("Display")> _
    Public Property ShowBottomLine() As Boolean
        Get
            Return _ShowBottomLine
        End Get
        Set(ByVal Value As Boolean)
            _ShowBottomLine = Value
        End Set
    End Property

    <Category("Bottom Line"), Description("BottomLineColor"), DisplayName("Color")> _
    Public Property ColorBottomLine() As Color
        Get
            Return _ColorBottomLine
        End Get
        Set(ByVal Value As Color)
            _ColorBottomLine = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting the database also loads its recordset into Rs in the same step. Every later
    ''' GetFieldSource lookup reads columns from that recordset.
    ''' </summary>
    <Browsable(False)> _
    Public Property Db() As Database
        Get
            Return _Db
        End Get
        Set(ByVal value As Database)
            _Db = value
            _Rs = _Db.GetRecordSet
        End Set
    End Property

    <Browsable(False)> _
    Public Property Rs() As Recordset
        Get
            Return _Rs
        End Get
        Set(ByVal value As Recordset)
            _Rs = value
        End Set
    End Property

    ''' <summary>
    ''' A custom field, when present, always wins, and its usingOHLC and usingVolVal flags are
    ''' copied onto this indicator. Otherwise every read looks the column up again in Rs from the
    ''' current Source, so changing Source or Rs takes effect on the next read. It returns Nothing
    ''' when Rs is not set or Source has no mapped column.
    ''' </summary>
    <Browsable(False)> _
    Public Property FieldSource() As Field
        Get
            If Not _CustomFieldSource Is Nothing Then
                usingOHLC = _CustomFieldSource.usingOHLC
                usingVolVal = _CustomFieldSource.usingVolVal
                Return _CustomFieldSource
            Else
                _FieldSource = GetFieldSource(Source)
                If Not _FieldSource Is Nothing Then
                    usingOHLC = _FieldSource.usingOHLC
                    usingVolVal = _FieldSource.usingVolVal
                End If
                Return _FieldSource
            End If
        End Get
        Set(ByVal Value As Field)
            _FieldSource = Value
        End Set
    End Property

    ''' <summary>
    ''' This resolves the second input the same way, from CustomFieldSource2 or else from Source2.
    ''' Flag copying on this path happens only inside GetFieldSource, and only when a column is
    ''' found.
    ''' </summary>
    <Browsable(False)> _
    Public Property FieldSource2() As Field
        Get
            If Not _CustomFieldSource2 Is Nothing Then
                Return _CustomFieldSource2
            Else
                _FieldSource2 = GetFieldSource(Source2)
                Return _FieldSource2
            End If
        End Get
        Set(ByVal Value As Field)
            _FieldSource2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Assigning a field here makes FieldSource return it regardless of Source. The factories use
    ''' this to feed an arbitrary series into a moving average.
    ''' </summary>
    <Browsable(False)> _
    Public Property CustomFieldSource() As Field
        Get
            Return _CustomFieldSource
        End Get
        Set(ByVal Value As Field)
            _CustomFieldSource = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Property CustomFieldSource2() As Field
        Get
            Return _CustomFieldSource2
        End Get
        Set(ByVal Value As Field)
            _CustomFieldSource2 = Value
        End Set
    End Property

    Public Property FieldResult() As Field
        Get
            Return _FieldResult
        End Get
        Set(ByVal Value As Field)
            _FieldResult = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Property Result() As Recordset
        Get
            Return _Result
        End Get
        Set(ByVal value As Recordset)
            _Result = value
        End Set
    End Property

    Public Property DisplayAsBoardLot() As Boolean
        Get
            Return _DisplayAsBoardLot
        End Get
        Set(ByVal Value As Boolean)
            _DisplayAsBoardLot = Value
        End Set
    End Property

    Public Property BoardLot() As Short
        Get
            Return _BoardLot
        End Get
        Set(ByVal Value As Short)
            _BoardLot = Value
        End Set
    End Property

    Public Property MAType() As MATypes
        Get
            Return _MAType
        End Get
        Set(ByVal Value As MATypes)
            _MAType = Value
        End Set
    End Property

    Public Property MAType2() As MATypes
        Get
            Return _MAType2
        End Get
        Set(ByVal Value As MATypes)
            _MAType2 = Value
        End Set
    End Property

    Public Property Source() As SourceTypes
        Get
            Return _Source
        End Get
        Set(ByVal Value As SourceTypes)
            _Source = Value
        End Set
    End Property

    Public Property SourceName() As String
        Get
            Return _SourceName
        End Get
        Set(ByVal Value As String)
            _SourceName = Value
        End Set
    End Property

    Public Property SourceName2() As String
        Get
            Return _SourceName2
        End Get
        Set(ByVal Value As String)
            _SourceName2 = Value
        End Set
    End Property

    Public Property Source2() As SourceTypes
        Get
            Return _Source2
        End Get
        Set(ByVal Value As SourceTypes)
            _Source2 = Value
        End Set
    End Property

    Public Property CreateOnDefaultPanel() As Boolean
        Get
            Return _CreateOnDefaultPanel
        End Get
        Set(ByVal Value As Boolean)
            _CreateOnDefaultPanel = Value
        End Set
    End Property

    Public Property CreateOnActivePanel() As Boolean
        Get
            Return _CreateOnActivePanel
        End Get
        Set(ByVal Value As Boolean)
            _CreateOnActivePanel = Value
        End Set
    End Property

    ''' <summary>
    ''' Scans Parameters for the first entry named exactly "Shifts" and returns its value. If no
    ''' such entry exists, the result is 0.
    ''' </summary>
    Public ReadOnly Property Shifts() As Integer
        Get
            Dim varShifts As Integer = 0

            Dim shiftIndex As Integer
            For shiftIndex = 0 To Me.Parameters.Count - 1

                If (Me.Parameters(shiftIndex).Name = "Shifts") Then

                    varShifts = Me.Parameters(shiftIndex).Value
                    Exit For

                End If

            Next shiftIndex

            Return varShifts

        End Get
    End Property

    Public Property LabelName() As String
        Get
            Return _labelName
        End Get
        Set(ByVal value As String)
            _labelName = value
        End Set
    End Property
#End Region

#Region "GET Field Source"
    ''' <summary>
    ''' Maps a source kind to the recordset column of the same name. It returns Nothing when Rs is
    ''' unset or the kind has no column. Because this is called every time FieldSource or
    ''' FieldSource2 is read, it also refreshes the indicator's usingOHLC and usingVolVal flags from
    ''' the found field.
    ''' </summary>
    Protected Function GetFieldSource(ByVal SourceType As SourceTypes) As Field
        Dim tmpField As Field = Nothing

        If Not Me.Rs Is Nothing Then

            Select Case SourceType
                Case SourceTypes.Open
                    tmpField = Me.Rs.GetField("Open")
                Case SourceTypes.High
                    tmpField = Me.Rs.GetField("High")
                Case SourceTypes.Low
                    tmpField = Me.Rs.GetField("Low")
                Case SourceTypes.Close
                    tmpField = Me.Rs.GetField("Close")
                Case SourceTypes.Volume
                    tmpField = Me.Rs.GetField("Volume")
                Case SourceTypes.Value
                    tmpField = Me.Rs.GetField("Value")
                Case SourceTypes.OpenInt
                    tmpField = Me.Rs.GetField("OpenInt")
                Case SourceTypes.Settle
                    tmpField = Me.Rs.GetField("Settle")
                Case SourceTypes.BuyVol
                    tmpField = Me.Rs.GetField("BuyVol")
                Case SourceTypes.SellVol
                    tmpField = Me.Rs.GetField("SellVol")
                Case Else
                    'ไม่ทำอะไร
            End Select

        End If

        ' Flags change only when a field was found, so a failed lookup leaves the previous flags
        ' in place.
        If Not tmpField Is Nothing Then
            usingOHLC = tmpField.usingOHLC
            usingVolVal = tmpField.usingVolVal
        End If

        Return tmpField
    End Function

#End Region

#Region "Get Price Step"
    ''' <summary>
    ''' Returns the price tick size for a given price level. Prices below 1 get 0.01, below 5 get
    ''' 0.02, below 10 get 0.05, below 25 get 0.1, below 50 get 0.25 and below 100 get 0.5. For
    ''' example, 7.30 gives 0.05 and 100 or more gives 1.
    ''' </summary>
    Public Function GetPriceStep(ByVal Price As Decimal) As Decimal
        Dim Temp As Decimal
        If Price < 1 Then
            Temp = 0.01
        ElseIf Price < 5 Then
            Temp = 0.02
        ElseIf Price < 10 Then
            Temp = 0.05
        ElseIf Price < 25 Then
            Temp = 0.1
        ElseIf Price < 50 Then
            Temp = 0.25
        ElseIf Price < 100 Then
            Temp = 0.5
        ElseIf Price >= 100 Then
            Temp = 1
        ElseIf Price > 1000 Then
            Temp = 2
        Else
            Temp = 5
        End If
        Return Temp
    End Function
#End Region

#Region "CALCULATE"
    ''' <summary>
    ''' The base version only clears IsNotNullResult. Subclasses override it to fill FieldResult and
    ''' Result, and both factories and the background worker call it.
    ''' </summary>
    Public Overridable Sub Calculate()
        _IsNotNullResult = False
    End Sub
    ''' <summary>
    ''' The base version only resets LastSignalPrice to zero. Indicators that support signal prices
    ''' override it.
    ''' </summary>
    Public Overridable Sub FindSignalPrice(ByVal Price As Decimal, ByVal FindBuySell As String)
        _LastSignalPrice = Decimal.Zero
    End Sub
#End Region

#Region "TOSTRING"
    ''' <summary>
    ''' Builds a label of the form Name(source1,source2,p1,p2,...) and caches it in NameString. For
    ''' example, Name "SMA" with a source field named "Close" and parameters 10 and 0 gives
    ''' "SMA(Close,10,0)". When there are no parameters, only Name is returned and the source fields
    ''' are left out. Reading FieldSource here also refreshes usingOHLC and usingVolVal as a side
    ''' effect.
    ''' </summary>
    Public Overrides Function [ToString]() As String
        Dim SB As New System.Text.StringBuilder
        SB.Append(Name)
        If Parameters.Count > 0 Then
            SB.Append("(")

            If Not FieldSource Is Nothing Then
                SB.Append(FieldSource.Fieldname).Append(",")
            End If

            If Not FieldSource2 Is Nothing Then
                SB.Append(FieldSource2.Fieldname).Append(",")
            End If

            Dim i As Short
            For i = 1 To Parameters.Count
                SB.Append(Parameters(CInt(i - 1)).Value)
                If i <> Parameters.Count Then SB.Append(",")
            Next
            SB.Append(")")
        End If
        NameString = SB.ToString
        Return NameString
    End Function

    ''' <summary>
    ''' Returns the index of the first value that is not NULL_VALUE. In PartialRecords mode a cached
    ''' "StartRecord" is reused instead of scanning. Otherwise the source is scanned and the result
    ''' is written into CalculateValues for later partial runs. If every value is null or the field
    ''' is empty, the result is 0.
    ''' </summary>
    Protected Function GetStartRecord(ByVal FieldSource As Field) As Integer
        Dim StartRecord As Integer = 0
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso _
           Me.CalculateValues.ContainsKey("StartRecord") Then
            StartRecord = Me.CalculateValues("StartRecord")
        Else
            Dim i As Integer
            For i = 0 To FieldSource.Items.Count - 1
                If FieldSource.GetValue(i) <> NULL_VALUE Then
                    StartRecord = i
                    Exit For
                End If
            Next
            If Me.CalculateValues.ContainsKey("StartRecord") Then
                Me.CalculateValues("StartRecord") = StartRecord
            Else
                Me.CalculateValues.Add("StartRecord", StartRecord)
            End If
        End If
        Return StartRecord
    End Function

    ''' <summary>
    ''' Scans backward from GetRecordCount - 1 for the last non-null value. If none is found, the
    ''' Integer default of 0 is returned, which is the same result as when only record 0 holds data.
    ''' </summary>
    Protected Function GetEndRecord(ByVal FieldSource As Field) As Integer
        Dim EndRecord As Integer
        Dim i As Integer
        For i = FieldSource.GetRecordCount - 1 To 0 Step -1
            If FieldSource.GetValue(i) <> NULL_VALUE Then
                EndRecord = i
                Exit For
            End If
        Next
        Return EndRecord
    End Function

#End Region

#Region "Remove First"
    ''' <summary>
    ''' Removes the first record from every working field in CalculateFields, keeping them aligned
    ''' with each other.
    ''' </summary>
    Public Sub RemoveFirst()
        For Each fieldCalTemp As Field In Me.CalculateFields.Values
            fieldCalTemp.RemoveFirst()
        Next

    End Sub

#End Region

#Region "FUNCTION"
    ''' <summary>
    ''' Each channel is drawn from 1 to 254, because the upper bound of Random.Next is exclusive.
    ''' RGB packs red into the low byte, which is the layout FromOle reads, so the channels keep
    ''' their meaning.
    ''' </summary>
    Public Shared Function GetRandomColor() As Color
        ' Create random number generator object
        Dim Rnd As New Random
        ' Create three random number generator values
        Dim red As Integer = Rnd.Next(1, 255)
        Dim green As Integer = Rnd.Next(1, 255)
        Dim blue As Integer = Rnd.Next(1, 255)
        ' Return Color created from random RGB values
        GetRandomColor = ColorTranslator.FromOle(RGB(red, green, blue))
    End Function


    ''' <summary>
    ''' Moves a field's values later when Shifts is positive and earlier when it is negative,
    ''' filling the vacated slots with NULL_VALUE. As a side effect, the positive case calls
    ''' GetStartRecord, which may refresh the cached "StartRecord".
    ''' </summary>
    Protected Sub ReplaceShift(ByRef fieldData As Field, ByVal Shifts As Integer)
        Dim Value As Double = 0
        Dim Count As Integer = fieldData.GetRecordCount
        If Shifts > 0 Then
            ' The loop runs from the top down so each source value is read before it is
            ' overwritten. It starts Shifts slots past the last record. For example, with Count=5
            ' and Shifts=2, indexes 6 down to 2 receive old values 4 down to 0, and indexes 1 and
            ' 0 become NULL_VALUE.
            For i As Integer = Count + Shifts - 1 To GetStartRecord(fieldData) Step -1
                If i - Shifts >= 0 Then
                    Value = fieldData.GetValue(i - Shifts)
                Else
                    Value = Technical.NULL_VALUE
                End If
                fieldData.SetValue(i, Value)
            Next
        ElseIf Shifts < 0 Then
            ' This loop runs upward, so each value is read before the loop reaches its slot. For
            ' example, with Count=5 and Shifts=-2, indexes 0 to 2 take old values 2 to 4, and
            ' indexes 3 and 4 become NULL_VALUE because index i+2 falls past the end.
            For i As Integer = 0 To Count - 1
                If i - Shifts < Count Then
                    Value = fieldData.GetValue(i + (-1 * Shifts))
                Else
                    Value = Technical.NULL_VALUE
                End If
                fieldData.SetValue(i, Value)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Creates the moving-average subclass chosen by MAType, configures it from the arguments and
    ''' runs Calculate synchronously before returning it. An MAType with no matching case returns
    ''' Nothing and calculates nothing. Assigning Db also loads Rs, but CustomFieldSource then makes
    ''' Source the actual input.
    ''' </summary>
    Public Shared Function GetMovingTechnical(ByVal MAType As MovingAverageType, ByVal Db As Database, ByVal Source As Field, ByVal Periods As Double, ByVal R2Size As Double, ByVal FieldResult As Field, Optional ByVal LastSignalPrice As Decimal = 0, Optional ByVal CalculateMode As CalculationModes = CalculationModes.AllRecords, Optional ByVal SupportRealtimePortalCalculation As Boolean = False, Optional ByVal EnabledRealtimePortalCalculation As Boolean = False, Optional ByVal shifts As Integer = 0) As Technical
        Dim objMA As Technical = Nothing
        Select Case MAType
            Case MovingAverageType.Simple
                objMA = New TechnicalSMAV
            Case MovingAverageType.Exponential
                objMA = New TechnicalEMAV
            Case MovingAverageType.TimeSeries
                objMA = New TechnicalTSMAV
            Case MovingAverageType.Triangular
                objMA = New TechnicalTAMAV
            Case MovingAverageType.Variable
                objMA = New TechnicalVMAV
            Case MovingAverageType.Weighted
                objMA = New TechnicalWMAV
            Case MovingAverageType.VIDYA
                objMA = New TechnicalVIDYA
            Case MovingAverageType.Modified
                objMA = New TechnicalMMAV
            Case MovingAverageType.SimpleSmooth
                objMA = New TechnicalSMAVSMOOTH
            Case MovingAverageType.Smooth
                objMA = New TechnicalSMOOTH
        End Select

        If objMA IsNot Nothing Then

            With objMA
                .Db = Db
                .CustomFieldSource = Source
                ' A Periods of 0 or less keeps the subclass's default period.
                If Periods > 0 Then .Parameters(0).Value = Periods
                ' Parameter index 1 has two meanings. For VIDYA it receives R2Size, but only when
                ' that is positive. For every other type it always receives shifts, including the
                ' default of 0.
                If R2Size > 0 AndAlso MAType = MovingAverageType.VIDYA Then
                    .Parameters(1).Value = R2Size
                ElseIf Not (MAType = MovingAverageType.VIDYA) Then
                    .Parameters(1).Value = shifts
                End If
                .LastSignalPrice = LastSignalPrice
                .FieldResult = FieldResult
                .CalculateMode = CalculateMode
                If SupportRealtimePortalCalculation Then
                    .EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
                End If
                ' The factory always clears exceptUsing, while a directly constructed indicator
                ' starts with it set to True.
                .exceptUsing = False
                .Calculate()
            End With

        End If
        Return objMA
    End Function

    ''' <summary>
    ''' Builds and runs a moving average much as GetMovingTechnical does and returns only its Result
    ''' recordset. Parameter index 1 is written only for VIDYA with a positive R2Size; otherwise the
    ''' subclass default stays. The calculation mode stays at AllRecords.
    ''' </summary>
    Public Shared Function GetMovingRecord(ByVal MAType As MovingAverageType, ByVal Db As Database, ByVal Source As Field, ByVal Periods As Double, ByVal R2Size As Double, ByVal FieldResult As Field, Optional ByVal LastSignalPrice As Decimal = 0) As Recordset
        Dim objRecord As Recordset = Nothing
        Dim objMA As Technical = Nothing
        Select Case MAType
            Case MovingAverageType.Simple
                objMA = New TechnicalSMAV
            Case MovingAverageType.Exponential
                objMA = New TechnicalEMAV
            Case MovingAverageType.TimeSeries
                objMA = New TechnicalTSMAV
            Case MovingAverageType.Triangular
                objMA = New TechnicalTAMAV
            Case MovingAverageType.Variable
                objMA = New TechnicalVMAV
            Case MovingAverageType.Weighted
                objMA = New TechnicalWMAV
            Case MovingAverageType.VIDYA
                objMA = New TechnicalVIDYA
            Case MovingAverageType.Modified
                objMA = New TechnicalMMAV
            Case MovingAverageType.SimpleSmooth
                objMA = New TechnicalSMAVSMOOTH
            Case MovingAverageType.Smooth
                objMA = New TechnicalSMOOTH
        End Select

        If objMA IsNot Nothing Then

            With objMA
                .Db = Db
                .CustomFieldSource = Source
                If Periods > 0 Then
                    .Parameters(0).Value = Periods
                End If
                If R2Size > 0 AndAlso MAType = MovingAverageType.VIDYA Then
                    .Parameters(1).Value = R2Size
                End If
                .LastSignalPrice = LastSignalPrice
                .FieldResult = FieldResult
                .Calculate()
            End With

        End If

        ' The result is Nothing when MAType matched no case.
        If objMA IsNot Nothing Then objRecord = objMA.Result

        Return objRecord
    End Function

    ''' <summary>
    ''' Compares the two objects with late binding and returns the larger as a Double. Equal values
    ''' return Value1. For example, MaxVal(3, 7.5) gives 7.5.
    ''' </summary>
    Public Function MaxVal(ByVal Value1 As Object, ByVal Value2 As Object) As Double
        If Value1 > Value2 Then
            Return CType(Value1, Double)
        ElseIf Value2 > Value1 Then
            Return CType(Value2, Double)
        Else
            Return CType(Value1, Double)
        End If
    End Function

#End Region
    ''' <summary>
    ''' Returns "(Optional)" for a disabled indicator and an empty string otherwise, ready to append
    ''' to a display label.
    ''' </summary>
    Public Function getOptionalString() As String
        Dim str As String = ""
        If Disabled Then str = "(Optional)"
        Return str
    End Function

#Region "Dispose"
    ''' <summary>
    ''' Dispose(Boolean) sets this to True, so repeated calls find it already set.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then

        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Runs the disposing path and then tells the garbage collector to skip finalization for this
    ''' object.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region


    ''' <summary>
    ''' Cancellation and progress reporting are turned on here. Nothing in this class reports
    ''' progress or checks for cancellation.
    ''' </summary>
    Public Sub New()
        bgCalculate.WorkerReportsProgress = True
        bgCalculate.WorkerSupportsCancellation = True
    End Sub

    ''' <summary>
    ''' Starts Calculate on the background worker and returns immediately. Calling it again before
    ''' the previous run finishes makes BackgroundWorker throw InvalidOperationException, so check
    ''' calculating first.
    ''' </summary>
    Public Sub DoCalculate()
        bgCalculate.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' This runs on a worker thread. Calculate therefore reads and writes this indicator's fields
    ''' concurrently with any caller that touches them before the run completes.
    ''' </summary>
    Private Sub bgCalculate_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgCalculate.DoWork
        calculating = True
        Calculate()
    End Sub

    ''' <summary>
    ''' BackgroundWorker raises this event even when Calculate throws in DoWork, so calculating is
    ''' cleared after either a normal or a failed run.
    ''' </summary>
    Private Sub bgCalculate_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgCalculate.RunWorkerCompleted
        calculating = False
    End Sub

    ''' <summary>
    ''' Copies this indicator's usingOHLC and usingVolVal flags onto the given field. Those flags
    ''' were last set by a FieldSource or GetFieldSource lookup.
    ''' </summary>
    Friend Sub UpdateFiledInfo(ByRef FieldUpdate As Field)
        FieldUpdate.usingOHLC = Me.usingOHLC
        FieldUpdate.usingVolVal = Me.usingVolVal
    End Sub

End Class
