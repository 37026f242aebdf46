''' <summary>
''' Holds one screening condition: a parameter id and type, an operator and up to two values kept as
''' strings, plus a link to a grid row. The read-only properties display_column, compare_type, sql,
''' column_name and name each look the Param up again through GetParamById on every read, so they
''' follow the current parameter tables and fall back to False, value or "" when the lookup gives
''' Nothing. The operator is exposed only while the parameter compares by value, and display builds
''' a readable label such as "name sign 5 To 10" from the matching Param.
''' </summary>
Public Class Condition
    Public param_type As enumParamTypes = enumParamTypes.valuation
    Public id As String = ""
    ''' <summary>
    ''' Both values are kept as text. display shows them only when IsNumeric accepts them, and
    ''' value02 is used only for between and not between.
    ''' </summary>
    Public value01 As String = "0"
    Public value02 As String = "0"
    ''' <summary>
    ''' The setter always stores the value here, but the operator property hides it whenever
    ''' compare_type is not value.
    ''' </summary>
    Private _operator As OperatorSignItem = Nothing
    Public active As Boolean = True
    Public lvitem As DataGridViewRow = Nothing
    Public problems As Boolean = True
    ''' <summary>
    ''' Copies only the six settings, so lvitem and problems keep their new-object defaults (Nothing
    ''' and True). The operator is read through its getter, so a source whose compare_type is not
    ''' value gives the clone Nothing. Otherwise the clone shares the same OperatorSignItem object.
    ''' </summary>
    Public Function clone() As Object
        Dim ret As New Condition
        Try
            With ret
                .param_type = Me.param_type
                .id = Me.id
                .value01 = Me.value01
                .value02 = Me.value02
                .operator = Me.operator
                .active = Me.active
            End With
        Catch ex As Exception
            ' On error the failure is reported with the class and method name, and the partly
            ' filled clone is still returned.
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
        Return ret
    End Function
    Public ReadOnly Property display_column As Boolean
        Get
            Dim ret As Boolean = False
            Dim oParam As Param = GetParamById(id, param_type)

            If Not oParam Is Nothing Then
                ret = oParam.display_column
            End If

            Return ret
        End Get
    End Property
    Public Property [operator] As OperatorSignItem
        Get
            Dim ret As OperatorSignItem = Nothing
            ' Returns Nothing for parameters that do not compare by value, so callers such as
            ' display leave out the sign for them.
            If Me.compare_type = enumCompareTypes.value Then
                ret = _operator
            End If
            Return ret
        End Get
        Set(ByVal value As OperatorSignItem)
            _operator = value
        End Set
    End Property
    Public ReadOnly Property compare_type As enumCompareTypes
        Get
            ' An unresolved id falls back to value, so the operator stays visible even when the
            ' parameter cannot be found.
            Dim ret As enumCompareTypes = enumCompareTypes.value
            Dim oParam As Param = GetParamById(id, param_type)
            If Not oParam Is Nothing Then
                ret = oParam.compare_type
            End If
            Return ret
        End Get
    End Property
    Public ReadOnly Property description As String
        Get
            Return [display]()
        End Get
    End Property
    Public ReadOnly Property sql As String
        Get
            Dim ret As String = ""
            Dim oParam As Param = GetParamById(id, param_type)
            If Not oParam Is Nothing Then
                ret = oParam.sql
            End If
            Return ret
        End Get
    End Property
    Public ReadOnly Property column_name As String
        Get
            Dim ret As String = ""
            Dim oParam As Param = GetParamById(id, param_type)

            If Not oParam Is Nothing Then
                ret = oParam.column_name
            End If
            Return ret
        End Get
    End Property
    Public ReadOnly Property name As String
        Get
            Dim ret As String = ""
            Dim oParam As Param = GetParamById(id, param_type)
            If Not oParam Is Nothing Then
                ret = oParam.name
            End If
            Return ret
        End Get
    End Property
    ''' <summary>
    ''' Finds the Param by scanning the collection that matches param_type, not through
    ''' GetParamById. The first group, in sorted key order, that contains the id wins. Specials are
    ''' a flat dictionary and need only one lookup. If the id is found nowhere, the result is "".
    ''' </summary>
    Public Function [display]() As String
        Dim ret As String = ""
        Dim oParam As Param = Nothing
        Dim oParamData As OperatorSignItem = Nothing
        Dim sign As String = ""
        Dim display_name As String = ""
        Try
            Select Case Me.param_type
                Case enumParamTypes.valuation
                    For Each oSubGroup As ParamGroup In oParams.valuations.Values
                        If oSubGroup.params.ContainsKey(Me.id) Then
                            oParam = oSubGroup.params(Me.id)
                            Exit For
                        End If
                    Next
                Case enumParamTypes.fundamental
                    For Each oSubGroup As ParamGroup In oParams.fundamentals.Values
                        If oSubGroup.params.ContainsKey(Me.id) Then
                            oParam = oSubGroup.params(Me.id)
                            Exit For
                        End If
                    Next
                Case enumParamTypes.performance
                    For Each oSubGroup As ParamGroup In oParams.performances.Values
                        If oSubGroup.params.ContainsKey(Me.id) Then
                            oParam = oSubGroup.params(Me.id)
                            Exit For
                        End If
                    Next
                Case enumParamTypes.charge_fees
                    For Each oSubGroup As ParamGroup In oParams.charge_fees.Values
                        If oSubGroup.params.ContainsKey(Me.id) Then
                            oParam = oSubGroup.params(Me.id)
                            Exit For
                        End If
                    Next
                Case enumParamTypes.special
                    If oParams.specials.ContainsKey(Me.id) Then
                        oParam = oParams.specials(Me.id)
                    End If
            End Select

            If Not Me.operator Is Nothing Then
                sign = Me.operator.ToString()
            End If

            If Not oParam Is Nothing Then
                display_name = oParam.DisplayName

                Select Case oParam.compare_type
                    Case enumCompareTypes.value
                        ' A value comparison with no operator set shows only the parameter's
                        ' display name.
                        If Me.operator Is Nothing Then
                            ret = display_name
                        Else
                        Select Case Me.operator.sign
                            ' Both values must be numeric, or the label stays "". For example,
                            ' value01 "005" and value02 "10" give "name sign 5 To 10", because
                            ' CDec drops the leading zeros.
                            Case enumOperators.between, enumOperators.not_between
                                If IsNumeric(Me.value01) AndAlso IsNumeric(Me.value02) Then
                                    ret = display_name & " " & sign & " " & CDec(Me.value01) & " To " & CDec(Me.value02)
                                End If

                            Case Else
                                ' All other operators use only value01, and a non-numeric value01
                                ' leaves the label empty.
                                If IsNumeric(Me.value01) Then
                                    ret = display_name & " " & sign & " " & CDec(Me.value01)
                                End If
                        End Select
                        End If

                    Case Else
                        ret = display_name
                End Select
            End If
        Catch ex As Exception
            ' Any exception is reported, and whatever label was built so far is returned.
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try

        Return ret
    End Function
End Class
