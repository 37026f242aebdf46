' Fetches, for one group of stock symbols, each symbol's return or NVDR net value over a period
' from a web service, and shows the result as a list and a horizontal bar graph, largest first.
' Choices from the combo boxes and date pickers are copied into the public fields SymbolGroup,
' Symbol, Period, GraphType, Mode, StartDate and EndDate. GetWebService builds the request from
' those fields, the completion handler parses the reply into lstRows, and ShowData sorts those
' rows and fills the grid before the paint handler draws the bars. The host fills the symbol
' lists, sector lists and support flags, then calls LoadControlReturnAnalysis. After that, DataIn
' patches rows in Realtime mode and the timer asks again in Refresh mode.
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.WebService.wsRef

''' <summary>
''' Return Analysis: the return of each symbol of a group (a host list, or a sector or industry by
''' name; "ALL SECTOR" gives the sector indexes) over a period (1 day, 1 week, 1, 3 or 6 months
''' back, or StartDate to EndDate in Fixed mode), or its NVDR net buying (GraphType NVDR), from
''' Cmd 0176, listed and graphed largest first. In Realtime mode the broadcast keeps the last
''' prices (LE) and sector indexes (SI) live; in Refresh mode the group is asked for every minute.
''' </summary>
Public Class wcReturnAnalysis
    Inherits UserControl

    Public Enum enumMode
        Realtime
        Refresh
        Fixed
    End Enum

    Public Event Activated()
    Public Event DoubleClickGraph(ByVal Symbol As String)
    ''' <summary>
    ''' Both LoadComplete and StartGetWs pass the group key as Symbol and always pass "SET" as
    ''' TypeSymbol.
    ''' </summary>
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)

    ''' <summary>
    ''' Indexes 0 to 4 of the period box stand for Period 1 to 5. Index 5, Custom, switches to Fixed
    ''' mode.
    ''' </summary>
    Public Const PeriodNames As String = "1 Day,1 Week,1 Month,3 Months,6 Months,Custom"

    ''' <summary>The host's symbol lists, one a group.</summary>
    Public SymbolSETList, SymbolSET50List, SymbolSET100List, SymbolMAIList, SymbolWARRANTList, SymbolDRList, SymbolDRxList As New List(Of String)
    Public SymbolETFList, SymbolLI_ETFList, SymbolsSETList, SymbolDWList, SymbolSETHDList, SymbolSETCLMVList, SymbolSETTHSIList As New List(Of String)
    Public SymbolSET50FFList, SymbolSET100FFList As New List(Of String)
    ''' <summary>Sector names ("ALL SECTOR" first) and industry names, of the Sector and Industry groups.</summary>
    Public SectorList, IndustryList As New List(Of String)
    ''' <summary>"Name;Id|Name;Id...": a sector's Id is its place (from 1) in the SI broadcast.</summary>
    Public MainSectorList As String = ""
    ''' <summary>
    ''' Supported and GroupName read these flags and names to decide which groups appear in the
    ''' group box and what they are called.
    ''' </summary>
    Public bIsBuddhist, IsSupportDRGroup, SupportSETWB, IsSupportSETTHSIChangeName, IsSupportSET50FF, IsSupportSET100FF As Boolean
    Public SETTHSIUseName As String = "SETTHSI"
    Public SET50FFUseName As String = "SET50FF"
    Public SET100FFUseName As String = "SET100FF"
    ''' <summary>Adds the day's volume and value to the list.</summary>
    Public DisplayVolume As Boolean

    Public UpColor As Color = Color.Lime
    Public DownColor As Color = Color.Red
    Public NormalColor As Color = Color.White
    Public VolumeColor As Color = Color.Yellow
    Public ValueColor As Color = Color.Cyan
    Public BgComboBoxColor, FontComboBoxColor, BgToolStripColor, FontToolStripColor As Color

    ''' <summary>The group shown: its type, and its name for a sector or industry.</summary>
    Public SymbolGroup As enumSymbolGroupType = enumSymbolGroupType.SET
    Public Symbol As String = ""
    Public GraphType As enumGraphType = enumGraphType.Tickers
    ''' <summary>1 to 5: 1 day, 1 week, 1 month, 3 months, 6 months back.</summary>
    Public Period As Integer = 1
    Public Mode As enumMode = enumMode.Realtime
    ''' <summary>The first and last day (yyyy-MM-dd) of the returns shown; asked for in Fixed mode.</summary>
    Public StartDate As String = ""
    Public EndDate As String = ""
    ''' <summary>The choices the host loads with, kept as they were.</summary>
    Public SymbolGroupTemp As enumSymbolGroupType
    Public SymbolTemp As String = ""
    Public PeriodTemp As Integer

    ''' <summary>A row of the reply: name, base, last, NVDR net value, volume, value.</summary>
    Private Class clsRow
        Public Name As String
        Public Base, Last, Nvdr, Volume, Value As Double

        ''' <summary>
        ''' The percent change from Base to Last, with 0 when Base is 0. For example, Base 10 and
        ''' Last 11 give (11 - 10) * 100 / 10 = 10. Because Base is never changed by live data, only
        ''' Last moves the return.
        ''' </summary>
        Public ReadOnly Property PChg As Double
            Get
                Return If(Base = 0, 0, (Last - Base) * 100 / Base)
            End Get
        End Property
    End Class

    Private WithEvents cboGroup As New ComboBox With {.Width = 90, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private WithEvents ComboBox_AutoComplete As New ComboBox With {.Width = 110, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private WithEvents cboPeriod As New ComboBox With {.Width = 80, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private WithEvents cboGraphType As New ComboBox With {.Width = 70, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private WithEvents dtpStart As New DateTimePicker With {.Width = 100, .Format = DateTimePickerFormat.Short}
    Private WithEvents dtpEnd As New DateTimePicker With {.Width = 100, .Format = DateTimePickerFormat.Short}
    Private ReadOnly lblNote As New Label With {.AutoSize = True, .ForeColor = Color.Red}
    Private WithEvents gridData As New DataGridView With {.Dock = DockStyle.Left, .Width = 330, .ReadOnly = True, .RowHeadersVisible = False,
        .AllowUserToAddRows = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
    Private WithEvents PictureBox1 As New PictureBox With {.Dock = DockStyle.Fill, .BackColor = Color.Black}
    Private WithEvents tmRefresh As New Timer With {.Interval = 60000}
    Private WithEvents WebServices As New Service()
    Private ReadOnly oMsg As New Message
    Private m_KeyAuth As String = ""
    Private m_URL As String = ""
    Private m_FontName As String = "Tahoma"
    Private m_FontSize As Integer = 9
    ''' <summary>
    ''' This is true while the code itself sets the choices. It stops dtp_ValueChanged and
    ''' Choice_SelectionChangeCommitted from asking the server again in the middle of that update.
    ''' </summary>
    Private bSetting As Boolean
    ''' <summary>
    ''' The last request string. It doubles as the request's user state, so a reply can be matched
    ''' to the newest request.
    ''' </summary>
    Private strAsked As String = ""
    ''' <summary>The rows shown, in their order, and the bars as drawn.</summary>
    Private lstRows As New List(Of clsRow)
    Private ReadOnly lstBars As New List(Of RectangleF)

    Public Sub New()
        Dim pnlTop As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 28, .WrapContents = False}
        ' The controls are added Fill first and Top last. Docking lays out the last-added control
        ' first, so the panel takes the top, the grid the left, and the picture the remaining
        ' space.
        pnlTop.Controls.AddRange({cboGroup, ComboBox_AutoComplete, cboPeriod, dtpStart, dtpEnd, cboGraphType, lblNote})
        Controls.Add(PictureBox1)
        Controls.Add(gridData)
        Controls.Add(pnlTop)
        cboPeriod.Items.AddRange(PeriodNames.Split(","c))
        ' The items are the enum names in declaration order, so an item's index equals the enum
        ' value that ShowChoices and Choice_SelectionChangeCommitted convert to and from.
        cboGraphType.Items.AddRange([Enum].GetNames(GetType(enumGraphType)))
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

    Public Property URL() As String
        Get
            Return m_URL
        End Get
        Set(ByVal value As String)
            m_URL = value
            ' The service object keeps its own URL, so setting this property also retargets the
            ' requests.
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

    Public Property BgColor() As Color
        Get
            Return PictureBox1.BackColor
        End Get
        Set(ByVal value As Color)
            PictureBox1.BackColor = value
            gridData.BackgroundColor = value
            gridData.DefaultCellStyle.BackColor = value
        End Set
    End Property

    Public Property GridColor() As Color
        Get
            Return gridData.GridColor
        End Get
        Set(ByVal value As Color)
            gridData.GridColor = value
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            m_FontName = value
            gridData.Font = New Font(m_FontName, m_FontSize)
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            m_FontSize = value
            gridData.Font = New Font(m_FontName, m_FontSize)
        End Set
    End Property
#End Region

    ''' <summary>The group names of the list, those the host supports; the FF and THSI groups under the host's names.</summary>
    Private Function GroupName(ByVal oGroup As enumSymbolGroupType) As String
        Select Case oGroup
            ' Uses the host's alternative name only when IsSupportSETTHSIChangeName is set.
            ' Choice_SelectionChangeCommitted maps the selected text back through this function,
            ' so the two must stay consistent.
            Case enumSymbolGroupType.SETTHSI : Return If(IsSupportSETTHSIChangeName, SETTHSIUseName, "SETTHSI")
            Case enumSymbolGroupType.SET50FF : Return SET50FFUseName
            Case enumSymbolGroupType.SET100FF : Return SET100FFUseName
            Case enumSymbolGroupType.SETNoDW : Return "SET(NO DW)"
            Case enumSymbolGroupType.LI_ETF : Return "L&I ETF"
            Case Else : Return oGroup.ToString
        End Select
    End Function

    Private Function Supported(ByVal oGroup As enumSymbolGroupType) As Boolean
        Select Case oGroup
            ' DR, DRX, ETF and LI_ETF all share the single DR-group flag. Groups not listed here,
            ' including Sector and Industry, are always offered.
            Case enumSymbolGroupType.DR, enumSymbolGroupType.DRX, enumSymbolGroupType.ETF, enumSymbolGroupType.LI_ETF : Return IsSupportDRGroup
            Case enumSymbolGroupType.SETWB : Return SupportSETWB
            Case enumSymbolGroupType.SET50FF : Return IsSupportSET50FF
            Case enumSymbolGroupType.SET100FF : Return IsSupportSET100FF
            Case Else : Return True
        End Select
    End Function

    ''' <summary>The symbols of a list group; Nothing for a sector or industry, whose members the server knows.</summary>
    Private Function GroupSymbols() As List(Of String)
        Select Case SymbolGroup
            Case enumSymbolGroupType.SET : Return SymbolSETList
            Case enumSymbolGroupType.SET50 : Return SymbolSET50List
            Case enumSymbolGroupType.SET100 : Return SymbolSET100List
            Case enumSymbolGroupType.MAI : Return SymbolMAIList
            Case enumSymbolGroupType.SETHD : Return SymbolSETHDList
            ' SET minus the DW symbols. Except also drops duplicates, and the result is a new list
            ' rather than the host's own list.
            Case enumSymbolGroupType.SETNoDW : Return SymbolSETList.Except(SymbolDWList).ToList
            Case enumSymbolGroupType.DW : Return SymbolDWList
            Case enumSymbolGroupType.SSET : Return SymbolsSETList
            Case enumSymbolGroupType.SETCLMV : Return SymbolSETCLMVList
            Case enumSymbolGroupType.SETTHSI : Return SymbolSETTHSIList
            ' SET plus the warrant list, without duplicates, as a new list.
            Case enumSymbolGroupType.SETWB : Return SymbolSETList.Union(SymbolWARRANTList).ToList
            Case enumSymbolGroupType.DR : Return SymbolDRList
            Case enumSymbolGroupType.DRX : Return SymbolDRxList
            Case enumSymbolGroupType.ETF : Return SymbolETFList
            Case enumSymbolGroupType.LI_ETF : Return SymbolLI_ETFList
            Case enumSymbolGroupType.SET50FF : Return SymbolSET50FFList
            Case enumSymbolGroupType.SET100FF : Return SymbolSET100FFList
            Case Else : Return Nothing
        End Select
    End Function

    ''' <summary>Puts the choices in the lists and asks for the group.</summary>
    Public Sub LoadControlReturnAnalysis()
        ' The flag covers ShowChoices, whose date-picker assignments would otherwise raise
        ' ValueChanged and fire extra requests before the first one is made.
        bSetting = True
        cboGroup.Items.Clear()
        ' Walks the enum in declaration order, so the group box follows the enum's order, skipping
        ' unsupported groups.
        For Each oGroup As enumSymbolGroupType In [Enum].GetValues(GetType(enumSymbolGroupType))
            If Supported(oGroup) Then cboGroup.Items.Add(GroupName(oGroup))
        Next
        ShowChoices()
        bSetting = False
        GetWebService()
    End Sub

    Private Sub ShowChoices()
        cboGroup.SelectedItem = GroupName(SymbolGroup)
        ComboBox_AutoComplete.Items.Clear()
        ' Only Sector and Industry fill the name box. For every other group the box stays empty
        ' and disabled.
        If SymbolGroup = enumSymbolGroupType.Sector Then ComboBox_AutoComplete.Items.AddRange(SectorList.ToArray)
        If SymbolGroup = enumSymbolGroupType.Industry Then ComboBox_AutoComplete.Items.AddRange(IndustryList.ToArray)
        ComboBox_AutoComplete.Enabled = ComboBox_AutoComplete.Items.Count > 0
        ' A name not in the new list falls back to the first entry. For Sector, that entry is "ALL
        ' SECTOR". Groups without names have Symbol cleared.
        If ComboBox_AutoComplete.Enabled AndAlso Not ComboBox_AutoComplete.Items.Contains(Symbol) Then Symbol = CStr(ComboBox_AutoComplete.Items(0))
        If Not ComboBox_AutoComplete.Enabled Then Symbol = ""
        ComboBox_AutoComplete.SelectedItem = Symbol
        ' Fixed mode selects Custom (index 5). Otherwise Period is clamped to 1..5 and shifted to
        ' an index, so Period 0 selects index 0 and Period 9 selects index 4.
        cboPeriod.SelectedIndex = If(Mode = enumMode.Fixed, 5, Math.Min(Math.Max(Period, 1), 5) - 1)
        cboGraphType.SelectedIndex = CInt(GraphType)
        dtpStart.Visible = Mode = enumMode.Fixed
        dtpEnd.Visible = Mode = enumMode.Fixed
        Dim dtm As Date
        ' Only well-formed yyyy-MM-dd strings move the pickers. An empty or malformed date leaves
        ' a picker at its current value.
        If Date.TryParseExact(StartDate, "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dtm) Then dtpStart.Value = dtm
        If Date.TryParseExact(EndDate, "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dtm) Then dtpEnd.Value = dtm
        ' The one-minute timer runs only in Refresh mode. Each change of choice re-evaluates it
        ' here.
        tmRefresh.Enabled = Mode = enumMode.Refresh
    End Sub

    ''' <summary>Space: the name box (or the group box) takes the keys.</summary>
    Public Sub OnSpaceBar()
        ' A disabled name box (any non-sector, non-industry group) sends focus to the group box
        ' instead.
        If ComboBox_AutoComplete.Enabled Then ComboBox_AutoComplete.Focus() Else cboGroup.Focus()
    End Sub

    ''' <summary>Esc: a name chosen in the list but not asked for goes back to the name shown.</summary>
    Public Sub OnEsc()
        If ComboBox_AutoComplete.Enabled Then ComboBox_AutoComplete.SelectedItem = Symbol
    End Sub

    ''' <summary>The group's key: the sector or industry name, else the group's name.</summary>
    Private Function GroupKey() As String
        Return If(SymbolGroup = enumSymbolGroupType.Sector OrElse SymbolGroup = enumSymbolGroupType.Industry, Symbol, GroupName(SymbolGroup))
    End Function

    ''' <summary>Asks for the returns of the group; in Fixed mode a start after the end asks nothing.</summary>
    Private Sub GetWebService()
        Try
            Dim intPeriod As Integer = Period
            If Mode = enumMode.Fixed Then
                ' Empty dates default to one month before today and today.
                If StartDate = "" Then StartDate = Date.Today.AddMonths(-1).ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
                If EndDate = "" Then EndDate = Date.Today.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
                ' Ordinal comparison is enough because yyyy-MM-dd strings sort in date order. For
                ' example, "2020-03-01" compares greater than "2020-02-28".
                If String.CompareOrdinal(StartDate, EndDate) > 0 Then
                    lblNote.Text = "Invalid date range"
                    Exit Sub
                End If
                ' Period 0 tells the request to use the explicit dates instead of a look-back
                ' period.
                intPeriod = 0
            End If
            lblNote.Text = ""
            Dim lstSymbols As List(Of String) = GroupSymbols()
            ' The format is key|symbols|period|start|end. For example, SET50 with Period 2 gives
            ' "SET50|<comma-joined symbols>|2|<start>|<end>". Sector and Industry send an empty
            ' symbol part. StartDate and EndDate also go out in non-Fixed modes, carrying whatever
            ' the last reply stored.
            strAsked = GroupKey() & "|" & If(lstSymbols Is Nothing, "", String.Join(",", lstSymbols)) & "|" & intPeriod & "|" & StartDate & "|" & EndDate
            RaiseEvent StartGetWs(GroupKey(), "SET")
            ' The request string is also passed as the user state, which lets the completion
            ' handler ignore replies to older requests.
            WebServices.ReturnValueAsync(m_KeyAuth, "0176", strAsked, strAsked)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("GetWebService", ex.Message)
        End Try
    End Sub

    ''' <summary>Reply of Cmd 0176: "start;end#rows", rows "|"-separated, "name;base;last;NVDR net value;volume;value".</summary>
    Private Sub WebServices_ReturnValueCompleted(ByVal sender As Object, ByVal e As ReturnValueCompletedEventArgs) Handles WebServices.ReturnValueCompleted
        Try
            ' Failed calls and replies whose user state no longer equals strAsked are dropped
            ' without touching the rows. This keeps a slow, superseded reply from overwriting a
            ' newer one.
            If e.Error IsNot Nothing OrElse CStr(e.UserState) <> strAsked Then Exit Sub
            lstRows.Clear()
            Dim arrParts As String() = e.Result.Split("#"c)
            ' A reply that does not split into exactly two parts on "#", or that starts with
            ' WS_ERROR, leaves the list empty. ShowData then shows nothing.
            If arrParts.Length = 2 AndAlso Not e.Result.StartsWith("WS_ERROR") Then
                ' The server's start and end dates replace the fields, so the pickers show the
                ' period actually used the next time ShowChoices runs.
                StartDate = arrParts(0).Split(";"c)(0)
                EndDate = arrParts(0).Split(";"c)(1)
                For Each strRow As String In arrParts(1).Split({"|"c}, StringSplitOptions.RemoveEmptyEntries)
                    Dim f As String() = strRow.Split(";"c)
                    ' Rows with fewer than six fields are skipped. Val turns a non-numeric field
                    ' into 0 rather than failing.
                    If f.Length < 6 Then Continue For
                    lstRows.Add(New clsRow With {.Name = f(0), .Base = Val(f(1)), .Last = Val(f(2)), .Nvdr = Val(f(3)), .Volume = Val(f(4)), .Value = Val(f(5))})
                Next
            End If
            ShowData()
            RaiseEvent LoadComplete(GroupKey(), "SET")
        Catch ex As Exception
            RaiseEvent SendErrorMsg("WebServices_ReturnValueCompleted", ex.Message)
        End Try
    End Sub

    ''' <summary>What a row's bar shows: its return in percent, or its NVDR net value in million baht.</summary>
    Private Function Shown(ByVal oRow As clsRow) As Double
        ' NVDR values are divided by one million. For example, 25,000,000 is shown as 25.00.
        Return If(GraphType = enumGraphType.NVDR, oRow.Nvdr / 1000000, oRow.PChg)
    End Function

    ''' <summary>The list, largest first, and its graph.</summary>
    Private Sub ShowData()
        ' The list is re-sorted on every call, including each live update, so rows can change
        ' places as prices move. Both the grid and the bars follow this order.
        lstRows = lstRows.OrderByDescending(Function(r) Shown(r)).ToList
        gridData.Columns.Clear()
        gridData.DefaultCellStyle.ForeColor = NormalColor
        ' The columns are rebuilt every time because the second header depends on GraphType and
        ' the last two on DisplayVolume.
        Dim lstNames As New List(Of String) From {"Symbol", If(GraphType = enumGraphType.NVDR, "NVDR Net (MB)", "% Return"), "Last", "Base"}
        If DisplayVolume Then lstNames.AddRange({"Volume", "Value(K฿)"})
        For Each strName As String In lstNames
            gridData.Columns.Add(strName, strName)
            ' Column sorting is turned off so the grid keeps the largest-first order of lstRows.
            gridData.Columns(gridData.Columns.Count - 1).SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        For Each oRow As clsRow In lstRows
            Dim arrCells As Object() = {oRow.Name, Shown(oRow).ToString("#,##0.00"), oRow.Last.ToString("#,##0.00"), oRow.Base.ToString("#,##0.00"), oRow.Volume.ToString("#,##0"), oRow.Value.ToString("#,##0")}
            ' Each row always builds all six cells, and Take keeps only as many as there are
            ' columns, so Volume and Value are dropped when DisplayVolume is off.
            gridData.Rows.Add(arrCells.Take(lstNames.Count).ToArray)
            With gridData.Rows(gridData.Rows.Count - 1)
                .Cells(1).Style.ForeColor = If(Shown(oRow) < 0, DownColor, If(Shown(oRow) > 0, UpColor, NormalColor))
                ' In a single-line If both colon-separated assignments are conditional, so cells 4
                ' and 5 are only touched when they exist.
                If DisplayVolume Then .Cells(4).Style.ForeColor = VolumeColor : .Cells(5).Style.ForeColor = ValueColor
            End With
        Next
        PictureBox1.Invalidate()
    End Sub

    ''' <summary>A horizontal bar a row, from a zero line, labelled with the name and the value.</summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles PictureBox1.Paint
        lstBars.Clear()
        If lstRows.Count = 0 Then Exit Sub
        ' dblMax starts at 0.01 and dblMin at 0, so the scale always includes zero and the range
        ' is never zero. With all values equal to 0 the range is 0.01 and every bar has zero
        ' width.
        Dim dblMax As Double = 0.01, dblMin As Double = 0
        For Each oRow As clsRow In lstRows
            dblMax = Math.Max(dblMax, Shown(oRow)) : dblMin = Math.Min(dblMin, Shown(oRow))
        Next
        ' 70 pixels are kept on each side for labels. Rows are at most 20 pixels high and shrink
        ' to fit. For example, a height of 410 with 40 rows gives (410 - 10) / 40 = 10 pixels per
        ' row.
        Dim sngWidth As Single = PictureBox1.Width - 140, sngHeight As Single = CSng(Math.Min(20, (PictureBox1.Height - 10) / lstRows.Count))
        ' The zero line sits in proportion to the negative share of the range. For example, values
        ' from -2 to 5 with sngWidth 700 put zero at 70 + 700 * 2 / 7 = 270.
        Dim sngZero As Single = CSng(70 + sngWidth * -dblMin / (dblMax - dblMin))
        Using oFont As New Font(m_FontName, 7), oText As New SolidBrush(NormalColor)
            For i As Integer = 0 To lstRows.Count - 1
                Dim dbl As Double = Shown(lstRows(i))
                ' Bars use the same scale as the zero line. In the example above, 5 draws 500
                ' pixels right of 270 and -2 draws 200 pixels left of it, so all bars fit between
                ' 70 and 770.
                Dim sngBar As Single = CSng(sngWidth * Math.Abs(dbl) / (dblMax - dblMin))
                Dim oRect As New RectangleF(If(dbl >= 0, sngZero, sngZero - sngBar), 5 + i * sngHeight, sngBar, sngHeight - 3)
                ' Each bar is stored at the index of its row, so RowAt can map a click back to
                ' lstRows.
                lstBars.Add(oRect)
                Using oBrush As New SolidBrush(If(dbl < 0, DownColor, UpColor))
                    e.Graphics.FillRectangle(oBrush, oRect)
                End Using
                e.Graphics.DrawString(lstRows(i).Name, oFont, oText, 2, oRect.Top)
                ' A value label goes just right of a positive bar and about 40 pixels left of a
                ' negative bar's start.
                e.Graphics.DrawString(dbl.ToString("0.00"), oFont, oText, If(dbl >= 0, oRect.Right + 2, oRect.Left - 40), oRect.Top)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Live messages: LE keeps a listed symbol's last price, volume and value (Realtime mode); SI
    ''' keeps the sector indexes of "ALL SECTOR", each read at its place of MainSectorList.
    ''' </summary>
    Public Sub DataIn(ByVal strText As String)
        Try
            ' Live messages are ignored outside Realtime mode and before any rows have arrived.
            ' Refresh and Fixed modes rely on the server data alone.
            If Mode <> enumMode.Realtime OrElse lstRows.Count = 0 Then Exit Sub
            oMsg.DataInMsg(strText)
            Select Case oMsg.MsgType
                Case "LE"
                    Dim oRow As clsRow = lstRows.Find(Function(r) r.Name = oMsg.GetValue(Message.SET_LE.Share))
                    ' Symbols that are not listed and prices of zero or less are ignored. Volume
                    ' and value below are updated only when positive, so an empty field keeps the
                    ' previous figures.
                    If oRow Is Nothing OrElse Val(oMsg.GetValue(Message.SET_LE.ExcPrice)) <= 0 Then Exit Sub
                    oRow.Last = Val(oMsg.GetValue(Message.SET_LE.ExcPrice))
                    If Val(oMsg.GetValue(Message.SET_LE.AccVolume)) > 0 Then oRow.Volume = Val(oMsg.GetValue(Message.SET_LE.AccVolume))
                    If Val(oMsg.GetValue(Message.SET_LE.AccValue)) > 0 Then oRow.Value = Val(oMsg.GetValue(Message.SET_LE.AccValue))
                Case "SI"
                    ' Sector indexes are applied only when the list shows the sector indexes
                    ' themselves, which is the "ALL SECTOR" choice.
                    If Symbol <> "ALL SECTOR" Then Exit Sub
                    For Each strSector As String In MainSectorList.Split("|"c)
                        Dim f As String() = strSector.Split(";"c)
                        ' Entries that do not split into exactly Name;Id match no row and are
                        ' skipped before f(1) is read.
                        Dim oRow As clsRow = lstRows.Find(Function(r) f.Length = 2 AndAlso r.Name = f(0))
                        ' The Id counts from 1 and must be within the message's field count. Id 3,
                        ' for example, reads field index 2.
                        If oRow Is Nothing OrElse Val(f(1)) < 1 OrElse Val(f(1)) > oMsg.GetFieldCount Then Continue For
                        If Val(oMsg.GetValue(CInt(f(1)) - 1)) > 0 Then oRow.Last = Val(oMsg.GetValue(CInt(f(1)) - 1))
                    Next
                Case Else
                    Exit Sub
            End Select
            ' Rows that changed get re-sorted and redrawn. Messages of other types leave earlier
            ' through Case Else, before reaching this line.
            ShowData()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("DataIn", ex.Message)
        End Try
    End Sub

    ''' <summary>The row under the mouse: its bar on the graph or its line of the list; Nothing elsewhere.</summary>
    Private Function RowAt(ByVal sender As Object, ByVal e As MouseEventArgs) As String
        If sender Is gridData Then
            ' HitTest returns a row index of -1 for the header or for empty space, which yields
            ' Nothing.
            Dim intRow As Integer = gridData.HitTest(e.X, e.Y).RowIndex
            Return If(intRow >= 0, CStr(gridData.Rows(intRow).Cells(0).Value), Nothing)
        End If
        For i As Integer = 0 To lstBars.Count - 1
            ' Bars are matched by height only, so a click anywhere across a bar's row counts. The
            ' index guard covers lstRows changing before the next paint rebuilds lstBars.
            If e.Y >= lstBars(i).Top AndAlso e.Y <= lstBars(i).Bottom AndAlso i < lstRows.Count Then Return lstRows(i).Name
        Next
        Return Nothing
    End Function

    Private Sub Graph_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseDown, gridData.MouseDown
        ' Activated is raised on every click, even when no row is hit.
        RaiseEvent Activated()
        Dim strName As String = RowAt(sender, e)
        If strName IsNot Nothing Then RaiseEvent OpenWith(strName)
    End Sub

    Private Sub Graph_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseDoubleClick, gridData.MouseDoubleClick
        Dim strName As String = RowAt(sender, e)
        If strName IsNot Nothing Then RaiseEvent DoubleClickGraph(strName)
    End Sub

    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.Resize
        ' The bar widths and row heights depend on the picture's size, so a resize needs a full
        ' redraw.
        PictureBox1.Invalidate()
    End Sub

    ''' <summary>A new choice of group, name, period or graph is asked for (period 1 live, others refreshed).</summary>
    Private Sub Choice_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles cboGroup.SelectionChangeCommitted,
        ComboBox_AutoComplete.SelectionChangeCommitted, cboPeriod.SelectionChangeCommitted, cboGraphType.SelectionChangeCommitted
        If bSetting Then Exit Sub
        For Each oGroup As enumSymbolGroupType In [Enum].GetValues(GetType(enumSymbolGroupType))
            ' The selected text is mapped back to its enum value through GroupName. A name that
            ' matches no group leaves SymbolGroup unchanged.
            If GroupName(oGroup) = CStr(cboGroup.SelectedItem) Then SymbolGroup = oGroup
        Next
        ' The name is read before ShowChoices runs. When the group changes, ShowChoices may
        ' replace it with the new list's first entry or with an empty string.
        If ComboBox_AutoComplete.SelectedItem IsNot Nothing Then Symbol = CStr(ComboBox_AutoComplete.SelectedItem)
        GraphType = CType(cboGraphType.SelectedIndex, enumGraphType)
        If cboPeriod.SelectedIndex = 5 Then
            Mode = enumMode.Fixed
        Else
            Period = cboPeriod.SelectedIndex + 1
            ' Period 1 runs in Realtime mode with live updates. Periods 2 to 5 use Refresh mode,
            ' asking again every minute.
            Mode = If(Period = 1, enumMode.Realtime, enumMode.Refresh)
        End If
        bSetting = True
        ShowChoices()
        bSetting = False
        GetWebService()
    End Sub

    Private Sub dtp_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dtpStart.ValueChanged, dtpEnd.ValueChanged
        ' The pickers are visible only in Fixed mode. This guard also blocks the ValueChanged
        ' events raised while ShowChoices sets the dates.
        If bSetting OrElse Mode <> enumMode.Fixed Then Exit Sub
        ' Both dates are read from the pickers on either change, so they are always sent as a
        ' pair. A start after the end is caught in GetWebService.
        StartDate = dtpStart.Value.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
        EndDate = dtpEnd.Value.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
        GetWebService()
    End Sub

    Private Sub tmRefresh_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmRefresh.Tick
        ' Each tick repeats the current request. A new request string also makes any reply still
        ' pending be ignored.
        GetWebService()
    End Sub

End Class
