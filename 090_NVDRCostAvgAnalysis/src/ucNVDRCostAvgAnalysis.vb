' Asks the web service for per-symbol NVDR cost figures, fills a grid from the reply, then keeps
' the Last and % Diff cells moving as LE messages arrive through DataIn. GetWebService builds one
' request text from the mode, symbol list, both dates and the day count, stores it in strAsked and
' also passes it as the async user state, so the completion handler drops any reply that no longer
' matches the latest request. Period edits go through ApplyPeriod, which checks them before asking
' again; adding a symbol or pressing Delete on a row changes lstSymbols and asks again. dictCost
' is refilled on every reply and read by ShowLast for both reply rows and live trades. LoadControl
' has to run once the host has set the properties, and period edits are ignored until it does.
Imports System.Globalization
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.WebService.wsRef

''' <summary>
''' The average cost of foreign investors' NVDR trading per stock (Cmd 0179): for the chosen
''' symbols (all NVDR stocks when none), the average buy and sell prices and the net cost
''' (net value / net volume) over a date range (mode 1) or the last N trading days (mode 2),
''' beside the last price, kept live from LE. Row 1 is the header; the symbol is in column 2.
''' </summary>
Public Class ucNVDRCostAvgAnalysis
    Inherits UserControl

    Public Event Activated()
    Public Event Disableloading()
    Public Event EnableLoading()
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer)
    Public Event Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
    Public Event ItemChange(ByVal DateBefor As String, ByVal DateAfter As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)

    ''' <summary>
    ''' The order matters, because cells are reached by index: 1 is the symbol, 2 is Last, 4 is %
    ''' Diff, 7 is net volume and 8 is net value.
    ''' </summary>
    Public Const ColumnNames As String = "No.;Symbol;Last;NVDR Cost;% Diff;Avg Buy;Avg Sell;Net Volume;Net Value (M)"

    Public FontHeaderColor, HeadBgColor, ValueColor, VolumeColor, CeilingColor, FloorColor, FlashColor As Color
    Public UpColor As Color = Color.Lime
    Public DownColor As Color = Color.Red
    Public NoChgColor As Color = Color.Yellow
    Public Flash As Boolean
    Public AutoComplete As Boolean = True
    ''' <summary>
    ''' Dates in the boxes are shown with 543 added to the year and parsed back by subtracting it,
    ''' while m_StartDate, m_EndDate and the request stay in the Gregorian year.
    ''' </summary>
    Public IsBuddhistYear As Boolean
    ''' <summary>The longest date range (days) that may be asked for; 0 = no limit.</summary>
    Public LimitDay As Integer
    ''' <summary>
    ''' The day count for mode 2; it is sent with every request whatever the mode.
    ''' </summary>
    Public PreviousDay As Integer = 5
    ''' <summary>
    ''' 1 is the date range and 2 is previous days; the mode box index is always ModeType - 1.
    ''' </summary>
    Public ModeType As Integer = 1

    Public ReadOnly ToolStrip_1 As New ToolStrip With {.Dock = DockStyle.Top}
    Public WithEvents ComboBoxAutoComplete As New ComboBox With {.Width = 90}
    Public WithEvents ComboBoxModeType As New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Public WithEvents TextBoxDay As New ToolStripTextBox With {.Width = 40}
    Public WithEvents TextBoxDateStart As New ToolStripTextBox With {.Width = 90}
    Public WithEvents TextBoxDateEnd As New ToolStripTextBox With {.Width = 90}
    Private WithEvents gridCost As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .RowHeadersVisible = False,
        .AllowUserToAddRows = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
    Private WithEvents WebServices As New Service()
    Private ReadOnly oMsg As New Message
    ''' <summary>
    ''' Upper case and without duplicates when filled through SymbolData or AddSymbol; when empty,
    ''' the request carries an empty symbol field.
    ''' </summary>
    Private ReadOnly lstSymbols As New List(Of String)
    ''' <summary>Net cost of each symbol shown, for the live % diff.</summary>
    Private ReadOnly dictCost As New Dictionary(Of String, Double)
    Private m_KeyAuth As String = ""
    Private m_URL As String = ""
    Private m_StartDate As Date = Date.Today.AddDays(-5)
    Private m_EndDate As Date = Date.Today
    Private m_FontName As String = "Tahoma"
    Private m_FontSize As Integer = 9
    Private bLoaded As Boolean
    ''' <summary>
    ''' The last request text, which each reply's user state must equal to be drawn.
    ''' </summary>
    Private strAsked As String = ""

    Public Sub New()
        For Each strName As String In ColumnNames.Split(";"c)
            ' The column name is the header with its spaces removed, so "NVDR Cost" becomes
            ' "NVDRCost".
            gridCost.Columns.Add(strName.Replace(" ", ""), strName)
        Next
        ComboBoxModeType.Items.AddRange({"Date", "Previous Day"})
        ' Mono sizes a hosted text box to its text when the strip is laid out (1 pixel wide), so the width is kept as its minimum.
        For Each oBox As ToolStripTextBox In {TextBoxDateStart, TextBoxDateEnd, TextBoxDay}
            oBox.TextBox.MinimumSize = oBox.Size
        Next
        ' The symbol box is a plain ComboBox, so it is wrapped in a ToolStripControlHost to sit on
        ' the strip.
        ToolStrip_1.Items.AddRange({New ToolStripControlHost(ComboBoxAutoComplete), ComboBoxModeType, TextBoxDateStart, TextBoxDateEnd, TextBoxDay})
        Controls.Add(gridCost)
        ' The strip is added after the grid so it docks first, and the filled grid takes only the
        ' space below it.
        Controls.Add(ToolStrip_1)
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
            ' The service is pointed at the new address at once; KeyAuth is only stored and goes
            ' with each request.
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
    Public Property BgColor() As Color
        Get
            Return gridCost.DefaultCellStyle.BackColor
        End Get
        Set(ByVal value As Color)
            gridCost.DefaultCellStyle.BackColor = value
            gridCost.BackgroundColor = value
        End Set
    End Property

    Public Property GridColor() As Color
        Get
            Return gridCost.GridColor
        End Get
        Set(ByVal value As Color)
            gridCost.GridColor = value
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            m_FontName = value
            ' A new Font is built from both stored values, so changing the name keeps the size and
            ' the other way round.
            gridCost.Font = New Font(m_FontName, m_FontSize)
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            m_FontSize = value
            gridCost.Font = New Font(m_FontName, m_FontSize)
        End Set
    End Property
#End Region

    ''' <summary>First day of the range, "yyyy/MM/dd" (the window saves it as given).</summary>
    Public Property StartDate() As String
        Get
            ' The invariant culture keeps "/" as the separator whatever the machine's culture.
            Return m_StartDate.ToString("yyyy/MM/dd", CultureInfo.InvariantCulture)
        End Get
        Set(ByVal value As String)
            ' CDate reads the text by the current culture and throws on text it cannot read.
            m_StartDate = CDate(value)
        End Set
    End Property

    Public Property EndDate() As String
        Get
            Return m_EndDate.ToString("yyyy/MM/dd", CultureInfo.InvariantCulture)
        End Get
        Set(ByVal value As String)
            m_EndDate = CDate(value)
        End Set
    End Property

    ''' <summary>The symbols shown, comma-separated, as saved with the layout.</summary>
    Public WriteOnly Property SymbolData() As String
        Set(ByVal value As String)
            lstSymbols.Clear()
            ' Null counts as empty, and the text is upper-cased before splitting, so "aaa,
            ' bbb,,AAA" gives AAA and BBB.
            For Each strSymbol As String In If(value, "").ToUpper.Split(","c)
                If strSymbol.Trim <> "" AndAlso Not lstSymbols.Contains(strSymbol.Trim) Then lstSymbols.Add(strSymbol.Trim)
            Next
        End Set
    End Property

    Public Function GetListSymbol() As String
        ' Joined with commas and no spaces; the same text goes into the request.
        Return String.Join(",", lstSymbols)
    End Function

    Public Sub LoadControl()
        bLoaded = True
        ' ModeType 2 selects the second entry and any other value the first; the change event this
        ' raises returns at once when the entry already matches ModeType.
        ComboBoxModeType.SelectedIndex = If(ModeType = 2, 1, 0)
        ShowPeriod()
        GetWebService()
    End Sub

    Private Function DateText(ByVal dt As Date) As String
        ' The day and month use the invariant format and the year is added separately, so year
        ' 2024 is written 2567 when IsBuddhistYear is set.
        Return dt.ToString("dd/MM/", CultureInfo.InvariantCulture) & (dt.Year + If(IsBuddhistYear, 543, 0)).ToString
    End Function

    ''' <summary>A "dd/MM/yyyy" box (Buddhist year when IsBuddhistYear), or Nothing.</summary>
    Private Function ParseDateText(ByVal str As String) As Date?
        Dim dt As Date
        ' "d/M/yyyy" accepts one- or two-digit day and month but needs a four-digit year; text
        ' that fails gives Nothing, which ApplyPeriod refuses.
        If Not Date.TryParseExact(str.Trim, "d/M/yyyy", CultureInfo.InvariantCulture, DateTimeStyles.None, dt) Then Return Nothing
        ' Taking 543 years off undoes DateText, so a shown date parses back to the stored one.
        Return If(IsBuddhistYear, dt.AddYears(-543), dt)
    End Function

    Private Sub ShowPeriod()
        TextBoxDateStart.Text = DateText(m_StartDate)
        TextBoxDateEnd.Text = DateText(m_EndDate)
        TextBoxDay.Text = PreviousDay.ToString
        ' Only the boxes of the current mode are visible; the hidden ones still hold their values.
        TextBoxDateStart.Visible = (ModeType = 1)
        TextBoxDateEnd.Visible = (ModeType = 1)
        TextBoxDay.Visible = (ModeType = 2)
    End Sub

    Private Sub GetWebService()
        Try
            RaiseEvent StartGetWs("", "SET")
            RaiseEvent EnableLoading()
            ' With mode 1, symbols AAA and BBB and a day count of 5, the text is
            ' "1|AAA,BBB|yyyy-MM-dd|yyyy-MM-dd|5"; both dates and the day count always go, and the
            ' mode tells which of them counts.
            strAsked = String.Join("|", ModeType, GetListSymbol, m_StartDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture),
                                   m_EndDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), PreviousDay)
            ' The request text is also the user state, so the reply can be matched to it.
            WebServices.ReturnValueAsync(m_KeyAuth, "0179", strAsked, strAsked)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("GetWebService", ex.Message)
        End Try
    End Sub

    ''' <summary>"firstDay#lastDay#rows": rows "|"-separated, symbol;buy volume;buy value;sell volume;sell value;avg buy;avg sell;net volume;net value;net cost;last.</summary>
    Private Sub WebServices_ReturnValueCompleted(ByVal sender As Object, ByVal e As ReturnValueCompletedEventArgs) Handles WebServices.ReturnValueCompleted
        RaiseEvent Disableloading()
        Try
            ' An error, or a reply to an earlier request, leaves the grid as it was;
            ' Disableloading has already been raised for every reply.
            If e.Error IsNot Nothing OrElse CStr(e.UserState) <> strAsked Then Exit Sub
            Dim arrData As String() = e.Result.Split("#"c)
            ' The grid and the costs are cleared before the length check, so a reply with no rows
            ' part leaves an empty grid.
            gridCost.Rows.Clear()
            dictCost.Clear()
            ' Colours are reset on every reply: NoChgColor by default, and separate colours for
            ' net volume and net value; Last and % Diff get per-cell colours in ShowLast.
            gridCost.DefaultCellStyle.ForeColor = NoChgColor
            gridCost.Columns(7).DefaultCellStyle.ForeColor = VolumeColor
            gridCost.Columns(8).DefaultCellStyle.ForeColor = ValueColor
            If arrData.Length < 3 Then Exit Sub
            For Each strRow As String In arrData(2).Split("|"c)
                Dim f As String() = strRow.Split(";"c)
                ' Rows with fewer than 11 fields are skipped, including the single empty row an
                ' empty rows part splits into.
                If f.Length < 11 Then Continue For
                ' If a symbol comes twice, the later cost overwrites the earlier one and both rows
                ' then use it.
                dictCost(f(0)) = Val(f(9))
                ' Val reads "." as the decimal point whatever the culture and gives 0 for text
                ' that is not a number. The row number is the count before adding, so rows are
                ' numbered 1, 2, 3, and so on. The net value is shown in millions, so 12,345,678
                ' shows as "12.35". Fields 1 to 4 are not shown.
                gridCost.Rows.Add(gridCost.Rows.Count + 1, f(0), "", Val(f(9)).ToString("#,##0.00"), "", Val(f(5)).ToString("#,##0.00"),
                                  Val(f(6)).ToString("#,##0.00"), Val(f(7)).ToString("#,##0"), (Val(f(8)) / 1000000.0).ToString("#,##0.00"))
                ' Fills Last and % Diff of the row just added, using the cost stored just above.
                ShowLast(gridCost.Rows.Count - 1, Val(f(10)))
            Next
            ' The first and last day of the reply go to the host.
            RaiseEvent ItemChange(arrData(0), arrData(1))
            RaiseEvent LoadComplete("", "S")
        Catch ex As Exception
            RaiseEvent SendErrorMsg("WebServices_ReturnValueCompleted", ex.Message)
        End Try
    End Sub

    Private Sub ShowLast(ByVal intRow As Integer, ByVal dblLast As Double)
        Dim oRow As DataGridViewRow = gridCost.Rows(intRow)
        ' The cost is looked up by the row's symbol, so dictCost must already hold it.
        Dim dblCost As Double = dictCost(CStr(oRow.Cells(1).Value))
        ' A last price of 10.50 against a cost of 10.00 gives (0.50 × 100) / 10.00 = 5.00; a cost
        ' of 0 gives 0 instead of a division by zero.
        Dim dblDiff As Double = If(dblCost = 0, 0, (dblLast - dblCost) * 100 / dblCost)
        oRow.Cells(2).Value = dblLast.ToString("#,##0.00")
        oRow.Cells(4).Value = dblDiff.ToString("0.00")
        ' The colour follows the sign of the difference from the cost, not the day's price change.
        Dim oColor As Color = If(dblDiff > 0, UpColor, If(dblDiff < 0, DownColor, NoChgColor))
        oRow.Cells(2).Style.ForeColor = oColor
        oRow.Cells(4).Style.ForeColor = oColor
    End Sub

    ''' <summary>Live trades (LE) move the last price and its % diff from the NVDR cost.</summary>
    Public Sub DataIn(ByVal strText As String)
        Try
            oMsg.DataInMsg(strText)
            If oMsg.MsgType <> "LE" Then Exit Sub
            Dim strSymbol As String = oMsg.GetValue(Message.SET_LE.Share)
            ' Symbols outside the last reply return here, before the rows are scanned.
            If Not dictCost.ContainsKey(strSymbol) Then Exit Sub
            For Each oRow As DataGridViewRow In gridCost.Rows
                ' Every row with that symbol is updated, and the cost stays as the reply gave it.
                If CStr(oRow.Cells(1).Value) = strSymbol Then ShowLast(oRow.Index, Val(oMsg.GetValue(Message.SET_LE.ExcPrice)))
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("DataIn", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A typed period is asked for only when it is valid: a range whose dates parse, start on or
    ''' before the end and span at most LimitDay days, or a day count of 1 or more. Otherwise the
    ''' boxes show the period in use again.
    ''' </summary>
    Private Sub ApplyPeriod()
        If Not bLoaded Then Exit Sub
        If ModeType = 1 Then
            Dim dtStart As Date? = ParseDateText(TextBoxDateStart.Text), dtEnd As Date? = ParseDateText(TextBoxDateEnd.Text)
            ' OrElse stops at the first failed test, so .Value is read only when both dates
            ' parsed. With LimitDay 30, dates 30 days apart pass and dates 31 days apart are
            ' refused; equal dates pass.
            If dtStart Is Nothing OrElse dtEnd Is Nothing OrElse dtStart > dtEnd OrElse
               (LimitDay > 0 AndAlso (dtEnd.Value - dtStart.Value).TotalDays > LimitDay) Then
                ' On refusal the boxes are rewritten from the stored period and nothing is asked.
                ShowPeriod()
                Exit Sub
            End If
            m_StartDate = dtStart.Value
            m_EndDate = dtEnd.Value
        Else
            Dim intDay As Integer
            ' Text that is not a whole number, and zero or less, is refused.
            If Not Integer.TryParse(TextBoxDay.Text.Trim, intDay) OrElse intDay < 1 Then
                ShowPeriod()
                Exit Sub
            End If
            PreviousDay = intDay
        End If
        ' The boxes are rewritten in the stored form, so "5/3/yyyy" comes back as "05/03/yyyy",
        ' and the boxes of the mode are shown.
        ShowPeriod()
        GetWebService()
    End Sub

    Private Sub TextBoxPeriod_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBoxDateStart.KeyDown, TextBoxDateEnd.KeyDown, TextBoxDay.KeyDown
        ' Only Enter applies a period; typing alone changes nothing.
        If e.KeyCode = Keys.Enter Then ApplyPeriod()
    End Sub

    Private Sub ComboBoxModeType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBoxModeType.SelectedIndexChanged
        ' Returns when the entry already matches ModeType, as when LoadControl sets it.
        If ComboBoxModeType.SelectedIndex + 1 = ModeType Then Exit Sub
        ' ModeType is set first because ApplyPeriod reads it to choose which boxes to check.
        ModeType = ComboBoxModeType.SelectedIndex + 1
        ApplyPeriod()
    End Sub

    ''' <summary>A symbol typed or picked from the host's list is added and sent to the linked windows; the list is asked for again.</summary>
    Private Sub AddSymbol(ByVal strSymbol As String)
        strSymbol = strSymbol.Trim.ToUpper
        ' Blank text and symbols already listed are ignored, and so is any text the box's item
        ' list does not hold; the check is an exact match, so the items must be in upper case.
        If strSymbol = "" OrElse lstSymbols.Contains(strSymbol) OrElse Not ComboBoxAutoComplete.Items.Contains(strSymbol) Then Exit Sub
        lstSymbols.Add(strSymbol)
        ComboBoxAutoComplete.Text = ""
        ' The new symbol is named to the host before the general request raises StartGetWs again
        ' with an empty symbol.
        RaiseEvent StartGetWs(strSymbol, "SET")
        GetWebService()
    End Sub

    Private Sub ComboBoxAutoComplete_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ComboBoxAutoComplete.KeyDown
        If e.KeyCode = Keys.Enter Then AddSymbol(ComboBoxAutoComplete.Text)
    End Sub

    Private Sub ComboBoxAutoComplete_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBoxAutoComplete.SelectionChangeCommitted
        AddSymbol(CStr(ComboBoxAutoComplete.SelectedItem))
    End Sub

    ''' <summary>Space (the host's hot key): the symbol box takes the typing.</summary>
    Public Sub OnSpaceBar()
        ComboBoxAutoComplete.Focus()
    End Sub

    ''' <summary>Esc (the host sends it also when the window is deactivated): text typed in the symbol box is dropped; the symbols shown stay.</summary>
    Public Sub OnEsc()
        ComboBoxAutoComplete.Text = ""
    End Sub

    ''' <summary>Delete on a row takes its symbol off the list.</summary>
    Private Sub gridCost_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles gridCost.KeyDown
        If e.KeyCode <> Keys.Delete OrElse gridCost.CurrentRow Is Nothing Then Exit Sub
        ' Remove gives False when the symbol is not in the list, as when the list is empty and the
        ' grid shows every NVDR stock, so nothing is asked then.
        If lstSymbols.Remove(CStr(gridCost.CurrentRow.Cells(1).Value)) Then GetWebService()
    End Sub

    ''' <summary>A right click on a row names its symbol for the host's Open With menu.</summary>
    Private Sub gridCost_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles gridCost.MouseDown
        ' HitTest gives a row index of -1 on the header or on empty space, so those clicks raise
        ' nothing.
        Dim intRow As Integer = gridCost.HitTest(e.X, e.Y).RowIndex
        If e.Button = MouseButtons.Right AndAlso intRow >= 0 Then RaiseEvent OpenWith(CStr(gridCost.Rows(intRow).Cells(1).Value))
    End Sub

    Private Sub gridCost_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles gridCost.CellDoubleClick
        ' Row and column are passed 1-based.
        If e.RowIndex >= 0 Then RaiseEvent DoubleClickColumn(CStr(gridCost.Rows(e.RowIndex).Cells(1).Value), e.RowIndex + 1, e.ColumnIndex + 1)
    End Sub

    ''' <summary>
    ''' Entering the grid or the symbol box both raise Activated.
    ''' </summary>
    Private Sub gridCost_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles gridCost.Enter, ComboBoxAutoComplete.Enter
        RaiseEvent Activated()
    End Sub

End Class
