''' <summary>
''' The reversible encoding of symbols and names in the server's replies and in the saved module
''' values. Each Latin letter is shifted within its own case by a fixed step; digits, signs, the
''' separators the parsers split on ("|", ",", ";", "#", ":") and every other character stay as
''' they are, so Decode(Encode(text)) gives the text back and numbers pass through unchanged.
''' </summary>
Public Class EncryptCharacter

    Private Const Shift As Integer = 7

    Public Function Encode(ByVal strText As String) As String
        Return ShiftLetters(strText, Shift)
    End Function

    Public Function Decode(ByVal strText As String) As String
        Return ShiftLetters(strText, 26 - Shift)
    End Function

    Private Shared Function ShiftLetters(ByVal strText As String, ByVal intStep As Integer) As String
        Dim arrChars() As Char = If(strText, "").ToCharArray()
        For i As Integer = 0 To arrChars.Length - 1
            Dim c As Char = arrChars(i)
            If c >= "A"c AndAlso c <= "Z"c Then
                arrChars(i) = ChrW(AscW("A"c) + (AscW(c) - AscW("A"c) + intStep) Mod 26)
            ElseIf c >= "a"c AndAlso c <= "z"c Then
                arrChars(i) = ChrW(AscW("a"c) + (AscW(c) - AscW("a"c) + intStep) Mod 26)
            End If
        Next
        Return New String(arrChars)
    End Function

End Class
