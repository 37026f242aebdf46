''' <summary>
''' Names a fund type group whose items are keyed by string. ToString wraps the name in dashes, like
''' a separator.
''' </summary>
Public Class FundType
    Public name As String = ""
    Public data As Dictionary(Of String, FundTypeItem) = New Dictionary(Of String, FundTypeItem)
    Public Overrides Function ToString() As String
        Return "- - - - - - - - " & Me.name & " - - - - - - - -"
    End Function
End Class
