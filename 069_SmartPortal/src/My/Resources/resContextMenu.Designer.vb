Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class resContextMenu
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SmartPortal.resContextMenu", GetType(resContextMenu).Assembly)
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
        
        Friend Shared ReadOnly Property TEXT_ALERT_SETTING() As String
            Get
                Return ResourceManager.GetString("TEXT_ALERT_SETTING", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_ATMCELL_BG_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_ATMCELL_BG_COLOR", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_ATMLine_BG_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_ATMLine_BG_COLOR", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_DELETE_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("TEXT_DELETE_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_EFIN_KNOWLEDGE() As String
            Get
                Return ResourceManager.GetString("TEXT_EFIN_KNOWLEDGE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_HELP() As String
            Get
                Return ResourceManager.GetString("TEXT_HELP", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_HOTKEY() As String
            Get
                Return ResourceManager.GetString("TEXT_HOTKEY", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_HOTNEWS_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_HOTNEWS_COLOR", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_ITMB_BG_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_ITMB_BG_COLOR", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_MENU_AVGPO_PRICE() As String
            Get
                Return ResourceManager.GetString("TEXT_MENU_AVGPO_PRICE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_MENU_BG_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_MENU_BG_COLOR", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_MENU_BRING_TO_FRONT() As String
            Get
                Return ResourceManager.GetString("TEXT_MENU_BRING_TO_FRONT", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_MENU_CLEAR_SCREEN() As String
            Get
                Return ResourceManager.GetString("TEXT_MENU_CLEAR_SCREEN", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_MENU_CLONE() As String
            Get
                Return ResourceManager.GetString("TEXT_MENU_CLONE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_MENU_CLOSE_ALL_BUT_THIS_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("TEXT_MENU_CLOSE_ALL_BUT_THIS_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_MENU_CLOSE_ALL_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("TEXT_MENU_CLOSE_ALL_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_MENU_CLOSE_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("TEXT_MENU_CLOSE_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_MENU_COMMUNITY() As String
            Get
                Return ResourceManager.GetString("TEXT_MENU_COMMUNITY", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_MENU_EXPORT() As String
            Get
                Return ResourceManager.GetString("TEXT_MENU_EXPORT", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_MENU_FONT() As String
            Get
                Return ResourceManager.GetString("TEXT_MENU_FONT", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_MENU_FONT_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_MENU_FONT_COLOR", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_MENU_GRAPH_TRADE_LINE() As String
            Get
                Return ResourceManager.GetString("TEXT_MENU_GRAPH_TRADE_LINE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_MENU_GRID_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_MENU_GRID_COLOR", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_MENU_INDICATORS() As String
            Get
                Return ResourceManager.GetString("TEXT_MENU_INDICATORS", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_MENU_LINK_1() As String
            Get
                Return ResourceManager.GetString("TEXT_MENU_LINK_1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_MENU_LINK_2() As String
            Get
                Return ResourceManager.GetString("TEXT_MENU_LINK_2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_MENU_LINK_3() As String
            Get
                Return ResourceManager.GetString("TEXT_MENU_LINK_3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_MENU_LINK_4() As String
            Get
                Return ResourceManager.GetString("TEXT_MENU_LINK_4", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_MENU_PROPERTIES() As String
            Get
                Return ResourceManager.GetString("TEXT_MENU_PROPERTIES", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_MENU_RESET_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("TEXT_MENU_RESET_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_MENU_RTD() As String
            Get
                Return ResourceManager.GetString("TEXT_MENU_RTD", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_MENU_SAVE_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("TEXT_MENU_SAVE_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_MENU_SEND_TO_BACK() As String
            Get
                Return ResourceManager.GetString("TEXT_MENU_SEND_TO_BACK", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_MENU_TOOL() As String
            Get
                Return ResourceManager.GetString("TEXT_MENU_TOOL", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_MENU_TOOL_TRENDLINE() As String
            Get
                Return ResourceManager.GetString("TEXT_MENU_TOOL_TRENDLINE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_NOTRADE_FONT_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_NOTRADE_FONT_COLOR", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_OTMB_BG_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_OTMB_BG_COLOR", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_REFRESH_WINDOWS() As String
            Get
                Return ResourceManager.GetString("TEXT_REFRESH_WINDOWS", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_RENAME_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("TEXT_RENAME_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_SAVEAS_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("TEXT_SAVEAS_TEMPLATE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_STRICKPRICE_BG_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_STRICKPRICE_BG_COLOR", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_STRICKPRICE_FONT_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_STRICKPRICE_FONT_COLOR", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TEXT_WINDOWS() As String
            Get
                Return ResourceManager.GetString("TEXT_WINDOWS", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
