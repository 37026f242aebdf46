''' <summary>
''' Holds a foreign symbol's code and full name as two strings.
''' </summary>
Public Class clsSymbolForeign
  Public Property Symbol As String
  Public Property FullName As String
End Class
