''' <summary>
''' Three plain data classes nest into one payload. The outer class holds asset management, fund
''' type, an integer Indicators value and a list of ConditionItem. Each ConditionItem carries
''' display, condition and order values plus a ValeItem with two strings.
''' </summary>
Public Class clsFundRankingPlayload
    Public Property FundAssetManagement As String
    Public Property FundType As String
    Public Property Indicators As Integer
    Public Property Condition As List(Of ConditionItem)
End Class
Public Class ConditionItem
    Public Property IndicatorsType As String
    Public Property display As Boolean
    Public Property condition As Integer
    Public Property vale As ValeItem
    Public Property order As Integer
End Class
Public Class ValeItem
    Public Property value1 As String
    Public Property value2 As String
End Class
