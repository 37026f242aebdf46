Imports System.Globalization
Imports TorneRel.Libraries.EncryptCharacter

' Stands in for: the server's Cmd 026, the latest odd-lot trades that 013 wcLastOddLot pages through.
' Reply: "|"-separated records "confirmNo;security;price;volume;value;refNo;dd/MM/yyyy HH:mm:ss",
' newest first, from data/oddlots.txt; the security is encoded with EncryptCharacter (the client
' decodes it) and the value is price x volume.
<Cmd("026")>
Public Class Cmd026
    Implements ICmd

    Public Function Reply(ByVal oRequest As CmdRequest) As String Implements ICmd.Reply
        Dim oEncrypt As New EncryptCharacter
        Dim strToday As String = Date.Today.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
        Dim lstRows As New List(Of String)
        For Each arr As String() In DataStore.Rows("oddlots.txt")
            ' ConfirmNo;Time;Symbol;Price;Volume;RefNo
            Dim dblValue As Double = Double.Parse(arr(3), CultureInfo.InvariantCulture) * Double.Parse(arr(4), CultureInfo.InvariantCulture)
            lstRows.Insert(0, String.Join(";", arr(0), oEncrypt.Encode(arr(2)), arr(3), arr(4), dblValue.ToString("0.00", CultureInfo.InvariantCulture), arr(5), strToday & " " & arr(1)))
        Next
        Return String.Join("|", lstRows)
    End Function

End Class
