''' <summary>
''' Holds state shared across the plugin: grid column names with index-matched widths, the
''' comparison and sort choices, stored criteria keyed by name, the settings form, and the main-app
''' reference DetectErrorMsg reports to. It also holds the feature flags and configurable group
''' labels that the symbol-type conversions in mdlFunctions read.
''' </summary>
Module mdlMain

    Public arrColName() As String = {"Blank", "Symbol", "Last", "Chg"}
    Public arrColWidth() As Double = {0, 13, 11, 7}

    Public arrColConditionName() As String = {"Blank", "Seg", "", "Option", "Condition", "Value", "", "Order"}


    Public arrCondition() As String = {"None", ">", ">=", "=", "<=", "<", "Between"}

    Public arrSortType() As String = {"Ascending", "Descending"}

    Public dictCriteria As New Dictionary(Of String, clsCriteria)

    Public frmConditionSetting As frmConditionScan


    Public strSETExcludeDW As String = "SET (Exclude DW)"
    Public strDW As String = "DERIVATIVE WARRANT"

    Public RefMainApp As wcScanTopFundamental = Nothing

    Public bIsSupportSETTHSIChangeName As Boolean = False
    Public bIsSupportSET50FF As Boolean = False
    Public bIsSupportSET100FF As Boolean = False

    Public strSETTHSIUseName As String = "SETESG"
    Public strSET50FFUseName As String = "SET50FF"
    Public strSET100FFUseName As String = "SET100FF"

    Public bIsSupportDRGroup As Boolean = False
    Public bIsSupportDRxGroup As Boolean = False
End Module
