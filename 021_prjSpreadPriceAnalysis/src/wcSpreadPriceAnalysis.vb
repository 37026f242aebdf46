' Each live trade message passed to DataIn is parsed, filtered and appended to a per-symbol trade
' list. That trade is then measured in tick steps against a base trade chosen separately for each
' of the three panels: the first trade inside the Time window, or the first at or after the
' symbol's last hit in that panel if that is later. A move that reaches a panel's threshold puts a
' row at the top of that panel through ShowMove and records the hit time, so the next move there
' is measured from this trade. The tool strip and the public properties edit the same m_Time,
' m_Diff, m_ContinueCount and m_DisplayMode fields, and ShowSettings mirrors them into the strip
' and the grid headers. The constructor builds the grids but leaves oLayout empty, so LoadControl
' must run before any panel is visible.
Imports TorneRel.Libraries.BroadcastMsg

''' <summary>
''' Price-spread analysis from the live trades (LE): a symbol whose price has moved by at least
''' DiffLeft, DiffCenter or DiffRight price spreads (SET tick sizes) within the last Time minutes
''' goes to the top of that panel (left, center, right), newest first, at most Row rows each. With
''' ContinueCount the Count column counts the symbol's repeated moves in the panel. DR, DW, W and
''' ETF symbols can be left out (oSymbols* lists from the host).
''' </summary>
Public Class wcSpreadPriceAnalysis
    Inherits UserControl

    Public Event Activated()
    Public Event Disableloading()
    Public Event EnableLoading()
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer)
    Public Event Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
    ''' <summary>
    ''' Carries every setting at once so the host can store them. RaiseItemChange raises it only
    ''' after edits made in the tool strip, never from the property setters.
    ''' </summary>
    Public Event ItemChange(ByVal Time As Single, ByVal Spread1 As Single, ByVal Spread2 As Single, ByVal Spread3 As Single, ByVal bContinueCount As Boolean, ByVal DisplayStyle As enumDisplayMode)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event OpenHelpManual()
    Public Event OpenWith(ByVal Symbol As String)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)

    ''' <summary>
    ''' Column order fixes the cell indexes used below: 0 Time, 1 Symbol (read by ShowMove and the
    ''' grid handlers), 2 Last, 3 Spread (its header is rewritten by ShowSettings), 4 Count.
    ''' </summary>
    Public Const ColumnNames As String = "Time;Symbol;Last;Spread;Count"

    Public UpColor As Color = Color.Lime
    Public DownColor As Color = Color.Red
    Public NoChgColor As Color = Color.Yellow
    Public CeilingColor, FloorColor, HeaderBgColor, SubHeaderBgColor, FontHeaderColor As Color
    Public ExcludeDR, ExcludeDW, ExcludeW, ExcludeETF As Boolean
    ''' <summary>The program leaves DW out everywhere: DW symbols are skipped whatever ExcludeDW says.</summary>
    Public ExcludeDWMainApp As Boolean
    ''' <summary>
    ''' Filled by the host. IsExcluded needs an exact, case-sensitive match with the trimmed symbol,
    ''' and a change affects only trades that arrive later, not rows already shown.
    ''' </summary>
    Public oSymbolsDR As New List(Of String)
    Public oSymbolsDW As New List(Of String)
    Public oSymbolsW As New List(Of String)
    Public oSymbolsETF As New List(Of String)
    Public KeyAuth As String = ""
    Public URL As String = ""

    Private ReadOnly oToolStrip As New ToolStrip With {.Dock = DockStyle.Top}
    Private WithEvents txtTime As New ToolStripTextBox With {.Width = 40, .ToolTipText = "Minutes"}
    Private WithEvents txtSpread1 As New ToolStripTextBox With {.Width = 40}
    Private WithEvents txtSpread2 As New ToolStripTextBox With {.Width = 40}
    Private WithEvents txtSpread3 As New ToolStripTextBox With {.Width = 40}
    Private WithEvents btnContinueCount As New ToolStripButton("Continue Count") With {.CheckOnClick = True}
    Private WithEvents cboDisplay As New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Private WithEvents btnHelp As New ToolStripButton("?")
    Private ReadOnly oLayout As New TableLayoutPanel With {.Dock = DockStyle.Fill}
    ''' <summary>
    ''' Index i is panel i throughout, matching m_Diff(i) and arrLastHit(i).
    ''' </summary>
    Private ReadOnly arrGrids(2) As DataGridView
    Private ReadOnly oPicture As New PictureBox With {.Visible = False}
    ''' <summary>
    ''' Runs only after StartTimer. Until then dictTrades keeps every trade, but results do not
    ''' change because DataIn filters by time on its own.
    ''' </summary>
    Private WithEvents tmClean As New Timer With {.Interval = 1000}
    ''' <summary>
    ''' One parser is reused for every message, so DataIn reads its fields right after DataInMsg.
    ''' </summary>
    Private ReadOnly oMsg As New Message
    ''' <summary>The trades of each symbol within Time minutes: time and price.</summary>
    Private ReadOnly dictTrades As New Dictionary(Of String, List(Of KeyValuePair(Of Date, Double)))
    ''' <summary>Per panel, the time of each symbol's last move there: a new move counts from the trades after it.</summary>
    Private ReadOnly arrLastHit() As Dictionary(Of String, Date) = {New Dictionary(Of String, Date), New Dictionary(Of String, Date), New Dictionary(Of String, Date)}
    Private m_Row As Integer = 20
    Private m_Time As Single = 3
    ''' <summary>
    ''' Thresholds are compared with the absolute whole number of spreads, so a fractional threshold
    ''' such as 2.5 behaves like 3.
    ''' </summary>
    Private m_Diff() As Single = {1, 2, 3}
    Private m_ContinueCount As Boolean
    Private m_DisplayMode As enumDisplayMode = enumDisplayMode.Horizontal
    Private m_FontName As String = "Tahoma"
    Private m_FontSize As Integer = 9

    Public Sub New()
        For i As Integer = 0 To 2
            arrGrids(i) = New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .RowHeadersVisible = False, .AllowUserToAddRows = False,
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
            For Each strName As String In ColumnNames.Split(";"c)
                ' Columns.Add returns the new index. Sorting is disabled so a header click cannot
                ' break the newest-first order that ShowMove builds by inserting at row 0.
                arrGrids(i).Columns(arrGrids(i).Columns.Add(strName, strName)).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
            ' Count starts hidden. ShowSettings at the end of the constructor sets it again from
            ' m_ContinueCount.
            arrGrids(i).Columns(4).Visible = False
            AddHandler arrGrids(i).CellDoubleClick, AddressOf Grid_CellDoubleClick
            AddHandler arrGrids(i).CellMouseEnter, AddressOf Grid_CellMouseEnter
            AddHandler arrGrids(i).CellMouseDown, AddressOf Grid_CellMouseDown
            AddHandler arrGrids(i).MouseLeave, AddressOf Grid_MouseLeave
            AddHandler arrGrids(i).Enter, AddressOf Grid_Enter
        Next
        ' Mono sizes a hosted text box to its text when the strip is laid out, so the width is kept as its minimum.
        For Each oBox As ToolStripTextBox In {txtTime, txtSpread1, txtSpread2, txtSpread3}
            oBox.TextBox.MinimumSize = oBox.Size
        Next
        ' The names are added in enum order, so the combo index equals the enum value (Horizontal
        ' 0, Vertical 1); ShowSettings and cboDisplay_SelectedIndexChanged rely on this.
        cboDisplay.Items.AddRange([Enum].GetNames(GetType(enumDisplayMode)))
        oToolStrip.Items.AddRange({New ToolStripLabel("Time"), txtTime, New ToolStripLabel("Spread"), txtSpread1, txtSpread2, txtSpread3,
                                   btnContinueCount, cboDisplay, btnHelp})
        ' Docking is applied from the last-added control back, so the strip claims the top edge
        ' before the Fill layout takes what remains; swapping these two lines would let the grids
        ' run under the strip.
        Controls.Add(oLayout)
        Controls.Add(oToolStrip)
        Controls.Add(oPicture)
        ' On its first call the combo moves from -1 to index 0, and the change handler exits
        ' because m_DisplayMode is already Horizontal.
        ShowSettings()
    End Sub

#Region "Connection"
    Public WriteOnly Property SetIProxy() As Net.WebProxy
        Set(ByVal value As Net.WebProxy)
        End Set
    End Property

    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion() As Version
        Set(ByVal value As Version)
        End Set
    End Property
#End Region

#Region "Look"
    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return oPicture
        End Get
    End Property

    Public Property BgColor() As Color
        Get
            ' All three grids are kept the same by the setter, so grid 0 stands for them all.
            Return arrGrids(0).DefaultCellStyle.BackColor
        End Get
        Set(ByVal value As Color)
            For Each oGrid As DataGridView In arrGrids
                oGrid.DefaultCellStyle.BackColor = value
                oGrid.BackgroundColor = value
            Next
        End Set
    End Property

    Public Property GridColor() As Color
        Get
            Return arrGrids(0).GridColor
        End Get
        Set(ByVal value As Color)
            For Each oGrid As DataGridView In arrGrids
                oGrid.GridColor = value
            Next
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            m_FontName = value
            SetGridFont()
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            m_FontSize = value
            SetGridFont()
        End Set
    End Property

    Private Sub SetGridFont()
        For Each oGrid As DataGridView In arrGrids
            oGrid.Font = New Font(m_FontName, m_FontSize)
        Next
    End Sub
#End Region

#Region "Settings"
    ''' <summary>Rows kept in each panel.</summary>
    Public Property Row() As Integer
        Get
            Return m_Row
        End Get
        Set(ByVal value As Integer)
            ' Values below 1 become 1. A panel already holding more rows shrinks only at its next
            ' ShowMove, which trims to m_Row.
            m_Row = Math.Max(1, value)
        End Set
    End Property

    ''' <summary>Minutes over which a move is counted.</summary>
    Public Property Time() As Single
        Get
            Return m_Time
        End Get
        Set(ByVal value As Single)
            ' The setters only refresh the strip. They raise no ItemChange, leave shown rows
            ' alone, and the new value applies from the next trade.
            m_Time = value
            ShowSettings()
        End Set
    End Property

    Public Property DiffLeft() As Single
        Get
            Return m_Diff(0)
        End Get
        Set(ByVal value As Single)
            m_Diff(0) = value
            ShowSettings()
        End Set
    End Property

    Public Property DiffCenter() As Single
        Get
            Return m_Diff(1)
        End Get
        Set(ByVal value As Single)
            m_Diff(1) = value
            ShowSettings()
        End Set
    End Property

    Public Property DiffRight() As Single
        Get
            Return m_Diff(2)
        End Get
        Set(ByVal value As Single)
            m_Diff(2) = value
            ShowSettings()
        End Set
    End Property

    Public Property ContinueCount() As Boolean
        Get
            Return m_ContinueCount
        End Get
        Set(ByVal value As Boolean)
            m_ContinueCount = value
            ShowSettings()
        End Set
    End Property

    Public Property DisplayMode() As enumDisplayMode
        Get
            Return m_DisplayMode
        End Get
        Set(ByVal value As enumDisplayMode)
            ' The field changes before ShowSettings moves the combo, so
            ' cboDisplay_SelectedIndexChanged sees no change and does not re-arrange the panels;
            ' LayoutPanels, called from LoadControl, does that.
            m_DisplayMode = value
            ShowSettings()
        End Set
    End Property

    Private Sub ShowSettings()
        txtTime.Text = m_Time.ToString
        txtSpread1.Text = m_Diff(0).ToString
        txtSpread2.Text = m_Diff(1).ToString
        txtSpread3.Text = m_Diff(2).ToString
        btnContinueCount.Checked = m_ContinueCount
        If cboDisplay.SelectedIndex <> m_DisplayMode Then cboDisplay.SelectedIndex = m_DisplayMode
        For i As Integer = 0 To 2
            arrGrids(i).Columns(4).Visible = m_ContinueCount
            ' Each panel's header shows its own threshold, e.g. "Spread >= 2" for DiffCenter = 2.
            arrGrids(i).Columns(3).HeaderText = "Spread >= " & m_Diff(i).ToString
        Next
    End Sub
#End Region

    Public Sub LoadControl()
        LayoutPanels()
        RaiseEvent LoadComplete("", "S")
    End Sub

    ''' <summary>Starts dropping trades older than Time minutes.</summary>
    Public Sub StartTimer()
        tmClean.Start()
    End Sub

    ''' <summary>The three panels side by side (Horizontal) or one above the other (Vertical).</summary>
    Private Sub LayoutPanels()
        oLayout.SuspendLayout()
        ' Clear only detaches the grids, so their rows survive a switch between Horizontal and
        ' Vertical.
        oLayout.Controls.Clear()
        oLayout.ColumnStyles.Clear()
        oLayout.RowStyles.Clear()
        Dim bHorizontal As Boolean = (m_DisplayMode = enumDisplayMode.Horizontal)
        oLayout.ColumnCount = If(bHorizontal, 3, 1)
        oLayout.RowCount = If(bHorizontal, 1, 3)
        For i As Integer = 0 To 2
            If bHorizontal Then
                ' Percent styles share the space in proportion, so three equal 33.3 entries split
                ' it evenly.
                oLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 33.3F))
                oLayout.Controls.Add(arrGrids(i), i, 0)
            Else
                oLayout.RowStyles.Add(New RowStyle(SizeType.Percent, 33.3F))
                oLayout.Controls.Add(arrGrids(i), 0, i)
            End If
        Next
        oLayout.ResumeLayout()
    End Sub

    ''' <summary>SET price spread (tick size) at a price.</summary>
    Public Shared Function TickSize(ByVal dblPrice As Double) As Double
        ' Each bound is tested in order with "<", so a price exactly on a bound takes the higher
        ' band: TickSize(10) = 0.1 but TickSize(9.99) = 0.05.
        Select Case dblPrice
            Case Is < 2 : Return 0.01
            Case Is < 5 : Return 0.02
            Case Is < 10 : Return 0.05
            Case Is < 25 : Return 0.1
            Case Is < 100 : Return 0.25
            Case Is < 200 : Return 0.5
            Case Is < 400 : Return 1
            Case Else : Return 2
        End Select
    End Function

    ''' <summary>Spreads from one price to another, negative when it fell.</summary>
    Public Shared Function Spreads(ByVal dblFrom As Double, ByVal dblTo As Double) As Integer
        ' Steps are counted upward from the lower price, so a rise and a fall between the same two
        ' prices have the same size.
        Dim dblLow As Double = Math.Min(dblFrom, dblTo), dblHigh As Double = Math.Max(dblFrom, dblTo)
        Dim intCount As Integer = 0
        ' The 0.000001 margin stops the loop once the sum has reached the higher price within
        ' rounding, so float drift does not add an extra step.
        While dblLow < dblHigh - 0.000001
            ' Example: Spreads(9.95, 10.2) steps 9.95 to 10.00 (tick 0.05), then 10.10 and 10.20
            ' (tick 0.1), giving 3. Adding 0.000001 before the lookup picks the upper band when
            ' the running sum lands a hair below a bound such as 10. Off-tick prices overshoot on
            ' the last step and still count it, so Spreads(1.0, 1.005) = 1.
            dblLow += TickSize(dblLow + 0.000001)
            intCount += 1
        End While
        ' A fall is negative, so Spreads(10.2, 9.95) = -3.
        Return If(dblTo < dblFrom, -intCount, intCount)
    End Function

    Private Function IsExcluded(ByVal strSymbol As String) As Boolean
        Return (ExcludeDR AndAlso oSymbolsDR.Contains(strSymbol)) OrElse ((ExcludeDW OrElse ExcludeDWMainApp) AndAlso oSymbolsDW.Contains(strSymbol)) OrElse
               (ExcludeW AndAlso oSymbolsW.Contains(strSymbol)) OrElse (ExcludeETF AndAlso oSymbolsETF.Contains(strSymbol))
    End Function

    ''' <summary>Live trades (LE): each one is checked against the three panels.</summary>
    Public Sub DataIn(ByVal strText As String)
        Try
            oMsg.DataInMsg(strText)
            If oMsg.MsgType <> "LE" Then Exit Sub
            Dim strSymbol As String = oMsg.GetValue(Message.SET_LE.Share).Trim
            ' Val reads the leading number, so empty or non-numeric text gives 0 and the check
            ' below drops the trade.
            Dim dblPrice As Double = Val(oMsg.GetValue(Message.SET_LE.ExcPrice))
            ' Exclusion is checked before the trade is stored, so an excluded symbol never gets a
            ' list in dictTrades.
            If strSymbol = "" OrElse dblPrice <= 0 OrElse IsExcluded(strSymbol) Then Exit Sub
            Dim dtNow As Date = Date.Now
            ' Trades are appended in arrival order, so each list is ascending by time and
            ' FirstOrDefault below finds the earliest one in range.
            If Not dictTrades.ContainsKey(strSymbol) Then dictTrades(strSymbol) = New List(Of KeyValuePair(Of Date, Double))
            Dim lstTrades As List(Of KeyValuePair(Of Date, Double)) = dictTrades(strSymbol)
            lstTrades.Add(New KeyValuePair(Of Date, Double)(dtNow, dblPrice))
            Dim dtFrom As Date = dtNow.AddMinutes(-m_Time)
            For i As Integer = 0 To 2
                Dim dtStart As Date = dtFrom, dtHit As Date
                ' An old hit that is already outside the window is ignored, and the window start
                ' is used.
                If arrLastHit(i).TryGetValue(strSymbol, dtHit) AndAlso dtHit > dtStart Then dtStart = dtHit
                ' The trade just added always qualifies, so a base is always found.
                Dim oBase = lstTrades.FirstOrDefault(Function(t) t.Key >= dtStart)
                Dim intSpreads As Integer = Spreads(oBase.Value, dblPrice)
                ' When the base is the new trade itself, there is no earlier trade in range to
                ' measure from. A threshold of 0 or less turns the panel off. Example with Time 3
                ' and thresholds 1, 2, 3: trades at 10.00, then 10.20 a minute later, give 2
                ' spreads, so left and center hit. A third trade at 10.30 is measured from the
                ' 10.20 hit in those panels, giving 1: left hits again with Count 2, and center is
                ' skipped. Right still measures from 10.00, gives 3 and hits.
                If oBase.Key = dtNow OrElse m_Diff(i) <= 0 OrElse Math.Abs(intSpreads) < m_Diff(i) Then Continue For
                ' The hit trade becomes the next base in this panel, because its time satisfies
                ' the >= test in FirstOrDefault.
                arrLastHit(i)(strSymbol) = dtNow
                ShowMove(arrGrids(i), strSymbol, dblPrice, intSpreads, dtNow)
            Next
        Catch ex As Exception
            ' Errors are reported, not rethrown. A failure in one panel skips the remaining panels
            ' for this trade.
            RaiseEvent SendErrorMsg("DataIn", ex.Message)
        End Try
    End Sub

    Private Sub ShowMove(ByVal oGrid As DataGridView, ByVal strSymbol As String, ByVal dblPrice As Double, ByVal intSpreads As Integer, ByVal dtNow As Date)
        Dim intCount As Integer = 1
        ' Each hit removes the symbol's old row before inserting, so a panel holds at most one row
        ' per symbol.
        For Each oRow As DataGridViewRow In oGrid.Rows
            If CStr(oRow.Cells(1).Value) = strSymbol Then
                ' Counts build up even while the Count column is hidden, so turning ContinueCount
                ' on shows counts already gathered.
                intCount = CInt(oRow.Cells(4).Value) + 1
                oGrid.Rows.Remove(oRow)
                Exit For
            End If
        Next
        ' "+0;-0" writes 3 as "+3" and -3 as "-3".
        oGrid.Rows.Insert(0, dtNow.ToString("HH:mm:ss"), strSymbol, ChkVal(CStr(dblPrice)), intSpreads.ToString("+0;-0"), intCount)
        ' The spread count here is never 0, because its absolute value passed a threshold above 0,
        ' so only the up and down colors are needed.
        Dim oColor As Color = If(intSpreads > 0, UpColor, DownColor)
        ' The row defaults to NoChgColor, and only Last and Spread take the direction color.
        oGrid.Rows(0).DefaultCellStyle.ForeColor = NoChgColor
        oGrid.Rows(0).Cells(2).Style.ForeColor = oColor
        oGrid.Rows(0).Cells(3).Style.ForeColor = oColor
        ' Removing from the bottom drops the oldest moves first.
        While oGrid.Rows.Count > m_Row
            oGrid.Rows.RemoveAt(oGrid.Rows.Count - 1)
        End While
    End Sub

    Private Sub tmClean_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmClean.Tick
        Dim dtFrom As Date = Date.Now.AddMinutes(-m_Time)
        For Each lstTrades As List(Of KeyValuePair(Of Date, Double)) In dictTrades.Values
            ' The last trade stays: it is the base of the next move.
            If lstTrades.Count < 2 Then Continue For
            Dim dtLast As Date = lstTrades(lstTrades.Count - 1).Key
            ' The last trade and any trade with the same time stay even outside the window. DataIn
            ' ignores trades before the window anyway, so this only keeps the lists from growing.
            lstTrades.RemoveAll(Function(t) t.Key < dtFrom AndAlso t.Key <> dtLast)
        Next
    End Sub

    ''' <summary>A typed time or spread is taken when it is a number above 0; otherwise the box shows the setting again.</summary>
    Private Sub txtSetting_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtTime.KeyDown, txtSpread1.KeyDown, txtSpread2.KeyDown, txtSpread3.KeyDown
        If e.KeyCode <> Keys.Enter Then Exit Sub
        Dim oBox As ToolStripTextBox = CType(sender, ToolStripTextBox)
        Dim sngValue As Single
        ' A rejected entry refreshes every box from the fields, which discards the typed text.
        If Not Single.TryParse(oBox.Text.Trim, sngValue) OrElse sngValue <= 0 Then
            ShowSettings()
            Exit Sub
        End If
        If oBox Is txtTime Then
            m_Time = sngValue
        Else
            ' The box's position among the three spread boxes is its panel index.
            m_Diff(Array.IndexOf({txtSpread1, txtSpread2, txtSpread3}, oBox)) = sngValue
        End If
        ' Refreshes the headers to the new threshold. A new Time applies from the next trade and
        ' the next prune; trades already pruned under a shorter Time do not come back.
        ShowSettings()
        RaiseItemChange()
    End Sub

    Private Sub btnContinueCount_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnContinueCount.Click
        ' CheckOnClick flips Checked before Click fires, so this reads the new state.
        ContinueCount = btnContinueCount.Checked
        RaiseItemChange()
    End Sub

    Private Sub cboDisplay_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboDisplay.SelectedIndexChanged
        ' -1 occurs while the combo has no selection. The equality test stops the echo when
        ' ShowSettings sets the index.
        If cboDisplay.SelectedIndex < 0 OrElse cboDisplay.SelectedIndex = m_DisplayMode Then Exit Sub
        m_DisplayMode = CType(cboDisplay.SelectedIndex, enumDisplayMode)
        LayoutPanels()
        RaiseItemChange()
    End Sub

    Private Sub RaiseItemChange()
        RaiseEvent ItemChange(m_Time, m_Diff(0), m_Diff(1), m_Diff(2), m_ContinueCount, m_DisplayMode)
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHelp.Click
        RaiseEvent OpenHelpManual()
    End Sub

    Private Sub Grid_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        ' Row and column are passed 1-based, and the symbol is read from column 1.
        If e.RowIndex >= 0 Then RaiseEvent DoubleClickColumn(CStr(CType(sender, DataGridView).Rows(e.RowIndex).Cells(1).Value), e.RowIndex + 1, e.ColumnIndex + 1)
    End Sub

    ''' <summary>A right click on a row names its symbol for the host's Open-With menu.</summary>
    Private Sub Grid_CellMouseDown(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
        If e.Button = MouseButtons.Right AndAlso e.RowIndex >= 0 Then RaiseEvent OpenWith(CStr(CType(sender, DataGridView).Rows(e.RowIndex).Cells(1).Value))
    End Sub

    Private Sub Grid_CellMouseEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        ' The header text is sent, so the Spread column reports its threshold, e.g. "Spread >= 2".
        ' This also fires over the header row.
        If e.ColumnIndex >= 0 Then RaiseEvent MouseOverColumn(CType(sender, DataGridView).Columns(e.ColumnIndex).HeaderText)
    End Sub

    Private Sub Grid_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent MouseLeaveColumn(False)
    End Sub

    Private Sub Grid_Enter(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Activated()
    End Sub

End Class
