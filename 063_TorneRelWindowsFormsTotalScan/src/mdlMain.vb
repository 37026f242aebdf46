' Holds application-wide state as public module fields that any code in the project can reach
' without qualification. It keeps references to forms and combo boxes, lookup dictionaries for
' criteria, indicators and favourites, and flags for optional index groups. It also keeps
' counters, each paired with a limit. No logic runs here, so other code reads, writes and
' initialises every value.
Imports System.Runtime.InteropServices
Imports TorneRel.Windows.Forms.StockGridView.clsObject

Module mdlMain
#Region "Properties"
    ''' <summary>
    ''' Starts as Nothing, so code must check it before use until a scan control is assigned.
    ''' </summary>
    Public wcRefTotalScan As wcTotalScan = Nothing
    Public frmInputBox As frmInput
    Public frmCondition As frmConditionSetting
    ''' <summary>
    ''' Created with New, so it can be filled without a null check; the default comparer makes its
    ''' string keys case-sensitive.
    ''' </summary>
    Public dictCriteria As New Dictionary(Of String, clsCriteria)
    Public bSupportTfex As Boolean
    ''' <summary>
    ''' Old and new indicator names line up by position, and both arrays hold 16 entries. Entry 0
    ''' "PE" pairs with "P/E", and entry 12 "Market Cap(Mil)" pairs with "Market Cap(M฿)". Adding a
    ''' name to one array without the other shifts every later pair.
    ''' </summary>
    Public arrIndicatorOld() As String = {"PE", "PBV", "Dividend", "AvgVal5", _
                                          "A Shape 3 days", "A Shape 5 days", "V Shape 3 days", "V Shape 5 days", _
                                          _
                                          "High Price Falling For 3 days", "High Price Rising For 3 days", _
                                          "Low Price Falling For 3 days", "Low Price Rising For 3 days", _
                                          "Market Cap(Mil)", "Gross Margin", "Investment Cash Flow", _
                                          "Operating Cash Flow"}
    'Add New Indicator
    Public arrIndicatorNew() As String = {"P/E", "P/BV", "Dividend(%)", "AvgVal5(K฿)", _
                                          "A Shape 3 Days(High)", "A Shape 5 Days(High)", "V Shape 3 Days(Low)", "V Shape 5 Days(Low)", _
                                          _
                                          "High Price Falling For 3 Days", "High Price Rising For 3 Days", _
                                          "Low Price Falling For 3 Days", "Low Price Rising For 3 Days", _
                                          "Market Cap(M฿)", "%Gross Margin", "Investment Cash Flow(M฿)", _
                                          "Operating Cash Flow(M฿)"}
    ''' <summary>
    ''' These three dictionaries are declared without New, so they stay Nothing until assigned,
    ''' unlike the dictionaries created above and below.
    ''' </summary>
    Public dictIndicatorGroups As Dictionary(Of String, clsDisplayIndicator)
    Public dictIndicatorDisplayGroupsName As Dictionary(Of String, String)
    Public dictProblemsCondition As Dictionary(Of String, clsCondition)
    ''Cloud
    Public frmConditionCloud As frmConditionSettingCloud
    Public dictInformations As Dictionary(Of String, String)
    ''' <summary>
    ''' Each counter starts at the Integer default of 0 and pairs with the Max field after it, whose
    ''' limit defaults to 10.
    ''' </summary>
    Public intGetInfoNumber As Integer
    Public intMaxGetInfoNumber As Integer = 10
    Public intGetParamNumber As Integer
    Public intMaxGetParamNumber As Integer = 10
    Public intGetIndicatorChangedNameNumber As Integer
    Public intMaxGetIndicatorChangedNameNumber As Integer = 10
    Public bGetInfoAction As Boolean
    Public frmInformation As frmInformations
    Public strSETNotDW As String = "SET (Exclude DW)"
    Public dictAllDisplayIndicators As New Dictionary(Of String, clsConfiguration)
    Public dictAllSqlIndicators As New Dictionary(Of String, clsConfiguration)
    Public bInitialCombobox As Boolean
    ''' <summary>
    ''' The combo boxes come in growth/decrease pairs for four areas: analysis, price pattern,
    ''' fundamental and valuation. All of them start as Nothing.
    ''' </summary>
    Public oListOfGrowthAnalysis As ComboBox
    Public oListOfDecreaseAnalysis As ComboBox
    Public oListOfGrowthPricePattern As ComboBox
    Public oListOfDecreasePricePattern As ComboBox

    Public oListOfGrowthFundamental As ComboBox
    Public oListOfDecreaseFundamental As ComboBox
    Public oListOfGrowthValuation As ComboBox
    Public oListOfDecreaseValuation As ComboBox

    Public dictMyFavorite As New Dictionary(Of String, String)
    Public dictElementSymbolGroup As New Dictionary(Of String, String)
    ''' <summary>
    ''' These default to empty strings rather than Nothing, so string methods can be called on them
    ''' before any assignment.
    ''' </summary>
    Public strIndicatorParameter As String = ""
    Public strIndicatorChangedName As String = ""
    Public bInitialIndicatorChangedName As Boolean = False
    ''' <summary>
    ''' Each support flag defaults to False, and the UseName strings below give the group names that
    ''' go with the SETTHSI, SET50FF and SET100FF flags.
    ''' </summary>
    Public bIsSupportSETTHSIChangeName As Boolean = False
    Public bIsSupportSET50FF As Boolean = False
    Public bIsSupportSET100FF As Boolean = False
    Public strSETTHSIUseName As String = "SETESG"
    Public strSET50FFUseName As String = "SET50FF"
    Public strSET100FFUseName As String = "SET100FF"
    Public bIsSupportDRGroup As Boolean = False
    Public bIsSupportDRxGroup As Boolean = False

#End Region

End Module
