Namespace FundamantalRanking
    Public Enum ReportColumn
        Blank = 0
        Number = 1
        Symbol = 2
        Prev = 3
        Last = 4
        PercentChange = 5
        AsOfDate = 6
    End Enum
    ''' <summary>
    ''' Values run 0 to 3 in the same order as the period lengths 3M to 12M.
    ''' </summary>
    Public Enum enumPriod
        _3M = 0
        _6M = 1
        _9M = 2
        _12M = 3
    End Enum
    ''' <summary>
    ''' Only Blank is set explicitly, and each later member is one more, so Id is 1 and DateOf is 7.
    ''' </summary>
    Public Enum enumCol
        Blank = 0
        Id
        Symbol
        QCol1
        QCol2
        Change
        PercentChange
        DateOf
    End Enum
End Namespace
