''' <summary>One grid column of the popup: its index and its width in pixels.</summary>
Public Class clsAlertColumn
    Public Property ColIndex As Integer
    Public Property ColWidth As Double
End Class
