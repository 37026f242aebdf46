' Lists the broker reports for one symbol under a consensus line and keeps the upside current from
' the broadcast. The host sets the connection, fills the symbol box, sets SymbolList and calls
' LoadControl. GetWebService sends one request tagged with the symbol, and ReturnValueCompleted
' fills the grid and stores the price. ShowUpside then derives each row's upside and the consensus
' from the price and the grid's own target cells. DataIn reruns ShowUpside when a trade arrives
' and repeats the whole request when a new headline arrives, so dblPrice and the grid rows are the
' state shared by these methods.
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.WebService.wsRef

''' <summary>
''' The analysts' forecasts of one SET or mai symbol (Cmd 0172): one row a report (broker,
''' recommendation, target price, upside on the price, EPS forecasts) under a consensus line.
''' Reports of an excepted news category are not asked for; a double click on a report raises its
''' news id. Live: LE moves the price and the upside; NH of the symbol asks for the reports again.
''' </summary>
Public Class wcForecast
    Inherits UserControl

    ''' <summary>
    ''' Raised on a mouse press in the grid and when the symbol box gets focus.
    ''' </summary>
    Public Event Active()
    ''' <summary>
    ''' Carries the news id stored in the Tag of the double-clicked row.
    ''' </summary>
    Public Event DoubleClickColumn(ByVal NewsID As String)
    Public Event Drag(ByVal strSymbol As String, ByVal Color As System.Drawing.Color)
    ''' <summary>
    ''' Raised after each accepted reply with the type "S", including an error reply that leaves the
    ''' grid empty.
    ''' </summary>
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    ''' <summary>
    ''' Raised before every request, always with "SET".
    ''' </summary>
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)

    ''' <summary>News categories the user may not see: reports of these are not listed.</summary>
    Public ExceptCatgory As New List(Of String)

    ''' <summary>
    ''' NorMalColor paints the broker column and goes with Drag. SubHeaderBgColor backs the
    ''' consensus line, and FlashColor backs upside cells changed by a live price while Flash is
    ''' True.
    ''' </summary>
    Public NorMalColor As Color = Color.White
    Public DateTimeColor As Color = Color.Gold
    Public ValueColor As Color = Color.White
    Public FlashColor As Color = Color.DarkBlue
    Public FontColor As Color = Color.White
    Public HeaderBgColor As Color = Color.DimGray
    Public FontHeaderColor As Color = Color.White
    Public SubHeaderBgColor As Color = Color.Gray
    Public Flash As Boolean

    ''' <summary>Grid columns: the upside is counted from the price.</summary>
    Public Const ColumnNames As String = "Date;Broker;Recommendation;Target;Upside %;EPS this year;EPS next year"

    ''' <summary>
    ''' The combo box is added last, so it docks first and sits above the consensus label; the Fill
    ''' grid, added first, takes the rest.
    ''' </summary>
    Private WithEvents ComboBox_AutoComplete As New ComboBox With {.Dock = DockStyle.Top}
    Private ReadOnly LabelConsensus As New Label With {.Dock = DockStyle.Top, .Height = 20}
    Private WithEvents gridForecast As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .RowHeadersVisible = False,
        .AllowUserToAddRows = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, .EnableHeadersVisualStyles = False,
        .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
    Private ReadOnly oPicture As New PictureBox With {.Visible = False}
    ''' <summary>
    ''' Replies come back to ReturnValueCompleted, tagged with the symbol alone.
    ''' </summary>
    Private WithEvents WebServices As New Service()
    Private ReadOnly oMsg As New Message
    Private m_KeyAuth As String = ""
    Private m_URL As String = ""
    Private m_SymbolList As String = ""
    Private m_FontName As String = "Tahoma"
    Private m_FontSize As Integer = 9
    ''' <summary>
    ''' Set by LoadControl. Here it also gates DataIn, so live messages do nothing before loading.
    ''' </summary>
    Private bLoaded As Boolean
    ''' <summary>
    ''' Taken from the reply header and then moved by each LE trade; it is 0 after an error reply,
    ''' which blanks every upside.
    ''' </summary>
    Private dblPrice As Double

    ''' <summary>
    ''' Columns take their names from ColumnNames in order. ShowUpside reads index 2
    ''' (recommendation) and 3 (target), and writes index 4 (upside).
    ''' </summary>
    Public Sub New()
        For Each strName As String In ColumnNames.Split(";"c)
            gridForecast.Columns.Add(strName, strName)
        Next
        Controls.Add(gridForecast)
        Controls.Add(LabelConsensus)
        Controls.Add(ComboBox_AutoComplete)
        Controls.Add(oPicture)
        AutoComplete = True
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

    Public Property Url() As String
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

    Public Property BgColor() As Color
        Get
            Return gridForecast.BackgroundColor
        End Get
        Set(ByVal value As Color)
            gridForecast.DefaultCellStyle.BackColor = value
            gridForecast.BackgroundColor = value
            ' The label's background set here is replaced by SubHeaderBgColor at the next
            ' ShowUpside.
            LabelConsensus.BackColor = value
        End Set
    End Property

    Public Property GridColor() As Color
        Get
            Return gridForecast.GridColor
        End Get
        Set(ByVal value As Color)
            gridForecast.GridColor = value
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            m_FontName = value
            ' Only the grid gets the font; a new Font is built from the stored name and size on
            ' each change.
            gridForecast.Font = New Font(m_FontName, m_FontSize)
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            m_FontSize = value
            gridForecast.Font = New Font(m_FontName, m_FontSize)
        End Set
    End Property
#End Region

    ''' <summary>The symbol shown; once loaded, a new one is asked for at once.</summary>
    Public Property SymbolList() As String
        Get
            Return m_SymbolList
        End Get
        Set(ByVal value As String)
            ' Before loading, the value is only stored; after loading, it goes through
            ' ChangeSymbol's checks.
            If bLoaded Then
                ChangeSymbol(value)
            Else
                m_SymbolList = value.Trim.ToUpper
            End If
        End Set
    End Property

    Public Sub LoadControl()
        ' Unlike the fundamental control, loading applies no button colours; it only allows
        ' fetching and live updates.
        bLoaded = True
        If m_SymbolList <> "" Then GetWebService()
    End Sub

    ''' <summary>Only a symbol of the list the host gives (ComboBox items) is asked for; other text is left.</summary>
    Private Sub ChangeSymbol(ByVal strSymbol As String)
        ' "  ptt " becomes "PTT", and the symbol already shown is not fetched again.
        strSymbol = strSymbol.Trim.ToUpper
        If strSymbol = "" OrElse strSymbol = m_SymbolList Then Exit Sub
        ' Items are compared as exact strings, so only upper-case items can match; other text puts
        ' the current symbol back in the box.
        If Not ComboBox_AutoComplete.Items.Contains(strSymbol) Then
            ComboBox_AutoComplete.Text = m_SymbolList
            Exit Sub
        End If
        ' Stored before the request, because the reply is checked against m_SymbolList.
        m_SymbolList = strSymbol
        GetWebService()
    End Sub

    ''' <summary>Cmd 0172, Param: symbol|excepted categories ('a','b').</summary>
    Private Sub GetWebService()
        Try
            ComboBox_AutoComplete.Text = m_SymbolList
            RaiseEvent StartGetWs(m_SymbolList, "SET")
            ' Blank categories are dropped and the rest are trimmed and quoted: {"A"," B "} gives
            ' "'A','B'". With no categories the Param ends in "|".
            Dim strExcept As String = String.Join(",", ExceptCatgory.Where(Function(c) c.Trim <> "").Select(Function(c) "'" & c.Trim & "'"))
            ' The Param is, for example, "PTT|'A','B'". The symbol itself is the tag.
            WebServices.ReturnValueAsync(m_KeyAuth, "0172", m_SymbolList & "|" & strExcept, m_SymbolList)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("GetWebService", ex.Message)
        End Try
    End Sub

    ''' <summary>Reply: "symbol;price" then "|date;broker;recommendation;target;EPS this year;EPS next year;news id" newest first.</summary>
    Private Sub WebServices_ReturnValueCompleted(ByVal sender As Object, ByVal e As ReturnValueCompletedEventArgs) Handles WebServices.ReturnValueCompleted
        Try
            ' On a service error, the grid and the consensus line keep what they show.
            If e.Error IsNot Nothing Then
                RaiseEvent SendErrorMsg("WebServices_ReturnValueCompleted", e.Error.Message)
                Exit Sub
            End If
            ' A reply for a symbol no longer current is dropped. For example, after switching from
            ' PTT to AOT, a late PTT reply does not clear the AOT rows.
            If CStr(e.UserState) <> m_SymbolList Then Exit Sub
            ' The rows are cleared before the header is checked, so an error reply leaves an empty
            ' grid and "no forecast".
            gridForecast.Rows.Clear()
            Dim arrRecords As String() = e.Result.Split("|"c)
            Dim arrHead As String() = arrRecords(0).Split(";"c)
            ' A header with fewer than two fields, or "ERROR" anywhere in the reply, sets the
            ' price to 0.
            dblPrice = If(arrHead.Length < 2 OrElse e.Result.Contains("ERROR"), 0, Val(arrHead(1)))
            For i As Integer = 1 To arrRecords.Length - 1
                Dim f As String() = arrRecords(i).Split(";"c)
                ' A report record needs all seven fields, or it is skipped.
                If f.Length < 7 Then Continue For
                ' The upside cell starts empty for ShowUpside to fill. The reply's fields 4 and 5
                ' move to columns 5 and 6, and field 6 goes into the Tag instead of a column.
                Dim intRow As Integer = gridForecast.Rows.Add(f(0), f(1), f(2), Val(f(3)).ToString("0.00"), "", Val(f(4)).ToString("0.00"), Val(f(5)).ToString("0.00"))
                With gridForecast.Rows(intRow)
                    .Tag = f(6)
                    .DefaultCellStyle.ForeColor = ValueColor
                    .Cells(0).Style.ForeColor = DateTimeColor
                    .Cells(1).Style.ForeColor = NorMalColor
                End With
            Next
            gridForecast.ColumnHeadersDefaultCellStyle.BackColor = HeaderBgColor
            gridForecast.ColumnHeadersDefaultCellStyle.ForeColor = FontHeaderColor
            ' False means the first fill never flashes; only live trades do.
            ShowUpside(False)
            RaiseEvent LoadComplete(m_SymbolList, "S")
        Catch ex As Exception
            RaiseEvent SendErrorMsg("WebServices_ReturnValueCompleted", ex.Message)
        End Try
    End Sub

    ''' <summary>The upside of each target on the price, and the consensus: average target, its upside and the count of each recommendation.</summary>
    Private Sub ShowUpside(ByVal bFlash As Boolean)
        Dim lstTargets As New List(Of Double)
        For Each oRow As DataGridViewRow In gridForecast.Rows
            ' Targets are read back from the formatted cells with Val, so the consensus always
            ' matches what is on screen.
            Dim dblTarget As Double = Val(oRow.Cells(3).Value)
            lstTargets.Add(dblTarget)
            oRow.Cells(4).Value = Upside(dblTarget)
            ' Each pass sets the background again, so a cell flashed by one trade returns to the
            ' grid colour at the next reload or with Flash off.
            oRow.Cells(4).Style.BackColor = If(bFlash AndAlso Flash, FlashColor, gridForecast.DefaultCellStyle.BackColor)
        Next
        ' With no rows the consensus shows only the symbol; this avoids Average, which throws on
        ' an empty list.
        If lstTargets.Count = 0 Then
            LabelConsensus.Text = m_SymbolList & ": no forecast"
        Else
            ' Rows are grouped by their recommendation text in order of first appearance, giving
            ' for example "Buy 3 Hold 1".
            Dim strCounts As String = String.Join(" ", gridForecast.Rows.Cast(Of DataGridViewRow).GroupBy(Function(r) CStr(r.Cells(2).Value)).Select(Function(g) g.Key & " " & g.Count()))
            ' With price 50 and targets 55 and 60, the average is 57.50 and the upside is 15.00%;
            ' with price 0 the upside is left blank.
            LabelConsensus.Text = String.Format("{0}  Price {1:0.00}  Average target {2:0.00}  Upside {3}%  {4}", m_SymbolList, dblPrice, lstTargets.Average(), Upside(lstTargets.Average()), strCounts)
        End If
        LabelConsensus.ForeColor = FontColor
        LabelConsensus.BackColor = SubHeaderBgColor
    End Sub

    Private Function Upside(ByVal dblTarget As Double) As String
        ' Target 55 on price 50 gives "10.00", and target 45 gives "-10.00". A price of 0 gives an
        ' empty string instead of dividing.
        Return If(dblPrice = 0, "", ((dblTarget - dblPrice) * 100 / dblPrice).ToString("0.00"))
    End Function

    ''' <summary>Live messages of the symbol: LE (a trade: the price) and NH (a new headline: the reports are asked for again).</summary>
    Public Sub DataIn(ByVal strText As String)
        Try
            ' Live messages are ignored until a symbol is set and LoadControl has run.
            If m_SymbolList = "" OrElse Not bLoaded Then Exit Sub
            oMsg.DataInMsg(strText)
            Select Case oMsg.MsgType
                Case "LE"
                    ' The share is compared case-sensitively, and a price of 0 or less is ignored.
                    If oMsg.GetValue(Message.SET_LE.Share) <> m_SymbolList OrElse Val(oMsg.GetValue(Message.SET_LE.ExcPrice)) <= 0 Then Exit Sub
                    dblPrice = Val(oMsg.GetValue(Message.SET_LE.ExcPrice))
                    ' True lets the changed upside cells flash when Flash is on; the targets are
                    ' not fetched again.
                    ShowUpside(True)
                Case "NH"
                    If Not String.Equals(oMsg.GetValue(Message.NEWS_NH.Security).Trim, m_SymbolList, StringComparison.OrdinalIgnoreCase) Then Exit Sub
                    ' One excepted category among the comma-separated ones stops the reload.
                    ' ExceptCatgory entries are matched as stored, without trimming.
                    If oMsg.GetValue(Message.NEWS_NH.CategoryID).Split(","c).Any(Function(c) ExceptCatgory.Contains(c.Trim)) Then Exit Sub
                    ' A headline for the symbol repeats the full 0172 request, because the control
                    ' keeps no individual report that it could add.
                    GetWebService()
            End Select
        Catch ex As Exception
            RaiseEvent SendErrorMsg("DataIn", ex.Message)
        End Try
    End Sub

    Private Sub gridForecast_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles gridForecast.CellDoubleClick
        ' A double click on the header row (index -1) raises nothing; a row with no Tag yields
        ' Nothing.
        If e.RowIndex >= 0 Then RaiseEvent DoubleClickColumn(CStr(gridForecast.Rows(e.RowIndex).Tag))
    End Sub

    ''' <summary>Enter picks the typed symbol: it comes as a key press also while the box shows its suggestions, which keep the key down from it.</summary>
    Private Sub ComboBox_AutoComplete_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles ComboBox_AutoComplete.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then ChangeSymbol(ComboBox_AutoComplete.Text)
    End Sub

    Private Sub ComboBox_AutoComplete_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox_AutoComplete.SelectionChangeCommitted
        ChangeSymbol(CStr(ComboBox_AutoComplete.SelectedItem))
    End Sub

    ''' <summary>Space (the host's hot key): the symbol box takes the typing.</summary>
    Public Sub OnSpaceBar()
        ComboBox_AutoComplete.Focus()
    End Sub

    ''' <summary>Esc (the host sends it also when the window is deactivated): text typed in the symbol box is dropped for the symbol shown.</summary>
    Public Sub OnEsc()
        ComboBox_AutoComplete.Text = m_SymbolList
    End Sub

    ''' <summary>A right click names the symbol for the host's Open-With menu; dragging with the left button drags the symbol.</summary>
    Private Sub gridForecast_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles gridForecast.MouseDown
        RaiseEvent Active()
        ' Active is raised on every press; only a right press with a symbol shown also raises
        ' OpenWith.
        If e.Button = MouseButtons.Right AndAlso m_SymbolList <> "" Then RaiseEvent OpenWith(m_SymbolList)
    End Sub

    Private Sub gridForecast_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles gridForecast.MouseMove
        If e.Button = MouseButtons.Left AndAlso m_SymbolList <> "" Then RaiseEvent Drag(m_SymbolList, NorMalColor)
    End Sub

    Private Sub gridForecast_CellMouseEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles gridForecast.CellMouseEnter
        ' Only the header row (RowIndex -1) raises the column name.
        If e.ColumnIndex >= 0 AndAlso e.RowIndex = -1 Then RaiseEvent MouseOverColumn(gridForecast.Columns(e.ColumnIndex).HeaderText)
    End Sub

    Private Sub gridForecast_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles gridForecast.MouseLeave
        RaiseEvent MouseLeaveColumn(False)
    End Sub

    Private Sub ComboBox_AutoComplete_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox_AutoComplete.Enter
        RaiseEvent Active()
    End Sub

End Class
