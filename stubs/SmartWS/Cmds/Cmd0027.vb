' Stands in for: the server's Cmd 0027, the prefix that marks a sector (Param "") or a foreign
' index (Param "FOREIGN INDEX") among symbols, read by 069 GetSupportSymbolPrefixSector and
' GetSupportSymbolPrefixForeignIndex (081 wcForeign puts it before a foreign index's chart symbol).
' The stand-in's data files (symbols.txt, indexes.txt, foreign.txt) write both without a prefix, so
' the reply is empty; another Param is not a group the server knows.
<Cmd("0027")>
Public Class Cmd0027
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Select Case Quotes.Key(oRequest.Param)
            Case "", "FOREIGN INDEX"
                Return ""
            Case Else
                Throw New ArgumentException("no symbol group " & oRequest.Param)
        End Select
    End Function

End Class
