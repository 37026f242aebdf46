''' <summary>
''' Holds one symbol's data: its Name, Title and Secnum, its classification through SymbolType,
''' MarketID, MarketCode, ETFType, sector and industry, and its price fields such as Ceiling, Floor,
''' Last, Chg, PerChg, Prev and IPO. Each member is a plain get/set property over a private field
''' with no checks, so values are stored exactly as assigned. The clsSector and clsSET lookup and
''' GetAllSymbol methods use only the Name property, matching it or encoding it.
''' </summary>
Public Class clsSymbol
  ' ==== Property ===

  '=== Property : Ceiling  ===
  Private _Ceiling As Double
  Public Property Ceiling() As Double
    Get
      Return _Ceiling
    End Get
    Set(ByVal value As Double)
      _Ceiling = value
    End Set
  End Property

  '=== Property : Floor  ===
  Private _Floor As Double
  Public Property Floor() As Double
    Get
      Return _Floor
    End Get
    Set(ByVal value As Double)
      _Floor = value
    End Set
  End Property

  '=== Property : Name  ===
  Private _Name As String
  Public Property Name() As String
    Get
      Return _Name
    End Get
    Set(ByVal value As String)
      _Name = value
    End Set
  End Property

  '=== Property : Secnum  ===
  Private _Secnum As Integer
  ''' <summary>
  ''' An Integer that stays 0 until set.
  ''' </summary>
  Public Property Secnum() As Integer
    Get
      Return _Secnum
    End Get
    Set(ByVal value As Integer)
      _Secnum = value
    End Set
  End Property

  '=== Property : Title  ===
  Private _Title As String
  Public Property Title() As String
    Get
      Return _Title
    End Get
    Set(ByVal value As String)
      _Title = value
    End Set
  End Property


  '=== Property : SymbolType ===
  '***********************************
  ' ประกาศสิ่งที่ Realtime.xml
  ' Type of symbol
  'หุ้นสามัญ1 Stock
  'SET50
  'SET100
  'ETF
  'หลัก ทรัพย์7 
  'หุ้นกู้10 
  'Warrant
  'Cover Warrant11
  'Sector Index3
  'KIT2
  'SE-AI4 (ตลาดเพื่อการลงทุนทางเลือก (ตลาด  mai))
  'TFEX12
  '*********************************
  Private _SymbolType As String
  ''' <summary>
  ''' Stored as free text, so any string is accepted; nothing here checks it against the types
  ''' listed above.
  ''' </summary>
  Public Property SymbolType() As String
    Get
      Return _SymbolType
    End Get
    Set(ByVal value As String)
      _SymbolType = value
    End Set
  End Property

  '=== Property : MarketID  ===
  Private _marketID As String
  Public Property MarketID() As String
    Get
      Return _marketID
    End Get
    Set(ByVal value As String)
      _marketID = value
    End Set
  End Property

  ' Sector Name
  Private _SectorName As String
  Public Property SectorName() As String
    Get
      Return _SectorName
    End Get
    Set(ByVal value As String)
      _SectorName = value
    End Set
  End Property

  ' Industry Name
  Private _IndustryName As String
  Public Property IndustryName() As String
    Get
      Return _IndustryName
    End Get
    Set(ByVal value As String)
      _IndustryName = value
    End Set
  End Property

  ' Industry ID
  Private _IndustryID As Short
  ''' <summary>
  ''' A Short, so it only holds values from -32768 to 32767.
  ''' </summary>
  Public Property IndustryID() As Short
    Get
      Return _IndustryID
    End Get
    Set(ByVal value As Short)
      _IndustryID = value
    End Set
  End Property
  ''' <summary>
  ''' Kept as a string, so callers must convert it before doing arithmetic with it.
  ''' </summary>
  Private _Boardlot As String
  Public Property Boardlot() As String
    Get
      Return _Boardlot
    End Get
    Set(ByVal value As String)
      _Boardlot = value
    End Set
  End Property

  ''' <summary>
  ''' Last, Chg and the other Double fields stay 0 until assigned.
  ''' </summary>
  Private _Last As Double
  Public Property Last() As Double
    Get
      Return _Last
    End Get
    Set(ByVal value As Double)
      _Last = value
    End Set
  End Property

  Private _Chg As Double
  Public Property Chg() As Double
    Get
      Return _Chg
    End Get
    Set(ByVal value As Double)
      _Chg = value
    End Set
  End Property
  ''' <summary>
  ''' Starts as an empty string, unlike most string fields here, which stay Nothing until set.
  ''' </summary>
  Private strMarketCode As String = ""
  Public Property MarketCode() As String
    Get
      Return strMarketCode
    End Get
    Set(ByVal value As String)
      strMarketCode = value
    End Set
  End Property

  ''' <summary>
  ''' Also starts as an empty string rather than Nothing.
  ''' </summary>
  Private strETFType As String = ""

  Public Property ETFType() As String
    Get
      Return strETFType
    End Get
    Set(ByVal value As String)
      strETFType = value
    End Set
  End Property

  ''' <summary>
  ''' Stored on its own; nothing here derives it from Chg or Prev.
  ''' </summary>
  Private _PerChg As Double
  Public Property PerChg() As Double
    Get
      Return _PerChg
    End Get
    Set(ByVal value As Double)
      _PerChg = value
    End Set
  End Property

  Private _Prev As Double
  Public Property Prev() As Double
    Get
      Return _Prev
    End Get
    Set(ByVal value As Double)
      _Prev = value
    End Set
  End Property


  Private _IPO As Double
  Public Property IPO() As Double
    Get
      Return _IPO
    End Get
    Set(ByVal value As Double)
      _IPO = value
    End Set
  End Property

End Class
