''' <summary>A fired alert of the popup.</summary>
Public Class clsAlert
End Class

''' <summary>The popup's fired alerts.</summary>
Public Class clsAlertList
    Inherits List(Of clsAlert)
End Class
