''' <summary>
''' Describes one time window of the day: start and end times kept as text, the wording for that
''' window, and flags and status text attached to it. clsATOATC.GetStringDisplay parses StartTime
''' and EndTime with CDate and returns the Wording of the first item whose window contains the
''' server time. The other members are plain stored values with no logic of their own.
''' </summary>
Public Class clsTimeItem
    Private strWording As String = ""
    ''' <summary>
    ''' StartTime and EndTime must parse with CDate whenever clsATOATC checks this item, or that
    ''' lookup throws; the default empty strings do not parse.
    ''' </summary>
    Private strStartTime As String = ""
    ''' <summary>
    ''' An EndTime earlier than StartTime, such as 22:00:00 to 02:00:00, never matches in clsATOATC,
    ''' because both comparisons must hold against times on the same day.
    ''' </summary>
    Private strEndTime As String = ""
    ''' <summary>
    ''' Every flag defaults to False and every text field to empty, so a new item carries no
    ''' settings until they are assigned.
    ''' </summary>
    Private bActive As Boolean = False
    Private strPCWording As String = ""
    Private bResetPO As Boolean = False
    Private strMarketStatus As String = ""
    Private bDisplayBgColor As Boolean = False
    Private bClearPOPC As Boolean = False
    Private bClearDeals As Boolean = False

    Public Property ClearDeals() As Boolean
        Get
            Return bClearDeals
        End Get
        Set(value As Boolean)
            bClearDeals = value
        End Set
    End Property

    Public Property MarketStatus() As String
        Get
            Return strMarketStatus
        End Get
        Set(value As String)
            strMarketStatus = value
        End Set
    End Property

    Public Property DisplayBgColor() As Boolean
        Get
            Return bDisplayBgColor
        End Get
        Set(value As Boolean)
            bDisplayBgColor = value
        End Set
    End Property

    Public Property ClearPOPC() As Boolean
        Get
            Return bClearPOPC
        End Get
        Set(value As Boolean)
            bClearPOPC = value
        End Set
    End Property

    Public Property ResetPO() As Boolean
        Get
            Return bResetPO
        End Get
        Set(value As Boolean)
            bResetPO = value
        End Set
    End Property

    Public Property PCWording() As String
        Get
            Return strPCWording
        End Get
        Set(value As String)
            strPCWording = value
        End Set
    End Property

    Public Property Active() As Boolean
        Get
            Return bActive
        End Get
        Set(value As Boolean)
            bActive = value
        End Set
    End Property

    Public Property EndTime() As String
        Get
            Return strEndTime
        End Get
        Set(value As String)
            strEndTime = value
        End Set
    End Property

    Public Property StartTime() As String
        Get
            Return strStartTime
        End Get
        Set(value As String)
            strStartTime = value
        End Set
    End Property

    Public Property Wording() As String
        Get
            Return strWording
        End Get
        Set(value As String)
            strWording = value
        End Set
    End Property
End Class
