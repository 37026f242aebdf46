' Plain data holders for the price/fund advance view. clsTimeItem is a property bag for a time
' slot: its wording, its start and end times kept as text, and flags about market status,
' background colour and resets. MyListBox is a ListBox that never passes the kill-focus message to
' the base control. PriceFundAdvanceItem nests string-keyed dictionaries down to RawFundData
' name/value pairs.
Imports TorneRel.Libraries.StockGridView

Public Class clsTimeItem
    Private strWording As String
    ''' <summary>
    ''' Start and end times are stored as text; mdlFunctions.Sort converts EndTime to Date and
    ''' compares StartTime as strings, so EndTime must be parseable as a date for ordering to work.
    ''' </summary>
    Private strStartTime As String
    Private strEndTime As String
    Private bActive As Boolean
    Private strPCWording As String
    Private bResetPO As Boolean
    Private strMarketStatus As String
    Private bDisplayBgColor As Boolean
    Private bClearPOPC As Boolean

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

''' <summary>
''' ListBox variant that filters one window message before the base window procedure sees it.
''' </summary>
Public Class MyListBox
    Inherits ListBox

    ' value for WM_KILLFOCUS message 
    Private WM_KILLFOCUS As Integer = &H8

    ' override window procedure 
    Protected Overrides Sub WndProc(ByRef m As Message)

        ' message received by window deactivate 
        ' drop component focus 
        If m.Msg <> WM_KILLFOCUS Then
            ' Every message except WM_KILLFOCUS goes to the base ListBox; dropping that one means
            ' the default lose-focus handling never runs.
            MyBase.WndProc(m)
        End If

    End Sub
End Class

''' <summary>
''' Two string key levels: the outer key selects an inner dictionary, whose keys map to RawFundData
''' entries.
''' </summary>
Public Class PriceFundAdvanceItem
    Inherits Dictionary(Of String, Dictionary(Of String, RawFundData))

End Class
''' <summary>
''' One raw field, with its name and value both kept as text.
''' </summary>
Public Class RawFundData
    Public Property Name As String
    Public Property Value As String
End Class
