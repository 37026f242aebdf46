''' <summary>
''' Holds one market phase as plain properties over private fields, with no logic of its own.
''' clsMP.GetStringMP reads NameTime, StartTime and EndTime. The two times must parse with CDate,
''' and only their time of day is used, so a bad value makes that lookup throw. ResetPO, POPC,
''' Active, MarketStatus and ClearDeals are only stored here. Every Boolean starts False and every
''' String starts as Nothing.
''' </summary>
Public Class clsItemMP
    Public Property NameTime() As String
        Get
            Return _strNameTime
        End Get
        Set(ByVal Value As String)
            _strNameTime = Value
        End Set
    End Property
    Dim _strNameTime As String
    Public Property StartTime() As String
        Get
            Return _strStartTime
        End Get
        Set(ByVal Value As String)
            _strStartTime = Value
        End Set
    End Property
    Dim _strStartTime As String
    Public Property EndTime() As String
        Get
            Return _strEndTime
        End Get
        Set(ByVal Value As String)
            _strEndTime = Value
        End Set
    End Property
    Dim _strEndTime As String

    Public Property ResetPO() As Boolean
        Get
            Return bResetPO
        End Get
        Set(ByVal Value As Boolean)
            bResetPO = Value
        End Set
    End Property
    Dim bResetPO As Boolean

    Public Property POPC() As String
        Get
            Return strPOPC
        End Get
        Set(ByVal Value As String)
            strPOPC = Value
        End Set
    End Property
    Dim strPOPC As String

    Public Property Active() As Boolean
        Get
            Return bActive
        End Get
        Set(ByVal Value As Boolean)
            bActive = Value
        End Set
    End Property
    Dim bActive As Boolean

    Public Property MarketStatus() As String
        Get
            Return strMarketStatus
        End Get
        Set(ByVal Value As String)
            strMarketStatus = Value
        End Set
    End Property
    Dim strMarketStatus As String

    Public Property ClearDeals() As Boolean
        Get
            Return bClearDeals
        End Get
        Set(ByVal Value As Boolean)
            bClearDeals = Value
        End Set
    End Property
    Dim bClearDeals As Boolean = False
End Class
