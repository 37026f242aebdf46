''' <summary>
''' Groups parameters by id under one group name. ToString gives the trimmed name.
''' </summary>
Public Class ParamGroup
    Public name As String = ""
    Public params As Dictionary(Of String, Param) = New Dictionary(Of String, Param)
    Public Overrides Function ToString() As String
        Return Me.name.Trim
    End Function
End Class
