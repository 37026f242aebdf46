' Shared state: the host control for error reports, the en-GB display culture, config paths, and
' orders keyed by symbol, then by a Double key.
Imports System.Globalization
Imports System.Windows.Forms

Module mdlMain
Public frmMainAppRef As ucTradeLineOrder = Nothing
Public oGlobalCulture As New CultureInfo("en-GB")

Public strLocalConfigTradeLineOrdersLogs As String = ""
Public strLocalConfigTradeLineOrders As String = ""

Public _dictTradeLineOrders As New Dictionary(Of String, Dictionary(Of Double, TradeLineOrderItem))

End Module
