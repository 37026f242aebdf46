''' <summary>
''' Wraps a list of clsCondition that starts empty; the setter replaces the whole list.
''' </summary>
Public Class clsConditions
    Private oCondidtions As New List(Of clsCondition)
    Public Property Conditions As List(Of clsCondition)
        Get
            Return oCondidtions
        End Get
        Set(value As List(Of clsCondition))
            oCondidtions = value
        End Set
    End Property
End Class
