''' <summary>
''' Carries a status flag, a message and an optional data payload; status defaults to False.
''' </summary>
Public Class ReturnData
    Public msg As String = ""
    Public status As Boolean = False
    Public data As ReturnDataItem = Nothing
End Class
