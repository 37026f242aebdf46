''' <summary>
''' Bundles a broker, a fund type and both condition lists with the requested columns. The columns
''' are keyed by string, and each one carries names and a format.
''' </summary>
Public Class WebServiceParam
    Public broker_id As String = ""
    Public fund_type_id As String = ""
    Public special_conditions As List(Of Condition) = New List(Of Condition)
    Public conditions As List(Of Condition) = New List(Of Condition)
    Public columns As Dictionary(Of String, WebServiceParamColumnItem) = New Dictionary(Of String, WebServiceParamColumnItem)
End Class
