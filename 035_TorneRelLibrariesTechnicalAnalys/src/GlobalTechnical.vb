''' <summary>
''' Holds a catalog of indicator groups and a factory that turns an indicator symbol into a
''' calculator object. The constructor runs Initialize, which builds twenty IndicatorGroupProperty
''' objects in a fixed order. It numbers them from the list's running count and fills each one
''' through AddIndicator with a display name, a symbol and a Boolean flag. GetTechnical is shared
''' and reads nothing from that list: it uppercases the symbol, strips dots, and returns a new
''' instance of the matching Technical type, or Nothing when no case matches. The symbol strings are
''' the only link between the two parts, so a symbol added to the catalog also needs a matching case
''' in GetTechnical before it can be created.
''' </summary>
Public Class GlobalTechnical

    ''' <summary>
    ''' The group list is a public field, so callers can read it, reorder it or add to it directly.
    ''' Initialize derives each new group's ID from this list's Count at the moment of adding. Any
    ''' entries already present, whether added by a caller or by an earlier Initialize run,
    ''' therefore shift the IDs of the groups added next.
    ''' </summary>
    Public TechnicalGroups As New List(Of IndicatorGroupProperty)
    ''' <summary>
    ''' Running Initialize here means the catalog is already filled when New returns. After a plain
    ''' construction the list holds twenty groups with IDs 1 through 20, and callers need no
    ''' separate setup call.
    ''' </summary>
    Public Sub New()
        Initialize()
    End Sub
    ''' <summary>
    ''' Initialize appends and never clears. The constructor already calls it, so a second call
    ''' adds another copy of every group. Those copies get IDs continuing from the current
    ''' count, for example 21 onward after 20 groups.
    ''' </summary>
    Public Sub Initialize()
        ' One variable is reused for all twenty groups. Each block assigns it a brand-new
        ' IndicatorGroupProperty before filling it. The list keeps its own references, so
        ' reassigning the variable does not disturb groups that were already added.
        Dim groupProp As IndicatorGroupProperty

        ' Inside this outer With, a bare ".Add" targets TechnicalGroups. The nested With blocks
        ' below change what a leading dot means, so any member of the list itself must be written
        ' out in full inside them.
        With TechnicalGroups
            ' A fresh object per block is needed because the list stores references. If this New
            ' were dropped and the previous object were reused, the next Add would put the same
            ' object into the list twice. The renaming and extra AddIndicator calls would also
            ' change the group that is already stored.
            groupProp = New IndicatorGroupProperty()
            With groupProp
                .IndicatorGroupName = "Band Indicators"
                ' The name TechnicalGroups is written out in full here because, inside "With
                ' groupProp", a bare ".Count" would refer to groupProp rather than the list. The
                ' ID is set before the Add further down. For this first group, Count is 0, so the
                ' ID is 0 + 1 = 1, and after the Add the group sits at index 0. Moving the Add
                ' above this line would shift every ID up by one.
                .IndicatorGroupID = TechnicalGroups.Count + 1
                ' Each call passes a display name, a symbol and a Boolean flag. The symbol is the
                ' key that GetTechnical matches after uppercasing it and removing dots. The
                ' display name is free text, so two entries may read alike as long as their
                ' symbols differ.
                .AddIndicator("Alligator", "ALG", True)
                .AddIndicator("Bollinger", "BB", True)
                .AddIndicator("Bollinger Band Width", "BBW", False)
                .AddIndicator("Bollinger Percent B", "BB_PERCENT_B", False)
                .AddIndicator("Donchian Channel", "DC", False)
                .AddIndicator("HighLow", "HL", False)
                .AddIndicator("Keltner Channel", "KC", False)
                .AddIndicator("Moving Average Envelop", "ENV", True)
                .AddIndicator("Projection Band", "PB", False)
            End With
            ' The group is appended only after all its indicators are added. After a fresh
            ' construction, each group's ID is therefore one more than its index in the list.
            .Add(groupProp)

            groupProp = New IndicatorGroupProperty()
            With groupProp
                ' This group is separate from "Candle Patterns" near the end of Initialize. Being
                ' second, it gets ID 2 (Count 1 + 1), while the plural group gets ID 18. Code
                ' looking groups up by name must match the exact text, including the trailing "s".
                .IndicatorGroupName = "Candle Pattern"
                .IndicatorGroupID = TechnicalGroups.Count + 1
                .AddIndicator("TD Sequential Rules", "TD", False)
            End With
            .Add(groupProp)

            groupProp = New IndicatorGroupProperty()
            With groupProp
                .IndicatorGroupName = "General Indicators"
                ' The General group is third, so it receives ID 3 here: two groups are already in
                ' the list, and 2 + 1 = 3.
                .IndicatorGroupID = TechnicalGroups.Count + 1
                .AddIndicator("Accumulate", "ACCUM", False)
                .AddIndicator("Advance/Decline Line", "ADLINE", False)
                .AddIndicator("Advance/Decline Line Breadth", "ADLINEB", False)
                .AddIndicator("Advance/Decline Line Value", "ADLINEV", False)
                .AddIndicator("Advance/Decline Ratio", "ADRATIO", False)
                .AddIndicator("Advance/Decline Issues", "ADIS", False)
                .AddIndicator("Fractals", "FRACTALS", False)
                .AddIndicator("High High Value", "HHV", False)
                .AddIndicator("High Minus Low", "HML", False)
                .AddIndicator("Low Low Value", "LLV", False)
                .AddIndicator("Median Price", "MDP", False)
                .AddIndicator("Price Rate Of Change", "PROC", True)
                ' The "STD" symbol here is a different key from "SD" under Mutual Funds
                ' Indicators, even though the display names differ only in the case of one letter.
                ' GetTechnical maps the two to different classes, TechnicalSTD and TechnicalSD.
                .AddIndicator("Standard deviation", "STD", True)
                .AddIndicator("Typical Price", "TYP", False)
                .AddIndicator("Volume Rate Of Change", "VROC", False)
                .AddIndicator("Weighted Close", "WC", False)
                .AddIndicator("Average OHLC Price", "AVGOHLC", False)
                .AddIndicator("%Premium", "PREMIUM", False)
                .AddIndicator("%Fluct", "PFLUCT", False)
                .AddIndicator("Average HL Price", "AVGHL", False)
                .AddIndicator("Average OC Price", "AVGOC", False)
                .AddIndicator("Horizontal High Period", "HHP", False)
                .AddIndicator("Horizontal Low Period", "HLP", False)
                ' The "ZIGZAG" symbol is distinct from "ZIGZAG_EFIN" in the eFin group.
                ' GetTechnical matches whole strings, so each symbol has its own case and creates
                ' a different class.
                .AddIndicator("ZIGZAG", "ZIGZAG", False)
            End With
            .Add(groupProp)

            groupProp = New IndicatorGroupProperty()
            With groupProp
                .IndicatorGroupName = "Index Indicators"
                ' Index Indicators is the fourth group, so its ID is 4 (three groups already
                ' added, 3 + 1 = 4).
                .IndicatorGroupID = TechnicalGroups.Count + 1
                .AddIndicator("Accumulative Swing", "ACCS", False)
                .AddIndicator("Accumulation Distribution Line", "ACCDL", False)
                .AddIndicator("Bear Power", "BEAR_P", False)
                .AddIndicator("Bull Power", "BULL_P", False)
                .AddIndicator("Chaikin Money Flow", "CMF", False)
                .AddIndicator("Commodity Channel Index", "CCI", False)
                .AddIndicator("Compare Relative Strength", "CRS", True)
                .AddIndicator("Cumulative Volume Index", "CVI", False)
                .AddIndicator("Intraday Intensity Index", "III", False)
                .AddIndicator("Mass Index", "MASS", False)
                .AddIndicator("Money Flow", "MOF", False)
                .AddIndicator("Negative Volume", "NEGV", True)
                .AddIndicator("On Balance Volume", "OBV", True)
                .AddIndicator("Performance", "PERF", True)
                .AddIndicator("Pivot Points Level", "PIVOT", True)
                .AddIndicator("Positive Volume", "POST", True)
                .AddIndicator("Price Volume Trend", "PVT", True)
                .AddIndicator("QSTICK EMA", "QSTICK_EMA", False)
                .AddIndicator("QSTICK SMA", "QSTICK_SMA", False)
                .AddIndicator("Relative Strength Index", "RSI", True)
                .AddIndicator("Stochastic Momentum", "STOM", False)
                .AddIndicator("Swing Index", "SWG", False)
                .AddIndicator("Trade Volume", "TV", True)
                .AddIndicator("Ulcer Index", "UL", False)
            End With
            .Add(groupProp)

            groupProp = New IndicatorGroupProperty()
            With groupProp
                .IndicatorGroupName = "Linear Regession Indicators"
                ' Linear Regression is the fifth group and gets ID 5. The group name string is
                ' stored exactly as written, so any caller comparing against it must use the same
                ' spelling.
                .IndicatorGroupID = TechnicalGroups.Count + 1
                .AddIndicator("LinearRegression Forecast", "FORC", True)
                .AddIndicator("LinearRegression Intercept", "ITCP", True)
                .AddIndicator("LinearRegression RSquared", "SQAR", True)
                .AddIndicator("LinearRegression Slope", "SLOP", True)
            End With
            .Add(groupProp)

            groupProp = New IndicatorGroupProperty()
            With groupProp
                .IndicatorGroupName = "Moving Average Indicators"
                ' Moving Average Indicators is the sixth group and gets ID 6 from Count 5 + 1.
                .IndicatorGroupID = TechnicalGroups.Count + 1
                .AddIndicator("Bands Moving Average", "BMAV", True)
                .AddIndicator("Exponential Moving Average", "EMAV", True)
                .AddIndicator("Simple Moving Average", "SMAV", True)
                .AddIndicator("Simple Moving Average Smooth", "SMAV_SMOOTH", True)
                .AddIndicator("Moving Average Smooth", "SMOOTH", True)
                .AddIndicator("Hull Moving Average", "HMAV", True)
                .AddIndicator("Ichimoku Kinko Hyo", "ICHIMOKU", False)
                .AddIndicator("TimeSeries Moving Average", "TSMAV", True)
                .AddIndicator("Triangular Moving Average", "TAMAV", True)
                .AddIndicator("Variable Index Dynamic Average", "VIDYA", True)
                .AddIndicator("Variable Moving Average", "VMAV", True)
                .AddIndicator("Welles Wilder Smoothing", "WWS", True)
                .AddIndicator("Modified Moving Average", "MMAV", True)
                .AddIndicator("Weight Moving Average", "WMAV", True)
            End With
            .Add(groupProp)

            groupProp = New IndicatorGroupProperty()
            With groupProp
                .IndicatorGroupName = "Oscillator Indicators"
                ' Oscillator Indicators is the seventh group and gets ID 7. With over forty
                ' entries, it is the largest group built here.
                .IndicatorGroupID = TechnicalGroups.Count + 1
                .AddIndicator("Accerelation", "ACC", True)
                .AddIndicator("Accelerator/Decelerator Oscillator", "AC", False)
                .AddIndicator("Aroon Up/Down", "AROON", False)
                .AddIndicator("Aroon Oscillator", "AROONO", False)
                .AddIndicator("Average Directional Movement Index", "ADX", False)
                .AddIndicator("Average TrueRange", "ATR", False)
                .AddIndicator("Awesome Oscillator", "AO", False)
                .AddIndicator("Chaikin Volatility Oscillator", "CVO", False)
                .AddIndicator("Chande Momentum Oscillator", "CMO", True)
                .AddIndicator("Coppock Curve", "CPC", False)
                .AddIndicator("Detrended Price Oscillator", "DPO", True)
                .AddIndicator("Directional Movement Index DI+", "DIP", False)
                .AddIndicator("Directional Movement Index DI-", "DIN", False)
                .AddIndicator("Directional Movement Index DX", "DX", False)
                .AddIndicator("Directional Movement Oscillator", "DIO", False)
                .AddIndicator("Double MACD", "D_MACD", False)
                .AddIndicator("Ease Of Movement", "EOM", False)
                .AddIndicator("Fisher Transform", "FT", False)
                .AddIndicator("Gator Oscillator", "GO", False)
                .AddIndicator("MACD", "MACD", False)
                .AddIndicator("MACD Oscillator", "MACDO", False)
                ' The catalog lists "MACDIH" only. GetTechnical also accepts "MACDH" and "MACDOH",
                ' which create TechnicalMACD and TechnicalMACDO, the same classes as "MACD" and
                ' "MACDO". Those two extra keys are never offered through this list.
                .AddIndicator("MACD With Hist", "MACDIH", False)
                .AddIndicator("Moving Average Oscillator", "MAVO", False)
                .AddIndicator("Momentum", "MOM", True)
                .AddIndicator("Parabolic", "PRAB", False)
                .AddIndicator("Percentage Price Oscillator", "PPO", False)
                .AddIndicator("Percentage Volume Oscillator", "PVO", False)
                .AddIndicator("Price Oscillator", "PRO", True)
                .AddIndicator("Projection Oscillator", "PBO", False)
                .AddIndicator("Rainbow Oscillator", "RBO", False)
                .AddIndicator("Stochastics Oscillator", "STO", False)
                .AddIndicator("Fast Stochastics Oscillator", "FSTO", False)
                .AddIndicator("Slow Stochastics Oscillator", "SSTO", False)
                .AddIndicator("Modified Stochastics Oscillator", "MSTO", False)
                .AddIndicator("TRIX", "TRIX", True)
                .AddIndicator("TrueRange", "TR", False)
                .AddIndicator("The Squeeze", "SQUEEZE", False)
                .AddIndicator("The Zone", "THEZONE", True)
                .AddIndicator("Ultimate Oscillator", "ULO", False)
                .AddIndicator("Variable Accumulation/Distribution", "VAD", False)
                .AddIndicator("Vertical Horizontal Filter", "VHF", True)
                ' The display name contains two spaces between its words. Name matching elsewhere
                ' would need that exact text, while GetTechnical depends only on the "VOLO"
                ' symbol.
                .AddIndicator("Volume  Oscillator", "VOLO", False)
                .AddIndicator("Williams' %R", "WILLR", False)
                .AddIndicator("Williams’ Accumulation/Distribution", "WLAD", False)
            End With
            .Add(groupProp)

            groupProp = New IndicatorGroupProperty()
            With groupProp
                .IndicatorGroupName = "Simulate Indicators"
                ' Simulate Indicators is the eighth group and gets ID 8. Its symbols keep their
                ' underscores, such as "SIM_RSI", and GetTechnical matches them with the
                ' underscore included.
                .IndicatorGroupID = TechnicalGroups.Count + 1
                .AddIndicator("Simulate Average Directional Movement Index", "SIM_ADX", False)
                .AddIndicator("Simulate Exponential Moving Average", "SIM_EMAV", True)
                .AddIndicator("Simulate Exponential/Simple Moving Average", "SIM_ESMAV", True)
                .AddIndicator("Simulate Weight/Simple Moving Average", "SIM_WSMAV", True)
                .AddIndicator("Simulate Weight/Exponential Moving Average", "SIM_WEMAV", True)
                .AddIndicator("Simulate Fast Stochastics Oscillator", "SIM_FSTO", False)
                .AddIndicator("Simulate Moving Average Convergence / Divergence", "SIM_MACD", False)
                .AddIndicator("Simulate Parabolic", "SIM_PRAB", False)
                .AddIndicator("Simulate Relative Strength Index", "SIM_RSI", True)
                .AddIndicator("Simulate Simple Moving Average", "SIM_SMAV", True)
                .AddIndicator("Simulate Relative Strength Index/Simple Moving Average", "SIM_RSISMAV", False)
                .AddIndicator("Simulate Slow Stochastics Oscillator", "SIM_SSTO", False)
                .AddIndicator("Simulate Williams' %R", "SIM_WILLR", False)
            End With
            .Add(groupProp)

            groupProp = New IndicatorGroupProperty()
            With groupProp
                .IndicatorGroupName = "Miscellaneous"
                ' Miscellaneous is the ninth group, so Count is 8 at this point and the ID is 9.
                .IndicatorGroupID = TechnicalGroups.Count + 1
                .AddIndicator("Overbought Level", "OBL", False)
                .AddIndicator("Oversold Level", "OSL", False)
                .AddIndicator("Previous Value Line", "PREV", False)
                .AddIndicator("Percent Change", "PCHG", False)
                .AddIndicator("Value Line", "VLINE", False)
            End With
            .Add(groupProp)

            groupProp = New IndicatorGroupProperty()
            With groupProp
                .IndicatorGroupName = "Data"
                ' Data is the tenth group and gets ID 10. Several symbols in it use mixed case.
                ' That works with GetTechnical because the factory uppercases the symbol before
                ' comparing.
                .IndicatorGroupID = TechnicalGroups.Count + 1
                .AddIndicator("Average Price", "AVG", False)
                .AddIndicator("Cumulative Volume", "CVL", False)
                .AddIndicator("%Dividend", "DIVIDEND", False)
                ' "OpenInt" is stored in mixed case. GetTechnical turns it into "OPENINT", which
                ' is the key it checks, and returns a TechnicalOpenInt. The stored symbol stays
                ' mixed case for anything else that reads it from the catalog.
                .AddIndicator("Open Interest", "OpenInt", False)
                .AddIndicator("Summary Open Interest", "SUM_OPENINT", False)
                .AddIndicator("Settlement Price", "Settle", False)
                ' "BS_Vol" uppercases to "BS_VOL". The underscore survives because GetTechnical
                ' removes only dots, so this matches the "BS_VOL" case and yields
                ' TechnicalBuySellVolume.
                .AddIndicator("Buy/Sell Volume", "BS_Vol", False)
                .AddIndicator("Volume", "VOL", False)
                .AddIndicator("Value", "VAL", False)
                .AddIndicator("PE", "PE", False)
                .AddIndicator("PBV", "PBV", False)
                .AddIndicator("Advances", "ADV", False)
                .AddIndicator("Declines", "DEC", False)
                .AddIndicator("BASIS", "BASIS", False)
                .AddIndicator("%BASIS", "PBASIS", False)
                .AddIndicator("Net Buy/Sell Volume", "NBSV", False)
            End With
            .Add(groupProp)

            groupProp = New IndicatorGroupProperty()
            With groupProp
                .IndicatorGroupName = "Fund Flow"
                ' Fund Flow is the eleventh group and gets ID 11. Its realized and unrealized
                ' profit display names contain a double space before the parenthesis; the symbols
                ' do not.
                .IndicatorGroupID = TechnicalGroups.Count + 1
                .AddIndicator("Cost Avg Foreign", "COSTAVG_F", False)
                .AddIndicator("Cost Avg Local", "COSTAVG_C", False)
                .AddIndicator("Cost Avg Proprietary", "COSTAVG_B", False)
                .AddIndicator("Cost Avg Institutions", "COSTAVG_I", False)
                .AddIndicator("NVDR(Vol)", "NVDR", False)
                .AddIndicator("NVDR(Val)", "NVDR_VAL", False)
                ' "NVDRAvgPrice" is another mixed-case symbol. It is matched in GetTechnical as
                ' "NVDRAVGPRICE".
                .AddIndicator("NVDR Average Price", "NVDRAvgPrice", False)
                .AddIndicator("NVDR Trade Value", "NVDR_TRADE_VAL", False)
                .AddIndicator("%NVDR Trade Value", "PNVDR_TRADE_VAL", False)
                .AddIndicator("%NVDR Trade Volume", "PNVDR_TRADE_VOL", False)
                .AddIndicator("Realized Profit  (M฿) Foreign", "RP_F", False)
                .AddIndicator("Realized Profit  (M฿) Local", "RP_C", False)
                .AddIndicator("Realized Profit  (M฿) Proprietary", "RP_B", False)
                .AddIndicator("Realized Profit  (M฿) Institutions", "RP_I", False)
                .AddIndicator("UnRealized Profit  (M฿) Foreign", "URP_F", False)
                .AddIndicator("UnRealized Profit  (M฿) Local", "URP_C", False)
                .AddIndicator("UnRealized Profit  (M฿) Proprietary", "URP_B", False)
                .AddIndicator("UnRealized Profit  (M฿) Institutions", "URP_I", False)
            End With
            .Add(groupProp)

            groupProp = New IndicatorGroupProperty()
            With groupProp
                .IndicatorGroupName = "Fund Flow - TFEX"
                ' Fund Flow - TFEX is the twelfth group, so its ID is 12.
                .IndicatorGroupID = TechnicalGroups.Count + 1
                .AddIndicator("Cost Avg TXIUF", "COSTAVG_TXIUF", False)
                .AddIndicator("Cost Avg TXIUC", "COSTAVG_TXIUC", False)
                .AddIndicator("Cost Avg TXIUI", "COSTAVG_TXIUI", False)
                .AddIndicator("Realized Profit TXIUF", "RP_TXIUF", False)
                .AddIndicator("Realized Profit TXIUC", "RP_TXIUC", False)
                .AddIndicator("Realized Profit TXIUI", "RP_TXIUI", False)
                .AddIndicator("UnRealized Profit TXIUF", "URP_TXIUF", False)
                .AddIndicator("UnRealized Profit TXIUC", "URP_TXIUC", False)
                .AddIndicator("UnRealized Profit TXIUI", "URP_TXIUI", False)
            End With
            .Add(groupProp)

            groupProp = New IndicatorGroupProperty()
            With groupProp
                .IndicatorGroupName = "Fundamental"
                ' Fundamental is the thirteenth group and gets ID 13.
                .IndicatorGroupID = TechnicalGroups.Count + 1
                .AddIndicator("Trailing EPS", "T_EPS", False)
                .AddIndicator("Book Value Per Share", "BVS", False)
                .AddIndicator("BVS GROWTH %", "BVSG", False)
                .AddIndicator("Expect Price P/E", "EXPE", False)
                .AddIndicator("Expect Price P/E(SET)", "EXPE_MARKET", False)
                .AddIndicator("Expect Price P/E(INDUSTRY)", "EXPE_INDUS", False)
                .AddIndicator("Expect Price P/E(SECTOR)", "EXPE_SECTOR", False)
                .AddIndicator("Expect Price P/E Bands", "EXPE_BAND", False)
                .AddIndicator("Expect Price PBV", "EXPBV", False)
                .AddIndicator("Expect Price PBV(SET)", "EXPBV_MARKET", False)
                .AddIndicator("Expect Price PBV(INDUSTRY)", "EXPBV_INDUS", False)
                .AddIndicator("Expect Price PBV(SECTOR)", "EXPBV_SECTOR", False)
                .AddIndicator("Expect Price PBV Bands", "EXPBV_BAND", False)
                .AddIndicator("F-Score", "FSCORE", False)
                .AddIndicator("G-Score", "GSCORE", False)
                .AddIndicator("Trailing EPS GROWTH %", "T_EPSG", False)
            End With
            .Add(groupProp)

            groupProp = New IndicatorGroupProperty()
            With groupProp
                .IndicatorGroupName = "Mutual Funds Indicators"
                ' Mutual Funds Indicators is the fourteenth group and gets ID 14.
                .IndicatorGroupID = TechnicalGroups.Count + 1
                .AddIndicator("Alpha", "ALPHA", False)
                .AddIndicator("Beta", "BETA", False)
                .AddIndicator("Down Capture", "DCT", False)
                .AddIndicator("Downside Deviation", "DD", False)
                .AddIndicator("Excess Return", "ER", False)
                .AddIndicator("Information Ratio", "INFOR", False)
                .AddIndicator("Kurtosis", "KTS", False)
                .AddIndicator("Maximum Drawdown", "MXD", False)
                .AddIndicator("Omega", "OMG", False)
                .AddIndicator("Pain Index", "PI", False)
                .AddIndicator("Pain Ratio", "PR", False)
                .AddIndicator("R-Square", "RSQ", False)
                .AddIndicator("Sharp Ratio", "SHR", False)
                .AddIndicator("Skewness", "SKN", False)
                .AddIndicator("Sortino Ratio", "STR", False)
                .AddIndicator("Standard Deviation", "SD", False)
                .AddIndicator("Up Capture", "UCAP", False)
                .AddIndicator("Value at Risk", "VAR", False)
            End With
            .Add(groupProp)

            groupProp = New IndicatorGroupProperty()
            With groupProp
                .IndicatorGroupName = "eFin Indicators"
                ' eFin Indicators is the fifteenth group and gets ID 15.
                .IndicatorGroupID = TechnicalGroups.Count + 1
                .AddIndicator("Return of Probability", "ROP", False)
                .AddIndicator("Simulate of ROP", "SIM_ROP", False)
                .AddIndicator("Pchg High/Prev Close", "PHPC", False)
                .AddIndicator("Pchg Low/Prev Close", "PLPC", False)
                .AddIndicator("Pchg HighLow/Prev Close", "PHLPC", False)
                .AddIndicator("Forecast Price Swing", "FPS", False)
                .AddIndicator("ZIGZAG (eFin)", "ZIGZAG_EFIN", False)
            End With
            .Add(groupProp)

            groupProp = New IndicatorGroupProperty()
            With groupProp
                .IndicatorGroupName = "News"
                ' News is the sixteenth group and gets ID 16.
                .IndicatorGroupID = TechnicalGroups.Count + 1
                .AddIndicator("News", "NEWS", False)
                .AddIndicator("Hotnews", "HOTNEWS", False)
                .AddIndicator("Exclusive", "EXCLUSIVE", False)
            End With
            .Add(groupProp)

            groupProp = New IndicatorGroupProperty()
            With groupProp
                .IndicatorGroupName = "IRPlus"
                ' IRPlus is the seventeenth group and gets ID 17. It holds a single indicator.
                .IndicatorGroupID = TechnicalGroups.Count + 1
                .AddIndicator("Activity", "ACTIVITY", False)
            End With
            .Add(groupProp)

            groupProp = New IndicatorGroupProperty()
            With groupProp
                .IndicatorGroupName = "Candle Patterns"
                ' Candle Patterns is the eighteenth group and gets ID 18. It is distinct from
                ' "Candle Pattern", which got ID 2.
                .IndicatorGroupID = TechnicalGroups.Count + 1
                .AddIndicator("Bearish Engulfing", "BEAR_ENGULF", False)
                .AddIndicator("Bullish Engulfing", "BULL_ENGULF", False)
                .AddIndicator("Dark Clound Cover", "DARK_CLOUD", False)
                .AddIndicator("Hammer", "HAMMER", False)
                .AddIndicator("Hanging Man", "HANGING", False)
            End With
            .Add(groupProp)

            groupProp = New IndicatorGroupProperty()
            With groupProp
                .IndicatorGroupName = "Indicator Custom"
                ' Indicator Custom is the nineteenth group and gets ID 19.
                .IndicatorGroupID = TechnicalGroups.Count + 1
                .AddIndicator("Indicator Maker", "IC", False)
            End With
            .Add(groupProp)

            groupProp = New IndicatorGroupProperty()
            With groupProp
                .IndicatorGroupName = "Indicator Expert"
                ' Indicator Expert is the last group built, with ID 20 from Count 19 + 1. After a
                ' single Initialize the list therefore holds exactly twenty groups.
                .IndicatorGroupID = TechnicalGroups.Count + 1
                .AddIndicator("Indicator Expert Consult", "IEC", False)
            End With
            .Add(groupProp)
        End With

    End Sub

    ''' <summary>
    ''' A shared method that builds a new calculator on each call. It does not depend on
    ''' TechnicalGroups, so it works without any GlobalTechnical instance.
    ''' </summary>
    Public Shared Function GetTechnical(ByVal Symbol As String) As Technical
        ' Starting from Nothing means an unmatched symbol falls through the Select Case and is
        ' returned as Nothing. Callers must check the result before using it.
        Dim retVal As Technical = Nothing

        ' The symbol is uppercased and has every dot removed before matching, and only those two
        ' changes are made. For example, "sim_rsi" becomes "SIM_RSI" and matches. "rsi.", ".RSI"
        ' and "R.S.I" all become "RSI". "Sim.RSI" becomes "SIMRSI", which matches no case because
        ' the underscore form is required. Only the first matching Case runs.
        Select Case UCase(Symbol).Replace(".", "")
            ' Each branch constructs a new object, so two calls with the same symbol return
            ' separate instances and share no state through this method. Every type created here
            ' must be assignable to Technical for the assignment to compile.
            Case "BB"
                retVal = New TechnicalBB()
            Case "HL"
                retVal = New TechnicalHL()
            Case "ENV"
                retVal = New TechnicalENV
            Case "KC"
                retVal = New TechnicalKC()
            Case "TD"
                retVal = New TechnicalTD()

            Case "ADLINE"
                retVal = New TechnicalADLINE()
            Case "ADLINEB"
                retVal = New TechnicalADLINEB()
            Case "ADLINEV"
                retVal = New TechnicalADLINEV()
            Case "ADRATIO"
                retVal = New TechnicalADRATIO()
            Case "ADIS"
                retVal = New TechnicalADIS()

            Case "MDP"
                retVal = New TechnicalMDP()
            Case "PROC"
                retVal = New TechnicalPROC()
            Case "STD"
                retVal = New TechnicalSTD()
            Case "TYP"
                retVal = New TechnicalTYP()
            Case "VROC"
                retVal = New TechnicalVROC()
            Case "WC"
                retVal = New TechnicalWC()

            Case "AVGOHLC"
                retVal = New TechnicalAVGOHLC()

            Case "PREMIUM"
                retVal = New TechnicalPREMIUM()

            Case "ACCUM"
                retVal = New TechnicalACCUM()

            Case "BBW"
                retVal = New TechnicalBBW()
            Case "HML"
                retVal = New TechnicalHML()
            Case "HHV"
                retVal = New TechnicalHHV()
            Case "LLV"
                retVal = New TechnicalLLV()
            Case "PFLUCT"
                retVal = New TechnicalPFLUCT()
            Case "AVGHL"
                retVal = New TechnicalAVGHL()
            Case "AVGOC"
                retVal = New TechnicalAVGOC()
            Case "HHP"
                retVal = New TechnicalHHP()
            Case "HLP"
                retVal = New TechnicalHLP()
            Case "AVG"
                ' The class name does not always follow the symbol. "AVG" creates
                ' TechnicalAVGPrice, so searching for "TechnicalAVG" would not find the target.
                retVal = New TechnicalAVGPrice()
            Case "VOL"
                retVal = New TechnicalVolume
            ' The catalog stores this key as "BS_Vol". The case here is written in uppercase
            ' because the input has already been uppercased.
            Case "BS_VOL"
                retVal = New TechnicalBuySellVolume
            Case "VAL"
                retVal = New TechnicalValue
            ' "OpenInt" from the catalog arrives here as "OPENINT". A mixed-case label written
            ' here would never match, since the compared value is always uppercase after
            ' normalization.
            Case "OPENINT"
                retVal = New TechnicalOpenInt()
            Case "SETTLE"
                retVal = New TechnicalSettle()
            Case "PE"
                retVal = New TechnicalPE()
            Case "PBV"
                retVal = New TechnicalPBV()
            Case "ADV"
                retVal = New TechnicalADV()
            Case "DEC"
                retVal = New TechnicalDEC()
            Case "NVDR"
                retVal = New TechnicalNVDR()
            Case "NVDR_VAL"
                retVal = New TechnicalNVDR_VAL()
            ' This is the uppercased form of the catalog's "NVDRAvgPrice". The created class keeps
            ' the mixed-case spelling in its name.
            Case "NVDRAVGPRICE"
                retVal = New TechnicalNVDRAvgPrice()
            Case "BASIS"
                retVal = New TechnicalBasis()
            Case "PBASIS"
                retVal = New TechnicalPBasis()
            Case "ACCS"
                retVal = New TechnicalACCS
            Case "CCI"
                retVal = New TechnicalCCI()
            Case "CMF"
                retVal = New TechnicalCMF()
            Case "CRS"
                retVal = New TechnicalCRS()
            Case "MASS"
                retVal = New TechnicalMASS()
            Case "MOF"
                retVal = New TechnicalMOF()
            Case "NEGV"
                retVal = New TechnicalNEGV()
            Case "OBV"
                retVal = New TechnicalOBV()
            Case "PERF"
                retVal = New TechnicalPERF()
            Case "POST"
                retVal = New TechnicalPOST
            Case "PVT"
                retVal = New TechnicalPVT()
            Case "RSI"
                retVal = New TechnicalRSI()
            Case "STOM"
                retVal = New TechnicalSTOM()
            Case "SWG"
                retVal = New TechnicalSWG()
            Case "TV"
                retVal = New TechnicalTV()
            Case "FORC"
                retVal = New TechnicalFORC()
            Case "ITCP"
                retVal = New TechnicalITCP()
            Case "SLOP"
                retVal = New TechnicalSLOP()
            Case "SQAR"
                retVal = New TechnicalSQAR()
            Case "EMAV"
                retVal = New TechnicalEMAV()
            Case "MMAV"
                retVal = New TechnicalMMAV
            Case "SMAV"
                retVal = New TechnicalSMAV
            Case "TAMAV"
                retVal = New TechnicalTAMAV()
            Case "TSMAV"
                retVal = New TechnicalTSMAV()
            Case "VIDYA"
                retVal = New TechnicalVIDYA
            Case "VMAV"
                retVal = New TechnicalVMAV()
            Case "WMAV"
                retVal = New TechnicalWMAV
            Case "WWS"
                retVal = New TechnicalWWS()
            Case "ACC"
                retVal = New TechnicalACC()
            Case "ADX"
                retVal = New TechnicalADX()
            Case "ATR"
                retVal = New TechnicalATR()
            Case "CMO"
                retVal = New TechnicalCMO()
            Case "CVO"
                retVal = New TechnicalCVO()
            Case "DPO"
                retVal = New TechnicalDPO()
            Case "DIN"
                retVal = New TechnicalDIN
            Case "DIP"
                retVal = New TechnicalDIP
            Case "DX"
                retVal = New TechnicalDX()
            Case "EOM"
                retVal = New TechnicalEOM()
            Case "FSTO"
                retVal = New TechnicalFSTO()
            Case "MACD"
                retVal = New TechnicalMACD()
            Case "MACDO"
                retVal = New TechnicalMACDO()
            ' "MACDOH" is accepted as an extra key for the same class as "MACDO". Both produce a
            ' TechnicalMACDO, and nothing in this factory tells the two apart afterwards.
            Case "MACDOH"
                retVal = New TechnicalMACDO()
            ' "MACDH" likewise yields the same TechnicalMACD type as "MACD". The catalog offers
            ' neither "MACDH" nor "MACDOH".
            Case "MACDH"
                retVal = New TechnicalMACD
            Case "MACDIH"
                retVal = New TechnicalMACDIH
            Case "MOM"
                retVal = New TechnicalMOM()
            Case "MSTO"
                retVal = New TechnicalMSTO()
            Case "PRAB"
                retVal = New TechnicalPRAB()
            Case "PRO"
                retVal = New TechnicalPRO()
            Case "SSTO"
                retVal = New TechnicalSSTO()
            Case "STO"
                retVal = New TechnicalSTO()
            Case "TRIX"
                retVal = New TechnicalTRIX()
            Case "TR"
                retVal = New TechnicalTR()
            Case "ULO"
                retVal = New TechnicalULO()
            Case "VAD"
                retVal = New TechnicalVAD()
            Case "VHF"
                retVal = New TechnicalVHF()
            Case "VOLO"
                retVal = New TechnicalVOLO()
            Case "WILLR"
                retVal = New TechnicalWILLR()
            Case "WLAD"
                retVal = New TechnicalWLAD()
            ' The simulated indicator keys keep their underscores. Both "SIM_ADX" and "sim_adx"
            ' reach this branch, but "SIMADX" does not, even though the created class is named
            ' TechnicalSIMADX.
            Case "SIM_ADX"
                retVal = New TechnicalSIMADX()
            Case "SIM_MACD"
                retVal = New TechnicalSIMMACD
            Case "SIM_RSI"
                retVal = New TechnicalSIMRSI()
            Case "SIM_PRAB"
                retVal = New TechnicalSIMPRAB()
            Case "SIM_WILLR"
                retVal = New TechnicalSIMWILLR()

            Case "SIM_FSTO"
                retVal = New TechnicalSIMFSTO
            Case "SIM_SSTO"
                retVal = New TechnicalSIMSSTO
            Case "SIM_SMAV"
                retVal = New TechnicalSIMSMAV
            Case "SIM_EMAV"
                retVal = New TechnicalSIMEMAV
            Case "SIM_ESMAV"
                retVal = New TechnicalSIMESMAV
            Case "SIM_WSMAV"
                retVal = New TechnicalSIMWSMAV
            Case "SIM_WEMAV"
                retVal = New TechnicalSIMWEMAV
            Case "SIM_RSISMAV"
                retVal = New TechnicalSIMRSISMAV

            Case "OBL"
                retVal = New TechnicalOBL()
            Case "OSL"
                retVal = New TechnicalOSL()
            Case "PREV"
                retVal = New TechnicalPREV()
            Case "PCHG"
                retVal = New TechnicalPCHG()
            Case "VLINE"
                retVal = New TechnicalVLINE()

            Case "BVS"
                retVal = New TechnicalBVS()
            Case "T_EPS"
                retVal = New TechnicalT_EPS()
            Case "GSCORE"
                retVal = New TechnicalGSCORE()
            Case "FSCORE"
                retVal = New TechnicalFSCORE()
            Case "T_EPSG"
                ' The growth keys map to classes named differently from their symbols. "T_EPSG"
                ' creates TechnicalTEPS_GROWTH_PERCENT and "BVSG" creates
                ' TechnicalBVS_GROWTH_PERCENT.
                retVal = New TechnicalTEPS_GROWTH_PERCENT()
            Case "BVSG"
                retVal = New TechnicalBVS_GROWTH_PERCENT()
            Case "EXPE"
                ' Each "EXPE" and "EXPBV" key maps to a TechnicalEP_ class. The suffix of the key,
                ' such as _MARKET, _INDUS, _SECTOR or _BAND, carries over to the class name.
                retVal = New TechnicalEP_PE()
            Case "EXPE_MARKET"
                retVal = New TechnicalEP_PE_MARKET()
            Case "EXPE_INDUS"
                retVal = New TechnicalEP_PE_INDUS()
            Case "EXPE_SECTOR"
                retVal = New TechnicalEP_PE_SECTOR()
            Case "EXPBV"
                retVal = New TechnicalEP_PBV()
            Case "EXPBV_MARKET"
                retVal = New TechnicalEP_PBV_MARKET()
            Case "EXPBV_INDUS"
                retVal = New TechnicalEP_PBV_INDUS()
            Case "EXPBV_SECTOR"
                retVal = New TechnicalEP_PBV_SECTOR()
            Case "EXPE_BAND"
                retVal = New TechnicalEP_PE_BAND
            Case "EXPBV_BAND"
                retVal = New TechnicalEP_PBV_BAND
            Case "ROP"
                retVal = New TechnicalROP()

            Case "SIM_ROP"
                retVal = New TechnicalSIMROP()

            Case "PHPC"
                retVal = New TechnicalPHPC()
            Case "PLPC"
                retVal = New TechnicalPLPC()
            Case "PHLPC"
                retVal = New TechnicalPHLPC()
            Case "FPS"
                retVal = New TechnicalFPS()
            Case "NEWS"
                retVal = New TechnicalNEWS()
            Case "ACTIVITY"
                retVal = New TechnicalActivity()
            Case "HOTNEWS"
                retVal = New TechnicalHotnews()
            Case "EXCLUSIVE"
                retVal = New TechnicalExclusive()

            Case ".HAMMER"
                retVal = New TechnicalHammer()
            Case "BEAR_P"
                retVal = New TechnicalBEARP()
            Case "BULL_P"
                retVal = New TechnicalBULLP()

            Case "ALG"
                retVal = New TechnicalALG()
            Case "ZIGZAG"
                retVal = New TechnicalZIGZAG()
            Case "CVI"
                retVal = New TechnicalCVI()

            Case "SQUEEZE"
                retVal = New TechnicalSqueeze()
            Case "THEZONE"
                retVal = New TechnicalTheZone()
            Case "ZIGZAG_EFIN"
                retVal = New TechnicalZIGZAGEFIN()
            Case "FRACTALS"
                retVal = New TechnicalFractals()

            Case "PPO"
                retVal = New TechnicalPPO
            Case "PVO"
                retVal = New TechnicalPVO
            Case "HMAV"
                retVal = New TechnicalHMAV()
            Case "FT"
                ' "FT" creates TechnicalFISHER. The key comes from the catalog entry "Fisher
                ' Transform", not from the class name.
                retVal = New TechnicalFISHER()

            Case "ACCDL"
                retVal = New TechnicalACCDL()

            Case "PIVOT"
                retVal = New TechnicalPIVOT()

            ' "RBO" creates TechnicalRainbow, and "III" two cases below creates TechnicalII. Both
            ' are further examples where the key and the class name differ.
            Case "RBO"
                retVal = New TechnicalRainbow()

            Case "AROON"
                retVal = New TechnicalAROON()

            Case "III"
                retVal = New TechnicalII()
            Case "AROONO"
                retVal = New TechnicalAROONO()

            Case "UL"
                retVal = New TechnicalUL()

            Case "DC"
                retVal = New TechnicalDC()

            Case "CPC"
                retVal = New TechnicalCPC()
            Case "AO"
                retVal = New TechnicalAO()
            ' "SYMBOL" is a key that no catalog group lists. It can only be reached by passing
            ' that string to this method directly.
            Case "SYMBOL"
                retVal = New TechnicalSymbol()
            Case "QSTICK_EMA"
                retVal = New TechnicalQSTICK_EMA()
            Case "QSTICK_SMA"
                retVal = New TechnicalQSTICK_SMA()
            Case "BB_PERCENT_B"
                retVal = New TechnicalBBPB()
            Case "PB"
                retVal = New TechnicalPB()
            Case "PBO"
                retVal = New TechnicalPBO()
            Case "DIO"
                retVal = New TechnicalDIO()

            Case "SMAV_SMOOTH"
                retVal = New TechnicalSMAVSMOOTH()

            Case "SMOOTH"
                retVal = New TechnicalSMOOTH()
            Case "GO"
                retVal = New TechnicalGO()

            Case "ICHIMOKU"
                retVal = New TechnicalICHIMOKU()
            Case "BMAV"
                retVal = New TechnicalBMAV()
            Case "MAVO"
                retVal = New TechnicalMAVO()
            Case "D_MACD"
                retVal = New TechnicalDMACD()
            Case "BEAR_ENGULF"
                retVal = New TechnicalBearishEngulfing()
            Case "BULL_ENGULF"
                retVal = New TechnicalBullishEngulfing()
            Case "DARK_CLOUD"
                retVal = New TechnicalDarkCloud()
            ' This "HAMMER" case creates TechnicalHammer for the "HAMMER" symbol in the Candle
            ' Patterns group.
            Case "HAMMER"
                retVal = New TechnicalHammer()
            Case "HANGING"
                retVal = New TechnicalHanging()
            Case "IC"
                retVal = New TechnicalIC()
            Case "IEC"
                ' "IEC" creates TechnicalEC, which is named differently from its key.
                retVal = New TechnicalEC()

            Case "SUM_OPENINT"
                retVal = New TechnicalSumOpenInt()
            Case "NVDR_TRADE_VAL"
                retVal = New TechnicalNVDRTradeValue()
            Case "PNVDR_TRADE_VAL"
                retVal = New TechnicalPerNVDRTradeValue()
            Case "PNVDR_TRADE_VOL"
                retVal = New TechnicalPerNVDRTradeVolume()
            Case "COSTAVG_I"
                retVal = New TechnicalCostAVGLocalInstitutions()
            Case "COSTAVG_B"
                retVal = New TechnicalCostAVGProprietary()
            Case "COSTAVG_C"
                ' The catalog labels "COSTAVG_C" as "Local", while the class it creates is
                ' TechnicalCostAVGInvestor. The _C suffix is the same one used by "RP_C" and
                ' "URP_C", which create TechnicalRealizedProfitInvestors and
                ' TechnicalUnRealizedProfitInvestors.
                retVal = New TechnicalCostAVGInvestor()
            Case "COSTAVG_F"
                retVal = New TechnicalCostAVGForeign()

            Case "DIVIDEND"
                retVal = New TechnicalDividend()
            Case "CVL"
                retVal = New TechnicalCVL()
            Case "RP_F"
                retVal = New TechnicalRealizedProfitForeign()
            Case "RP_C"
                retVal = New TechnicalRealizedProfitInvestors()
            Case "RP_I"
                retVal = New TechnicalRealizedProfitInstitutions()
            Case "RP_B"
                retVal = New TechnicalRealizedProfitProp()
            Case "URP_F"
                retVal = New TechnicalUnRealizedProfitForeign()
            Case "URP_C"
                retVal = New TechnicalUnRealizedProfitInvestors()
            Case "URP_I"
                ' "URP_I" creates a class whose name is spelled "Institutuions". A search for the
                ' usual spelling of that word would miss it.
                retVal = New TechnicalUnRealizedProfitInstitutuions()
            Case "URP_B"
                retVal = New TechnicalUnRealizedProfitProp()
            Case "COSTAVG_TXIUC"
                retVal = New TechnicalCostAVGTXIUC()
            Case "COSTAVG_TXIUI"
                retVal = New TechnicalCostAVGTXIUI()
            Case "COSTAVG_TXIUF"
                retVal = New TechnicalCostAVGTXIUF()
            Case "RP_TXIUC"
                retVal = New TechnicalRealizedProfitTXIUC()
            Case "RP_TXIUF"
                retVal = New TechnicalRealizedProfitTXIUF()
            Case "RP_TXIUI"
                retVal = New TechnicalRealizedProfitTXIUI()
            Case "URP_TXIUF"
                retVal = New TechnicalUnRealizedTXIUF()
            Case "URP_TXIUI"
                retVal = New TechnicalUnRealizedTXIUI()
            Case "URP_TXIUC"
                retVal = New TechnicalUnRealizedTXIUC()
            Case "AC"
                retVal = New TechnicalAC()
            Case "ALPHA"
                retVal = New TechnicalALPHA()
            Case "BETA"
                retVal = New TechnicalBETA()
            Case "DCT"
                retVal = New TechnicalDCT()
            Case "DD"
                retVal = New TechnicalDD()
            Case "ER"
                retVal = New TechnicalER()
            Case "INFOR"
                retVal = New TechnicalINFOR()
            Case "KTS"
                retVal = New TechnicalKTS()
            Case "MXD"
                retVal = New TechnicalMXD()
            Case "OMG"
                retVal = New TechnicalOMG()
            Case "PI"
                retVal = New TechnicalPI()
            Case "PR"
                retVal = New TechnicalPR()
            Case "RSQ"
                retVal = New TechnicalRSQ()
            Case "SHR"
                retVal = New TechnicalSHR()
            Case "SKN"
                retVal = New TechnicalSKN()
            Case "STR"
                retVal = New TechnicalSTR()
            Case "SD"
                retVal = New TechnicalSD()
            Case "UCAP"
                retVal = New TechnicalUCAP()
            Case "VAR"
                retVal = New TechnicalVAR()
            Case "NBSV"
                ' "NBSV" creates TechnicalDiffBuySell. It is the last case, so any symbol that has
                ' reached this point without a match leaves retVal as Nothing.
                retVal = New TechnicalDiffBuySell()
        End Select
        ' Returns the new instance, or Nothing when the normalized symbol matched no case. The
        ' method does not throw for an unknown symbol.
        Return retVal
    End Function
End Class
