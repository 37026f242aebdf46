' Names integer column indexes, numbered consecutively upward from Blank at zero.
Option Explicit On
Option Strict On

Public Enum idxCol As Integer
    ''' <summary>
    ''' Later members count up by one, so AsofDate equals 7.
    ''' </summary>
    Blank = 0
    Number
    Symbol
    PChg
    NetProfit
    NetProfitQ
    NetProfitQNow
    AsofDate
End Enum
