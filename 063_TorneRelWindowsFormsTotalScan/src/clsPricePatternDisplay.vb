''' <summary>
''' Groups price pattern configurations under one display name, holding them both in a list and in a
''' public dictionary keyed by string. Nothing in this code keeps the two collections in step.
''' ToString returns the display name, which is "" by default.
''' </summary>
Public Class clsPricePatternDisplay

    Private strDisplayName As String = ""
    Private oListOfPatterns As List(Of clsConfiguration) = New List(Of clsConfiguration)
    Public dictListOfPatterns As Dictionary(Of String, clsConfiguration) = New Dictionary(Of String, clsConfiguration)

    Public Property DisplayName() As String
        Get
            Return strDisplayName
        End Get
        Set(ByVal value As String)
            strDisplayName = value

        End Set
    End Property

    Public Property ListOfPatterns() As List(Of clsConfiguration)
        Get
            Return oListOfPatterns
        End Get
        Set(ByVal value As List(Of clsConfiguration))
            oListOfPatterns = value

        End Set
    End Property

    Public Overrides Function ToString() As String
        Return strDisplayName

    End Function

End Class
