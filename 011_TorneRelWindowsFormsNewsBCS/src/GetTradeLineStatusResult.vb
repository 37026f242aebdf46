' The shape that 069 and 006 use under prjNews.
Namespace Global.prjNews
Public Class GetTradeLineStatusItem
    Public status_code As String = ""
    Public cmd As String = ""
    Public description As String = ""
End Class
Public Class GetTradeLineStatusResult
    Public msg As String = ""
    ''' <summary>
    ''' data starts as Nothing rather than an empty list, so callers must check it before iterating.
    ''' </summary>
    Public data As List(Of GetTradeLineStatusItem) = Nothing
    Public status As Boolean = False
    ''' <summary>
    ''' Set once from the local clock when the object is constructed, not when it is sent or
    ''' received.
    ''' </summary>
    Public timestamp As String = Now.ToString("yyyy-MM-dd HH:mm:ss")
End Class
End Namespace
