Module mdlFunction
    ''' <summary>
    ''' ค่าคำนวณเอง Realtimeyake ไม่มีการ caculate ses Data Broadcast
    ''' </summary>
    ''' <param name="intVolume"></param>
    ''' <param name="decPrice"></param>
    ''' <param name="multiplier"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalValueRealtime(ByVal intVolume As Integer, ByVal decPrice As Decimal, ByVal multiplier As Double) As Object
        Dim strValue As String = "0.00"
        Try
            ' A zero or negative volume or price gives "0.00". Otherwise the result is price ×
            ' volume × multiplier as a string, rounded to 2 decimals with group separators.
            ' For example, 500 × 2,000 × 1 gives "1,000,000.00".
            If (intVolume > 0) AndAlso (decPrice > 0) Then
                strValue = FormatNumber(CDbl(decPrice * intVolume) * multiplier, 2, TriState.True)
            End If
        Catch ex As Exception
            Throw New Exception("Sub CalValueRealtime " & ex.Message)
        End Try

        Return strValue
    End Function

End Module
