Imports System.Globalization

' Stands in for: the server's Cmd 1004, the up/down statistics of 051 ProbabilityAnalysis.
' Param: "days|Display,Checked,Permission;..." with the displays MARKET, INDUSTRY and SECTOR.
' Reply: "endOfDay;startDate;endDate#row|row...": one row for each market, industry or sector
' index of data/indexes.txt of every display that is checked and permitted, in the order asked:
' "name;PE;PBV;advance %;no change %;decline %;average rise %;average fall %;ROP;average volume;
' trade volume;%CMPR;AvgVal5". Over the members' daily closes of the last "days" weekdays
' (DailyHistory), the percentages count the member-days that rose, stayed or fell; the average
' rise and fall are the mean daily change of those that rose and fell; ROP is the expected daily
' change (advance % x average rise + decline % x average fall) / 100. The data hold no earnings,
' book values or volumes, so those fields are "-".
<Cmd("1004")>
Public Class Cmd1004
    Implements ICmd

    Private Shared ReadOnly dictKinds As New Dictionary(Of String, String) From {{"MARKET", "M"}, {"INDUSTRY", "I"}, {"SECTOR", "S"}}

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim arrParam As String() = oRequest.Param.Split("|"c)
        Dim intDays As Integer = CInt(arrParam(0))
        Dim lstDates As List(Of Date) = DailyHistory.TradingDates(DailyHistory.Closes(DataStore.Rows("symbols.txt")(0)(0)).Length)
        Dim lstRows As New List(Of String)
        For Each strOption As String In arrParam(1).Split(";"c)
            Dim arrOption As String() = strOption.Split(","c)
            If arrOption.Length < 3 OrElse Not dictKinds.ContainsKey(arrOption(0)) OrElse arrOption(1) <> "True" OrElse arrOption(2) <> "True" Then Continue For
            For Each arrIndex As String() In DataStore.Rows("indexes.txt").FindAll(Function(a) a(1) = dictKinds(arrOption(0)))
                lstRows.Add(Row(arrIndex, intDays))
            Next
        Next
        Return Day(lstDates(lstDates.Count - 1)) & ";" & Day(lstDates(lstDates.Count - intDays)) & ";" & Day(lstDates(lstDates.Count - 1)) & "#" & String.Join("|", lstRows)
    End Function

    Private Function Row(ByVal arrIndex As String(), ByVal intDays As Integer) As String
        Dim intUp, intSame, intDown As Integer
        Dim dblRise, dblFall As Double
        For Each strSymbol As String In DailyHistory.Members(arrIndex)
            Dim arrCloses As Double() = DailyHistory.Closes(strSymbol)
            For i As Integer = arrCloses.Length - intDays To arrCloses.Length - 1
                Dim dblChange As Double = (arrCloses(i) - arrCloses(i - 1)) / arrCloses(i - 1) * 100
                If arrCloses(i) > arrCloses(i - 1) Then
                    intUp += 1 : dblRise += dblChange
                ElseIf arrCloses(i) < arrCloses(i - 1) Then
                    intDown += 1 : dblFall += dblChange
                Else
                    intSame += 1
                End If
            Next
        Next
        Dim intAll As Integer = intUp + intSame + intDown
        Dim dblAdvance As Double = intUp / intAll * 100
        Dim dblDecline As Double = intDown / intAll * 100
        Dim dblAvgRise As Double = If(intUp = 0, 0, dblRise / intUp)
        Dim dblAvgFall As Double = If(intDown = 0, 0, dblFall / intDown)
        Return String.Join(";", {arrIndex(0), "-", "-", Num(dblAdvance), Num(intSame / intAll * 100), Num(dblDecline),
            Num(dblAvgRise), Num(dblAvgFall), Num((dblAdvance * dblAvgRise + dblDecline * dblAvgFall) / 100), "-", "-", "-", "-"})
    End Function

    Private Function Num(ByVal dbl As Double) As String
        Return dbl.ToString("0.00", CultureInfo.InvariantCulture)
    End Function

    Private Function Day(ByVal dtm As Date) As String
        Return dtm.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
    End Function

End Class
