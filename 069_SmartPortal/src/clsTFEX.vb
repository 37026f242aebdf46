''' <summary>
''' Class เก็บรายชื่อ symbol ของ TFEX data 
''' ข้อมูลนี้จะดึงมาจาก datapush GetInstrument.xml
''' Instrument ที่มีผลเอา
''' I : Future
''' O : option
''' ที่ไม่เอาเพราะบางตัวเป็น FX
''' </summary>
''' <remarks></remarks>
Public Class clsTFEX
   ''' <summary>
   ''' The constructor creates all three lists, so each starts empty rather than Nothing; the
   ''' setters can replace them with any list, including Nothing.
   ''' </summary>
   Private _SymbolFuture As List(Of clsSymbolTFEX)
   Private _SymbolOption As List(Of clsSymbolTFEX)
   Private _SymbolTrading As List(Of clsSymbolTFEXTrading)

   Public Property SymbolOption() As List(Of clsSymbolTFEX)
     Get
       Return _SymbolOption
     End Get
     Set(ByVal value As List(Of clsSymbolTFEX))
       _SymbolOption = value
     End Set
   End Property
   Public Property SymbolFuture() As List(Of clsSymbolTFEX)
      Get
         Return _SymbolFuture
      End Get
      Set(ByVal value As List(Of clsSymbolTFEX))
         _SymbolFuture = value
      End Set
   End Property

   Public Property SymbolTrading() As List(Of clsSymbolTFEXTrading)
      Get
         Return _SymbolTrading
      End Get
      Set(ByVal value As List(Of clsSymbolTFEXTrading))
         _SymbolTrading = value
      End Set
   End Property

   Public Sub New()
      _SymbolFuture = New List(Of clsSymbolTFEX)
      _SymbolOption = New List(Of clsSymbolTFEX)
      _SymbolTrading = New List(Of clsSymbolTFEXTrading)
   End Sub
End Class

''' <summary>
''' Groups a symbol with two series names, as plain storage with no checks between them.
''' </summary>
Public Class clsTFEXCombinationSeries
  Private strSymbol As String
  Private strSeries1 As String
  Private strSeries2 As String

  Public Property Symbol As String
    Get
      Return strSymbol
    End Get
    Set(ByVal value As String)
      strSymbol = value
    End Set
  End Property

  Public Property Series1 As String
    Get
      Return strSeries1
    End Get
    Set(ByVal value As String)
      strSeries1 = value
    End Set
  End Property

  Public Property Series2 As String
    Get
      Return strSeries2
    End Get
    Set(ByVal value As String)
      strSeries2 = value
    End Set
  End Property
End Class

''' <summary>
''' Pairs a trading symbol with its full name, both strings.
''' </summary>
Public Class clsSymbolTFEXTrading
  Public Property Symbol As String
  Public Property FullName As String
End Class

Public Class clsSymbolTFEX
  ''' <summary>
  ''' Sets Ceiling and Floor to 0 through their auto-property backing fields; the other properties
  ''' keep their defaults, 0 for Multiplier and Nothing for the strings.
  ''' </summary>
  Public Sub New()
    _Ceiling = 0
    _Floor = 0
  End Sub
  Public Property Multiplier As Double
  Public Property InStrumentTypeID As String
  ''' <summary>
  ''' OpenInt and Priorsettle are strings, so numeric use needs a conversion first.
  ''' </summary>
  Public Property OpenInt As String
  Public Property Priorsettle As String
  Public Property UnderLying As String
  Public Property InStucmentType As String
  Public Property Ceiling As Double

  Public Property Floor As Double

  ''' <summary>
  ''' Symbol, SerieName and InstrumentID are separate strings, and nothing here keeps them
  ''' consistent with each other.
  ''' </summary>
  Public Property Symbol As String
  Public Property SerieName As String

  Public Property InstrumentID As String


End Class
