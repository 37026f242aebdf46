''' <summary>
''' One odd-lot trade of the Cmd 026 reply, as wcLastOddLot stores and paints it.
''' </summary>
Public Class clsSymbol
  Public Property ConfirmNo As String
  Public Property Security As String
  Public Property Price As String
  Public Property Volume As String
  Public Property Value As String
  Public Property RefNo As String
  Public Property Time As String
End Class
