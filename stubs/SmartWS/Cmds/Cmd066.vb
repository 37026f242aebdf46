Imports System.Globalization

' Stands in for: the server's Cmd 066, the broker (BCS) news of one customer that 011 wcNewsBCS lists.
' Param: "customerId|count|supportTradeLine|userId|accounts". Reply: the customer's newest "count"
' records of data/broker_news.txt, newest first, "|"-separated, each "id;title;yyyy-MM-dd HH:mm:ss;
' ;lang;alert;serviceKey", the title escaped the way the client decodes it (&59 for ";", &166 for "|").
' When the client supports trade-line orders ("True"), the user's order notices of the listed
' accounts (data/tradeline_orders.txt) come after them as 18-field records ";title;timestamp;;;;;
' id;symbol;side;price;vol;status;timestamp;conditionId;userId;brokerId;accountId", the title being
' the status wording of data/tradeline_status.txt filled with the order.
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
        lstRecords = lstRecords.Take(intCount).ToList()
        If arrParam(2).Trim().ToUpper() = "TRUE" Then
            Dim dictStatus = DataStore.Rows("tradeline_status.txt").ToDictionary(Function(a) a(0), Function(a) a(2))
            Dim lstAccounts As String() = arrParam(4).Split(";"c)
            For Each arr As String() In DataStore.Rows("tradeline_orders.txt")
                ' UserID;AccountID;DaysAgo;Time;OrderID;Symbol;Side;Price;Volume;Status;ConditionID;BrokerID
                If arr(0) <> arrParam(3) OrElse Not lstAccounts.Contains(arr(1)) Then Continue For
                Dim strTime As String = Date.Today.AddDays(-CInt(arr(2))).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & " " & arr(3)
                Dim strTitle As String = dictStatus(arr(9)).Replace("{side}", arr(6)).Replace("{symbol}", arr(5)).Replace("{vol}", arr(8)).Replace("{price}", arr(7))
                lstRecords.Add(String.Join(";", "", strTitle.Replace("|", "&166").Replace(";", "&59"), strTime, "", "", "", "",
                                           arr(4), arr(5), arr(6), arr(7), arr(8), arr(9), strTime, arr(10), arr(0), arr(11), arr(1)))
            Next
        End If
        Return String.Join("|", lstRecords)
    End Function

End Class
