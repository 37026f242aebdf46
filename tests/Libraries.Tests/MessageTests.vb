Imports TorneRel.Libraries.BroadcastMsg
Imports Xunit

Public Class MessageTests

    <Fact>
    Public Sub LeLineSplitsIntoItsFields()
        Dim oMsg As New Message
        oMsg.DataInMsg("LE,PTT;34.50;1000;35.00;34.00;100")
        Assert.Equal("LE", oMsg.MsgType)
        Assert.Equal("PTT", oMsg.GetValue(Message.SET_LE.Share))
        Assert.Equal("34.50", oMsg.GetValue(Message.SET_LE.ExcPrice))
    End Sub

End Class
