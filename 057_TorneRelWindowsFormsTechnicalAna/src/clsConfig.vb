' Describes one configurable item by a name, a display text, an SQL text and an indicator type
' that says whether it is an indicator, a value or both. clsConfigCollection looks items up by
' each of the three strings and returns the first match. A later item with a duplicate string is
' therefore never found by that lookup.
Imports System.Xml.Serialization

Public Class clsConfig
    Public Enum enumIndicatorType
        Indicator = 0
        Value = 1
        Both = 2
    End Enum
    Private _Name As String = ""
    Private _strDisplay As String = ""
    Private _strSql As String = ""
    ''' <summary>
    ''' A new item defaults to Indicator.
    ''' </summary>
    Private _IndicatorType As enumIndicatorType = enumIndicatorType.Indicator
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    Public Property IndicatorType() As enumIndicatorType
        Get
            Return _IndicatorType
        End Get
        Set(ByVal value As enumIndicatorType)
            _IndicatorType = value
        End Set
    End Property
    Public Property TextDisplay() As String
        Get
            Return _strDisplay
        End Get
        Set(ByVal value As String)
            _strDisplay = value
        End Set
    End Property
    Public Property TextSql() As String
        Get
            Return _strSql
        End Get
        Set(ByVal value As String)
            _strSql = value
        End Set
    End Property

End Class
