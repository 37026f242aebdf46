''' <summary>
''' Holds a named string value and its data type, json_string by default.
''' </summary>
Public Class ConfigDataItem
    Public name As String = ""
    Public value As String = ""
    Public data_type As enumTemplateDataType = enumTemplateDataType.json_string

End Class
