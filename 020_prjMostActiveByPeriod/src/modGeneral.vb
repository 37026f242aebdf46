' Declares two enums whose members count up from zero in declared order.
Option Explicit

#Region "Enum"

Public Enum MostActType
    Trade
    Volume
    Value
End Enum

Public Enum ColumnIndex
    Blank
    ''' <summary>
    ''' Symbol equals 1, because Blank takes 0.
    ''' </summary>
    Symbol
    Last
    Chg
End Enum


#End Region
