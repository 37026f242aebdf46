''' <summary>
''' Constants of the Excel RTD feed (clsIpdamons): the web-service Cmd of the current RTD group's
''' snapshot (0029, as its request log names it) and the separator of its parameters.
''' </summary>
Public NotInheritable Class AliasConstantMain
    Public Const strCharcactor As String = "|"

    Public NotInheritable Class RTDWSExcelGroup
        Public Const Current As String = "0029"
    End Class
End Class
