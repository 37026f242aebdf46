' Shows a board of market, industry and sector indices on a grid drawn into a picture box that
' fills the control. LoadControl builds the grid once and starts an asynchronous web service
' request. The completion handler parses the reply into clsIndexRow records, gives each one a grid
' row and column offset, and then calls PaintAll. DataIn applies live messages to matching records
' through FindIndex and SetFigures, which redraw only that row. The mouse handlers map the
' selected cell back to a record with IndexAt and raise events for the host. The appearance
' setters all call PaintAll, which does nothing until LoadControl has built the grid.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.BroadcastMsg

''' <summary>
''' Sector summary: the market and listed indices two to a row ("i" rows: name, index, change,
''' %change, volume and value from columns 1 and 7), then each industry ("n" row, on the title
''' colour) followed by its sectors ("s" rows), both: name, index, change, %change, volume, value
''' under the part's caption row. It loads with Cmd 0165 and
''' follows IU (SET with the SET50 and SET100 levels) and IS (market A: an index by its group number;
''' another market: by its code),
''' which the host passes to DataIn.
''' </summary>
Public Class wcSectoralIndices
    Inherits UserControl

    Public Event Active()
    Public Event EnableLoading()
    Public Event Disableloading()
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer, ByVal Type As String)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event StartGetWS(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event Drag(ByVal Symbol As String, ByVal Color As Color)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)

    ''' <summary>
    ''' The grid has two halves of six columns each. Index rows place two indices side by side,
    ''' while industry and sector rows use only the first half.
    ''' </summary>
    Private Const Cols As Integer = 12
    Private ReadOnly arrIndexCaption() As String = {"Index", "Last", "Chg", "%Chg", "Volume", "Value"}
    Private ReadOnly arrSectorCaption() As String = {"Industry / Sector", "Index", "Chg", "%Chg", "Volume", "Value"}
    Private WithEvents PictureBox1 As New PictureBox With {.Dock = DockStyle.Fill}
    Private WithEvents oGridList As New StockGridList
    Private WithEvents ws As New TorneRel.Libraries.WebService.wsRef.Service()
    ''' <summary>
    ''' Holds one record per parsed reply row, in reply order. Each record's Row and ColOffset fix
    ''' the grid cells it is written to.
    ''' </summary>
    Private oRows As New List(Of clsIndexRow)
    ''' <summary>
    ''' Lists the grid rows that hold captions. PaintAll uses the first entry for index captions and
    ''' any later entry for industry and sector captions.
    ''' </summary>
    Private lstCaptionRows As New List(Of Integer)
    ''' <summary>
    ''' This flag is set once the grid columns exist. PaintAll and Resize check it, so setters and
    ''' early resizes do nothing before LoadControl runs.
    ''' </summary>
    Private bLoaded As Boolean
    ''' <summary>
    ''' The flag starts True, so a mouse move without a prior press raises nothing. MouseDown clears
    ''' it, and the first left-button move sets it again, which gives one Drag per press.
    ''' </summary>
    Private bDragged As Boolean = True
    Private m_KeyAuth As String = ""
    Private m_Url As String = ""

    ''' <summary>One index: its type (i, n or s), market, place on the grid and day.</summary>
    Private Class clsIndexRow
        Public Type As String = ""
        Public Name As String = ""
        Public Market As String = ""
        ''' <summary>
        ''' Prev is the base that ShowIndex measures the change against. An Index of 0 means no
        ''' level yet, and ShowIndex then shows a change of zero.
        ''' </summary>
        Public Prev, Index, Volume, Value As Double
        Public Row As Integer
        ''' <summary>0, or 6 for the second index of an "i" row.</summary>
        Public ColOffset As Integer
    End Class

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
            ' The address is also passed to the web service proxy, so later requests go to it.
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

    Private m_BgColor As Color = Color.Black
    Public Property BgColor() As Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal value As Color)
            m_BgColor = value
            ' Every appearance setter repaints the whole board in the same way. Before LoadControl
            ' runs, the value is only stored, and it takes effect on the first PaintAll.
            PaintAll()
        End Set
    End Property
    Private m_GridColor As Color = Color.DimGray
    Public Property GridColor() As Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal value As Color)
            m_GridColor = value
            PaintAll()
        End Set
    End Property
    Private m_FontSize As Integer = 10
    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            m_FontSize = value
            PaintAll()
        End Set
    End Property
    Private m_FontName As String = "Arial"
    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            m_FontName = value
            PaintAll()
        End Set
    End Property
    Private m_UpColor As Color = Color.Lime
    Public Property UpColor() As Color
        Get
            Return m_UpColor
        End Get
        Set(ByVal value As Color)
            m_UpColor = value
            PaintAll()
        End Set
    End Property
    Private m_NoChgColor As Color = Color.Yellow
    Public Property NoChgColor() As Color
        Get
            Return m_NoChgColor
        End Get
        Set(ByVal value As Color)
            m_NoChgColor = value
            PaintAll()
        End Set
    End Property
    Private m_DownColor As Color = Color.Red
    Public Property DownColor() As Color
        Get
            Return m_DownColor
        End Get
        Set(ByVal value As Color)
            m_DownColor = value
            PaintAll()
        End Set
    End Property
    Private m_HeaderBgColor As Color = Color.FromArgb(40, 40, 40)
    Public Property HeaderBgColor() As Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal value As Color)
            m_HeaderBgColor = value
            PaintAll()
        End Set
    End Property
    Private m_FontHeaderColor As Color = Color.White
    Public Property FontHeaderColor() As Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal value As Color)
            m_FontHeaderColor = value
            PaintAll()
        End Set
    End Property
    Private m_VolumeColor As Color = Color.Green
    Public Property VolumeColor() As Color
        Get
            Return m_VolumeColor
        End Get
        Set(ByVal value As Color)
            m_VolumeColor = value
            PaintAll()
        End Set
    End Property
    Private m_ValueColor As Color = Color.Wheat
    Public Property ValueColor() As Color
        Get
            Return m_ValueColor
        End Get
        Set(ByVal value As Color)
            m_ValueColor = value
            PaintAll()
        End Set
    End Property
    Private m_SortHeaderBgColor As Color = Color.Orange
    Public Property SortHeaderBgColor() As Color
        Get
            Return m_SortHeaderBgColor
        End Get
        Set(ByVal value As Color)
            m_SortHeaderBgColor = value
            PaintAll()
        End Set
    End Property
    Private m_TitleBgColor As Color = Color.FromArgb(0, 40, 80)
    Public Property TitleBgColor() As Color
        Get
            Return m_TitleBgColor
        End Get
        Set(ByVal value As Color)
            m_TitleBgColor = value
            PaintAll()
        End Set
    End Property
    Private m_PrevColor As Color = Color.White
    Public Property PrevColor() As Color
        Get
            Return m_PrevColor
        End Get
        Set(ByVal value As Color)
            m_PrevColor = value
            PaintAll()
        End Set
    End Property
#End Region

    ''' <summary>Builds the grid once and asks for the summary (Cmd 0165).</summary>
    Public Sub LoadControl()
        Try
            ' The columns are built only on the first call. Later calls just request the summary
            ' again.
            If Not bLoaded Then
                For c As Integer = 1 To Cols
                    ' The width uses at least 600 pixels because the box may still be tiny. For
                    ' example, a 300-pixel box gives 600 \ 12 = 50 per column, and Resize
                    ' recomputes the widths later.
                    oGridList.AddColumn(CStr(c), Math.Max(PictureBox1.Width, 600) \ Cols)
                    oGridList.InitialEditColumn(CStr(c), Math.Max(PictureBox1.Width, 600) \ Cols)
                Next
                oGridList.ColumnHeaderVisible = False
                oGridList.CanSwapColumn = False
                oGridList.CanSortByColumn = False
                oGridList.CanResizeColumn = False
                oGridList.PictureBox = PictureBox1
                oGridList.AutoScrollBar = True
                bLoaded = True
            End If
            ' The host is told that loading has started before the request is sent. Disableloading
            ' is raised when the reply arrives.
            RaiseEvent StartGetWS("", "")
            RaiseEvent EnableLoading()
            ' The call is asynchronous, and the reply arrives in ws_ReturnValueCompleted.
            ws.ReturnValueAsync(m_KeyAuth, "0165", "")
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub LoadControl", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reply rows "type;name;market;prev;index;volume;value;time", "|"-separated, the "i" ones first.
    ''' Row 1 captions the indices, two to a row; a second caption row heads the industries and sectors.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        ' The loading indicator is turned off first, whatever the reply turns out to be.
        RaiseEvent Disableloading()
        Try
            Dim strReply As String
            ' Reading Result throws when the call failed. The exception text then takes the
            ' reply's place and goes through the same checks below.
            Try
                strReply = e.Result
            Catch ex As Exception
                strReply = ex.Message
            End Try
            ' Old records, caption rows and grid lines are cleared before parsing. An empty or
            ' rejected reply therefore leaves an empty board.
            oRows.Clear()
            lstCaptionRows.Clear()
            oGridList.RemoveAllItem()
            ' A reply that contains "error" in any letter case is dropped as a whole.
            If strReply <> "" AndAlso InStr(strReply.ToLower, "error") <= 0 Then
                Dim intRow As Integer = 0, intIndexes As Integer = 0
                For Each strRow As String In strReply.Split("|"c)
                    Dim a As String() = strRow.Split(";"c)
                    ' Rows with fewer than eight fields are skipped. The eighth field, the time,
                    ' is never read.
                    If a.Length < 8 Then Continue For
                    ' Val turns text that is not numeric into 0.
                    Dim o As New clsIndexRow With {.Type = a(0), .Name = a(1), .Market = a(2), .Prev = Val(a(3)), .Index = Val(a(4)), .Volume = Val(a(5)), .Value = Val(a(6))}
                    ' A caption row is added before the first parsed row. Another is added before
                    ' the first non-"i" row while only one caption exists. For example, SET,
                    ' SET50, SET100, an industry and then a sector give caption row 1, SET and
                    ' SET50 on row 2, SET100 on row 3, caption row 4, and rows 5 and 6.
                    If intRow = 0 OrElse (o.Type <> "i" AndAlso lstCaptionRows.Count = 1) Then
                        intRow += 1
                        lstCaptionRows.Add(intRow)
                        ' Each AddItem keeps the grid's row count equal to intRow, so every
                        ' record's Row matches a real grid row counted from 1.
                        oGridList.AddItem("")
                    End If
                    ' The second, fourth and later indices share the previous index's row in
                    ' columns 7 to 12. Every other record starts a new grid line.
                    If o.Type = "i" AndAlso intIndexes Mod 2 = 1 Then
                        o.ColOffset = 6
                    Else
                        intRow += 1
                        oGridList.AddItem("")
                    End If
                    If o.Type = "i" Then intIndexes += 1
                    o.Row = intRow
                    oRows.Add(o)
                Next
            End If
            ' The board is repainted even when nothing was parsed, so the cleared state is shown.
            PaintAll()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted", ex.Message)
        Finally
            ' LoadComplete is raised in the Finally block, so the host hears of it after success
            ' or failure alike.
            RaiseEvent LoadComplete("", "")
        End Try
    End Sub

    ''' <summary>The rows showing an index (an industry and its one sector may share a name); any market when strMarket is "".</summary>
    Private Function FindIndex(ByVal strName As String, ByVal strMarket As String) As List(Of clsIndexRow)
        ' Names are matched after trimming and without regard to letter case. The market is
        ' checked only when one is given. Every match is returned, and none gives an empty list,
        ' so the callers' loops then do nothing.
        Return oRows.Where(Function(o) String.Equals(o.Name, strName.Trim, StringComparison.OrdinalIgnoreCase) AndAlso
            (strMarket = "" OrElse String.Equals(o.Market, strMarket.Trim, StringComparison.OrdinalIgnoreCase))).ToList()
    End Function

    ''' <summary>
    ''' IU updates SET and the SET50 and SET100 levels it carries; IS of market A the index of its
    ''' group number (as the chart reads it), of another market the index of its code there. An
    ''' index the board does not show is ignored.
    ''' </summary>
    Public Sub DataIn(ByVal text As String)
        Try
            Dim oMsg As New Message
            oMsg.DataInMsg(text)
            Select Case oMsg.MsgType
                Case "IU"
                    ' Only a row named SET in the SET market takes the full level, volume and
                    ' value.
                    For Each o As clsIndexRow In FindIndex("SET", "SET")
                        SetFigures(o, oMsg.GetValue(Message.SET_IU.Index), oMsg.GetValue(Message.SET_IU.TotSharesTraded), oMsg.GetValue(Message.SET_IU.VTotValTraded))
                    Next
                    ' SET50 and SET100 take only the level, and they match in any market. Passing
                    ' empty strings leaves their volume and value untouched.
                    For Each strLevel As String() In {New String() {"SET50", oMsg.GetValue(Message.SET_IU.IdxSET50)}, New String() {"SET100", oMsg.GetValue(Message.SET_IU.IdxSET100)}}
                        ' A zero or non-numeric level is skipped, so a missing field does not
                        ' blank the shown index.
                        If Val(strLevel(1)) = 0 Then Continue For
                        For Each o As clsIndexRow In FindIndex(strLevel(0), "")
                            SetFigures(o, strLevel(1), "", "")
                        Next
                    Next
                Case "IS"
                    Dim strMarket As String = oMsg.GetValue(Message.SET_IS.MarketID), strIndex As String = oMsg.GetValue(Message.SET_IS.SectorNo)
                    ' Both statements after Then belong to the single-line If. For market A, the
                    ' group number becomes an index name through Message.IndexOfGroup, and the
                    ' market filter is dropped. Other markets look up the code within their own
                    ' market.
                    If strMarket = "A" Then strIndex = Message.IndexOfGroup(strIndex) : strMarket = ""
                    For Each o As clsIndexRow In FindIndex(strIndex, strMarket)
                        SetFigures(o, oMsg.GetValue(Message.SET_IS.Index), oMsg.GetValue(Message.SET_IS.TotSharesTraded), oMsg.GetValue(Message.SET_IS.VTotValTraded))
                    Next
            End Select
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DataIn", ex.Message)
        End Try
    End Sub

    ''' <summary>A new level, and the volume and value where given.</summary>
    Private Sub SetFigures(ByVal o As clsIndexRow, ByVal strIndex As String, ByVal strVolume As String, ByVal strValue As String)
        ' The level is always replaced, but volume and value are replaced only when text is given.
        o.Index = Val(strIndex)
        If strVolume <> "" Then o.Volume = Val(strVolume)
        If strValue <> "" Then o.Value = Val(strValue)
        ' Only this record's cells are rewritten. The invalidate that follows makes the picture
        ' box redraw them.
        ShowIndex(o)
        PictureBox1.Invalidate()
    End Sub

    Private Function ChgColor(ByVal dblChg As Double) As Color
        ' A positive change uses the up colour, a negative one the down colour, and zero the
        ' no-change colour.
        Return If(dblChg > 0, m_UpColor, If(dblChg < 0, m_DownColor, m_NoChgColor))
    End Function

    Private Sub PaintAll()
        If Not bLoaded Then Exit Sub
        Try
            Me.BackColor = m_BgColor
            oGridList.BackColor = m_BgColor
            oGridList.FontName = m_FontName
            oGridList.FontSize = m_FontSize
            oGridList.BorderColor = m_GridColor
            oGridList.ColumnBorderColor = m_GridColor
            oGridList.SortColor = m_SortHeaderBgColor
            ' Every cell is first reset to empty text on the background colour. Columns 1 and 7,
            ' the name columns of each half, are left-aligned and the rest right-aligned.
            For r As Integer = 1 To oGridList.Rows
                For c As Integer = 1 To Cols
                    oGridList.TextMatrix(r, c) = ""
                    oGridList.BackColorMatrix(r, c) = m_BgColor
                    oGridList.TextAlignMatrix(r, c) = If(c = 1 OrElse c = 7, StockGridList.TextAlign.Left, StockGridList.TextAlign.Right)
                Next
            Next
            For i As Integer = 0 To lstCaptionRows.Count - 1
                ' The first caption row repeats the index captions across all 12 cells. Later
                ' caption rows get the six sector captions, but their header background still
                ' spans every column.
                Dim arrCaption() As String = If(i = 0, arrIndexCaption.Concat(arrIndexCaption).ToArray(), arrSectorCaption)
                For c As Integer = 1 To arrCaption.Length
                    oGridList.TextMatrix(lstCaptionRows(i), c) = arrCaption(c - 1)
                    oGridList.ForeColorMatrix(lstCaptionRows(i), c) = m_FontHeaderColor
                Next
                For c As Integer = 1 To Cols
                    oGridList.BackColorMatrix(lstCaptionRows(i), c) = m_HeaderBgColor
                Next
            Next
            For Each o As clsIndexRow In oRows
                ShowIndex(o)
            Next
            PictureBox1.Invalidate()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PaintAll", ex.Message)
        End Try
    End Sub

    ''' <summary>Writes an index on its row, under its part's captions: an "n" row on the title colour.</summary>
    Private Sub ShowIndex(ByVal o As clsIndexRow)
        ' For example, Prev 1500 and Index 1512.5 give a change of +12.50 and a percent change of
        ' 12.5 × 100 / 1500, shown as +0.83. A Prev of 0 shows 0.00 percent rather than dividing
        ' by zero.
        Dim dblChg As Double = If(o.Index = 0, 0, o.Index - o.Prev)
        Dim clrChg As Color = ChgColor(dblChg)
        Dim lstText As New List(Of String) From {o.Name, o.Index.ToString("#,##0.00"), dblChg.ToString("+#,##0.00;-#,##0.00;0.00"),
            If(o.Prev = 0, 0, dblChg * 100 / o.Prev).ToString("+0.00;-0.00;0.00"), o.Volume.ToString("#,##0"), o.Value.ToString("#,##0")}
        ' The first four cells take the change colour, and volume and value keep their own fixed
        ' colours.
        Dim lstColor As New List(Of Color) From {clrChg, clrChg, clrChg, clrChg, m_VolumeColor, m_ValueColor}
        ' An industry row paints all 12 cells with the title background, not just the six it
        ' writes.
        If o.Type = "n" Then
            For c As Integer = 1 To Cols
                oGridList.BackColorMatrix(o.Row, c) = m_TitleBgColor
            Next
        End If
        ' The six texts go into cells ColOffset + 1 to ColOffset + 6, which is columns 7 to 12 for
        ' a second index.
        For c As Integer = 1 To lstText.Count
            oGridList.TextMatrix(o.Row, o.ColOffset + c) = lstText(c - 1)
            oGridList.ForeColorMatrix(o.Row, o.ColOffset + c) = lstColor(c - 1)
        Next
    End Sub

    ''' <summary>The index under a grid cell, Nothing on a caption or an empty cell.</summary>
    Private Function IndexAt(ByVal intRow As Integer, ByVal intCol As Integer) As clsIndexRow
        ' On an index row, columns 7 to 12 select the record with offset 6 and columns 1 to 6 the
        ' one with offset 0. Industry and sector rows match at any column. Caption rows have no
        ' record and give Nothing.
        Return oRows.FirstOrDefault(Function(o) o.Row = intRow AndAlso (o.Type <> "i" OrElse (intCol > 6) = (o.ColOffset = 6)))
    End Function

    ''' <summary>A right click offers the index under it to the host's Open With menu.</summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseDown
        ' Active is raised before anything else, including on presses over captions.
        RaiseEvent Active()
        Try
            ' The drag flag is cleared so this press may raise one Drag.
            bDragged = False
            ' The grid updates RowSel and ColSel from the point first, so IndexAt reads the
            ' pressed cell.
            oGridList.OnMouseDown(e.X, e.Y)
            Dim o As clsIndexRow = IndexAt(oGridList.RowSel, oGridList.ColSel)
            If o IsNot Nothing AndAlso e.Button = MouseButtons.Right Then RaiseEvent OpenWith(o.Name)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDown", ex.Message)
        End Try
    End Sub

    ''' <summary>Dragging an index with the left button hands it to the host once a press.</summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseMove
        ' Nothing happens after the first move of a press or without the left button.
        If bDragged OrElse e.Button <> MouseButtons.Left Then Exit Sub
        ' The flag is set before the lookup, so even a move that starts on a caption uses up the
        ' press.
        bDragged = True
        Dim o As clsIndexRow = IndexAt(oGridList.RowSel, oGridList.ColSel)
        ' The drag colour follows the sign of Index minus Prev.
        If o IsNot Nothing Then RaiseEvent Drag(o.Name, ChgColor(o.Index - o.Prev))
    End Sub

    ''' <summary>Gives the host the index, the cell and the row's type (i, n or s).</summary>
    Private Sub PictureBox1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.DoubleClick
        ' The selection comes from the last MouseDown, which the double click follows.
        Dim o As clsIndexRow = IndexAt(oGridList.RowSel, oGridList.ColSel)
        If o IsNot Nothing Then RaiseEvent DoubleClickColumn(o.Name, oGridList.RowSel, oGridList.ColSel, o.Type)
    End Sub

    ''' <summary>Over a caption cell the host is told the caption.</summary>
    Private Sub oGridList_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver
        ' Only caption cells inside the 12 columns report, and they pass their caption text. The
        ' grid gives Long positions, which are narrowed to Integer.
        If lstCaptionRows.Contains(CInt(Row)) AndAlso Col >= 1 AndAlso Col <= Cols Then RaiseEvent MouseOverColumn(oGridList.TextMatrix(CInt(Row), CInt(Col)))
    End Sub

    Private Sub PictureBox1_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.MouseLeave
        RaiseEvent MouseLeaveColumn(False)
    End Sub

    ''' <summary>The columns share the width the box has now (it is small while the window is built).</summary>
    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.Resize
        If Not bLoaded Then Exit Sub
        For c As Integer = 1 To Cols
            ' The scrollbar width is subtracted before sharing. For example, a 1000-pixel box with
            ' a 17-pixel bar gives 983 \ 12 = 81 per column.
            oGridList.ColumnWidth(c) = (Math.Max(PictureBox1.Width, 600) - oGridList.VScorllBar.Width) \ Cols
        Next
        PictureBox1.Invalidate()
    End Sub

    Private Sub wcSectoralIndices_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseWheel
        ' The control's wheel events are forwarded so that the grid scrolls.
        oGridList.OnMouseWheel(sender, e)
    End Sub

End Class
