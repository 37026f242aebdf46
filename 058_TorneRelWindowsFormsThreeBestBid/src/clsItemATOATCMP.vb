''' <summary>
''' One configured time window, shared by clsATOATC and clsMP. Both classes pass StartTime and
''' EndTime to CDate whenever the server time is valid, so each item in their lists needs parseable
''' times there, or the search throws and is rethrown with a method prefix. NameTime is the only
''' value those searches return. The remaining properties hold flags and text for each window:
''' ResetPO, Active, ClearPOPC, DisplayBgColor and ClearDeals are Booleans, and POPC, MarketStatus
''' and Wording are strings. No code shown here reads them. Nothing is checked on assignment.
''' Booleans start as False, and strings start as Nothing until they are set. Items are compared in
''' list order, so order matters when windows overlap.
''' </summary>
Public Class clsItemATOATCMP
    Private _strNameTime As String
    Public Property NameTime() As String
        Get
            Return _strNameTime
        End Get
        Set(ByVal value As String)
            _strNameTime = value
        End Set
    End Property

    Private _strStartTime As String
    Public Property StartTime() As String
        Get
            Return _strStartTime
        End Get
        Set(ByVal value As String)
            _strStartTime = value
        End Set
    End Property

    Private _strEndTime As String
    Public Property EndTime() As String
        Get
            Return _strEndTime
        End Get
        Set(ByVal value As String)
            _strEndTime = value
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

    Private strWording As String
    Public Property Wording() As String
        Get
            Return strWording
        End Get
        Set(ByVal value As String)
            strWording = value
        End Set
    End Property

    Private bClearPOPC As Boolean
    Public Property ClearPOPC() As Boolean
        Get
            Return bClearPOPC
        End Get
        Set(ByVal value As Boolean)
            bClearPOPC = value
        End Set
    End Property

    Private bDisplayBgColor As Boolean
    Public Property DisplayBgColor() As Boolean
        Get
            Return bDisplayBgColor
        End Get
        Set(ByVal value As Boolean)
            bDisplayBgColor = value
        End Set
    End Property

    Private bClearDeals As Boolean = False
    Public Property ClearDeals() As Boolean
        Get
            Return bClearDeals
        End Get
        Set(ByVal value As Boolean)
            bClearDeals = value
        End Set
    End Property
End Class
