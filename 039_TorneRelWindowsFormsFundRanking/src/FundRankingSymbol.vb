''' <summary>
''' Plain public fields for one fund's ranking row. Identifiers and text default to empty strings,
''' price and return figures to Decimal zero, and is_dividend to False, so an unfilled row reads as
''' blank or zero rather than Nothing.
''' </summary>
Public Class FundRankingSymbol
    Public unique_id As String = ""
    Public proj_id As String = ""
    Public fullname As String = ""
    Public symbol As String = ""
    Public nav As Decimal = 0
    Public prev_nav As Decimal = 0
    Public chg As Decimal = 0
    Public pchg As Decimal = 0
    Public return_percent As Decimal = 0
    Public asset_management As String = ""
    Public fund_type_asset As String = ""
    Public fund_type_id As String = ""
    Public fund_type_name As String = ""
    Public dividend As String = ""
    Public is_dividend As Boolean = False
    Public timestamp As String = ""
    Public risk_level As String = ""
    Public param As String = ""
End Class
