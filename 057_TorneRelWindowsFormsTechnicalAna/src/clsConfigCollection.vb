' Keeps a list of clsConfig items and finds one by its name, its SQL text or its display text.
' Each finder scans the list in order, compares case-sensitively and returns the first exact match
' or Nothing. The constructor creates an empty list, so the finders work before any item is added.
Imports System.Collections.Generic
Imports System.Xml.Serialization

Public Class clsConfigCollection
    Private _ConfigList As List(Of clsConfig) = Nothing
    Public Property ConfigList() As List(Of clsConfig)
        Get
            Return _ConfigList
        End Get
        Set(ByVal value As List(Of clsConfig))
            _ConfigList = value
        End Set
    End Property
    Public Function GetConfigByName(ByVal strName As String) As clsConfig
        Dim itemConfig As clsConfig = Nothing
        Try
            ' An empty search string, or Nothing, which VB compares as equal to "", returns
            ' Nothing at once. This stops it from matching items whose fields still hold their
            ' empty defaults.
            If strName = "" Then Exit Try
            For Each itemConfig In _ConfigList
                If strName = itemConfig.Name Then Return itemConfig
            Next
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
    Public Function GetConfigByTextSQL(ByVal strValue As String) As clsConfig
        Dim itemConfig As clsConfig = Nothing
        Try
            If strValue = "" Then Exit Try
            For Each itemConfig In _ConfigList
                If strValue = itemConfig.TextSql Then Return itemConfig
            Next
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
    Public Function GetConfigByTextDisplay(ByVal strValue As String) As clsConfig
        Dim itemConfig As clsConfig = Nothing
        Try
            If strValue = "" Then Exit Try
            For Each itemConfig In _ConfigList
                If strValue = itemConfig.TextDisplay Then Return itemConfig
            Next
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
    Public Sub New()
        _ConfigList = New List(Of clsConfig)
    End Sub

End Class
