''' <summary>
''' Pairs a Criteria with an enumAction; the action starts as none.
''' </summary>
Public Class TempCriteria
    Public action As enumAction = enumAction.none
    Public criteria As Criteria = Nothing
End Class
