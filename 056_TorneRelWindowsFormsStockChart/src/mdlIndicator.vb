''' <summary>
''' Indicator helpers; maxVal returns the larger of two late-bound values as Double, preferring
''' Value1 on ties.
''' </summary>
Module mdlIndicator

    Public Function maxVal(ByVal Value1 As Object, ByVal Value2 As Object) As Double
        If Value1 > Value2 Then
            maxVal = Value1
        ElseIf Value2 > Value1 Then
            maxVal = Value2
        Else
            maxVal = Value1
        End If
    End Function
End Module
