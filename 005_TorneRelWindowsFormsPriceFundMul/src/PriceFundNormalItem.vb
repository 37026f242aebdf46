''' <summary>
''' Public-field record of one fund's price data: identifiers, NAV and previous NAV, changes,
''' returns, dividend, risk level and fact sheet. Defaults are empty text or zero, dividend starts
''' as "-", and timestamp is the creation day as dd/MM/yyyy.
''' </summary>
Public Class PriceFundNormalItem
    Public symbol As String = ""
    Public fullname As String = ""
    Public proj_id As String = ""
    Public unique_id As String = ""
    Public fund_type As String = ""
    Public nav As Decimal = 0.0
    Public prev_nav As Decimal = 0.0
    Public chg As Decimal = 0
    Public pchg As Decimal = 0
    Public return_1m As Decimal = 0
    Public return_1y As Decimal = 0
    Public dividend As String = "-"
    Public risk_level As String = ""
    Public timestamp As String = Now.ToString("dd/MM/yyyy")
    Public fund_type_name As String = ""
    Public fund_type_asset As String = ""
    Public is_dividend As Boolean
    Public fact_sheet As String = ""
End Class
