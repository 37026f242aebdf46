' Shows a summary of SET index figures in 13-row blocks, drawn by a StockGridList onto a
' PictureBox. LoadControl sets up the grid and sends Cmd 0161 for the names from IndexNames. The
' reply builds one clsIndex per valid row, each owning the block that starts at its Row. DataIn
' maps IU, MIU and IS messages to a block and updates it through SetFigures or SetLevel, which
' repaint only that block. PaintAll repaints every block and does nothing before LoadControl, so
' property setters used earlier only store their values.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.BroadcastMsg

''' <summary>
''' SET market summary: one block of 13 rows per index (SET, SET50, SET100, MAI and the others the
''' host supports): the name row, the captions, the index row (level, change, %change, time), then
''' high, low, previous close, volume, value, trades, advances, declines and unchanged, and a blank
''' row. It loads with Cmd 0161 and follows the real-time IU (SET, with the SET50 and SET100
''' levels), MIU (MAI) and IS (the others, by index code) messages that the host passes to DataIn.
''' </summary>
Public Class wcMarketInfo
    Inherits UserControl

    Public Event Activated()
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)

    ''' <summary>
    ''' Block layout from its Row r: r is the name, r+1 the captions, r+2 the index row, r+3 to r+11
    ''' the nine statistics, and r+12 is left blank.
    ''' </summary>
    Private Const BlockRows As Integer = 13
    ''' <summary>
    ''' The order must match arrValue and arrColor in PaintBlock, which are filled by position.
    ''' </summary>
    Private ReadOnly arrStatName() As String = {"High", "Low", "Prev", "Volume", "Value", "Trades", "Advances", "Declines", "Unchanged"}

    Private WithEvents PictureBox1 As New PictureBox With {.Dock = DockStyle.Fill}
    Private WithEvents oGridList As New StockGridList
    Private WithEvents ws As New TorneRel.Libraries.WebService.wsRef.Service()
    ''' <summary>
    ''' Kept in reply order. Item i starts at grid row i × 13 + 1, and IndexAt relies on this to map
    ''' a row back to its index.
    ''' </summary>
    Private oIndexes As New List(Of clsIndex)
    ''' <summary>
    ''' Set by LoadControl. It stops a second load and lets PaintAll and the resize handler run.
    ''' </summary>
    Private bLoaded As Boolean

    Private m_KeyAuth As String = ""
    Private m_Url As String = ""
    Private m_BgColor As Color = Color.Black
    Private m_GridColor As Color = Color.DimGray
    Private m_FontSize As Integer = 10
    Private m_FontName As String = "Arial"
    Private m_UpColor As Color = Color.Lime
    Private m_NoChgColor As Color = Color.Yellow
    Private m_DownColor As Color = Color.Red
    Private m_VolumeColor As Color = Color.Green
    Private m_ValueColor As Color = Color.Wheat
    Private m_PrevColor As Color = Color.White
    Private m_FlashColor As Color = Color.LightBlue
    Private m_SubHeaderBgColor As Color = Color.FromArgb(40, 40, 40)

    Public Property Flash As Boolean
    Public Property CurTabIndex As Integer
    Public Property IsSupportSETTHSIChangeName As Boolean
    Public Property IsSupportSET50FF As Boolean
    Public Property IsSupportSET100FF As Boolean
    Public Property SETTHSIUseName As String = ""
    Public Property SET50FFUseName As String = ""
    Public Property SET100FFUseName As String = ""
    Public Property supportSetWB As Boolean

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

    Public Property BgColor() As Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal value As Color)
            m_BgColor = value
            PaintAll()
        End Set
    End Property
    Public Property GridColor() As Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal value As Color)
            m_GridColor = value
            PaintAll()
        End Set
    End Property
    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            m_FontSize = value
            PaintAll()
        End Set
    End Property
    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            m_FontName = value
            PaintAll()
        End Set
    End Property
    Public Property UpColor() As Color
        Get
            Return m_UpColor
        End Get
        Set(ByVal value As Color)
            m_UpColor = value
            PaintAll()
        End Set
    End Property
    Public Property NoChgColor() As Color
        Get
            Return m_NoChgColor
        End Get
        Set(ByVal value As Color)
            m_NoChgColor = value
            PaintAll()
        End Set
    End Property
    Public Property DownColor() As Color
        Get
            Return m_DownColor
        End Get
        Set(ByVal value As Color)
            m_DownColor = value
            PaintAll()
        End Set
    End Property
    Public Property VolumeColor() As Color
        Get
            Return m_VolumeColor
        End Get
        Set(ByVal value As Color)
            m_VolumeColor = value
            PaintAll()
        End Set
    End Property
    Public Property ValueColor() As Color
        Get
            Return m_ValueColor
        End Get
        Set(ByVal value As Color)
            m_ValueColor = value
            PaintAll()
        End Set
    End Property
    Public Property PrevColor() As Color
        Get
            Return m_PrevColor
        End Get
        Set(ByVal value As Color)
            m_PrevColor = value
            PaintAll()
        End Set
    End Property
    Public Property FlashColor() As Color
        Get
            Return m_FlashColor
        End Get
        Set(ByVal value As Color)
            m_FlashColor = value
            ' Goes straight to the grid with no repaint, since it only affects later flashes.
            oGridList.FlashColor = value
        End Set
    End Property
    Public Property SubHeaderBgColor() As Color
        Get
            Return m_SubHeaderBgColor
        End Get
        Set(ByVal value As Color)
            m_SubHeaderBgColor = value
            PaintAll()
        End Set
    End Property
#End Region

    ''' <summary>The indexes asked for, by the host's support settings.</summary>
    Private Function IndexNames() As List(Of String)
        Dim lst As New List(Of String) From {"SET", "SET50", "SET100", "MAI", "SETHD", "sSET", "SETCLMV"}
        ' The SETTHSI block is asked for under the host's replacement name when renaming is
        ' supported and a name is given.
        lst.Add(If(IsSupportSETTHSIChangeName AndAlso SETTHSIUseName <> "", SETTHSIUseName, "SETTHSI"))
        If supportSetWB Then lst.Add("SETWB")
        ' A free-float index is asked for only when its flag is on and its name is not empty. For
        ' example, the flag set with SET50FFUseName "" adds nothing.
        If IsSupportSET50FF AndAlso SET50FFUseName <> "" Then lst.Add(SET50FFUseName)
        If IsSupportSET100FF AndAlso SET100FFUseName <> "" Then lst.Add(SET100FFUseName)
        Return lst
    End Function

    ''' <summary>Builds the grid once and asks the server for the summary (Cmd 0161).</summary>
    Public Sub LoadControl()
        Try
            If bLoaded Then Exit Sub
            For Each strColumn As String In {"Symbol", "Index", "Chg", "%Chg", "Time"}
                ' Each column starts at a fifth of the picture width, never less than 300; a
                ' 200-pixel-wide box gives 60 per column.
                oGridList.AddColumn(strColumn, Math.Max(PictureBox1.Width, 300) \ 5)
                oGridList.InitialEditColumn(strColumn, Math.Max(PictureBox1.Width, 300) \ 5)
            Next
            oGridList.CanSortByColumn = False
            oGridList.CanSwapColumn = False
            oGridList.CanResizeColumn = False
            oGridList.CanSelectionRow = False
            oGridList.ColumnHeaderVisible = False
            oGridList.PictureBox = PictureBox1
            ' No header: row 1 is the first block's name row.
            oGridList.StepFirstRow = 1
            oGridList.AutoScrollBar = True
            oGridList.FlashColor = m_FlashColor
            ' Set before the request, so the completion handler's PaintAll is not skipped.
            bLoaded = True
            ws.ReturnValueAsync(m_KeyAuth, "0161", String.Join(";", IndexNames()))
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub LoadControl", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reply rows "name;index;chg;%chg;high;low;volume;value;trades;advances;declines;unchanged;time",
    ''' "|"-separated; an index the server does not have comes back empty and gets no block.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Try
            Dim strReply As String
            Try
                ' Reading Result raises the call's exception when the request failed. Its message
                ' then takes the reply's place and meets the same tests below.
                strReply = e.Result
            Catch ex As Exception
                strReply = ex.Message
            End Try
            ' The old blocks and rows are removed first, so each reply rebuilds the board from
            ' scratch.
            oIndexes.Clear()
            oGridList.RemoveAllItem()
            ' An empty reply, or one containing "error" in any letter case, leaves the board
            ' empty.
            If strReply <> "" AndAlso InStr(strReply.ToLower, "error") <= 0 Then
                For Each strRow As String In strReply.Split("|"c)
                    Dim a As String() = strRow.Split(";"c)
                    ' A row of fewer than 13 fields gets no block and uses no rows, since the next
                    ' Row is computed from the number of blocks kept.
                    If a.Length < 13 Then Continue For
                    ' Example: the first kept row gets Row 1 and the second gets 1 × 13 + 1 = 14.
                    oIndexes.Add(New clsIndex With {.Name = a(0), .Index = Val(a(1)), .Chg = Val(a(2)), .PChg = Val(a(3)), .High = Val(a(4)), .Low = Val(a(5)),
                        .Volume = Val(a(6)), .Value = Val(a(7)), .Trades = CLng(Val(a(8))), .Advances = CLng(Val(a(9))), .Declines = CLng(Val(a(10))),
                        .NoChg = CLng(Val(a(11))), .Time = a(12), .Row = oIndexes.Count * BlockRows + 1})
                    For i As Integer = 1 To BlockRows
                        oGridList.AddItem("")
                    Next
                Next
            End If
            PaintAll()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted", ex.Message)
        Finally
            ' Raised whether the reply succeeded or not.
            RaiseEvent LoadComplete("", "SET")
        End Try
    End Sub

    Private Function FindIndex(ByVal strName As String) As clsIndex
        ' Matching trims the given name and ignores case; the first block with that name wins.
        Return oIndexes.FirstOrDefault(Function(o) String.Equals(o.Name, strName.Trim, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>
    ''' IU updates SET (and the SET50 and SET100 levels it carries), MIU updates MAI, IS (market A) the
    ''' index of its group number. An index the board does not show is ignored.
    ''' </summary>
    Public Sub DataIn(ByVal text As String)
        Try
            Dim oMsg As New Message
            oMsg.DataInMsg(text)
            Dim oIndex As clsIndex = Nothing
            Select Case oMsg.MsgType
                Case "IU"
                    oIndex = FindIndex("SET")
                    If oIndex Is Nothing Then Exit Sub
                    SetFigures(oIndex, {oMsg.GetValue(Message.SET_IU.Index), oMsg.GetValue(Message.SET_IU.Change), oMsg.GetValue(Message.SET_IU.PercentChange),
                        oMsg.GetValue(Message.SET_IU.High), oMsg.GetValue(Message.SET_IU.Low), oMsg.GetValue(Message.SET_IU.TotSharesTraded),
                        oMsg.GetValue(Message.SET_IU.VTotValTraded), oMsg.GetValue(Message.SET_IU.TotTrades), oMsg.GetValue(Message.SET_IU.Advances),
                        oMsg.GetValue(Message.SET_IU.Declines), oMsg.GetValue(Message.SET_IU.NoChg), oMsg.GetValue(Message.SET_IU.IdxTime)})
                    ' The SET50 and SET100 levels arrive inside IU and take SET's time. Only their
                    ' level changes; their other statistics stay as last set.
                    SetLevel("SET50", oMsg.GetValue(Message.SET_IU.IdxSET50), oIndex.Time)
                    SetLevel("SET100", oMsg.GetValue(Message.SET_IU.IdxSET100), oIndex.Time)
                Case "MIU"
                    oIndex = FindIndex("MAI")
                    If oIndex Is Nothing Then Exit Sub
                    SetFigures(oIndex, {oMsg.GetValue(Message.SET_MIU.Index), oMsg.GetValue(Message.SET_MIU.Change), oMsg.GetValue(Message.SET_MIU.PercentChange),
                        oMsg.GetValue(Message.SET_MIU.High), oMsg.GetValue(Message.SET_MIU.Low), oMsg.GetValue(Message.SET_MIU.TotSharesTraded),
                        oMsg.GetValue(Message.SET_MIU.VTotValTraded), oMsg.GetValue(Message.SET_MIU.TOtTrades), oMsg.GetValue(Message.SET_MIU.Advances),
                        oMsg.GetValue(Message.SET_MIU.Declines), oMsg.GetValue(Message.SET_MIU.NoChg), oMsg.GetValue(Message.SET_MIU.IdxTime)})
                Case "IS"
                    ' IS messages of other market IDs are ignored.
                    If oMsg.GetValue(Message.SET_IS.MarketID) <> "A" Then Exit Sub
                    ' The sector number is converted to an index name, using the same SETTHSI and
                    ' free-float names the request used so renamed blocks can be found.
                    oIndex = FindIndex(Message.IndexOfGroup(oMsg.GetValue(Message.SET_IS.SectorNo), If(IsSupportSETTHSIChangeName AndAlso SETTHSIUseName <> "", SETTHSIUseName, "SETTHSI"), SET50FFUseName, SET100FFUseName))
                    If oIndex Is Nothing Then Exit Sub
                    SetFigures(oIndex, {oMsg.GetValue(Message.SET_IS.Index), oMsg.GetValue(Message.SET_IS.Change), oMsg.GetValue(Message.SET_IS.PercentChange),
                        oMsg.GetValue(Message.SET_IS.High), oMsg.GetValue(Message.SET_IS.Low), oMsg.GetValue(Message.SET_IS.TotSharesTraded),
                        oMsg.GetValue(Message.SET_IS.VTotValTraded), oMsg.GetValue(Message.SET_IS.TotTrades), oMsg.GetValue(Message.SET_IS.Advances),
                        oMsg.GetValue(Message.SET_IS.Declines), oMsg.GetValue(Message.SET_IS.NoChg), oMsg.GetValue(Message.SET_IS.idxTime)})
            End Select
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DataIn", ex.Message)
        End Try
    End Sub

    ''' <summary>index, chg, %chg, high, low, volume, value, trades, advances, declines, unchanged, time</summary>
    Private Sub SetFigures(ByVal o As clsIndex, ByVal a As String())
        ' The array must hold 12 strings in the order given in the summary. Each figure is
        ' replaced, including with 0 when a field is empty.
        o.Index = Val(a(0)) : o.Chg = Val(a(1)) : o.PChg = Val(a(2)) : o.High = Val(a(3)) : o.Low = Val(a(4))
        o.Volume = Val(a(5)) : o.Value = Val(a(6)) : o.Trades = CLng(Val(a(7))) : o.Advances = CLng(Val(a(8)))
        o.Declines = CLng(Val(a(9))) : o.NoChg = CLng(Val(a(10))) : o.Time = a(11)
        PaintBlock(o)
        ' Flashes the index level cell, which is column 2 of the block's index row.
        If Flash Then oGridList.FlashActive(o.Row + 2, 2)
        ' Invalidate only queues a redraw, so the SET50 and SET100 blocks painted afterwards in
        ' the IU case appear in the same repaint.
        PictureBox1.Invalidate()
    End Sub

    Private Sub SetLevel(ByVal strName As String, ByVal strLevel As String, ByVal strTime As String)
        Dim o As clsIndex = FindIndex(strName)
        ' A zero or non-numeric level is skipped so a missing field does not reset the block.
        If o Is Nothing OrElse Val(strLevel) = 0 Then Exit Sub
        ' The change is measured from the stored previous close. Example: Index 900 with Chg 10
        ' gives Prev 890; a new level of 905 gives Chg 15, %Chg 1.69, and raises High if it was
        ' below 905.
        o.SetLevel(Val(strLevel))
        o.Time = strTime
        PaintBlock(o)
    End Sub

    Private Sub PaintAll()
        ' Before LoadControl the grid has no picture box or columns, so colour and font setters
        ' only store their values.
        If Not bLoaded Then Exit Sub
        Try
            Me.BackColor = m_BgColor
            oGridList.BackColor = m_BgColor
            oGridList.FontName = m_FontName
            oGridList.FontSize = m_FontSize
            oGridList.BorderColor = m_GridColor
            oGridList.ColumnBorderColor = m_GridColor
            For Each o As clsIndex In oIndexes
                PaintBlock(o)
            Next
            PictureBox1.Invalidate()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PaintAll", ex.Message)
        End Try
    End Sub

    Private Function ChgColor(ByVal dblChg As Double) As Color
        Return If(dblChg > 0, m_UpColor, If(dblChg < 0, m_DownColor, m_NoChgColor))
    End Function

    Private Sub PaintBlock(ByVal o As clsIndex)
        Dim r As Integer = o.Row
        For i As Integer = 0 To BlockRows - 1
            For c As Integer = 1 To 5
                ' Every cell is reset first, so a block keeps no colours from an earlier paint.
                ' Only the name row takes the sub-header background.
                oGridList.BackColorMatrix(r + i, c) = If(i = 0, m_SubHeaderBgColor, m_BgColor)
                oGridList.ForeColorMatrix(r + i, c) = m_NoChgColor
                oGridList.TextAlignMatrix(r + i, c) = If(c = 1, StockGridList.TextAlign.LeftTextAlign, StockGridList.TextAlign.RightTextAlign)
            Next
        Next
        oGridList.TextMatrix(r, 1) = o.Name
        oGridList.FontBoldMatrix(r, 1) = True
        Dim arrCaption() As String = {"Symbol", "Index", "Chg", "%Chg", "Time"}
        For c As Integer = 1 To 5
            oGridList.TextMatrix(r + 1, c) = arrCaption(c - 1)
        Next
        Dim clrChg As Color = ChgColor(o.Chg)
        oGridList.TextMatrix(r + 2, 1) = o.Name
        oGridList.TextMatrix(r + 2, 2) = o.Index.ToString("#,##0.00")
        ' The sign is always shown when not zero, for example "+12.34", "-5.00" or "0.00".
        oGridList.TextMatrix(r + 2, 3) = o.Chg.ToString("+#,##0.00;-#,##0.00;0.00")
        oGridList.TextMatrix(r + 2, 4) = o.PChg.ToString("+0.00;-0.00;0.00")
        oGridList.TextMatrix(r + 2, 5) = o.Time
        ' Columns 1 to 4 of the index row take the change colour; the time in column 5 keeps
        ' NoChgColor.
        For c As Integer = 1 To 4
            oGridList.ForeColorMatrix(r + 2, c) = clrChg
        Next
        Dim arrValue() As String = {o.High.ToString("#,##0.00"), o.Low.ToString("#,##0.00"), o.Prev.ToString("#,##0.00"), o.Volume.ToString("#,##0"),
            o.Value.ToString("#,##0"), o.Trades.ToString("#,##0"), o.Advances.ToString("#,##0"), o.Declines.ToString("#,##0"), o.NoChg.ToString("#,##0")}
        ' High and Low are coloured by their distance from the previous close. For example, with
        ' Prev 1500, a High of 1510 shows in UpColor and a Low of 1495 in DownColor.
        Dim arrColor() As Color = {ChgColor(o.High - o.Prev), ChgColor(o.Low - o.Prev), m_PrevColor, m_VolumeColor, m_ValueColor, m_NoChgColor, m_UpColor, m_DownColor, m_NoChgColor}
        For i As Integer = 0 To arrStatName.Length - 1
            ' The statistics fill rows r+3 to r+11; column 1 holds the label and column 2 the
            ' value.
            oGridList.TextMatrix(r + 3 + i, 1) = arrStatName(i)
            oGridList.TextMatrix(r + 3 + i, 2) = arrValue(i)
            oGridList.ForeColorMatrix(r + 3 + i, 2) = arrColor(i)
        Next
    End Sub

    ''' <summary>The index block that a grid row belongs to, Nothing below the last.</summary>
    Private Function IndexAt(ByVal intRow As Integer) As clsIndex
        If intRow < 1 Then Return Nothing
        ' Example: row 14 gives (14 − 1) \ 13 = 1, the second block, while row 13 (the first
        ' block's blank row) still gives block 0.
        Dim intBlock As Integer = (intRow - 1) \ BlockRows
        Return If(intBlock < oIndexes.Count, oIndexes(intBlock), Nothing)
    End Function

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseDown
        RaiseEvent Activated()
        Try
            oGridList.OnMouseDown(e.X, e.Y)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDown", ex.Message)
        End Try
    End Sub

    ''' <summary>Gives the host the index of the clicked block with the row, which tells the name row from the index row.</summary>
    Private Sub PictureBox1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.DoubleClick
        Dim o As clsIndex = IndexAt(oGridList.RowSel)
        ' Row and column go out as the grid reports them, so the host can tell a name row from an
        ' index row by its position in the block.
        If o IsNot Nothing Then RaiseEvent DoubleClickColumn(o.Name, oGridList.RowSel, oGridList.ColSel)
    End Sub

    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.Resize
        If Not bLoaded Then Exit Sub
        For c As Integer = 1 To 5
            ' The scroll bar's width is subtracted first, so the five columns fill the visible
            ' area beside it.
            oGridList.ColumnWidth(c) = (Math.Max(PictureBox1.Width, 300) - oGridList.VScorllBar.Width) \ 5
        Next
        PictureBox1.Invalidate()
    End Sub

    Private Sub wcMarketInfo_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseWheel
        ' Wheel events on the control are passed to the grid so the board scrolls.
        oGridList.OnMouseWheel(sender, e)
    End Sub

End Class
