' Holds one condition entry: a condition string, the period it applies to, its type (technical,
' fundamental, mixed or none) and whether it is active. The properties are plain get/set with no
' validation. clsConditionCollection.GetCondition finds entries by an exact Condition match and a
' Period match that ignores case.
Imports System.Xml.Serialization

Public Class clsCondition
    Public Enum ConditionTypes
        Technical = 0
        Fundamental = 1
        Mixed = 2
        None = 3
    End Enum
    Private _Active As Boolean = False
    Private _Condition As String = ""
    ''' <summary>
    ''' A new condition starts as Technical and inactive, with an empty condition and an empty
    ''' period.
    ''' </summary>
    Private _ConditionType As ConditionTypes = ConditionTypes.Technical
    Private _Period As String = ""
    Public Property Condition() As String
        Get
            Return _Condition
        End Get
        Set(ByVal value As String)
            _Condition = value
        End Set
    End Property
    Public Property ConditionType() As ConditionTypes
        Get
            Return _ConditionType
        End Get
        Set(ByVal value As ConditionTypes)
            _ConditionType = value
        End Set
    End Property
    Public Property Active() As Boolean
        Get
            Return _Active
        End Get
        Set(ByVal value As Boolean)
            _Active = value
        End Set
    End Property
    Public Property Period() As String
        Get
            Return _Period
        End Get
        Set(ByVal value As String)
            _Period = value
        End Set
    End Property
End Class
