''' <summary>
''' Holds a category id and name plus board fields. ToString shows sAIMC untrimmed.
''' </summary>
Public Class clsFundCategoryItem
    Public sAIMCID As String = ""
    Public sAIMC As String = ""
    Public sAIMCBoard As String = ""
    Public sAIMCBoardID As String = ""
    Public Overrides Function ToString() As String
        Return Me.sAIMC
    End Function
End Class
