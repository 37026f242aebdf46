''' <summary>
''' Holds an indicator key with select and column labels; ToString returns ShowSelect.
''' </summary>
Public Class clsIndicator
    Public KeyId As String = ""
    Public ShowSelect As String = ""
    Public ShowColumn As String = ""
    Public Overrides Function ToString() As String
        Return ShowSelect
    End Function
End Class
