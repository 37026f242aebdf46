Imports System.Globalization

' Stands in for: the server's Cmd 0024, today's TFEX block trades that 018 wcBlockTrade shows.
' Reply: "<deals>|<summary>", rows separated by "#" and fields by ";":
'   deal "No;Symbol;Price;Volume;Value;Time;Status;Multiplier", in time order from data/blocktrades.txt;
'   summary "No;Symbol;Volume;Value;Multiplier", one row per series over its deals that stand (not
'   Cancelled), in the order the series first traded. Value = price x volume x multiplier (baht).
' With no deals the reply is empty, which the client shows as "No Data".
<Cmd("0024")>
Public Class Cmd0024
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim oInv As CultureInfo = CultureInfo.InvariantCulture
        Dim dictMultiplier As New Dictionary(Of String, Double)
        For Each arr As String() In DataStore.Rows("tfex_series.txt")
            dictMultiplier(arr(0)) = Double.Parse(arr(4), oInv)
        Next
        Dim lstDeals As New List(Of String)
        Dim lstOrder As New List(Of String)
        Dim dictVolume As New Dictionary(Of String, Double)
        Dim dictValue As New Dictionary(Of String, Double)
        For Each arr As String() In DataStore.Rows("blocktrades.txt")
            ' Time;Series;Price;Volume;Status
            Dim strSymbol As String = arr(1)
            Dim dblMultiplier As Double = dictMultiplier(strSymbol)
            Dim dblVolume As Double = Double.Parse(arr(3), oInv)
            Dim dblValue As Double = Double.Parse(arr(2), oInv) * dblVolume * dblMultiplier
            Dim strStatus As String = If(arr.Length > 4, arr(4), "")
            lstDeals.Add(String.Join(";", lstDeals.Count + 1, strSymbol, arr(2), arr(3), dblValue.ToString("0.00", oInv), arr(0), strStatus, dblMultiplier.ToString(oInv)))
            If Not lstOrder.Contains(strSymbol) Then lstOrder.Add(strSymbol) : dictVolume(strSymbol) = 0 : dictValue(strSymbol) = 0
            If strStatus = "" Then
                dictVolume(strSymbol) += dblVolume
                dictValue(strSymbol) += dblValue
            End If
        Next
        If lstDeals.Count = 0 Then Return ""
        Dim lstSummary As New List(Of String)
        For Each strSymbol As String In lstOrder
            lstSummary.Add(String.Join(";", lstSummary.Count + 1, strSymbol, dictVolume(strSymbol).ToString(oInv), dictValue(strSymbol).ToString("0.00", oInv), dictMultiplier(strSymbol).ToString(oInv)))
        Next
        Return String.Join("#", lstDeals) & "|" & String.Join("#", lstSummary)
    End Function

End Class
