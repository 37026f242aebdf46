''' <summary>
''' Describes one template: its name, type, current and default hotkeys with their codes, timestamps
''' as strings, and flags. New items default to standard, non-customizable and non-trade.
''' </summary>
Public Class TemplateInfoDetailItem
	Public template_name As String = ""
	Public type As enumTemplateTypeId
	Public hotkey_code As String = ""
	Public hotkey As String = ""
	Public hotkey_code_default As String = ""
	Public hotkey_default As String = ""
	Public created_timestamp As String = ""
	Public updated_timestamp As String = ""
	Public customizable As Boolean = False
	Public is_trade As Boolean = False
	Public is_standard As Boolean = True
End Class
