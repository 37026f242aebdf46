' A System.Timers.Timer carrying an arbitrary Tag object, so an Elapsed handler can recover caller
' data from the sender; the constructors optionally set AutoReset and the tag.
Imports System.Timers

Public Class TaggedTimer
    Inherits Timers.Timer
    Public Property Tag As Object = Nothing
    Public Sub New(interval As Double)
        MyBase.New(interval)
    End Sub
    Public Sub New(interval As Double, autoReset As Boolean)
        MyBase.New(interval)
        Me.AutoReset = autoReset
    End Sub
    Public Sub New(interval As Double, autoReset As Boolean, tag As Object)
        MyBase.New(interval)
        Me.AutoReset = autoReset
        _Tag = tag
    End Sub
End Class
