''' <summary>
''' Wraps a list of clsCondition objects that starts empty; the setter takes the caller's list by
''' reference, so changes made through either side are seen by both.
''' </summary>
Public Class clsConditions
    Private oCondidtions As New System.Collections.Generic.List(Of clsCondition)
    Public Property Conditions() As System.Collections.Generic.List(Of clsCondition)
        Get
            Return oCondidtions
        End Get
        Set(ByVal value As System.Collections.Generic.List(Of clsCondition))
            oCondidtions = value
        End Set
    End Property
End Class
