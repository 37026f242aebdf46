''' <summary>
''' Holds a name, description and value, each starting as an empty string.
''' </summary>
Public Class TradeScriptItem
  Public name As String = ""
  Public description As String = ""
  Public value As String = ""
End Class
