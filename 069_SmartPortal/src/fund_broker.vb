' Carries two string properties, sPCID and sPCNameEn, each starting empty.
Imports Microsoft.VisualBasic

Public Class fund_broker
    Public Property sPCID() As String = ""
    Public Property sPCNameEn() As String = ""
End Class
