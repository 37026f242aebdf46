''' <summary>
''' Empty class declaration with no members or behaviour of its own.
''' </summary>
Public Class frmTradeLineOrderF

End Class
