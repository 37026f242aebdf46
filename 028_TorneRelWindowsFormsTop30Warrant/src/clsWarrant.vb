''' <summary>
''' One record of the top-30 warrant reply (Cmd 0038). Shown values keep the reply's text; the
''' prices that the colour rules compare, the volume and the board lot are numbers.
''' </summary>
Public Class clsWarrant
    Public Property Symbol As String
    Public Property Last As String
    Public Property Chg As String
    Public Property PChg As String
    Public Property PerDiscountPremium As String
    Public Property PerPremiumOnBS As String
    Public Property InOutMoney As String
    Public Property AccVol As Double
    Public Property AccVal As String
    Public Property AvgVal5 As String
    Public Property Prev As Single
    Public Property IPOPrice As Single
    Public Property Ceiling As Single
    Public Property Floor As Single
    Public Property Boardlot As Integer
    Public Property RemainDay As String
    Public Property ExpirationDate As String
End Class

''' <summary>The rows of the last reply, in the order the service sent them.</summary>
Public Class clsListOfWarrants
    Public Property ListOfWarrant As New List(Of clsWarrant)
End Class

''' <summary>A warrant share type in the type combo: its code and the title it shows.</summary>
Public Class clsWarrantType
    Public Property ShareType As String
    Public Property ShareTitle As String

    Public Overrides Function ToString() As String
        Return ShareTitle
    End Function
End Class
