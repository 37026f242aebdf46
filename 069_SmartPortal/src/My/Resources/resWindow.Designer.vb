Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class resWindow

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SmartPortal.resWindow", GetType(resWindow).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property TEST_WND_BLOCKTRADE() As String
            Get
                Return ResourceManager.GetString("TEST_WND_BLOCKTRADE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FRM_ALERT_POPUP() As String
            Get
                Return ResourceManager.GetString("TEXT_FRM_ALERT_POPUP", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FRM_ALERT_SETTING() As String
            Get
                Return ResourceManager.GetString("TEXT_FRM_ALERT_SETTING", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_ANNUALREGISTRATION() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_ANNUALREGISTRATION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_AUTO_TRADE_INFO() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_AUTO_TRADE_INFO", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_BETAVIEW() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_BETAVIEW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_BETAVIEW_SECTOR() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_BETAVIEW_SECTOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_BETAVIEW_SYMBOL() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_BETAVIEW_SYMBOL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_BIDOFFER_10_SPREAD() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_BIDOFFER_10_SPREAD", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_BIDOFFER_AFET() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_BIDOFFER_AFET", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_BIDOFFER_NORMAL() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_BIDOFFER_NORMAL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_BIDOFFER_PVOL() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_BIDOFFER_PVOL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_BIDOFFER_PVOL_10_SPREAD() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_BIDOFFER_PVOL_10_SPREAD", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_BIDOFFER_PVOL_TFEX() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_BIDOFFER_PVOL_TFEX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_BIDOFFER_TFEX() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_BIDOFFER_TFEX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_BIGVOLUME_ANALYSIS() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_BIGVOLUME_ANALYSIS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_BOND() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_BOND", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_COMBINATION_SERIES() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_COMBINATION_SERIES", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_COMMODITIES() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_COMMODITIES", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_COMPARE_AVG_VOL5_HORIZONTAL() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_COMPARE_AVG_VOL5_HORIZONTAL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_COMPARE_AVG_VOL5_VERTICAL() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_COMPARE_AVG_VOL5_VERTICAL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_DIVIDEND() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_DIVIDEND", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MELBEVIO_INFO() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MELBEVIO_INFO", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_WND_EFIN_BAR_TRADE() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_EFIN_BAR_TRADE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_EFIN_TRADE() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_EFIN_TRADE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_EINVESTOR() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_EINVESTOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_FORE_CAST() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_FORE_CAST", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_FOREIGN_EXCHANGE() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_FOREIGN_EXCHANGE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_FOREIGN_INDEX() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_FOREIGN_INDEX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_FORM_246() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_FORM_246", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_FUNDAMENTAL() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_FUNDAMENTAL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_FUTURESANALYSIS() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_FUTURESANALYSIS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_GRAPH() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_GRAPH", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_HELPONLINE() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_HELPONLINE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_IMPACT_GAINER() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_IMPACT_GAINER", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_IMPACT_LOSER() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_IMPACT_LOSER", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_IMPACT_SECTOR() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_IMPACT_SECTOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_IMPACT_STOCK() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_IMPACT_STOCK", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_INDUSTRY_INDEX() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_INDUSTRY_INDEX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_LASTOODLOT() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_LASTOODLOT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MARKET_INFO() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MARKET_INFO", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MARKET_INFO_TFEX() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MARKET_INFO_TFEX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MIXQUOTE() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MIXQUOTE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MIXQUOTE_AFET() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MIXQUOTE_AFET", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MIXQUOTE_SET() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MIXQUOTE_SET", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_FOREIGN_GAINER() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_FOREIGN_GAINER", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_FOREIGN_LOSER() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_FOREIGN_LOSER", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_FOREIGN_VALUE() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_FOREIGN_VALUE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_FOREIGN_VOLUME() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_FOREIGN_VOLUME", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_GAINER_TFEX() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_GAINER_TFEX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_GAINER_TFEX_SINGLE_STOCK() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_GAINER_TFEX_SINGLE_STOCK", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_GAINER_TFEXOPTION() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_GAINER_TFEXOPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_LOSER_TFEX() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_LOSER_TFEX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_LOSER_TFEX_SINGLE_STOCK() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_LOSER_TFEX_SINGLE_STOCK", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_LOSER_TFEXOPTION() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_LOSER_TFEXOPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_MAI_GAINER() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_MAI_GAINER", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_MAI_LOSER() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_MAI_LOSER", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_MAI_VALUE() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_MAI_VALUE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_MAI_VOLUME() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_MAI_VOLUME", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_MAINBOARD_GAINER() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_MAINBOARD_GAINER", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_MAINBOARD_LOSER() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_MAINBOARD_LOSER", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_MAINBOARD_VALUE() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_MAINBOARD_VALUE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_MAINBOARD_VOLUME() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_MAINBOARD_VOLUME", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_OPENINT_TFEX_SINGLE_STOCK() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_OPENINT_TFEX_SINGLE_STOCK", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_OPENINTEREST_TFEX() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_OPENINTEREST_TFEX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_OPENINTERREST_TFEXOPTION() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_OPENINTERREST_TFEXOPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_PERIOD_TRADE() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_PERIOD_TRADE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_PERIOD_VALUE() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_PERIOD_VALUE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_PERIOD_VOLUME() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_PERIOD_VOLUME", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_TOCOM() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_TOCOM", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_VALUE_TFEX() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_VALUE_TFEX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_VALUE_TFEX_SINGLE_STOCK() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_VALUE_TFEX_SINGLE_STOCK", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_VALUE_TFEXOPTION() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_VALUE_TFEXOPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_VOLUME_AFET() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_VOLUME_AFET", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_VOLUME_TFEX() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_VOLUME_TFEX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_VOLUME_TFEX_SINGLE_STOCK() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_VOLUME_TFEX_SINGLE_STOCK", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTACTIVE_VOLUME_TFEXOPTION() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTACTIVE_VOLUME_TFEXOPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTSWING_FOREIGN() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTSWING_FOREIGN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTSWING_MAI() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTSWING_MAI", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_MOSTSWING_MAINBOARD() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_MOSTSWING_MAINBOARD", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_NETPROFIT() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_NETPROFIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_NEWS() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_NEWS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PE_PBV_AVG_ANALYSIS() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PE_PBV_AVG_ANALYSIS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PER_NETPROFIT_MARGIN() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PER_NETPROFIT_MARGIN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PORTFOLIO() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PORTFOLIO", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PORTFOLIO_AFET() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PORTFOLIO_AFET", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PORTFOLIO_TFEX() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PORTFOLIO_TFEX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PRICE_AFET() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PRICE_AFET", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PRICE_HIGHLOW() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PRICE_HIGHLOW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PRICE_MAI() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PRICE_MAI", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PRICE_NORMAL() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PRICE_NORMAL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PRICE_SECTOR() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PRICE_SECTOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PRICE_SET_ADVANCE() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PRICE_SET_ADVANCE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PRICE_SET100() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PRICE_SET100", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PRICE_SET100FF() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PRICE_SET100FF", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PRICE_SET50() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PRICE_SET50", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PRICE_SET50FF() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PRICE_SET50FF", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PRICE_SETCLMV() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PRICE_SETCLMV", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PRICE_SETESG() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PRICE_SETESG", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PRICE_SETHD() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PRICE_SETHD", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PRICE_SETTHSI() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PRICE_SETTHSI", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PRICE_SETWB() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PRICE_SETWB", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PRICE_sSET() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PRICE_sSET", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PRICE_TFEX() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PRICE_TFEX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PRICE_TFEX_ADVANCE() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PRICE_TFEX_ADVANCE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PRICE_WARRANT() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PRICE_WARRANT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PROBABILITY_ANALYSIS() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PROBABILITY_ANALYSIS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PROJECTOPEN_GAINER() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PROJECTOPEN_GAINER", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PROJECTOPEN_LOSER() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PROJECTOPEN_LOSER", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_PUTTHROUGH_DEAL() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_PUTTHROUGH_DEAL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_RETURNANALYSIS() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_RETURNANALYSIS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_REVENUE_ANALYSIS() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_REVENUE_ANALYSIS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_SCAN_BUY_SELL_TREND() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_SCAN_BUY_SELL_TREND", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_SCAN_TOP_FUNDAMENTAL() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_SCAN_TOP_FUNDAMENTAL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_SECTOR_INDEX() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_SECTOR_INDEX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_SECTORAL_INDICES() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_SECTORAL_INDICES", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_SECURITY_RECONCILE() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_SECURITY_RECONCILE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_SHORTFINANCIAL() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_SHORTFINANCIAL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_SMART_RANKING() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_SMART_RANKING", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_SPREADPRICE_ANALYSIS() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_SPREADPRICE_ANALYSIS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_STOCKINFO() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_STOCKINFO", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_STOCKQUARTER_ANALYSIS() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_STOCKQUARTER_ANALYSIS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_TECHNICAL_ANALYSIS() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_TECHNICAL_ANALYSIS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_TFEX_OPTION_QUOTE() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_TFEX_OPTION_QUOTE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_TICKER_AFET() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_TICKER_AFET", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_TICKER_EXPAND() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_TICKER_EXPAND", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_TICKER_EXPAND_TFEX() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_TICKER_EXPAND_TFEX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_TICKER_NORMAL() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_TICKER_NORMAL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_TICKER_SET_BIG_LOT() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_TICKER_SET_BIG_LOT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_TICKER_TFEX() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_TICKER_TFEX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_TICKER_TFEX_BIG_LOT() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_TICKER_TFEX_BIG_LOT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_TOCOM_PRICE() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_TOCOM_PRICE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_TOP30_WARRANT() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_TOP30_WARRANT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_TOP30DIVIDENDYIELD() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_TOP30DIVIDENDYIELD", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_TOP30PE() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_TOP30PE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_TOPACTIVE() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_TOPACTIVE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_TOPEARNINGPERSHARE() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_TOPEARNINGPERSHARE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_TOPPBV() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_TOPPBV", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_TOTALSCAN() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_TOTALSCAN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_TRADE_LINE_ORDER() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_TRADE_LINE_ORDER", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_TRADE_LINE_ORDER_LOG() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_TRADE_LINE_ORDER_LOG", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_TRADE_REPORT_SUMMARY() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_TRADE_REPORT_SUMMARY", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_TRADELOG() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_TRADELOG", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_TRADELOG_TFEX() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_TRADELOG_TFEX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_VOLUME_AT_PRICE() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_VOLUME_AT_PRICE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_VOLUME_AT_PRICE_TFEX() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_VOLUME_AT_PRICE_TFEX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_WARRANT() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_WARRANT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_WEBBROWSER() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_WEBBROWSER", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WND_XD_RANKING() As String
            Get
                Return ResourceManager.GetString("TEXT_WND_XD_RANKING", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
