''' <summary>A display-mode choice (the Tag of its radio button): the mode and its caption.</summary>
Public Class clsDisplayMode
    Public Property DisplayMode As enumDisplayMode
    Public Property DisplayName As String
End Class
