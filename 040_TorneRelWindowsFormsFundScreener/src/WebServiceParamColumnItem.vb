''' <summary>
''' Describes one requested output: a name, its column list and a format string.
''' </summary>
Public Class WebServiceParamColumnItem
    Public name As String = ""
    Public columns As List(Of String) = New List(Of String)
    Public format As String = ""
End Class
