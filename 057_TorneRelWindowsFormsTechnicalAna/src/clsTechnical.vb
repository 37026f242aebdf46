' Stores a symbol's technical data as one string in clsTechnical. clsList wraps a list of such
' records, and its constructor creates that list empty.
Imports System.Collections.Generic
''' <summary>
''' Define class for Symbol's Technical Store
''' </summary>
Public Class clsTechnical
    Private m_Values As String = ""
    Public Property Values() As String
        Get
            Return m_Values
        End Get
        Set(ByVal value As String)
            m_Values = value
        End Set
    End Property

End Class

Public Class clsList
    ''' <summary>
    ''' This public field and the ListTechnical property read and write the same list, so a change
    ''' through one is seen through the other.
    ''' </summary>
    Public _ListTechnical As List(Of clsTechnical)
    Public Sub New()
        _ListTechnical = New List(Of clsTechnical)
    End Sub
    Public Property ListTechnical() As List(Of clsTechnical)
        Get
            Return _ListTechnical
        End Get
        Set(ByVal value As List(Of clsTechnical))
            _ListTechnical = value
        End Set
    End Property

End Class
