''' <summary>
''' Holds one fund type entry with its parent. ToString shows "id : trimmed name".
''' </summary>
Public Class FundTypeItem
    Public id As String = ""
    Public name As String = ""
    Public parent As String = ""
    Public Overrides Function ToString() As String
        Return Me.id & " : " & Me.name.Trim
    End Function
End Class
