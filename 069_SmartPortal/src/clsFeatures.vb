''' <summary>
''' Plain data holder pairing a FeatureType with a name, a result string and an untyped
''' ObjectSmartPortal reference. Each property just reads or writes its backing field with no
''' validation, so nothing ties the four values together except the caller. All four start at their
''' type defaults.
''' </summary>
Public Class clsFeatures
    Private _FeaturesType As FeatureType
    Public Property FeaturesType() As FeatureType
        Get
            Return _FeaturesType
        End Get
        Set(ByVal value As FeatureType)
            _FeaturesType = value
        End Set
    End Property
    Private _Name As String
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Private _Result As String
    Public Property Result() As String
        Get
            Return _Result
        End Get
        Set(ByVal value As String)
            _Result = value
        End Set
    End Property

    Private _ObjectSmartPortal As Object
    Public Property ObjectSmartPortal() As Object
        Get
            Return _ObjectSmartPortal
        End Get
        Set(ByVal value As Object)
            _ObjectSmartPortal = value
        End Set
    End Property

End Class
