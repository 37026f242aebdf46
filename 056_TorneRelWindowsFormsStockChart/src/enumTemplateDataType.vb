''' <summary>
''' Codes for the template data format, each numbered explicitly, with unknown as zero.
''' </summary>
Public Enum enumTemplateDataType
	unknown = 0
	xml_compress = 1
	json_string = 2
	plain_text = 3
End Enum
