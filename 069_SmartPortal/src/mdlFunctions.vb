' Turns a FeatureType value into the caption text shown for that feature's window, using one
' Select Case inside the module mdlFunctions. Captions come from two sources: fixed English
' literals written inline, and string properties of the resWindow resource class, which are
' resolved against the current UI culture each time they are read. One case, PriceSETTHSI, also
' reads two settings from mdlMain when it runs, so its caption can differ between calls. The
' function keeps no state of its own: callers pass only the enum value and get a string back.
' Module members are shared, so code elsewhere in the project can call GetWindowCaption without
' qualifying it.
Imports nsoftware.IPWorksSSL
Imports System.Drawing.Bitmap
Imports System.Drawing.Imaging
Imports System.Security.Cryptography
Imports TorneRel.Windows.Forms.WebBrowserExtend
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Libraries.WebServiceAPI
Imports TorneRel.Libraries.WebServiceTemplate

Partial Module mdlFunctions


    ''' <summary>
    ''' Returns the caption for FeatureTypeId, with three possible outcomes. Each listed member gets
    ''' its mapped caption, FeatureType.None gets an empty string, and any other value gets the
    ''' literal "Blank". That includes a number cast into FeatureType that matches no member. A new
    ''' FeatureType member therefore shows as "Blank" until a Case is added here.
    ''' </summary>
    Public Function GetWindowCaption(ByVal FeatureTypeId As FeatureType) As String
        ' Starts empty, so a Case with no assignment, such as FeatureType.None, returns "" rather
        ' than Nothing.
        Dim strName As String = ""
        ' VB Select Case runs only the first matching Case and never falls through to the next
        ' one, so each branch must set strName itself; an empty branch keeps the initial value.
        ' The 'Fund, 'SET, 'TFEX and 'MAI comments only group the cases visually and have no
        ' effect on matching.
        Select Case FeatureTypeId
            'Fund
            Case FeatureType.FundInfo
                ' The Fund captions in this first run are mostly fixed English literals, so they
                ' stay the same whatever the UI culture; only the resWindow branches change with a
                ' translated resource file.
                strName = "Fund Info"
            Case FeatureType.StockAnalysisWeb
                strName = "Stock Analysis"
            Case FeatureType.OffensiveStrength
                strName = "Offensive Strength"
            Case FeatureType.DefensiveStrength
                strName = "Defensive Strength"
            Case FeatureType.ForeignInvestment
                strName = "Foreign Investment"
            Case FeatureType.CPIVsInterestRate
                strName = "Interest Rate"
            ' FeatureType.None has an empty branch. It bypasses the Case Else default and returns
            ' the "" set above, so a window with no feature gets a blank title rather than the
            ' word "Blank".
            Case FeatureType.None
            Case FeatureType.TradeLineOrderLog
                ' Reading a My.Resources.resWindow property looks the string up through the
                ' resource manager using the current UI culture. The caption therefore follows the
                ' language in effect at the moment of the call, and falls back to the neutral
                ' resources when no entry exists for that culture.
                strName = My.Resources.resWindow.TEXT_WND_TRADE_LINE_ORDER_LOG
            Case FeatureType.TradeLineOrder
                strName = My.Resources.resWindow.TEXT_WND_TRADE_LINE_ORDER

            Case FeatureType.efinTradeBuySellWidget
                ' efinTradeBuySellWidget and valsaTecWindowInfo sit among the Fund literals but
                ' read resWindow, so their text is localized while that of their neighbours is
                ' not.
                strName = My.Resources.resWindow.TEXT_WND_EFIN_BAR_TRADE
            Case FeatureType.valsaTecWindowInfo
                strName = My.Resources.resWindow.TEXT_WND_MELBEVIO_INFO
            Case FeatureType.FundRanking
                strName = "Fund Ranking"
            Case FeatureType.PriceFundNormal
                strName = "Price Fund Normal"
            Case FeatureType.PriceFundAdvance
                strName = "Price Fund Advance"
            Case FeatureType.FundScreener
                strName = "Fund Screener"
            Case FeatureType.BidOfferVol10Spread

                ' BidOfferVol10Spread and BidOffer10Spread read separate keys, one with PVOL and
                ' one without, so the two windows can carry different titles.
                strName = My.Resources.resWindow.TEXT_WND_BIDOFFER_PVOL_10_SPREAD
            Case FeatureType.BidOffer10Spread

                strName = My.Resources.resWindow.TEXT_WND_BIDOFFER_10_SPREAD
            Case FeatureType.PePbvZoneAnalysis
                strName = "P/E & P/BV Zone Analysis"
            Case FeatureType.ComparativeRelativeStrength
                strName = "Comparative Relative Strength"
            Case FeatureType.FundamentalRanking
                strName = "Fundamental Ranking"

            'SET
            Case FeatureType.ThreeBestBidOffer
                ' Start of the SET group, which reads from resWindow except for the F-Score
                ' G-Score Analysis literal.
                strName = My.Resources.resWindow.TEXT_WND_BIDOFFER_NORMAL

            Case FeatureType.BidOfferVolume
                strName = My.Resources.resWindow.TEXT_WND_BIDOFFER_PVOL
            Case FeatureType.BigVolumeAnalysis
                strName = My.Resources.resWindow.TEXT_WND_BIGVOLUME_ANALYSIS
            Case FeatureType.Bond
                strName = My.Resources.resWindow.TEXT_WND_BOND
            Case FeatureType.Commodities
                strName = My.Resources.resWindow.TEXT_WND_COMMODITIES
            Case FeatureType.CompareAvgVol5Horizontal
                strName = My.Resources.resWindow.TEXT_WND_COMPARE_AVG_VOL5_HORIZONTAL
            Case FeatureType.CompareAvgVol5Vertical
                strName = My.Resources.resWindow.TEXT_WND_COMPARE_AVG_VOL5_VERTICAL
            Case FeatureType.ForeignExchange
                strName = My.Resources.resWindow.TEXT_WND_FOREIGN_EXCHANGE
            Case FeatureType.FScoreGScoreAnalysis
                strName = "F-Score G-Score Analysis"
            Case FeatureType.ForeignIndex
                strName = My.Resources.resWindow.TEXT_WND_FOREIGN_INDEX
            Case FeatureType.Fundamental
                strName = My.Resources.resWindow.TEXT_WND_FUNDAMENTAL
            Case FeatureType.Graph
                strName = My.Resources.resWindow.TEXT_WND_GRAPH
            Case FeatureType.ImpactGainer
                strName = My.Resources.resWindow.TEXT_WND_IMPACT_GAINER
            Case FeatureType.ImpactLoser
                strName = My.Resources.resWindow.TEXT_WND_IMPACT_LOSER
            Case FeatureType.ImpactSector
                strName = My.Resources.resWindow.TEXT_WND_IMPACT_SECTOR
            Case FeatureType.ImpactStock
                strName = My.Resources.resWindow.TEXT_WND_IMPACT_STOCK
            Case FeatureType.IndustryIndex
                strName = My.Resources.resWindow.TEXT_WND_INDUSTRY_INDEX
            Case FeatureType.LastOddLot
                strName = My.Resources.resWindow.TEXT_WND_LASTOODLOT
            Case FeatureType.MarketInfo
                strName = My.Resources.resWindow.TEXT_WND_MARKET_INFO
            Case FeatureType.CancleAnalysis
                ' A caption key does not always share its member's name: CancleAnalysis reads
                ' TEXT_WND_MIXQUOTE, and DealSummary further down reads
                ' TEXT_WND_SECURITY_RECONCILE. To change a caption, edit the resource entry named
                ' in the branch, not one guessed from the enum member.
                strName = My.Resources.resWindow.TEXT_WND_MIXQUOTE
            Case FeatureType.MostActiveForeignGainer
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_FOREIGN_GAINER
            Case FeatureType.MostActiveForeignLoser
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_FOREIGN_LOSER
            Case FeatureType.MostActiveForeignValue
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_FOREIGN_VALUE
            Case FeatureType.MostActiveForeignVolume
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_FOREIGN_VOLUME
            Case FeatureType.MostActiveMainBoardGainer
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_MAINBOARD_GAINER
            Case FeatureType.MostActiveMainBoardLoser
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_MAINBOARD_LOSER
            Case FeatureType.MostActiveMainBoardValue
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_MAINBOARD_VALUE
            Case FeatureType.MostActiveMainBoardVolume
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_MAINBOARD_VOLUME
            Case FeatureType.MostActivePeriodTrade
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_PERIOD_TRADE
            Case FeatureType.MostActivePeriodValue
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_PERIOD_VALUE
            Case FeatureType.MostActivePeriodVolume
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_PERIOD_VOLUME
            Case FeatureType.News
                strName = My.Resources.resWindow.TEXT_WND_NEWS
            Case FeatureType.PortfolioSET
                strName = My.Resources.resWindow.TEXT_WND_PORTFOLIO
            Case FeatureType.PriceHighLow
                strName = My.Resources.resWindow.TEXT_WND_PRICE_HIGHLOW
            Case FeatureType.PriceNormal
                strName = My.Resources.resWindow.TEXT_WND_PRICE_NORMAL
            Case FeatureType.PriceSector
                strName = My.Resources.resWindow.TEXT_WND_PRICE_SECTOR
            Case FeatureType.PriceSET100
                strName = My.Resources.resWindow.TEXT_WND_PRICE_SET100
            Case FeatureType.PriceSET50
                strName = My.Resources.resWindow.TEXT_WND_PRICE_SET50
            Case FeatureType.ProjectOpenGainer
                strName = My.Resources.resWindow.TEXT_WND_PROJECTOPEN_GAINER
            Case FeatureType.ProjectOpenLoser
                strName = My.Resources.resWindow.TEXT_WND_PROJECTOPEN_LOSER
            Case FeatureType.DealSummary
                strName = My.Resources.resWindow.TEXT_WND_SECURITY_RECONCILE
            Case FeatureType.SectorSummary
                strName = My.Resources.resWindow.TEXT_WND_SECTORAL_INDICES
            Case FeatureType.SectorIndex
                strName = My.Resources.resWindow.TEXT_WND_SECTOR_INDEX
            Case FeatureType.PutThroughSummary
                strName = My.Resources.resWindow.TEXT_WND_PUTTHROUGH_DEAL
            Case FeatureType.SpreadPriceAnalysis
                strName = My.Resources.resWindow.TEXT_WND_SPREADPRICE_ANALYSIS
            Case FeatureType.TickerExpand
                strName = My.Resources.resWindow.TEXT_WND_TICKER_EXPAND
            Case FeatureType.TickerNormal
                strName = My.Resources.resWindow.TEXT_WND_TICKER_NORMAL
            Case FeatureType.TopActive
                strName = My.Resources.resWindow.TEXT_WND_TOPACTIVE
            Case FeatureType.VolumeAnalysis
                strName = My.Resources.resWindow.TEXT_WND_VOLUME_AT_PRICE
            Case FeatureType.Warrant
                strName = My.Resources.resWindow.TEXT_WND_WARRANT

                'TFEX
            Case FeatureType.PriceTFEX
                ' The TFEX group. Each TFEX member has its own key, separate from its SET
                ' counterpart. For example, PriceTFEX reads TEXT_WND_PRICE_TFEX while PriceNormal
                ' reads TEXT_WND_PRICE_NORMAL, so the two windows can be titled independently.
                strName = My.Resources.resWindow.TEXT_WND_PRICE_TFEX
            Case FeatureType.ThreeBestBidOfferTFEX
                strName = My.Resources.resWindow.TEXT_WND_BIDOFFER_TFEX
            Case FeatureType.TickerTFEX
                strName = My.Resources.resWindow.TEXT_WND_TICKER_TFEX
            Case FeatureType.TickerBigLotBSSet
                strName = My.Resources.resWindow.TEXT_WND_TICKER_SET_BIG_LOT
            Case FeatureType.TickerBigLotBSTfex
                strName = My.Resources.resWindow.TEXT_WND_TICKER_TFEX_BIG_LOT
            Case FeatureType.MostActiveGainerTFEX
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_GAINER_TFEX
            Case FeatureType.MostActiveLoserTFEX
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_LOSER_TFEX
            Case FeatureType.MostActiveValueTFEX
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_VALUE_TFEX
            Case FeatureType.MostActiveVolumeTFEX
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_VOLUME_TFEX
            Case FeatureType.MostActiveOpenIntTFEX
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_OPENINTEREST_TFEX
            Case FeatureType.PortfolioTFEX
                strName = My.Resources.resWindow.TEXT_WND_PORTFOLIO_TFEX
            Case FeatureType.Forecast
                strName = My.Resources.resWindow.TEXT_WND_FORE_CAST
            Case FeatureType.Form246_2
                strName = My.Resources.resWindow.TEXT_WND_FORM_246
            Case FeatureType.BlockTradeSummary
                ' BlockTradeSummary reads a key spelled TEST_WND_BLOCKTRADE. My.Resources
                ' properties are strongly typed, so this name must match the resource entry
                ' exactly or the project will not compile.
                strName = My.Resources.resWindow.TEST_WND_BLOCKTRADE
            Case FeatureType.MostActiveValueTFEXOption
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_VALUE_TFEXOPTION
            Case FeatureType.MostActiveVolumeTFEXOption
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_VOLUME_TFEXOPTION
            Case FeatureType.MostActiveGainerTFEXOption
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_GAINER_TFEXOPTION
            Case FeatureType.MostActiveLoserTFEXOption
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_LOSER_TFEXOPTION
            Case FeatureType.MostActiveOpenIntTFEXOption
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_OPENINTERREST_TFEXOPTION
            Case FeatureType.SmartBrowser
                strName = My.Resources.resWindow.TEXT_WND_WEBBROWSER
            Case FeatureType.DividendAnalysis
                strName = My.Resources.resWindow.TEXT_WND_DIVIDEND
            Case FeatureType.NetProfileAnalysis
                strName = My.Resources.resWindow.TEXT_WND_NETPROFIT
            Case FeatureType.ShortFinancialAnalysis
                strName = My.Resources.resWindow.TEXT_WND_SHORTFINANCIAL
            Case FeatureType.ReturnAnalysis
                strName = My.Resources.resWindow.TEXT_WND_RETURNANALYSIS
            Case FeatureType.TradeLog
                strName = My.Resources.resWindow.TEXT_WND_TRADELOG
            Case FeatureType.OptionQuoteTFEX
                strName = My.Resources.resWindow.TEXT_WND_TFEX_OPTION_QUOTE
            Case FeatureType.TopPBV
                strName = My.Resources.resWindow.TEXT_WND_TOPPBV
            Case FeatureType.Top30DividendYield
                strName = My.Resources.resWindow.TEXT_WND_TOP30DIVIDENDYIELD
            Case FeatureType.TopEarningPerShare
                strName = My.Resources.resWindow.TEXT_WND_TOPEARNINGPERSHARE
            Case FeatureType.Top30PE
                strName = My.Resources.resWindow.TEXT_WND_TOP30PE
                'MAI
            Case FeatureType.MostActiveMAIGainer
                ' The MAI board captions. The related MostSwingMAI and PriceMAI cases appear
                ' further down rather than in this group, so search the whole Select when looking
                ' for a member.
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_MAI_GAINER
            Case FeatureType.MostActiveMAILoser
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_MAI_LOSER
            Case FeatureType.MostActiveMAIValue
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_MAI_VALUE
            Case FeatureType.MostActiveMAIVolume
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_MAI_VOLUME
                'BetaView
            Case FeatureType.BetaViewBySymbol
                strName = My.Resources.resWindow.TEXT_WND_BETAVIEW_SYMBOL
            Case FeatureType.PriceMAI
                strName = My.Resources.resWindow.TEXT_WND_PRICE_MAI
            Case FeatureType.TickerTFEXExpand
                ' TFEX variants of SET windows placed after the MAI group each have their own
                ' _TFEX key: ticker expand, bid/offer volume, trade log and volume at price.
                strName = My.Resources.resWindow.TEXT_WND_TICKER_EXPAND_TFEX
            Case FeatureType.PriceANDFundamental
                strName = My.Resources.resWindow.TEXT_WND_STOCKINFO
            Case FeatureType.BidOfferVolumeTFEX
                strName = My.Resources.resWindow.TEXT_WND_BIDOFFER_PVOL_TFEX
            Case FeatureType.TradLogTFEX
                strName = My.Resources.resWindow.TEXT_WND_TRADELOG_TFEX
            Case FeatureType.VolumeAnalysisTFEX
                strName = My.Resources.resWindow.TEXT_WND_VOLUME_AT_PRICE_TFEX
                'efin trade 
            Case FeatureType.eFinTrade
                strName = My.Resources.resWindow.TEXT_WND_EFIN_TRADE
                'Alert 
            Case FeatureType.AlertNormal
                ' The alert captions use TEXT_FRM_ keys rather than TEXT_WND_ ones; the prefix
                ' only changes which resource entry is read.
                strName = My.Resources.resWindow.TEXT_FRM_ALERT_SETTING
            Case FeatureType.AlertPopup
                strName = My.Resources.resWindow.TEXT_FRM_ALERT_POPUP
            Case FeatureType.HelpOnline
                strName = My.Resources.resWindow.TEXT_WND_HELPONLINE

            Case FeatureType.AnnualRegistrationStatement
                strName = My.Resources.resWindow.TEXT_WND_ANNUALREGISTRATION

            Case FeatureType.ScanBuySellTrend
                strName = My.Resources.resWindow.TEXT_WND_SCAN_BUY_SELL_TREND

            Case FeatureType.MostSwingMainboard
                strName = My.Resources.resWindow.TEXT_WND_MOSTSWING_MAINBOARD
            Case FeatureType.MostSwingForeign
                strName = My.Resources.resWindow.TEXT_WND_MOSTSWING_FOREIGN
            Case FeatureType.MostSwingMAI
                strName = My.Resources.resWindow.TEXT_WND_MOSTSWING_MAI

            Case FeatureType.CombinationSeries
                strName = My.Resources.resWindow.TEXT_WND_COMBINATION_SERIES
            Case FeatureType.WebTechnicalAnalysis
                ' WebTechnicalAnalysis and TechnicalAnalysis (below) both read
                ' TEXT_WND_TECHNICAL_ANALYSIS. The two windows therefore share one title, and
                ' changing that resource renames both.
                strName = My.Resources.resWindow.TEXT_WND_TECHNICAL_ANALYSIS

            Case FeatureType.BetaViewBySector
                strName = My.Resources.resWindow.TEXT_WND_BETAVIEW_SECTOR
            Case FeatureType.PriceSETAdvance
                strName = My.Resources.resWindow.TEXT_WND_PRICE_SET_ADVANCE

            Case FeatureType.PriceTFEXAdvance
                strName = My.Resources.resWindow.TEXT_WND_PRICE_TFEX_ADVANCE

            Case FeatureType.ScanTopFundamental
                strName = My.Resources.resWindow.TEXT_WND_SCAN_TOP_FUNDAMENTAL

            Case FeatureType.TechnicalAnalysis
                strName = My.Resources.resWindow.TEXT_WND_TECHNICAL_ANALYSIS
            Case FeatureType.TotalScan
                strName = My.Resources.resWindow.TEXT_WND_TOTALSCAN

            Case FeatureType.FuturesAnalysis
                strName = My.Resources.resWindow.TEXT_WND_FUTURESANALYSIS
            Case FeatureType.PriceWarrant
                strName = My.Resources.resWindow.TEXT_WND_PRICE_WARRANT
            Case FeatureType.ProbabilityAnalysis
                strName = My.Resources.resWindow.TEXT_WND_PROBABILITY_ANALYSIS

            Case FeatureType.XDRanking
                strName = My.Resources.resWindow.TEXT_WND_XD_RANKING
            Case FeatureType.Top30Warrant
                strName = My.Resources.resWindow.TEXT_WND_TOP30_WARRANT
            Case FeatureType.PriceSETHD
                strName = My.Resources.resWindow.TEXT_WND_PRICE_SETHD
            Case FeatureType.MarketInfoTFEX
                strName = My.Resources.resWindow.TEXT_WND_MARKET_INFO_TFEX

            Case FeatureType.MostActiveGainerTfexSingleStk
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_GAINER_TFEX_SINGLE_STOCK

            Case FeatureType.MostActiveLoserTfexSingleStk
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_LOSER_TFEX_SINGLE_STOCK

            Case FeatureType.MostActiveOpenIntTfexSingleStk
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_OPENINT_TFEX_SINGLE_STOCK

            Case FeatureType.MostActiveVolumeTfexSingleStk
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_VOLUME_TFEX_SINGLE_STOCK

            Case FeatureType.MostActiveValueTfexSingleStk
                strName = My.Resources.resWindow.TEXT_WND_MOSTACTIVE_VALUE_TFEX_SINGLE_STOCK

            Case FeatureType.TradeReportSummary
                strName = My.Resources.resWindow.TEXT_WND_TRADE_REPORT_SUMMARY
            Case FeatureType.ObviNexTV
                ' ObviNexTV reads TEXT_WND_EINVESTOR; as in the other resource cases, the key name
                ' decides the text, not the member name.
                strName = My.Resources.resWindow.TEXT_WND_EINVESTOR
            Case FeatureType.SmartRankingSET
                strName = My.Resources.resWindow.TEXT_WND_SMART_RANKING

            Case FeatureType.PePbvAvgAnalysis
                strName = My.Resources.resWindow.TEXT_WND_PE_PBV_AVG_ANALYSIS
            Case FeatureType.RevenueAnalysis
                strName = My.Resources.resWindow.TEXT_WND_REVENUE_ANALYSIS
            Case FeatureType.PerNetProfitMarginAnalysis
                strName = My.Resources.resWindow.TEXT_WND_PER_NETPROFIT_MARGIN

            Case FeatureType.AccumulateNVDRRanking
                ' From here on, the NVDR, DW, DR and ETF board captions are English literals again
                ' and do not change with the resource culture. Gainer and loser boards use a "Top"
                ' prefix, while value and volume boards use "Most Active".
                strName = "Accumulate NVDR Ranking"
            Case FeatureType.NVDRCostAverage
                strName = "NVDR Cost Average"
            Case FeatureType.MostActiveDerivativeBoardValue
                strName = "Most Active DW Value"
            Case FeatureType.MostActiveDerivativeBoardVolume
                strName = "Most Active DW Volume"
            Case FeatureType.MostActiveDerivativeBoardGainer
                strName = "Top DW Gainer"
            Case FeatureType.MostActiveDerivativeBoardLoser
                strName = "Top DW Loser"
            Case FeatureType.MostActiveDRBoardValue
                strName = "Most Active DR Value"
            Case FeatureType.MostActiveDRBoardVolume
                strName = "Most Active DR Volume"
            Case FeatureType.MostActiveDRBoardGainer
                strName = "Top DR Gainer"
            Case FeatureType.MostActiveDRBoardLoser
                strName = "Top DR Loser"
            Case FeatureType.MostActiveETFBoardGainer
                strName = "Top ETF Gainer"
            Case FeatureType.MostActiveETFBoardLoser
                strName = "Top ETF Loser"
            Case FeatureType.MostActiveETFBoardValue
                strName = "Most Active ETF Value"
            Case FeatureType.MostActiveETFBoardVolume
                strName = "Most Active ETF Volume"
            Case FeatureType.FundamentalStatus
                strName = "Fundamental Status"
            Case FeatureType.PercentNVDRTradeRanking
                strName = "% NVDR Trade Value Ranking"
            Case FeatureType.PricesSET
                strName = "Price sSET"
            Case FeatureType.PriceSETCLMV
                strName = "Price SETCLMV"
            Case FeatureType.PriceSETTHSI
                ' PriceSETTHSI is the only case whose result depends on state outside this
                ' function. When mdlMain.bIsSupportSETTHSIChangeName is False, the caption is
                ' "Price SETTHSI". When it is True, the caption is "Price " joined to
                ' mdlMain.strSETTHSIUseName as it stands at call time, so a stored name of "ABC"
                ' gives "Price ABC". The function only returns a string, so a title already taken
                ' from it keeps the old text until the function is called again.
                If mdlMain.bIsSupportSETTHSIChangeName = False Then
                    strName = "Price SETTHSI"
                Else
                    ' The & operator treats Nothing as an empty string, so an unset
                    ' strSETTHSIUseName yields "Price " with a trailing space instead of throwing.
                    strName = "Price " & mdlMain.strSETTHSIUseName
                End If
            Case FeatureType.PriceSETWB
                strName = "Price SETWB"
            Case FeatureType.PriceSET50FF
                ' The free-float SET50 and SET100 price windows go back to resource keys, unlike
                ' the neighbouring SET index price captions, which are literals.
                strName = My.Resources.resWindow.TEXT_WND_PRICE_SET50FF
            Case FeatureType.PriceSET100FF
                strName = My.Resources.resWindow.TEXT_WND_PRICE_SET100FF
            Case Else
                ' The fallback for every FeatureType value not listed above. It is the literal
                ' "Blank", not a resource, so it is the same in every language and distinct from
                ' the empty string returned for None.
                strName = "Blank"
        End Select
        ' The single exit point. Branches only assign strName, and whatever the executed branch
        ' left in it is returned once the Select ends.
        Return strName
    End Function

End Module
