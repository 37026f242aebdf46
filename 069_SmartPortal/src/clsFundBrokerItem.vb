' Groups fund items, keyed by string, under an ID and an English name. ToString returns that name
' trimmed.
Imports TorneRel.Windows.Forms.StockChart

Public Class clsFundBrokerItem

    Public sPCID As String = ""
    Public sPCNameEn As String = ""

    Public Symbols As New Dictionary(Of String, SymbolFundItem)

    Public Overrides Function ToString() As String
        Return sPCNameEn.Trim
    End Function
End Class
