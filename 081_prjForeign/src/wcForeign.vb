' Shows three boards (foreign indices, exchange rates, commodities), each with its own picture
' box, grid, row list and loaded flag, all indexed by the ForeignType value. LoadControl builds
' the three grids once and asks for the shown board; setting TypeForeign later asks for any other
' permitted board not yet loaded. Each web-service reply carries its board as user state, so the
' completion handler rebuilds that board's rows and grid and paints them. DataIn then changes rows
' in place by symbol and repaints only the changed row. FlagGetWsComplete is shared by all boards,
' so only one board request is out at a time, and nothing paints or is requested until LoadControl
' has run.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.BroadcastMsg

''' <summary>
''' Foreign indices, exchange rates and commodities, one board each (TypeForeign picks the one
''' shown): name, last, change, %change, time, the symbol a chart opens, open, high, low and
''' previous close. A board loads with Cmd 0166 (param: the ForeignType name) once the user holds
''' its permission (bForIdxAuth, bForExChgAuth, bForCommAuth), and follows the real-time FRIDX,
''' FOREX and COMMOD messages, and IU for the SET index on the index board, that the host passes
''' to DataIn.
''' </summary>
Public Class wcForeign
    Inherits UserControl

    Public Event Activated()
    Public Event DoubleClickColumn(ByVal Text As String, ByVal Row As Integer, ByVal Col As Integer)
    Public Event Drag(ByVal Symbol As String, ByVal Color As Color)
    Public Event OpenWith(ByVal Symbol As String)
    ''' <summary>Declared for the host; the boards' data carry no reference links.</summary>
    Public Event OpenReference(ByVal Url As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)

    ''' <summary>The grid's columns (row 0 is their header, the board's rows follow); the host opens a chart from column 6.</summary>
    Private ReadOnly arrColumns() As String = {"Name", "Last", "Chg", "%Chg", "Time", "Symbol", "Open", "High", "Low", "Prev"}
    ''' <summary>
    ''' Grid columns are numbered from 1 here, so column 6 is "Symbol", arrColumns(5); it is
    ''' left-aligned and is the only column a drag starts from.
    ''' </summary>
    Private Const ColSymbol As Integer = 6

    ''' <summary>
    ''' One service instance serves all three boards; replies are told apart by the user state
    ''' passed with each request.
    ''' </summary>
    Private WithEvents ws As New TorneRel.Libraries.WebService.wsRef.Service()
    ''' <summary>
    ''' These four arrays are indexed by the ForeignType value 0 to 2; arrRows(i)(k) is painted on
    ''' grid row k + 1 of arrGrids(i).
    ''' </summary>
    Private ReadOnly arrGrids(2) As StockGridList
    Private ReadOnly arrPictures(2) As PictureBox
    Private ReadOnly arrRows(2) As List(Of clsForeignRow)
    Private ReadOnly arrLoaded(2) As Boolean
    ''' <summary>
    ''' Matches the constructor, which makes only picture 0 (the index board) visible.
    ''' </summary>
    Private m_TypeForeign As ForeignType = ForeignType.Index
    ''' <summary>
    ''' Set once by LoadControl; until then painting, board requests from TypeForeign, clicks,
    ''' double-clicks and resizes do nothing.
    ''' </summary>
    Private bLoaded As Boolean

    Private m_BgColor As Color = Color.Black
    Private m_GridColor As Color = Color.DimGray
    Private m_FontSize As Integer = 10
    Private m_FontName As String = "Arial"
    Private m_UpColor As Color = Color.Lime
    Private m_NoChgColor As Color = Color.Yellow
    Private m_DownColor As Color = Color.Red
    Private m_PrevColor As Color = Color.White
    Private m_DateTimeColor As Color = Color.White
    Private m_NormalColor As Color = Color.White
    Private m_HeaderBgColor As Color = Color.FromArgb(40, 40, 40)
    Private m_FontHeaderColor As Color = Color.White
    Private m_FlashColor As Color = Color.LightBlue

    ''' <summary>
    ''' Sent as the first argument of every Cmd 0166 request.
    ''' </summary>
    Public Property KeyAuth As String = ""
    ''' <summary>
    ''' When True, UpdateRow asks the grid to flash each row a real-time message changes.
    ''' </summary>
    Public Property Flash As Boolean
    ''' <summary>
    ''' These three flags are read only when a board is requested, so clearing one later leaves an
    ''' already loaded board in place.
    ''' </summary>
    Public Property bForIdxAuth As Boolean
    Public Property bForExChgAuth As Boolean
    Public Property bForCommAuth As Boolean
    ''' <summary>The prefix that makes a foreign index's symbol the one the chart knows (server Cmd 0027).</summary>
    Public Property SymbolPrefixForeignIndex As String = ""
    ''' <summary>True while no board request is waiting for its reply.</summary>
    Public Property FlagGetWsComplete As Boolean = True

    ''' <summary>
    ''' Every picture box shares the same handlers, so the handlers work on ShownGrid or find the
    ''' board from the sender.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        For i As Integer = 0 To 2
            arrPictures(i) = New PictureBox With {.Dock = DockStyle.Fill, .Visible = (i = 0)}
            arrGrids(i) = New StockGridList
            arrRows(i) = New List(Of clsForeignRow)
            ' All three pictures fill the control on top of each other; only the Visible flag
            ' decides which one is seen.
            Me.Controls.Add(arrPictures(i))
            AddHandler arrPictures(i).MouseDown, AddressOf Picture_MouseDown
            AddHandler arrPictures(i).DoubleClick, AddressOf Picture_DoubleClick
            AddHandler arrPictures(i).Resize, AddressOf Picture_Resize
            AddHandler arrGrids(i).MouseOver, AddressOf Grid_MouseOver
            AddHandler arrGrids(i).MouseLeave, AddressOf Grid_MouseLeave
        Next
    End Sub

#Region "Properties"
    ''' <summary>
    ''' Gives the host each board's grid whether or not that board is shown.
    ''' </summary>
    Public ReadOnly Property oGridIndex As StockGridList
        Get
            Return arrGrids(ForeignType.Index)
        End Get
    End Property
    Public ReadOnly Property oGridExChg As StockGridList
        Get
            Return arrGrids(ForeignType.Exchange)
        End Get
    End Property
    Public ReadOnly Property oGridComm As StockGridList
        Get
            Return arrGrids(ForeignType.Commod)
        End Get
    End Property

    ''' <summary>The picture box of the board shown.</summary>
    Public ReadOnly Property PictureBox As PictureBox
        Get
            ' The ForeignType value is used directly as the array index.
            Return arrPictures(m_TypeForeign)
        End Get
    End Property

    ''' <summary>Shows a board; once the control is loaded, a permitted board not yet loaded is asked for.</summary>
    Public Property TypeForeign As ForeignType
        Get
            Return m_TypeForeign
        End Get
        Set(ByVal value As ForeignType)
            ' A hidden board keeps its rows and still takes DataIn updates, so switching back
            ' shows current values without a new request.
            m_TypeForeign = value
            For i As Integer = 0 To 2
                arrPictures(i).Visible = (i = value)
            Next
            ' Before LoadControl only the visible picture changes; LoadControl later asks for
            ' whatever board m_TypeForeign then holds. RequestBoard does nothing for a board that
            ' is already loaded.
            If bLoaded Then RequestBoard(value)
        End Set
    End Property

    Public Property URL As String
        Get
            Return ws.Url
        End Get
        Set(ByVal value As String)
            ws.Url = value
        End Set
    End Property
    Public WriteOnly Property SetIProxy As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            ws.Proxy = value
        End Set
    End Property
    Public WriteOnly Property SetMyTimeOut As Integer
        Set(ByVal value As Integer)
            ws.Timeout = value
        End Set
    End Property
    Public WriteOnly Property SetMyKeepAlive As Boolean
        Set(ByVal value As Boolean)
            ws.MyKeepAlive = value
        End Set
    End Property
    Public WriteOnly Property SetMySoapVersion As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            ws.SoapVersion = value
        End Set
    End Property
    Public WriteOnly Property SetMyHttpVersion As System.Version
        Set(ByVal value As System.Version)
            ws.MyHttpVersion = value
        End Set
    End Property

    Public Property BgColor As Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal value As Color)
            m_BgColor = value
            ' Each style setter repaints all three boards, which does nothing before loading; a
            ' board loaded later gets the stored values from PaintBoard.
            PaintAll()
        End Set
    End Property
    Public Property GridColor As Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal value As Color)
            m_GridColor = value
            PaintAll()
        End Set
    End Property
    Public Property FontSize As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            m_FontSize = value
            PaintAll()
        End Set
    End Property
    Public Property FontName As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            m_FontName = value
            PaintAll()
        End Set
    End Property
    Public Property UpColor As Color
        Get
            Return m_UpColor
        End Get
        Set(ByVal value As Color)
            m_UpColor = value
            PaintAll()
        End Set
    End Property
    Public Property NoChgColor As Color
        Get
            Return m_NoChgColor
        End Get
        Set(ByVal value As Color)
            m_NoChgColor = value
            PaintAll()
        End Set
    End Property
    Public Property DownColor As Color
        Get
            Return m_DownColor
        End Get
        Set(ByVal value As Color)
            m_DownColor = value
            PaintAll()
        End Set
    End Property
    Public Property PrevColor As Color
        Get
            Return m_PrevColor
        End Get
        Set(ByVal value As Color)
            m_PrevColor = value
            PaintAll()
        End Set
    End Property
    Public Property DateTimeColor As Color
        Get
            Return m_DateTimeColor
        End Get
        Set(ByVal value As Color)
            m_DateTimeColor = value
            PaintAll()
        End Set
    End Property
    Public Property NormalColor As Color
        Get
            Return m_NormalColor
        End Get
        Set(ByVal value As Color)
            m_NormalColor = value
            PaintAll()
        End Set
    End Property
    Public Property HeaderBgColor As Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal value As Color)
            m_HeaderBgColor = value
            PaintAll()
        End Set
    End Property
    Public Property FontHeaderColor As Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal value As Color)
            m_FontHeaderColor = value
            PaintAll()
        End Set
    End Property
    Public Property FlashColor As Color
        Get
            Return m_FlashColor
        End Get
        Set(ByVal value As Color)
            m_FlashColor = value
            ' Flash colour goes straight to the grids rather than through PaintAll, so it takes
            ' effect before loading too; LoadControl copies it again.
            For Each oGrid As StockGridList In arrGrids
                oGrid.FlashColor = value
            Next
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Case Else covers Commod and any other value cast to ForeignType.
    ''' </summary>
    Private Function Permitted(ByVal oType As ForeignType) As Boolean
        Select Case oType
            Case ForeignType.Index : Return bForIdxAuth
            Case ForeignType.Exchange : Return bForExChgAuth
            Case Else : Return bForCommAuth
        End Select
    End Function

    ''' <summary>Sets the three grids up once and asks for the board shown.</summary>
    Public Sub LoadControl()
        ' Can be called more than once: the grid setup is guarded by bLoaded, and a repeated
        ' request is dropped by RequestBoard for boards already loaded.
        Try
            If Not bLoaded Then
                For i As Integer = 0 To 2
                    Dim oGrid As StockGridList = arrGrids(i)
                    For Each strColumn As String In arrColumns
                        ' Width comes from the picture at this moment: 800 pixels gives 800 \ 10 =
                        ' 80 per column, and anything under 500 gives 50.
                        oGrid.AddColumn(strColumn, ColumnWidthFor(arrPictures(i)))
                        oGrid.InitialEditColumn(strColumn, ColumnWidthFor(arrPictures(i)))
                    Next
                    oGrid.CanSortByColumn = False
                    oGrid.CanSwapColumn = False
                    oGrid.PictureBox = arrPictures(i)
                    oGrid.FlashColor = m_FlashColor
                Next
                bLoaded = True
            End If
            RequestBoard(m_TypeForeign)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub LoadControl", ex.Message)
        End Try
    End Sub

    ''' <summary>A board is asked for once, and only with its permission.</summary>
    Private Sub RequestBoard(ByVal oType As ForeignType)
        ' A call made while another board's reply is pending is dropped, not queued; the board is
        ' asked for again only by a later TypeForeign set or LoadControl call. A board whose reply
        ' failed stays unloaded, so it can be asked for again.
        If arrLoaded(oType) OrElse Not Permitted(oType) OrElse Not FlagGetWsComplete Then Exit Sub
        ' Cleared here and set back in the Finally block of ws_ReturnValueCompleted.
        FlagGetWsComplete = False
        RaiseEvent StartGetWs("", oType.ToString)
        ' The fourth argument is the user state that the completion handler reads back to know
        ' which board replied.
        ws.ReturnValueAsync(KeyAuth, "0166", oType.ToString, oType)
    End Sub

    ''' <summary>Reply rows "symbol;name;prev;open;high;low;last;chg;%chg;time", "|"-separated.</summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        ' Taken from the request rather than from TypeForeign, so a reply lands on its own board
        ' even if the user switched boards while waiting.
        Dim oType As ForeignType = CType(e.UserState, ForeignType)
        Try
            Dim strReply As String
            ' A failed call raises when e.Result is read; turning that into "error" text sends it
            ' down the same path as an error reply.
            Try
                strReply = e.Result
            Catch ex As Exception
                strReply = "error " & ex.Message
            End Try
            ' The rows and grid are cleared before the error test, so an error reply leaves this
            ' board empty and not marked loaded.
            Dim lstRows As List(Of clsForeignRow) = arrRows(oType)
            lstRows.Clear()
            arrGrids(oType).RemoveAllItem()
            ' Any reply with "error" anywhere in it, in any case, is treated as an error.
            If InStr(strReply.ToLower, "error") > 0 Then
                RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted", strReply)
            Else
                For Each strRow As String In strReply.Split("|"c)
                    Dim a As String() = strRow.Split(";"c)
                    ' Rows with fewer than 10 fields are skipped, such as the empty piece after a
                    ' trailing "|"; fields past the tenth are ignored.
                    If a.Length < 10 Then Continue For
                    ' Val reads the leading number of each field and gives 0 for text that has
                    ' none.
                    lstRows.Add(New clsForeignRow With {.Symbol = a(0), .Name = a(1), .Prev = Val(a(2)), .Open = Val(a(3)), .High = Val(a(4)),
                        .Low = Val(a(5)), .Last = Val(a(6)), .Chg = Val(a(7)), .PChg = Val(a(8)), .Time = a(9)})
                    ' One blank grid row is added for each kept row so that grid row k + 1 lines
                    ' up with lstRows(k); PaintBoard fills in the text.
                    arrGrids(oType).AddItem("")
                Next
                ' A reply without "error" marks the board loaded even if no row survived parsing.
                arrLoaded(oType) = True
            End If
            ' Runs after an error too, so the emptied grid still gets the current colours.
            PaintBoard(oType)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted", ex.Message)
        Finally
            ' Reset on every path; if it stayed False, RequestBoard would refuse every later
            ' board.
            FlagGetWsComplete = True
            ' Raised after errors too, pairing each StartGetWs.
            RaiseEvent LoadComplete("", oType.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' FRIDX, FOREX and COMMOD ("symbol;prev;open;high;low;last;chg;%chg;time") update their
    ''' board's row of that symbol; IU updates the SET row of the index board. Others are ignored.
    ''' </summary>
    Public Sub DataIn(ByVal text As String)
        Try
            ' Message parses the raw text; its MsgType picks the case below.
            Dim oMsg As New Message
            oMsg.DataInMsg(text)
            Select Case oMsg.MsgType
                Case "FRIDX", "FOREX", "COMMOD"
                    ' FRIDX maps to the index board, FOREX to exchange and COMMOD to commodities.
                    Dim oType As ForeignType = If(oMsg.MsgType = "FRIDX", ForeignType.Index, If(oMsg.MsgType = "FOREX", ForeignType.Exchange, ForeignType.Commod))
                    Dim o As clsForeignRow = FindRow(oType, oMsg.GetValue(Message.FOREIGN_FRIDX.Symbol))
                    ' A symbol not on its board, or a board not loaded yet, has no row, so the
                    ' message is dropped; the next load brings fresh values.
                    If o Is Nothing Then Exit Sub
                    o.Prev = Val(oMsg.GetValue(Message.FOREIGN_FRIDX.Prev))
                    o.Open = Val(oMsg.GetValue(Message.FOREIGN_FRIDX.OpenPrice))
                    o.High = Val(oMsg.GetValue(Message.FOREIGN_FRIDX.High))
                    o.Low = Val(oMsg.GetValue(Message.FOREIGN_FRIDX.Low))
                    ' The message's trade price becomes the row's Last.
                    o.Last = Val(oMsg.GetValue(Message.FOREIGN_FRIDX.Trade))
                    o.Chg = Val(oMsg.GetValue(Message.FOREIGN_FRIDX.Chg))
                    o.PChg = Val(oMsg.GetValue(Message.FOREIGN_FRIDX.PChg))
                    o.Time = oMsg.GetValue(Message.FOREIGN_FRIDX.Time)
                    UpdateRow(oType, o)
                Case "IU"
                    ' IU changes the index board only if its Cmd 0166 reply contained a row with
                    ' symbol "SET".
                    Dim o As clsForeignRow = FindRow(ForeignType.Index, "SET")
                    If o Is Nothing Then Exit Sub
                    o.Last = Val(oMsg.GetValue(Message.SET_IU.Index))
                    o.Chg = Val(oMsg.GetValue(Message.SET_IU.Change))
                    o.PChg = Val(oMsg.GetValue(Message.SET_IU.PercentChange))
                    ' IU carries no previous close, so it is worked back from last and change:
                    ' Last 1,450.25 with Chg +5.25 gives Prev 1,445.00. Open is not in IU and
                    ' keeps its loaded value.
                    o.Prev = o.Last - o.Chg
                    o.High = Val(oMsg.GetValue(Message.SET_IU.High))
                    o.Low = Val(oMsg.GetValue(Message.SET_IU.Low))
                    o.Time = oMsg.GetValue(Message.SET_IU.IdxTime)
                    UpdateRow(ForeignType.Index, o)
            End Select
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DataIn", ex.Message)
        End Try
    End Sub

    Private Function FindRow(ByVal oType As ForeignType, ByVal strSymbol As String) As clsForeignRow
        ' The incoming symbol is trimmed and compared without case to the stored symbol, which is
        ' kept as the reply gave it; with duplicates the first row wins.
        Return arrRows(oType).FirstOrDefault(Function(o) String.Equals(o.Symbol, strSymbol.Trim, StringComparison.OrdinalIgnoreCase))
    End Function

    Private Sub UpdateRow(ByVal oType As ForeignType, ByVal o As clsForeignRow)
        ' FindRow returned a member of this list, so IndexOf is at least 0; the + 1 skips the
        ' header row.
        Dim intRow As Integer = arrRows(oType).IndexOf(o) + 1
        PaintRow(oType, intRow, o)
        If Flash Then arrGrids(oType).FlashActive(intRow, 2)
        arrPictures(oType).Invalidate()
    End Sub

    Private Function ColumnWidthFor(ByVal oPicture As PictureBox) As Integer
        ' Integer division over the ten columns, with a floor of 500 pixels of total width.
        Return Math.Max(oPicture.Width, 500) \ arrColumns.Length
    End Function

    ''' <summary>
    ''' Repaints hidden boards as well, so a style change is already applied when a board is shown.
    ''' </summary>
    Private Sub PaintAll()
        If Not bLoaded Then Exit Sub
        For i As Integer = 0 To 2
            PaintBoard(CType(i, ForeignType))
        Next
    End Sub

    Private Sub PaintBoard(ByVal oType As ForeignType)
        Try
            Dim oGrid As StockGridList = arrGrids(oType)
            ' The control's own background follows too, covering any area the pictures leave
            ' uncovered.
            Me.BackColor = m_BgColor
            oGrid.BackColor = m_BgColor
            oGrid.FontName = m_FontName
            oGrid.FontSize = m_FontSize
            oGrid.BorderColor = m_GridColor
            oGrid.ColumnBorderColor = m_GridColor
            For Each oColumn As clsColumn In oGrid.Columns
                oColumn.BackColorMatrix = m_HeaderBgColor
                oColumn.ForeColorMatrix = m_FontHeaderColor
            Next
            ' List index i is painted on grid row i + 1, below the header.
            For i As Integer = 0 To arrRows(oType).Count - 1
                PaintRow(oType, i + 1, arrRows(oType)(i))
            Next
            arrPictures(oType).Invalidate()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PaintBoard", ex.Message)
        End Try
    End Sub

    Private Function ChgColor(ByVal dblChg As Double) As Color
        ' Only the sign counts: +0.01 is up, -0.01 is down, exactly 0 is unchanged.
        Return If(dblChg > 0, m_UpColor, If(dblChg < 0, m_DownColor, m_NoChgColor))
    End Function

    ''' <summary>The symbol a chart opens: a foreign index's with the server's prefix.</summary>
    Private Function ChartSymbol(ByVal oType As ForeignType, ByVal o As clsForeignRow) As String
        ' With prefix "X", an index row "DJI" shows "XDJI", while SET keeps its own symbol; with
        ' the empty default no row changes. The Symbol column shows this text, so drags and
        ' Open-With carry the prefixed symbol.
        Return If(oType = ForeignType.Index AndAlso o.Symbol <> "SET", SymbolPrefixForeignIndex & o.Symbol, o.Symbol)
    End Function

    Private Sub PaintRow(ByVal oType As ForeignType, ByVal r As Integer, ByVal o As clsForeignRow)
        Dim oGrid As StockGridList = arrGrids(oType)
        ' "#,##0.00##" gives two to four decimals, so 1234.5 shows as "1,234.50" and 1.23456 as
        ' "1.2346"; the change formats put a sign on non-zero values and show zero as "0.00".
        Dim arrText() As String = {o.Name, o.Last.ToString("#,##0.00##"), o.Chg.ToString("+#,##0.00##;-#,##0.00##;0.00"), o.PChg.ToString("+0.00;-0.00;0.00"),
            o.Time, ChartSymbol(oType, o), o.Open.ToString("#,##0.00##"), o.High.ToString("#,##0.00##"), o.Low.ToString("#,##0.00##"), o.Prev.ToString("#,##0.00##")}
        ' Last, change and %change follow the sign of Chg; Open, High and Low are coloured against
        ' Prev, so with Prev 100, High 105 is up and Low 98 is down.
        Dim arrColor() As Color = {m_NormalColor, ChgColor(o.Chg), ChgColor(o.Chg), ChgColor(o.Chg), m_DateTimeColor, m_NormalColor,
            ChgColor(o.Open - o.Prev), ChgColor(o.High - o.Prev), ChgColor(o.Low - o.Prev), m_PrevColor}
        ' Columns run 1 to 10 while both arrays start at 0, hence c - 1.
        For c As Integer = 1 To arrText.Length
            oGrid.TextMatrix(r, c) = arrText(c - 1)
            oGrid.ForeColorMatrix(r, c) = arrColor(c - 1)
            oGrid.BackColorMatrix(r, c) = m_BgColor
            oGrid.TextAlignMatrix(r, c) = If(c = 1 OrElse c = ColSymbol, StockGridList.TextAlign.LeftTextAlign, StockGridList.TextAlign.RightTextAlign)
        Next
    End Sub

    ''' <summary>
    ''' Only the shown board's picture is visible and receives mouse input, so the shared handlers
    ''' work on this grid.
    ''' </summary>
    Private ReadOnly Property ShownGrid As StockGridList
        Get
            Return arrGrids(m_TypeForeign)
        End Get
    End Property

    ''' <summary>Left press on a symbol drags it; right click gives the Open-With menu the row's symbol.</summary>
    Private Sub Picture_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Raised before any check, even before LoadControl has run.
        RaiseEvent Activated()
        Try
            ' When the control is not loaded or the grid's OnMouseDown returns False, a right
            ' click still opens Open-With with an empty symbol and nothing else happens.
            If Not bLoaded OrElse Not ShownGrid.OnMouseDown(e.X, e.Y) Then
                If e.Button = MouseButtons.Right Then RaiseEvent OpenWith("")
                Exit Sub
            End If
            Dim intRow As Integer = ShownGrid.RowSel
            ' The symbol is read from the painted Symbol cell, so it carries any foreign-index
            ' prefix; row 0, the header, gives an empty symbol.
            Dim strSymbol As String = If(intRow > 0, ShownGrid.TextMatrix(intRow, ColSymbol), "")
            If e.Button = MouseButtons.Right Then
                RaiseEvent OpenWith(strSymbol)
            ElseIf e.Button = MouseButtons.Left AndAlso strSymbol <> "" AndAlso ShownGrid.ColSel = ColSymbol Then
                RaiseEvent Drag(strSymbol, ShownGrid.ForeColorMatrix(intRow, ColSymbol))
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub Picture_MouseDown", ex.Message)
        End Try
    End Sub

    ''' <summary>Gives the host the clicked cell's text, row and column.</summary>
    Private Sub Picture_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        If Not bLoaded Then Exit Sub
        Dim intRow As Integer = ShownGrid.RowSel, intCol As Integer = ShownGrid.ColSel
        ' The header row and column 0 are left out.
        If intRow > 0 AndAlso intCol > 0 Then RaiseEvent DoubleClickColumn(ShownGrid.TextMatrix(intRow, intCol), intRow, intCol)
    End Sub

    Private Sub Grid_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single)
        ' Only header cells report, and they report the column's header text.
        If Row = 0 AndAlso Col > 0 Then RaiseEvent MouseOverColumn(ShownGrid.TextMatrix(CInt(Row), CInt(Col)))
    End Sub

    Private Sub Grid_MouseLeave(ByVal Row As Long, ByVal Col As Long)
        RaiseEvent MouseLeaveColumn(False)
    End Sub

    Private Sub Picture_Resize(ByVal sender As Object, ByVal e As EventArgs)
        If Not bLoaded Then Exit Sub
        ' The sender tells which board was resized; only that grid's widths are recomputed.
        Dim i As Integer = Array.IndexOf(arrPictures, sender)
        For c As Integer = 1 To arrColumns.Length
            arrGrids(i).ColumnWidth(c) = ColumnWidthFor(arrPictures(i))
        Next
        arrPictures(i).Invalidate()
    End Sub

    Private Sub wcForeign_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseWheel
        ' The wheel scrolls the shown board only.
        ShownGrid.OnMouseWheel(sender, e)
    End Sub

End Class

''' <summary>One row of a foreign board.</summary>
Public Class clsForeignRow
    ''' <summary>
    ''' Filled from the Cmd 0166 reply and changed in place by DataIn; Time stays the text the
    ''' server sent.
    ''' </summary>
    Public Symbol As String = ""
    Public Name As String = ""
    Public Prev, Open, High, Low, Last, Chg, PChg As Double
    Public Time As String = ""
End Class
