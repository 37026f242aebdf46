Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class resStandardTemplate
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SmartPortal.resStandardTemplate", GetType(resStandardTemplate).Assembly)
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
        
        Friend Shared ReadOnly Property AFETMIXQUOTE_HOTKEY_PARAM() As String
            Get
                Return ResourceManager.GetString("AFETMIXQUOTE_HOTKEY_PARAM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AFETMIXQUOTE_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("AFETMIXQUOTE_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AFETPORTFOLIO_HOTKEY_PARAM() As String
            Get
                Return ResourceManager.GetString("AFETPORTFOLIO_HOTKEY_PARAM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AFETPORTFOLIO_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("AFETPORTFOLIO_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AFETQUOTE_HOTKEY_PARAM() As String
            Get
                Return ResourceManager.GetString("AFETQUOTE_HOTKEY_PARAM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property AFETQUOTE_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("AFETQUOTE_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ANALYSIS_STOCK_HOTKEY_PARAM() As String
            Get
                Return ResourceManager.GetString("ANALYSIS_STOCK_HOTKEY_PARAM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ANALYSIS_STOCK_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("ANALYSIS_STOCK_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property COMPARE_AVG_VOL5_HOTKEY_PARAM() As String
            Get
                Return ResourceManager.GetString("COMPARE_AVG_VOL5_HOTKEY_PARAM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property COMPARE_AVG_VOL5_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("COMPARE_AVG_VOL5_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EXCHANGE_HOTKEY_PARAM() As String
            Get
                Return ResourceManager.GetString("EXCHANGE_HOTKEY_PARAM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property EXCHANGE_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("EXCHANGE_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FOREIGN_HOTKEY_PARAM() As String
            Get
                Return ResourceManager.GetString("FOREIGN_HOTKEY_PARAM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FOREIGN_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("FOREIGN_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FUND_FLOW_HOTKEY_PARAM() As String
            Get
                Return ResourceManager.GetString("FUND_FLOW_HOTKEY_PARAM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FUND_FLOW_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("FUND_FLOW_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FUTUREQUOTE_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("FUTUREQUOTE_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GRAPH_HOTKEY_PARAM() As String
            Get
                Return ResourceManager.GetString("GRAPH_HOTKEY_PARAM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property GRAPH_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("GRAPH_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property IMPACT_HOTKEY_PARAM() As String
            Get
                Return ResourceManager.GetString("IMPACT_HOTKEY_PARAM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property IMPACT_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("IMPACT_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MARKET_HOTKEY_PARAM() As String
            Get
                Return ResourceManager.GetString("MARKET_HOTKEY_PARAM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MARKET_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("MARKET_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MIX1_HOTKEY_PARAM() As String
            Get
                Return ResourceManager.GetString("MIX1_HOTKEY_PARAM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MIX1_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("MIX1_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MIX2_HOTKEY_PARAM() As String
            Get
                Return ResourceManager.GetString("MIX2_HOTKEY_PARAM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MIX2_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("MIX2_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MOSTACTIVE_HOTKEY_PARAM() As String
            Get
                Return ResourceManager.GetString("MOSTACTIVE_HOTKEY_PARAM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MOSTACTIVE_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("MOSTACTIVE_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NEWS_HOTKEY_PARAM() As String
            Get
                Return ResourceManager.GetString("NEWS_HOTKEY_PARAM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NEWS_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("NEWS_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NEWSFOREIGN_HOTKEY_PARAM() As String
            Get
                Return ResourceManager.GetString("NEWSFOREIGN_HOTKEY_PARAM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NEWSFOREIGN_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("NEWSFOREIGN_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NVDR_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("NVDR_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PORTFOLIO_HOTKEY_PARAM() As String
            Get
                Return ResourceManager.GetString("PORTFOLIO_HOTKEY_PARAM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PORTFOLIO_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("PORTFOLIO_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SCAN_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("SCAN_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property STOCKINFO_HOTKEY_PARAM() As String
            Get
                Return ResourceManager.GetString("STOCKINFO_HOTKEY_PARAM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property STOCKINFO_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("STOCKINFO_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property STOCKQUOTE_HOTKEY_PARAM() As String
            Get
                Return ResourceManager.GetString("STOCKQUOTE_HOTKEY_PARAM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property STOCKQUOTE_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("STOCKQUOTE_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TFEXMOSTACTIVE_HOTKEY_PARAM() As String
            Get
                Return ResourceManager.GetString("TFEXMOSTACTIVE_HOTKEY_PARAM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TFEXMOSTACTIVE_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("TFEXMOSTACTIVE_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TFEXOPTIONQUOTE_HOTKEY_PARAM() As String
            Get
                Return ResourceManager.GetString("TFEXOPTIONQUOTE_HOTKEY_PARAM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TFEXOPTIONQUOTE_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("TFEXOPTIONQUOTE_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TFEXPORTFOLIO_HOTKEY_PARAM() As String
            Get
                Return ResourceManager.GetString("TFEXPORTFOLIO_HOTKEY_PARAM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TFEXPORTFOLIO_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("TFEXPORTFOLIO_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TFEXQUOTE_HOTKEY_PARAM() As String
            Get
                Return ResourceManager.GetString("TFEXQUOTE_HOTKEY_PARAM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TFEXQUOTE_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("TFEXQUOTE_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WARRANT_HOTKEY_PARAM() As String
            Get
                Return ResourceManager.GetString("WARRANT_HOTKEY_PARAM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WARRANT_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("WARRANT_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property YAHOOFINANCE_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("YAHOOFINANCE_TEMPLATE", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
