' Turns grid column captions into the names of fund-data fields, and declares the index enums and
' delegate signatures that the user control shares. GetNameEnumDisplayByColumn takes a caption
' such as "%Chg" and returns a ParamPriceFundAdvance member name, so a caller can get from what a
' header shows to a field key. idx, ParamPriceFundAdvance and enumColDefaultFund list the same 57
' fields in the same order. idx puts a Blank slot at 0 and starts its fields at 1, while the other
' two start at 0, so a value moved between them must be shifted by one. The nested delegates fix
' the arguments that the control's events and callbacks carry.
Imports TorneRel.Libraries.WebService

Partial Public Class ucPriceFundAdvance
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns the member's name as text, not its number, because ToString on an enum value gives
    ''' the name: "%Chg" yields "PChg", "NAV" yields "Nav" and "Return (%) 1M" yields "ReturnPer1M".
    ''' Matching is on the whole caption. Any caption without a case, including a reworded one or
    ''' one with extra spaces, falls through and comes back unchanged. The seven fields with no case
    ''' here (FundTypeName, Fullname, FundAsset, IsDividend, PrevNav, ProjId, UniqueId) likewise
    ''' only come back as their own input.
    ''' </summary>
    Public Function GetNameEnumDisplayByColumn(ByVal strCol As String) As String
        Try
            Select Case strCol
                Case "Symbol"
                    Return ParamPriceFundAdvance.Symbol.ToString
                Case "Fund Type"
                    Return ParamPriceFundAdvance.FundType.ToString
                Case "Fact Sheet"
                    Return ParamPriceFundAdvance.FactSheet.ToString
                Case "%Chg"
                    Return ParamPriceFundAdvance.PChg.ToString
                Case "Chg"
                    Return ParamPriceFundAdvance.Chg.ToString
                Case "NAV"
                    Return ParamPriceFundAdvance.Nav.ToString
                Case "Asset Management"
                    Return ParamPriceFundAdvance.AssetManagement.ToString
                Case "Return (%) 1M"
                    Return ParamPriceFundAdvance.ReturnPer1M.ToString
                Case "Return (%) 1Y"
                    Return ParamPriceFundAdvance.ReturnPer1Y.ToString
                Case "Dividend"
                    Return ParamPriceFundAdvance.Dividend.ToString
                Case "Risk Level"
                    Return ParamPriceFundAdvance.RiskLevel.ToString
                ' [Date] is bracketed in the enum because Date is a Visual Basic keyword, but
                ' ToString still gives "Date", so this caption maps to the same text it arrived
                ' as.
                Case "Date"
                    Return ParamPriceFundAdvance.Date.ToString
                Case "Return (%) 1W"
                    Return ParamPriceFundAdvance.ReturnPer1W.ToString
                Case "Return (%) 3M"
                    Return ParamPriceFundAdvance.ReturnPer3M.ToString
                Case "Return (%) 6M"
                    Return ParamPriceFundAdvance.ReturnPer6M.ToString
                Case "Return (%) 3Y"
                    Return ParamPriceFundAdvance.ReturnPer3Y.ToString
                Case "Return (%) 5Y"
                    Return ParamPriceFundAdvance.ReturnPer5Y.ToString
                Case "Return (%) 10Y"
                    Return ParamPriceFundAdvance.ReturnPer10Y.ToString
                Case "Return (%) MAX"
                    Return ParamPriceFundAdvance.ReturnPerMax.ToString
                Case "Return (%) YTD"
                    Return ParamPriceFundAdvance.ReturnPerYTD.ToString
                ' The Factsheet and Actual fee captions map to separate members, with the
                ' bracketed suffix folded into the name, e.g. "Total Fee (Actual)" gives
                ' "TotalFeeActual".
                Case "Front-end Fee (Factsheet)"
                    Return ParamPriceFundAdvance.FrontendFeeFactSheet.ToString
                Case "Back-end Fee (Factsheet)"
                    Return ParamPriceFundAdvance.BackendFeeFactSheet.ToString
                Case "Switching In (Factsheet)"
                    Return ParamPriceFundAdvance.SwitchingInFactSheet.ToString
                Case "Switching Out (Factsheet)"
                    Return ParamPriceFundAdvance.SwitchingOutFactSheet.ToString
                Case "Management Fee (Factsheet)"
                    Return ParamPriceFundAdvance.ManagementFeeFactSheet.ToString
                Case "Total Fee (Factsheet)"
                    Return ParamPriceFundAdvance.TotalFeeFactSheet.ToString
                Case "Front-end Fee (Actual)"
                    Return ParamPriceFundAdvance.FrontendFeeActual.ToString
                Case "Back-end Fee (Actual)"
                    Return ParamPriceFundAdvance.BackendFeeActual.ToString
                Case "Switching In (Actual)"
                    Return ParamPriceFundAdvance.SwitchingInActual.ToString
                Case "Switching Out (Actual)"
                    Return ParamPriceFundAdvance.SwitchingOutActual.ToString
                Case "Management Fee (Actual)"
                    Return ParamPriceFundAdvance.ManagementFeeActual.ToString
                Case "Total Fee (Actual)"
                    Return ParamPriceFundAdvance.TotalFeeActual.ToString
                ' The statistic captions carry a " YTD" suffix that the member names lack, so
                ' "Beta YTD" gives "Beta". A new caption in this group must keep the suffix to
                ' match.
                Case "Up Capture YTD"
                    Return ParamPriceFundAdvance.UpCapture.ToString
                Case "Excess Return YTD"
                    Return ParamPriceFundAdvance.ExcessReturn.ToString
                Case "Skewness YTD"
                    Return ParamPriceFundAdvance.Skewness.ToString
                Case "Standard Deviation YTD"
                    Return ParamPriceFundAdvance.StandardDeviation.ToString
                Case "Downside Deviation YTD"
                    Return ParamPriceFundAdvance.DownsideDeviation.ToString
                Case "R-Square YTD"
                    Return ParamPriceFundAdvance.RSquare.ToString
                Case "Beta YTD"
                    Return ParamPriceFundAdvance.Beta.ToString
                Case "Down Capture YTD"
                    Return ParamPriceFundAdvance.DownCapture.ToString
                Case "Pain Ratio YTD"
                    Return ParamPriceFundAdvance.PainRatio.ToString
                Case "Maximum Drawdown YTD"
                    Return ParamPriceFundAdvance.MaximumDrawdown.ToString
                Case "Kurtosis YTD"
                    Return ParamPriceFundAdvance.Kurtosis.ToString
                Case "Value at Risk YTD"
                    Return ParamPriceFundAdvance.ValueAtRisk.ToString
                Case "Sharp Ratio YTD"
                    Return ParamPriceFundAdvance.SharpRatio.ToString
                Case "Sortino Ratio YTD"
                    Return ParamPriceFundAdvance.SortinoRatio.ToString
                Case "Alpha YTD"
                    Return ParamPriceFundAdvance.Alpha.ToString
                Case "Information Ratio YTD"
                    Return ParamPriceFundAdvance.InformationRatio.ToString
                Case "Pain Index YTD"
                    Return ParamPriceFundAdvance.PainIndex.ToString
                Case "Omega YTD"
                    Return ParamPriceFundAdvance.Omega.ToString
            End Select
        Catch ex As Exception
            ' The error is reported with this method's declaring type and signature as its source
            ' label. Execution then carries on to the fallback return below.
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
        ' Reached for every unmatched caption and after a caught exception. A Nothing argument
        ' matches no case and is returned as Nothing.
        Return strCol
    End Function

    ''' <summary>
    ''' Nested in the class, so outside code names these types through the class, e.g.
    ''' ucPriceFundAdvance.SendErrorMsgEventHandler. Each one only fixes the argument list a handler
    ''' must accept.
    ''' </summary>
    Public Delegate Sub ActivatedEventHandler()
    Public Delegate Sub AddProfileEventEventHandler(ByVal oProfile As clsProfile)
    Public Delegate Sub DataInHandler(ByVal TextDataIn As String)
    Public Delegate Sub DisableloadingEventHandler()
    ''' <summary>
    ''' Carries the symbol, the grid cell position as Row and Col, and two strings, Flag and CommID,
    ''' whose content is not interpreted in this file.
    ''' </summary>
    Public Delegate Sub DoubleClickColumnEventHandler(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer, ByVal Flag As String, ByVal CommID As String)
    Public Delegate Sub DragEventHandler(ByVal Symbol As String, ByVal Color As Color)
    Public Delegate Sub EnableLoadingEventHandler()
    Public Delegate Sub GetDateTimeServerEventHandler()
    Public Delegate Sub GetSymbolListByGroupEventHandler(ByVal strSymbolType As String, ByVal strSymbolGroup As String)
    Public Delegate Sub ItemChangeEventHandler(ByVal Page As Single, ByVal Symbol As String, ByVal idxItem As Integer)
    Public Delegate Sub LoadCompleteEventHandler(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Delegate Sub MouseLeaveColumnEventHandler(ByVal bTooltimActive As Boolean)
    Public Delegate Sub MouseOverColumnEventHandler(ByVal strColumn As String)
    Public Delegate Sub OpenBidOffPVolEventHandler(ByVal Symbol As String)
    Public Delegate Sub OpenFactSheetUrlEventHandler(ByVal strSymbol As String, ByVal strUrl As String)
    Public Delegate Sub OpenWithEventHandler(ByVal Symbol As String)
    ''' <summary>
    ''' This delegate and RefreshPictureboxCallBack have the same empty signature but are distinct
    ''' delegate types, so an instance of one cannot be assigned to a variable of the other without
    ''' wrapping it.
    ''' </summary>
    Public Delegate Sub RefreshPictureBoxHandler()
    Public Delegate Sub RefreshPictureboxCallBack()
    Public Delegate Sub RemoveProfileEventEventHandler(ByVal oProfile As clsProfile)
    Public Delegate Sub SaveSortColumnEventHandler(ByVal strSaveColumn As String, ByVal strSortType As String)
    Public Delegate Sub SendAlertMsgEventHandler(ByVal AlertMsg As String)
    Public Delegate Sub SendBidOffEventHandler(ByVal Symbol As String, ByVal Value As String, ByVal Type As String)
    Public Delegate Sub SendErrorMsgEventHandler(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Delegate Sub SetCutomizeSymbolGroupEventHandler()
    Public Delegate Sub SetLoadPageStatusEventHandler(ByVal bAction As Boolean)
    Public Delegate Sub StartGetWsEventHandler(ByVal Symbol As String, ByVal TypeSymbol As String)
End Class

''' <summary>
''' Each field's value here is one more than in ParamPriceFundAdvance, with Blank holding 0. For
''' example Nav is 4 here and 3 there, and FactSheet is 57 here and 56 there.
''' </summary>
Public Enum idx
    Blank = 0
    Symbol = 1
    FundType = 2
    AssetManagement = 3
    Nav = 4
    PChg = 5
    Chg = 6
    ReturnPer1W = 7
    ReturnPer1M = 8
    ReturnPer3M = 9
    ReturnPer6M = 10
    ReturnPerYTD = 11
    ReturnPer1Y = 12
    ReturnPer3Y = 13
    ReturnPer5Y = 14
    ReturnPer10Y = 15
    ReturnPerMax = 16
    [Date] = 17
    Dividend = 18
    RiskLevel = 19
    FrontendFeeFactSheet = 20
    BackendFeeFactSheet = 21
    SwitchingInFactSheet = 22
    SwitchingOutFactSheet = 23
    ManagementFeeFactSheet = 24
    TotalFeeFactSheet = 25
    UpCapture = 26
    ExcessReturn = 27
    Skewness = 28
    StandardDeviation = 29
    DownsideDeviation = 30
    RSquare = 31
    Beta = 32
    DownCapture = 33
    PainRatio = 34
    MaximumDrawdown = 35
    Kurtosis = 36
    ValueAtRisk = 37
    SharpRatio = 38
    SortinoRatio = 39
    Alpha = 40
    InformationRatio = 41
    PainIndex = 42
    Omega = 43
    Fullname = 44
    FundAsset = 45
    IsDividend = 46
    PrevNav = 47
    ProjId = 48
    UniqueId = 49
    FrontendFeeActual = 50
    BackendFeeActual = 51
    SwitchingInActual = 52
    SwitchingOutActual = 53
    ManagementFeeActual = 54
    TotalFeeActual = 55
    FundTypeName = 56
    FactSheet = 57
End Enum

''' <summary>
''' Zero-based field order, and the numbering of the member names that GetNameEnumDisplayByColumn
''' returns. Its values match enumColDefaultFund member for member and are one below idx.
''' </summary>
Public Enum ParamPriceFundAdvance
    Symbol = 0
    FundType = 1
    AssetManagement = 2
    Nav = 3
    PChg = 4
    Chg = 5
    ReturnPer1W = 6
    ReturnPer1M = 7
    ReturnPer3M = 8
    ReturnPer6M = 9
    ReturnPerYTD = 10
    ReturnPer1Y = 11
    ReturnPer3Y = 12
    ReturnPer5Y = 13
    ReturnPer10Y = 14
    ReturnPerMax = 15
    [Date] = 16
    Dividend = 17
    RiskLevel = 18
    FrontendFeeFactSheet = 19
    BackendFeeFactSheet = 20
    SwitchingInFactSheet = 21
    SwitchingOutFactSheet = 22
    ManagementFeeFactSheet = 23
    TotalFeeFactSheet = 24
    UpCapture = 25
    ExcessReturn = 26
    Skewness = 27
    StandardDeviation = 28
    DownsideDeviation = 29
    RSquare = 30
    Beta = 31
    DownCapture = 32
    PainRatio = 33
    MaximumDrawdown = 34
    Kurtosis = 35
    ValueAtRisk = 36
    SharpRatio = 37
    SortinoRatio = 38
    Alpha = 39
    InformationRatio = 40
    PainIndex = 41
    Omega = 42
    Fullname = 43
    FundAsset = 44
    IsDividend = 45
    PrevNav = 46
    ProjId = 47
    UniqueId = 48
    FrontendFeeActual = 49
    BackendFeeActual = 50
    SwitchingInActual = 51
    SwitchingOutActual = 52
    ManagementFeeActual = 53
    TotalFeeActual = 54
    FundTypeName = 55
    FactSheet = 56
End Enum

''' <summary>
''' Matrix is an alias with the same value 1 as Fund, so a comparison cannot tell them apart, and
''' .NET's Enum.ToString on value 1 may return either name.
''' </summary>
Public Enum enumSymbolType
    None
    Fund
    ' Name the 069 PriceFundAdvance window uses (a board of funds)
    Matrix = Fund
End Enum

''' <summary>
''' PriceFundAdvance equals PriceAdvance (0) and PriceFundAdvanceRanking equals SmartRanking (1). As
''' with enumSymbolType, ToString on these values may return either alias.
''' </summary>
Public Enum enumControlType
    PriceAdvance
    SmartRanking
    ' Name the 069 PriceFundAdvance window uses
    PriceFundAdvance = PriceAdvance
    PriceFundAdvanceRanking = SmartRanking
End Enum

''' <summary>
''' Numbered implicitly from 0 in declaration order, which makes every value equal its
''' ParamPriceFundAdvance counterpart (Nav 3, FactSheet 56). Inserting or moving a member in only
''' one of the two lists would shift every later value out of step.
''' </summary>
Public Enum enumColDefaultFund
    Symbol
    FundType
    AssetManagement
    Nav
    PChg
    Chg
    ReturnPer1W
    ReturnPer1M
    ReturnPer3M
    ReturnPer6M
    ReturnPerYTD
    ReturnPer1Y
    ReturnPer3Y
    ReturnPer5Y
    ReturnPer10Y
    ReturnPerMax
    [Date]
    Dividend
    RiskLevel
    FrontendFeeFactSheet
    BackendFeeFactSheet
    SwitchingInFactSheet
    SwitchingOutFactSheet
    ManagementFeeFactSheet
    TotalFeeFactSheet
    UpCapture
    ExcessReturn
    Skewness
    StandardDeviation
    DownsideDeviation
    RSquare
    Beta
    DownCapture
    PainRatio
    MaximumDrawdown
    Kurtosis
    ValueAtRisk
    SharpRatio
    SortinoRatio
    Alpha
    InformationRatio
    PainIndex
    Omega
    Fullname
    FundAsset
    IsDividend
    PrevNav
    ProjId
    UniqueId
    FrontendFeeActual
    BackendFeeActual
    SwitchingInActual
    SwitchingOutActual
    ManagementFeeActual
    TotalFeeActual
    FundTypeName
    FactSheet
End Enum

''' <summary>
''' A 12-member subset in its own order, numbered 0 to 11, so its values do not line up with
''' ParamPriceFundAdvance. For example Chg is 4 here but 5 there, and FundTypeName is 2 here but 55
''' there. Convert by name, not by casting the number.
''' </summary>
Public Enum enumColDefaultDisplay
    Symbol
    FundType
    FundTypeName
    Nav
    Chg
    PChg
    ReturnPer1M
    ReturnPer1Y
    Dividend
    RiskLevel
    [Date]
    FactSheet
End Enum

''' <summary>
''' The six members that sit at 43 to 48 in ParamPriceFundAdvance, renumbered 0 to 5. None of them
''' has a caption case in GetNameEnumDisplayByColumn.
''' </summary>
Public Enum enumColNoDisplay
    Fullname
    FundAsset
    IsDividend
    PrevNav
    ProjId
    UniqueId
End Enum

''' <summary>
''' Values 0 to 3 in declaration order, with All first at 0.
''' </summary>
Public Enum enumCustomize
    All
    Valuation
    Fee
    Indicator
End Enum
