''' <summary>
''' Plain record holding a name, a ModuleController and a binary string, all starting empty or
''' Nothing.
''' </summary>
Public Class ChartTemplateItem
	Public name As String = ""
	Public data As ModuleController = Nothing
	Public binary As String = ""

End Class
