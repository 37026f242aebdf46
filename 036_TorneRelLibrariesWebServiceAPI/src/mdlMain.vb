''' <summary>
''' Holds the credential and user-agent values that every RefAPI instance shares.
''' </summary>
Module mdlMain

	Public strUserAgent As String = ""
	Public strBearerToken As String = ""
    Public strSecretKey As String = ""
End Module
