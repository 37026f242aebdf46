''' <summary>
''' Pairs an enumAction, starting at enumAction.NONE, with a clsCriteria that stays Nothing until
''' assigned, so readers of Criteria must handle its absence.
''' </summary>
Public Class clsTemp

    Private eAction As enumAction = enumAction.NONE
    Private oCriteria As clsCriteria = Nothing

    Public Property Action() As enumAction
        Get
            Action = eAction
        End Get
        Set(ByVal value As enumAction)
            eAction = value
        End Set
    End Property

    Public Property Criteria() As clsCriteria
        Get
            Criteria = oCriteria
        End Get
        Set(ByVal value As clsCriteria)
            oCriteria = value
        End Set
    End Property

End Class
