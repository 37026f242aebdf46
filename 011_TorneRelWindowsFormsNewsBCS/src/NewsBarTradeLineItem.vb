' The shape that 069 and 006 use under prjNews.
Namespace Global.prjNews
Public Class NewsBarTradeLineItem
    Public title As String = ""
    Public id As String = ""
    Public active As String = ""
    Public account_id As String = ""
    Public broker_id As String = ""
    Public side As String = ""
    ''' <summary>
    ''' Defaults to LessThan when no condition is supplied.
    ''' </summary>
    Public trade_line_condition_id As enumConditions = enumConditions.LessThan
    Public symbol As String = ""
    Public price As Double = 0
    Public vol As Integer = 0
    ''' <summary>
    ''' A formatted local-time string fixed when the item is created, so it stays the same if the
    ''' item is later updated.
    ''' </summary>
    Public timestamp As String = Now.ToString("yyyy-MM-dd HH:mm:ss")
    Public user_id As String = ""
    Public status As String = ""
    Public service_id As String = ""
    Public lang As String = ""
    ''' <summary>
    ''' -1 is the value clsListView.ListViewDataIn treats as inserting a row with no image.
    ''' </summary>
    Public img_idx As Integer = -1
    Public service_name As String = ""
    Public msg As String = ""
    Public display As Boolean = True
End Class
End Namespace
