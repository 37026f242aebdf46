''' <summary>
''' Describes an indicator or pattern shown on the form. It holds a name, a short display name, an
''' optional full display name and a dictionary mapping a string key to the clsConfiguration for
''' each period. ToString returns DisplayFullName.
''' </summary>
Public Class clsDisplayIndicator
    'class ini digunakan untuk menampilkan indicator dan pattern pada form.
    Private strDisplayName As String
    Private strName As String
    Private strDisplayFullName As String
    ''' <summary>
    ''' Created empty with each object; Add throws on a duplicate key.
    ''' </summary>
    Private dictPeriods As Dictionary(Of String, clsConfiguration) = New Dictionary(Of String, clsConfiguration)

    Public Property DisplayName() As String
        Get
            Return strDisplayName
        End Get
        Set(ByVal value As String)
            strDisplayName = value

        End Set
    End Property

    Public Property Name() As String
        Get
            Return strName
        End Get
        Set(ByVal value As String)
            strName = value

        End Set
    End Property

    ''' <summary>
    ''' An unset or empty full name falls back to DisplayName, because VB compares Nothing as equal
    ''' to "". For example, with DisplayName "A" and no full name set, the getter returns "A".
    ''' </summary>
    Public Property DisplayFullName() As String
        Get
            If strDisplayFullName <> "" Then
                Return strDisplayFullName
            Else
                Return strDisplayName

            End If
        End Get
        Set(ByVal value As String)
            strDisplayFullName = value

        End Set
    End Property

    Public Property Periods() As Dictionary(Of String, clsConfiguration)
        Get
            Return dictPeriods
        End Get
        Set(ByVal value As Dictionary(Of String, clsConfiguration))
            dictPeriods = value

        End Set
    End Property

    Public Overrides Function ToString() As String
        Return DisplayFullName

    End Function

End Class
