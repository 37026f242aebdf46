' Option Strict is off, so the Object comparisons below are late-bound.
Option Explicit On


Module mdlIndicator

    ''' <summary>
    ''' Ties return Value1, and the result is converted to Double.
    ''' </summary>
    Public Function MaxVal(ByVal Value1 As Object, ByVal Value2 As Object) As Double
        If Value1 > Value2 Then
            MaxVal = CDbl(Value1)
        ElseIf Value2 > Value1 Then
            MaxVal = CDbl(Value2)
        Else
            MaxVal = CDbl(Value1)
        End If
    End Function
End Module
