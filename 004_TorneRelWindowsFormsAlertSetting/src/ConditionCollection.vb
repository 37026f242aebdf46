' Holds a list of alert conditions and evaluates them against one incoming message, which is
' described by the name/value pairs in Mappings. Callers fill Mappings with the current message's
' fields and then call Execute to get the first condition that fires, or ExecuteNew to get every
' condition that fires. Both methods rewrite each condition's expression by putting mapped values
' in place of field names, choose a branch by alert type and message type, and test the result
' through Run and Compare. A condition that fires has ActiveAlert cleared, and the frequency
' filter then skips Once conditions, so each of those fires a single time. SaveConditions rebuilds
' a filtered copy of Conditions each time it is read.
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Libraries.BroadcastMsg

Public Class ConditionCollection
    Inherits SerializeProvider
    Private _Conditions As List(Of Condition)
    ''' <summary>
    ''' Initialised at declaration, so the substitution loops can run before any mapping is set; an
    ''' empty list leaves expressions as written.
    ''' </summary>
    Private _Mappings As New List(Of FieldMapping)
    ''' <summary>
    ''' Backing list for SaveConditions; the getter reuses this one instance and clears it, rather
    ''' than allocating a new list.
    ''' </summary>
    Private _SaveConditions As List(Of Condition)
    Private _AlertSound As Boolean
    Private _AlertPopup As Boolean
    Private _AlertPopupNotifier As Boolean
    ''' <summary>
    ''' Defaults to PopUpOutSide when the XML has no AlertPopUpStyle attribute.
    ''' </summary>
    Private _AlertPopUpStyle As PopupStyle = PopupStyle.PopUpOutSide

    ''' <summary>
    ''' Excluded from XML because it describes the current message rather than saved settings.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> _
    Public Property Mappings() As List(Of FieldMapping)
        Get
            Return _Mappings
        End Get
        Set(ByVal value As List(Of FieldMapping))
            _Mappings = value
        End Set
    End Property

    <Xml.Serialization.XmlAttribute("AlertPopUpStyle")> _
    Public Property AlertPopUpStyle() As PopupStyle
        Get

            Return _AlertPopUpStyle
        End Get
        Set(value As PopupStyle)
            _AlertPopUpStyle = value
        End Set
    End Property

    Private _bDefaultHotNews As Boolean
    <Xml.Serialization.XmlAttribute("DefaultHotNews")> _
    Public Property DefaultHotNews() As Boolean
        Get

            Return _bDefaultHotNews
        End Get
        Set(value As Boolean)
            _bDefaultHotNews = value
        End Set
    End Property

    Public Property Conditions() As List(Of Condition)
        Get
            Return _Conditions
        End Get
        Set(ByVal value As List(Of Condition))
            _Conditions = value
        End Set
    End Property

    Public Property SaveConditions() As List(Of Condition)
        Get
            ' Each read clears the list and refills it from _Conditions, keeping only conditions
            ' whose PortId is empty; a list assigned through the setter is cleared on the next
            ' read.
            _SaveConditions.Clear()
            For Each cond As Condition In _Conditions
                If cond.PortId = "" Then
                    _SaveConditions.Add(cond)
                End If
            Next
            Return _SaveConditions
        End Get
        Set(ByVal value As List(Of Condition))
            _SaveConditions = value
        End Set
    End Property

    <Xml.Serialization.XmlAttribute("AlertSound")> _
    Public Property AlertSound() As Boolean
        Get
            Return _AlertSound
        End Get
        Set(ByVal value As Boolean)
            _AlertSound = value
        End Set
    End Property

    <Xml.Serialization.XmlAttribute("AlertPopup")> _
    Public Property AlertPopup() As Boolean
        Get
            Return _AlertPopup
        End Get
        Set(ByVal value As Boolean)
            _AlertPopup = value
        End Set
    End Property

    <Xml.Serialization.XmlAttribute("AlertPopupNotifier")> _
    Public Property AlertPopupNotifier() As Boolean
        Get
            Return _AlertPopupNotifier
        End Get
        Set(ByVal value As Boolean)
            _AlertPopupNotifier = value
        End Set
    End Property

    ''' <summary>
    ''' Linear search that needs PortId, Symbol and UserOperator to all match exactly
    ''' (case-sensitive); returns the first hit, and returns Nothing when nothing matches or the
    ''' loop throws.
    ''' </summary>
    Public Function GetCondition(ByVal Symbol As String, ByVal PortId As String, ByVal UserOperator As String) As Condition
        Dim _Condition As Condition = Nothing
        Try
            For Each _Condition In _Conditions
                If PortId = _Condition.PortId AndAlso Symbol = _Condition.Symbol AndAlso UserOperator = _Condition.UserOperator Then
                    Return _Condition
                End If
            Next
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Collects every condition that fires for the current Mappings, but returns Nothing rather
    ''' than an empty list when none fire; a HotNews match ends the scan early, so later conditions
    ''' are not checked.
    ''' </summary>
    Public Function ExecuteNew() As List(Of Condition)
        Dim listCondition As List(Of Condition) = Nothing
        ' MsgType and HiddenValue are declared outside the loop, so they keep the last values read
        ' from the mapping loop of an earlier condition.
        Dim MsgType As String = ""
        Dim HiddenValue As String = ""
        Dim ymd As String() = Nothing
        Try
            Dim exp As String = ""
            For Each _Condition As Condition In Conditions
                ' Tag is cleared for every condition visited and is set again to the message's
                ' upper-cased SYMBOL value during substitution.
                _Condition.Tag = ""
                If _Condition.Frequency = enumFrequency.Disable Then
                    Continue For
                End If

                ' Only Continues conditions, and Once conditions that are still active, go on;
                ' because firing sets ActiveAlert to False, a Once condition is skipped from then
                ' on.
                If _Condition.Frequency = enumFrequency.Continues OrElse _
                   (_Condition.Frequency = enumFrequency.Once AndAlso _Condition.ActiveAlert = True) Then
                Else
                    Continue For
                End If
                ' News for all symbols and HotNews conditions get a fixed keyword as their
                ' expression, overwriting whatever the condition held.
                If _Condition.AlertType = Condition.AlertTypes.News Then
                    If _Condition.Symbol.ToUpper() = "ALL SYMBOL" Then
                        _Condition.Expression = "News"
                    End If
                ElseIf _Condition.AlertType = Condition.AlertTypes.HotNews Then
                    _Condition.Expression = "HotNews"
                End If
                exp = _Condition.Expression.Trim()
                exp = exp.ToUpper()
                ' The expression is trimmed and upper-cased, and aliases are normalised. PCHANGE
                ' and %CHG become PCHANG, which no longer contains CHANGE, so a CHANGE mapping
                ' cannot match inside it. Also "CHG >= 5" becomes "CHANGE>= 5", with the space
                ' dropped.
                exp = Replace(exp, "PCHANGE", "PCHANG")
                exp = Replace(exp, "%CHG", "PCHANG")
                exp = Replace(exp, "CHG ", "CHANGE")
                ' Advance conditions tied to one symbol get a symbol clause appended, e.g. "LAST
                ' >= 10" with Symbol ABC becomes LAST >= 10 AND SYMBOL="ABC".
                If _Condition.Mode = Condition.ConditionModes.Advance AndAlso _Condition.Symbol <> "ALL SYMBOL" Then
                    exp = exp & " AND SYMBOL=""" & _Condition.Symbol & """"
                End If

                ' Plain substring replacement, done in mapping order. Example: mapping LAST=12.5
                ' turns "LAST >= 10" into "12.5 >= 10". A SYMBOL mapping replaces the word SYMBOL
                ' with the value stripped of double quotes. When the text contains ALL SYMBOL,
                ' SYMBOL= is rewritten first and then ALL SYMBOL itself is replaced.
                For Each map As FieldMapping In Mappings
                    If InStr(exp.ToUpper(), "ALL SYMBOL", CompareMethod.Text) > 0 AndAlso map.Name.ToUpper() = "SYMBOL" Then
                        exp = Replace(exp, map.Name.ToUpper() & "=", map.Value.ToUpper() & "=")
                        exp = Replace(exp, "ALL SYMBOL", Trim(map.Value.ToUpper().Replace("""", "")))
                    ElseIf map.Name.ToUpper() = "SYMBOL" Then
                        exp = Replace(exp, "SYMBOL", Trim(map.Value.ToUpper().Replace("""", "")))
                    Else
                        exp = Replace(exp, map.Name.ToUpper(), map.Value.ToUpper())
                    End If

                    ' MSGTYPE, HIDDENVALUE and SYMBOL are also captured for the branch choice
                    ' below and for Tag.
                    If map.Name.ToUpper() = "MSGTYPE" Then
                        MsgType = map.Value.ToUpper()
                    ElseIf map.Name.ToUpper() = "HIDDENVALUE" Then
                        HiddenValue = map.Value
                    ElseIf map.Name.ToUpper() = "SYMBOL" Then
                        _Condition.Tag = map.Value.ToUpper()
                    End If
                Next
                ' HotNews fires only for message type NH with this exact HIDDENVALUE, with no
                ' expression test. The branches below pair AlertType with MsgType, so a News,
                ' HotNews or BigLot condition whose message type does not match falls through to
                ' the Normal-mode test.
                If _Condition.AlertType = Condition.AlertTypes.HotNews AndAlso MsgType = "NH" AndAlso HiddenValue = "6700" Then
                    Try
                        _Condition.ActiveAlert = False
                    Catch ex As Exception
                    End Try
                    If listCondition Is Nothing Then listCondition = New List(Of Condition)
                    listCondition.Add(_Condition)
                    Exit For
                ElseIf _Condition.AlertType = Condition.AlertTypes.News AndAlso MsgType = "NH" Then
                    ' A News condition for all symbols fires on any NH message. Otherwise the
                    ' leading "NEWS AND " is removed and only the remaining clauses are evaluated.
                    If _Condition.Symbol.ToUpper() = "ALL SYMBOL" Then
                        Try
                            _Condition.ActiveAlert = False
                        Catch ex As Exception
                        End Try
                        If listCondition Is Nothing Then listCondition = New List(Of Condition)
                        listCondition.Add(_Condition)
                    Else
                        exp = Replace(exp, "NEWS AND ", "")
                        If Run(exp) Then
                            Try
                                _Condition.ActiveAlert = False
                            Catch ex As Exception
                            End Try
                            If listCondition Is Nothing Then listCondition = New List(Of Condition)
                            listCondition.Add(_Condition)
                        End If
                    End If
                ElseIf _Condition.AlertType = Condition.AlertTypes.BigLot AndAlso (MsgType = "PD" OrElse MsgType = "3G") Then
                    ymd = Nothing
                    ' BigLot fires outright when the expression is just the keyword. Otherwise, if
                    ' there is an AND, only the second clause is tested, so the clause before it
                    ' is never evaluated. Without an AND, the condition is skipped.
                    If Trim(exp) = "BIGLOT/BLOCKTRADE" Then
                        Try
                            _Condition.ActiveAlert = False
                        Catch ex As Exception

                        End Try
                        If listCondition Is Nothing Then listCondition = New List(Of Condition)
                        listCondition.Add(_Condition)

                    ElseIf InStr(exp, " AND ", CompareMethod.Text) > 0 Then
                        exp = exp.Replace(" AND ", "$")
                        ' With two ANDs, e.g. "A AND B AND C", the split gives {A, B, C}, and only
                        ' B reaches Run.
                        ymd = exp.Split("$")

                        If Run(ymd(1)) Then
                            Try
                                _Condition.ActiveAlert = False
                            Catch ex As Exception
                            End Try
                            If listCondition Is Nothing Then listCondition = New List(Of Condition)
                            listCondition.Add(_Condition)

                        End If
                    Else
                        Continue For
                    End If

                ElseIf _Condition.Mode = Condition.ConditionModes.Normal Then
                    ' An empty condition MsgType accepts every message type; otherwise it must
                    ' equal the mapped MSGTYPE.
                    If _Condition.MsgType.ToUpper() = "" OrElse _Condition.MsgType.ToUpper() = MsgType Then
                        If Run(exp) Then
                            Try
                                _Condition.ActiveAlert = False
                            Catch ex As Exception
                            End Try
                            If listCondition Is Nothing Then listCondition = New List(Of Condition)
                            listCondition.Add(_Condition)
                        End If
                    End If
                End If
            Next


        Catch ex As Exception
            ' Any failure aborts the whole scan, and only the original message text is carried in
            ' the new exception.
            Throw New ApplicationException("Exception Occured Function Execute " & ex.Message)
        End Try
        Return listCondition
    End Function

    ''' <summary>
    ''' Same filtering, substitution and branches as ExecuteNew, but the first condition that fires
    ''' ends the loop and is returned; Nothing means none fired.
    ''' </summary>
    Public Function Execute() As Condition
        Dim MsgType As String = ""
        Dim HiddenValue As String = ""
        Dim Condition As Condition = Nothing
        Dim ymd As String() = Nothing
        Try
            Dim exp As String = ""
            For Each cond As Condition In Conditions
                cond.Tag = ""
                If cond.Frequency = enumFrequency.Disable Then
                    Continue For
                End If

                If cond.Frequency = enumFrequency.Continues OrElse _
                   (cond.Frequency = enumFrequency.Once AndAlso cond.ActiveAlert = True) Then
                Else
                    Continue For
                End If
                If cond.AlertType = Condition.AlertTypes.News Then
                    If cond.Symbol.ToUpper() = "ALL SYMBOL" Then
                        cond.Expression = "News"
                    End If
                ElseIf cond.AlertType = Condition.AlertTypes.HotNews Then
                    cond.Expression = "HotNews"
                End If
                exp = cond.Expression.Trim()
                exp = exp.ToUpper()
                exp = Replace(exp, "PCHANGE", "PCHANG")
                exp = Replace(exp, "%CHG", "PCHANG")
                exp = Replace(exp, "CHG ", "CHANGE")
                If cond.Mode = Condition.ConditionModes.Advance AndAlso cond.Symbol <> "ALL SYMBOL" Then
                    exp = exp & " AND SYMBOL=""" & cond.Symbol & """"
                End If

                For Each map As FieldMapping In Mappings
                    If InStr(exp.ToUpper(), "ALL SYMBOL", CompareMethod.Text) > 0 AndAlso map.Name.ToUpper() = "SYMBOL" Then
                        exp = Replace(exp, map.Name.ToUpper() & "=", map.Value.ToUpper() & "=")
                        exp = Replace(exp, "ALL SYMBOL", Trim(map.Value.ToUpper().Replace("""", "")))
                    ElseIf map.Name.ToUpper() = "SYMBOL" Then
                        exp = Replace(exp, "SYMBOL", Trim(map.Value.ToUpper().Replace("""", "")))
                    Else
                        exp = Replace(exp, map.Name.ToUpper(), map.Value.ToUpper())
                    End If

                    If map.Name.ToUpper() = "MSGTYPE" Then
                        MsgType = map.Value.ToUpper()
                    ElseIf map.Name.ToUpper() = "HIDDENVALUE" Then
                        HiddenValue = map.Value
                    ElseIf map.Name.ToUpper() = "SYMBOL" Then
                        cond.Tag = map.Value.ToUpper()
                    End If
                Next
                If cond.AlertType = Condition.AlertTypes.HotNews AndAlso MsgType = "NH" AndAlso HiddenValue = "6700" Then
                    Try
                        cond.ActiveAlert = False
                    Catch ex As Exception
                    End Try
                    Condition = cond
                    ' Unlike ExecuteNew, the News all-symbol, News expression, BigLot and Normal
                    ' branches here also stop at the first hit.
                    Exit For
                ElseIf cond.AlertType = Condition.AlertTypes.News AndAlso MsgType = "NH" Then
                    If cond.Symbol.ToUpper() = "ALL SYMBOL" Then
                        Try
                            cond.ActiveAlert = False
                        Catch ex As Exception
                        End Try
                        Condition = cond
                        Exit For
                    Else
                        exp = Replace(exp, "NEWS AND ", "")
                        If Run(exp) Then
                            Try
                                cond.ActiveAlert = False
                            Catch ex As Exception
                            End Try
                            Condition = cond
                            Exit For
                        End If
                    End If
                ElseIf cond.AlertType = Condition.AlertTypes.BigLot AndAlso (MsgType = "PD" OrElse MsgType = "3G") Then
                    ymd = Nothing
                    If Trim(exp) = "BIGLOT/BLOCKTRADE" Then
                        Try
                            cond.ActiveAlert = False
                        Catch ex As Exception
                        End Try
                        Condition = cond
                        Exit For
                    ElseIf InStr(exp, " AND ", CompareMethod.Text) > 0 Then
                        exp = exp.Replace(" AND ", "$")
                        ymd = exp.Split("$")

                        If Run(ymd(1)) Then
                            Try
                                cond.ActiveAlert = False
                            Catch ex As Exception
                            End Try
                            Condition = cond
                            Exit For
                        End If
                    Else
                        Continue For
                    End If

                ElseIf cond.Mode = Condition.ConditionModes.Normal Then
                    If cond.MsgType.ToUpper = "" OrElse cond.MsgType.ToUpper = MsgType Then
                        If Run(exp) Then
                            Try
                                cond.ActiveAlert = False
                            Catch ex As Exception
                            End Try
                            Condition = cond
                            Exit For
                        End If
                    End If
                End If
            Next


        Catch ex As Exception
            Throw New ApplicationException("Exception Occured Function Execute " & ex.Message)
        End Try
        Return Condition
    End Function
    ''' <summary>
    ''' Same comparisons as Compare. When the operands of &gt;= or &lt;= are not numeric, it falls
    ''' through to the final False. For =, it compares the untrimmed sides, first numerically and
    ''' then as text.
    ''' </summary>
    Private Function CompareAdvance(ByVal exp As String) As Boolean
        Try

            If exp.IndexOf(">=") <> -1 Then
                Dim chr() As Char = {">"c, "="c}
                Dim parts() As String = exp.Split(chr)
                If IsNumeric(Trim(parts(0))) AndAlso IsNumeric(Trim(parts(2))) Then
                    If CDbl(Trim(parts(0))) >= CDbl(Trim(parts(2))) Then
                        Return True
                    End If
                    Return False
                End If
            ElseIf exp.IndexOf("<=") <> -1 Then
                Dim chr() As Char = {"<"c, "="c}
                Dim parts() As String = exp.Split(chr)
                If IsNumeric(Trim(parts(0))) AndAlso IsNumeric(Trim(parts(2))) Then
                    If CDbl(Trim(parts(0))) <= CDbl(Trim(parts(2))) Then
                        Return True
                    End If
                    Return False
                End If
            ElseIf exp.IndexOf("=") <> -1 Then
                Dim parts() As String = Split(exp, "=")
                Dim part1 As String = parts(0)
                Dim part2 As String = parts(1)
                If IsNumeric(part1) AndAlso IsNumeric(part2) AndAlso CDbl(part1) = CDbl(part2) Then
                    Return True
                ElseIf part1 = part2 Then
                    Return True
                End If
                Return False
            End If
        Catch ex As Exception
            Throw New ApplicationException("Exception Occured Function CompareAdvance " & ex.Message)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Splits on " AND " and requires both of the first two clauses to pass; any third clause is
    ''' not evaluated. Input arrives upper-cased, so only an upper-case AND is matched.
    ''' </summary>
    Private Function Run(ByVal exp As String) As Boolean
        exp = exp.Replace(" AND ", "[[_$_]]")

        Dim exps() As String = Nothing
        If InStr(exp, "[[_$_]]", CompareMethod.Text) > 0 Then
            exps = Split(exp, "[[_$_]]")
            ' AndAlso short-circuits, so the second clause is not compared when the first fails.
            Return Compare(exps(0)) AndAlso Compare(exps(1))
        Else
            Return Compare(exp)
        End If
    End Function
    ''' <summary>
    ''' Checks &gt;= first, then &lt;=, then =. There is no branch for a strict &gt; or &lt;, so
    ''' such an expression, or one with no = at all, returns False.
    ''' </summary>
    Private Function Compare(ByVal exp As String) As Boolean
        Try

            If exp.IndexOf(">=") <> -1 Then
                Dim chr() As Char = {">"c, "="c}
                ' Splitting on both characters leaves an empty middle element, e.g. "12.5 >= 10"
                ' gives {"12.5 ", "", " 10"}. Index 2 is therefore the right operand, here giving
                ' 12.5 >= 10 = True.
                Dim parts() As String = exp.Split(chr)
                If IsNumeric(Trim(parts(0))) AndAlso IsNumeric(Trim(parts(2))) Then
                    If CDbl(Trim(parts(0))) >= CDbl(Trim(parts(2))) Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            ElseIf exp.IndexOf("<=") <> -1 Then
                Dim chr() As Char = {"<"c, "="c}
                Dim parts() As String = exp.Split(chr)
                If IsNumeric(Trim(parts(0))) AndAlso IsNumeric(Trim(parts(2))) Then
                    If CDbl(Trim(parts(0))) <= CDbl(Trim(parts(2))) Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            ElseIf exp.IndexOf("=") <> -1 Then

                ' Only the first two pieces are compared, so "A=B=C" tests A against B. Numeric
                ' equality is tried first, so "5.0=5" is True. Otherwise the trimmed text must
                ' match exactly, e.g. "ABC = ABC" is True.
                Dim chr() As Char = {"="c}
                Dim parts() As String = exp.Split(chr)

                Dim part1 As String = ""
                Dim part2 As String = ""
                If parts.Length >= 1 Then
                    part1 = parts(0)
                End If
                If parts.Length >= 2 Then
                    part2 = parts(1)
                End If

                ' The empty checks mean that a missing side skips the numeric test and falls
                ' through to the text comparison.
                If part1 <> "" AndAlso part2 <> "" AndAlso IsNumeric(part1) AndAlso IsNumeric(part2) AndAlso CDbl(part1) = CDbl(part2) Then
                    Return True
                ElseIf part1.Trim = part2.Trim Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            Throw New ApplicationException("Exception Occured Function Compare " & ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Both lists are created here, so Conditions, SaveConditions and the Execute loops never start
    ''' with Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        _Conditions = New List(Of Condition)
        _SaveConditions = New List(Of Condition)
    End Sub

End Class
