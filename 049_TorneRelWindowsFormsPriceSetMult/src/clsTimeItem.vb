''' <summary>
''' Holds the settings for one time slot as plain properties: a label, start and end times, a market
''' status, a POPC string and four flags. Every property only stores and returns its backing field.
''' There is no parsing, validation or change notification, so callers must check the values
''' themselves. Until they are assigned, the Boolean fields read False and the String fields read
''' Nothing.
''' </summary>
Public Class clsTimeItem

    Private strWording As String
    Public Property Wording() As String
        Get
            Return strWording
        End Get
        Set(ByVal value As String)
            strWording = value
        End Set
    End Property

    ''' <summary>
    ''' The time is kept as free text; nothing here checks its format.
    ''' </summary>
    Private strStartTime As String
    Public Property StartTime() As String
        Get
            Return strStartTime
        End Get
        Set(ByVal value As String)
            strStartTime = value
        End Set
    End Property

    ''' <summary>
    ''' No check ties this value to StartTime, so an end time earlier than the start time is
    ''' accepted.
    ''' </summary>
    Private strEndTime As String
    Public Property EndTime() As String
        Get
            Return strEndTime
        End Get
        Set(ByVal value As String)
            strEndTime = value
        End Set
    End Property

    Private bResetPO As Boolean
    Public Property ResetPO() As Boolean
        Get
            Return bResetPO
        End Get
        Set(ByVal value As Boolean)
            bResetPO = value
        End Set
    End Property

    Private strPOPC As String
    Public Property POPC() As String
        Get
            Return strPOPC
        End Get
        Set(ByVal value As String)
            strPOPC = value
        End Set
    End Property

    Private bActive As Boolean
    Public Property Active() As Boolean
        Get
            Return bActive
        End Get
        Set(ByVal value As Boolean)
            bActive = value
        End Set
    End Property

    Private strMarketStatus As String
    Public Property MarketStatus() As String
        Get
            Return strMarketStatus
        End Get
        Set(ByVal value As String)
            strMarketStatus = value
        End Set
    End Property

    ''' <summary>
    ''' This flag is independent of ResetPO; the class lets both be True at the same time.
    ''' </summary>
    Private bClearPOPC As Boolean
    Public Property ClearPOPC() As Boolean
        Get
            Return bClearPOPC
        End Get
        Set(ByVal value As Boolean)
            bClearPOPC = value
        End Set
    End Property

    ''' <summary>
    ''' Stored only; this class applies no colour itself.
    ''' </summary>
    Private bDisplayBgColor As Boolean
    Public Property DisplayBgColor() As Boolean
        Get
            Return bDisplayBgColor
        End Get
        Set(ByVal value As Boolean)
            bDisplayBgColor = value
        End Set
    End Property

End Class
