''' <summary>
''' Holds two independent Boolean arrow flags, up and down, both False by default.
''' </summary>
Public Class clsPaintArrow
    Public ArrowUp As Boolean
    Public ArrowDown As Boolean
End Class
