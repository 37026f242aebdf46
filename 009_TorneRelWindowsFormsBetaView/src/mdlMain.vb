''' <summary>
''' The control's own message text and cell helper.
''' </summary>
Module mdlMain

    Public Const STRING_INVALID_STARTEND_DATE As String = "The start date must not be later than the end date."

    ''' <summary>
    ''' A value that is missing shows as "-", as the rows that ClearData blanks do.
    ''' </summary>
    Function CheckStrNull(ByVal strValue As String) As String
        If strValue Is Nothing OrElse strValue.Trim() = "" Then Return "-"
        Return strValue
    End Function

End Module
