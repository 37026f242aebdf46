''' <summary>
''' Pairs an action value with a criterion, starting at NONE and Nothing; readers of Criteria must
''' allow for Nothing until one is assigned.
''' </summary>
Public Class clsTemp
    Private eAction As enumAction = enumAction.NONE
    Private oCriteria As clsCriteria = Nothing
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
