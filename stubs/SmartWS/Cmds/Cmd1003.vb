Imports System.Globalization
Imports TorneRel.Libraries.EncryptCharacter

' Stands in for: the server's Cmd 1003, the daily series that 009 wcBetaView computes a symbol's
' beta, alpha, correlation and R squared from. Param: "SYMBOL|yyyy-MM-dd|yyyy-MM-dd" (start, end).
' Reply: five "|" fields: the symbol (encoded with EncryptCharacter) "," its closes; the market
' index name "," its values; the industry index "name,no,values"; the sector index
' "name,no,values"; the instrument type (A = SET, S = mai). Values are "yyyy-MM-dd;value" items
' joined by "#" for the weekdays of the range (DailyHistory), ending with today's value so far
' where the range holds today, the point that the window moves with the live lines. An unknown
' symbol gets empty series.
<Cmd("1003")>
Public Class Cmd1003
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        Dim strSymbol As String = arrParam(0).Trim().ToUpper()
        Dim dtmFrom As Date = Date.ParseExact(arrParam(1), "yyyy-MM-dd", CultureInfo.InvariantCulture)
        Dim dtmTo As Date = Date.ParseExact(arrParam(2), "yyyy-MM-dd", CultureInfo.InvariantCulture)
        Dim strName As String = New EncryptCharacter().Encode(strSymbol)

        Dim arrSymbol As String() = DailyHistory.SymbolRow(strSymbol)
        If arrSymbol Is Nothing Then Return strName & ",|,|,,|,,|"

        Dim arrMarket As String() = DailyHistory.IndexRow("M", arrSymbol(2), "")
        Dim arrIndustry As String() = DailyHistory.IndexRow("I", arrSymbol(2), arrSymbol(7))
        Dim arrSector As String() = DailyHistory.IndexRow("S", arrSymbol(2), arrSymbol(8))
        Return strName & "," & DailyHistory.SeriesText(DailyHistory.Closes(strSymbol), dtmFrom, dtmTo, 0, DailyHistory.TodayValue(strSymbol)) & "|" &
            arrMarket(0) & "," & DailyHistory.SeriesText(DailyHistory.IndexValues(arrMarket), dtmFrom, dtmTo, 0, DailyHistory.TodayValue("", arrMarket)) & "|" &
            arrIndustry(0) & "," & arrIndustry(3) & "," & DailyHistory.SeriesText(DailyHistory.IndexValues(arrIndustry), dtmFrom, dtmTo, 0, DailyHistory.TodayValue("", arrIndustry)) & "|" &
            arrSector(0) & "," & arrSector(3) & "," & DailyHistory.SeriesText(DailyHistory.IndexValues(arrSector), dtmFrom, dtmTo, 0, DailyHistory.TodayValue("", arrSector)) & "|" &
            arrSymbol(3)
    End Function

End Class
