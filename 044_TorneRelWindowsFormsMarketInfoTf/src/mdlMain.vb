' Turns an exception's stack trace, with file and line details where available, into trimmed text,
' or returns an empty string if that fails.
Imports System.Diagnostics
Imports System.Security.Permissions

Module mdlMain
    Public Function GetErrorLineNumber(ByVal oEx As Exception) As String
        Dim s As String = ""

        Try
            Dim st As New StackTrace(oEx, True)
            s = st.ToString.Trim

        Catch ex As Exception
            'Do Nothing.
        End Try

        Return s

    End Function

End Module
