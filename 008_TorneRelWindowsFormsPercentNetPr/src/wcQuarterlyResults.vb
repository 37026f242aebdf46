' Keeps one symbol and a range of AD years, asks the web service for command 0175 with
' "symbol|first year|last year", and stores the reply's well-formed year rows in lstYears. When a
' reply that still matches the current request arrives, the derived control's ShowData rebuilds
' gridData from lstYears and fills lstBars. The Paint handler then draws those bars and writes
' each drawn rectangle back into lstBars. LoadControl must run first: it fills and clamps the year
' combos and sets bLoaded, and after that a new symbol is checked against the symbol box and asked
' for at once. The host hears of loading, changes and errors only through the events.
Imports TorneRel.Libraries.WebService.wsRef

''' <summary>
''' What the quarterly-results controls share (008 wcPercentNetProfitMarginAnalysis, 087
''' wcNetProfitAnalysis): a symbol, the years FromYear to ToYear, the symbol's quarterly results of
''' those years (Cmd 0175), a table below and bars above (ShowData of the control), and the events
''' that their windows handle.
''' </summary>
Public MustInherit Class wcQuarterlyResults
    Inherits UserControl

    ''' <summary>
    ''' Errors are never shown here; they are raised as SendErrorMsg with the method name and the
    ''' exception message.
    ''' </summary>
    Public Event Activated()
    Public Event Disableloading()
    Public Event EnableLoading()
    Public Event Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
    Public Event ItemChange(ByVal Symbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event ShowFiscal(ByVal bShowFiscal As Boolean)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)

    ''' <summary>
    ''' Paint colours bars with UpColor and DownColor when DisplayModeColor is 0, and a derived
    ''' ShowData may use them for cell text. NormalColor colours the bar labels and the grid text
    ''' that LoadControl sets.
    ''' </summary>
    Public UpColor As Color = Color.Lime
    Public DownColor As Color = Color.Red
    Public NoChgColor As Color = Color.Yellow
    Public NormalColor As Color = Color.White
    Public HeaderBgColor, SubHeaderBgColor, FontHeaderColor, HighLightColor As Color
    Public BgComboBoxColor, FontComboBoxColor, BgToolStripColor, FontToolStripColor As Color
    Public AutoComplete As Boolean = True
    ''' <summary>Years are shown in the Buddhist era (AD + 543); FromYear and ToYear stay AD.</summary>
    Public bIsBuddhistDate As Boolean
    ''' <summary>
    ''' Set to each symbol that ChangeSymbol accepts; the SymbolList setter used before loading
    ''' leaves it as it is.
    ''' </summary>
    Public TempSymbolList As String = ""
    ''' <summary>How many years back from this year may be chosen (DISPLAY_YEAR_RECORD).</summary>
    Public MaxDataYear As Integer = 5
    Public DisplayMode3D As Boolean
    ''' <summary>0: bars coloured by sign (UpColor / DownColor); any other value: NormalColor.</summary>
    Public DisplayModeColor As Byte

    ''' <summary>
    ''' By default its items are the list that Accepts checks, so a symbol must be among them before
    ''' it can be asked for.
    ''' </summary>
    Private WithEvents ComboBox_AutoComplete As New ComboBox With {.Width = 90}
    ''' <summary>
    ''' Both year combos hold YearText strings, so in Buddhist mode their items are AD + 543 and
    ''' must be converted back before use.
    ''' </summary>
    Private WithEvents cboFromYear As New ComboBox With {.Width = 60, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private WithEvents cboToYear As New ComboBox With {.Width = 60, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private WithEvents chkShowFiscal As New CheckBox With {.Text = "Show As of", .AutoSize = True}
    ''' <summary>
    ''' Shows "Invalid Selection Year" for a reversed range and is cleared by each request that goes
    ''' out.
    ''' </summary>
    Private ReadOnly lblNote As New Label With {.AutoSize = True, .ForeColor = Color.Red}
    ''' <summary>The row of choices; a control adds its own after the years.</summary>
    Protected ReadOnly pnlTop As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 28, .WrapContents = False}
    Private WithEvents PictureBox1 As New PictureBox With {.Dock = DockStyle.Fill, .BackColor = Color.Black}
    Protected WithEvents gridData As New DataGridView With {.Dock = DockStyle.Bottom, .Height = 150, .ReadOnly = True, .RowHeadersVisible = False,
        .AllowUserToAddRows = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
    ''' <summary>
    ''' The ReturnValueCompleted handler below receives its replies; URL and the Set properties
    ''' configure it directly.
    ''' </summary>
    Private WithEvents WebServices As New Service()
    ''' <summary>
    ''' Sent as the first argument of every request; setting KeyAuth does nothing else.
    ''' </summary>
    Private m_KeyAuth As String = ""
    Private m_URL As String = ""
    Private m_SymbolList As String = ""
    ''' <summary>
    ''' Held as AD text; empty until set, and an out-of-range value is replaced by LoadControl.
    ''' </summary>
    Private m_FromYear As String = ""
    Private m_ToYear As String = ""
    Private m_FontName As String = "Tahoma"
    Private m_FontSize As Integer = 9
    ''' <summary>
    ''' Set by LoadControl; before that, SymbolList only stores the symbol and derived setters such
    ''' as TypeValue skip ShowData.
    ''' </summary>
    Protected bLoaded As Boolean
    ''' <summary>The reply's years, oldest first: year, as-of date, and per quarter "net profit,revenue,company net profit,company revenue".</summary>
    Protected ReadOnly lstYears As New List(Of String())
    ''' <summary>The bars as drawn: label, value, rectangle.</summary>
    Protected ReadOnly lstBars As New List(Of Tuple(Of String, Double, RectangleF))

    Public Sub New()
        pnlTop.Controls.AddRange({ComboBox_AutoComplete, cboFromYear, cboToYear, chkShowFiscal, lblNote})
        ' The Fill control is added first because docking is laid out from the last-added control
        ' back, so pnlTop and gridData take their edges before PictureBox1 fills the rest.
        Controls.Add(PictureBox1)
        Controls.Add(gridData)
        Controls.Add(pnlTop)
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
            ' The proxy gets the address at once; m_URL only keeps it for the getter.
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
            Return PictureBox1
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
            ' The chart's zero line is drawn with a pen of GridColor, so the chart is repainted.
            PictureBox1.Invalidate()
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            m_FontName = value
            ' Only the table uses FontName with FontSize; the chart labels take FontName at a
            ' fixed size of 7.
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

#Region "Choices"
    ''' <summary>The symbol shown; once loaded, a new one is asked for at once.</summary>
    Public Property SymbolList() As String
        Get
            Return m_SymbolList
        End Get
        Set(ByVal value As String)
            ' Once loaded, the value goes through ChangeSymbol, so an empty, unchanged or
            ' unaccepted symbol is ignored; before that it is stored unchecked and LoadControl
            ' asks for it.
            If bLoaded Then
                ChangeSymbol(value)
            Else
                m_SymbolList = value.Trim.ToUpper
            End If
        End Set
    End Property

    Public Property FromYear() As String
        Get
            Return m_FromYear
        End Get
        Set(ByVal value As String)
            ' Setting FromYear or ToYear only stores text: nothing is requested, and the combos
            ' follow only at the next LoadControl, which also resets an out-of-range year.
            m_FromYear = value
        End Set
    End Property

    Public Property ToYear() As String
        Get
            Return m_ToYear
        End Get
        Set(ByVal value As String)
            m_ToYear = value
        End Set
    End Property


    Public Property ShowFiscalYearEnd() As Boolean
        Get
            ' The checkbox holds the value; setting a different value raises CheckedChanged, which
            ' shows or hides the As of column and raises ShowFiscal.
            Return chkShowFiscal.Checked
        End Get
        Set(ByVal value As Boolean)
            chkShowFiscal.Checked = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Fills the year lists (the last MaxDataYear years), puts the chosen years in them (the last
    ''' MaxDataYear years when none or others are chosen) and asks for the symbol's figures.
    ''' </summary>
    Public Sub LoadControl()
        Dim intLast As Integer = Now.Year
        ' Math.Max keeps at least one year: in 2024 with MaxDataYear 5 the range is 2020 to 2024,
        ' and with MaxDataYear 0 or less it is 2024 alone.
        Dim intFirst As Integer = intLast - Math.Max(1, MaxDataYear) + 1
        cboFromYear.Items.Clear()
        cboToYear.Items.Clear()
        For intYear As Integer = intFirst To intLast
            cboFromYear.Items.Add(YearText(intYear))
            cboToYear.Items.Add(YearText(intYear))
        Next
        ' Val of an empty or non-numeric year is 0, which is below intFirst, so an unset start
        ' becomes the first year and an unset end the current one. The two are clamped separately,
        ' so the start can still fall after the end, and GetWebService reports that.
        If Val(m_FromYear) < intFirst OrElse Val(m_FromYear) > intLast Then m_FromYear = CStr(intFirst)
        If Val(m_ToYear) < intFirst OrElse Val(m_ToYear) > intLast Then m_ToYear = CStr(intLast)
        ' The items are YearText strings, so the AD year is converted the same way before it is
        ' selected.
        cboFromYear.SelectedItem = YearText(CInt(m_FromYear))
        cboToYear.SelectedItem = YearText(CInt(m_ToYear))
        gridData.DefaultCellStyle.ForeColor = NormalColor
        pnlTop.BackColor = BgToolStripColor
        pnlTop.ForeColor = FontToolStripColor
        ' bLoaded is set before the request so that later symbol changes go through ChangeSymbol;
        ' with no symbol yet, nothing is asked.
        bLoaded = True
        If m_SymbolList <> "" Then GetWebService()
    End Sub

    ''' <summary>Space: the symbol box takes the keys.</summary>
    Public Sub OnSpaceBar()
        ComboBox_AutoComplete.Focus()
    End Sub

    ''' <summary>Esc: text typed in the symbol box is dropped for the symbol shown.</summary>
    Public Sub OnEsc()
        ComboBox_AutoComplete.Text = m_SymbolList
    End Sub

    Protected Function YearText(ByVal intYear As Integer) As String
        ' For example, 2024 gives "2567" in Buddhist mode and "2024" otherwise.
        Return CStr(If(bIsBuddhistDate, intYear + 543, intYear))
    End Function

    ''' <summary>A symbol that Accepts is asked for; other text is left.</summary>
    Private Sub ChangeSymbol(ByVal strSymbol As String)
        strSymbol = strSymbol.Trim.ToUpper
        ' The symbol already shown is not asked for again.
        If strSymbol = "" OrElse strSymbol = m_SymbolList Then Exit Sub
        If Not Accepts(strSymbol) Then
            ' Unaccepted text is replaced by the symbol shown.
            ComboBox_AutoComplete.Text = m_SymbolList
            Exit Sub
        End If
        m_SymbolList = strSymbol
        TempSymbolList = strSymbol
        ' ItemChange is raised before the request, so the host hears of the new symbol whatever
        ' the reply turns out to be.
        RaiseEvent ItemChange(m_SymbolList)
        GetWebService()
    End Sub

    ''' <summary>Asks for the figures of the chosen years; a start year after the end year asks nothing.</summary>
    Private Sub GetWebService()
        Try
            ComboBox_AutoComplete.Text = m_SymbolList
            ' Example: From 2023 and To 2021 show the note and ask nothing, and the previous table
            ' and bars stay in place.
            If CInt(m_FromYear) > CInt(m_ToYear) Then
                lblNote.Text = "Invalid Selection Year"
                Exit Sub
            End If
            lblNote.Text = ""
            RaiseEvent StartGetWs(m_SymbolList, "SET")
            ' This is paired with the Disableloading that every reply raises.
            RaiseEvent EnableLoading()
            ' Request() is both the request text and the user state, so the reply handler can tell
            ' whether the reply still matches the current symbol and years.
            WebServices.ReturnValueAsync(m_KeyAuth, "0175", Request(), Request())
        Catch ex As Exception
            RaiseEvent SendErrorMsg("GetWebService", ex.Message)
        End Try
    End Sub

    Private Function Request() As String
        ' For example "ABC|2020|2024"; a derived FirstYearAsked may start earlier than FromYear.
        Return m_SymbolList & "|" & FirstYearAsked() & "|" & m_ToYear
    End Function

    ''' <summary>
    ''' Reply of Cmd 0175: one row a year, "|" between rows, "year;as of date;Q1;Q2;Q3;Q4", each
    ''' quarter "net profit,revenue,company net profit,company revenue" ("N/A" where lacking).
    ''' </summary>
    Private Sub WebServices_ReturnValueCompleted(ByVal sender As Object, ByVal e As ReturnValueCompletedEventArgs) Handles WebServices.ReturnValueCompleted
        ' Raised before any check, so the host's loading state ends even for failed or outdated
        ' replies.
        RaiseEvent Disableloading()
        Try
            ' A reply whose state no longer equals Request() is outdated and dropped: ask for ABC,
            ' switch to XYZ before the reply comes, and only XYZ's reply is shown. A failed call
            ' also keeps the old figures.
            If e.Error IsNot Nothing OrElse CStr(e.UserState) <> Request() Then Exit Sub
            lstYears.Clear()
            ' A WS_ERROR reply still clears the years, so ShowData draws an empty table instead of
            ' the previous figures.
            If Not e.Result.StartsWith("WS_ERROR") Then
                For Each strRow As String In e.Result.Split({"|"c}, StringSplitOptions.RemoveEmptyEntries)
                    ' Rows without exactly six fields (year, as-of date and four quarters) are
                    ' skipped.
                    If strRow.Split(";"c).Length = 6 Then lstYears.Add(strRow.Split(";"c))
                Next
            End If
            ShowData()
            RaiseEvent LoadComplete(m_SymbolList, "SET")
        Catch ex As Exception
            RaiseEvent SendErrorMsg("WebServices_ReturnValueCompleted", ex.Message)
        End Try
    End Sub

    ''' <summary>The table and the bars of the years held.</summary>
    Protected MustOverride Sub ShowData()

    ''' <summary>A symbol that may be asked for: one of the ComboBox items.</summary>
    Protected Overridable Function Accepts(ByVal strSymbol As String) As Boolean
        ' Contains uses Equals, so with string items the match is exact and case-sensitive;
        ' ChangeSymbol has already upper-cased the text.
        Return ComboBox_AutoComplete.Items.Contains(strSymbol)
    End Function

    ''' <summary>The first year asked for.</summary>
    Protected Overridable Function FirstYearAsked() As Integer
        Return CInt(m_FromYear)
    End Function

    Protected Overridable Function ValueText(ByVal dbl As Double) As String
        ' NaN marks a missing figure and shows as "N/A"; 12.5 gives "12.50".
        Return If(Double.IsNaN(dbl), "N/A", dbl.ToString("0.00"))
    End Function

    Protected Sub RaiseLoadComplete()
        ' Lets a derived control announce a redraw it made on its own, as after a change to its
        ' own combos.
        RaiseEvent LoadComplete(m_SymbolList, "SET")
    End Sub


    ''' <summary>Bars from a zero line, in time order, labelled below; 3D adds a lighter top face.</summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles PictureBox1.Paint
        ' dblMax starts at 1 and dblMin at 0, so the scale always includes zero and is never zero
        ' wide; NaN values do not widen it.
        If lstBars.Count = 0 Then Exit Sub
        Dim dblMax As Double = 1, dblMin As Double = 0
        For Each oBar In lstBars
            If Double.IsNaN(oBar.Item2) Then Continue For
            dblMax = Math.Max(dblMax, oBar.Item2) : dblMin = Math.Min(dblMin, oBar.Item2)
        Next
        ' Each bar gets an equal slot of the width, less 10 pixels on each side; 40 pixels of
        ' height are kept for margins and labels.
        Dim sngHeight As Single = PictureBox1.Height - 40, sngWidth As Single = CSng((PictureBox1.Width - 20) / lstBars.Count)
        ' Example: values 20 and -5 give a span of 25, so zero sits 20/25 of the drawing height
        ' below the 10-pixel top margin, and a bar of 20 rises by that same 0.8 of the height.
        Dim sngZero As Single = CSng(10 + sngHeight * dblMax / (dblMax - dblMin))
        Using oPen As New Pen(gridData.GridColor), oFont As New Font(m_FontName, 7), oText As New SolidBrush(NormalColor)
            e.Graphics.DrawLine(oPen, 10, sngZero, PictureBox1.Width - 10, sngZero)
            For i As Integer = 0 To lstBars.Count - 1
                Dim oBar = lstBars(i)
                ' The bar starts a fifth of the way into its slot and is three fifths wide,
                ' leaving a fifth on each side.
                Dim sngLeft As Single = 10 + i * sngWidth + sngWidth / 5
                ' The label is drawn before the NaN check, so a missing value keeps its label but
                ' gets no bar.
                e.Graphics.DrawString(oBar.Item1, oFont, oText, sngLeft, PictureBox1.Height - 25)
                If Double.IsNaN(oBar.Item2) Then Continue For
                Dim sngBar As Single = CSng(sngHeight * Math.Abs(oBar.Item2) / (dblMax - dblMin))
                Dim oRect As New RectangleF(sngLeft, If(oBar.Item2 >= 0, sngZero - sngBar, sngZero), sngWidth * 3 / 5, sngBar)
                ' Each drawn rectangle is written back; a NaN bar keeps whatever rectangle the
                ' derived control gave it.
                lstBars(i) = Tuple.Create(oBar.Item1, oBar.Item2, oRect)
                Dim oColor As Color = If(DisplayModeColor <> 0, NormalColor, If(oBar.Item2 < 0, DownColor, UpColor))
                Using oBrush As New SolidBrush(oColor)
                    e.Graphics.FillRectangle(oBrush, oRect)
                End Using
                If DisplayMode3D Then
                    Dim d As Single = oRect.Width / 4
                    Using oTop As New SolidBrush(ControlPaint.Light(oColor))
                        ' The top face is a parallelogram raised and shifted right by a quarter of
                        ' the bar width.
                        e.Graphics.FillPolygon(oTop, {New PointF(oRect.Left, oRect.Top), New PointF(oRect.Left + d, oRect.Top - d), New PointF(oRect.Right + d, oRect.Top - d), New PointF(oRect.Right, oRect.Top)})
                    End Using
                End If
                ' The value goes above a positive bar and below a negative one.
                e.Graphics.DrawString(ValueText(oBar.Item2), oFont, oText, sngLeft, If(oBar.Item2 >= 0, oRect.Top - 14, oRect.Bottom + 2))
            Next
        End Using
    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseDown
        RaiseEvent Activated()
        RaiseEvent OpenWith(m_SymbolList)
    End Sub

    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.Resize
        ' The bar layout depends on the size, so the chart is redrawn.
        PictureBox1.Invalidate()
    End Sub

    Private Sub gridData_CellMouseEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles gridData.CellMouseEnter
        ' RowIndex -1 is the column-header row; the column check leaves out the corner cell at
        ' column -1.
        If e.RowIndex = -1 AndAlso e.ColumnIndex >= 0 Then RaiseEvent MouseOverColumn(gridData.Columns(e.ColumnIndex).HeaderText)
    End Sub

    Private Sub gridData_CellMouseLeave(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles gridData.CellMouseLeave
        If e.RowIndex = -1 Then RaiseEvent MouseLeaveColumn(False)
    End Sub

    Private Sub gridData_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles gridData.Enter, ComboBox_AutoComplete.Enter
        RaiseEvent Activated()
    End Sub

    Private Sub ComboBox_AutoComplete_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ComboBox_AutoComplete.MouseDown
        ' Dragging starts only when a symbol is shown.
        If m_SymbolList <> "" Then RaiseEvent Drag(m_SymbolList, Color.Yellow)
    End Sub

    Private Sub ComboBox_AutoComplete_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ComboBox_AutoComplete.KeyDown
        If e.KeyCode = Keys.Enter Then ChangeSymbol(ComboBox_AutoComplete.Text)
    End Sub

    Private Sub ComboBox_AutoComplete_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox_AutoComplete.SelectionChangeCommitted
        ' This fires for a user's pick from the list, not when code sets the selection.
        ChangeSymbol(CStr(ComboBox_AutoComplete.SelectedItem))
    End Sub

    ''' <summary>A new year range is asked for; the years are kept in AD.</summary>
    Private Sub cboYear_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles cboFromYear.SelectionChangeCommitted, cboToYear.SelectionChangeCommitted
        ' In Buddhist mode the combos show AD + 543, so 543 is taken off: picking 2567 stores
        ' 2024. Both combos are read whichever one changed.
        Dim intOffset As Integer = If(bIsBuddhistDate, 543, 0)
        m_FromYear = CStr(CInt(cboFromYear.SelectedItem) - intOffset)
        m_ToYear = CStr(CInt(cboToYear.SelectedItem) - intOffset)
        If m_SymbolList <> "" Then GetWebService()
    End Sub


    Private Sub chkShowFiscal_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkShowFiscal.CheckedChanged
        ' The As of column exists only after ShowData has built the columns; until then only the
        ' event is raised.
        If gridData.Columns.Count > 6 Then gridData.Columns(6).Visible = chkShowFiscal.Checked
        RaiseEvent ShowFiscal(chkShowFiscal.Checked)
    End Sub

End Class

