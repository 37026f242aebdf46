''' <summary>
''' Keeps the data for one page of market symbols: clsSymbol objects keyed by an integer slot, maps
''' from symbol text to integers, and for each symbol a list of column names to fetch
''' (DictColumnGetWS). The lookup helpers scan KeySymbol for warrant ("-W") and foreign ("-F") forms
''' of a symbol. SetDictColumnGetWs creates a symbol's column list. SetBalanceColumn only extends
''' lists that already exist, so a symbol needs a SetDictColumnGetWs call before it gets any extra
''' columns. SetBalanceSymbol blanks surplus slots on a page, and clsPagesCollection holds the pages
''' together with the current page and symbol. Every method rethrows failures as a plain Exception
''' whose message starts with the method's name.
''' </summary>
Public Class clsListOfSymbols
    Private _dictUnderSymbol As New Dictionary(Of String, List(Of Integer))
    ''' <summary>
    ''' Keyed by integer slot, not by Row. SetBalanceSymbol walks keys down from Symbols.Count, so
    ''' it expects the keys to run 1..Count with no gaps.
    ''' </summary>
    Private _Symbols As New Dictionary(Of Integer, clsSymbol)
    ''' <summary>
    ''' Maps symbol text to an integer. GetRowWarrantDataIn and GetRowForeignDataIn return these
    ''' values after matching the keys against a suffixed form of their input.
    ''' </summary>
    Private _KeySymbol As New Dictionary(Of String, Integer)
    Private _KeySecnum As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Per-symbol list of column names. The public field and the DictColumnGetWS property refer to
    ''' the same dictionary, and assigning the property replaces it for both.
    ''' </summary>
    Public _DictColumnGetWS As New Dictionary(Of String, List(Of String))
    Private intFailNumber As Integer = 0

    Property FailNumber As Integer
        Get
            Return intFailNumber
        End Get
        Set(value As Integer)
            intFailNumber = value
        End Set
    End Property

    Public Property dictUnderSymbol As Dictionary(Of String, List(Of Integer))
        Get
            Return _dictUnderSymbol
        End Get
        Set(ByVal value As Dictionary(Of String, List(Of Integer)))
            _dictUnderSymbol = value
        End Set
    End Property

    Public Property DictColumnGetWS As Dictionary(Of String, List(Of String))
        Get
            Return _DictColumnGetWS
        End Get
        Set(ByVal value As Dictionary(Of String, List(Of String)))
            _DictColumnGetWS = value
        End Set
    End Property
    Public Property KeySecnum As Dictionary(Of String, Integer)
        Get
            Return _KeySecnum
        End Get
        Set(ByVal value As Dictionary(Of String, Integer))
            _KeySecnum = value
        End Set
    End Property
    Public Property KeySymbol As Dictionary(Of String, Integer)
        Get
            Return _KeySymbol
        End Get
        Set(ByVal value As Dictionary(Of String, Integer))
            _KeySymbol = value
        End Set
    End Property
    Public Property Symbols As Dictionary(Of Integer, clsSymbol)
        Set(ByVal value As Dictionary(Of Integer, clsSymbol))
            _Symbols = value
        End Set
        Get
            Return _Symbols
        End Get
    End Property
    ''' <summary>
    ''' Finds a symbol by its Row value, not by its dictionary key, so the result can sit under any
    ''' key.
    ''' </summary>
    Public Function FindIndexOf(index As Integer) As clsSymbol
        Dim ClsAct As clsSymbol = Nothing
        Try
            ' Linear scan that stops at the first match in the dictionary's enumeration order. If
            ' no symbol has that Row, ClsAct stays Nothing and Nothing is returned.
            For Each sym As clsSymbol In Symbols.Values
                If sym.Row = index Then
                    ClsAct = sym
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' Only the message of the original exception is kept, and it is not attached as an
            ' inner exception. Callers catching a specific exception type will see a plain
            ' Exception instead.
            Throw New System.Exception("Function IndexOf " & ex.Message)
        End Try
        Return ClsAct
    End Function
    ''' <summary>
    ''' Returns, as Object, the integer stored for the first KeySymbol key that contains the input
    ''' followed by "-W" anywhere in it. It returns Nothing when no key contains it, so callers must
    ''' test for Nothing before converting.
    ''' </summary>
    Function GetRowWarrantDataIn(SymbolDataIn As String) As Object
        Try
            For Each key As String In KeySymbol.Keys
                ' InStr is 1-based and returns 0 when the text is absent, so ">= 1" means
                ' "contains". For input "ABC", the key "ABC-W1" matches, and so does "XABC-W2",
                ' because the test is a substring test and not an exact or prefix match.
                If InStr(key, SymbolDataIn & "-W") >= 1 Then
                    Return KeySymbol(key)
                End If
            Next
        Catch ex As Exception
            Throw New System.Exception("Function ChkSymbolSpecialDataIn " & ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reverses the suffix compared with the warrant lookup: here the input carries "-F" and the
    ''' key does not. Only an exact match counts.
    ''' </summary>
    Function GetRowForeignDataIn(SymbolDataIn As String) As Object
        Try
            For Each key As String In KeySymbol.Keys
                ' Example: input "ABC-F" matches the key "ABC" and returns its integer. Input
                ' "ABC" or a key "ABC-F" does not match.
                If SymbolDataIn = key + "-F" Then
                    Return KeySymbol(key)
                End If
            Next
        Catch ex As Exception
            Throw New System.Exception("Function ChkSymbolSpecialDataIn " & ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the same comparison as GetRowForeignDataIn, so it is True exactly when that function
    ''' would return a value instead of Nothing.
    ''' </summary>
    Function ChkSymbolForeignDataIn(SymbolDataIn As String) As Boolean
        Try
            For Each key As String In KeySymbol.Keys
                If SymbolDataIn = key + "-F" Then
                    Return True
                End If
            Next
        Catch ex As Exception
            Throw New System.Exception("Function ChkSymbolSpecialDataIn " & ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Registers one column name for one symbol. Column names stay unique per symbol and keep the
    ''' order of their first registration.
    ''' </summary>
    Public Sub SetDictColumnGetWs(strEnumCol As String, strSymbol As String)
        Try
            ' The list is created the first time a symbol is seen. This is what makes
            ' SetBalanceColumn able to add anything later, because that method skips symbols with
            ' no list.
            If Not _DictColumnGetWS.ContainsKey(strSymbol) Then
                Dim lstCol As New List(Of String)
                _DictColumnGetWS.Add(strSymbol, lstCol)
            End If
            ' Ignoring repeats lets callers register the same column many times without growing
            ' the list.
            If Not _DictColumnGetWS(strSymbol).Contains(strEnumCol) Then
                _DictColumnGetWS(strSymbol).Add(strEnumCol)
            End If
        Catch ex As Exception
            Throw New System.Exception("Sub SetDictColumnGetWs " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Adds more column names to the active symbol's list, chosen from which of its fields are set
    ''' and from its symbol text and ShareType. ActiveSymbol is only read, never reassigned.
    ''' </summary>
    Sub SetBalanceColumn(ByRef ActiveSymbol As clsSymbol)
        Try
            With ActiveSymbol
                ' A symbol with no entry in DictColumnGetWS is left untouched, so every addition
                ' below needs an earlier SetDictColumnGetWs call for that symbol.
                If DictColumnGetWS.ContainsKey(.Symbol) Then
                    ' Each block follows the same rule: add the column only if its source field is
                    ' not Nothing and the column is not already listed. Field and column names
                    ' mostly match, but BuyVol feeds BidVol and Chg feeds Change.
                    If .BigLot IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.BigLot) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.BigLot)
                    End If

                    If .ComID IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.ComID) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.ComID)
                    End If
                    If .Chg IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.Change) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.Change)
                    End If
                    If .PerChg IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.PerChange) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.PerChange)
                    End If

                    If .BuyVol IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.BidVol) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.BidVol)
                    End If
                    If .PerBuyVol IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.PerBuyVol) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.PerBuyVol)
                    End If
                    If .SellVol IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.SellVol) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.SellVol)
                    End If
                    If .PerSellVol IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.PerSellVol) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.PerSellVol)
                    End If

                    If .AccVol IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.AccVol) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.AccVol)
                    End If
                    If .AtoCVol IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.AtoCVol) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.AtoCVol)
                    End If
                    If .PerAtoCVol IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.PerAtoCVol) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.PerAtoCVol)
                    End If

                    If .Swing IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.Swing) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.Swing)
                    End If
                    If .PerSwing IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.PerSwing) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.PerSwing)
                    End If

                    ' The PerFluct field controls the pricetospread column, not a column of its
                    ' own name.
                    If .PerFluct IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.pricetospread) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.pricetospread)
                    End If

                    ' Symbols containing "-F" always get both foreign-holding columns, whatever
                    ' their field values.
                    If InStr(.Symbol, "-F") > 0 Then
                        If Not DictColumnGetWS(.Symbol).Contains(ColumnType.ForeignMaxHoldingPercent) Then
                            DictColumnGetWS(.Symbol).Add(ColumnType.ForeignMaxHoldingPercent)
                        End If
                        If Not DictColumnGetWS(.Symbol).Contains(ColumnType.PercentForeignOwned) Then
                            DictColumnGetWS(.Symbol).Add(ColumnType.PercentForeignOwned)
                        End If
                    ElseIf InStr(.Symbol, "-W") >= 1 OrElse InStr(.Symbol, "-") <= 0 OrElse .ShareType = "V" OrElse .ShareType = "DWC" OrElse .ShareType = "DWP" Then
                        ' Both arms add the same column, PercentForeignOwned. The first requires a
                        ' numeric PerPremium, no "-" in the symbol, and non-zero Last (through
                        ' ChkVal) and ExcForeign. When any of these fails, the second arm still
                        ' adds it if PerPremium differs from "".
                        If IsNumeric(.PerPremium) AndAlso InStr(.Symbol, "-") <= 0 AndAlso ChkVal(.Last) <> 0 AndAlso .ExcForeign <> 0 Then
                            If Not DictColumnGetWS(.Symbol).Contains(ColumnType.PercentForeignOwned) Then
                                DictColumnGetWS(.Symbol).Add(ColumnType.PercentForeignOwned)
                            End If
                        Else
                            If .PerPremium <> "" Then
                                If Not DictColumnGetWS(.Symbol).Contains(ColumnType.PercentForeignOwned) Then
                                    DictColumnGetWS(.Symbol).Add(ColumnType.PercentForeignOwned)
                                End If
                            End If
                        End If
                    End If

                    ' With an empty symbol, this whole block is skipped and control falls through
                    ' to the unconditional warrant columns below.
                    If .Symbol <> "" Then
                        ' Warrant-like symbols are detected the same way as above, except that
                        ' symbols with no "-" are not included here.
                        If InStr(.Symbol, "-W") >= 1 OrElse .ShareType = "V" OrElse .ShareType = "DWC" OrElse .ShareType = "DWP" Then
                            ' For warrant-like symbols, each warrant column is added only when its
                            ' matching field is set, so unset fields get no column.
                            If .LastStkPrice_W IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.LastStkPrice_W) Then
                                DictColumnGetWS(.Symbol).Add(ColumnType.LastStkPrice_W)
                            End If
                            If .ConverRatio_W IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.ConverRatio_W) Then
                                DictColumnGetWS(.Symbol).Add(ColumnType.ConverRatio_W)
                            End If
                            If .ExcercisePrice_W IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.ExcercisePrice_W) Then
                                DictColumnGetWS(.Symbol).Add(ColumnType.ExcercisePrice_W)
                            End If
                            If .ExpirDate_W IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.ExpirDate_W) Then
                                DictColumnGetWS(.Symbol).Add(ColumnType.ExpirDate_W)
                            End If
                            If .StrX_W IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.StrX_W) Then
                                DictColumnGetWS(.Symbol).Add(ColumnType.StrX_W)
                            End If
                            If .Turnover_W IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.Turnover_W) Then
                                DictColumnGetWS(.Symbol).Add(ColumnType.Turnover_W)
                            End If
                            If .NoWarrant_W IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.NoWarrant_W) Then
                                DictColumnGetWS(.Symbol).Add(ColumnType.NoWarrant_W)
                            End If
                            If .StrS_W IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.StrS_W) Then
                                DictColumnGetWS(.Symbol).Add(ColumnType.StrS_W)
                            End If
                            If .StrW_W IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.StrW_W) Then
                                DictColumnGetWS(.Symbol).Add(ColumnType.StrW_W)
                            End If
                            If .PrevLastStkPrice_W IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.PrevLastStkPrice_W) Then
                                DictColumnGetWS(.Symbol).Add(ColumnType.PrevLastStkPrice_W)
                            End If

                            If .Volatility_W IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.Volatility_W) Then
                                DictColumnGetWS(.Symbol).Add(ColumnType.Volatility_W)
                            End If
                            If .Nu_W IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.Nu_W) Then
                                DictColumnGetWS(.Symbol).Add(ColumnType.Nu_W)
                            End If
                            If .DividentYield_W IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.DividentYield_W) Then
                                DictColumnGetWS(.Symbol).Add(ColumnType.DividentYield_W)
                            End If
                            If .CeilingStk_W IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.CeilingStk_W) Then
                                DictColumnGetWS(.Symbol).Add(ColumnType.CeilingStk_W)
                            End If
                            If .FloorStk_W IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.FloorStk_W) Then
                                DictColumnGetWS(.Symbol).Add(ColumnType.FloorStk_W)
                            End If
                            If .Period_W IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.Period_W) Then
                                DictColumnGetWS(.Symbol).Add(ColumnType.Period_W)
                            End If
                            If .BlackScholes_W IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.BlackScholes_W) Then
                                DictColumnGetWS(.Symbol).Add(ColumnType.BlackScholes_W)
                            End If
                            If .AllInPremium_W IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.AllInPremium_W) Then
                                DictColumnGetWS(.Symbol).Add(ColumnType.AllInPremium_W)
                            End If
                            If .PremiumOnBS_W IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.PremiumOnBS_W) Then
                                DictColumnGetWS(.Symbol).Add(ColumnType.PremiumOnBS_W)
                            End If
                            If .GearingRatio_W IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.GearingRatio_W) Then
                                DictColumnGetWS(.Symbol).Add(ColumnType.GearingRatio_W)
                            End If

                            If .Delta_W IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.Delta_W) Then
                                DictColumnGetWS(.Symbol).Add(ColumnType.Delta_W)
                            End If

                            If .DeltaElaticity_W IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.DeltaElaticity_W) Then
                                DictColumnGetWS(.Symbol).Add(ColumnType.DeltaElaticity_W)
                            End If

                            If .InOutMoney_W IsNot Nothing AndAlso Not DictColumnGetWS(.Symbol).Contains(ColumnType.InOutMoney_W) Then
                                DictColumnGetWS(.Symbol).Add(ColumnType.InOutMoney_W)
                            End If

                            ' Leaving here keeps warrant-like symbols out of the unconditional
                            ' block below. Removing it would add every warrant column to them, set
                            ' or not.
                            Exit Sub
                        End If
                    End If
                    ' Any other symbol that reaches this point, including "-F" symbols and plain
                    ' symbols with no "-", gets the whole set of warrant columns, without checking
                    ' its field values. Each name is still added only once.
                    If Not DictColumnGetWS(.Symbol).Contains(ColumnType.LastStkPrice_W) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.LastStkPrice_W)
                    End If
                    If Not DictColumnGetWS(.Symbol).Contains(ColumnType.ConverRatio_W) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.ConverRatio_W)
                    End If
                    If Not DictColumnGetWS(.Symbol).Contains(ColumnType.ExcercisePrice_W) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.ExcercisePrice_W)
                    End If
                    If Not DictColumnGetWS(.Symbol).Contains(ColumnType.ExpirDate_W) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.ExpirDate_W)
                    End If
                    If Not DictColumnGetWS(.Symbol).Contains(ColumnType.StrX_W) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.StrX_W)
                    End If
                    If Not DictColumnGetWS(.Symbol).Contains(ColumnType.Turnover_W) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.Turnover_W)
                    End If
                    If Not DictColumnGetWS(.Symbol).Contains(ColumnType.NoWarrant_W) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.NoWarrant_W)
                    End If
                    If Not DictColumnGetWS(.Symbol).Contains(ColumnType.StrS_W) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.StrS_W)
                    End If
                    If Not DictColumnGetWS(.Symbol).Contains(ColumnType.StrW_W) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.StrW_W)
                    End If
                    If Not DictColumnGetWS(.Symbol).Contains(ColumnType.PrevLastStkPrice_W) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.PrevLastStkPrice_W)
                    End If

                    If Not DictColumnGetWS(.Symbol).Contains(ColumnType.Volatility_W) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.Volatility_W)
                    End If
                    If Not DictColumnGetWS(.Symbol).Contains(ColumnType.Nu_W) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.Nu_W)
                    End If
                    If Not DictColumnGetWS(.Symbol).Contains(ColumnType.DividentYield_W) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.DividentYield_W)
                    End If
                    If Not DictColumnGetWS(.Symbol).Contains(ColumnType.CeilingStk_W) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.CeilingStk_W)
                    End If
                    If Not DictColumnGetWS(.Symbol).Contains(ColumnType.FloorStk_W) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.FloorStk_W)
                    End If
                    If Not DictColumnGetWS(.Symbol).Contains(ColumnType.Period_W) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.Period_W)
                    End If
                    If Not DictColumnGetWS(.Symbol).Contains(ColumnType.BlackScholes_W) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.BlackScholes_W)
                    End If
                    If Not DictColumnGetWS(.Symbol).Contains(ColumnType.AllInPremium_W) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.AllInPremium_W)
                    End If
                    If Not DictColumnGetWS(.Symbol).Contains(ColumnType.PremiumOnBS_W) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.PremiumOnBS_W)
                    End If
                    If Not DictColumnGetWS(.Symbol).Contains(ColumnType.GearingRatio_W) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.GearingRatio_W)
                    End If

                    If Not DictColumnGetWS(.Symbol).Contains(ColumnType.Delta_W) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.Delta_W)
                    End If
                    If Not DictColumnGetWS(.Symbol).Contains(ColumnType.DeltaElaticity_W) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.DeltaElaticity_W)
                    End If
                    If Not DictColumnGetWS(.Symbol).Contains(ColumnType.InOutMoney_W) Then
                        DictColumnGetWS(.Symbol).Add(ColumnType.InOutMoney_W)
                    End If
                End If
            End With
        Catch ex As Exception
            ' As in the other methods, the original exception is reduced to its message under this
            ' method's name.
            Throw New System.Exception("Sub SetBalanceColumn " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Trims the given page, which may be a different object from Me, down to countWs filled slots.
    ''' It does this by replacing the clsSymbol in each slot above countWs with a fresh one that
    ''' keeps only the old Row.
    ''' </summary>
    Sub SetBalanceSymbol(countWs As Integer, ByRef ActivePage As clsListOfSymbols)
        Try
            ' When the page already holds countWs or fewer symbols, nothing changes. The
            ' dictionary's Count never changes either, because entries are replaced, not removed.
            If ActivePage.Symbols.Count > countWs Then
                Dim ClsAct As clsSymbol = Nothing
                ' count starts at the highest key and steps down, so the replaced slots are always
                ' the top ones.
                Dim count As Integer = ActivePage.Symbols.Count
                ' Example: with 10 symbols and countWs 7, the loop runs 3 times and replaces keys
                ' 10, 9 and 8, leaving keys 1 to 7 as they were. A missing key in that range
                ' throws KeyNotFoundException, which is rethrown as a plain Exception.
                For i As Integer = 1 To ActivePage.Symbols.Count - countWs
                    ClsAct = New clsSymbol
                    ' Copying Row keeps the blank symbol on the same row, so FindIndexOf by that
                    ' Row now returns the empty symbol.
                    ClsAct.Row = ActivePage.Symbols(count).Row
                    ' Assigning through the indexer to an existing key overwrites the value in
                    ' place.
                    ActivePage.Symbols(count) = ClsAct
                    count = count - 1
                Next
            End If
        Catch ex As Exception
            Throw New System.Exception("clsPagesCollection Sub SetBalanceSymbol " & ex.Message)
        End Try
    End Sub
End Class
''' <summary>
''' Holds every page of symbols, plus the page and symbol currently being worked on. It only stores
''' these references and does not check that ActivePage is in ListOfSymbols or that ActiveSymbol
''' belongs to ActivePage.
''' </summary>
Public Class clsPagesCollection

    ''' <summary>
    ''' Starts as an empty list, so ListOfSymbols is never Nothing unless a caller assigns Nothing
    ''' to it.
    ''' </summary>
    Private m_ListOfSymbols As New List(Of clsListOfSymbols)

    ''' <summary>
    ''' Nothing until a caller assigns a page.
    ''' </summary>
    Private m_ActivePage As clsListOfSymbols = Nothing
    ''' <summary>
    ''' Nothing until a caller assigns a symbol. It is not cleared when ActivePage changes.
    ''' </summary>
    Private m_ActiveSymbol As clsSymbol = Nothing

    Public Property ActiveSymbol As clsSymbol
        Get
            Return m_ActiveSymbol
        End Get
        Set(ByVal value As clsSymbol)
            m_ActiveSymbol = value
        End Set
    End Property

    Public Property ActivePage As clsListOfSymbols
        Get
            Return m_ActivePage
        End Get
        Set(ByVal value As clsListOfSymbols)
            m_ActivePage = value
        End Set
    End Property

    Public Property ListOfSymbols As List(Of clsListOfSymbols)
        Get
            Return m_ListOfSymbols
        End Get
        Set(ByVal value As List(Of clsListOfSymbols))
            m_ListOfSymbols = value
        End Set
    End Property
End Class
