''' <summary>
''' Holds one column's name, index, visibility flag and permission, defaulting to visible and
''' Unseen.
''' </summary>
Public Class clsColumnScan
    Public NameCol As String = ""
    Public IdxCol As Integer = 0
    Public ShowCol As Boolean = True
    Public Permission As enumPermission = enumPermission.Unseen
End Class
