''' <summary>
''' Two helpers that turn raw trade fields into display strings; both return Object, since neither
''' declares an As clause.
''' </summary>
Module mdlFunctions
    Public Function ChkValue(ByVal strValue As String)

        Const cnDefValue As String = "0"

        Try

            ' Non-numeric text such as "abc" becomes "0"; numeric text is returned unchanged.
            If IsNumeric(strValue) Then
                ChkValue = strValue
            Else
                ChkValue = cnDefValue
            End If

        Catch ex As Exception
            Throw New Exception("Function ChkValue " & ex.Message)
        End Try

    End Function

    Public Function CalValueRealtime(ByVal intVolume As Integer, ByVal decPrice As Decimal)

        Dim strTmpValue As String = "0.0000"

        Try

            ' The value is shown in millions to 4 places, so 2,500,000 shares at 12.50 gives
            ' "31.2500"; zero or negative inputs keep "0.0000".
            If intVolume > 0 AndAlso decPrice > 0 Then
                strTmpValue = FormatNumber(((decPrice * intVolume) / 1000000), 4, TriState.True)
            End If

        Catch ex As Exception
            Throw New Exception("Sub CalValueRealtime " & ex.Message)
        End Try

        Return strTmpValue

    End Function

End Module
