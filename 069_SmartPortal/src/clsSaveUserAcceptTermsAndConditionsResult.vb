''' <summary>
''' Result record holding a message, data, a status that starts False, and a local timestamp set
''' when the object is built.
''' </summary>
Public Class clsSaveUserAcceptTermsAndConditionsResult
	Public msg As String = ""
	Public data As String = ""
	Public status As Boolean = False
	Public timestamp As String = Now.ToString("yyyy-MM-dd HH:mm:ss")
End Class
