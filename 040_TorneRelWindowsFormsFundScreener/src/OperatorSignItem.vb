''' <summary>
''' Wraps one operator value. Both desc and ToString give ED applied to that sign.
''' </summary>
Public Class OperatorSignItem
    Public sign As enumOperators = enumOperators.grater_than
    Public ReadOnly Property desc As String
        Get
            Return ED(sign)
        End Get
    End Property
    Public Overrides Function ToString() As String
        Return desc
    End Function
End Class
