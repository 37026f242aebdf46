' Declares the delegate signatures the control uses for its events, adds two buttons that pass
' fixed record strings to DataIn, and defines small integer enums for bid or offer side, board
' type, volume mode and premium or order-book state.
Imports System.Timers
Imports Newtonsoft.Json
Imports System.Math
Imports System.Runtime.Serialization.Formatters.Binary
Imports TorneRel.Windows.Forms.StockGridView
Partial Public Class wcThreeBBO
    Inherits System.Windows.Forms.UserControl

    Public Delegate Sub ActivatedEventHandler()
    Private Delegate Sub ClearDRxSessionStatHandler()
    Public Delegate Sub ClickOpenLinkUrlEventHandler(strUrl As Object)
    Public Delegate Sub DoubleClickColumnEventHandler(Symbol As String, Row As Integer, Col As Integer, Flag As String, CommID As String)
    Public Delegate Sub DragEventHandler(Symbol As String, Color As Color)
    Public Delegate Sub GetDateTimeServerEventHandler()
    Public Delegate Sub GetParameterEventHandler(Symbol As String)
    Public Delegate Sub GetUnderLyingEventHandler(Symbol As String)
    Public Delegate Sub ItemChangeEventHandler(Symbol As String, BidOfferType As enumBidOfferType)
    Public Delegate Sub LoadCompleteEventHandler(Symbol As String, TypeSymbol As String)
    Public Delegate Sub MouseLeaveColumnEventHandler(bTooltimActive As Boolean)
    Public Delegate Sub MouseOverColumnEventHandler(strColumn As String)
    Public Delegate Sub OpenBidOffPVolEventHandler(Symbol As String)
    Public Delegate Sub OpenWithEventHandler(Symbol As String)
    Public Delegate Sub OrderBookStateChangedEventHandler(strCode As String)
    Public Delegate Sub SendBidOffEventHandler(Symbol As String, Value As String, Type As String)
    Public Delegate Sub SendErrorMsgEventHandler(SubName As String, ErrorMsg As String)
    Private Delegate Sub SetPremiumOrderBookStateStyleHandler()
    Public Delegate Sub StartGetWsEventHandler(Symbol As String, TypeSymbol As String)
    Public Delegate Sub TextFormChangeEventHandler(symbol As String, TypeSymbol As String, Status As String)
    Public Delegate Sub UpdateMarketStatusSETEventHandler(dictTempMarketStatus As Dictionary(Of String, String), dictTempFlag As Dictionary(Of String, String))

    ''' <summary>
    ''' No Handles clause attaches this handler here; it stamps the current time into the record, so
    ''' at 14:05:09 it passes "3I,TXM;P2;14:05:09;M".
    ''' </summary>
    Private Sub Button1_Click_2(sender As Object, e As EventArgs)
        DataIn("3I,TXM;P2;" & Now.ToString("HH:mm:ss") & ";M")
    End Sub

    ''' <summary>
    ''' Both SS strings carry 24 semicolon-separated fields after "SS,", and this one differs from
    ''' btnOldSS only in fields 11, 12, 17, 23 and 24.
    ''' </summary>
    Private Sub btnSSNew_Click_3(sender As Object, e As EventArgs) Handles btnSSNew.Click
        DataIn("SS,1114;8;6;0;;N;;;C;;92;50;CS;0;0;S;XD;;;100;S;Y;F;E")
    End Sub

    Private Sub btnOldSS_Click(sender As Object, e As EventArgs) Handles btnOldSS.Click
        DataIn("SS,1114;8;6;0;;N;;;C;;52;28;CS;0;0;S;;;;100;S;Y;;")
    End Sub

End Class

Public Enum TradeType As Integer
    BID = 0
    OFF = 1
End Enum

''' <summary>
''' The alias names share values 0 and 1, so a value converted back with ToString may give either
''' name, while comparisons treat SET and BBOSet as equal.
''' </summary>
Public Enum enumBidOfferType As Integer
    BBOSet = 0
    BBOTfex = 1
    ' Other names used by 069 frmBidOfferSet10.vb
    [SET] = BBOSet
    [FUT] = BBOTfex
End Enum

Public Enum enumPOVolAccVol As Integer
    AccVol = 0
    POVol = 1
End Enum

Public Enum enumPremiumOrderBookState As Integer
    Premium = 0
    OrderBookState = 1
End Enum
