''' <summary>
''' Holds one page of symbols: clsSymbol objects keyed by integer, plus lookup maps from symbol text
''' to integers, from underlying symbols to integer lists, and from symbols to column names. The
''' lookup methods scan the keys of KeySymbol for a "-W" or "-F" suffixed form and return the mapped
''' integer. Every method catches exceptions, passes them to DetectErrorMsg with the declaring type
''' and method name, and then falls back to Nothing or False. SetBalanceSymbol trims a page to a
''' given count by overwriting its highest-keyed entries with blank symbols that keep their Row.
''' </summary>
Public Class clsListOfSymbols
    Private _dictUnderSymbol As New Dictionary(Of String, List(Of Integer))

    Private intFailNumber As Integer

    ''' <summary>
    ''' Keys are expected to run from 1 to Count, because SetBalanceSymbol counts down from Count as
    ''' a key.
    ''' </summary>
    Private _Symbols As New Dictionary(Of Integer, clsSymbol)
    
    Private _KeySymbol As New Dictionary(Of String, Integer)

    Private _KeySecnum As New Dictionary(Of String, Integer)

    ''' <summary>
    ''' This field is Public and also exposed through the DictColumnGetWS property, so callers can
    ''' reach the same dictionary either way.
    ''' </summary>
    Public _DictColumnGetWS As New Dictionary(Of String, List(Of String))

    Public Property FailNumber() As Integer
        Get
            Return intFailNumber
        End Get
        Set(ByVal value As Integer)
            intFailNumber = value
        End Set
    End Property

    Public Property dictUnderSymbol() As Dictionary(Of String, List(Of Integer))
        Get
            Return _dictUnderSymbol
        End Get
        Set(ByVal value As Dictionary(Of String, List(Of Integer)))
            _dictUnderSymbol = value
        End Set
    End Property

    Public Property DictColumnGetWS() As Dictionary(Of String, List(Of String))
        Get
            Return _DictColumnGetWS
        End Get
        Set(ByVal value As Dictionary(Of String, List(Of String)))
            _DictColumnGetWS = value
        End Set
    End Property

    Public Property KeySecnum() As Dictionary(Of String, Integer)
        Get
            Return _KeySecnum
        End Get
        Set(ByVal value As Dictionary(Of String, Integer))
            _KeySecnum = value
        End Set
    End Property

    Public Property KeySymbol() As Dictionary(Of String, Integer)
        Get
            Return _KeySymbol
        End Get
        Set(ByVal value As Dictionary(Of String, Integer))
            _KeySymbol = value
        End Set
    End Property
    Public Property Symbols() As Dictionary(Of Integer, clsSymbol)
        Get
            Return _Symbols
        End Get
        Set(ByVal value As Dictionary(Of Integer, clsSymbol))
            _Symbols = value
        End Set
    End Property
    ''' <summary>
    ''' Matches on each symbol's Row rather than on the dictionary key, so this is a linear scan. It
    ''' returns the first match in enumeration order, or Nothing if no Row equals index.
    ''' </summary>
    Public Function FindIndexOf(ByVal index As Integer) As clsSymbol
        Try
            For Each itm As clsSymbol In Symbols.Values
                If itm.Row = index Then
                    Return itm
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The function is declared without a return type, so it returns Object. The result is the
    ''' integer mapped to the first matching key, or Nothing when no key matches.
    ''' </summary>
    Public Function GetRowWarrantDataIn(ByVal SymbolDataIn As String)
        'ต้องเช็ค ด้วย symbolx -W  'เพราะ per sheet ใช้ symbbol ว่าง -W ไม่ได้จนกว่าจะใส่ค่าใน column ที่เป็น Underlying 
        Try
            For Each strSymbol As String In KeySymbol.Keys

                ' InStr finds a substring anywhere in the key, not just a prefix. With
                ' SymbolDataIn "AB", both "AB-W" and "XAB-W2" give a position of 1 or more and
                ' match.
                If InStr(strSymbol, SymbolDataIn & "-W") >= 1 Then
                    Return KeySymbol.Item(strSymbol)
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
        Return Nothing
    End Function

    Public Function GetRowForeignDataIn(ByVal SymbolDataIn As String)
        Try
            For Each strSymbol As String In KeySymbol.Keys
                ' This is an exact match on key plus suffix. Input "ABC-F" matches key "ABC", but
                ' "ABC" or "ABC-F1" does not.
                If SymbolDataIn = strSymbol & "-F" Then
                    Return KeySymbol.Item(strSymbol)
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the same test as GetRowForeignDataIn but only reports whether any key matches.
    ''' </summary>
    Public Function ChkSymbolForeignDataIn(ByVal SymbolDataIn As String) As Boolean
        Try
            For Each strSymbol As String In KeySymbol.Keys
                If SymbolDataIn = strSymbol & "-F" Then
                    Return True
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
        Return False
    End Function

    Public Sub SetDictColumnGetWs(ByVal strEnumCol As String, ByVal strSymbol As String)
        Try
            ' Creates the list on first use so that the Contains and Add below always have a list
            ' to work on.
            If Not _DictColumnGetWS.ContainsKey(strSymbol) Then

                Dim lstColumn As New List(Of String)
                _DictColumnGetWS.Add(strSymbol, lstColumn)

            End If

            ' Each column name is kept once per symbol, in the order it was first added.
            If Not _DictColumnGetWS(strSymbol).Contains(strEnumCol) Then
                _DictColumnGetWS(strSymbol).Add(strEnumCol)
            End If

        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Works on the page passed in, not on Me. Entries are replaced rather than removed, so
    ''' Symbols.Count does not change.
    ''' </summary>
    Public Sub SetBalanceSymbol(ByVal countWs As Integer, ByRef ActivePage As clsListOfSymbols)
        Try
            If ActivePage.Symbols.Count > countWs Then
                Dim intUpperBound As Integer = ActivePage.Symbols.Count
                ' Example: with Count 10 and countWs 7, keys 10, 9 and 8 are overwritten. If a key
                ' in that range is missing, the exception is logged and the remaining keys are
                ' left unchanged.
                For k As Integer = 1 To ActivePage.Symbols.Count - countWs
                    Dim newSym As clsSymbol

                    newSym = New clsSymbol
                    ' The new blank symbol inherits the old Row, so FindIndexOf still finds that
                    ' row position.
                    newSym.Row = ActivePage.Symbols.Item(intUpperBound).Row
                    ActivePage.Symbols.Item(intUpperBound) = newSym
                    intUpperBound = intUpperBound - 1
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

End Class
