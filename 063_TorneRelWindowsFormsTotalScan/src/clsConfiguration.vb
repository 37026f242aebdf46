' Describes one display field of an indicator and a sorted collection of such fields.
' clsConfiguration carries a name, a type, SQL text, a show setting, a compare mode, display text,
' a string-to-string settings dictionary and a sorted list of special periods. It also has public
' back-references to the clsPricePatternDisplay or clsDisplayIndicator that holds it.
' clsConfigurations keeps these objects in a SortedList keyed by string. All collections are
' handed out by reference, so callers fill them in place.
Imports System.Collections.Generic
Public Class clsConfiguration

    Private strName As String
    Private eType As enumConditionType
    Private strSql As String
    Private eShow As enumShow
    Private strDisplay As String
    Private oConfigurations As Dictionary(Of String, String)
    Private eMode As enumCompareMode 'tatapan ini adalah tatapan perbandingan lalu dari data
    ''' <summary>
    ''' Public field starting as "", read and written directly with no property or change check.
    ''' </summary>
    Public strDisplayGroup As String = ""
    ''' <summary>
    ''' A new configuration starts visible.
    ''' </summary>
    Private _Visible As Boolean = True
    ''' <summary>
    ''' Keeps special periods ordered by key with the default string comparer; calling Add with an
    ''' existing key throws ArgumentException.
    ''' </summary>
    Private dictSpecialPeriods As SortedList(Of String, String) = New SortedList(Of String, String)
    ''' <summary>
    ''' Back-references to the owner of this configuration; nothing here sets them, so both are
    ''' Nothing until the owner assigns one.
    ''' </summary>
    Public MyParentOthers As clsPricePatternDisplay
    Public MyParentIndicator As clsDisplayIndicator
    Private bSpecialGroup As Boolean
    Public Property SpecialGroup() As Boolean
        Get
            Return bSpecialGroup
        End Get
        Set(ByVal value As Boolean)
            bSpecialGroup = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the live list. The setter accepts any list, including Nothing, which
    ''' replaces the empty list made by the field initializer.
    ''' </summary>
    Public Property SpecialPeriods() As SortedList(Of String, String)
        Get
            Return dictSpecialPeriods
        End Get
        Set(ByVal value As SortedList(Of String, String))
            dictSpecialPeriods = value
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            Return _Visible
        End Get
        Set(ByVal value As Boolean)
            If _Visible <> value Then
                _Visible = value

            End If
        End Set
    End Property

    Public Property Mode() As enumCompareMode
        Get
            Return eMode
        End Get
        Set(ByVal value As enumCompareMode)
            If eMode <> value Then
                eMode = value

            End If
        End Set
    End Property

    Public Property Show() As enumShow
        Get
            Return eShow
        End Get
        Set(ByVal value As enumShow)
            If eShow <> value Then
                eShow = value

            End If
        End Set
    End Property

    Public Property Type() As enumConditionType
        Get
            Return eType
        End Get
        Set(ByVal value As enumConditionType)
            If eType <> value Then
                eType = value

            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter can replace the dictionary made in the constructor with another dictionary or
    ''' with Nothing.
    ''' </summary>
    Public Property Configurations() As Dictionary(Of String, String)
        Get
            Return oConfigurations
        End Get
        Set(ByVal value As Dictionary(Of String, String))
            oConfigurations = value

        End Set
    End Property

    Public Property Display() As String
        Get
            Return strDisplay
        End Get
        Set(ByVal value As String)
            If strDisplay <> value Then
                strDisplay = value

            End If
        End Set
    End Property

    Public Property Sql() As String
        Get
            Return strSql
        End Get
        Set(ByVal value As String)
            If strSql <> value Then
                strSql = value

            End If
        End Set
    End Property

    Public Property Name() As String
        Get
            Return strName
        End Get
        Set(ByVal value As String)
            If strName <> value Then
                strName = value

            End If
        End Set
    End Property

    ''' <summary>
    ''' Only the settings dictionary is created here; SpecialPeriods comes from its field
    ''' initializer, and Name, Sql and Display stay Nothing.
    ''' </summary>
    Public Sub New()
        oConfigurations = New Dictionary(Of String, String)

    End Sub

    ''' <summary>
    ''' Returns Display, so any string conversion of this object shows its display text, or Nothing
    ''' before Display is set.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.Display
    End Function

End Class
Public Class clsConfigurations
    'oConfigurations disini adalah configuration dari display filed sebelah kanan yang sudah dalam bentuk indicatornya.
    Private oConfigurations As SortedList(Of String, clsConfiguration)
    ''' <summary>
    ''' The SortedList keeps entries ordered by key and rejects a duplicate key on Add.
    ''' </summary>
    Public Property Configurations() As SortedList(Of String, clsConfiguration)
        Get
            Return oConfigurations
        End Get
        Set(ByVal value As SortedList(Of String, clsConfiguration))
            oConfigurations = value

        End Set
    End Property

    Public Sub New()
        oConfigurations = New SortedList(Of String, clsConfiguration)

    End Sub

End Class
