Imports System.Globalization
Imports TorneRel.Libraries.EncryptCharacter

' Stands in for: the server's Cmd 0058, the trade report summary that 064 wcTradeReportSummary
' shows: per-symbol totals of the special trades of data/special_trades.txt.
' Of today's, those the feed has sent as PD lines so far (RealtimeFeed.SpecialTrades): a window counts each once.
' Param: "tradeType|days|maxDays": the board (B, F, Y, M; ALL = every board) and the period in
' days counted back from today (1 = today). Reply: "master#detail#dates":
'   master rows "row;symbol;transactions;volume;value;boardLot" joined by "|", by value, largest first;
'   detail rows "symbol;1;volume;value;confirmNo;HH:mm:ss;price" joined by "|", one a trade;
'   dates "yyyy-MM-dd,yyyy-MM-dd", the first and last day of the period.
' Symbols are encoded with EncryptCharacter (the client decodes them); values are in million baht.
<Cmd("0058")>
Public Class Cmd0058
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim oInv As CultureInfo = CultureInfo.InvariantCulture
        Dim oEncrypt As New EncryptCharacter
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        Dim strType As String = arrParam(0).Trim().ToUpper()
        Dim intDays As Integer = Math.Max(1, CInt(Val(arrParam(1))))
        Dim dictBoardLot As New Dictionary(Of String, String)
        For Each arr As String() In DataStore.Rows("symbols.txt")
            dictBoardLot(arr(0)) = arr(4)
        Next
        Dim lstOrder As New List(Of String)
        Dim dictTrans As New Dictionary(Of String, Integer), dictVolume As New Dictionary(Of String, Double), dictValue As New Dictionary(Of String, Double)
        Dim lstDetail As New List(Of String)
        Dim lstSentToday As List(Of String()) = RealtimeFeed.SpecialTrades()
        For Each arr As String() In DataStore.Rows("special_trades.txt")
            ' DaysAgo;Time;ConfirmNo;Board;Symbol;Price;Volume
            If CInt(arr(0)) >= intDays OrElse (strType <> "ALL" AndAlso arr(3) <> strType) Then Continue For
            If arr(0) = "0" AndAlso Not lstSentToday.Exists(Function(r) r(5) = arr(2)) Then Continue For
            Dim strSymbol As String = oEncrypt.Encode(arr(4))
            Dim dblVolume As Double = Double.Parse(arr(6), oInv)
            Dim dblValue As Double = Double.Parse(arr(5), oInv) * dblVolume / 1000000
            If Not lstOrder.Contains(strSymbol) Then lstOrder.Add(strSymbol) : dictTrans(strSymbol) = 0 : dictVolume(strSymbol) = 0 : dictValue(strSymbol) = 0
            dictTrans(strSymbol) += 1
            dictVolume(strSymbol) += dblVolume
            dictValue(strSymbol) += dblValue
            lstDetail.Add(String.Join(";", strSymbol, 1, arr(6), dblValue.ToString("0.####", oInv), arr(2), arr(1), arr(5)))
        Next
        lstOrder.Sort(Function(a, b) dictValue(b).CompareTo(dictValue(a)))
        Dim lstMaster As New List(Of String)
        For Each strSymbol As String In lstOrder
            lstMaster.Add(String.Join(";", lstMaster.Count + 1, strSymbol, dictTrans(strSymbol), dictVolume(strSymbol).ToString(oInv),
                                      dictValue(strSymbol).ToString("0.####", oInv), dictBoardLot(oEncrypt.Decode(strSymbol))))
        Next
        Dim strDates As String = Date.Today.AddDays(1 - intDays).ToString("yyyy-MM-dd", oInv) & "," & Date.Today.ToString("yyyy-MM-dd", oInv)
        Return String.Join("|", lstMaster) & "#" & String.Join("|", lstDetail) & "#" & strDates
    End Function

End Class
