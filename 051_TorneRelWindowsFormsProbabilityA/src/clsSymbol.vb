''' <summary>
''' Holds one symbol's set of values, all kept as strings exactly as set, with no parsing,
''' formatting or checks between them. Every setter stores the value only when it differs from the
''' current one. A caller doing arithmetic must convert the text itself, and may find Nothing for
''' any value never set.
''' </summary>
Public Class clsSymbol
    Dim strSymbol As String
    Dim strAdvances As String
    Dim strNoChg As String
    Dim strDeclines As String
    Dim strPChgUp As String
    Dim strPChgDown As String
    Dim strROP As String
    Dim strPE As String
    Dim strPBV As String
    Dim strAVGVol As String
    Dim strTradeVol As String
    Dim strPCMPR As String
    ''' <summary>
    ''' No field has an initializer, so each property returns Nothing until it is set.
    ''' </summary>
    Dim strAvgVal5 As String

    Public Property AvgVal5() As String
        Get
            Return Me.strAvgVal5
        End Get
        Set(ByVal value As String)
            ' Because VB compares Nothing and "" as equal, setting an empty string on a field that
            ' is still Nothing is skipped, and the getter keeps returning Nothing; the same holds
            ' for every property below.
            If Me.strAvgVal5 <> value Then Me.strAvgVal5 = value
        End Set
    End Property

    Public Property PCMPR() As String
        Get
            Return Me.strPCMPR
        End Get
        Set(ByVal Value As String)
            If Me.strPCMPR <> Value Then Me.strPCMPR = Value
        End Set
    End Property

    Public Property TradeVol() As String
        Get
            Return Me.strTradeVol
        End Get
        Set(ByVal Value As String)
            ' TradeVol and AVGVol are stored separately and never compared or derived from each
            ' other here, so keeping them consistent falls to whoever sets them.
            If Me.strTradeVol <> Value Then Me.strTradeVol = Value
        End Set
    End Property

    Public Property AVGVol() As String
        Get
            Return Me.strAVGVol
        End Get
        Set(ByVal Value As String)
            If Me.strAVGVol <> Value Then Me.strAVGVol = Value
        End Set
    End Property

    Public Property PE() As String
        Get
            Return Me.strPE
        End Get
        Set(ByVal Value As String)
            If Me.strPE <> Value Then Me.strPE = Value
        End Set
    End Property

    Public Property PBV() As String
        Get
            Return Me.strPBV
        End Get
        Set(ByVal Value As String)
            If Me.strPBV <> Value Then Me.strPBV = Value
        End Set
    End Property

    Public Property ROP() As String
        Get
            Return Me.strROP
        End Get
        Set(ByVal Value As String)
            If Me.strROP <> Value Then Me.strROP = Value
        End Set
    End Property

    Public Property PChgDown() As String
        Get
            Return Me.strPChgDown
        End Get
        Set(ByVal Value As String)
            If Me.strPChgDown <> Value Then Me.strPChgDown = Value
        End Set
    End Property

    Public Property PChgUp() As String
        Get
            Return Me.strPChgUp
        End Get
        Set(ByVal Value As String)
            If Me.strPChgUp <> Value Then Me.strPChgUp = Value
        End Set
    End Property


    Public Property Declines() As String
        Get
            Return Me.strDeclines
        End Get
        Set(ByVal Value As String)
            If Me.strDeclines <> Value Then Me.strDeclines = Value
        End Set
    End Property

    Public Property NoChg() As String
        Get
            Return Me.strNoChg
        End Get
        Set(ByVal Value As String)
            If Me.strNoChg <> Value Then Me.strNoChg = Value
        End Set
    End Property


    Public Property Advances() As String
        Get
            Return Me.strAdvances
        End Get
        Set(ByVal Value As String)
            ' Advances, NoChg and Declines are separate strings; nothing here sums them or checks
            ' them against each other.
            If Me.strAdvances <> Value Then Me.strAdvances = Value
        End Set
    End Property

    Public Property Symbol() As String
        Get
            Return Me.strSymbol
        End Get
        Set(ByVal Value As String)
            ' Symbol is not checked for format or uniqueness, so two instances may carry the same
            ' symbol text.
            If Me.strSymbol <> Value Then Me.strSymbol = Value
        End Set
    End Property
End Class
