' Holds an ID, a name and board fields with fund items keyed by string. ToString returns sAIMC
' without trimming it.
Imports TorneRel.Windows.Forms.StockChart

Public Class clsFundCategoryItem

    Public sAIMCID As String = ""
    Public sAIMC As String = ""
    Public sAIMCBoard As String = ""
    Public sAIMCBoardID As String = ""
    Public Symbols As New Dictionary(Of String, SymbolFundItem)

    Public Overrides Function ToString() As String
        Return sAIMC
    End Function
End Class
