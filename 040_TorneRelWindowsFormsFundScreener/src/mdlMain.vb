' This folder's own module: the shared parameter definitions, saved criteria and helpers that the
' condition dialog, the model classes and wcFundScreener read (modelled on 004 mdlMains.vb).
Imports System.ComponentModel

Public Module mdlMain
    Public frmMainApp As wcFundScreener
    Public oParams As Params = New Params
    ''' <summary>
    ''' Criteria are keyed by name with the default case-sensitive comparer.
    ''' wcFundScreener.Criterias is assigned this same dictionary object, so an entry added or
    ''' removed through either name is seen through both.
    ''' </summary>
    Public dictCriterias As Dictionary(Of String, Criteria) = New Dictionary(Of String, Criteria)
    Public dictInformations As Dictionary(Of String, String) = New Dictionary(Of String, String)
    Public dictProblemsCondition As Dictionary(Of String, Condition) = New Dictionary(Of String, Condition)
    Public frmInputBox As frmInput
    Public frmInformation As frmInformations
    Public strFixFundTaxAllowance As String = "Tax Allowance"
    Public strFixFundOther As String = "Other"

    ''' <summary>
    ''' frmMainApp is set by the wcFundScreener constructor, so until a control exists this does
    ''' nothing. A Nothing exception is sent as an empty message. The empty Catch means reporting an
    ''' error can never raise a second one to the caller.
    ''' </summary>
    Public Sub DetectErrorMsg(ByVal strMethodName As String, ByVal oEx As Exception)
        Try
            If frmMainApp IsNot Nothing Then
                frmMainApp.SendErrorMsgToMainApp(strMethodName, If(oEx Is Nothing, "", oEx.Message))
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>The text of an operator, from its Description attribute.</summary>
    Public Function ED(ByVal value As [Enum]) As String
        ' Reads the Description attribute by reflection on the enum field named by the value. A
        ' member without that attribute falls back to its own name, so an undecorated member X
        ' returns "X".
        Dim oField = value.GetType.GetField(value.ToString)
        Dim oAttrs = CType(oField.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
        If oAttrs.Length > 0 Then Return oAttrs(0).Description
        Return value.ToString
    End Function

    ''' <summary>
    ''' Maps a parameter type to its grouped definitions. Any other type, special included, gets a
    ''' new empty dictionary, so the lookups below loop zero times and return Nothing.
    ''' </summary>
    Private Function GetGroups(ByVal param_type As enumParamTypes) As SortedDictionary(Of String, ParamGroup)
        Select Case param_type
            Case enumParamTypes.valuation : Return oParams.valuations
            Case enumParamTypes.fundamental : Return oParams.fundamentals
            Case enumParamTypes.performance : Return oParams.performances
            Case enumParamTypes.charge_fees : Return oParams.charge_fees
        End Select
        Return New SortedDictionary(Of String, ParamGroup)
    End Function

    Public Function GetParamById(ByVal id As String, ByVal param_type As enumParamTypes) As Param
        ' Special parameters are held flat by id rather than in groups, so they are looked up
        ' directly.
        If param_type = enumParamTypes.special Then
            If oParams.specials.ContainsKey(id) Then Return oParams.specials(id)
            Return Nothing
        End If
        ' Groups are walked in their SortedDictionary key order. If two groups hold the same id,
        ' the first group in that order wins.
        For Each oGroup As ParamGroup In GetGroups(param_type).Values
            If oGroup.params.ContainsKey(id) Then Return oGroup.params(id)
        Next
        Return Nothing
    End Function

    Public Function GetGroupByName(ByVal name As String, ByVal param_type As enumParamTypes) As ParamGroup
        For Each oGroup As ParamGroup In GetGroups(param_type).Values
            If oGroup.name = name Then Return oGroup
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the entry for the id from the first fund type whose data contains it, or Nothing if
    ''' none does.
    ''' </summary>
    Public Function GetFundTypeById(ByVal id As String) As Object
        For Each oFundType As FundType In oParams.fund_types.Values
            If oFundType.data.ContainsKey(id) Then Return oFundType.data(id)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Ordinal, case-insensitive comparison with the Comparison(Of Criteria) signature, so it can
    ''' be passed to List.Sort. "alpha" sorts before "Beta".
    ''' </summary>
    Public Function SortCriteriaNameAsc(ByVal x As Criteria, ByVal y As Criteria) As Integer
        Return String.Compare(x.name, y.name, StringComparison.OrdinalIgnoreCase)
    End Function
End Module
