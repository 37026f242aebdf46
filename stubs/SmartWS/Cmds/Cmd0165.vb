' Stands in for: the server's sector summary, which 080 prjSectoralIndices.wcSectoralIndices loads
' before the real-time IU and IS messages update it. No request code for it is in the tree; 0165 is
' this stand-in's. Param: none. Reply: "|"-separated rows type;name;market;prev;index;volume;value;
' time (Cmd0163.Day) from data/indexes.txt: "i" for each market and listed index (kinds M and X), then
' for each market in its order each industry (kind I) as an "n" row followed by "s" rows for the
' sectors (kind S) of that market whose members belong to the industry (symbols.txt).
<Cmd("0165")>
Public Class Cmd0165
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim lstIndexes As List(Of String()) = DataStore.Rows("indexes.txt")
        Dim lstRows As New List(Of String)
        For Each a As String() In lstIndexes.Where(Function(x) x(1) = "M" OrElse x(1) = "X")
            lstRows.Add("i;" & a(0) & ";" & a(2) & ";" & Cmd0163.Day(a))
        Next
        For Each strMarket As String In lstIndexes.Where(Function(x) x(1) = "M").Select(Function(x) x(2))
            For Each a As String() In lstIndexes.Where(Function(x) x(1) = "I" AndAlso x(2) = strMarket)
                lstRows.Add("n;" & a(0) & ";" & a(2) & ";" & Cmd0163.Day(a))
                For Each s As String() In lstIndexes.Where(Function(x) x(1) = "S" AndAlso x(2) = strMarket)
                    Dim strFirst As String = DailyHistory.Members(s).FirstOrDefault()
                    If strFirst IsNot Nothing AndAlso DailyHistory.SymbolRow(strFirst)(7) = a(0) Then lstRows.Add("s;" & s(0) & ";" & s(2) & ";" & Cmd0163.Day(s))
                Next
            Next
        Next
        Return String.Join("|", lstRows)
    End Function

End Class
