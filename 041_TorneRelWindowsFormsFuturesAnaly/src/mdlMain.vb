''' <summary>
''' Normalises text for display: empty or non-numeric input becomes "0", otherwise unchanged.
''' </summary>
Module mdlMain

    Function ChkVal(ByVal Value As String) As String

        If Value = "" OrElse IsNumeric(Value) = False Then
            Value = 0
        Else
            Value = Value

        End If

        Return (Value)

    End Function

End Module
