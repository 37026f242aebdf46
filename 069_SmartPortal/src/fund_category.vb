' Carries four string properties, sAIMC, sAIMCBroad, sAIMCBroadID and sAIMCID, all starting empty.
Imports Microsoft.VisualBasic

Public Class fund_category
    Public Property sAIMC() As String = ""
    Public Property sAIMCBroad() As String = ""
    Public Property sAIMCBroadID As String = ""
    Public Property sAIMCID As String = ""
End Class
