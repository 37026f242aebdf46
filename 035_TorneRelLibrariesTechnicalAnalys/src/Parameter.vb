''' <summary>
''' Holds one named indicator setting: its current value, upper and lower bounds and increment step.
''' The constructor takes the maximum before the minimum, and nothing here clamps Value to the
''' bounds.
''' </summary>
Public Class Parameter
    Public Property StepIncDec As Single
    Public Property Min As Single
    Public Property Max As Single
    Public Property Value As Single
    Public Property Name As String
    Sub New(ByVal Name As String, ByVal Value As Single, ByVal MaxValue As Single, ByVal MinValue As Single, ByVal StepIncDec As Single)
        Me.Name = Name
        Me.Value = Value
        Me.Max = MaxValue
        Me.Min = MinValue
        Me.StepIncDec = StepIncDec
    End Sub
End Class
