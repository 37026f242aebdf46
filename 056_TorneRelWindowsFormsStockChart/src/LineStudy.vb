''' <summary>
''' Values are explicit and out of order. A new tool needs an unused number, because Visual
''' Basic accepts duplicate enum values without error.
''' </summary>
Public Enum LineStudy
    PointLine = 99
    TrendLine = 2
    Parellel = 98
    Horizontal = 97
    Remove = 96
    Ellipse = 0
    Rectangle = 1
    SpeedLine = 3
    FiboArc = 5
    FiboRet = 7
    FiboFan = 6
    FiboTime = 8
    Quadrant = 10
    GannFan = 4
    TironLevels = 9
    RaffRegress = 11
    ErrorChannel = 12
    BuyLine = 22
    SellLine = 23
    Text = 95
    FiboPro = 14
    FiboTimePro = 20
    FiboTimeRet = 21
    AndrewPitchFork = 15
    WaveNumber = 16
    WaveAB = 17
    Vertical = 18
    AnnoTationText = 19
    ' Other names that 069 (StockChart, Template, mdiPortal) uses: no tool (the -1 of
    ' CancelLineStudy), the speed lines, and the buy/sell horizontal trade lines.
    lnNone = -1
    NoLine = -1
    SpeedLines = SpeedLine
    TradeLine = BuyLine
    line_Order = BuyLine
    lnTradeLineBuyOrder = BuyLine
    Support = SellLine
    lnTradeLineSellOrder = SellLine
End Enum
