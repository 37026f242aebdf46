' Shared helpers that the program's files call through mdlFunctions and that no file declared.

Partial Module mdlFunctions

    ''' <summary>The stack trace of an exception (with file and line where debug symbols exist), for the error log.</summary>
    Public Function GetErrorLineNumber(ByVal oEx As Exception) As String
        Dim strLnNumber As String = ""
        Try
            If oEx IsNot Nothing Then
                strLnNumber = New Diagnostics.StackTrace(oEx, True).ToString.Trim
            End If
        Catch ex As Exception
        End Try
        Return strLnNumber
    End Function

    ''' <summary>A "Y"/"N" setting of clsGeneralSetting as a Boolean.</summary>
    Public Function ConvertFlagOption(ByVal Flag As String) As Boolean
        Return String.Equals(Flag, "Y", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>The other value of a "Y"/"N" setting (the bar and full-screen toggles).</summary>
    Public Function ConvertFlagOptionToSrting(ByVal Flag As String) As String
        Return If(ConvertFlagOption(Flag), "N", "Y")
    End Function

    ''' <summary>Escapes the separators of the template and parameter strings (Decode reverses it).</summary>
    Public Function Encode(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        Return Value.Replace("|", "&166").Replace(";", "&59").Replace(",", "&44").Replace(Chr(34), "&34").Replace("'", "&39").Replace(":", "&58").Replace("#", "&35")
    End Function

    Public Function Decode(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        Return Value.Replace("&166", "|").Replace("&59", ";").Replace("&44", ",").Replace("&34", Chr(34)).Replace("&39", "'").Replace("&58", ":").Replace("&35", "#").Replace("&nbsp;", " ")
    End Function

End Module
