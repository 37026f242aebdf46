Imports System.Globalization
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

' Stands in for: the vendor's real-time broadcast server. Every client connected to
' 127.0.0.1:REALTIMEPORT gets the same lines "TYPE,f1;f2;..." ending in a line feed, as 016
' Message parses them. The day's trades (data/trades.txt) are replayed in time order, one market
' minute a second, and then again as a new day; each trade gives an LE line for its symbol.
Public Class RealtimeFeed

    Private ReadOnly oListener As TcpListener
    Private ReadOnly lstClients As New List(Of TcpClient)
    Private bRunning As Boolean

    Public Sub New(ByVal intPort As Integer)
        oListener = New TcpListener(IPAddress.Loopback, intPort)
    End Sub

    Public Sub Start()
        oListener.Start()
        bRunning = True
        Dim oAccept As New Thread(AddressOf AcceptLoop) With {.IsBackground = True}
        oAccept.Start()
        Dim oReplay As New Thread(AddressOf ReplayLoop) With {.IsBackground = True}
        oReplay.Start()
    End Sub

    Public Sub [Stop]()
        bRunning = False
        oListener.Stop()
        SyncLock lstClients
            For Each oClient As TcpClient In lstClients
                oClient.Close()
            Next
            lstClients.Clear()
        End SyncLock
    End Sub

    Private Sub AcceptLoop()
        While bRunning
            Try
                Dim oClient As TcpClient = oListener.AcceptTcpClient()
                SyncLock lstClients
                    lstClients.Add(oClient)
                End SyncLock
            Catch ex As Exception
            End Try
        End While
    End Sub

    Private Sub Broadcast(ByVal strLine As String)
        Dim bytLine As Byte() = Text.Encoding.UTF8.GetBytes(strLine & vbLf)
        SyncLock lstClients
            For Each oClient As TcpClient In lstClients.ToArray()
                Try
                    oClient.GetStream().Write(bytLine, 0, bytLine.Length)
                Catch ex As Exception
                    oClient.Close()
                    lstClients.Remove(oClient)
                End Try
            Next
        End SyncLock
    End Sub

    Private Sub ReplayLoop()
        Dim dictSymbols As New Dictionary(Of String, String())
        For Each arr As String() In DataStore.Rows("symbols.txt")
            dictSymbols(arr(0)) = arr
        Next
        Dim lstTrades As List(Of String()) = DataStore.Rows("trades.txt").OrderBy(Function(t) DataStore.Minutes(t(0))).ToList()

        While bRunning
            Dim dictDay As New Dictionary(Of String, SymbolDay)
            Dim dblLast As Double = -1
            For Each arrTrade As String() In lstTrades
                If Not bRunning Then Exit While
                Dim dblMinutes As Double = DataStore.Minutes(arrTrade(0))
                If dblLast >= 0 Then Thread.Sleep(CInt(Math.Max(100, Math.Min(1000, (dblMinutes - dblLast) * 1000))))
                dblLast = dblMinutes
                If Not dictDay.ContainsKey(arrTrade(1)) Then dictDay(arrTrade(1)) = New SymbolDay()
                Broadcast(LeLine(dictSymbols(arrTrade(1)), dictDay(arrTrade(1)), arrTrade))
            Next
            Thread.Sleep(1000)
        End While
    End Sub

    Private Shared ReadOnly dictAverages As Dictionary(Of String, Market.Quote) = Market.Quotes().ToDictionary(Function(q) q.Symbol)

    Private Class SymbolDay
        Public Open, High, Low, Volume, Value, BuyVolume, SellVolume, BuyValue, SellValue As Double
    End Class

    ''' <summary>
    ''' The 38 fields of 016 SET_LE (CompVol, AvgVol5 and AvgVal5 from the five-day averages), then
    ''' the fields that the clients count back from the end: IPO price (count-7), industry (-6),
    ''' board lot (-5), instrument type A/S (-4), ceiling (-3), floor (-2), sector (-1). Volumes are
    ''' in board lots, as Message.GetValue scales them.
    ''' </summary>
    Private Shared Function LeLine(ByVal arrSymbol As String(), ByVal d As SymbolDay, ByVal arrTrade As String()) As String
        Dim dblPrice As Double = Num(arrTrade(2)), dblVolume As Double = Num(arrTrade(3))
        Dim dblLot As Double = Num(arrSymbol(4)), dblPrev As Double = Num(arrSymbol(5))
        If d.Volume = 0 Then d.Open = dblPrice : d.High = dblPrice : d.Low = dblPrice
        d.High = Math.Max(d.High, dblPrice)
        d.Low = Math.Min(d.Low, dblPrice)
        d.Volume += dblVolume
        d.Value += dblVolume * dblPrice
        If arrTrade(4) = "B" Then
            d.BuyVolume += dblVolume : d.BuyValue += dblVolume * dblPrice
        Else
            d.SellVolume += dblVolume : d.SellValue += dblVolume * dblPrice
        End If

        Dim f(44) As String
        For i As Integer = 0 To 44
            f(i) = ""
        Next
        f(0) = arrSymbol(0)
        f(1) = Fmt(dblPrice)
        f(2) = Fmt(d.Volume / dblLot, "0")
        f(3) = Fmt(d.High)
        f(4) = Fmt(d.Low)
        f(5) = Fmt(dblVolume / dblLot, "0")
        f(6) = arrTrade(0)
        f(7) = Fmt(d.Value)
        f(8) = Fmt(d.Open)
        f(9) = Fmt(dblPrev)
        f(10) = Fmt(dblPrice - dblPrev)
        f(11) = Fmt((dblPrice - dblPrev) * 100 / dblPrev)
        f(13) = arrSymbol(1)
        ' The day's volume against the five-day average (%), that average in board lots, and the
        ' five-day average value in K฿ (Market, daily.txt).
        Dim oAverages As Market.Quote = dictAverages(arrSymbol(0))
        f(14) = Fmt(d.Volume * 100 / oAverages.AvgVol5)
        f(15) = Fmt(oAverages.AvgVol5 / dblLot, "0")
        f(17) = Fmt(oAverages.AvgVal5 / 1000)
        f(18) = arrTrade(4)
        f(19) = Fmt(d.BuyVolume / dblLot, "0")
        f(20) = Fmt(d.SellVolume / dblLot, "0")
        f(21) = Fmt(d.BuyValue)
        f(22) = Fmt(d.SellValue)
        f(23) = Fmt(d.Value / d.Volume, "0.0000")
        f(33) = arrSymbol(2)
        f(38) = arrSymbol(6)
        f(39) = arrSymbol(7)
        f(40) = arrSymbol(4)
        f(41) = arrSymbol(3)
        f(42) = Fmt(ToTick(dblPrev * 1.3, False))
        f(43) = Fmt(ToTick(dblPrev * 0.7, True))
        f(44) = arrSymbol(8)
        Return "LE," & String.Join(";", f)
    End Function

    ''' <summary>A price moved onto the SET tick size of its band, down or up.</summary>
    Friend Shared Function ToTick(ByVal dblPrice As Double, ByVal bUp As Boolean) As Double
        Dim dblTick As Double
        Select Case dblPrice
            Case Is < 2 : dblTick = 0.01
            Case Is < 5 : dblTick = 0.02
            Case Is < 10 : dblTick = 0.05
            Case Is < 25 : dblTick = 0.1
            Case Is < 100 : dblTick = 0.25
            Case Is < 200 : dblTick = 0.5
            Case Is < 400 : dblTick = 1
            Case Else : dblTick = 2
        End Select
        Dim dblSteps As Double = Math.Round(dblPrice / dblTick, 6)
        Return If(bUp, Math.Ceiling(dblSteps), Math.Floor(dblSteps)) * dblTick
    End Function

    Friend Shared Function Num(ByVal str As String) As Double
        Return Double.Parse(str, CultureInfo.InvariantCulture)
    End Function

    Friend Shared Function Fmt(ByVal dbl As Double, Optional ByVal strFormat As String = "0.00") As String
        Return dbl.ToString(strFormat, CultureInfo.InvariantCulture)
    End Function

End Class
