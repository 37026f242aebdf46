''' <summary>
''' Holds a saved criteria entry: a name, a fund type id, a default flag, an indicator key and its
''' conditions kept as one string. ToString returns CriteriaName, so list controls that show objects
''' display the name.
''' </summary>
Public Class clsCriteria
    Private strCriteriaName As String = ""
    Private strConditions As String = ""
    Private strFundTypeId As String = ""
    Private bDefault As Boolean = False
    Private strIndicatorKey As String = ""
    Public Property IsDefault As Boolean
        Get
            Return bDefault
        End Get
        Set(value As Boolean)
            bDefault = value
        End Set
    End Property
    ''' <summary>
    ''' Conditions are kept as a single string rather than as clsCondition objects, and nothing here
    ''' parses them.
    ''' </summary>
    Public Property Conditions As String
        Get
            Return strConditions
        End Get
        Set(value As String)
            strConditions = value
        End Set
    End Property
    Public Property CriteriaName As String
        Get
            Return strCriteriaName
        End Get
        Set(value As String)
            strCriteriaName = value
        End Set
    End Property
    Public Property FundTypeId As String
        Get
            Return strFundTypeId
        End Get
        Set(value As String)
            strFundTypeId = value
        End Set
    End Property
    Public Overrides Function ToString() As String
        Return CriteriaName
    End Function
    ''' <summary>
    ''' This property reads and writes the field strIndicatorKey.
    ''' </summary>
    Public Property FundIndicator As String
        Get
            Return strIndicatorKey
        End Get
        Set(value As String)
            strIndicatorKey = value
        End Set
    End Property
End Class
