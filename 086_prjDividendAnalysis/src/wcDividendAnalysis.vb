' Shows one symbol's dividends over a range of years, with one payment per row in the upper grid
' and one total per year in the lower grid. The host sets the connection, symbol and range
' (FromYear, ToYear, Interval) and then calls LoadControl. GetWebService works out the range with
' YearRange and shows it in the tool strip through FillToolStrip. It then sends symbol|from|to as
' both the parameter and the user state. The reply handler rebuilds that key from the current
' fields to drop replies that are no longer wanted, fills the payments grid and adds up each
' year's count, dividend and yield. It then writes the yearly totals oldest first, each coloured
' against the year listed before it. A range picked in the tool strip updates the fields, raises
' ItemChange and asks again; bFilling stops the code's own updates of those lists from doing the
' same.
Imports TorneRel.Libraries.WebService.wsRef

''' <summary>
''' The dividend history of one SET or mai symbol over a range of years (Cmd 0174): each dividend
''' with its XD and payment dates and its yield on the close before the XD date, and a line a year
''' with the year's total (coloured up, down or unchanged against the year before). The range is
''' FromYear to ToYear; a blank ToYear is this year and a blank FromYear the Interval years up to
''' ToYear. Years show in the Buddhist era when IsBuddhistDate is set.
''' </summary>
Public Class wcDividendAnalysis
    Inherits UserControl

    Public Event Active()
    ''' <summary>
    ''' EnableLoading is raised just before each request, and Disableloading at the start of every
    ''' reply, including error and ignored replies.
    ''' </summary>
    Public Event Disableloading()
    Public Event EnableLoading()
    Public Event Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
    ''' <summary>
    ''' Carries the interval as text and FromYear and ToYear as stored: calendar years, possibly
    ''' blank.
    ''' </summary>
    Public Event ItemChange(ByVal Symbol As String, ByVal strInterval As String, ByVal strFromYear As String, ByVal strToYear As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)

    ''' <summary>
    ''' These are used only for yearly rows after the first: up, down or unchanged against the
    ''' previous listed year's total dividend.
    ''' </summary>
    Public UpColor As Color = Color.Lime
    Public DownColor As Color = Color.Red
    Public NoChgColor As Color = Color.Yellow
    Public NormalColor As Color = Color.White
    Public ValueColor As Color = Color.White
    Public HeaderBgColor As Color = Color.DimGray
    Public FontHeaderColor As Color = Color.White
    ''' <summary>True: years are shown in the Buddhist era (+543).</summary>
    Public IsBuddhistDate As Boolean

    Public Const ColumnNames As String = "Year;XD Date;Payment Date;Dividend;Close;Yield %"
    Public Const YearColumnNames As String = "Year;Times;Dividend;Yield %"
    ''' <summary>The years the range lists go back from this year.</summary>
    Public Const YearsListed As Integer = 15

    Private WithEvents ComboBox_AutoComplete As New ComboBox With {.Width = 110}
    Private ReadOnly ToolStripMain As New ToolStrip With {.Dock = DockStyle.Top, .GripStyle = ToolStripGripStyle.Hidden}
    Private ReadOnly LabelFullName As New ToolStripLabel
    ''' <summary>
    ''' The DropDownList style limits the range boxes to their items; the Interval box holds "3",
    ''' "5" and "10".
    ''' </summary>
    Private WithEvents ComboInterval As New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 50}
    Private WithEvents ComboFromYear As New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 70}
    Private WithEvents ComboToYear As New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 70}
    Private WithEvents gridDividend As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .RowHeadersVisible = False,
        .AllowUserToAddRows = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, .EnableHeadersVisualStyles = False,
        .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
    Private WithEvents gridYear As New DataGridView With {.Dock = DockStyle.Bottom, .Height = 150, .ReadOnly = True, .RowHeadersVisible = False,
        .AllowUserToAddRows = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, .EnableHeadersVisualStyles = False,
        .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
    Private ReadOnly oPicture As New PictureBox With {.Visible = False}
    Private WithEvents WebServices As New Service()
    Private m_KeyAuth As String = ""
    Private m_URL As String = ""
    Private m_SymbolList As String = ""
    Private m_FromYear As String = ""
    Private m_ToYear As String = ""
    ''' <summary>
    ''' Used only when FromYear is blank; the Interval setter ignores zero and negative values.
    ''' </summary>
    Private m_Interval As Integer = 5
    Private m_FontName As String = "Tahoma"
    Private m_FontSize As Integer = 9
    Private bLoaded As Boolean
    ''' <summary>True while the tool strip's lists are set from the code, not by the user.</summary>
    Private bFilling As Boolean

    Public Sub New()
        For Each strName As String In ColumnNames.Split(";"c)
            gridDividend.Columns.Add(strName, strName)
        Next
        For Each strName As String In YearColumnNames.Split(";"c)
            gridYear.Columns.Add(strName, strName)
        Next
        ComboInterval.Items.AddRange(New Object() {"3", "5", "10"})
        ToolStripMain.Items.AddRange(New ToolStripItem() {New ToolStripControlHost(ComboBox_AutoComplete), LabelFullName,
            New ToolStripLabel("Years"), ComboInterval, New ToolStripLabel("From"), ComboFromYear, New ToolStripLabel("To"), ComboToYear})
        ' Controls are docked from the last one added: the tool strip goes to the top first, then
        ' gridYear to the bottom, and gridDividend fills what is left.
        Controls.Add(gridDividend)
        Controls.Add(gridYear)
        Controls.Add(ToolStripMain)
        Controls.Add(oPicture)
        AutoComplete = True
    End Sub

    ''' <summary>The yearly totals take at most half of the room below the tool strip (150 px), the payments the rest.</summary>
    Private Sub wcDividendAnalysis_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        ' Integer division. For example, a client height of 200 with a 25 px tool strip gives 175
        ' \ 2 = 87, while a height of 500 gives 237, which is capped at 150. Max(…, 0) keeps the
        ' height at 0 when the control is shorter than the tool strip.
        gridYear.Height = Math.Min(150, Math.Max(ClientSize.Height - ToolStripMain.Height, 0) \ 2)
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
            ' Also passed to the service proxy so the next request goes to this address.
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

    ''' <summary>True: the symbol box suggests and completes the symbols of its list.</summary>
    Public Property AutoComplete() As Boolean
        Get
            Return ComboBox_AutoComplete.AutoCompleteMode <> AutoCompleteMode.None
        End Get
        Set(ByVal value As Boolean)
            ComboBox_AutoComplete.AutoCompleteMode = If(value, AutoCompleteMode.SuggestAppend, AutoCompleteMode.None)
            ComboBox_AutoComplete.AutoCompleteSource = If(value, AutoCompleteSource.CustomSource, AutoCompleteSource.None)
        End Set
    End Property

    ''' <summary>The company's name, shown beside the symbol.</summary>
    Public Property SymbollistFullName() As String
        Get
            Return LabelFullName.Text
        End Get
        Set(ByVal value As String)
            LabelFullName.Text = value
        End Set
    End Property

    Public Property Bgcolor() As Color
        Get
            Return gridDividend.BackgroundColor
        End Get
        Set(ByVal value As Color)
            ' Both grids get the same background; the getter reads it from gridDividend.
            For Each oGrid As DataGridView In {gridDividend, gridYear}
                oGrid.DefaultCellStyle.BackColor = value
                oGrid.BackgroundColor = value
            Next
        End Set
    End Property

    Public Property GridColor() As Color
        Get
            Return gridDividend.GridColor
        End Get
        Set(ByVal value As Color)
            gridDividend.GridColor = value
            gridYear.GridColor = value
        End Set
    End Property

    ''' <summary>Background of the selected rows.</summary>
    Public Property HiLightColor() As Color
        Get
            Return gridDividend.DefaultCellStyle.SelectionBackColor
        End Get
        Set(ByVal value As Color)
            gridDividend.DefaultCellStyle.SelectionBackColor = value
            gridYear.DefaultCellStyle.SelectionBackColor = value
        End Set
    End Property

    Public Property ToolStripBgColor() As Color
        Get
            Return ToolStripMain.BackColor
        End Get
        Set(ByVal value As Color)
            ToolStripMain.BackColor = value
        End Set
    End Property

    Public Property ToolStripForeColor() As Color
        Get
            Return ToolStripMain.ForeColor
        End Get
        Set(ByVal value As Color)
            ToolStripMain.ForeColor = value
        End Set
    End Property

    Public Property ComboBoxBgColor() As Color
        Get
            Return ComboBox_AutoComplete.BackColor
        End Get
        Set(ByVal value As Color)
            ' The tool strip combo boxes are coloured through their inner ComboBox so all four
            ' boxes match.
            For Each oCombo As ComboBox In {ComboBox_AutoComplete, ComboInterval.ComboBox, ComboFromYear.ComboBox, ComboToYear.ComboBox}
                oCombo.BackColor = value
            Next
        End Set
    End Property

    Public Property ComboBoxForeColor() As Color
        Get
            Return ComboBox_AutoComplete.ForeColor
        End Get
        Set(ByVal value As Color)
            For Each oCombo As ComboBox In {ComboBox_AutoComplete, ComboInterval.ComboBox, ComboFromYear.ComboBox, ComboToYear.ComboBox}
                oCombo.ForeColor = value
            Next
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            m_FontName = value
            SetFont()
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            m_FontSize = value
            SetFont()
        End Set
    End Property

    Private Sub SetFont()
        gridDividend.Font = New Font(m_FontName, m_FontSize)
        ' Both grids share one Font object, rebuilt from the name and size on every change.
        gridYear.Font = gridDividend.Font
    End Sub
#End Region

    ''' <summary>The symbol shown; once loaded, a new one is asked for at once.</summary>
    Public Property SymbolList() As String
        Get
            Return m_SymbolList
        End Get
        Set(ByVal value As String)
            If bLoaded Then
                ChangeSymbol(value)
            Else
                ' Before LoadControl the value is only trimmed and uppercased and is not checked
                ' against the list.
                m_SymbolList = value.Trim.ToUpper
            End If
        End Set
    End Property

    ''' <summary>First year of the range (calendar year); blank: Interval years up to ToYear.</summary>
    Public Property FromYear() As String
        Get
            Return m_FromYear
        End Get
        Set(ByVal value As String)
            ' Nothing is stored as "". The value is expected to be a calendar year even when
            ' IsBuddhistDate is set.
            m_FromYear = If(value, "").Trim
        End Set
    End Property

    ''' <summary>Last year of the range (calendar year); blank: this year.</summary>
    Public Property ToYear() As String
        Get
            Return m_ToYear
        End Get
        Set(ByVal value As String)
            m_ToYear = If(value, "").Trim
        End Set
    End Property

    ''' <summary>The number of years of the range when FromYear is blank.</summary>
    Public Property Interval() As Integer
        Get
            Return m_Interval
        End Get
        Set(ByVal value As Integer)
            ' Zero or negative values are ignored, so the previous interval stays.
            If value > 0 Then m_Interval = value
        End Set
    End Property

    Public Sub LoadControl()
        bLoaded = True
        ' With no symbol set, loading sends nothing.
        If m_SymbolList <> "" Then GetWebService()
    End Sub

    ''' <summary>Space (the host's hot key): the symbol box takes the typing.</summary>
    Public Sub OnSpaceBar()
        ComboBox_AutoComplete.Focus()
    End Sub

    ''' <summary>Only a symbol of the list the host gives (ComboBox items) is asked for; other text is left.</summary>
    Private Sub ChangeSymbol(ByVal strSymbol As String)
        strSymbol = strSymbol.Trim.ToUpper
        If strSymbol = "" OrElse strSymbol = m_SymbolList Then Exit Sub
        If Not ComboBox_AutoComplete.Items.Contains(strSymbol) Then
            ComboBox_AutoComplete.Text = m_SymbolList
            Exit Sub
        End If
        m_SymbolList = strSymbol
        ' ItemChange is raised before the request, so the host learns of the new symbol even if
        ' the request then fails.
        RaiseEvent ItemChange(m_SymbolList, CStr(m_Interval), m_FromYear, m_ToYear)
        GetWebService()
    End Sub

    ''' <summary>The range asked for: ToYear or this year, FromYear or Interval years up to it; a reversed range is turned round.</summary>
    Private Function YearRange() As Integer()
        ' Val gives 0 for blank or non-numeric text, which falls back to this year. With both
        ' years blank, Interval 5 and this year Y, the range is {Y−4, Y}.
        Dim intTo As Integer = If(Val(m_ToYear) > 0, CInt(Val(m_ToYear)), Date.Today.Year)
        Dim intFrom As Integer = If(Val(m_FromYear) > 0, CInt(Val(m_FromYear)), intTo - m_Interval + 1)
        ' FromYear "Y" with ToYear "Y−2" becomes {Y−2, Y}, so the request always asks for the
        ' lower year first.
        Return {Math.Min(intFrom, intTo), Math.Max(intFrom, intTo)}
    End Function

    Private Function ShownYear(ByVal intYear As Integer) As String
        ' Only the shown text changes: year Y appears as Y+543, while requests and stored fields
        ' stay in calendar years.
        Return CStr(If(IsBuddhistDate, intYear + 543, intYear))
    End Function

    ''' <summary>Cmd 0174, Param: symbol|from year|to year.</summary>
    Private Sub GetWebService()
        Try
            Dim arrRange As Integer() = YearRange()
            ' The tool strip is filled before sending, so it shows the range being asked for while
            ' the reply is pending.
            FillToolStrip(arrRange)
            RaiseEvent StartGetWs(m_SymbolList, "SET")
            RaiseEvent EnableLoading()
            ' The user state equals the parameter, and the reply handler rebuilds the same string
            ' to recognise the reply.
            WebServices.ReturnValueAsync(m_KeyAuth, "0174", m_SymbolList & "|" & arrRange(0) & "|" & arrRange(1), m_SymbolList & "|" & arrRange(0) & "|" & arrRange(1))
        Catch ex As Exception
            RaiseEvent SendErrorMsg("GetWebService", ex.Message)
        End Try
    End Sub

    Private Sub FillToolStrip(ByVal arrRange As Integer())
        bFilling = True
        ComboBox_AutoComplete.Text = m_SymbolList
        ' The year lists are built on the first request only, in the era set at that moment.
        If ComboFromYear.Items.Count = 0 Then
            For intYear As Integer = Date.Today.Year To Date.Today.Year - YearsListed Step -1
                ComboFromYear.Items.Add(ShownYear(intYear))
                ComboToYear.Items.Add(ShownYear(intYear))
            Next
        End If
        ComboFromYear.Text = ShownYear(arrRange(0))
        ComboToYear.Text = ShownYear(arrRange(1))
        ComboInterval.Text = CStr(m_Interval)
        ' Cleared only after all three Text assignments, so the SelectedIndexChanged events they
        ' cause are skipped by ComboRange_SelectedIndexChanged.
        bFilling = False
    End Sub

    ''' <summary>Reply: records joined by "|", "XD date;payment date;dividend;close;yield", oldest first.</summary>
    Private Sub WebServices_ReturnValueCompleted(ByVal sender As Object, ByVal e As ReturnValueCompletedEventArgs) Handles WebServices.ReturnValueCompleted
        RaiseEvent Disableloading()
        Try
            If e.Error IsNot Nothing Then
                RaiseEvent SendErrorMsg("WebServices_ReturnValueCompleted", e.Error.Message)
                Exit Sub
            End If
            Dim arrRange As Integer() = YearRange()
            ' The key is rebuilt from the current fields, so a reply for a symbol or range changed
            ' since the request does not match and is dropped; Disableloading has already been
            ' raised for it.
            If CStr(e.UserState) <> m_SymbolList & "|" & arrRange(0) & "|" & arrRange(1) Then Exit Sub
            gridDividend.Rows.Clear()
            gridYear.Rows.Clear()
            ' A SortedDictionary lists the yearly rows in ascending year order whatever the record
            ' order. Each value holds [0] the number of payments, [1] the dividend sum and [2] the
            ' yield sum.
            Dim dictYears As New SortedDictionary(Of Integer, Double())
            For Each strRecord As String In e.Result.Split("|"c)
                Dim f As String() = strRecord.Split(";"c)
                ' Records with fewer than 5 fields are skipped; an empty reply splits into one
                ' empty record and leaves both grids empty.
                If f.Length < 5 Then Continue For
                ' The year is taken from the first four characters of the XD date, so that text
                ' must start with a four-digit year. A shorter field makes Substring throw, which
                ' goes to SendErrorMsg with the grids partly filled.
                Dim intYear As Integer = CInt(Val(f(0).Substring(0, 4)))
                ' When the close is 0, both Close and Yield show "-", whatever the yield field
                ' holds.
                Dim intRow As Integer = gridDividend.Rows.Add(ShownYear(intYear), f(0), f(1), Val(f(2)).ToString("0.00"),
                    If(Val(f(3)) = 0, "-", Val(f(3)).ToString("0.00")), If(Val(f(3)) = 0, "-", Val(f(4)).ToString("0.00")))
                gridDividend.Rows(intRow).DefaultCellStyle.ForeColor = ValueColor
                gridDividend.Rows(intRow).Cells(0).Style.ForeColor = NormalColor
                If Not dictYears.ContainsKey(intYear) Then dictYears.Add(intYear, New Double(2) {})
                dictYears(intYear)(0) += 1
                dictYears(intYear)(1) += Val(f(2))
                ' The yield is added even when it is shown as "-". For example, two payments of
                ' 0.50 and 0.75 with yields of 2.10 and 3.05 give a yearly row of 2, 1.25 and
                ' 5.15.
                dictYears(intYear)(2) += Val(f(4))
            Next
            ' -1 marks that there is no earlier year, so the first row gets NormalColor. Each
            ' later row compares its total dividend with the previous listed year: a total of 1.00
            ' after 1.25 gives DownColor. A year with no payments has no row and is skipped in the
            ' comparison.
            Dim dblPrevious As Double = -1
            For Each kv As KeyValuePair(Of Integer, Double()) In dictYears
                Dim intRow As Integer = gridYear.Rows.Add(ShownYear(kv.Key), kv.Value(0).ToString("0"), kv.Value(1).ToString("0.00"), kv.Value(2).ToString("0.00"))
                gridYear.Rows(intRow).DefaultCellStyle.ForeColor = If(dblPrevious < 0, NormalColor,
                    If(kv.Value(1) > dblPrevious, UpColor, If(kv.Value(1) < dblPrevious, DownColor, NoChgColor)))
                dblPrevious = kv.Value(1)
            Next
            For Each oGrid As DataGridView In {gridDividend, gridYear}
                ' Header colours are set after every fill, so changes to HeaderBgColor or
                ' FontHeaderColor show on the next reply.
                oGrid.ColumnHeadersDefaultCellStyle.BackColor = HeaderBgColor
                oGrid.ColumnHeadersDefaultCellStyle.ForeColor = FontHeaderColor
            Next
            RaiseEvent LoadComplete(m_SymbolList, "S")
        Catch ex As Exception
            RaiseEvent SendErrorMsg("WebServices_ReturnValueCompleted", ex.Message)
        End Try
    End Sub

    ''' <summary>A change of the range by the user: the host keeps it (ItemChange) and the range is asked for.</summary>
    Private Sub ComboRange_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboInterval.SelectedIndexChanged, ComboFromYear.SelectedIndexChanged, ComboToYear.SelectedIndexChanged
        ' Skips the changes the code makes itself in FillToolStrip, and any change before
        ' LoadControl.
        If bFilling OrElse Not bLoaded Then Exit Sub
        ' The shown years are in the Buddhist era when IsBuddhistDate is set, so 543 is taken off
        ' to store calendar years.
        Dim intEra As Integer = If(IsBuddhistDate, 543, 0)
        If sender Is ComboInterval Then
            m_Interval = CInt(ComboInterval.Text)
            ' Picking an interval clears FromYear, so the range becomes Interval years up to
            ' ToYear.
            m_FromYear = ""
        ElseIf sender Is ComboFromYear Then
            m_FromYear = CStr(CInt(ComboFromYear.Text) - intEra)
        Else
            m_ToYear = CStr(CInt(ComboToYear.Text) - intEra)
        End If
        RaiseEvent ItemChange(m_SymbolList, CStr(m_Interval), m_FromYear, m_ToYear)
        ' Without a symbol the new range is only stored and reported to the host.
        If m_SymbolList <> "" Then GetWebService()
    End Sub

    ''' <summary>Enter picks the typed symbol: it comes as a key press also while the box shows its suggestions, which keep the key down from it.</summary>
    Private Sub ComboBox_AutoComplete_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles ComboBox_AutoComplete.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then ChangeSymbol(ComboBox_AutoComplete.Text)
    End Sub

    Private Sub ComboBox_AutoComplete_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox_AutoComplete.SelectionChangeCommitted
        ChangeSymbol(CStr(ComboBox_AutoComplete.SelectedItem))
    End Sub

    ''' <summary>A right click names the symbol for the host's Open-With menu; dragging with the left button drags the symbol.</summary>
    Private Sub Grid_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles gridDividend.MouseDown, gridYear.MouseDown
        RaiseEvent Active()
        If e.Button = MouseButtons.Right AndAlso m_SymbolList <> "" Then RaiseEvent OpenWith(m_SymbolList)
    End Sub

    Private Sub Grid_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles gridDividend.MouseMove, gridYear.MouseMove
        If e.Button = MouseButtons.Left AndAlso m_SymbolList <> "" Then RaiseEvent Drag(m_SymbolList, NormalColor)
    End Sub

    Private Sub Grid_CellMouseEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles gridDividend.CellMouseEnter, gridYear.CellMouseEnter
        ' The header text comes from whichever grid raised the event.
        If e.ColumnIndex >= 0 AndAlso e.RowIndex = -1 Then RaiseEvent MouseOverColumn(CType(sender, DataGridView).Columns(e.ColumnIndex).HeaderText)
    End Sub

    Private Sub Grid_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles gridDividend.MouseLeave, gridYear.MouseLeave
        RaiseEvent MouseLeaveColumn(False)
    End Sub

    Private Sub ComboBox_AutoComplete_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox_AutoComplete.Enter
        RaiseEvent Active()
    End Sub

End Class
