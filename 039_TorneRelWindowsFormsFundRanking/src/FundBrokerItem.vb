' Holds one broker's names and its fund symbols keyed by string; ToString shows the trimmed
' abbreviation, or the trimmed English name when the abbreviation is blank.
Imports TorneRel.Windows.Forms.StockChart

Public Class FundBrokerItem
    Public UniqueId As String = ""
    Public NameTh As String = ""
    Public NameEn As String = ""
    Public AbbrName As String = ""
    Public Symbols As New Dictionary(Of String, SymbolFundItem)

    Public Overrides Function ToString() As String
        If AbbrName.Trim = "" Then Return NameEn.Trim
        Return AbbrName.Trim
    End Function
End Class
