' Holds the program-wide state that forms and helpers share: the host control reference, grid
' column and condition option lists, and string-keyed dictionaries of criteria, periods, asset
' management, tax allowance and fund categories.
Imports Newtonsoft.Json
Imports TorneRel.Libraries.WebServiceAPI
Imports RestSharp

Module mdlMain

    Public arrColName() As String = {"Blank", "Symbol", "NAV", "Chg"}
    Public arrColWidth() As Double = {0, 13, 11, 7, 7, 7, 7}
    ''' <summary>
    ''' Stays Nothing until it is assigned; DetectErrorMsg skips reporting while it is unset.
    ''' </summary>
    Public RefMainApp As ucFundRanking = Nothing
    Public arrColConditionName() As String = {"Blank", "Seg", "", "Option", "Condition", "Value", "", "Order"}
    Public arrCondition() As String = {"None", ">", ">=", "=", "<=", "<", "Between"}
    Public arrSortType() As String = {"Ascending", "Descending"}
    Public dictCriteria As New Dictionary(Of String, clsCriteria)
    Public frmConditionSetting As frmConditionScan = Nothing
    Public listFundCategory = Nothing
    Public oFundCategoryItem = Nothing
    Public dictPeriod As New Dictionary(Of String, clsPeriods)
    Public dictAssetManagement As New Dictionary(Of String, FundBrokerItem)
    Public dictFundTaxAllowance As New Dictionary(Of String, clsFundTaxAllowanceItem)
    Public dictFundCategoryByAsset As New Dictionary(Of String, Dictionary(Of String, clsFundCategoryItem))
End Module
