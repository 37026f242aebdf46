Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class resModuleProperty

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SmartPortal.resModuleProperty", GetType(resModuleProperty).Assembly)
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

        Friend Shared ReadOnly Property TEXT_ACCVAL_VALUE() As String
            Get
                Return ResourceManager.GetString("TEXT_ACCVAL_VALUE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_ACCVOL_TYPE() As String
            Get
                Return ResourceManager.GetString("TEXT_ACCVOL_TYPE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_ACCVOL_VALUE() As String
            Get
                Return ResourceManager.GetString("TEXT_ACCVOL_VALUE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_ACTIVEPOINTLINE() As String
            Get
                Return ResourceManager.GetString("TEXT_ACTIVEPOINTLINE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_ALIGN_RIGHT() As String
            Get
                Return ResourceManager.GetString("TEXT_ALIGN_RIGHT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_ALWAY_DISPLAY_DEFAULT() As String
            Get
                Return ResourceManager.GetString("TEXT_ALWAY_DISPLAY_DEFAULT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_ATM_CELL_BG_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_ATM_CELL_BG_COLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_ATM_LINE_BG_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_ATM_LINE_BG_COLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_AUTO_POINTLINE_REALTIME() As String
            Get
                Return ResourceManager.GetString("TEXT_AUTO_POINTLINE_REALTIME", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_AUTO_PRICESTYLE() As String
            Get
                Return ResourceManager.GetString("TEXT_AUTO_PRICESTYLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_AUTO_REALTIME_RECORD() As String
            Get
                Return ResourceManager.GetString("TEXT_AUTO_REALTIME_RECORD", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_AUTO_REFRESH() As String
            Get
                Return ResourceManager.GetString("TEXT_AUTO_REFRESH", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_AVG_TRANSECTION() As String
            Get
                Return ResourceManager.GetString("TEXT_AVG_TRANSECTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_AVGVAL5_EXCLUDE_DW() As String
            Get
                Return ResourceManager.GetString("TEXT_AVGVAL5_EXCLUDE_DW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_AVGVAL5_VALUE() As String
            Get
                Return ResourceManager.GetString("TEXT_AVGVAL5_VALUE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_BAR_WIDTH() As String
            Get
                Return ResourceManager.GetString("TEXT_BAR_WIDTH", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_BG_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_BG_COLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_BG_LASTTICK_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_BG_LASTTICK_COLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_BGPOINTLINE_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_BGPOINTLINE_COLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_BIDOFFER_TYPE() As String
            Get
                Return ResourceManager.GetString("TEXT_BIDOFFER_TYPE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_BIDOFFERVOL_TYPE() As String
            Get
                Return ResourceManager.GetString("TEXT_BIDOFFERVOL_TYPE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_BIGTRADE() As String
            Get
                Return ResourceManager.GetString("TEXT_BIGTRADE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_BIGVOLUME_TIME() As String
            Get
                Return ResourceManager.GetString("TEXT_BIGVOLUME_TIME", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_BORDERPOINTLINE() As String
            Get
                Return ResourceManager.GetString("TEXT_BORDERPOINTLINE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_BUTTON_SELECTED() As String
            Get
                Return ResourceManager.GetString("TEXT_BUTTON_SELECTED", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_BUYSELL_STYLE() As String
            Get
                Return ResourceManager.GetString("TEXT_BUYSELL_STYLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CATEGORY() As String
            Get
                Return ResourceManager.GetString("TEXT_CATEGORY", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CHART_3D() As String
            Get
                Return ResourceManager.GetString("TEXT_CHART_3D", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CHART_BGCOLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_CHART_BGCOLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CHART_DARVASBOX() As String
            Get
                Return ResourceManager.GetString("TEXT_CHART_DARVASBOX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CHART_DOWNCOLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_CHART_DOWNCOLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CHART_FIRSTRECORD() As String
            Get
                Return ResourceManager.GetString("TEXT_CHART_FIRSTRECORD", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CHART_FORECOLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_CHART_FORECOLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CHART_GRADIANT_BOTTOM() As String
            Get
                Return ResourceManager.GetString("TEXT_CHART_GRADIANT_BOTTOM", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CHART_GRADIANT_TOP() As String
            Get
                Return ResourceManager.GetString("TEXT_CHART_GRADIANT_TOP", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CHART_GRIDCOLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_CHART_GRIDCOLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CHART_LASTRECORD() As String
            Get
                Return ResourceManager.GetString("TEXT_CHART_LASTRECORD", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CHART_PERIODINTERVALS() As String
            Get
                Return ResourceManager.GetString("TEXT_CHART_PERIODINTERVALS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CHART_PERIODTYPE() As String
            Get
                Return ResourceManager.GetString("TEXT_CHART_PERIODTYPE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CHART_PRICESTYLE() As String
            Get
                Return ResourceManager.GetString("TEXT_CHART_PRICESTYLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CHART_TYPE() As String
            Get
                Return ResourceManager.GetString("TEXT_CHART_TYPE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CHART_UPCOLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_CHART_UPCOLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CHART_USEGRADIANT() As String
            Get
                Return ResourceManager.GetString("TEXT_CHART_USEGRADIANT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CHART_XGRID() As String
            Get
                Return ResourceManager.GetString("TEXT_CHART_XGRID", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CHART_XGRID_FIXEDSIZE() As String
            Get
                Return ResourceManager.GetString("TEXT_CHART_XGRID_FIXEDSIZE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CHART_YGRID() As String
            Get
                Return ResourceManager.GetString("TEXT_CHART_YGRID", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CHECKBOX_HIGHLIGHT() As String
            Get
                Return ResourceManager.GetString("TEXT_CHECKBOX_HIGHLIGHT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CM() As String
            Get
                Return ResourceManager.GetString("TEXT_CM", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_COLUMN() As String
            Get
                Return ResourceManager.GetString("TEXT_COLUMN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_COLUMN_LIST() As String
            Get
                Return ResourceManager.GetString("TEXT_COLUMN_LIST", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_COLUMN_STYLE() As String
            Get
                Return ResourceManager.GetString("TEXT_COLUMN_STYLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_COMPARISION_LISTS() As String
            Get
                Return ResourceManager.GetString("TEXT_COMPARISION_LISTS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CONDITION_ID() As String
            Get
                Return ResourceManager.GetString("TEXT_CONDITION_ID", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CONDITION_LIST() As String
            Get
                Return ResourceManager.GetString("TEXT_CONDITION_LIST", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CONDITION_LISTS() As String
            Get
                Return ResourceManager.GetString("TEXT_CONDITION_LISTS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CONTINUE_COUNT() As String
            Get
                Return ResourceManager.GetString("TEXT_CONTINUE_COUNT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CONTRACT_LIST() As String
            Get
                Return ResourceManager.GetString("TEXT_CONTRACT_LIST", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CONTROL_TYPE_LISTS() As String
            Get
                Return ResourceManager.GetString("TEXT_CONTROL_TYPE_LISTS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_CURRENT_PAGE() As String
            Get
                Return ResourceManager.GetString("TEXT_CURRENT_PAGE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_DATE_LIST() As String
            Get
                Return ResourceManager.GetString("TEXT_DATE_LIST", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_DATEOFFSET_LIST() As String
            Get
                Return ResourceManager.GetString("TEXT_DATEOFFSET_LIST", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_DATEPOINTLINE_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_DATEPOINTLINE_COLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_DATETYPE() As String
            Get
                Return ResourceManager.GetString("TEXT_DATETYPE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_DAY_AVG() As String
            Get
                Return ResourceManager.GetString("TEXT_DAY_AVG", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_DAY_DISP_UNIT() As String
            Get
                Return ResourceManager.GetString("TEXT_DAY_DISP_UNIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_DAY_DISP_VALUE() As String
            Get
                Return ResourceManager.GetString("TEXT_DAY_DISP_VALUE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_DAY_LIMIT() As String
            Get
                Return ResourceManager.GetString("TEXT_DAY_LIMIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_DAY_LIMITCOMPRESS() As String
            Get
                Return ResourceManager.GetString("TEXT_DAY_LIMITCOMPRESS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_DAY_LOAD_UNIT() As String
            Get
                Return ResourceManager.GetString("TEXT_DAY_LOAD_UNIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_DAY_LOAD_VALUE() As String
            Get
                Return ResourceManager.GetString("TEXT_DAY_LOAD_VALUE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_DAY_MAXLOAD() As String
            Get
                Return ResourceManager.GetString("TEXT_DAY_MAXLOAD", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_DAY_PRICESTYLE() As String
            Get
                Return ResourceManager.GetString("TEXT_DAY_PRICESTYLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_DAY_PS_INIT() As String
            Get
                Return ResourceManager.GetString("TEXT_DAY_PS_INIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_DEFAULT_ROW_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("TEXT_DEFAULT_ROW_TEMPLATE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_DIFFCENTER() As String
            Get
                Return ResourceManager.GetString("TEXT_DIFFCENTER", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_DIFFLEFT() As String
            Get
                Return ResourceManager.GetString("TEXT_DIFFLEFT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_DIFFRIGHT() As String
            Get
                Return ResourceManager.GetString("TEXT_DIFFRIGHT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_DISPLAY_COLUMN_LISTS() As String
            Get
                Return ResourceManager.GetString("TEXT_DISPLAY_COLUMN_LISTS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_DISPLAY_LASTTICK_UPDOWN() As String
            Get
                Return ResourceManager.GetString("TEXT_DISPLAY_LASTTICK_UPDOWN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_DIVIDEND() As String
            Get
                Return ResourceManager.GetString("TEXT_DIVIDEND", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_DOWN_BG_OUTLINE_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_DOWN_BG_OUTLINE_COLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_DOWN_OUTLINE_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_DOWN_OUTLINE_COLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_END_DATE() As String
            Get
                Return ResourceManager.GetString("TEXT_END_DATE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_END_TIME() As String
            Get
                Return ResourceManager.GetString("TEXT_END_TIME", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FILTER_DOWN() As String
            Get
                Return ResourceManager.GetString("TEXT_FILTER_DOWN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FILTER_FOREIGN() As String
            Get
                Return ResourceManager.GetString("TEXT_FILTER_FOREIGN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FILTER_INDUSTRY() As String
            Get
                Return ResourceManager.GetString("TEXT_FILTER_INDUSTRY", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FILTER_MAI() As String
            Get
                Return ResourceManager.GetString("TEXT_FILTER_MAI", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FILTER_MAIN() As String
            Get
                Return ResourceManager.GetString("TEXT_FILTER_MAIN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FILTER_NOCHG() As String
            Get
                Return ResourceManager.GetString("TEXT_FILTER_NOCHG", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FILTER_SET() As String
            Get
                Return ResourceManager.GetString("TEXT_FILTER_SET", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FILTER_SET100() As String
            Get
                Return ResourceManager.GetString("TEXT_FILTER_SET100", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FILTER_SET50() As String
            Get
                Return ResourceManager.GetString("TEXT_FILTER_SET50", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FILTER_SYMBOL() As String
            Get
                Return ResourceManager.GetString("TEXT_FILTER_SYMBOL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FILTER_TFEX_FUTURE() As String
            Get
                Return ResourceManager.GetString("TEXT_FILTER_TFEX_FUTURE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FILTER_TFEX_OPTIONS() As String
            Get
                Return ResourceManager.GetString("TEXT_FILTER_TFEX_OPTIONS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FILTER_TYPE() As String
            Get
                Return ResourceManager.GetString("TEXT_FILTER_TYPE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FILTER_UP() As String
            Get
                Return ResourceManager.GetString("TEXT_FILTER_UP", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FILTER_WARRANT() As String
            Get
                Return ResourceManager.GetString("TEXT_FILTER_WARRANT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FIRST_LOAD() As String
            Get
                Return ResourceManager.GetString("TEXT_FIRST_LOAD", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FONT_NAME() As String
            Get
                Return ResourceManager.GetString("TEXT_FONT_NAME", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FONT_SIZE() As String
            Get
                Return ResourceManager.GetString("TEXT_FONT_SIZE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FORE_LASTTICK_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_FORE_LASTTICK_COLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FOREIGN_NEWS_NAME() As String
            Get
                Return ResourceManager.GetString("TEXT_FOREIGN_NEWS_NAME", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FROM_YEAR() As String
            Get
                Return ResourceManager.GetString("TEXT_FROM_YEAR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_FUNDTYPE_ID() As String
            Get
                Return ResourceManager.GetString("TEXT_FUNDTYPE_ID", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_GRAPH_TRADE_LINE_ORDER() As String
            Get
                Return ResourceManager.GetString("TEXT_GRAPH_TRADE_LINE_ORDER", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_GRAPHTYPE() As String
            Get
                Return ResourceManager.GetString("TEXT_GRAPHTYPE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_GRID_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_GRID_COLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_GROUPPRICE_PERIOD() As String
            Get
                Return ResourceManager.GetString("TEXT_GROUPPRICE_PERIOD", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_GROUPPRICE_SELECT() As String
            Get
                Return ResourceManager.GetString("TEXT_GROUPPRICE_SELECT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_HANDLE_OUTLINE() As String
            Get
                Return ResourceManager.GetString("TEXT_HANDLE_OUTLINE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_HEIGHT() As String
            Get
                Return ResourceManager.GetString("TEXT_HEIGHT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_HIGHLIGHT_SECTOR() As String
            Get
                Return ResourceManager.GetString("TEXT_HIGHLIGHT_SECTOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_HIGHLIGHT_STOCK() As String
            Get
                Return ResourceManager.GetString("TEXT_HIGHLIGHT_STOCK", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_HOTNEWS_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_HOTNEWS_COLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_INDICATOR_COLOR1() As String
            Get
                Return ResourceManager.GetString("TEXT_INDICATOR_COLOR1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_INDICATOR_COLOR2() As String
            Get
                Return ResourceManager.GetString("TEXT_INDICATOR_COLOR2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_INDICATOR_COLOR3() As String
            Get
                Return ResourceManager.GetString("TEXT_INDICATOR_COLOR3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_INDICATOR_ID() As String
            Get
                Return ResourceManager.GetString("TEXT_INDICATOR_ID", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_INDICATOR_MATYPE1() As String
            Get
                Return ResourceManager.GetString("TEXT_INDICATOR_MATYPE1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_INDICATOR_MATYPE2() As String
            Get
                Return ResourceManager.GetString("TEXT_INDICATOR_MATYPE2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_INDICATOR_NAME() As String
            Get
                Return ResourceManager.GetString("TEXT_INDICATOR_NAME", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_INDICATOR_PARAM1() As String
            Get
                Return ResourceManager.GetString("TEXT_INDICATOR_PARAM1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_INDICATOR_PARAM2() As String
            Get
                Return ResourceManager.GetString("TEXT_INDICATOR_PARAM2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_INDICATOR_PARAM3() As String
            Get
                Return ResourceManager.GetString("TEXT_INDICATOR_PARAM3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_INDICATOR_PARAM4() As String
            Get
                Return ResourceManager.GetString("TEXT_INDICATOR_PARAM4", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_INDICATOR_SOURCE1() As String
            Get
                Return ResourceManager.GetString("TEXT_INDICATOR_SOURCE1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_INDICATOR_SOURCE2() As String
            Get
                Return ResourceManager.GetString("TEXT_INDICATOR_SOURCE2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_INDUSTRY_SYMBOL() As String
            Get
                Return ResourceManager.GetString("TEXT_INDUSTRY_SYMBOL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_INTERVAL() As String
            Get
                Return ResourceManager.GetString("TEXT_INTERVAL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_INTRA_LIMITCOMPRESS() As String
            Get
                Return ResourceManager.GetString("TEXT_INTRA_LIMITCOMPRESS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_INTRADAY_DISP_UNIT() As String
            Get
                Return ResourceManager.GetString("TEXT_INTRADAY_DISP_UNIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_INTRADAY_DISP_VALUE() As String
            Get
                Return ResourceManager.GetString("TEXT_INTRADAY_DISP_VALUE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_INTRADAY_LIMIT() As String
            Get
                Return ResourceManager.GetString("TEXT_INTRADAY_LIMIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_INTRADAY_LOAD_UNIT() As String
            Get
                Return ResourceManager.GetString("TEXT_INTRADAY_LOAD_UNIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_INTRADAY_LOAD_VALUE() As String
            Get
                Return ResourceManager.GetString("TEXT_INTRADAY_LOAD_VALUE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_INTRADAY_MAXLOAD() As String
            Get
                Return ResourceManager.GetString("TEXT_INTRADAY_MAXLOAD", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_INTRADAY_PRICESTYLE() As String
            Get
                Return ResourceManager.GetString("TEXT_INTRADAY_PRICESTYLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_INTRADAY_PS_INIT() As String
            Get
                Return ResourceManager.GetString("TEXT_INTRADAY_PS_INIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_ITMB_BG_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_ITMB_BG_COLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_LANGUAGE() As String
            Get
                Return ResourceManager.GetString("TEXT_LANGUAGE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_LEFT() As String
            Get
                Return ResourceManager.GetString("TEXT_LEFT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_LINK() As String
            Get
                Return ResourceManager.GetString("TEXT_LINK", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_LINKPOINTLINE() As String
            Get
                Return ResourceManager.GetString("TEXT_LINKPOINTLINE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_LOWER() As String
            Get
                Return ResourceManager.GetString("TEXT_LOWER", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_LS_LIST() As String
            Get
                Return ResourceManager.GetString("TEXT_LS_LIST", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MINUTE_DISP_UNIT() As String
            Get
                Return ResourceManager.GetString("TEXT_MINUTE_DISP_UNIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MINUTE_DISP_VALUE() As String
            Get
                Return ResourceManager.GetString("TEXT_MINUTE_DISP_VALUE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MINUTE_LIMIT() As String
            Get
                Return ResourceManager.GetString("TEXT_MINUTE_LIMIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MINUTE_LIMITCOMPRESS() As String
            Get
                Return ResourceManager.GetString("TEXT_MINUTE_LIMITCOMPRESS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MINUTE_LOAD_UNIT() As String
            Get
                Return ResourceManager.GetString("TEXT_MINUTE_LOAD_UNIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MINUTE_LOAD_VALUE() As String
            Get
                Return ResourceManager.GetString("TEXT_MINUTE_LOAD_VALUE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MINUTE_MAXLOAD() As String
            Get
                Return ResourceManager.GetString("TEXT_MINUTE_MAXLOAD", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MINUTE_PRICESTYLE() As String
            Get
                Return ResourceManager.GetString("TEXT_MINUTE_PRICESTYLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MINUTE_PS_INIT() As String
            Get
                Return ResourceManager.GetString("TEXT_MINUTE_PS_INIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MODE_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_MODE_COLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MODE_DISPLAY() As String
            Get
                Return ResourceManager.GetString("TEXT_MODE_DISPLAY", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MODE_GROUP() As String
            Get
                Return ResourceManager.GetString("TEXT_MODE_GROUP", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MONTH_DISP_UNIT() As String
            Get
                Return ResourceManager.GetString("TEXT_MONTH_DISP_UNIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MONTH_DISP_VALUE() As String
            Get
                Return ResourceManager.GetString("TEXT_MONTH_DISP_VALUE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MONTH_LIMIT() As String
            Get
                Return ResourceManager.GetString("TEXT_MONTH_LIMIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MONTH_LIMITCOMPRESS() As String
            Get
                Return ResourceManager.GetString("TEXT_MONTH_LIMITCOMPRESS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MONTH_LOAD_UNIT() As String
            Get
                Return ResourceManager.GetString("TEXT_MONTH_LOAD_UNIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MONTH_LOAD_VALUE() As String
            Get
                Return ResourceManager.GetString("TEXT_MONTH_LOAD_VALUE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MONTH_MAXLOAD() As String
            Get
                Return ResourceManager.GetString("TEXT_MONTH_MAXLOAD", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MONTH_PRICESTYLE() As String
            Get
                Return ResourceManager.GetString("TEXT_MONTH_PRICESTYLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MONTH_PS_INIT() As String
            Get
                Return ResourceManager.GetString("TEXT_MONTH_PS_INIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MOSTACITVE_FILTER_AVGVAL5() As String
            Get
                Return ResourceManager.GetString("TEXT_MOSTACITVE_FILTER_AVGVAL5", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MOSTACTIVE_BY_PERIOD_TYPE() As String
            Get
                Return ResourceManager.GetString("TEXT_MOSTACTIVE_BY_PERIOD_TYPE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MOSTACTIVE_CHECKBOX() As String
            Get
                Return ResourceManager.GetString("TEXT_MOSTACTIVE_CHECKBOX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MOSTACTIVE_TYPE() As String
            Get
                Return ResourceManager.GetString("TEXT_MOSTACTIVE_TYPE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MOSTACTIVE_VALUE_REFRESH() As String
            Get
                Return ResourceManager.GetString("TEXT_MOSTACTIVE_VALUE_REFRESH", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MULTI_COLUMN() As String
            Get
                Return ResourceManager.GetString("TEXT_MULTI_COLUMN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_MULTIMEDIA() As String
            Get
                Return ResourceManager.GetString("TEXT_MULTIMEDIA", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_NEW_SHORTFINANCIAL() As String
            Get
                Return ResourceManager.GetString("TEXT_NEW_SHORTFINANCIAL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_NEWSFOREIGN() As String
            Get
                Return ResourceManager.GetString("TEXT_NEWSFOREIGN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_NO_TRADE_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_NO_TRADE_COLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_NOCHG_OUTLINE_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_NOCHG_OUTLINE_COLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_NUM_PREV_NUM() As String
            Get
                Return ResourceManager.GetString("TEXT_NUM_PREV_NUM", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_NVDR_COST_DATE_AFTER() As String
            Get
                Return ResourceManager.GetString("TEXT_NVDR_COST_DATE_AFTER", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_NVDR_COST_DATE_BEFORE() As String
            Get
                Return ResourceManager.GetString("TEXT_NVDR_COST_DATE_BEFORE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_NVDR_COST_MODE_TYPE() As String
            Get
                Return ResourceManager.GetString("TEXT_NVDR_COST_MODE_TYPE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_NVDR_COST_PREV_DAY() As String
            Get
                Return ResourceManager.GetString("TEXT_NVDR_COST_PREV_DAY", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_NVDR_COST_SYMBOL_LIST() As String
            Get
                Return ResourceManager.GetString("TEXT_NVDR_COST_SYMBOL_LIST", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_OHLCPOINTLINE_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_OHLCPOINTLINE_COLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_OPEN_FROM_GRAHP() As String
            Get
                Return ResourceManager.GetString("TEXT_OPEN_FROM_GRAHP", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_OPTION_LISTS() As String
            Get
                Return ResourceManager.GetString("TEXT_OPTION_LISTS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_OTMB_BG_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_OTMB_BG_COLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PANELTITLE_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_PANELTITLE_COLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PBUY_VOL() As String
            Get
                Return ResourceManager.GetString("TEXT_PBUY_VOL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PCHG() As String
            Get
                Return ResourceManager.GetString("TEXT_PCHG", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PCHG_SYMBOL() As String
            Get
                Return ResourceManager.GetString("TEXT_PCHG_SYMBOL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PCMPR() As String
            Get
                Return ResourceManager.GetString("TEXT_PCMPR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PERIOD() As String
            Get
                Return ResourceManager.GetString("TEXT_PERIOD", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PERIOD_ID() As String
            Get
                Return ResourceManager.GetString("TEXT_PERIOD_ID", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PERIOD1() As String
            Get
                Return ResourceManager.GetString("TEXT_PERIOD1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PERIOD2() As String
            Get
                Return ResourceManager.GetString("TEXT_PERIOD2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PERIOD3() As String
            Get
                Return ResourceManager.GetString("TEXT_PERIOD3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PERIOD4() As String
            Get
                Return ResourceManager.GetString("TEXT_PERIOD4", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PERMISSION_COLUMN_LISTS() As String
            Get
                Return ResourceManager.GetString("TEXT_PERMISSION_COLUMN_LISTS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_POINTLINE_GRAPH() As String
            Get
                Return ResourceManager.GetString("TEXT_POINTLINE_GRAPH", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PORTFOLIOAFET_LIST() As String
            Get
                Return ResourceManager.GetString("TEXT_PORTFOLIOAFET_LIST", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PREV_NUM() As String
            Get
                Return ResourceManager.GetString("TEXT_PREV_NUM", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PREV_TYPE() As String
            Get
                Return ResourceManager.GetString("TEXT_PREV_TYPE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PRICE() As String
            Get
                Return ResourceManager.GetString("TEXT_PRICE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PRICE_LIST() As String
            Get
                Return ResourceManager.GetString("TEXT_PRICE_LIST", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PRICEOFFSET_LIST() As String
            Get
                Return ResourceManager.GetString("TEXT_PRICEOFFSET_LIST", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_PSELL_VOL() As String
            Get
                Return ResourceManager.GetString("TEXT_PSELL_VOL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_QTYPRICE() As String
            Get
                Return ResourceManager.GetString("TEXT_QTYPRICE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_QTYSELL() As String
            Get
                Return ResourceManager.GetString("TEXT_QTYSELL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_QUARTER_DISP_UNIT() As String
            Get
                Return ResourceManager.GetString("TEXT_QUARTER_DISP_UNIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_QUARTER_DISP_VALUE() As String
            Get
                Return ResourceManager.GetString("TEXT_QUARTER_DISP_VALUE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_QUARTER_LIMIT() As String
            Get
                Return ResourceManager.GetString("TEXT_QUARTER_LIMIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_QUARTER_LIMITCOMPRESS() As String
            Get
                Return ResourceManager.GetString("TEXT_QUARTER_LIMITCOMPRESS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_QUARTER_LOAD_UNIT() As String
            Get
                Return ResourceManager.GetString("TEXT_QUARTER_LOAD_UNIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_QUARTER_LOAD_VALUE() As String
            Get
                Return ResourceManager.GetString("TEXT_QUARTER_LOAD_VALUE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_QUARTER_MAXLOAD() As String
            Get
                Return ResourceManager.GetString("TEXT_QUARTER_MAXLOAD", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_QUARTER_PRICESTYLE() As String
            Get
                Return ResourceManager.GetString("TEXT_QUARTER_PRICESTYLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_QUARTER_PS_INIT() As String
            Get
                Return ResourceManager.GetString("TEXT_QUARTER_PS_INIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_REFRESH_TIME() As String
            Get
                Return ResourceManager.GetString("TEXT_REFRESH_TIME", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_RISK_FREE_RATE() As String
            Get
                Return ResourceManager.GetString("TEXT_RISK_FREE_RATE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_ROW_LIST() As String
            Get
                Return ResourceManager.GetString("TEXT_ROW_LIST", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_ROWS() As String
            Get
                Return ResourceManager.GetString("TEXT_ROWS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_RSS() As String
            Get
                Return ResourceManager.GetString("TEXT_RSS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_RSS_GROUP() As String
            Get
                Return ResourceManager.GetString("TEXT_RSS_GROUP", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_RSS_INTERVAL() As String
            Get
                Return ResourceManager.GetString("TEXT_RSS_INTERVAL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_RSS_READED() As String
            Get
                Return ResourceManager.GetString("TEXT_RSS_READED", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SAVE_OPTIONS() As String
            Get
                Return ResourceManager.GetString("TEXT_SAVE_OPTIONS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SECTOR() As String
            Get
                Return ResourceManager.GetString("TEXT_SECTOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SECTOR_SYMBOL() As String
            Get
                Return ResourceManager.GetString("TEXT_SECTOR_SYMBOL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SELL() As String
            Get
                Return ResourceManager.GetString("TEXT_SELL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SEQ_LISTS() As String
            Get
                Return ResourceManager.GetString("TEXT_SEQ_LISTS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SHOW_FISCAL_YEAR_END() As String
            Get
                Return ResourceManager.GetString("TEXT_SHOW_FISCAL_YEAR_END", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SORT_COLUMN() As String
            Get
                Return ResourceManager.GetString("TEXT_SORT_COLUMN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SORT_OPTION() As String
            Get
                Return ResourceManager.GetString("TEXT_SORT_OPTION", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SORT_TYPE() As String
            Get
                Return ResourceManager.GetString("TEXT_SORT_TYPE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SORT_TYPE_LISTS() As String
            Get
                Return ResourceManager.GetString("TEXT_SORT_TYPE_LISTS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SORTABLE_LISTS() As String
            Get
                Return ResourceManager.GetString("TEXT_SORTABLE_LISTS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SOURCE() As String
            Get
                Return ResourceManager.GetString("TEXT_SOURCE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SPREAD_PRICE_TIME() As String
            Get
                Return ResourceManager.GetString("TEXT_SPREAD_PRICE_TIME", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SPREAD_PRICE1() As String
            Get
                Return ResourceManager.GetString("TEXT_SPREAD_PRICE1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SPREAD_PRICE2() As String
            Get
                Return ResourceManager.GetString("TEXT_SPREAD_PRICE2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SPREAD_PRICE3() As String
            Get
                Return ResourceManager.GetString("TEXT_SPREAD_PRICE3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_START_DATE() As String
            Get
                Return ResourceManager.GetString("TEXT_START_DATE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_START_TIME() As String
            Get
                Return ResourceManager.GetString("TEXT_START_TIME", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_STD_TEMPLATE_WINDOW_KEY() As String
            Get
                Return ResourceManager.GetString("TEXT_STD_TEMPLATE_WINDOW_KEY", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_STRICK_PRICE_BG_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_STRICK_PRICE_BG_COLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_STRICK_PRICE_FONT_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_STRICK_PRICE_FONT_COLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_STRING_DISPLAY_LISTS() As String
            Get
                Return ResourceManager.GetString("TEXT_STRING_DISPLAY_LISTS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SYMBOL_LIST() As String
            Get
                Return ResourceManager.GetString("TEXT_SYMBOL_LIST", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SYMBOL_LISTGROUP() As String
            Get
                Return ResourceManager.GetString("TEXT_SYMBOL_LISTGROUP", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SYMBOL_PRICE1() As String
            Get
                Return ResourceManager.GetString("TEXT_SYMBOL_PRICE1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SYMBOL_PRICE2() As String
            Get
                Return ResourceManager.GetString("TEXT_SYMBOL_PRICE2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SYMBOL_PRICE3() As String
            Get
                Return ResourceManager.GetString("TEXT_SYMBOL_PRICE3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_SYMBOL_TYPE() As String
            Get
                Return ResourceManager.GetString("TEXT_SYMBOL_TYPE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_TEMPLATE_NAME() As String
            Get
                Return ResourceManager.GetString("TEXT_TEMPLATE_NAME", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_TIME() As String
            Get
                Return ResourceManager.GetString("TEXT_TIME", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_TO_YEAR() As String
            Get
                Return ResourceManager.GetString("TEXT_TO_YEAR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_TOP() As String
            Get
                Return ResourceManager.GetString("TEXT_TOP", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_TOPIC() As String
            Get
                Return ResourceManager.GetString("TEXT_TOPIC", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_TRADE_REPORT_TYPE() As String
            Get
                Return ResourceManager.GetString("TEXT_TRADE_REPORT_TYPE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_TRADELOG_TYPE() As String
            Get
                Return ResourceManager.GetString("TEXT_TRADELOG_TYPE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_TRADING_DAY() As String
            Get
                Return ResourceManager.GetString("TEXT_TRADING_DAY", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_TYPE_COMPARE() As String
            Get
                Return ResourceManager.GetString("TEXT_TYPE_COMPARE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_TYPE_FOREIGN() As String
            Get
                Return ResourceManager.GetString("TEXT_TYPE_FOREIGN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_TYPE_VALUE() As String
            Get
                Return ResourceManager.GetString("TEXT_TYPE_VALUE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_UP_BG_OUTLINE_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_UP_BG_OUTLINE_COLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_UP_OUTLINE_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_UP_OUTLINE_COLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_UPPER() As String
            Get
                Return ResourceManager.GetString("TEXT_UPPER", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_URL() As String
            Get
                Return ResourceManager.GetString("TEXT_URL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_USECANDLE_OUTLINE() As String
            Get
                Return ResourceManager.GetString("TEXT_USECANDLE_OUTLINE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_VALUE_IM() As String
            Get
                Return ResourceManager.GetString("TEXT_VALUE_IM", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_VALUE_LISTS() As String
            Get
                Return ResourceManager.GetString("TEXT_VALUE_LISTS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_VALUE_MM() As String
            Get
                Return ResourceManager.GetString("TEXT_VALUE_MM", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_VALUE1_LISTS() As String
            Get
                Return ResourceManager.GetString("TEXT_VALUE1_LISTS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_VALUE2_LISTS() As String
            Get
                Return ResourceManager.GetString("TEXT_VALUE2_LISTS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_VAT() As String
            Get
                Return ResourceManager.GetString("TEXT_VAT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_VISIBLE_COLUMN() As String
            Get
                Return ResourceManager.GetString("TEXT_VISIBLE_COLUMN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_VOL_TYPE_MODE() As String
            Get
                Return ResourceManager.GetString("TEXT_VOL_TYPE_MODE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WARRANT_TYPE() As String
            Get
                Return ResourceManager.GetString("TEXT_WARRANT_TYPE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WARRANT_VALUE() As String
            Get
                Return ResourceManager.GetString("TEXT_WARRANT_VALUE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WEEK_DISP_UNIT() As String
            Get
                Return ResourceManager.GetString("TEXT_WEEK_DISP_UNIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WEEK_DISP_VALUE() As String
            Get
                Return ResourceManager.GetString("TEXT_WEEK_DISP_VALUE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WEEK_LIMIT() As String
            Get
                Return ResourceManager.GetString("TEXT_WEEK_LIMIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WEEK_LIMITCOMPRESS() As String
            Get
                Return ResourceManager.GetString("TEXT_WEEK_LIMITCOMPRESS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WEEK_LOAD_UNIT() As String
            Get
                Return ResourceManager.GetString("TEXT_WEEK_LOAD_UNIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WEEK_LOAD_VALUE() As String
            Get
                Return ResourceManager.GetString("TEXT_WEEK_LOAD_VALUE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WEEK_MAXLOAD() As String
            Get
                Return ResourceManager.GetString("TEXT_WEEK_MAXLOAD", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WEEK_PRICESTYLE() As String
            Get
                Return ResourceManager.GetString("TEXT_WEEK_PRICESTYLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WEEK_PS_INIT() As String
            Get
                Return ResourceManager.GetString("TEXT_WEEK_PS_INIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WHERE_DATE() As String
            Get
                Return ResourceManager.GetString("TEXT_WHERE_DATE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_WIDTH() As String
            Get
                Return ResourceManager.GetString("TEXT_WIDTH", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_XGRIDSTYLE() As String
            Get
                Return ResourceManager.GetString("TEXT_XGRIDSTYLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_XSCALE_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_XSCALE_COLOR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_YEAR_DISP_UNIT() As String
            Get
                Return ResourceManager.GetString("TEXT_YEAR_DISP_UNIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_YEAR_DISP_VALUE() As String
            Get
                Return ResourceManager.GetString("TEXT_YEAR_DISP_VALUE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_YEAR_LIMIT() As String
            Get
                Return ResourceManager.GetString("TEXT_YEAR_LIMIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_YEAR_LIMITCOMPRESS() As String
            Get
                Return ResourceManager.GetString("TEXT_YEAR_LIMITCOMPRESS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_YEAR_LOAD_UNIT() As String
            Get
                Return ResourceManager.GetString("TEXT_YEAR_LOAD_UNIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_YEAR_LOAD_VALUE() As String
            Get
                Return ResourceManager.GetString("TEXT_YEAR_LOAD_VALUE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_YEAR_MAXLOAD() As String
            Get
                Return ResourceManager.GetString("TEXT_YEAR_MAXLOAD", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_YEAR_PRICESTYLE() As String
            Get
                Return ResourceManager.GetString("TEXT_YEAR_PRICESTYLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_YEAR_PS_INIT() As String
            Get
                Return ResourceManager.GetString("TEXT_YEAR_PS_INIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_YGRIDSTYLE() As String
            Get
                Return ResourceManager.GetString("TEXT_YGRIDSTYLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TEXT_YSCALE_COLOR() As String
            Get
                Return ResourceManager.GetString("TEXT_YSCALE_COLOR", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
