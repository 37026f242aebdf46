' Asks the web service for one symbol's quarterly test results and builds a grid with one column a
' quarter and one row a test, with a score row after each group. The symbol and month count come
' from SymbolList and TypeList before LoadControls, and from the two toolbar boxes after it. Each
' change goes through ChangeSymbol or the months handler, raises ItemChange and asks again. The
' request text "symbol|months" is kept in strAsked and sent as the user state, so only the reply
' to the latest request is drawn. The columns are rebuilt on every reply, because their count
' follows the quarters returned.
Imports TorneRel.Libraries.WebService.wsRef

''' <summary>
''' The F-score (9 tests) and G-score (8 tests) of one symbol, one column a quarter over the last
''' TypeList months (Cmd 0181): each test shows 1 (passed) or 0, with the score (the sum) below
''' its tests. DisplayFscore and DisplayGscore choose the scores shown.
''' </summary>
Public Class ucFScoreGScoreAnalysis
    Inherits UserControl

    Public Event Activated()
    Public Event Disableloading()
    Public Event EnableLoading()
    Public Event Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
    Public Event ItemChange(ByVal Symbol As String, ByVal type As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)

    ''' <summary>
    ''' These labels must follow the order of fields 1 to 9 in each reply row.
    ''' </summary>
    Public Const FScoreTests As String = "ROA > 0;Operating cash flow > 0;ROA up;Cash flow > net profit;Leverage down;Current ratio up;No new shares;Gross margin up;Asset turnover up"
    ''' <summary>
    ''' These labels must follow the order of fields 10 to 17 in each reply row.
    ''' </summary>
    Public Const GScoreTests As String = "ROA > median;Cash flow / assets > median;Cash flow > net profit;ROA variance < median;Sales growth variance < median;R&D / assets > median;Capex / assets > median;Advertising / assets > median"
    ''' <summary>
    ''' The month choices; a TypeList outside them is replaced by "12" at load.
    ''' </summary>
    Public Const Months As String = "3;6;9;12"

    Public UpColor As Color = Color.Lime
    Public DownColor As Color = Color.Red
    Public NormalColor As Color = Color.White
    Public FontHeaderColor, HeaderBgColor, RemarkColor, ToolstripBgColor, ToolstripFontColor, ComboBoxBgColor, ComboBoxFontColor As Color
    Public SubHeaderBgColor As Color = Color.DimGray
    Public AutoComplete As Boolean = True
    Public DisplayFscore As Boolean = True
    Public DisplayGscore As Boolean = True
    ''' <summary>The symbols that may be asked for (the host's list).</summary>
    Public oListSymbols As New List(Of String)

    Private ReadOnly oToolStrip As New ToolStrip With {.Dock = DockStyle.Top}
    ''' <summary>
    ''' Suggestions come from the box's AutoCompleteCustomSource, which the host reaches through the
    ''' ComboBox property.
    ''' </summary>
    Private WithEvents cboSymbol As New ToolStripComboBox With {.AutoCompleteMode = AutoCompleteMode.SuggestAppend, .AutoCompleteSource = AutoCompleteSource.CustomSource}
    Private WithEvents cboMonths As New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Private WithEvents gridScore As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .RowHeadersVisible = False,
        .AllowUserToAddRows = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
    Private WithEvents WebServices As New Service()
    Private m_KeyAuth As String = ""
    Private m_URL As String = ""
    Private m_SymbolList As String = ""
    Private m_TypeList As String = "12"
    Private m_FontName As String = "Tahoma"
    Private m_FontSize As Integer = 9
    Private bLoaded As Boolean
    Private strAsked As String = ""

    Public Sub New()
        cboMonths.Items.AddRange(Months.Split(";"c))
        oToolStrip.Items.AddRange({New ToolStripLabel("Symbol"), cboSymbol, New ToolStripLabel("Months"), cboMonths})
        Controls.Add(gridScore)
        Controls.Add(oToolStrip)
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
    ''' <summary>The symbol box.</summary>
    Public ReadOnly Property ComboBox() As ToolStripComboBox
        Get
            Return cboSymbol
        End Get
    End Property

    ''' <summary>The months box.</summary>
    Public ReadOnly Property ComboBox2() As ToolStripComboBox
        Get
            Return cboMonths
        End Get
    End Property

    Public Property BgColor() As Color
        Get
            Return gridScore.DefaultCellStyle.BackColor
        End Get
        Set(ByVal value As Color)
            gridScore.DefaultCellStyle.BackColor = value
            gridScore.BackgroundColor = value
        End Set
    End Property

    Public Property GridColor() As Color
        Get
            Return gridScore.GridColor
        End Get
        Set(ByVal value As Color)
            gridScore.GridColor = value
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            m_FontName = value
            gridScore.Font = New Font(m_FontName, m_FontSize)
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            m_FontSize = value
            gridScore.Font = New Font(m_FontName, m_FontSize)
        End Set
    End Property
#End Region

    ''' <summary>The symbol shown; once loaded, a new one of oListSymbols is asked for at once.</summary>
    Public Property SymbolList() As String
        Get
            Return m_SymbolList
        End Get
        Set(ByVal value As String)
            ' After load, the value goes through ChangeSymbol's checks; before load it is stored
            ' upper-cased without being checked against oListSymbols.
            If bLoaded Then
                ChangeSymbol(value)
            Else
                m_SymbolList = value.Trim.ToUpper
            End If
        End Set
    End Property

    ''' <summary>The months covered, as text ("12").</summary>
    Public Property TypeList() As String
        Get
            Return m_TypeList
        End Get
        Set(ByVal value As String)
            ' Nothing is checked or asked here; LoadControls replaces a value outside Months with
            ' "12".
            m_TypeList = value.Trim
        End Set
    End Property

    Public Sub LoadControls()
        ' Both boxes are set while bLoaded is still False, so their change handlers return and
        ' only the one request below is made.
        cboSymbol.Text = m_SymbolList
        If Not cboMonths.Items.Contains(m_TypeList) Then m_TypeList = "12"
        cboMonths.SelectedItem = m_TypeList
        bLoaded = True
        GetWebService()
    End Sub

    ''' <summary>Only a symbol of oListSymbols is asked for; any other text is left and the symbol kept.</summary>
    Private Sub ChangeSymbol(ByVal strSymbol As String)
        strSymbol = strSymbol.Trim.ToUpper
        ' The symbol already shown is also refused, so Enter on it asks nothing; the box goes back
        ' to the shown symbol.
        If strSymbol = m_SymbolList OrElse Not oListSymbols.Contains(strSymbol) Then
            cboSymbol.Text = m_SymbolList
            Exit Sub
        End If
        m_SymbolList = strSymbol
        cboSymbol.Text = strSymbol
        RaiseEvent ItemChange(m_SymbolList, m_TypeList)
        GetWebService()
    End Sub

    Private Sub GetWebService()
        ' With no symbol, nothing is asked and the grid stays as it is.
        If m_SymbolList = "" Then Exit Sub
        Try
            RaiseEvent StartGetWs(m_SymbolList, "SET")
            RaiseEvent EnableLoading()
            ' For example "AAA|12"; the same text is the user state the reply must carry.
            strAsked = m_SymbolList & "|" & m_TypeList
            WebServices.ReturnValueAsync(m_KeyAuth, "0181", strAsked, strAsked)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("GetWebService", ex.Message)
        End Try
    End Sub

    ''' <summary>Rows "|"-separated, one a quarter oldest first: "year/quarter;F1..F9;G1..G8" (1 or 0).</summary>
    Private Sub WebServices_ReturnValueCompleted(ByVal sender As Object, ByVal e As ReturnValueCompletedEventArgs) Handles WebServices.ReturnValueCompleted
        RaiseEvent Disableloading()
        Try
            ' An error, or a reply to an earlier request, leaves the grid as it was.
            If e.Error IsNot Nothing OrElse CStr(e.UserState) <> strAsked Then Exit Sub
            ' Rows need at least 18 fields (the label, 9 F tests and 8 G tests); shorter rows,
            ' including the empty one an empty reply gives, are dropped, and the order sent is
            ' kept.
            Dim lstQuarters As List(Of String()) = e.Result.Split("|"c).Select(Function(s) s.Split(";"c)).Where(Function(f) f.Length >= 18).ToList()
            gridScore.Rows.Clear()
            ' The first column holds the test names and has the symbol as its header.
            gridScore.Columns.Clear()
            gridScore.DefaultCellStyle.ForeColor = NormalColor
            gridScore.Columns.Add("Test", m_SymbolList)
            For Each f As String() In lstQuarters
                ' The label must hold a "/": "2024/3" becomes "Q3/2024".
                gridScore.Columns.Add(f(0), "Q" & f(0).Split("/"c)(1) & "/" & f(0).Split("/"c)(0))
            Next
            ' F tests start at field 1 and G tests at field 10 (1 + 9); with both flags off, only
            ' the name column is left.
            If DisplayFscore Then ShowScore("F-Score", FScoreTests, lstQuarters, 1)
            If DisplayGscore Then ShowScore("G-Score", GScoreTests, lstQuarters, 10)
            RaiseEvent LoadComplete(m_SymbolList, "S")
        Catch ex As Exception
            RaiseEvent SendErrorMsg("WebServices_ReturnValueCompleted", ex.Message)
        End Try
    End Sub

    ''' <summary>One row a test (fields from intFirst on), then the score row.</summary>
    Private Sub ShowScore(ByVal strScore As String, ByVal strTests As String, ByVal lstQuarters As List(Of String()), ByVal intFirst As Integer)
        Dim arrTests As String() = strTests.Split(";"c)
        ' One counter per quarter; with no quarters, the array is empty and the loops do not run.
        Dim arrSum(lstQuarters.Count - 1) As Integer
        For t As Integer = 0 To arrTests.Length - 1
            Dim oRow As DataGridViewRow = gridScore.Rows(gridScore.Rows.Add(arrTests(t)))
            For q As Integer = 0 To lstQuarters.Count - 1
                ' Only the exact text "1" passes; anything else, including an empty field, counts
                ' as 0.
                Dim bPass As Boolean = (lstQuarters(q)(intFirst + t) = "1")
                If bPass Then arrSum(q) += 1
                ' Quarter q is in column q + 1, because column 0 holds the test name.
                oRow.Cells(q + 1).Value = If(bPass, "1", "0")
                oRow.Cells(q + 1).Style.ForeColor = If(bPass, UpColor, DownColor)
            Next
        Next
        Dim oScore As DataGridViewRow = gridScore.Rows(gridScore.Rows.Add(strScore))
        ' The row style sets the score row apart from the test rows.
        oScore.DefaultCellStyle.BackColor = SubHeaderBgColor
        oScore.DefaultCellStyle.ForeColor = NormalColor
        For q As Integer = 0 To lstQuarters.Count - 1
            ' 7 of 9 tests passed shows as "7/9".
            oScore.Cells(q + 1).Value = arrSum(q).ToString & "/" & arrTests.Length
        Next
    End Sub

    Private Sub cboSymbol_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cboSymbol.KeyDown
        ' Enter does nothing before load.
        If e.KeyCode = Keys.Enter AndAlso bLoaded Then ChangeSymbol(cboSymbol.Text)
    End Sub

    Private Sub cboSymbol_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboSymbol.SelectedIndexChanged
        ' SelectedItem is Nothing while the typed text matches no item, and that case is skipped.
        If bLoaded AndAlso cboSymbol.SelectedItem IsNot Nothing Then ChangeSymbol(CStr(cboSymbol.SelectedItem))
    End Sub

    Private Sub cboMonths_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboMonths.SelectedIndexChanged
        ' Before load, or when the choice is unchanged (as when LoadControls sets it), nothing is
        ' asked.
        If Not bLoaded OrElse CStr(cboMonths.SelectedItem) = m_TypeList Then Exit Sub
        m_TypeList = CStr(cboMonths.SelectedItem)
        RaiseEvent ItemChange(m_SymbolList, m_TypeList)
        GetWebService()
    End Sub

    Private Sub gridScore_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles gridScore.Enter
        RaiseEvent Activated()
    End Sub

    ''' <summary>Space (the host's hot key): the symbol box takes the typing.</summary>
    Public Sub OnSpaceBar()
        cboSymbol.Focus()
    End Sub

    ''' <summary>Esc (the host sends it also when the window is deactivated): text typed in the symbol box is dropped for the symbol shown.</summary>
    Public Sub OnEsc()
        ' The box goes back to the shown symbol rather than being left empty.
        cboSymbol.Text = m_SymbolList
    End Sub

    ''' <summary>A right click names the symbol shown for the host's Open With menu.</summary>
    Private Sub gridScore_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles gridScore.MouseDown
        ' A right click anywhere names the one symbol shown, whatever row is under the mouse.
        If e.Button = MouseButtons.Right AndAlso m_SymbolList <> "" Then RaiseEvent OpenWith(m_SymbolList)
    End Sub

End Class
