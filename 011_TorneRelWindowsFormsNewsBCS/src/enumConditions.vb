' Defines four comparison kinds: less, greater, less-or-equal, greater-or-equal.
Option Strict On

Public Enum enumConditions
    LessThan
    GreaterThen
    LessEqual
    GreaterEqual
End Enum
