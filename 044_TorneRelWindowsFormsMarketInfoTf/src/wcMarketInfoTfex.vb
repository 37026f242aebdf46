' Shows a two-level TFEX board in a grid drawn on PictureBox1, with each market row followed by
' its class rows. LoadControl must run first: it builds the columns, sets bLoaded, and sends the
' only 0162 request; until then RefreshLook and the resize handler do nothing. The reply rebuilds
' oMarkets and oClasses, sums each market, and PaintGrid renumbers every row. DataIn then finds a
' symbol in those dictionaries and repaints only its stored Row. bIsGetWs allows one request at a
' time and is reset in the reply's Finally block.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.BroadcastMsg

''' <summary>
''' TFEX market information board: each market with its instrument classes below it, showing
''' volume, open interest, deals, trading status and time. A market row sums its classes
''' (Symbol.CalculateValues). It loads with Cmd 0162 and follows the real-time 38 (class totals)
''' and 3I (market status) messages that the host passes to DataIn.
''' </summary>
Public Class wcMarketInfoTfex
    Inherits UserControl

    ''' <summary>
    ''' StartGetWs and LoadComplete are raised only around the 0162 request, and always with "" and
    ''' "TFEX".
    ''' </summary>
    Public Event Activated()
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
    Public Event Disableloading()
    Public Event EnableLoading()

    ''' <summary>
    ''' The grid draws on this box, and it is the surface the mouse, double-click and resize
    ''' handlers listen on.
    ''' </summary>
    Private WithEvents PictureBox1 As New PictureBox With {.Dock = DockStyle.Fill}
    Private WithEvents oGridList As New StockGridList
    ''' <summary>
    ''' The proxy is configured through the Url property and the write-only Set properties below;
    ''' each setting applies to requests started after it.
    ''' </summary>
    Private WithEvents ws As New TorneRel.Libraries.WebService.wsRef.Service()
    ''' <summary>Markets in the order of the reply, each holding its instrument classes.</summary>
    Private oMarkets As New Dictionary(Of String, Symbol)
    ''' <summary>
    ''' Holds every class by its id across all markets, so a 38 message can find a class without
    ''' knowing its market. If one id appears under two markets, the later one in the reply is kept
    ''' here, and both stay listed in their own markets.
    ''' </summary>
    Private oClasses As New Dictionary(Of String, Symbol)
    ''' <summary>The symbol shown in each grid row, from row 2 (row 1 is the header).</summary>
    Private oRows As New List(Of Symbol)
    ''' <summary>
    ''' Index 0 is never used; columns 1 to 6 match the grid's column numbers.
    ''' </summary>
    Private arrColName() As String = {"", "Symbol", "Vol.", "OInt.", "Deal.", "Status", "Time"}
    ''' <summary>
    ''' Widths are percentages of the picture width, and columns 1 to 6 add up to 100.
    ''' </summary>
    Private arrColWidth() As Double = {0, 22, 18, 18, 14, 12, 16}
    ''' <summary>
    ''' Set only by LoadControl. Until it is set, style changes and resizes are only stored.
    ''' </summary>
    Private bLoaded As Boolean
    ''' <summary>
    ''' True while no request is in flight.
    ''' </summary>
    Private bIsGetWs As Boolean = True

    Private m_KeyAuth As String = ""
    Private m_Url As String = ""
    Private m_BgColor As Color = Color.Black
    Private m_GridColor As Color = Color.DimGray
    Private m_FontSize As Integer = 10
    Private m_FontName As String = "Arial"
    Private m_VolumeColor As Color = Color.Green
    Private m_HeaderBgColor As Color = Color.RoyalBlue
    Private m_FontHeaderColor As Color = Color.White
    Private m_NormalColor As Color = Color.Yellow
    Private m_DateTimeColor As Color = Color.Gainsboro
    Private m_SubHeaderBgColor As Color = Color.FromArgb(40, 40, 40)

    Public Sub New()
        MyBase.New()
        Me.Controls.Add(PictureBox1)
    End Sub

#Region "Properties"
    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return PictureBox1
        End Get
    End Property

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
            Return m_Url
        End Get
        Set(ByVal value As String)
            m_Url = value
            ws.Url = value
        End Set
    End Property

    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            ws.Proxy = value
        End Set
    End Property
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            ws.Timeout = value
        End Set
    End Property
    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            ws.MyKeepAlive = value
        End Set
    End Property
    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            ws.SoapVersion = value
        End Set
    End Property
    Public WriteOnly Property SetMyHttpVersion() As System.Version
        Set(ByVal value As System.Version)
            ws.MyHttpVersion = value
        End Set
    End Property

    ''' <summary>
    ''' Each style setter stores its value and calls RefreshLook. Before LoadControl, that call
    ''' returns at once, and the value takes effect in LoadControl's own RefreshLook.
    ''' </summary>
    Public Property BgColor() As Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal value As Color)
            m_BgColor = value
            RefreshLook()
        End Set
    End Property
    Public Property GridColor() As Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal value As Color)
            m_GridColor = value
            RefreshLook()
        End Set
    End Property
    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            m_FontSize = value
            RefreshLook()
        End Set
    End Property
    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            m_FontName = value
            RefreshLook()
        End Set
    End Property
    Public Property VolumeColor() As Color
        Get
            Return m_VolumeColor
        End Get
        Set(ByVal value As Color)
            m_VolumeColor = value
            RefreshLook()
        End Set
    End Property
    Public Property HeaderBgColor() As Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal value As Color)
            m_HeaderBgColor = value
            RefreshLook()
        End Set
    End Property
    Public Property FontHeaderColor() As Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal value As Color)
            m_FontHeaderColor = value
            RefreshLook()
        End Set
    End Property
    Public Property NormalColor() As Color
        Get
            Return m_NormalColor
        End Get
        Set(ByVal value As Color)
            m_NormalColor = value
            RefreshLook()
        End Set
    End Property
    Public Property DateTimeColor() As Color
        Get
            Return m_DateTimeColor
        End Get
        Set(ByVal value As Color)
            m_DateTimeColor = value
            RefreshLook()
        End Set
    End Property
    Public Property SubHeaderBgColor() As Color
        Get
            Return m_SubHeaderBgColor
        End Get
        Set(ByVal value As Color)
            m_SubHeaderBgColor = value
            RefreshLook()
        End Set
    End Property
#End Region

    ''' <summary>Builds the grid once and asks the server for the board (Cmd 0162).</summary>
    Public Sub LoadControl()
        Try
            ' A second call does nothing, so columns are never added twice and the board is
            ' requested only once by this method.
            If bLoaded Then Exit Sub
            For i As Integer = 1 To arrColName.Length - 1
                oGridList.AddColumn(arrColName(i), ColumnWidth(i))
                oGridList.InitialEditColumn(arrColName(i), ColumnWidth(i))
            Next
            oGridList.CanSortByColumn = False
            oGridList.CanSwapColumn = False
            oGridList.CanResizeColumn = False
            oGridList.CanSelectionRow = False
            oGridList.ColumnHeaderVisible = True
            oGridList.PictureBox = PictureBox1
            ' Row 1 is the header, so data rows start at row 2.
            oGridList.StepFirstRow = 2
            oGridList.AutoScrollBar = True
            bLoaded = True
            ' bLoaded is set first because RefreshLook returns at once without it. The request
            ' goes out only after the grid is ready for PaintGrid.
            RefreshLook()
            GetWebService()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub LoadControl", ex.Message)
        End Try
    End Sub

    Private Function ColumnWidth(ByVal intCol As Integer) As Integer
        ' Example: at width 500, column 1 is Round(22 * 500 / 100) = 110. Any width below 300 is
        ' treated as 300, so column 1 is never narrower than 66.
        Return CInt(Math.Round(arrColWidth(intCol) * Math.Max(PictureBox1.Width, 300) / 100))
    End Function

    Private Sub GetWebService()
        ' One request at a time; the flag comes back when the reply has been read.
        If Not bIsGetWs Then Exit Sub
        ' Cleared before the call and set again only in the reply handler's Finally block.
        bIsGetWs = False
        RaiseEvent EnableLoading()
        RaiseEvent StartGetWs("", "TFEX")
        ws.ReturnValueAsync(m_KeyAuth, "0162", "")
    End Sub

    ''' <summary>Reply rows "marketId;classId;status;deals;volume;openInterest;time", "|"-separated.</summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Try
            Dim strReply As String
            ' Reading Result throws when the call failed. The exception message then becomes the
            ' reply text and goes through the same test below.
            Try
                strReply = e.Result
            Catch ex As Exception
                strReply = ex.Message
            End Try
            ' Both dictionaries are cleared before the test, so an empty or error reply leaves the
            ' board showing "No Information".
            oMarkets.Clear()
            oClasses.Clear()
            ' The ToLower makes the "error" check case-insensitive. InStr returns 0 when the text
            ' is absent.
            If strReply <> "" AndAlso InStr(strReply.ToLower, "error") <= 0 Then
                For Each strRow As String In strReply.Split("|"c)
                    Dim arr As String() = strRow.Split(";"c)
                    Dim oMarket As Symbol = Nothing
                    ' A market is created from the first row that names it, and its status comes
                    ' from that row; later rows for the same market do not change it.
                    If Not oMarkets.TryGetValue(arr(0), oMarket) Then
                        ' A market has no Parent, which is how RefreshLook tells market rows from
                        ' class rows.
                        oMarket = New Symbol With {.Symbol = arr(0), .RefMarketStatus = arr(0), .Status = arr(2)}
                        oMarkets.Add(arr(0), oMarket)
                    End If
                    ' A non-numeric count makes CLng throw. The Catch reports it and PaintGrid is
                    ' skipped, so the grid keeps its earlier rows while the dictionaries hold only
                    ' the rows read so far.
                    Dim oClass As New Symbol With {.Symbol = arr(1), .InstrumentClassId = arr(1), .RefMarketStatus = arr(0), .Status = arr(2),
                        .Deals = CLng(arr(3)), .Vol = CLng(arr(4)), .OpenInt = CLng(arr(5)), .Parent = oMarket}
                    SetTime(oClass, arr(6))
                    oMarket.Symbols.Add(arr(1), oClass)
                    oClasses(arr(1)) = oClass
                Next
                ' Sums are taken only after every row is read, so each market includes all of its
                ' classes.
                For Each oMarket As Symbol In oMarkets.Values
                    SumClasses(oMarket)
                Next
            End If
            PaintGrid()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted", ex.Message)
        Finally
            ' This runs on success or failure, so a later request can start and the host's loading
            ' indicator is switched off.
            bIsGetWs = True
            RaiseEvent LoadComplete("", "TFEX")
            RaiseEvent Disableloading()
        End Try
    End Sub

    Private Sub SetTime(ByVal oSymbol As Symbol, ByVal strTime As String)
        ' A blank time keeps whatever timestamp the symbol already had.
        If strTime.Trim = "" Then Exit Sub
        ' A time of day alone is taken as today's.
        oSymbol.TimeStamp = If(strTime.Contains(" "), strTime, Now.ToString("yyyy-MM-dd") & " " & strTime)
        oSymbol.TimestampIsEmpty = False
    End Sub

    Private Sub SumClasses(ByVal oMarket As Symbol)
        oMarket.CalculateValues()
        ' A market shows no time only when none of its classes has one. A market with no classes
        ' also counts as having no time.
        oMarket.TimestampIsEmpty = oMarket.Symbols.Values.All(Function(o) o.TimestampIsEmpty)
    End Sub

    ''' <summary>
    ''' 38 (InstrumentClassID;Timestamp;TotalDeal;TotalVolume) updates a class and its market's
    ''' sums; 3I (MarketCode;MarketStatus;Timestamp) the status of a market and its classes. A
    ''' class or market that the board does not show is ignored.
    ''' </summary>
    Public Sub DataIn(ByVal text As String)
        Try
            Dim oMsg As New Message
            oMsg.DataInMsg(text)
            Select Case oMsg.MsgType
                Case "38"
                    Dim oClass As Symbol = Nothing
                    ' A class not in the board ends the method before any change, and the repaint
                    ' below is skipped.
                    If Not oClasses.TryGetValue(oMsg.GetValue(Message.TFEX_38.InstrumentClassID), oClass) Then Exit Sub
                    ' A 38 message carries no open interest, so OpenInt keeps the value from the
                    ' 0162 reply.
                    oClass.Deals = CLng(oMsg.GetValue(Message.TFEX_38.TotalDeal))
                    oClass.Vol = CLng(oMsg.GetValue(Message.TFEX_38.TotalVolume))
                    SetTime(oClass, oMsg.GetValue(Message.TFEX_38.Timestamp))
                    ' The parent is summed again before both rows are painted, so the market row
                    ' shows the new totals.
                    SumClasses(oClass.Parent)
                    PaintRow(oClass)
                    PaintRow(oClass.Parent)
                ' The status goes down to every class of the market and replaces the statuses read
                ' from 0162. The message's timestamp is not used.
                Case "3I"
                    Dim oMarket As Symbol = Nothing
                    If Not oMarkets.TryGetValue(oMsg.GetValue(Message.TFEX_3I.MarketCode), oMarket) Then Exit Sub
                    oMarket.Status = oMsg.GetValue(Message.TFEX_3I.MarketStatus)
                    PaintRow(oMarket)
                    For Each oClass As Symbol In oMarket.Symbols.Values
                        oClass.Status = oMarket.Status
                        PaintRow(oClass)
                    Next
                Case Else
                    ' Any other message type changes nothing and does not repaint.
                    Exit Sub
            End Select
            ' One Invalidate covers all of the row changes above.
            PictureBox1.Invalidate()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DataIn", ex.Message)
        End Try
    End Sub

    Private Sub PaintGrid()
        ' The grid and oRows are rebuilt together, so every Row number is assigned again.
        oGridList.RemoveAllItem()
        oRows.Clear()
        For Each oMarket As Symbol In oMarkets.Values
            AddRow(oMarket)
            For Each oClass As Symbol In oMarket.Symbols.Values
                AddRow(oClass)
            Next
        Next
        ' The placeholder row is not added to oRows, so SymbolAt returns "" for it and RefreshLook
        ' styles only the header.
        If oRows.Count = 0 Then
            oGridList.AddItem("")
            oGridList.MergeColumnMatrix(2, 1) = arrColName.Length - 2
            oGridList.TextMatrix(2, 1) = "No Information"
        End If
        RefreshLook()
    End Sub

    Private Sub AddRow(ByVal oSymbol As Symbol)
        oGridList.AddItem("")
        oRows.Add(oSymbol)
        ' Row 2 is the first data row. For example, the first symbol added gets Row 2 and the
        ' third gets Row 4, matching StepFirstRow and the r - 2 index in RefreshLook.
        oSymbol.Row = oRows.Count + 1
        PaintRow(oSymbol)
    End Sub

    Private Sub PaintRow(ByVal o As Symbol)
        ' The Row stored by AddRow is used, so it stays valid only until PaintGrid renumbers the
        ' rows.
        Dim r As Integer = o.Row
        oGridList.TextMatrix(r, colIdx.Symbol) = o.Symbol
        oGridList.TextMatrix(r, colIdx.Vol) = o.Vol.ToString("#,##0")
        oGridList.TextMatrix(r, colIdx.OpenInt) = o.OpenInt.ToString("#,##0")
        oGridList.TextMatrix(r, colIdx.Deals) = o.Deals.ToString("#,##0")
        oGridList.TextMatrix(r, colIdx.Status) = o.Status
        ' The stored text is parsed again with CDate on each paint. The cell is left blank when
        ' the symbol has no timestamp.
        oGridList.TextMatrix(r, colIdx.TimeStamp) = If(o.TimestampIsEmpty, "", CDate(o.TimeStamp).ToString("HH:mm:ss"))
    End Sub

    ''' <summary>Applies the fonts and colours to the grid once it is built.</summary>
    Private Sub RefreshLook()
        If Not bLoaded Then Exit Sub
        Try
            Me.BackColor = m_BgColor
            oGridList.BackColor = m_BgColor
            oGridList.FontName = m_FontName
            oGridList.FontSize = m_FontSize
            oGridList.BorderColor = m_GridColor
            oGridList.ColumnBorderColor = m_GridColor
            ' Row 1 is the header and is bold, centred and in the header colours.
            For c As Integer = 1 To arrColName.Length - 1
                oGridList.FontBoldMatrix(1, c) = True
                oGridList.TextAlignMatrix(1, c) = StockGridList.TextAlign.CenterTextAlign
                oGridList.BackColorMatrix(1, c) = m_HeaderBgColor
                oGridList.ForeColorMatrix(1, c) = m_FontHeaderColor
            Next
            For r As Integer = 2 To oRows.Count + 1
                ' Grid row r shows oRows(r - 2). A row with no Parent is a market, drawn bold on
                ' the sub-header background.
                Dim bMarket As Boolean = oRows(r - 2).Parent Is Nothing
                For c As Integer = 1 To arrColName.Length - 1
                    oGridList.BackColorMatrix(r, c) = If(bMarket, m_SubHeaderBgColor, m_BgColor)
                    oGridList.FontBoldMatrix(r, c) = bMarket
                    ' Symbol text is left-aligned, Status is centred, and the number and time
                    ' columns are right-aligned.
                    oGridList.TextAlignMatrix(r, c) = If(c = colIdx.Symbol, StockGridList.TextAlign.LeftTextAlign,
                        If(c = colIdx.Status, StockGridList.TextAlign.CenterTextAlign, StockGridList.TextAlign.RightTextAlign))
                    ' Time takes the date-time colour, Symbol and Status take the normal colour,
                    ' and the three count columns take the volume colour.
                    oGridList.ForeColorMatrix(r, c) = If(c = colIdx.TimeStamp, m_DateTimeColor,
                        If(c = colIdx.Symbol OrElse c = colIdx.Status, m_NormalColor, m_VolumeColor))
                Next
            Next
            PictureBox1.Invalidate()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub RefreshLook", ex.Message)
        End Try
    End Sub

    ''' <summary>The symbol of a grid row, "" for the header or an empty row.</summary>
    Private Function SymbolAt(ByVal intRow As Integer) As String
        ' Gives "" for row 1, for the placeholder row, and for any row beyond the list.
        If intRow < 2 OrElse intRow - 2 >= oRows.Count Then Return ""
        Return oRows(intRow - 2).Symbol
    End Function

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseDown
        RaiseEvent Activated()
        Try
            ' Nothing happens unless OnMouseDown returns True. RowSel and ColSel are read only
            ' after that call.
            If oGridList.OnMouseDown(e.X, e.Y) Then
                Dim strSymbol As String = SymbolAt(oGridList.RowSel)
                ' OpenWith is raised even when the symbol is "", for example on a header click.
                RaiseEvent OpenWith(strSymbol)
                ' A drag starts only from the Symbol column of a data row, and it carries that
                ' cell's text colour.
                If strSymbol <> "" AndAlso oGridList.ColSel = colIdx.Symbol Then
                    RaiseEvent Drag(strSymbol, oGridList.ForeColorMatrix(oGridList.RowSel, oGridList.ColSel))
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDown", ex.Message)
        End Try
    End Sub

    Private Sub PictureBox1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.DoubleClick
        Dim strSymbol As String = SymbolAt(oGridList.RowSel)
        ' Double-clicks on the header or an empty row are not reported.
        If strSymbol <> "" Then RaiseEvent DoubleClickColumn(strSymbol, oGridList.RowSel, oGridList.ColSel)
    End Sub

    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.Resize
        If Not bLoaded Then Exit Sub
        For i As Integer = 1 To arrColName.Length - 1
            ' Widths are recomputed from the new width, with the same floor of 300 used in
            ' ColumnWidth.
            oGridList.ColumnWidth(i) = ColumnWidth(i)
        Next
        PictureBox1.Invalidate()
    End Sub

    Private Sub oGridList_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridList.MouseLeave
        RaiseEvent MouseLeaveColumn(False)
    End Sub

    Private Sub oGridList_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver
        ' Only the header captions are reported.
        RaiseEvent MouseOverColumn(If(Row = 1, oGridList.TextMatrix(CInt(Row), CInt(Col)), ""))
    End Sub

    Private Sub wcMarketInfoTfex_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseWheel
        ' Wheel events on the control are passed to the grid.
        oGridList.OnMouseWheel(sender, e)
    End Sub

End Class
