''' <summary>
''' Bundles ranking rows, starting as an empty list, with a parameter string that defaults to empty.
''' </summary>
Public Class FundRankingResult
    Public Rows As New List(Of FundRankingSymbol)
    Public Param As String = ""
End Class
