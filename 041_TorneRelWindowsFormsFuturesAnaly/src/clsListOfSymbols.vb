''' <summary>
''' Groups the symbols shown on one page: an integer-keyed dictionary of clsSymbol, several
''' string-keyed dictionaries and a list of underlying names, each exposed as a replaceable
''' property. The two check methods read only the integer-keyed Symbols collection and scan its
''' values one by one, so the other collections do not affect their answers. A failure in either
''' check is rethrown as a new exception whose message starts with the method signature.
''' </summary>
Public Class clsListOfSymbols

    Private m_Symbols As New Dictionary(Of Integer, clsSymbol)
    Private m_DictSymbolInPage As New Dictionary(Of String, clsSymbol)
    Private m_ListUnderlyInPage As New List(Of String)
    Private m_DictSymbolSET50 As New Dictionary(Of String, clsSymbol)
    Private m_DictSymbolSingle As New Dictionary(Of String, clsSymbol)

    Property DictSymbolSingle() As Dictionary(Of String, clsSymbol)
        Get
            Return (m_DictSymbolSingle)
        End Get
        Set(ByVal Value As Dictionary(Of String, clsSymbol))
            m_DictSymbolSingle = Value
        End Set
    End Property

    Property DictSymbolSET50() As Dictionary(Of String, clsSymbol)
        Get
            Return (m_DictSymbolSET50)
        End Get
        Set(ByVal Value As Dictionary(Of String, clsSymbol))
            m_DictSymbolSET50 = Value
        End Set
    End Property

    Property ListUnderlyInPage() As List(Of String)
        Get
            Return (m_ListUnderlyInPage)
        End Get
        Set(ByVal Value As List(Of String))
            m_ListUnderlyInPage = Value
        End Set
    End Property

    Property DictSymbolInPage() As Dictionary(Of String, clsSymbol)
        Get
            Return (m_DictSymbolInPage)
        End Get
        Set(ByVal Value As Dictionary(Of String, clsSymbol))
            m_DictSymbolInPage = Value
        End Set
    End Property
    Property Symbols() As Dictionary(Of Integer, clsSymbol)
        Get

            Return (m_Symbols)
        End Get

        Set(ByVal Value As Dictionary(Of Integer, clsSymbol))

            m_Symbols = Value

        End Set

    End Property

    ''' <summary>
    ''' Returns True at the first symbol whose Symbol text equals the argument. Returns False when
    ''' nothing matches or the collection is empty.
    ''' </summary>
    Public Function ChkSymbolInPage(ByVal Symbol As String) As Boolean

        Try

            For Each Oitem As clsSymbol In Me.Symbols.Values

                If Oitem.Symbol = Symbol Then

                    Return (True)

                End If

            Next 'Oitem
            
            Return (False)

        Catch errExBad As Exception

            ' Catches failures such as a Symbols property that was set to Nothing.
            Throw New Exception(System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & errExBad.Message)

        End Try

    End Function

    ''' <summary>
    ''' Takes no argument. Returns True as soon as any symbol's Underly equals "SET50", and False
    ''' for an empty collection.
    ''' </summary>
    Public Function ChkSymbolInSET50() As Boolean


        Try

            For Each Oitem As clsSymbol In Me.Symbols.Values

                If Oitem.Underly = "SET50" Then

                    Return (True)

                End If

            Next

            Return (False)

        Catch errExBad As Exception

            Throw New Exception(System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & errExBad.Message)

        End Try


    End Function

End Class
