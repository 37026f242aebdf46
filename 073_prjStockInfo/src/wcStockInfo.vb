' Shows one symbol's quote and per-share fundamentals as a two-column grid of label and value,
' under a combo box for picking the symbol. The host sets the connection, colour and symbol
' properties and then calls LoadControl. A symbol change goes through ChangeSymbol and
' GetWebService, which sends Cmd 0160 asynchronously. WebServices_ReturnValueCompleted fills the
' Double fields from the reply, and DataIn overwrites them from broadcast messages. Both then call
' ShowCard, which derives the change, ratios and yield from those fields and rewrites every value
' cell. ColorCard repaints the fixed row colours, and ShowCard then colours the three change rows.
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.WebService.wsRef

''' <summary>
''' The "Price &amp; Fundamental" card of one SET or mai symbol or index: its quote of the day and its
''' per-share fundamentals (Cmd 0160), kept live from the broadcast (LE, AP, SS).
''' Row 1 is the header; the value of each item is in column 2.
''' </summary>
Public Class wcStockInfo
    Inherits UserControl

    Public Event Activated()
    Public Event Disableloading()
    Public Event EnableLoading()
    ''' <summary>
    ''' Row and Col are the grid's row and column indexes plus one, so the first row and first
    ''' column are 1.
    ''' </summary>
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Byte, ByVal Col As Byte)
    Public Event Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
    Public Event ItemChange(ByVal Symbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)

    ''' <summary>Name to id of the sectors and industries, filled by the host.</summary>
    Public dictSector As New Dictionary(Of String, String)
    Public dictIndustry As New Dictionary(Of String, String)
    Public dictIndustryMAI As New Dictionary(Of String, String)
    ''' <summary>IPO price of new listings: the change of a symbol with no previous close is counted from it.</summary>
    Public dictIPO As New Dictionary(Of String, Single)
    ''' <summary>DR symbols that trade in more than one session: a RESET (SS) starts a new session on the last price.</summary>
    Public oListOfSymbolDRx As New List(Of String)
    Public strSETTHSIUseName As String = ""
    Public strSET50FFUseName As String = ""
    Public strSET100FFUseName As String = ""
    Public bIsSupportSETTHSIChangeName As Boolean
    Public bIsSupportSET50FF As Boolean
    Public bIsSupportSET100FF As Boolean
    ''' <summary>True: P/E and P/BV follow the last price; False: the server's figures on the previous close.</summary>
    Public bDisplayCalculatePE_PBV_Realtime As Boolean = True

    Public UpColor As Color = Color.Lime
    Public DownColor As Color = Color.Red
    Public NoChgColor As Color = Color.Yellow
    Public NormalColor As Color = Color.White
    Public AvgColor, VolumeColor, ValueColor, CeilingColor, FloorColor, PrevColor, FlashColor As Color
    Public FontHeaderColor, HeaderBgColor, SubHeaderBgColor, RemarkColor As Color
    Public Flash As Boolean
    Public AutoComplete As Boolean = True
    Public DisplayVolume As Boolean

    ''' <summary>
    ''' The order of these names fixes the grid rows. ShowCard's value array and the row numbers in
    ''' ColorCard and in ShowCard's colouring loop depend on it: row 0 is Symbol, rows 1 to 3 are
    ''' Last, Chg and %Chg, and row 4 is Prev.
    ''' </summary>
    Public Const ItemNames As String = "Symbol;Last;Chg;%Chg;Prev;Open;High;Low;Avg;Volume;Value(K฿);Ceiling;Floor;EPS;BVPS;P/E;P/BV;Dividend;Yield %;IPO;Industry;Sector"

    Private WithEvents ComboBox_AutoComplete As New ComboBox With {.Dock = DockStyle.Top}
    ''' <summary>
    ''' Column 0 holds the item label and column 1 its value; every write in this class targets
    ''' column 1.
    ''' </summary>
    Private WithEvents gridInfo As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .RowHeadersVisible = False,
        .ColumnHeadersVisible = False, .AllowUserToAddRows = False, .ColumnCount = 2, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
    Private ReadOnly oPicture As New PictureBox With {.Dock = DockStyle.None, .Visible = False}
    Private WithEvents WebServices As New Service()
    Private ReadOnly oMsg As New Message
    Private m_KeyAuth As String = ""
    Private m_URL As String = ""
    Private m_SymbolList As String = ""
    Private m_FontName As String = "Tahoma"
    Private m_FontSize As Integer = 9
    Private bLoaded As Boolean
    ''' <summary>The card's figures, as the reply and the broadcast give them.</summary>
    Private dblPrev, dblLast, dblOpen, dblHigh, dblLow, dblVolume, dblValue, dblAvg, dblEPS, dblBVPS, dblDividend, dblPE, dblPBV, dblIPO As Double
    Private dblCeiling, dblFloor As Double
    ''' <summary>
    ''' Holds 100 until a 0160 reply supplies field 16. It is handed to each LE message before that
    ''' message's values are read.
    ''' </summary>
    Private intBoardLot As Integer = 100
    Private strIndustry, strSector As String

    Public Sub New()
        Controls.Add(gridInfo)
        Controls.Add(ComboBox_AutoComplete)
        Controls.Add(oPicture)
        ' One row per item, each with an empty value, so the rows exist before any reply and
        ' ShowCard can index them directly.
        For Each strName As String In ItemNames.Split(";"c)
            gridInfo.Rows.Add(strName, "")
        Next
    End Sub

#Region "Connection"
    Public Property KeyAuth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal value As String)
            m_KeyAuth = value
        End Set
    End Property

    Public Property Url() As String
        Get
            Return m_URL
        End Get
        Set(ByVal value As String)
            m_URL = value
            ' The proxy's URL changes together with the stored value, so the next request goes to
            ' the new address.
            WebServices.Url = value
        End Set
    End Property

    Public WriteOnly Property SetIProxy() As Net.WebProxy
        Set(ByVal value As Net.WebProxy)
            WebServices.Proxy = value
        End Set
    End Property

    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            WebServices.Timeout = value
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            WebServices.MyKeepAlive = value
        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            WebServices.SoapVersion = value
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion() As Version
        Set(ByVal value As Version)
            WebServices.MyHttpVersion = value
        End Set
    End Property
#End Region

#Region "Look"
    Public ReadOnly Property ComboBox() As ComboBox
        Get
            Return ComboBox_AutoComplete
        End Get
    End Property

    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return oPicture
        End Get
    End Property

    Public Property BgColor() As Color
        Get
            Return gridInfo.DefaultCellStyle.BackColor
        End Get
        Set(ByVal value As Color)
            ' Sets both the cell background and the empty area below the rows, so the card has one
            ' background colour.
            gridInfo.DefaultCellStyle.BackColor = value
            gridInfo.BackgroundColor = value
        End Set
    End Property

    Public Property GridColor() As Color
        Get
            Return gridInfo.GridColor
        End Get
        Set(ByVal value As Color)
            gridInfo.GridColor = value
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            m_FontName = value
            ' A new Font is built from both stored parts whenever either one changes; FontSize
            ' does the same.
            gridInfo.Font = New Font(m_FontName, m_FontSize)
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            m_FontSize = value
            gridInfo.Font = New Font(m_FontName, m_FontSize)
        End Set
    End Property
#End Region

    ''' <summary>The symbol of the card; once loaded, a new one is asked for at once.</summary>
    Public Property SymbolList() As String
        Get
            Return m_SymbolList
        End Get
        Set(ByVal value As String)
            ' Before LoadControl the value is only normalised and stored, with no check against
            ' the combo items. After it, the value must be in the combo list and triggers a
            ' request at once.
            If bLoaded Then
                ChangeSymbol(value)
            Else
                m_SymbolList = value.Trim.ToUpper
            End If
        End Set
    End Property

    Public Sub LoadControl()
        bLoaded = True
        ColorCard()
        ' With no symbol set, nothing is requested and the card keeps empty values until the user
        ' picks one.
        If m_SymbolList <> "" Then GetWebService()
    End Sub

    ''' <summary>
    ''' Only a symbol of the list the host gives (ComboBox items) is asked for; any other text is
    ''' left and the card keeps its symbol.
    ''' </summary>
    Private Sub ChangeSymbol(ByVal strSymbol As String)
        strSymbol = strSymbol.Trim.ToUpper
        ' Blank text or the symbol already shown does nothing, so pressing Enter again does not
        ' resend the request.
        If strSymbol = "" OrElse strSymbol = m_SymbolList Then Exit Sub
        If Not ComboBox_AutoComplete.Items.Contains(strSymbol) Then
            ' Unknown text is replaced by the current symbol in the box, so the box never shows a
            ' symbol the card is not displaying.
            ComboBox_AutoComplete.Text = m_SymbolList
            Exit Sub
        End If
        m_SymbolList = strSymbol
        RaiseEvent ItemChange(m_SymbolList)
        GetWebService()
    End Sub

    Private Sub GetWebService()
        Try
            ComboBox_AutoComplete.Text = m_SymbolList
            ' The type argument is always "SET" here, for a stock as well as an index.
            RaiseEvent StartGetWs(m_SymbolList, "SET")
            RaiseEvent EnableLoading()
            ' The symbol is passed as the user state as well as the query, so the completion
            ' handler can tell which request a reply belongs to.
            WebServices.ReturnValueAsync(m_KeyAuth, "0160", m_SymbolList, m_SymbolList)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("GetWebService", ex.Message)
        End Try
    End Sub

    ''' <summary>Fills the card from the Cmd 0160 reply of the symbol still shown.</summary>
    Private Sub WebServices_ReturnValueCompleted(ByVal sender As Object, ByVal e As ReturnValueCompletedEventArgs) Handles WebServices.ReturnValueCompleted
        ' Raised before any check, so the host's loading indicator is switched off even for a
        ' failed or outdated reply.
        RaiseEvent Disableloading()
        Try
            ' Outdated replies are dropped. For example, if the user switches from A to B before
            ' A's reply arrives, that reply's user state "A" differs from "B" and the card is left
            ' alone.
            If e.Error IsNot Nothing OrElse CStr(e.UserState) <> m_SymbolList Then Exit Sub
            Dim f As String() = e.Result.Split(";"c)
            ' A reply of fewer than 24 ";"-separated fields, or one containing "ERROR", clears
            ' every value and leaves only the symbol in row 0.
            If f.Length < 24 OrElse e.Result.Contains("ERROR") Then
                ClearCard()
                Exit Sub
            End If
            strIndustry = f(2) : strSector = f(3)
            dblPrev = Val(f(4)) : dblOpen = Val(f(5)) : dblHigh = Val(f(6)) : dblLow = Val(f(7)) : dblLast = Val(f(8))
            dblVolume = Val(f(11)) : dblValue = Val(f(12)) : dblAvg = Val(f(13))
            ' The board lot passes through Val and CInt, so a missing field gives 0.
            dblCeiling = Val(f(14)) : dblFloor = Val(f(15)) : intBoardLot = CInt(Val(f(16))) : dblIPO = Val(f(17))
            dblEPS = Val(f(18)) : dblBVPS = Val(f(19)) : dblDividend = Val(f(20)) : dblPE = Val(f(21)) : dblPBV = Val(f(22))
            ShowCard()
            RaiseEvent LoadComplete(m_SymbolList, "S")
        Catch ex As Exception
            RaiseEvent SendErrorMsg("WebServices_ReturnValueCompleted", ex.Message)
        End Try
    End Sub

    ''' <summary>Live messages of the card's symbol: LE (trade), AP (average price), SS (limits, DR session reset).</summary>
    Public Sub DataIn(ByVal strText As String)
        Try
            ' Messages are ignored until a symbol is set. Each one must name the card's own symbol
            ' in its Share or Secnum field to take effect.
            If m_SymbolList = "" Then Exit Sub
            oMsg.DataInMsg(strText)
            Select Case oMsg.MsgType
                Case "LE"
                    If oMsg.GetValue(Message.SET_LE.Share) <> m_SymbolList Then Exit Sub
                    ' Hands the message the board lot from the 0160 reply before any value is read
                    ' from it.
                    oMsg.Boardlot = intBoardLot
                    ' The trade price is always taken. The other figures change only when the
                    ' message carries a positive value, so a zero field does not wipe a figure
                    ' loaded earlier.
                    dblLast = Val(oMsg.GetValue(Message.SET_LE.ExcPrice))
                    If Val(oMsg.GetValue(Message.SET_LE.Highest)) > 0 Then dblHigh = Val(oMsg.GetValue(Message.SET_LE.Highest))
                    If Val(oMsg.GetValue(Message.SET_LE.Lowest)) > 0 Then dblLow = Val(oMsg.GetValue(Message.SET_LE.Lowest))
                    If Val(oMsg.GetValue(Message.SET_LE.Open)) > 0 Then dblOpen = Val(oMsg.GetValue(Message.SET_LE.Open))
                    If Val(oMsg.GetValue(Message.SET_LE.Prev)) > 0 Then dblPrev = Val(oMsg.GetValue(Message.SET_LE.Prev))
                    If Val(oMsg.GetValue(Message.SET_LE.AccVolume)) > 0 Then dblVolume = Val(oMsg.GetValue(Message.SET_LE.AccVolume))
                    If Val(oMsg.GetValue(Message.SET_LE.AccValue)) > 0 Then dblValue = Val(oMsg.GetValue(Message.SET_LE.AccValue))
                    If Val(oMsg.GetValue(Message.SET_LE.AvgPrice)) > 0 Then dblAvg = Val(oMsg.GetValue(Message.SET_LE.AvgPrice))
                Case "AP"
                    If oMsg.GetValue(Message.SET_AP.Secnum) <> m_SymbolList Then Exit Sub
                    dblAvg = Val(oMsg.GetValue(Message.SET_AP.AVGPrice))
                Case "SS"
                    If oMsg.GetValue(Message.SET_SS.Secnum) <> m_SymbolList Then Exit Sub
                    dblCeiling = Val(oMsg.GetValue(Message.SET_SS.Ceiling))
                    dblFloor = Val(oMsg.GetValue(Message.SET_SS.Floor))
                    ' This applies only to symbols in oListOfSymbolDRx, and only when the message
                    ' has more fields than OrderBookState + 1 and field 27 reads RESET. In that
                    ' case the last price becomes the new previous close, and open, high and low
                    ' return to 0 until trading resumes.
                    If oListOfSymbolDRx.Contains(m_SymbolList) AndAlso oMsg.GetFieldCount > Message.SET_SS.OrderBookState + 1 AndAlso oMsg.GetValue(27).Trim.ToUpper = "RESET" Then
                        dblPrev = dblLast : dblOpen = 0 : dblHigh = 0 : dblLow = 0
                    End If
                Case Else
                    ' Any other message type leaves the card unchanged and skips the redraw.
                    Exit Sub
            End Select
            ShowCard()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("DataIn", ex.Message)
        End Try
    End Sub

    Private Sub ClearCard()
        ColorCard()
        For i As Integer = 0 To gridInfo.Rows.Count - 1
            gridInfo.Rows(i).Cells(1).Value = ""
        Next
        ' Row 0 keeps the symbol so the header still names the card after a failed reply.
        gridInfo.Rows(0).Cells(1).Value = m_SymbolList
    End Sub

    Private Sub ShowCard()
        ' Before the first trade the change is 0; a new listing with no previous close counts from its IPO price.
        Dim dblBase As Double = dblPrev
        Dim sngIPO As Single
        ' Example: a new listing has Prev 0, an IPO price of 5.00 in dictIPO, and Last 5.50. The
        ' change is 0.50 and %Chg is 0.50 × 100 / 5.00 = 10.00.
        If dblBase = 0 AndAlso dictIPO IsNot Nothing AndAlso dictIPO.TryGetValue(m_SymbolList, sngIPO) Then dblBase = sngIPO
        Dim dblChg As Double = If(dblLast = 0, 0, dblLast - dblBase)
        ' Before the first trade the ratios and yield use the previous close. For example, Last 0
        ' and Prev 12 give a price of 12.
        Dim dblPrice As Double = If(dblLast = 0, dblPrev, dblLast)
        Dim dblShownPE As Double = dblPE, dblShownPBV As Double = dblPBV
        If bDisplayCalculatePE_PBV_Realtime Then
            ' P/E is 0 when EPS is zero or negative, while P/BV is 0 only when BVPS is exactly 0.
            ' Example: a price of 12 and EPS of 1.5 give a P/E of 8.00.
            dblShownPE = If(dblEPS <= 0, 0, dblPrice / dblEPS)
            dblShownPBV = If(dblBVPS = 0, 0, dblPrice / dblBVPS)
        End If
        ' The 22 entries follow ItemNames row by row. Volume and Value are grouped with no
        ' decimals, and the other numbers use F. Yield example: a dividend of 0.60 at a price of
        ' 12 gives 5.00.
        Dim arrValues As String() = {m_SymbolList, F(dblLast), F(dblChg), F(If(dblBase = 0, 0, dblChg * 100 / dblBase)), F(dblPrev),
            F(dblOpen), F(dblHigh), F(dblLow), F(dblAvg), dblVolume.ToString("#,##0"), dblValue.ToString("#,##0"), F(dblCeiling), F(dblFloor),
            F(dblEPS), F(dblBVPS), F(dblShownPE), F(dblShownPBV), F(dblDividend), F(If(dblPrice = 0, 0, dblDividend * 100 / dblPrice)),
            F(dblIPO), strIndustry, strSector}
        For i As Integer = 0 To arrValues.Length - 1
            gridInfo.Rows(i).Cells(1).Value = arrValues(i)
        Next
        ' Called on every redraw, so host colour changes reach the grid at the next message
        ' without a separate refresh.
        ColorCard()
        ' Last, Chg and %Chg all take the colour of the change, including before the first trade
        ' when the change is 0 and NoChgColor applies.
        Dim oColor As Color = If(dblChg > 0, UpColor, If(dblChg < 0, DownColor, NoChgColor))
        For i As Integer = 1 To 3
            gridInfo.Rows(i).Cells(1).Style.ForeColor = oColor
        Next
    End Sub

    ''' <summary>
    ''' The host's colours: the header row (Symbol) on HeaderBgColor, the labels and plain values in
    ''' NormalColor, Prev, Avg, Volume, Value, Ceiling and Floor in their own.
    ''' </summary>
    Private Sub ColorCard()
        gridInfo.DefaultCellStyle.ForeColor = NormalColor
        ' Both cells of row 0, the label and the symbol, take the header colours.
        For i As Integer = 0 To 1
            gridInfo.Rows(0).Cells(i).Style.BackColor = HeaderBgColor
            gridInfo.Rows(0).Cells(i).Style.ForeColor = FontHeaderColor
        Next
        Dim arrColors As Color() = {PrevColor, AvgColor, VolumeColor, ValueColor, CeilingColor, FloorColor}
        ' These row numbers pair in order with arrColors: Prev=4, Avg=8, Volume=9, Value=10,
        ' Ceiling=11, Floor=12.
        Dim arrRows As Integer() = {4, 8, 9, 10, 11, 12}
        For i As Integer = 0 To arrRows.Length - 1
            gridInfo.Rows(arrRows(i)).Cells(1).Style.ForeColor = arrColors(i)
        Next
    End Sub

    ''' <summary>
    ''' Two decimals with no grouping, for example 1234.5 becomes "1234.50".
    ''' </summary>
    Private Shared Function F(ByVal dbl As Double) As String
        Return dbl.ToString("0.00")
    End Function

    Private Sub ComboBox_AutoComplete_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ComboBox_AutoComplete.KeyDown
        ' Typed text is committed only on Enter; until then the card keeps its symbol.
        If e.KeyCode = Keys.Enter Then ChangeSymbol(ComboBox_AutoComplete.Text)
    End Sub

    Private Sub ComboBox_AutoComplete_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox_AutoComplete.SelectionChangeCommitted
        ChangeSymbol(CStr(ComboBox_AutoComplete.SelectedItem))
    End Sub

    ''' <summary>Space (the host's hot key): the symbol box takes the typing.</summary>
    Public Sub OnSpaceBar()
        ComboBox_AutoComplete.Focus()
    End Sub

    ''' <summary>Esc (the host sends it also when the window is deactivated): text typed in the symbol box is dropped for the symbol shown.</summary>
    Public Sub OnEsc()
        ComboBox_AutoComplete.Text = m_SymbolList
    End Sub

    Private Sub gridInfo_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles gridInfo.CellDoubleClick
        ' A header click (row index -1) raises nothing.
        If e.RowIndex >= 0 Then RaiseEvent DoubleClickColumn(m_SymbolList, CByte(e.RowIndex + 1), CByte(e.ColumnIndex + 1))
    End Sub

    ''' <summary>A right click names the card's symbol for the host's Open-With menu.</summary>
    Private Sub gridInfo_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles gridInfo.MouseDown
        If e.Button = MouseButtons.Right AndAlso m_SymbolList <> "" Then RaiseEvent OpenWith(m_SymbolList)
    End Sub

    ''' <summary>
    ''' Entering either the grid or the combo box tells the host that this card is the active one.
    ''' </summary>
    Private Sub gridInfo_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles gridInfo.Enter, ComboBox_AutoComplete.Enter
        RaiseEvent Activated()
    End Sub

End Class
