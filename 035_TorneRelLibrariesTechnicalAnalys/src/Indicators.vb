' Models indicator groups, each owning a list of indicators that point back to their group.
Option Explicit On
Option Strict On

Public Class IndicatorGroupProperty
    Public IndicatorGroupName As String
    Public IndicatorGroupID As Integer
    Public Indicators As List(Of IndicatorProperty)
    Public Sub New()
        Indicators = New List(Of IndicatorProperty)
    End Sub
    Public Sub New(ByVal GroupName As String)
        Indicators = New List(Of IndicatorProperty)
        IndicatorGroupName = GroupName
    End Sub
    ''' <summary>
    ''' A Name or Symbol that is empty or Nothing is silently ignored, because VB treats Nothing as
    ''' equal to "".
    ''' </summary>
    Public Sub AddIndicator(ByVal Name As String, ByVal Symbol As String, Optional ByVal SourceRequired As Boolean = False)
        If Name <> "" AndAlso Symbol <> "" Then
            Dim newIndicator As New IndicatorProperty
            With newIndicator
                .IndicatorGroup = Me
                .IndicatorName = Name
                .IndicatorSymbol = Symbol
                .SourceRequired = SourceRequired
            End With
            Indicators.Add(newIndicator)
        End If
    End Sub

End Class
Public Class IndicatorProperty
    Public IndicatorName As String
    Public IndicatorSymbol As String
    Public IndicatorGroup As IndicatorGroupProperty
    Public SourceRequired As Boolean
    Public Sub New()
    End Sub
End Class
