''' <summary>
''' The popup's saved layout: the column widths of the alert grid and the indicator grid, the
''' display mode and the window size. The host keeps it in its alert-popup file (SerializeProvider).
''' </summary>
Public Class AlertPopupSize
    Public Property ListAlertCol As New List(Of clsAlertColumn)
    Public Property ListAlertGraphCol As New List(Of clsAlertColumn)
    Public Property DisplayMode As enumDisplayMode = enumDisplayMode.Waterfall
    Public Property ControlWidth As Double
    Public Property ControlHeight As Double
End Class
