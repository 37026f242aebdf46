' Defines sectors that hold symbol lists, and clsSET, which groups sectors under industries keyed
' by integer. A clsSector finds a symbol's position by storing the wanted name in a field that its
' FindSymbol predicate reads, and GetAllSymbol turns its symbols into one encoded,
' semicolon-separated string. clsSET builds on that string: GetIndustrySymbolByIndustryName splits
' each sector's string, sorts the items and rejoins them. Its other methods walk Industries and
' each industry's Sectors, either to find a sector by name or to fill a TreeView.
Imports TorneRel.Libraries.Serialization

Public Class clsSector
  Inherits SerializeProvider

  Public Sub New()
  End Sub

  '=== Property : Symbols  ===
  Private _Symbols As List(Of clsSymbol) = New List(Of clsSymbol)
  Public Property Symbols() As List(Of clsSymbol)
    Get
      Return _Symbols
    End Get
    Set(ByVal value As List(Of clsSymbol))
      _Symbols = value
    End Set
  End Property

  '=== Property : ID  ===
  Private _Id As Integer
  Public Property Id() As Integer
    Get
      Return _Id
    End Get
    Set(ByVal value As Integer)
      _Id = value
    End Set
  End Property


  'Sector Name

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
    Private _Title As String
    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal value As String)
            _Title = value
        End Set
    End Property

    Private dblPrev As Double
    Public Property Prev() As Double
        Get
            Return dblPrev
        End Get
        Set(ByVal value As Double)
            dblPrev = value
        End Set
    End Property
  Public IndustryName As String
  ''' <summary>
  ''' Encodes each symbol Name with oEncryptDecrypt.Encode and appends a semicolon after each, then
  ''' removes the last one; an empty list gives an empty string.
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

  ''' <summary>
  ''' Key shared by GetIndexSymbol and FindSymbol; it keeps the last name searched for.
  ''' </summary>
  Private m_Symbol As String
  ''' <summary>
  ''' Returns the zero-based index of the first symbol whose Name equals Symbol, or -1 when there is
  ''' none.
  ''' </summary>
  Public Function GetIndexSymbol(ByVal Symbol As String) As Integer
    m_Symbol = Symbol
    Dim r As Boolean = _Symbols.TrueForAll(AddressOf FindSymbol)
    Return _Symbols.FindIndex(AddressOf FindSymbol)
  End Function

  ''' <summary>
  ''' FindIndex predicate that compares against m_Symbol, so it only gives the intended match after
  ''' GetIndexSymbol has stored the name.
  ''' </summary>
  Public Function FindSymbol(ByVal S As clsSymbol) As Boolean
    If S.Name = m_Symbol Then
      Return True
    Else
      Return False
    End If
  End Function
End Class



Public Class clsSET
  'Market status
  Private strCurMarketStatus As String = ""
  Public Property CurMarketStatus() As String
    Get
      Return strCurMarketStatus
    End Get
    Set(ByVal value As String)
      strCurMarketStatus = value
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

  '=== Property : Industrys  ===
  Private _Industrys As Dictionary(Of Integer, clsIndustry)
  Public Property Industries() As Dictionary(Of Integer, clsIndustry)
    Get
      Return _Industrys
    End Get
    Set(ByVal value As Dictionary(Of Integer, clsIndustry))
      _Industrys = value
    End Set
  End Property

  ''' <summary>
  ''' Scans every industry's sectors in dictionary enumeration order and returns the first sector
  ''' with that Name, or Nothing if none matches.
  ''' </summary>
  Public Function GetIndexIndustryFormNameOfSector(ByVal Name As String) As clsSector
    For Each i As clsIndustry In Me.Industries.Values
      For Each S As clsSector In i.Sectors
        If S.Name = Name Then
          Return S
        End If
      Next
    Next
    Return Nothing
  End Function

  ''' <summary>
  ''' Adds one expanded node per industry and, under it, one expanded child per sector. All industry
  ''' nodes share one key and all sector nodes share another, so a key alone does not tell sibling
  ''' nodes apart.
  ''' </summary>
  Public Sub GetStructureTreeviewForTicker(ByRef TV As TreeView)
    Dim r1 As TreeNode
    Dim r2 As TreeNode
    For Each Industry As clsIndustry In m_SET.Industries.Values
      r1 = TV.Nodes.Add(My.Resources.resTypeSymbol.TEXT_INDUSTRY, Industry.Name)
      r1.Expand()
      For Each Sector As clsSector In Industry.Sectors
        r2 = r1.Nodes.Add(My.Resources.resTypeSymbol.TEXT_SECTOR, Sector.Name)
        r2.Expand()
      Next
    Next
    r1 = Nothing
    r2 = Nothing
  End Sub

  Public Function GetIndustrySymbolByIndustryName(ByVal strRet As String)

    ' The SortedList keeps the encoded symbols ordered by key; Add throws ArgumentException if two
    ' sectors yield the same encoded symbol.
    Dim sortlist As New SortedList
    Dim stcontent As String = ""

    For Each industry As clsIndustry In Me.Industries.Values
      ' Only the first industry with a matching Name is used; Exit For ends the scan after it.
      If industry.Name = strRet Then
        For Each sector As clsSector In industry.Sectors
          Dim rtn As String = sector.GetAllSymbol()
          Dim SYMBOL() As String = Split(rtn, ";")
          For Each st As String In SYMBOL
            ' Skips empty items, such as the one Split returns for a sector with no symbols.
            If st <> "" Then sortlist.Add(st, st)
          Next
        Next
        Exit For
      End If
    Next

    ' Rejoins the items in sorted order; for example, sector strings B;A and C give A;B;C once the
    ' trailing semicolon is cut.
    For i As Integer = 0 To sortlist.Count - 1
      stcontent &= sortlist.GetByIndex(i) & ";"
    Next

    If stcontent <> "" Then
      stcontent = stcontent.Substring(0, stcontent.Length - 1)
    End If

    Return stcontent
  End Function

  ''' <summary>
  ''' Creates an empty Industries dictionary and five named sector objects, so these properties are
  ''' not Nothing after construction.
  ''' </summary>
  Public Sub New()

    _Industrys = New Dictionary(Of Integer, clsIndustry)
    _SET50 = New clsSector
    _SET100 = New clsSector
    _Warrant = New clsSector
    _CoverWarrant = New clsSector
    _ETF = New clsSector

    _SET50.Name = "SET50"
    _SET100.Name = "SET100"
    _Warrant.Name = "Warrant"
    _CoverWarrant.Name = "CoverWarrant"
    _ETF.Name = "Exchange Trade Fund"
  End Sub
End Class
