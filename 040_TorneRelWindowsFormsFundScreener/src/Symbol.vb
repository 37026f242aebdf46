''' <summary>
''' Holds one fund row in a result. Price and return figures are kept as preformatted strings that
''' default to "0.0000", and values starts as Nothing.
''' </summary>
Public Class Symbol
    Public symbol As String = ""
    Public proj_id As String = ""
    Public fund_type As String = "-"
    Public chg As String = "0.0000"
    Public nav As String = "0.0000"
    Public prev As String = "0.0000"
    Public return_percent As String = "0.0000"
    Public values As List(Of String) = Nothing
    Public fullname As String = ""
    Public fund_type_desc As String = ""
    Public fund_type_id As String = ""
End Class
