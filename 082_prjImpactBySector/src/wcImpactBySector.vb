' Shows one grid of SET sectors, loaded by a Cmd 0167 request, sorted by impact from largest to
' smallest, and painted row by row. A panel above the grid holds an auto-refresh check box and a
' period list; they drive a timer that repeats the same request. ApplyPermission joins Permission,
' the check box and bLoaded to decide what is seen, what can be used and whether the timer runs.
' bSetting marks changes made by the host so that only a user's changes raise ItemChange.
' LoadControl must run first, because the timer, painting and clicks wait for bLoaded, and bGetWs
' lets only one request be out at a time.
Imports TorneRel.Libraries.StockGridView

''' <summary>
''' Each SET sector's point impact on the SET index, largest first: sector, industry, impact,
''' traded value, share of the market's value, advances, declines and unchanged. It loads with
''' Cmd 0167 and, with auto-refresh on, asks again every RefreshTime seconds. The auto-refresh
''' box and period sit on Panel; Permission (the DISPLAY_ADVANCE_MODE parameter: 0 unseen,
''' 1 usable, 2 shown disabled) decides whether the user may use them.
''' </summary>
Public Class wcImpactBySector
    Inherits UserControl

    Public Event Active()
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer)
    Public Event Drag(ByVal strSymbol As String, ByVal oColor As Color)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event ItemChange(ByVal bRefresh As Boolean, ByVal strRefreshTime As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)

    ''' <summary>
    ''' Grid columns are numbered from 1, so column 1 is the sector, which mouse handling reads.
    ''' </summary>
    Private ReadOnly arrColumns() As String = {"Sector", "Industry", "Impact", "Value", "%Mkt", "Up", "Down", "Unchg"}

    Private WithEvents ws As New TorneRel.Libraries.WebService.wsRef.Service()
    ''' <summary>
    ''' One picture and one grid serve the whole table.
    ''' </summary>
    Private WithEvents PictureBox1 As New PictureBox With {.Dock = DockStyle.Fill}
    Private WithEvents pnlTop As New Panel With {.Dock = DockStyle.Top, .Height = 26}
    Private WithEvents cbAutoRefresh As New CheckBox With {.Text = "Auto Refresh", .AutoSize = True, .Left = 4, .Top = 4}
    Private WithEvents cboRefreshTime As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Left = 110, .Top = 2, .Width = 60}
    ''' <summary>
    ''' Its Interval is in milliseconds, set from the period in seconds times 1000; only
    ''' ApplyPermission turns it on or off.
    ''' </summary>
    Private WithEvents tmRefresh As New Timer
    Private WithEvents oGridList As New StockGridList
    ''' <summary>
    ''' Kept in impact order, largest first; grid row r shows lstRows(r - 1).
    ''' </summary>
    Private ReadOnly lstRows As New List(Of clsSectorImpact)
    Private bLoaded As Boolean
    ''' <summary>
    ''' True while a Cmd 0167 reply is awaited; timer ticks in that time are dropped.
    ''' </summary>
    Private bGetWs As Boolean
    ''' <summary>True while the host, not the user, sets the refresh settings.</summary>
    Private bSetting As Boolean
    ''' <summary>
    ''' 60 seconds, so the timer interval is 60000 ms once LoadControl runs.
    ''' </summary>
    Private m_RefreshTime As Integer = 60
    ''' <summary>
    ''' The default "0" keeps the refresh settings hidden until the host sets Permission.
    ''' </summary>
    Private m_Permission As String = "0"

    Private m_BgColor As Color = Color.Black
    Private m_GridColor As Color = Color.DimGray
    Private m_FontSize As Integer = 10
    Private m_FontName As String = "Arial"
    Private m_UpColor As Color = Color.Lime
    Private m_NoChgColor As Color = Color.Yellow
    Private m_DownColor As Color = Color.Red
    Private m_HeaderBgColor As Color = Color.FromArgb(40, 40, 40)
    Private m_FontHeaderColor As Color = Color.White

    Public Property KeyAuth As String = ""

    Public Sub New()
        MyBase.New()
        ' Offered periods in seconds; RefreshTime adds any other positive value it is given.
        cboRefreshTime.Items.AddRange({"10", "30", "60", "120", "300"})
        pnlTop.Controls.Add(cbAutoRefresh)
        pnlTop.Controls.Add(cboRefreshTime)
        Me.Controls.Add(PictureBox1)
        ' The picture is added before the panel so the panel docks to the top first and the
        ' filling picture takes the space left below it.
        Me.Controls.Add(pnlTop)
        ' bLoaded is still False here, so this sets visibility only and leaves the timer off.
        ApplyPermission()
    End Sub

#Region "Properties"
    Public ReadOnly Property PictureBox As PictureBox
        Get
            Return PictureBox1
        End Get
    End Property

    ''' <summary>The toolbar panel the host colours with its other tool bars.</summary>
    Public ReadOnly Property Panel As Panel
        Get
            Return pnlTop
        End Get
    End Property

    Public Property Permission As String
        Get
            Return m_Permission
        End Get
        Set(ByVal value As String)
            ' Nothing becomes "0" and spaces are trimmed, so " 1 " becomes "1".
            m_Permission = If(value, "0").Trim
            ApplyPermission()
        End Set
    End Property

    Public Property AutoRefresh As Boolean
        Get
            Return cbAutoRefresh.Checked
        End Get
        Set(ByVal value As Boolean)
            ' bSetting keeps the CheckedChanged handler from raising ItemChange back to the host;
            ' ApplyPermission then updates the period list and the timer.
            bSetting = True
            cbAutoRefresh.Checked = value
            bSetting = False
            ApplyPermission()
        End Set
    End Property

    ''' <summary>Seconds between two loads while auto-refresh is on.</summary>
    Public Property RefreshTime As Integer
        Get
            Return m_RefreshTime
        End Get
        Set(ByVal value As Integer)
            ' Zero or a negative value is ignored and the earlier period kept.
            If value <= 0 Then Exit Property
            m_RefreshTime = value
            bSetting = True
            ' A period not on the list, such as 45, is appended as "45" so it can be selected and
            ' later shown.
            If Not cboRefreshTime.Items.Contains(CStr(value)) Then cboRefreshTime.Items.Add(CStr(value))
            cboRefreshTime.SelectedItem = CStr(value)
            bSetting = False
            ' Seconds to milliseconds: 45 becomes 45000.
            tmRefresh.Interval = value * 1000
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
    Public Property SortHeaderBgColor As Color
        Get
            Return oGridList.SortColor
        End Get
        Set(ByVal value As Color)
            oGridList.SortColor = value
        End Set
    End Property
    Public Property ComboBoxBgColor As Color
        Get
            Return cboRefreshTime.BackColor
        End Get
        Set(ByVal value As Color)
            cboRefreshTime.BackColor = value
        End Set
    End Property
    Public Property ComboBoxForeColor As Color
        Get
            Return cboRefreshTime.ForeColor
        End Get
        Set(ByVal value As Color)
            cboRefreshTime.ForeColor = value
        End Set
    End Property
#End Region

    ''' <summary>Permission 0 hides the refresh settings, 2 greys them; only 1 lets them run.</summary>
    Private Sub ApplyPermission()
        cbAutoRefresh.Visible = (m_Permission <> "0")
        cboRefreshTime.Visible = cbAutoRefresh.Visible
        cbAutoRefresh.Enabled = (m_Permission = "1")
        ' The period list can be used only while the box is usable and ticked.
        cboRefreshTime.Enabled = cbAutoRefresh.Enabled AndAlso cbAutoRefresh.Checked
        ' The timer runs only after loading, with permission "1" and the box ticked.
        tmRefresh.Enabled = bLoaded AndAlso cbAutoRefresh.Enabled AndAlso cbAutoRefresh.Checked
    End Sub

    ''' <summary>Builds the grid once and loads the sectors.</summary>
    Public Sub LoadControl()
        ' Each call sets the interval again, reapplies permission, which can start the timer now
        ' that bLoaded is True, and asks for fresh data.
        Try
            If Not bLoaded Then
                For Each strColumn As String In arrColumns
                    ' An 800-pixel picture gives 800 \ 8 = 100 per column; under 400 pixels each
                    ' column gets 50.
                    oGridList.AddColumn(strColumn, Math.Max(PictureBox1.Width, 400) \ arrColumns.Length)
                    oGridList.InitialEditColumn(strColumn, Math.Max(PictureBox1.Width, 400) \ arrColumns.Length)
                Next
                oGridList.CanSortByColumn = False
                oGridList.CanSwapColumn = False
                oGridList.PictureBox = PictureBox1
                bLoaded = True
            End If
            tmRefresh.Interval = m_RefreshTime * 1000
            ApplyPermission()
            GetImpact()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub LoadControl", ex.Message)
        End Try
    End Sub

    Private Sub GetImpact()
        ' A call during a pending request is dropped, not queued.
        If bGetWs Then Exit Sub
        bGetWs = True
        RaiseEvent StartGetWs("", "SET")
        ' No user state is sent, since only one request is out at a time.
        ws.ReturnValueAsync(KeyAuth, "0167", "SET")
    End Sub

    ''' <summary>
    ''' Reply rows "sector;industry;impact;value;%mkt;advances;declines;unchanged", "|"-separated;
    ''' they are shown by impact, largest first.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Try
            Dim strReply As String
            Try
                strReply = e.Result
            Catch ex As Exception
                strReply = "error " & ex.Message
            End Try
            ' An error reply returns before the list is cleared, so the last good rows stay on
            ' screen; the Finally block still runs.
            If InStr(strReply.ToLower, "error") > 0 Then
                RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted", strReply)
                Exit Sub
            End If
            lstRows.Clear()
            For Each strRow As String In strReply.Split("|"c)
                Dim a As String() = strRow.Split(";"c)
                ' Rows with fewer than 8 fields, such as an empty piece after a trailing "|", are
                ' skipped.
                If a.Length < 8 Then Continue For
                ' Counts pass through Val and then CInt, so "12" gives 12 and text with no number
                ' gives 0.
                lstRows.Add(New clsSectorImpact With {.Sector = a(0), .Industry = a(1), .Impact = Val(a(2)), .Value = Val(a(3)), .PMkt = Val(a(4)),
                    .Advances = CInt(Val(a(5))), .Declines = CInt(Val(a(6))), .NoChg = CInt(Val(a(7)))})
            Next
            ' Comparing y to x sorts largest first: impacts 1.2, -0.5 and 3.4 come out as 3.4, 1.2
            ' and -0.5. Rows with equal impact may come out in any order.
            lstRows.Sort(Function(x, y) y.Impact.CompareTo(x.Impact))
            ' The grid is rebuilt with one blank row per sector; PaintAll then fills in the text.
            oGridList.RemoveAllItem()
            For i As Integer = 1 To lstRows.Count
                oGridList.AddItem("")
            Next
            PaintAll()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted", ex.Message)
        Finally
            ' Cleared on every path so that the next tick or load can ask again.
            bGetWs = False
            RaiseEvent LoadComplete("", "SET")
        End Try
    End Sub

    Private Sub tmRefresh_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmRefresh.Tick
        ' Skipped inside GetImpact if the last reply has not come back.
        GetImpact()
    End Sub

    ''' <summary>A user's change of the refresh settings goes to the host to be saved.</summary>
    Private Sub RefreshSettings_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles cbAutoRefresh.CheckedChanged, cboRefreshTime.SelectedIndexChanged
        ' Host changes made through the properties are not echoed back as ItemChange.
        If bSetting Then Exit Sub
        If cboRefreshTime.SelectedItem IsNot Nothing Then
            ' The list holds numeric strings only, so CInt reads them directly.
            m_RefreshTime = CInt(cboRefreshTime.SelectedItem)
            tmRefresh.Interval = m_RefreshTime * 1000
        End If
        ' Starts or stops the timer to follow the box, and greys or frees the period list.
        ApplyPermission()
        ' Sends the box state and the period as text for the host to save.
        RaiseEvent ItemChange(cbAutoRefresh.Checked, CStr(m_RefreshTime))
    End Sub

    Private Function ChgColor(ByVal dbl As Double) As Color
        ' Only the sign counts, so an impact of exactly 0 shows in the unchanged colour.
        Return If(dbl > 0, m_UpColor, If(dbl < 0, m_DownColor, m_NoChgColor))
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
            For Each oColumn As clsColumn In oGridList.Columns
                oColumn.BackColorMatrix = m_HeaderBgColor
                oColumn.ForeColorMatrix = m_FontHeaderColor
            Next
            ' Grid row r shows lstRows(r - 1), in impact order.
            For r As Integer = 1 To lstRows.Count
                Dim o As clsSectorImpact = lstRows(r - 1)
                ' An impact of 1.234 shows as "+1.23", a value of 1234567.8 as "1,234,568" and a
                ' market share of 12.3 as "12.30".
                Dim arrText() As String = {o.Sector, o.Industry, o.Impact.ToString("+0.00;-0.00;0.00"), o.Value.ToString("#,##0"), o.PMkt.ToString("0.00"),
                    o.Advances.ToString, o.Declines.ToString, o.NoChg.ToString}
                ' Only the impact follows its sign; advances always use the up colour, declines
                ' the down colour and the other columns the unchanged colour.
                Dim arrColor() As Color = {m_NoChgColor, m_NoChgColor, ChgColor(o.Impact), m_NoChgColor, m_NoChgColor, m_UpColor, m_DownColor, m_NoChgColor}
                For c As Integer = 1 To arrText.Length
                    oGridList.TextMatrix(r, c) = arrText(c - 1)
                    oGridList.ForeColorMatrix(r, c) = arrColor(c - 1)
                    oGridList.BackColorMatrix(r, c) = m_BgColor
                    ' Sector and industry are left-aligned, the numbers right-aligned.
                    oGridList.TextAlignMatrix(r, c) = If(c <= 2, StockGridList.TextAlign.LeftTextAlign, StockGridList.TextAlign.RightTextAlign)
                Next
            Next
            PictureBox1.Invalidate()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PaintAll", ex.Message)
        End Try
    End Sub

    ''' <summary>Left press on a sector drags it; right click gives the Open-With menu the row's sector.</summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseDown
        RaiseEvent Active()
        Try
            ' When the control is not loaded or the grid's OnMouseDown returns False, a right
            ' click still opens Open-With with an empty sector and nothing else happens.
            If Not bLoaded OrElse Not oGridList.OnMouseDown(e.X, e.Y) Then
                If e.Button = MouseButtons.Right Then RaiseEvent OpenWith("")
                Exit Sub
            End If
            ' The sector comes from the painted column 1; the header row gives an empty one.
            Dim strSector As String = If(oGridList.RowSel > 0, oGridList.TextMatrix(oGridList.RowSel, 1), "")
            If e.Button = MouseButtons.Right Then
                RaiseEvent OpenWith(strSector)
            ElseIf e.Button = MouseButtons.Left AndAlso strSector <> "" AndAlso oGridList.ColSel = 1 Then
                RaiseEvent Drag(strSector, oGridList.ForeColorMatrix(oGridList.RowSel, 1))
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDown", ex.Message)
        End Try
    End Sub

    ''' <summary>Gives the host the row's sector with the clicked row and column.</summary>
    Private Sub PictureBox1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.DoubleClick
        ' The bound check keeps the header and any row past the list out; the sector sent is taken
        ' from the list, which matches column 1.
        If bLoaded AndAlso oGridList.RowSel > 0 AndAlso oGridList.RowSel <= lstRows.Count Then
            RaiseEvent DoubleClickColumn(lstRows(oGridList.RowSel - 1).Sector, oGridList.RowSel, oGridList.ColSel)
        End If
    End Sub

    Private Sub oGridList_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver
        ' Only header cells report, and they report the column's header text.
        If Row = 0 AndAlso Col > 0 Then RaiseEvent MouseOverColumn(oGridList.TextMatrix(CInt(Row), CInt(Col)))
    End Sub

    Private Sub oGridList_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridList.MouseLeave
        RaiseEvent MouseLeaveColumn(False)
    End Sub

    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.Resize
        If Not bLoaded Then Exit Sub
        ' Every column gets the same share, with a floor of 400 pixels of total width.
        For c As Integer = 1 To arrColumns.Length
            oGridList.ColumnWidth(c) = Math.Max(PictureBox1.Width, 400) \ arrColumns.Length
        Next
        PictureBox1.Invalidate()
    End Sub

    Private Sub wcImpactBySector_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseWheel
        ' The wheel goes to the grid to scroll.
        oGridList.OnMouseWheel(sender, e)
    End Sub

End Class

''' <summary>One sector's impact on the index.</summary>
Public Class clsSectorImpact
    ''' <summary>
    ''' Built from one reply row; the three counts are whole numbers.
    ''' </summary>
    Public Sector As String = ""
    Public Industry As String = ""
    Public Impact, Value, PMkt As Double
    Public Advances, Declines, NoChg As Integer
End Class
