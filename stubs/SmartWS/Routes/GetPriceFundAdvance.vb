Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

' Stands in for: POST /GetPriceFundAdvance of the fund API (047 PriceFundAdvance). Body
' {"Param":"'A','B'|'0','3',...","userID":KEY}: the funds, then the columns by their number in
' 047's ParamPriceFundAdvance. data is the JSON list, one item a fund in order,
' {symbol: {column: {"Name","Value"}}} (an empty symbol for an empty or unknown entry),
' compressed with the project's own CompressString keyed by userID.
<Route("GetPriceFundAdvance")>
Public Class GetPriceFundAdvance
    Implements IRoute

    Public Function Reply(ByVal oRequest As RouteRequest) As String Implements IRoute.Reply
        Dim oBody As JObject = JObject.Parse(oRequest.Body)
        Dim arrParts As String() = CStr(oBody("Param")).Split("|"c)
        Dim lstColumns As List(Of Integer) = arrParts(1).Split(","c).Select(Function(c) c.Trim("'"c)).Where(Function(c) c <> "").Select(Function(c) CInt(c)).ToList()
        Dim lstItems As New List(Of Dictionary(Of String, Dictionary(Of String, Object)))
        For Each strEntry As String In arrParts(0).Split(","c)
            Dim f As String() = Funds.Find(strEntry.Trim("'"c))
            Dim dictRow As New Dictionary(Of String, Dictionary(Of String, Object))
            If f Is Nothing Then
                dictRow("") = New Dictionary(Of String, Object)
            Else
                Dim dictCols As New Dictionary(Of String, Object)
                For Each intCol As Integer In {0}.Concat(lstColumns).Distinct()
                    Dim strValue As String = If(intCol = 56, Funds.FactSheetUrl(f, oRequest), ColumnValue(f, intCol))
                    If strValue IsNot Nothing Then dictCols(intCol.ToString()) = New With {.Name = intCol.ToString(), .Value = strValue}
                Next
                dictRow(f(0)) = dictCols
            End If
            lstItems.Add(dictRow)
        Next
        Dim oCompress As New TorneRel.Libraries.Compression.CompressString(Text.Encoding.UTF8) With {.Passphrase = CStr(oBody("userID"))}
        oCompress.UnCompressed = JsonConvert.SerializeObject(lstItems)
        Return Funds.Envelope(oCompress.Compressed)
    End Function

    ''' <summary>The value of a column of 047's ParamPriceFundAdvance, Nothing for one the data hold none of.</summary>
    Private Function ColumnValue(ByVal f As String(), ByVal intCol As Integer) As String
        Dim decNav As Decimal = Funds.Dec(f(8)), decPrev As Decimal = Funds.Dec(f(9))
        Select Case intCol
            Case 0 : Return Market.Encode(f(0))
            Case 1 : Return f(5)
            Case 2 : Return f(4)
            Case 3 : Return f(8)
            Case 4 : Return Math.Round((decNav - decPrev) * 100 / decPrev, 4).ToString(Globalization.CultureInfo.InvariantCulture)
            Case 5 : Return (decNav - decPrev).ToString(Globalization.CultureInfo.InvariantCulture)
            Case 6 To 15 : Return f(16 + intCol - 6)   ' 1W .. MAX
            Case 16 : Return f(13)
            Case 17 : Return f(10)
            Case 18 : Return f(12)
            Case 19 To 24 : Return f(26 + intCol - 19)   ' fees, fact sheet
            Case 25 To 42 : Return Funds.Measure(f(0), "YTD", intCol - 24)   ' the board shows the year-to-date measures
            Case 43 : Return f(1)
            Case 44 : Return f(7)
            Case 45 : Return If(f(11) = "Y", "True", "False")
            Case 46 : Return f(9)
            Case 47 : Return f(2)
            Case 48 : Return f(3)
            Case 49 To 54 : Return f(32 + intCol - 49)   ' fees actually charged
            Case 55 : Return f(6)
        End Select
        Return Nothing
    End Function

End Class
