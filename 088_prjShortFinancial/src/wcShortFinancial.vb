Imports TorneRel.Libraries.WebService.wsRef

''' <summary>What the user's feature permission allows: Advance adds the quarter statements.</summary>
Public Enum enumPermission
    None
    Basic
    Advance
End Enum

''' <summary>
''' Short financial statements of one symbol: revenue, net profit, net profit margin and their
''' growth over the period before, per year or (Advance) per quarter, for the years FromYear to
''' ToYear, the last MaxColumn periods held, from the quarterly results (Cmd 0175, asked from the
''' year before FromYear for the first growth). ListRowDisplay names the rows shown; the trend
''' graph (DisplayTrendGraph) charts the chosen row.
''' </summary>
Public Class wcShortFinancial
    Inherits UserControl

    Public Event Active()
    Public Event Disableloading()
    Public Event EnableLoading()
    Public Event Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
    Public Event ItemChanged(ByVal Symbol As String, ByVal strFromYear As String, ByVal strToYear As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event StartGetWS(ByVal Symbol As String, ByVal TypeSymbol As String)

    ''' <summary>The rows of the statements, in their order.</summary>
    Public Const RowNames As String = "Revenue,Net Profit,% Net Profit Margin,% Revenue Growth,% Net Profit Growth"

    Public UpColor As Color = Color.Lime
    Public DownColor As Color = Color.Red
    Public NoChgColor As Color = Color.Yellow
    Public NormalColor As Color = Color.White
    Public ValueColor As Color = Color.Cyan
    Public HeaderBgColor, FontHeaderColor, SubHeaderBgColor As Color
    Public AutoComplete As Boolean = True
    ''' <summary>Years are shown in the Buddhist era (AD + 543); FromYear and ToYear stay AD.</summary>
    Public IsBuddhistDate As Boolean
    ''' <summary>The symbols that have statements; one of them or of the ComboBox items is asked for.</summary>
    Public CheckAutoCompleteSymbolLists As New List(Of String)
    Public DisplayAdvanceMode As enumPermission = enumPermission.Basic
    ''' <summary>Periods shown at first (DefaultColumn) and at most (MaxColumn); 0 until the host sets them.</summary>
    Public DefaultColumn, MaxColumn As Integer
    ''' <summary>Special data (DISPLAY_SPECIAL_DATA): an "As of" row with the filing date of each period.</summary>
    Public SpecialData As Boolean
    Public ModeSpecialData As Integer
    Public DisplayTrendGraph As Boolean

    Private WithEvents ComboBox_AutoComplete As New ComboBox With {.Width = 90}
    Private WithEvents cboFromYear As New ComboBox With {.Width = 60, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private WithEvents cboToYear As New ComboBox With {.Width = 60, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private WithEvents optYear As New RadioButton With {.Text = "Year", .AutoSize = True, .Checked = True}
    Private WithEvents optQuarter As New RadioButton With {.Text = "Quarter", .AutoSize = True}
    Private ReadOnly lblNote As New Label With {.AutoSize = True, .ForeColor = Color.Red}
    Private WithEvents PictureBox1 As New PictureBox With {.Dock = DockStyle.Bottom, .Height = 150, .BackColor = Color.Black, .Visible = False}
    Private WithEvents gridData As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .RowHeadersVisible = False,
        .AllowUserToAddRows = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
    Private WithEvents WebServices As New Service()
    Private m_KeyAuth As String = ""
    Private m_URL As String = ""
    Private m_SymbolList As String = ""
    Private m_FromYear As String = ""
    Private m_ToYear As String = ""
    Private m_ListRowDisplay As String = RowNames
    Private m_FontName As String = "Tahoma"
    Private m_FontSize As Integer = 9
    Private bLoaded As Boolean
    ''' <summary>The periods held, oldest first: name, as of date, revenue, net profit (NaN where lacking).</summary>
    Private ReadOnly lstPeriods As New List(Of Tuple(Of String, String, Double, Double))

    Public Sub New()
        Dim pnlTop As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 28, .WrapContents = False}
        pnlTop.Controls.AddRange({ComboBox_AutoComplete, cboFromYear, cboToYear, optYear, optQuarter, lblNote})
        Controls.Add(gridData)
        Controls.Add(PictureBox1)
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
            Return gridData.BackgroundColor
        End Get
        Set(ByVal value As Color)
            PictureBox1.BackColor = value
            optYear.ForeColor = NormalColor
            optQuarter.ForeColor = NormalColor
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

#Region "Choices"
    ''' <summary>The symbol shown; once loaded, a new one is asked for at once.</summary>
    Public Property SymbolList() As String
        Get
            Return m_SymbolList
        End Get
        Set(ByVal value As String)
            If bLoaded Then
                ChangeSymbol(value)
            Else
                m_SymbolList = value.Trim.ToUpper
            End If
        End Set
    End Property

    ''' <summary>The first year asked for (AD); text that is not a number throws, as the host expects.</summary>
    Public Property FromYear() As Integer
        Get
            Return CInt(Val(m_FromYear))
        End Get
        Set(ByVal value As Integer)
            m_FromYear = CStr(value)
        End Set
    End Property

    Public Property ToYear() As Integer
        Get
            Return CInt(Val(m_ToYear))
        End Get
        Set(ByVal value As Integer)
            m_ToYear = CStr(value)
        End Set
    End Property

    ''' <summary>The names of the rows shown (of RowNames), joined by ",".</summary>
    Public Property ListRowDisplay() As String
        Get
            Return m_ListRowDisplay
        End Get
        Set(ByVal value As String)
            m_ListRowDisplay = value
            If bLoaded Then ShowData()
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Fills the year lists (ten years back to next year), puts the chosen years in them (the last
    ''' MaxColumn years to next year when none are chosen) and asks for the symbol's statements.
    ''' </summary>
    Public Sub LoadControl()
        If MaxColumn <= 0 Then MaxColumn = Math.Max(DefaultColumn, 1)
        If FromYear = 0 Then FromYear = Now.Year - (MaxColumn - 1)
        If ToYear = 0 Then ToYear = Now.Year + 1
        cboFromYear.Items.Clear()
        cboToYear.Items.Clear()
        For intYear As Integer = Now.Year - 10 To Now.Year + 1
            cboFromYear.Items.Add(YearText(intYear))
            cboToYear.Items.Add(YearText(intYear))
        Next
        cboFromYear.SelectedItem = YearText(FromYear)
        cboToYear.SelectedItem = YearText(ToYear)
        optQuarter.Enabled = DisplayAdvanceMode = enumPermission.Advance
        PictureBox1.Visible = DisplayTrendGraph
        bLoaded = True
        If m_SymbolList <> "" Then GetWebService()
    End Sub

    ''' <summary>Space: the symbol box takes the keys.</summary>
    Public Sub OnSpaceBar()
        ComboBox_AutoComplete.Focus()
    End Sub

    Private Function YearText(ByVal intYear As Integer) As String
        Return CStr(If(IsBuddhistDate, intYear + 543, intYear))
    End Function

    ''' <summary>A symbol of the host's lists is asked for; other text is left.</summary>
    Private Sub ChangeSymbol(ByVal strSymbol As String)
        strSymbol = strSymbol.Trim.ToUpper
        If strSymbol = "" OrElse strSymbol = m_SymbolList Then Exit Sub
        If Not ComboBox_AutoComplete.Items.Contains(strSymbol) AndAlso Not CheckAutoCompleteSymbolLists.Contains(strSymbol) Then
            ComboBox_AutoComplete.Text = m_SymbolList
            Exit Sub
        End If
        m_SymbolList = strSymbol
        RaiseEvent ItemChanged(m_SymbolList, m_FromYear, m_ToYear)
        GetWebService()
    End Sub

    ''' <summary>Asks for the statements of the chosen years; a start year after the end year asks nothing.</summary>
    Private Sub GetWebService()
        Try
            ComboBox_AutoComplete.Text = m_SymbolList
            If FromYear > ToYear Then
                lblNote.Text = "Invalid Selection Year"
                Exit Sub
            End If
            lblNote.Text = ""
            RaiseEvent StartGetWS(m_SymbolList, "SET")
            RaiseEvent EnableLoading()
            WebServices.ReturnValueAsync(m_KeyAuth, "0175", Request(), Request())
        Catch ex As Exception
            RaiseEvent SendErrorMsg("GetWebService", ex.Message)
        End Try
    End Sub

    Private Function Request() As String
        Return m_SymbolList & "|" & (FromYear - 1) & "|" & ToYear
    End Function

    ''' <summary>
    ''' Reply of Cmd 0175: one row a year, "|" between rows, "year;as of date;Q1;Q2;Q3;Q4", each
    ''' quarter "net profit,revenue,company net profit,company revenue" ("N/A" where lacking); the
    ''' consolidated figures are used.
    ''' </summary>
    Private ReadOnly lstYears As New List(Of String())

    Private Sub WebServices_ReturnValueCompleted(ByVal sender As Object, ByVal e As ReturnValueCompletedEventArgs) Handles WebServices.ReturnValueCompleted
        RaiseEvent Disableloading()
        Try
            If e.Error IsNot Nothing OrElse CStr(e.UserState) <> Request() Then Exit Sub
            lstYears.Clear()
            If Not e.Result.StartsWith("WS_ERROR") Then
                For Each strRow As String In e.Result.Split({"|"c}, StringSplitOptions.RemoveEmptyEntries)
                    If strRow.Split(";"c).Length = 6 Then lstYears.Add(strRow.Split(";"c))
                Next
            End If
            ShowData()
            RaiseEvent LoadComplete(m_SymbolList, "SET")
        Catch ex As Exception
            RaiseEvent SendErrorMsg("WebServices_ReturnValueCompleted", ex.Message)
        End Try
    End Sub

    Private Shared Function Figure(ByVal strQuarter As String, ByVal intItem As Integer) As Double
        Dim str As String = strQuarter.Split(","c)(intItem)
        Return If(IsNumeric(str), Val(str) / 1000000, Double.NaN)
    End Function

    ''' <summary>
    ''' The periods of the chosen kind, oldest first: a year (the sums of its quarters held) or a
    ''' quarter of the reply that holds figures.
    ''' </summary>
    Private Sub MakePeriods()
        lstPeriods.Clear()
        For Each arrYear As String() In lstYears
            Dim strYear As String = YearText(CInt(arrYear(0)))
            Dim dblRevenue As Double = 0, dblProfit As Double = 0, bAny As Boolean = False
            For q As Integer = 1 To 4
                Dim dblR As Double = Figure(arrYear(q + 1), 1), dblP As Double = Figure(arrYear(q + 1), 0)
                If Double.IsNaN(dblR) OrElse Double.IsNaN(dblP) Then Continue For
                If optQuarter.Checked Then
                    lstPeriods.Add(Tuple.Create("Q" & q & "/" & strYear, arrYear(1), dblR, dblP))
                Else
                    dblRevenue += dblR : dblProfit += dblP : bAny = True
                End If
            Next
            If bAny Then lstPeriods.Add(Tuple.Create(strYear, arrYear(1), dblRevenue, dblProfit))
        Next
    End Sub

    Private Shared Function Growth(ByVal dblNow As Double, ByVal dblBefore As Double) As Double
        If dblBefore <= 0 Then Return Double.NaN
        Return (dblNow - dblBefore) * 100 / dblBefore
    End Function

    Private Shared Function ValueText(ByVal dbl As Double) As String
        Return If(Double.IsNaN(dbl), "N/A", dbl.ToString("#,##0.00"))
    End Function

    ''' <summary>
    ''' A column a period of the chosen years, the last MaxColumn of them (the year before FromYear
    ''' only gives the first growth), a row a name of ListRowDisplay (SpecialData adds "As of").
    ''' </summary>
    Private Sub ShowData()
        MakePeriods()
        Dim intFirst As Integer = 0
        While intFirst < lstPeriods.Count AndAlso CInt(Val(lstPeriods(intFirst).Item1.Substring(lstPeriods(intFirst).Item1.IndexOf("/"c) + 1))) - If(IsBuddhistDate, 543, 0) < FromYear
            intFirst += 1
        End While
        intFirst = Math.Max(intFirst, lstPeriods.Count - MaxColumn)
        gridData.Columns.Clear()
        gridData.DefaultCellStyle.ForeColor = NormalColor
        gridData.Columns.Add("Item", "Item")
        For i As Integer = intFirst To lstPeriods.Count - 1
            gridData.Columns.Add(lstPeriods(i).Item1, lstPeriods(i).Item1)
        Next
        For Each oColumn As DataGridViewColumn In gridData.Columns
            oColumn.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        Dim lstShown As New List(Of String)(m_ListRowDisplay.Split(","c))
        For Each strRow As String In RowNames.Split(","c)
            If Not lstShown.Contains(strRow) Then Continue For
            Dim lstCells As New List(Of Object) From {strRow}
            For i As Integer = intFirst To lstPeriods.Count - 1
                Dim p = lstPeriods(i)
                Dim b = If(i > 0, lstPeriods(i - 1), Nothing)
                Select Case strRow
                    Case "Revenue" : lstCells.Add(ValueText(p.Item3))
                    Case "Net Profit" : lstCells.Add(ValueText(p.Item4))
                    Case "% Net Profit Margin" : lstCells.Add(ValueText(If(p.Item3 = 0, Double.NaN, p.Item4 * 100 / p.Item3)))
                    Case "% Revenue Growth" : lstCells.Add(ValueText(If(b Is Nothing, Double.NaN, Growth(p.Item3, b.Item3))))
                    Case "% Net Profit Growth" : lstCells.Add(ValueText(If(b Is Nothing, Double.NaN, Growth(p.Item4, b.Item4))))
                End Select
            Next
            gridData.Rows.Add(lstCells.ToArray)
        Next
        If SpecialData Then
            Dim lstCells As New List(Of Object) From {"As of"}
            For i As Integer = intFirst To lstPeriods.Count - 1
                lstCells.Add(lstPeriods(i).Item2)
            Next
            gridData.Rows.Add(lstCells.ToArray)
        End If
        For Each oRow As DataGridViewRow In gridData.Rows
            For i As Integer = 1 To oRow.Cells.Count - 1
                Dim str As String = CStr(oRow.Cells(i).Value)
                oRow.Cells(i).Style.ForeColor = If(Not IsNumeric(str), NormalColor, If(CDbl(str) < 0, DownColor, If(CStr(oRow.Cells(0).Value).StartsWith("%"), UpColor, ValueColor)))
            Next
        Next
        PictureBox1.Invalidate()
    End Sub

    ''' <summary>The trend graph: a bar a period of the selected row (the first when none is), from a zero line.</summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles PictureBox1.Paint
        If gridData.Rows.Count = 0 OrElse gridData.Columns.Count < 2 Then Exit Sub
        Dim oRow As DataGridViewRow = If(gridData.CurrentRow, gridData.Rows(0))
        Dim intCount As Integer = gridData.Columns.Count - 1
        Dim arrValues(intCount - 1) As Double
        Dim dblMax As Double = 1, dblMin As Double = 0
        For i As Integer = 0 To intCount - 1
            Dim str As String = CStr(oRow.Cells(i + 1).Value)
            arrValues(i) = If(IsNumeric(str), CDbl(str), 0)
            dblMax = Math.Max(dblMax, arrValues(i)) : dblMin = Math.Min(dblMin, arrValues(i))
        Next
        Dim sngHeight As Single = PictureBox1.Height - 30, sngWidth As Single = CSng((PictureBox1.Width - 20) / intCount)
        Dim sngZero As Single = CSng(10 + sngHeight * dblMax / (dblMax - dblMin))
        Using oFont As New Font(m_FontName, 7), oText As New SolidBrush(NormalColor)
            For i As Integer = 0 To intCount - 1
                Dim sngBar As Single = CSng(sngHeight * Math.Abs(arrValues(i)) / (dblMax - dblMin))
                Using oBrush As New SolidBrush(If(arrValues(i) < 0, DownColor, UpColor))
                    e.Graphics.FillRectangle(oBrush, 10 + i * sngWidth + sngWidth / 5, If(arrValues(i) >= 0, sngZero - sngBar, sngZero), sngWidth * 3 / 5, sngBar)
                End Using
                e.Graphics.DrawString(gridData.Columns(i + 1).HeaderText, oFont, oText, 10 + i * sngWidth + sngWidth / 5, PictureBox1.Height - 15)
            Next
        End Using
    End Sub

    ''' <summary>The rows to show, ticked in a small dialog; OK shows them.</summary>
    Public Sub ShowFormSetting()
        Using frm As New Form With {.Text = "Setting", .Width = 260, .Height = 240, .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent}
            Dim lstRows As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
            Dim btnOK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
            Dim lstShown As New List(Of String)(m_ListRowDisplay.Split(","c))
            For Each strRow As String In RowNames.Split(","c)
                lstRows.Items.Add(strRow, lstShown.Contains(strRow))
            Next
            frm.Controls.Add(lstRows)
            frm.Controls.Add(btnOK)
            frm.AcceptButton = btnOK
            If frm.ShowDialog(Me) = DialogResult.OK Then ListRowDisplay = String.Join(",", lstRows.CheckedItems.Cast(Of String)())
        End Using
    End Sub

    Private Sub gridData_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles gridData.SelectionChanged
        PictureBox1.Invalidate()
    End Sub

    Private Sub gridData_CellMouseEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles gridData.CellMouseEnter
        If e.RowIndex = -1 AndAlso e.ColumnIndex >= 0 Then RaiseEvent MouseOverColumn(gridData.Columns(e.ColumnIndex).HeaderText)
    End Sub

    Private Sub gridData_CellMouseLeave(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles gridData.CellMouseLeave
        If e.RowIndex = -1 Then RaiseEvent MouseLeaveColumn(False)
    End Sub

    Private Sub gridData_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles gridData.MouseDown, PictureBox1.MouseDown
        RaiseEvent Active()
        RaiseEvent OpenWith(m_SymbolList)
    End Sub

    Private Sub ComboBox_AutoComplete_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox_AutoComplete.Enter
        RaiseEvent Active()
    End Sub

    Private Sub ComboBox_AutoComplete_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ComboBox_AutoComplete.MouseDown
        If m_SymbolList <> "" Then RaiseEvent Drag(m_SymbolList, Color.Yellow)
    End Sub

    Private Sub ComboBox_AutoComplete_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ComboBox_AutoComplete.KeyDown
        If e.KeyCode = Keys.Enter Then ChangeSymbol(ComboBox_AutoComplete.Text)
    End Sub

    Private Sub ComboBox_AutoComplete_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox_AutoComplete.SelectionChangeCommitted
        ChangeSymbol(CStr(ComboBox_AutoComplete.SelectedItem))
    End Sub

    ''' <summary>A new year range is asked for and told to the host; the years are kept in AD.</summary>
    Private Sub cboYear_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles cboFromYear.SelectionChangeCommitted, cboToYear.SelectionChangeCommitted
        Dim intOffset As Integer = If(IsBuddhistDate, 543, 0)
        FromYear = CInt(cboFromYear.SelectedItem) - intOffset
        ToYear = CInt(cboToYear.SelectedItem) - intOffset
        RaiseEvent ItemChanged(m_SymbolList, m_FromYear, m_ToYear)
        If m_SymbolList <> "" Then GetWebService()
    End Sub

    Private Sub optQuarter_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optQuarter.CheckedChanged
        If bLoaded Then ShowData()
    End Sub

End Class
