' Feeds raw broadcast lines into one Message through DataInMsg and reads back its type and fields.
' The type comes before the first comma. The fields after it split on ';', except news lines,
' which split on '#'. Volumes scale by Boardlot. A line that is not a message gives type MOD and
' keeps the fields of the line before it.
Imports TorneRel.Libraries.BroadcastMsg
Imports Xunit

Public Class Part016Tests

    <Fact>
    Public Sub LeLineSplitsIntoItsFields()
        Dim oMsg As New Message
        oMsg.DataInMsg("LE,PTT;34.50;1000;35.00;34.00;100")
        Assert.Equal("LE", oMsg.MsgType)
        Assert.Equal("PTT", oMsg.GetValue(Message.SET_LE.Share))
        Assert.Equal("34.50", oMsg.GetValue(Message.SET_LE.ExcPrice))
    End Sub

    <Fact>
    Public Sub LeVolumesScaleByBoardlotAndPricesDoNot()
        ' With Boardlot 100, AccVolume 12 must read 1200 and ExcVolume 3 must read 300, while
        ' ExcPrice stays 34.50.
        Dim oMsg As New Message With {.Boardlot = 100}
        oMsg.DataInMsg("LE,PTT;34.50;12;35.00;34.00;3")
        Assert.Equal("1200", oMsg.GetValue(Message.SET_LE.AccVolume))
        Assert.Equal("300", oMsg.GetValue(Message.SET_LE.ExcVolume))
        Assert.Equal("34.50", oMsg.GetValue(Message.SET_LE.ExcPrice))
        ' Reading index 2 by number must give the unscaled text "12".
        Assert.Equal("12", oMsg.GetValue(2))
    End Sub

    <Fact>
    Public Sub NewsSplitsOnHashAndKeepsCommas()
        Dim oMsg As New Message
        ' Fields are 1, PTT, the headline and SET, so the comma inside the headline stays in field
        ' 2.
        oMsg.DataInMsg("NH,1#PTT#Profit up, dividend 2.00#SET")
        Assert.Equal("NH", oMsg.MsgType)
        Assert.Equal(4, oMsg.GetFieldCount())
        Assert.Equal("Profit up, dividend 2.00", oMsg.GetValue(2))
    End Sub

    <Fact>
    Public Sub SsJoinsCommaPartsBeforeSplitting()
        Dim oMsg As New Message
        ' The comma inside the company name must not cut the line, so the parts after the type are
        ' rejoined before the ';' split, giving three fields.
        oMsg.DataInMsg("SS,PTT;PTT PCL, Thailand;X")
        Assert.Equal(3, oMsg.GetFieldCount())
        Assert.Equal("PTT PCL, Thailand", oMsg.GetValue(1))
    End Sub

    <Fact>
    Public Sub LineThatIsNoMessageGivesModAndKeepsFields()
        Dim oMsg As New Message
        oMsg.DataInMsg("LE,PTT;34.50")
        ' A line with no comma gives type MOD and leaves field 0 at PTT from the previous line.
        oMsg.DataInMsg("heartbeat")
        Assert.Equal("MOD", oMsg.MsgType)
        Assert.Equal("PTT", oMsg.GetValue(0))
        ' A type longer than the known two-letter codes also gives MOD.
        oMsg.DataInMsg("TOOLONG,a;b")
        Assert.Equal("MOD", oMsg.MsgType)
    End Sub

End Class
