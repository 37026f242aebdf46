''' <summary>
''' Links a FeatureType to a list of clsParameters; each instance starts with its own empty list,
''' but the setter accepts any replacement, Nothing included.
''' </summary>
Public Class clsPermission
    Private _FeaturesType As FeatureType
    Public Property FeaturesType() As FeatureType
        Get
            Return _FeaturesType
        End Get
        Set(ByVal value As FeatureType)
            _FeaturesType = value
        End Set
    End Property

    Private _oParamList As New List(Of clsParameters)
    Public Property ParamList() As List(Of clsParameters)
        Get
            Return _oParamList
        End Get
        Set(ByVal value As List(Of clsParameters))
            _oParamList = value
        End Set
    End Property
End Class
