Imports System.Globalization

' Stands in for: the server's Cmd 066, the broker (BCS) news of one customer that 011 wcNewsBCS lists.
' Param: "customerId|count|supportTradeLine|userId|accounts". Reply: the customer's newest "count"
' records of data/broker_news.txt, newest first, "|"-separated, each "id;title;yyyy-MM-dd HH:mm:ss;
' ;lang;alert;serviceKey", the title escaped the way the client decodes it (&59 for ";", &166 for "|").
<Cmd("066")>
Public Class Cmd066
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        Dim intCount As Integer = CInt(arrParam(1))
        Dim lstRecords As New List(Of String)
        For Each arr As String() In DataStore.Rows("broker_news.txt")
            ' CustomerID;DaysAgo;Time;NewsID;ServiceKey;Lang;Alert;Title
            If arr(0) <> arrParam(0) Then Continue For
            Dim strTime As String = Date.Today.AddDays(-CInt(arr(1))).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & " " & arr(2)
            Dim strTitle As String = arr(7).Replace("|", "&166").Replace(";", "&59")
            lstRecords.Insert(0, String.Join(";", arr(3), strTitle, strTime, "", arr(5), arr(6), arr(4)))
        Next
        Return String.Join("|", lstRecords.Take(intCount))
    End Function

End Class
