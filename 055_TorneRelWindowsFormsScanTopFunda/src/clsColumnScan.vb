''' <summary>
''' Holds a grid column's name, index, visibility flag and permission; new columns start shown but
''' Unseen.
''' </summary>
Public Class clsColumnScan
    Public NameCol As String = ""
    Public IdxCol As Integer = 0
    Public ShowCol As Boolean = True
    Public Permission As enumPermission = enumPermission.Unseen
End Class
