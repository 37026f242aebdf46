' Parses a small formula string into a binary tree of Script nodes and evaluates it to a string.
' Execute first strips one enclosing bracket pair. It then either splits an IF(condition,a,b) form
' into compare children and value children, or asks ScriptOperator to split the text at an
' arithmetic operator. Each child is built by CreateNewChild and parses itself recursively. Leaves
' resolve through MappingTable, which every node of one tree shares by reference, or become their
' normalized text. Each node owns its own ScriptOperator, whose oMethod is set while parsing and
' read later in the same Execute call to combine or compare the child results.
Imports System.Text.RegularExpressions

Public Class Script

    ''' <summary>
    ''' Operands of a binary node. Both are set only when the text splits into two non-empty parts,
    ''' and Execute treats a node as binary only when both exist.
    ''' </summary>
    Public LeftNode As Script = Nothing
    Public RightNode As Script = Nothing
    ''' <summary>
    ''' Set only for IF forms: the two sides of the condition, whose values decide whether
    ''' LeftNode's or RightNode's result is returned.
    ''' </summary>
    Public LeftCompareNode As Script = Nothing
    Public RightCompareNode As Script = Nothing

    ''' <summary>
    ''' Set by CreateNewChild on every node built below the root.
    ''' </summary>
    Public IsChildNode As Boolean = False

    Public ScriptText As String = ""
    Public ScriptType As ScriptTypes = Script.ScriptTypes.ScriptNormal

    Public OperatorNode As New ScriptOperator()

    ''' <summary>
    ''' Maps names found as leaf text or child results to replacement values. CreateNewChild hands
    ''' this same instance to each child, so an entry added on the root is seen throughout the tree.
    ''' </summary>
    Public MappingTable As New Dictionary(Of String, String)

    Public Enum ScriptTypes
        ScriptBlank = 0
        ScriptNormal = 1
        ScriptFunction = 2
        ScriptValue = 3
    End Enum

    ''' <summary>
    ''' Clears the tree and text so the node can be parsed again; MappingTable and OperatorNode keep
    ''' their contents.
    ''' </summary>
    Public Sub Reset()
        Me.LeftNode = Nothing
        Me.RightNode = Nothing
        Me.LeftCompareNode = Nothing
        Me.RightCompareNode = Nothing

        Me.IsChildNode = False

        Me.ScriptText = ""
        Me.ScriptType = Script.ScriptTypes.ScriptNormal
    End Sub

    ''' <summary>
    ''' Parses ScriptText and returns its value, or Nothing when ScriptText is empty. Example: "2+3"
    ''' splits at '+' into leaves "2" and "3", each leaf returns its own text, and ExecuteOperator
    ''' adds them to give "5".
    ''' </summary>
    Public Function Execute() As String
        Dim rs As String = Nothing

        If Me.ScriptText <> "" Then
            RemoveBranket()
            Dim Value1 As String = ""
            Dim Value2 As String = ""

            ' Removing every ')' and every double quote flattens IF(A>B,"1","2") to A>B,1,2, so
            ' that condition, true value and false value come out in that order.
            If InStr(Me.ScriptText, "IF(", CompareMethod.Text) Then
                Me.ScriptText = Me.ScriptText.Replace("IF(", "")
                Me.ScriptText = Me.ScriptText.Replace(")", "")
                Me.ScriptText = Me.ScriptText.Replace("""", "")

                ' Divide script to 3 parts
                Dim divideScript() As String = Me.ScriptText.Split(",")
                Value1 = divideScript(1)
                Value2 = divideScript(2)

                Dim CompValue1 As String = ""
                Dim CompValue2 As String = ""
                divideScript(0) = divideScript(0).Replace(" ", "")
                ' Sets this node's oMethod to the comparison found and returns its two sides. For
                ' example, "A>B" gives "A" and "B" with ComparisonGreaterThan.
                Me.OperatorNode.DecisionCompareNode(divideScript(0), CompValue1, CompValue2)

                If CompValue1 <> "" AndAlso CompValue2 <> "" Then
                    Me.ScriptType = Script.ScriptTypes.ScriptNormal
                    Me.LeftCompareNode = CreateNewChild(CompValue1)
                    Me.RightCompareNode = CreateNewChild(CompValue2)
                End If

            Else
                ' Splits at an arithmetic operator and records it in oMethod. A plain operand
                ' comes back as Value1 with an empty Value2.
                Me.OperatorNode.DecisionChildNode(Me.ScriptText, Value1, Value2)

            End If

            ' Only a two-sided split makes this a binary node. Otherwise the text is a leaf,
            ' marked as a function when it starts with '@'.
            If Value1 <> "" AndAlso Value2 <> "" Then
                Me.ScriptType = Script.ScriptTypes.ScriptNormal

                Me.LeftNode = CreateNewChild(Value1)
                Me.RightNode = CreateNewChild(Value2)

            Else
                If Me.ScriptText.Substring(0, 1) = "@" Then
                    Me.ScriptType = Script.ScriptTypes.ScriptFunction
                Else
                    Me.ScriptType = Script.ScriptTypes.ScriptValue
                End If

            End If

            Dim r1 As String

            ' The children are executed again here to get their values. Each result is passed
            ' through MappingTable, so a child that returns a mapped name yields the mapped value.
            If Not Me.LeftNode Is Nothing AndAlso Not Me.RightNode Is Nothing Then
                r1 = Me.LeftNode.Execute()
                Dim r2 As String = Me.RightNode.Execute()

                If MappingTable.ContainsKey((r1)) Then
                    r1 = MappingTable((r1))
                End If

                If MappingTable.ContainsKey((r2)) Then
                    r2 = MappingTable((r2))
                End If

                If Not Me.LeftCompareNode Is Nothing AndAlso Not Me.RightCompareNode Is Nothing Then
                    Dim r3 As String = Me.LeftCompareNode.Execute()
                    Dim r4 As String = Me.RightCompareNode.Execute()

                    If MappingTable.ContainsKey((r3)) Then
                        r3 = MappingTable((r3))
                    End If

                    If MappingTable.ContainsKey((r4)) Then
                        r4 = MappingTable((r4))
                    End If

                    ' With A mapped to "5" and B to "3", the test 5>3 holds and the true branch r1
                    ' is returned.
                    If Me.OperatorNode.CompareOperator(r3, r4) Then
                        rs = r1
                    Else
                        rs = r2
                    End If
                Else
                    ' oMethod still holds the operator that DecisionChildNode found when this
                    ' node's text was split.
                    rs = Me.OperatorNode.ExecuteOperator(r1, r2)
                End If

            ElseIf Me.ScriptType = Script.ScriptTypes.ScriptFunction Then
                Dim sParams As String
                Dim sVariables As String
                Dim lIndex As Integer = 0

                If Value1.Substring(Value1.Length - 1) = ")" Then
                    sVariables = ""
                    lIndex = 0

                    lIndex = Value1.IndexOf("(", 0)
                    If lIndex <> -1 Then
                        sVariables = Value1.Substring(0, lIndex)

                        sParams = Value1
                        sParams = sParams.Replace(sVariables, "")
                        sParams = sParams.Replace("(", "")
                        sParams = sParams.Replace(")", "")
                    End If

                End If

            Else
                ' For a leaf, a mapped name returns its value. Any other text loses its brackets
                ' and surrounding spaces, and empty text becomes "0".
                If MappingTable.ContainsKey((Me.ScriptText)) Then
                    rs = MappingTable((Me.ScriptText))
                Else
                    rs = Me.OperatorNode.NormalizeString(Me.ScriptText)
                End If

            End If

        End If

        Return rs
    End Function

    ''' <summary>
    ''' Builds a child that shares this node's MappingTable and parses its text at once, so the
    ''' whole subtree exists before the parent evaluates it.
    ''' </summary>
    Private Function CreateNewChild(ByVal scriptString As String) As Script
        Dim rs As New Script

        With rs
            .IsChildNode = True
            .ScriptText = scriptString
            .MappingTable = Me.MappingTable
            .Execute()
        End With

        Return rs
    End Function

    ''' <summary>
    ''' Strips one enclosing bracket pair so that "(2+3)" is parsed as "2+3". Text without brackets
    ''' is left as is, and so is a single pair that does not wrap the whole string, such as
    ''' IF(A&gt;B,1,2).
    ''' </summary>
    Private Sub RemoveBranket()
        Dim str As String = Me.ScriptText

        Dim pattent1 As Object = "[(]"
        Dim pattent2 As Object = "[)]"

        Dim r1 As Regex = New Regex(CStr(pattent1))
        Dim r2 As Regex = New Regex(CStr(pattent2))

        Dim mcs1 As MatchCollection = r1.Matches(str)
        Dim mcs2 As MatchCollection = r2.Matches(str)

        If mcs1.Count = 0 AndAlso mcs2.Count = 0 Then
            Exit Sub
        End If

        Dim i As Integer
        Dim j As Integer

        If mcs1.Count = 1 AndAlso mcs2.Count = 1 AndAlso mcs1(0).Index = 0 AndAlso mcs2(0).Index = str.Length - 1 Then
            str = str.Substring(1, str.Length - 1)
            str = str.Substring(0, str.Length - 1)
        ElseIf mcs1.Count > 1 AndAlso mcs2.Count > 1 AndAlso mcs1.Count = mcs2.Count Then
            Dim lastIndex As Integer = 0

            Dim getIndex As New Dictionary(Of Integer, Integer)

            For i = mcs1.Count To i >= 0 Step -1
                For j = 0 To j < mcs2.Count
                    If mcs1(i).Index < mcs2(j).Index AndAlso Not getIndex.ContainsKey(j) Then
                        lastIndex = mcs2(j).Index
                        getIndex.Add(j, 0)
                        Exit For
                    End If
                Next
            Next

            If lastIndex = mcs2(mcs2.Count - 1).Index AndAlso lastIndex = str.Length - 1 AndAlso mcs1(0).Index = 0 Then
                str = str.Substring(1, str.Length - 1)
                str = str.Substring(0, str.Length - 1)
            End If
        End If

        Me.ScriptText = str
    End Sub

End Class

''' <summary>
''' Operate option
''' </summary>
Public Class ScriptOperator

    Public Enum OperatorMethods
        None = 0

        Add = 1
        Substract = 2
        Multiply = 3
        Devide = 4

        ComparisonGreaterThanOrEqual = 5
        ComparisonLessThanOrEqual = 6
        ComparisonNotEqual = 7
        ComparisonGreaterThan = 8
        ComparisonLessThan = 9
        ComparisonEqual = 10

    End Enum

    ''' <summary>
    ''' Holds the operator picked by the last DecisionCompareNode or DecisionOperator call.
    ''' CompareOperator and ExecuteOperator act on whatever it holds; None makes them return False
    ''' or an empty string.
    ''' </summary>
    Public oMethod As OperatorMethods = OperatorMethods.None

    ''' <summary>
    ''' Characters treated as arithmetic operators. oRegex is built from this pattern when each
    ''' instance is created.
    ''' </summary>
    Public Shared oPattern As String = "[-+/*]"

    Public SymbolCompare As String

    Private oRegex As Regex = New Regex(oPattern)

    ''' <summary>
    ''' Two-character comparisons are tested before '&gt;', '&lt;' and '=' so that "&gt;=" is not
    ''' split at its '&gt;'. The operator is swapped for a comma and the text is split there. This
    ''' requires a comparison to be present: with none, the split gives one part and reading the
    ''' second part fails.
    ''' </summary>
    Public Sub DecisionCompareNode(ByVal inputString As String, ByRef LText As String, ByRef RText As String)
        Dim rStick() As String
        Dim sText As String = inputString

        If InStr(inputString, ">=", CompareMethod.Text) > 0 Then
            oMethod = OperatorMethods.ComparisonGreaterThanOrEqual
            sText = inputString.Replace(">=", ",")
        ElseIf InStr(inputString, "<=", CompareMethod.Text) > 0 Then
            oMethod = OperatorMethods.ComparisonLessThanOrEqual
            sText = inputString.Replace("<=", ",")
        ElseIf InStr(inputString, "<>", CompareMethod.Text) > 0 Then
            oMethod = OperatorMethods.ComparisonNotEqual
            sText = inputString.Replace("<>", ",")
        ElseIf InStr(inputString, ">", CompareMethod.Text) > 0 Then
            oMethod = OperatorMethods.ComparisonGreaterThan
            sText = inputString.Replace(">", ",")
        ElseIf InStr(inputString, "<", CompareMethod.Text) > 0 Then
            oMethod = OperatorMethods.ComparisonLessThan
            sText = inputString.Replace("<", ",")
        ElseIf InStr(inputString, "=", CompareMethod.Text) > 0 Then
            oMethod = OperatorMethods.ComparisonEqual
            sText = inputString.Replace("=", ",")
        End If


        rStick = sText.Split(",")
        LText = rStick(0)
        RText = rStick(1)
    End Sub

    ''' <summary>
    ''' Returns the left and right operands of inputString and sets oMethod. When the regex matches
    ''' at the start, that match is the left operand and the remainder after the operator is the
    ''' right. A match further in makes the matched tail the right operand. Without a match, the
    ''' text is cut at the operator index from DecisionOperator, or returned whole as LText with an
    ''' empty RText.
    ''' </summary>
    Public Sub DecisionChildNode(ByVal inputString As String, ByRef LText As String, ByRef RText As String)
        Dim pattent As String = "\\(\r\n    (?>\r\n        [^()]+ \r\n        |    \\( (?<number>)\r\n        |    \\) (?<-number>)\r\n    )*\r\n    (?(number)(?!))\r\n\\)\r\n"
        Dim r As New Regex(pattent, RegexOptions.IgnorePatternWhitespace)
        Dim mc As MatchCollection = r.Matches(inputString)
        Dim index As Integer = -1

        If mc.Count > 0 Then
            If mc(0).Index = 0 Then
                LText = mc(0).Value

                RText = inputString.Replace(LText, "")
                RText = RText.Replace(" ", "")

                index = DecisionOperator(RText)
                If index <> -1 Then
                    RText = RText.Substring(index + 1, RText.Length - 1)
                End If
            Else
                RText = inputString.Substring(mc(0).Index)
                LText = inputString.Replace(RText, "")
                LText = LText.Replace(" ", "")

                index = DecisionOperator(LText)
                If index <> -1 Then
                    LText = LText.Substring(0, index)
                End If
            End If

        Else
            index = DecisionOperator(inputString)
            If index <> -1 Then
                LText = inputString.Substring(0, index)
                RText = inputString.Substring(index + 1)
            Else
                LText = inputString
                RText = ""
            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns the index of the operator to split at and sets oMethod to it, or returns -1 if there
    ''' is none. Without brackets the first operator wins, so "2+3*4" splits into "2" and "3*4".
    ''' With brackets, the first operator before the first '(' wins, as in "2*(3+4)" at index 1.
    ''' Failing that, the last operator found wins, as in "(3+4)*2" at index 5.
    ''' </summary>
    Public Function DecisionOperator(ByVal strScript As String) As Integer
        Dim patten1 As Object = "[(]"
        Dim patten2 As Object = "[)]"

        Dim r1 As Regex = New Regex(CStr(patten1))
        Dim r2 As Regex = New Regex(CStr(patten2))

        Dim mc1 As MatchCollection = r1.Matches(strScript)
        Dim mc2 As MatchCollection = r2.Matches(strScript)
        Dim mc As MatchCollection = oRegex.Matches(strScript)
        Dim result As Integer = -1

        For Each m As Match In mc
            If m.Success Then
                Dim str As String = m.Value

                If str = "+" Then
                    oMethod = OperatorMethods.Add
                ElseIf str = "-" Then
                    oMethod = OperatorMethods.Substract
                ElseIf str = "*" Then
                    oMethod = OperatorMethods.Multiply
                ElseIf str = "/" Then
                    oMethod = OperatorMethods.Devide
                Else
                    oMethod = OperatorMethods.None
                End If

                result = m.Index

                If mc1.Count > 0 AndAlso mc2.Count > 0 Then
                    If CInt(m.Index) < mc1(0).Index Then
                        GoTo JUMP
                    End If
                Else
                    GoTo JUMP
                End If
            End If
        Next

JUMP:
        Return result
    End Function

    ''' <summary>
    ''' Parses both sides as Decimal after NormalizeString, so text that does not parse counts as 0.
    ''' </summary>
    Public Function CompareOperator(ByVal Param1 As String, ByVal Param2 As String) As Boolean
        Dim rs As Boolean = False

        Dim d1 As Decimal = Nothing
        Dim d2 As Decimal = Nothing

        Try
            Decimal.TryParse(NormalizeString(Param1), d1)
            Decimal.TryParse(NormalizeString(Param2), d2)
        Catch ex As Exception
            Return ""
        End Try

        Select Case oMethod
            Case Is = OperatorMethods.ComparisonGreaterThan
                rs = (d1 > d2)

            Case Is = OperatorMethods.ComparisonGreaterThanOrEqual
                rs = (d1 >= d2)

            Case Is = OperatorMethods.ComparisonLessThan
                rs = (d1 < d2)

            Case Is = OperatorMethods.ComparisonLessThanOrEqual
                rs = (d1 <= d2)

            Case Is = OperatorMethods.ComparisonNotEqual
                rs = (d1 <> d2)

            Case Is = OperatorMethods.ComparisonEqual
                rs = (d1 = d2)

        End Select

        Return rs
    End Function

    ''' <summary>
    ''' Applies oMethod to the two operands parsed as Decimal, treating unparsable text as 0. A zero
    ''' divisor leaves f at its default, so dividing by zero returns "0". CStr formats the result
    ''' using the current culture.
    ''' </summary>
    Public Function ExecuteOperator(ByVal Param1 As String, ByVal Param2 As String) As String
        Dim rs As String = ""
        Dim f As Decimal = Nothing
        Dim d1 As Decimal = Nothing
        Dim d2 As Decimal = Nothing

        Try
            Decimal.TryParse(NormalizeString(Param1), d1)
            Decimal.TryParse(NormalizeString(Param2), d2)
        Catch ex As Exception
            Return ""
        End Try

        f = Nothing

        Try
            Select Case oMethod
                Case Is = OperatorMethods.Add
                    f = d1 + d2

                Case Is = OperatorMethods.Substract
                    f = d1 - d2

                Case Is = OperatorMethods.Multiply
                    f = d1 * d2

                Case Is = OperatorMethods.Devide
                    If d2 <> Decimal.Zero Then
                        f = d1 / d2
                    Else
                        f = Nothing
                    End If

                Case Else
                    Return ""
            End Select
        Catch ex As Exception
            f = Nothing
        End Try

        rs = CStr(f)

        Return rs
    End Function

    ''' <summary>
    ''' Empty text becomes "0" before trimming, so text made only of spaces ends as an empty string
    ''' instead.
    ''' </summary>
    Public Function NormalizeString(ByVal inputString As String) As String
        Dim rs As String = inputString

        If rs.IndexOf("(") <> -1 Then
            rs = rs.Replace("(", "")
        End If

        If rs.IndexOf(")") <> -1 Then
            rs = rs.Replace(")", "")
        End If

        If rs = "" Then
            rs = "0"
        End If

        rs = rs.Trim()

        Return rs
    End Function

End Class
