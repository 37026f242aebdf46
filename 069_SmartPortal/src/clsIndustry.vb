''' <summary>
''' Holds an industry's identity, previous value and list of clsSector objects, and finds sectors in
''' that list by Id or by Name. Each lookup first stores its search key in a private field, then
''' calls List.FindIndex with a predicate that reads that field, so the key must be set before the
''' predicate runs. GetAllSector joins the sector names into one semicolon-separated string. clsMAI
''' builds six named sectors in its constructor and keeps its own symbol list, which GetAllSymbol
''' encodes and joins.
''' </summary>
Public Class clsIndustry

  Private dblPrev As Double

  Public Property Prev() As Double
    Get
      Return dblPrev
    End Get
    Set(ByVal value As Double)
      dblPrev = value
    End Set
  End Property

  '=== Property : Id  ===
  Private _Id As Integer
  Public Property Id() As Integer
    Get
      Return _Id
    End Get
    Set(ByVal value As Integer)
      _Id = value
    End Set
  End Property

  '=== Property : TitleEng  ===
  Private _TitleEng As String
  Public Property TitleEng() As String
    Get
      Return _TitleEng
    End Get
    Set(ByVal value As String)
      _TitleEng = value
    End Set
  End Property

  '=== Property : Sectors  ===
  Private _Sectors As New List(Of clsSector)
  ''' <summary>
  ''' Starts as an empty list; the setter replaces the whole instance, and the lookups and
  ''' GetAllSector read whichever list is current.
  ''' </summary>
  Public Property Sectors() As List(Of clsSector)
    Get
      Return _Sectors
    End Get
    Set(ByVal value As List(Of clsSector))
      _Sectors = value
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

  ''' <summary>
  ''' Search key shared by GetIndexSectorFormID and FindSectorID; it keeps the last ID passed in.
  ''' </summary>
  Private m_ID As Integer
  ''' <summary>
  ''' Returns the zero-based position of the first sector whose Id equals ID, or -1 when nothing
  ''' matches or the list is empty.
  ''' </summary>
  Public Function GetIndexSectorFormID(ByVal ID As Integer) As Integer
    m_ID = ID
    Dim r As Boolean = Sectors.TrueForAll(AddressOf FindSectorID)
    Return Sectors.FindIndex(AddressOf FindSectorID)
  End Function
  ''' <summary>
  ''' Predicate for FindIndex that compares against m_ID, so calling it directly uses the ID from
  ''' the most recent GetIndexSectorFormID call.
  ''' </summary>
  Public Function FindSectorID(ByVal S As clsSector) As Boolean
    If S.Id = m_ID Then
      Return True
    Else
      Return False
    End If
  End Function

  Private m_Symbol As String
  ''' <summary>
  ''' Works like GetIndexSectorFormID but matches on sector Name; for example, sectors named X then
  ''' Y searched with Symbol Y give 1.
  ''' </summary>
  Public Function GetIndexSectorFormSymbol(ByVal Symbol As String) As Integer
    m_Symbol = Symbol
    Dim r As Boolean = Sectors.TrueForAll(AddressOf FindSectorSymbol)
    Return Sectors.FindIndex(AddressOf FindSectorSymbol)
  End Function
  Public Function FindSectorSymbol(ByVal S As clsSector) As Boolean
    If S.Name = m_Symbol Then
      Return True
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' Appends each name followed by a semicolon, then drops the last character, so names A and B
  ''' give A;B and an empty list gives an empty string.
  ''' </summary>
  Public Function GetAllSector() As String
    Dim rtn As String = ""
    For Each s As clsSector In Sectors
      rtn &= s.Name & ";"
    Next
    If rtn <> "" Then
      rtn = Mid(rtn, 1, rtn.Length - 1)
    End If
    Return rtn
  End Function

End Class

Public Class clsMAI

  '=== Property : Sector SET50  ===
  Private _SET50 As clsSector
  Public Property SET50() As clsSector
    Get
      Return _SET50
    End Get
    Set(ByVal value As clsSector)
      _SET50 = value
    End Set
  End Property

  '=== Property : Sector SET100  ===
  Private _SET100 As clsSector
  Public Property SET100() As clsSector
    Get
      Return _SET100
    End Get
    Set(ByVal value As clsSector)
      _SET100 = value
    End Set
  End Property

  '=== Property : Sector Warrant  ===
  Private _Warrant As clsSector
  Public Property Warrant() As clsSector
    Get
      Return _Warrant
    End Get
    Set(ByVal value As clsSector)
      _Warrant = value
    End Set
  End Property

  '=== Property : Sector CoverWarrant  ===
  Private _CoverWarrant As clsSector
  Public Property CoverWarrant() As clsSector
    Get
      Return _CoverWarrant
    End Get
    Set(ByVal value As clsSector)
      _CoverWarrant = value
    End Set
  End Property

  '=== Property : Sector ETF  ===
  Private _ETF As clsSector
  Public Property ETF() As clsSector
    Get
      Return _ETF
    End Get
    Set(ByVal value As clsSector)
      _ETF = value
    End Set
  End Property

  '=== Property : Sector Foreign  ===
  Private _Foreign As clsSector
  Public Property Foreign() As clsSector
    Get
      Return _Foreign
    End Get
    Set(ByVal value As clsSector)
      _Foreign = value
    End Set
  End Property



  '=== Property : Symbols  ===
  Private _Symbols As New List(Of clsSymbol)
  Public Property Symbols() As List(Of clsSymbol)
    Get
      Return _Symbols
    End Get
    Set(ByVal value As List(Of clsSymbol))
      _Symbols = value
    End Set
  End Property

  ''' <summary>
  ''' Creates the six sector objects and names them, so these properties are not Nothing after
  ''' construction; their symbol lists start empty.
  ''' </summary>
  Public Sub New()
    _SET50 = New clsSector
    _SET100 = New clsSector
    _Warrant = New clsSector
    _CoverWarrant = New clsSector
    _ETF = New clsSector
    _Foreign = New clsSector
    _SET50.Name = "SET50"
    _SET100.Name = "SET100"
    _Warrant.Name = "Warrant"
    _CoverWarrant.Name = "CoverWarrant"
    _ETF.Name = "Exchange Trade Fund"
    _Foreign.Name = "Foreign"
  End Sub


  ''' <summary>
  ''' Passes each symbol Name through oEncryptDecrypt.Encode, joins the results with semicolons and
  ''' trims the trailing one; an empty Symbols list returns an empty string.
  ''' </summary>
  Public Function GetAllSymbol()
    Dim rtn As String = ""
    For Each s As clsSymbol In Symbols
      rtn &= oEncryptDecrypt.Encode(s.Name) & ";"
    Next
    If rtn <> "" Then
      rtn = Mid(rtn, 1, rtn.Length - 1)
    End If
    Return rtn
  End Function
End Class
