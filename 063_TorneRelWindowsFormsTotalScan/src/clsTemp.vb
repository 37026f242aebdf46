''' <summary>
''' Pairs an action value with a criteria object, so one criterion and the action for it travel
''' together. Both start unset.
''' </summary>
Public Class clsTemp


    Private eAction As enumAction
    Private oCriteria As clsCriteria

    Public Property Action() As enumAction
        Get
            Return eAction
        End Get
        Set(ByVal value As enumAction)
            eAction = value
        End Set
    End Property
    Public Property Criteria() As clsCriteria
        Get
            Return oCriteria
        End Get
        Set(ByVal value As clsCriteria)
            oCriteria = value

        End Set
    End Property

End Class
