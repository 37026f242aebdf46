' Asks the web service for a ranking of the market chosen in cboType and fills a grid whose Last,
' Chg and %Chg cells are then kept live from LE messages through DataIn. Each request passes the
' market name both as its argument and as the user state, and a reply is kept only if it still
' names the selected market, so a slow reply for a market left behind is dropped. dictPrev holds a
' previous close for each ranked symbol. The reply handler derives it, DataIn may replace it, and
' ShowPrice reads it on every update. Before LoadControl a market change only moves the selection;
' after it, each change raises ItemChange and asks again.
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.WebService.wsRef

''' <summary>
''' The stocks of a market or index ranked by the NVDR share of their traded value on the last
''' trading day (Cmd 0180), largest first; prices kept live from LE. The market is picked in
''' ComboBoxType; its index is what the window saves (IndexSaveSymbolType).
''' </summary>
Public Class ucPercentNvdrTradeValueRanking
    Inherits UserControl

    Public Event Activated()
    Public Event Disableloading()
    Public Event EnableLoading()
    Public Event DoubleClickColumn(ByVal strSymbol As String, ByVal Row As Integer, ByVal col As Integer, ByVal strColName As String)
    Public Event Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
    Public Event ItemChange()
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)

    ''' <summary>
    ''' The order matters, because cells are reached by index: 1 is the symbol, and 2 to 4 are Last,
    ''' Chg and %Chg, which ShowPrice sets.
    ''' </summary>
    Public Const ColumnNames As String = "No.;Symbol;Last;Chg;%Chg;Value (M);NVDR Buy (M);NVDR Sell (M);NVDR Net (M);% NVDR"
    ''' <summary>
    ''' The position in this list is the index IndexSaveSymbolType saves, so reordering it changes
    ''' what a saved index means.
    ''' </summary>
    Public Const Markets As String = "SET;SET50;SET100;mai"

    Public HeaderColor, FontHeaderColor, HeaderSortColor, ValueColor, CeilingColor, FlashColor, ComboBoxColor As Color
    Public UpColor As Color = Color.Lime
    Public DownColor As Color = Color.Red
    Public NoChgColor As Color = Color.Yellow
    Public Flash As Boolean

    Private ReadOnly oToolStrip As New ToolStrip With {.Dock = DockStyle.Top}
    Private WithEvents cboType As New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Private WithEvents gridRanking As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .RowHeadersVisible = False,
        .AllowUserToAddRows = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
    Private WithEvents WebServices As New Service()
    Private ReadOnly oMsg As New Message
    ''' <summary>Previous close of each symbol shown, for the live change.</summary>
    Private ReadOnly dictPrev As New Dictionary(Of String, Double)
    Private m_KeyAuth As String = ""
    Private m_URL As String = ""
    Private m_FontName As String = "Tahoma"
    Private m_FontSize As Integer = 9
    Private bLoaded As Boolean

    Public Sub New()
        For Each strName As String In ColumnNames.Split(";"c)
            ' Columns.Add returns the new index, which is used to make each column unsortable, so
            ' the rows keep the ranking order and their numbers.
            gridRanking.Columns(gridRanking.Columns.Add(strName.Replace(" ", ""), strName)).SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        cboType.Items.AddRange(Markets.Split(";"c))
        ' The first market is selected before load; the change handler ignores it because bLoaded
        ' is still False.
        cboType.SelectedIndex = 0
        oToolStrip.Items.Add(cboType)
        Controls.Add(gridRanking)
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
    Public ReadOnly Property ComboBoxType() As ToolStripComboBox()
        Get
            ' Each call returns a new one-element array holding the same box.
            Return {cboType}
        End Get
    End Property

    Public Property BgColor() As Color
        Get
            Return gridRanking.DefaultCellStyle.BackColor
        End Get
        Set(ByVal value As Color)
            gridRanking.DefaultCellStyle.BackColor = value
            gridRanking.BackgroundColor = value
        End Set
    End Property

    Public Property GridColor() As Color
        Get
            Return gridRanking.GridColor
        End Get
        Set(ByVal value As Color)
            gridRanking.GridColor = value
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            m_FontName = value
            gridRanking.Font = New Font(m_FontName, m_FontSize)
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            m_FontSize = value
            gridRanking.Font = New Font(m_FontName, m_FontSize)
        End Set
    End Property
#End Region

    ''' <summary>The market ranked; a name outside the list is left.</summary>
    Public Property SymbolType() As String
        Get
            Return CStr(cboType.SelectedItem)
        End Get
        Set(ByVal value As String)
            ' The match ignores case, so "MAI" selects "mai"; after load, a new selection asks
            ' again through the change handler.
            Dim intIndex As Integer = Array.FindIndex(Markets.Split(";"c), Function(s) String.Equals(s, value, StringComparison.OrdinalIgnoreCase))
            If intIndex >= 0 Then cboType.SelectedIndex = intIndex
        End Set
    End Property

    ''' <summary>The index of the market in ComboBoxType, as text; one outside the list is left.</summary>
    Public Property IndexSaveSymbolType() As String
        Get
            Return cboType.SelectedIndex.ToString
        End Get
        Set(ByVal value As String)
            Dim intIndex As Integer
            ' "2" selects SET100, while "4", "-1" and text that is not a number leave the
            ' selection as it is.
            If Integer.TryParse(value, intIndex) AndAlso intIndex >= 0 AndAlso intIndex < cboType.Items.Count Then cboType.SelectedIndex = intIndex
        End Set
    End Property

    Public Sub LoadControl()
        bLoaded = True
        GetWebService()
    End Sub

    Private Sub GetWebService()
        Try
            RaiseEvent StartGetWs("", "SET")
            RaiseEvent EnableLoading()
            ' The market name is both the request argument and the user state.
            WebServices.ReturnValueAsync(m_KeyAuth, "0180", SymbolType, SymbolType)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("GetWebService", ex.Message)
        End Try
    End Sub

    ''' <summary>"day#rows": rows "|"-separated, symbol;last;chg;%chg;value;NVDR buy value;NVDR sell value;NVDR net value;% NVDR.</summary>
    Private Sub WebServices_ReturnValueCompleted(ByVal sender As Object, ByVal e As ReturnValueCompletedEventArgs) Handles WebServices.ReturnValueCompleted
        RaiseEvent Disableloading()
        Try
            ' The user state is compared with the market selected now, so an error, or a reply for
            ' another market, leaves the grid as it was.
            If e.Error IsNot Nothing OrElse CStr(e.UserState) <> SymbolType Then Exit Sub
            Dim arrData As String() = e.Result.Split("#"c)
            gridRanking.Rows.Clear()
            dictPrev.Clear()
            gridRanking.DefaultCellStyle.ForeColor = ValueColor
            ' The grid is cleared before this check, so a reply with no rows part leaves it empty.
            If arrData.Length < 2 Then Exit Sub
            For Each strRow As String In arrData(1).Split("|"c)
                Dim f As String() = strRow.Split(";"c)
                If f.Length < 9 Then Continue For
                ' The previous close is the last price less the change: last 25.50 and change 0.50
                ' give 25.00.
                dictPrev(f(0)) = Val(f(1)) - Val(f(2))
                ' The change fields are not shown as sent; ShowPrice works them out again from the
                ' previous close. Value fields are shown in millions through M, and % NVDR with
                ' two decimals.
                gridRanking.Rows.Add(gridRanking.Rows.Count + 1, f(0), "", "", "", M(f(4)), M(f(5)), M(f(6)), M(f(7)), Val(f(8)).ToString("0.00"))
                ShowPrice(gridRanking.Rows(gridRanking.Rows.Count - 1), Val(f(1)))
            Next
            RaiseEvent LoadComplete("", "S")
        Catch ex As Exception
            RaiseEvent SendErrorMsg("WebServices_ReturnValueCompleted", ex.Message)
        End Try
    End Sub

    Private Shared Function M(ByVal strValue As String) As String
        ' Val gives 0 for text that is not a number; "1234567890" shows as "1,234.57".
        Return (Val(strValue) / 1000000.0).ToString("#,##0.00")
    End Function

    Private Sub ShowPrice(ByVal oRow As DataGridViewRow, ByVal dblLast As Double)
        ' dictPrev must already hold the row's symbol.
        Dim dblPrev As Double = dictPrev(CStr(oRow.Cells(1).Value))
        Dim dblChg As Double = dblLast - dblPrev
        oRow.Cells(2).Value = dblLast.ToString("#,##0.00")
        oRow.Cells(3).Value = dblChg.ToString("0.00")
        ' Last 25.50 against a previous close of 25.00 gives a change of 0.50 and 2.00 %; a
        ' previous close of 0 gives 0 % instead of a division by zero.
        oRow.Cells(4).Value = If(dblPrev = 0, 0, dblChg * 100 / dblPrev).ToString("0.00")
        ' All three cells take the colour of the change's sign.
        Dim oColor As Color = If(dblChg > 0, UpColor, If(dblChg < 0, DownColor, NoChgColor))
        For i As Integer = 2 To 4
            oRow.Cells(i).Style.ForeColor = oColor
        Next
    End Sub

    ''' <summary>Live trades (LE) of a ranked symbol move its last price and its change from the previous close.</summary>
    Public Sub DataIn(ByVal strText As String)
        Try
            oMsg.DataInMsg(strText)
            If oMsg.MsgType <> "LE" Then Exit Sub
            Dim strSymbol As String = oMsg.GetValue(Message.SET_LE.Share)
            If Not dictPrev.ContainsKey(strSymbol) Then Exit Sub
            ' Today's change counts from today's previous close (the ranked day's close).
            If Val(oMsg.GetValue(Message.SET_LE.Prev)) > 0 Then dictPrev(strSymbol) = Val(oMsg.GetValue(Message.SET_LE.Prev))
            For Each oRow As DataGridViewRow In gridRanking.Rows
                ' Every row with that symbol is updated.
                If CStr(oRow.Cells(1).Value) = strSymbol Then ShowPrice(oRow, Val(oMsg.GetValue(Message.SET_LE.ExcPrice)))
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("DataIn", ex.Message)
        End Try
    End Sub

    Private Sub cboType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboType.SelectedIndexChanged
        ' A market set through SymbolType or IndexSaveSymbolType before load asks nothing;
        ' LoadControl then asks for whatever is selected.
        If Not bLoaded Then Exit Sub
        RaiseEvent ItemChange()
        GetWebService()
    End Sub

    Private Sub gridRanking_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles gridRanking.CellDoubleClick
        If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
            ' Row and column are passed 1-based, with the column's header text.
            RaiseEvent DoubleClickColumn(CStr(gridRanking.Rows(e.RowIndex).Cells(1).Value), e.RowIndex + 1, e.ColumnIndex + 1, gridRanking.Columns(e.ColumnIndex).HeaderText)
        End If
    End Sub

    ''' <summary>A right click on a row names its symbol for the host's Open With menu.</summary>
    Private Sub gridRanking_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles gridRanking.MouseDown
        Dim intRow As Integer = gridRanking.HitTest(e.X, e.Y).RowIndex
        If e.Button = MouseButtons.Right AndAlso intRow >= 0 Then RaiseEvent OpenWith(CStr(gridRanking.Rows(intRow).Cells(1).Value))
    End Sub

    Private Sub gridRanking_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles gridRanking.MouseLeave
        ' Always passes False.
        RaiseEvent MouseLeaveColumn(False)
    End Sub

    Private Sub gridRanking_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles gridRanking.Enter
        RaiseEvent Activated()
    End Sub

End Class
