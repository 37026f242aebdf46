' Shared enumerations for screening conditions: comparison operators with display text, compare
' kinds, list actions, three-state duplicate results, condition tabs and result columns.
Option Strict On

Imports System.ComponentModel

Public Enum enumOperators
    ''' <summary>
    ''' ToString gives the member name, so the operator symbols come from these Description
    ''' attributes.
    ''' </summary>
    <Description(">")> grater_than
    <Description(">=")> grater_than_or_equal_to
    <Description("<")> less_than
    <Description("<=")> less_than_or_equal_to
    <Description("=")> equal_to
    <Description("<>")> not_equal
    <Description("Between")> between
    <Description("Not Between")> not_between
End Enum

Public Enum enumCompareTypes
    special
    value
    pattern
End Enum

Public Enum enumAction
    none
    add
    replace
    remove
End Enum

Public Enum enumDuplicateResult
    ''' <summary>
    ''' Zero is the default, so an unset value reads as none.
    ''' </summary>
    none
    [True] = 1
    [False] = 2
End Enum

Public Enum enumConditionTabIndexs
    valuation
    fundamental
    performance
    charge_fee
End Enum

Public Enum enumCol
    none
    symbol
    fund_type
    nav
    return_percent
End Enum
