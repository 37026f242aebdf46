Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class resStrRowsColumn

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SmartPortal.resStrRowsColumn", GetType(resStrRowsColumn).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property TEXT_FUTURESANALYSIS() As String
            Get
                Return ResourceManager.GetString("TEXT_FUTURESANALYSIS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FUTURESANALYSIS_DEFAULT_PAGE() As String
            Get
                Return ResourceManager.GetString("TEXT_FUTURESANALYSIS_DEFAULT_PAGE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FUTURESANALYSIS_DEFAULT_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_FUTURESANALYSIS_DEFAULT_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FUTURESANALYSIS_MAX_PAGE() As String
            Get
                Return ResourceManager.GetString("TEXT_FUTURESANALYSIS_MAX_PAGE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FUTURESANALYSIS_MAX_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_FUTURESANALYSIS_MAX_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FUTURESANALYSIS_MIN_PAGE() As String
            Get
                Return ResourceManager.GetString("TEXT_FUTURESANALYSIS_MIN_PAGE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FUTURESANALYSIS_MIN_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_FUTURESANALYSIS_MIN_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_IMPACT_STOCK() As String
            Get
                Return ResourceManager.GetString("TEXT_IMPACT_STOCK", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_IMPACT_STOCK_DEFAULT_PAGE() As String
            Get
                Return ResourceManager.GetString("TEXT_IMPACT_STOCK_DEFAULT_PAGE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_IMPACT_STOCK_DEFAULT_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_IMPACT_STOCK_DEFAULT_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_IMPACT_STOCK_MAX_PAGE() As String
            Get
                Return ResourceManager.GetString("TEXT_IMPACT_STOCK_MAX_PAGE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_IMPACT_STOCK_MAX_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_IMPACT_STOCK_MAX_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_IMPACT_STOCK_MIN_PAGE() As String
            Get
                Return ResourceManager.GetString("TEXT_IMPACT_STOCK_MIN_PAGE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_IMPACT_STOCK_MIN_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_IMPACT_STOCK_MIN_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MOSTACTIVE_PRERIOD() As String
            Get
                Return ResourceManager.GetString("TEXT_MOSTACTIVE_PRERIOD", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MOSTACTIVE_PRERIOD_DEFAULT_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_MOSTACTIVE_PRERIOD_DEFAULT_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MOSTACTIVE_PRERIOD_MAX_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_MOSTACTIVE_PRERIOD_MAX_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MOSTACTIVE_PRERIOD_MIN_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_MOSTACTIVE_PRERIOD_MIN_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PORTFOLIO_SET() As String
            Get
                Return ResourceManager.GetString("TEXT_PORTFOLIO_SET", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PORTFOLIO_SET_DEFAULT_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_PORTFOLIO_SET_DEFAULT_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PORTFOLIO_SET_MAX_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_PORTFOLIO_SET_MAX_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PORTFOLIO_SET_MIN_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_PORTFOLIO_SET_MIN_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PORTFOLIO_TFEX() As String
            Get
                Return ResourceManager.GetString("TEXT_PORTFOLIO_TFEX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PORTFOLIO_TFEX_DEFAULT_PAGE() As String
            Get
                Return ResourceManager.GetString("TEXT_PORTFOLIO_TFEX_DEFAULT_PAGE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PORTFOLIO_TFEX_DEFAULT_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_PORTFOLIO_TFEX_DEFAULT_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PORTFOLIO_TFEX_MAX_PAGE() As String
            Get
                Return ResourceManager.GetString("TEXT_PORTFOLIO_TFEX_MAX_PAGE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PORTFOLIO_TFEX_MAX_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_PORTFOLIO_TFEX_MAX_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PORTFOLIO_TFEX_MIN_PAGE() As String
            Get
                Return ResourceManager.GetString("TEXT_PORTFOLIO_TFEX_MIN_PAGE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PORTFOLIO_TFEX_MIN_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_PORTFOLIO_TFEX_MIN_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PRICE_HIGHLOW() As String
            Get
                Return ResourceManager.GetString("TEXT_PRICE_HIGHLOW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PRICE_HIGHLOW_DEFAULT_PAGE() As String
            Get
                Return ResourceManager.GetString("TEXT_PRICE_HIGHLOW_DEFAULT_PAGE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PRICE_HIGHLOW_DEFAULT_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_PRICE_HIGHLOW_DEFAULT_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PRICE_HIGHLOW_MAX_PAGE() As String
            Get
                Return ResourceManager.GetString("TEXT_PRICE_HIGHLOW_MAX_PAGE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PRICE_HIGHLOW_MAX_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_PRICE_HIGHLOW_MAX_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PRICE_HIGHLOW_MIN_PAGE() As String
            Get
                Return ResourceManager.GetString("TEXT_PRICE_HIGHLOW_MIN_PAGE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PRICE_HIGHLOW_MIN_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_PRICE_HIGHLOW_MIN_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PRICE_SET() As String
            Get
                Return ResourceManager.GetString("TEXT_PRICE_SET", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PRICE_SET_DEFAULT_PAGE() As String
            Get
                Return ResourceManager.GetString("TEXT_PRICE_SET_DEFAULT_PAGE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PRICE_SET_DEFAULT_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_PRICE_SET_DEFAULT_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PRICE_SET_MAX_PAGE() As String
            Get
                Return ResourceManager.GetString("TEXT_PRICE_SET_MAX_PAGE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PRICE_SET_MAX_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_PRICE_SET_MAX_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PRICE_SET_MIN_PAGE() As String
            Get
                Return ResourceManager.GetString("TEXT_PRICE_SET_MIN_PAGE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PRICE_SET_MIN_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_PRICE_SET_MIN_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PRICE_TFEX() As String
            Get
                Return ResourceManager.GetString("TEXT_PRICE_TFEX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PRICE_TFEX_DEFAULT_PAGE() As String
            Get
                Return ResourceManager.GetString("TEXT_PRICE_TFEX_DEFAULT_PAGE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PRICE_TFEX_DEFAULT_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_PRICE_TFEX_DEFAULT_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PRICE_TFEX_MAX_PAGE() As String
            Get
                Return ResourceManager.GetString("TEXT_PRICE_TFEX_MAX_PAGE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PRICE_TFEX_MAX_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_PRICE_TFEX_MAX_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PRICE_TFEX_MIN_PAGE() As String
            Get
                Return ResourceManager.GetString("TEXT_PRICE_TFEX_MIN_PAGE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PRICE_TFEX_MIN_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_PRICE_TFEX_MIN_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SECTOR_INDEX() As String
            Get
                Return ResourceManager.GetString("TEXT_SECTOR_INDEX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SECTOR_INDEX_DEFAULT_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_SECTOR_INDEX_DEFAULT_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SECTOR_INDEX_MAX_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_SECTOR_INDEX_MAX_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SECTOR_INDEX_MIN_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_SECTOR_INDEX_MIN_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SPREADPRICE() As String
            Get
                Return ResourceManager.GetString("TEXT_SPREADPRICE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SPREADPRICE_DEFAULT_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_SPREADPRICE_DEFAULT_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SPREADPRICE_MAX_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_SPREADPRICE_MAX_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SPREADPRICE_MIN_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_SPREADPRICE_MIN_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_TICKER() As String
            Get
                Return ResourceManager.GetString("TEXT_TICKER", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_TICKER_DEFAULT_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_TICKER_DEFAULT_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_TICKER_EXPAND() As String
            Get
                Return ResourceManager.GetString("TEXT_TICKER_EXPAND", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_TICKER_EXPAND_DEFAULT_COL() As String
            Get
                Return ResourceManager.GetString("TEXT_TICKER_EXPAND_DEFAULT_COL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_TICKER_EXPAND_DEFAULT_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_TICKER_EXPAND_DEFAULT_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_TICKER_EXPAND_MAX_COL() As String
            Get
                Return ResourceManager.GetString("TEXT_TICKER_EXPAND_MAX_COL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_TICKER_EXPAND_MAX_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_TICKER_EXPAND_MAX_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_TICKER_EXPAND_MIN_COL() As String
            Get
                Return ResourceManager.GetString("TEXT_TICKER_EXPAND_MIN_COL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_TICKER_EXPAND_MIN_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_TICKER_EXPAND_MIN_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_TICKER_MAX_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_TICKER_MAX_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_TICKER_MIN_ROW() As String
            Get
                Return ResourceManager.GetString("TEXT_TICKER_MIN_ROW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WARRANT() As String
            Get
                Return ResourceManager.GetString("TEXT_WARRANT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WARRANT_DEFAULT_COL() As String
            Get
                Return ResourceManager.GetString("TEXT_WARRANT_DEFAULT_COL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WARRANT_DEFAULT_PAGE() As String
            Get
                Return ResourceManager.GetString("TEXT_WARRANT_DEFAULT_PAGE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WARRANT_MAX_COL() As String
            Get
                Return ResourceManager.GetString("TEXT_WARRANT_MAX_COL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WARRANT_MAX_PAGE() As String
            Get
                Return ResourceManager.GetString("TEXT_WARRANT_MAX_PAGE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WARRANT_MIN_COL() As String
            Get
                Return ResourceManager.GetString("TEXT_WARRANT_MIN_COL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WARRANT_MIN_PAGE() As String
            Get
                Return ResourceManager.GetString("TEXT_WARRANT_MIN_PAGE", resourceCulture)
            End Get
        End Property
    End Class

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class resTypeSymbol

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SmartPortal.resTypeSymbol", GetType(resTypeSymbol).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property TEXT_COVERWARRANT() As String
            Get
                Return ResourceManager.GetString("TEXT_COVERWARRANT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_DEPOSITORYRECEIPT() As String
            Get
                Return ResourceManager.GetString("TEXT_DEPOSITORYRECEIPT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_DEPOSITORYRECEIPTFOREIGN() As String
            Get
                Return ResourceManager.GetString("TEXT_DEPOSITORYRECEIPTFOREIGN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_ETF() As String
            Get
                Return ResourceManager.GetString("TEXT_ETF", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FOREIGN() As String
            Get
                Return ResourceManager.GetString("TEXT_FOREIGN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FOREIGN_COMODITIES() As String
            Get
                Return ResourceManager.GetString("TEXT_FOREIGN_COMODITIES", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FOREIGN_EXCHANGE() As String
            Get
                Return ResourceManager.GetString("TEXT_FOREIGN_EXCHANGE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FOREIGN_INDEX() As String
            Get
                Return ResourceManager.GetString("TEXT_FOREIGN_INDEX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FUND() As String
            Get
                Return ResourceManager.GetString("TEXT_FUND", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_INDUSTRY() As String
            Get
                Return ResourceManager.GetString("TEXT_INDUSTRY", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MAI() As String
            Get
                Return ResourceManager.GetString("TEXT_MAI", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PREFERRED() As String
            Get
                Return ResourceManager.GetString("TEXT_PREFERRED", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PREFERREDFOREIGN() As String
            Get
                Return ResourceManager.GetString("TEXT_PREFERREDFOREIGN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SECTOR() As String
            Get
                Return ResourceManager.GetString("TEXT_SECTOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SET100() As String
            Get
                Return ResourceManager.GetString("TEXT_SET100", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SET50() As String
            Get
                Return ResourceManager.GetString("TEXT_SET50", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SETCLMV() As String
            Get
                Return ResourceManager.GetString("TEXT_SETCLMV", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SETHD() As String
            Get
                Return ResourceManager.GetString("TEXT_SETHD", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SETTHSI() As String
            Get
                Return ResourceManager.GetString("TEXT_SETTHSI", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SETWB() As String
            Get
                Return ResourceManager.GetString("TEXT_SETWB", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SSET() As String
            Get
                Return ResourceManager.GetString("TEXT_SSET", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SYMBOLCOVERWARRANT() As String
            Get
                Return ResourceManager.GetString("TEXT_SYMBOLCOVERWARRANT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SYMBOLDEPOSITORYRECEIPT() As String
            Get
                Return ResourceManager.GetString("TEXT_SYMBOLDEPOSITORYRECEIPT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SYMBOLDEPOSITORYRECEIPTFOREIGN() As String
            Get
                Return ResourceManager.GetString("TEXT_SYMBOLDEPOSITORYRECEIPTFOREIGN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SYMBOlETF() As String
            Get
                Return ResourceManager.GetString("TEXT_SYMBOlETF", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SYMBOLFOREIGN() As String
            Get
                Return ResourceManager.GetString("TEXT_SYMBOLFOREIGN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SYMBOLMAI() As String
            Get
                Return ResourceManager.GetString("TEXT_SYMBOLMAI", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SYMBOLPREFERRED() As String
            Get
                Return ResourceManager.GetString("TEXT_SYMBOLPREFERRED", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SYMBOLPREFERREDFOREIGN() As String
            Get
                Return ResourceManager.GetString("TEXT_SYMBOLPREFERREDFOREIGN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SYMBOLSET() As String
            Get
                Return ResourceManager.GetString("TEXT_SYMBOLSET", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SYMBOLSET100() As String
            Get
                Return ResourceManager.GetString("TEXT_SYMBOLSET100", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SYMBOLSET50() As String
            Get
                Return ResourceManager.GetString("TEXT_SYMBOLSET50", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SYMBOLTFEX() As String
            Get
                Return ResourceManager.GetString("TEXT_SYMBOLTFEX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SYMBOLUNITRUSTS() As String
            Get
                Return ResourceManager.GetString("TEXT_SYMBOLUNITRUSTS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SYMBOLUNITTRUSTSFOREIGN() As String
            Get
                Return ResourceManager.GetString("TEXT_SYMBOLUNITTRUSTSFOREIGN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SYMBOLWARRANT() As String
            Get
                Return ResourceManager.GetString("TEXT_SYMBOLWARRANT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_UNITRUSTS() As String
            Get
                Return ResourceManager.GetString("TEXT_UNITRUSTS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_UNITRUSTSFOREIGN() As String
            Get
                Return ResourceManager.GetString("TEXT_UNITRUSTSFOREIGN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WARRANT() As String
            Get
                Return ResourceManager.GetString("TEXT_WARRANT", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
