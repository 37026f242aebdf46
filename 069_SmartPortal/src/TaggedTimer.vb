''' <summary>
''' Extends the system timer with a Tag property, so an Elapsed handler can find the object the
''' timer belongs to. The constructors set the interval, optionally AutoReset, and optionally the
''' Tag, which otherwise stays Nothing.
''' </summary>
Public Class TaggedTimer
    Inherits System.Timers.Timer

    Public Property Tag As [Object]

    Sub New(ByVal interval As Double)
        MyBase.New(interval)
        Me.Tag = Nothing
    End Sub

    Sub New(ByVal interval As Double, ByVal autoReset As Boolean)
        MyBase.New(interval)
        Me.Tag = Nothing
        MyBase.AutoReset = autoReset
    End Sub

    Sub New(ByVal interval As Double, ByVal autoReset As Boolean, ByVal tag As [Object])
        MyBase.New(interval)
        Me.Tag = Nothing
        MyBase.AutoReset = autoReset
        Me.Tag = tag
    End Sub

End Class
