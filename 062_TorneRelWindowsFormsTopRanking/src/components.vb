''' <summary>
''' การจัดอันดับ
''' </summary>
Public Enum enumRankingType As Integer
    ''' <summary>
    ''' P/BV
    ''' </summary>
    PBV = 0

    ''' <summary>
    ''' Dividend Yield 
    ''' </summary>
    DividendYield = 1

    ''' <summary>
    ''' EPS 
    ''' </summary>
    EarningPerShare = 2

    ''' <summary>
    ''' P/E
    ''' </summary>
    PE = 3

    ' Other names used by 069 TopRanking
    Dividend = DividendYield
    EPS = EarningPerShare
End Enum

''' <summary>
''' Desc has the implicit value 0, so an unset or default sort type ranks stocks from highest to
''' lowest.
''' </summary>
Public Enum enumSortType As Integer
    ''' <summary>
    ''' มากไปน้อย
    ''' </summary>
    Desc

    ''' <summary>
    ''' น้อยไปมาก
    ''' </summary>
    Asc
End Enum
