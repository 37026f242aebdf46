' Shows one symbol's Form 246-2 filings in a single grid filled from an asynchronous web-service
' reply. The host sets the connection properties and SymbolList, then calls LoadControl.
' LoadControl sets bLoaded and sends the first request. Later symbol changes go through
' ChangeSymbol, which only accepts symbols already in the combo box's Items. The reply handler
' drops any reply whose UserState is not the symbol now shown. Otherwise it refills the grid,
' recolours the headers and raises LoadComplete. Mouse, focus and key actions are passed to the
' host as events.
Imports TorneRel.Libraries.WebService.wsRef

''' <summary>
''' The Form 246-2 filings of one SET or mai symbol (Cmd 0173): each report of a holder's
''' acquisition or disposal of a 5% step of the voting shares, newest first; a click on a column
''' header sorts by it.
''' </summary>
Public Class wcForm246
    Inherits UserControl

    ''' <summary>
    ''' Raised on any mouse button press in the grid and when the symbol box gets focus, so the host
    ''' can treat the control as the active one.
    ''' </summary>
    Public Event Active()
    Public Event Drag(ByVal strSymbol As String, ByVal Color As System.Drawing.Color)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)

    ''' <summary>
    ''' These colours are read only when a reply is written into the grid, so a change shows on the
    ''' next load, not on rows already shown.
    ''' </summary>
    Public NorMalColor As Color = Color.White
    Public DateTimeColor As Color = Color.Gold
    Public ValueColor As Color = Color.White
    Public HeaderBgColor As Color = Color.DimGray
    Public FontHeaderColor As Color = Color.White
    ''' <summary>Header colour of the column the rows are sorted by.</summary>
    Public SortHeaderBgColor As Color = Color.SteelBlue

    ''' <summary>
    ''' Split on ";" in New to create the columns in this order. Indexes 3 to 5 get number formats
    ''' and ValueColor, and the reply fields f(0) to f(6) are written in the same order, so all
    ''' three must stay in step.
    ''' </summary>
    Public Const ColumnNames As String = "Date;Filer;Type;Shares;% Before;% After;Method"

    Private WithEvents ComboBox_AutoComplete As New ComboBox With {.Dock = DockStyle.Top}
    Private WithEvents gridForm246 As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .RowHeadersVisible = False,
        .AllowUserToAddRows = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, .EnableHeadersVisualStyles = False,
        .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
    Private ReadOnly oPicture As New PictureBox With {.Visible = False}
    ''' <summary>
    ''' Declared WithEvents so ReturnValueCompleted reaches the handler below.
    ''' </summary>
    Private WithEvents WebServices As New Service()
    Private m_KeyAuth As String = ""
    Private m_URL As String = ""
    Private m_SymbolList As String = ""
    Private m_FontName As String = "Tahoma"
    Private m_FontSize As Integer = 9
    ''' <summary>
    ''' False until LoadControl; until then SymbolList only stores the value and sends no request.
    ''' </summary>
    Private bLoaded As Boolean

    Public Sub New()
        For Each strName As String In ColumnNames.Split(";"c)
            gridForm246.Columns.Add(strName, strName)
        Next
        ' The formats only take effect because the cells get numbers from Val, not text; for
        ' example 1234567 shows as 1,234,567 and 5.1 in columns 4 and 5 shows as 5.10.
        gridForm246.Columns(3).DefaultCellStyle.Format = "#,##0"
        gridForm246.Columns(4).DefaultCellStyle.Format = "0.00"
        gridForm246.Columns(5).DefaultCellStyle.Format = "0.00"
        Controls.Add(gridForm246)
        ' Added after the grid, so WinForms docks it first at the top and the Fill grid takes the
        ' space left.
        Controls.Add(ComboBox_AutoComplete)
        Controls.Add(oPicture)
        ' The suggestions come from the combo box's AutoCompleteCustomSource, which the host
        ' reaches through the ComboBox property.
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
            ' Also passed to the service proxy so the next request goes to this address; KeyAuth,
            ' by contrast, is only stored and sent with each request.
            WebServices.Url = value
        End Set
    End Property

    ''' <summary>
    ''' These write-only setters pass straight to the service proxy and keep no copy, so the values
    ''' cannot be read back from the control.
    ''' </summary>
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
            Return gridForm246.BackgroundColor
        End Get
        Set(ByVal value As Color)
            ' Both are set so the empty area below the last row matches the cells.
            gridForm246.DefaultCellStyle.BackColor = value
            gridForm246.BackgroundColor = value
        End Set
    End Property

    Public Property GridColor() As Color
        Get
            Return gridForm246.GridColor
        End Get
        Set(ByVal value As Color)
            gridForm246.GridColor = value
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            m_FontName = value
            ' A new Font is built from both fields on every change, so setting FontName and then
            ' FontSize builds two fonts and the last one wins.
            gridForm246.Font = New Font(m_FontName, m_FontSize)
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            m_FontSize = value
            gridForm246.Font = New Font(m_FontName, m_FontSize)
        End Set
    End Property
#End Region

    ''' <summary>The symbol shown; once loaded, a new one is asked for at once.</summary>
    Public Property SymbolList() As String
        Get
            Return m_SymbolList
        End Get
        Set(ByVal value As String)
            ' Before LoadControl the value is only trimmed and uppercased and is not checked
            ' against the list; for example " ptt " is stored as "PTT". After LoadControl it must
            ' pass ChangeSymbol.
            If bLoaded Then
                ChangeSymbol(value)
            Else
                m_SymbolList = value.Trim.ToUpper
            End If
        End Set
    End Property

    Public Sub LoadControl()
        bLoaded = True
        ' With no symbol set, loading sends nothing and the grid stays empty.
        If m_SymbolList <> "" Then GetWebService()
    End Sub

    ''' <summary>Only a symbol of the list the host gives (ComboBox items) is asked for; other text is left.</summary>
    Private Sub ChangeSymbol(ByVal strSymbol As String)
        strSymbol = strSymbol.Trim.ToUpper
        ' Blank text, or the symbol already shown, sends no new request.
        If strSymbol = "" OrElse strSymbol = m_SymbolList Then Exit Sub
        If Not ComboBox_AutoComplete.Items.Contains(strSymbol) Then
            ' Text not in the list is replaced with the symbol shown, so the box never shows a
            ' symbol that was not loaded.
            ComboBox_AutoComplete.Text = m_SymbolList
            Exit Sub
        End If
        m_SymbolList = strSymbol
        GetWebService()
    End Sub

    ''' <summary>Cmd 0173, Param: the symbol.</summary>
    Private Sub GetWebService()
        Try
            ComboBox_AutoComplete.Text = m_SymbolList
            RaiseEvent StartGetWs(m_SymbolList, "SET")
            ' The symbol is sent both as the parameter and as the user state. If A is requested,
            ' then B, and A's reply comes last, its UserState "A" differs from m_SymbolList "B"
            ' and the handler ignores it.
            WebServices.ReturnValueAsync(m_KeyAuth, "0173", m_SymbolList, m_SymbolList)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("GetWebService", ex.Message)
        End Try
    End Sub

    ''' <summary>Reply: records joined by "|", "date;filer;type (A/D);shares;% before;% after;method", newest first.</summary>
    Private Sub WebServices_ReturnValueCompleted(ByVal sender As Object, ByVal e As ReturnValueCompletedEventArgs) Handles WebServices.ReturnValueCompleted
        Try
            ' On an error the rows already shown stay as they are and LoadComplete is not raised.
            If e.Error IsNot Nothing Then
                RaiseEvent SendErrorMsg("WebServices_ReturnValueCompleted", e.Error.Message)
                Exit Sub
            End If
            If CStr(e.UserState) <> m_SymbolList Then Exit Sub
            gridForm246.Rows.Clear()
            For Each strRecord As String In e.Result.Split("|"c)
                Dim f As String() = strRecord.Split(";"c)
                ' Records with fewer than 7 fields are skipped, and fields beyond the seventh are
                ' ignored; an empty reply splits into one empty record and leaves the grid empty.
                If f.Length < 7 Then Continue For
                ' The type code "A" becomes Acquisition, "D" becomes Disposal, and any other code
                ' is shown as received. Val reads the leading number of a field and gives 0 when
                ' there is none.
                Dim intRow As Integer = gridForm246.Rows.Add(f(0), f(1), If(f(2) = "A", "Acquisition", If(f(2) = "D", "Disposal", f(2))), Val(f(3)), Val(f(4)), Val(f(5)), f(6))
                With gridForm246.Rows(intRow)
                    ' The row colour is set first, then the date cell and the three value cells
                    ' override it.
                    .DefaultCellStyle.ForeColor = NorMalColor
                    .Cells(0).Style.ForeColor = DateTimeColor
                    For i As Integer = 3 To 5
                        .Cells(i).Style.ForeColor = ValueColor
                    Next
                End With
            Next
            ' Headers are coloured after every fill, with the column in SortedColumn marked.
            ColorHeaders()
            RaiseEvent LoadComplete(m_SymbolList, "S")
        Catch ex As Exception
            RaiseEvent SendErrorMsg("WebServices_ReturnValueCompleted", ex.Message)
        End Try
    End Sub

    Private Sub ColorHeaders()
        For Each oColumn As DataGridViewColumn In gridForm246.Columns
            ' A reference comparison: when no column is sorted, SortedColumn is Nothing and every
            ' header gets HeaderBgColor.
            oColumn.HeaderCell.Style.BackColor = If(oColumn Is gridForm246.SortedColumn, SortHeaderBgColor, HeaderBgColor)
            oColumn.HeaderCell.Style.ForeColor = FontHeaderColor
        Next
    End Sub

    ''' <summary>
    ''' Raised after a header click has sorted the rows, so the highlight moves to the new sort
    ''' column.
    ''' </summary>
    Private Sub gridForm246_Sorted(ByVal sender As Object, ByVal e As EventArgs) Handles gridForm246.Sorted
        ColorHeaders()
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
    Private Sub gridForm246_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles gridForm246.MouseDown
        RaiseEvent Active()
        ' Active is raised on every press, before OpenWith for a right click.
        If e.Button = MouseButtons.Right AndAlso m_SymbolList <> "" Then RaiseEvent OpenWith(m_SymbolList)
    End Sub

    Private Sub gridForm246_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles gridForm246.MouseMove
        ' Raised on every mouse-move event while the left button is held, so one drag gives the
        ' host many Drag events.
        If e.Button = MouseButtons.Left AndAlso m_SymbolList <> "" Then RaiseEvent Drag(m_SymbolList, NorMalColor)
    End Sub

    Private Sub gridForm246_CellMouseEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles gridForm246.CellMouseEnter
        ' RowIndex -1 is the column header row; cells of the data rows raise nothing.
        If e.ColumnIndex >= 0 AndAlso e.RowIndex = -1 Then RaiseEvent MouseOverColumn(gridForm246.Columns(e.ColumnIndex).HeaderText)
    End Sub

    Private Sub gridForm246_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles gridForm246.MouseLeave
        ' Always sends False.
        RaiseEvent MouseLeaveColumn(False)
    End Sub

    Private Sub ComboBox_AutoComplete_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox_AutoComplete.Enter
        RaiseEvent Active()
    End Sub

End Class
