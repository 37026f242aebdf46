' Shows a paged grid of futures symbols, drawn by a StockGridList into PictureBox1, with eleven
' columns from Symbol to Days to Delivery. Symbols typed into the cboAutoComplete overlay, or
' lists passed to LoadSymbolList, are fetched through one of two asynchronous web-service clients.
' Their completion handlers fill clsSymbol slots, call CalFutureAnalysis, redraw the row and index
' the symbol in the page's lookup collections. Broadcast text enters through DataIn, runs on the
' UI thread and updates matching symbols on every page, but only the active page is redrawn and
' flashed. bGetWs is False while a request is in flight, and that blocks input and broadcasts.
' InnitialPages must create pages before LoadControl builds the grid once and sets bLoaded, after
' which appearance setters apply to the grid.
Imports TorneRel.Libraries.BroadcastMsg
Imports System.Threading
Imports TorneRel.Libraries.StockGridView
Imports System.Math
Imports TorneRel.Libraries.WebService

Public Class wcFuturesAnalysis

    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    ''' <summary>
    ''' Page carries the index of the active page in oPages.ListOfSymbols and idxItem the zero-based
    ''' row, so grid row 3 is reported as 2.
    ''' </summary>
    Public Event ItemChange(ByVal Page As Single, ByVal Symbol As String, ByVal idxItem As Byte)
    Public Event Activated()
    Public Event Drag(ByVal Symbol As String, ByVal Color As Drawing.Color)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer)


    Public Event MouseOverColumn(ByVal strColumn As String)
    ''' <summary>
    ''' Both the grid's MouseLeave and MouseOver handlers raise this with False.
    ''' </summary>
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)

    Public Event SendAlertMsg(ByVal AlertMsg As String)

    Private m_FontHeaderColor As Drawing.Color
    Private m_HeaderBgColor As Drawing.Color
    Private m_FontSize As Integer
    Private m_FontName As String
    Private m_GridColor As Drawing.Color
    Private m_KeyAuth As String
    Private m_NoChgColor As Drawing.Color
    Private m_URL As String
    Private m_UpColor As Drawing.Color
    Private m_DownColor As Drawing.Color
    Private m_ValueColor As Drawing.Color
    Private m_DateTimeColor As Drawing.Color
    Private m_SymbolList As String

    Private strDragSymbol As String
    Private m_Flash As Boolean
    Private m_BgColor As Drawing.Color
    Private m_FlashColor As Drawing.Color
    Private m_CeilingColor As Drawing.Color
    Private m_FloorColor As Drawing.Color


    ''' <summary>
    ''' Extra width added in DrawTable to the measured width of the Symbol column only.
    ''' </summary>
    Private Const SizeCol1 As Integer = 10
    Private Const SizeCol2 As Double = 9

    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return PictureBox1
        End Get
    End Property

    Private m_SortHeaderBgColor As Color = Drawing.Color.Orange
    Public Property SortHeaderBgColor() As Drawing.Color
        Get
            Return m_SortHeaderBgColor
        End Get
        Set(ByVal value As Drawing.Color)
            ' Most appearance setters follow this pattern: the value is stored at once but is
            ' pushed into the grid and repainted only after LoadControl has set bLoaded. Before
            ' that, LoadControl applies this one through SetSortHeaderBgColor.
            If m_SortHeaderBgColor <> value Then
                m_SortHeaderBgColor = value
                If bLoaded Then
                    SetSortHeaderBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FloorColor() As Drawing.Color
        Get
            Return m_FloorColor
        End Get
        Set(ByVal value As Drawing.Color)
            If m_FloorColor <> value Then
                m_FloorColor = value
                If bLoaded Then
                    ' Floor, ceiling and no-change colors all take effect through SetFontColor,
                    ' which recolors only the Symbol and Last cells of the active page. The
                    ' overlay is hidden first so it does not sit over stale colors.
                    VisibleComboBox()
                    SetFontColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property


    Public Property CeilingColor() As Drawing.Color
        Get
            Return m_CeilingColor
        End Get
        Set(ByVal value As Drawing.Color)
            If m_CeilingColor <> value Then
                m_CeilingColor = value
                If bLoaded Then
                    VisibleComboBox()
                    SetFontColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property ComboBox() As ComboBox
        Get
            Return cboAutoComplete
        End Get
        Set(ByVal value As ComboBox)
            ' cboAutoComplete carries Handles clauses, so assigning a new combo moves the KeyDown
            ' and SelectedValueChanged handlers onto it.
            cboAutoComplete = value
        End Set
    End Property


    Public Property FlashColor() As Drawing.Color
        Get
            Return m_FlashColor
        End Get
        Set(ByVal value As Drawing.Color)
            If m_FlashColor <> value Then
                m_FlashColor = value
                ' This setter checks only that the grid exists, not bLoaded, so a flash color set
                ' before LoadControl is already in the grid.
                If Not oGridlist Is Nothing Then
                    oGridlist.FlashColor = m_FlashColor
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property Flash() As Boolean
        Get
            Return m_Flash
        End Get
        Set(ByVal value As Boolean)
            If m_Flash <> value Then
                ' DataInProcess reads this flag when an update arrives. Changing it repaints
                ' nothing and does not stop a flash that is already running.
                m_Flash = value
            End If
        End Set
    End Property

    Public Property SymbolList() As String
        Get
            Return m_SymbolList
        End Get
        Set(ByVal value As String)
            ' LoadControl reads this list only on its first call, so setting it after load fetches
            ' nothing. After load, a value with no semicolon is copied to strDragSymbol, and a
            ' list of several symbols clears it.
            m_SymbolList = value
            If bLoaded = True Then
                If InStr(m_SymbolList, ";") <= 0 Then
                    strDragSymbol = m_SymbolList
                Else
                    strDragSymbol = ""
                End If
            End If
        End Set
    End Property

    Public Property DateTimeColor() As Drawing.Color
        Get
            Return m_DateTimeColor
        End Get
        Set(ByVal value As Drawing.Color)
            If m_DateTimeColor <> value Then
                m_DateTimeColor = value
                If bLoaded Then
                    SetDateTimeColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property ValueColor() As Drawing.Color
        Get
            Return m_ValueColor
        End Get
        Set(ByVal value As Drawing.Color)
            If m_ValueColor <> value Then
                m_ValueColor = value
                If bLoaded Then
                    SetValueColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property DownColor() As Drawing.Color
        Get
            Return m_DownColor
        End Get
        Set(ByVal value As Drawing.Color)
            If m_DownColor <> value Then
                m_DownColor = value
                If bLoaded Then
                    SetFontColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property UpColor() As Drawing.Color
        Get
            Return m_UpColor
        End Get
        Set(ByVal value As Drawing.Color)
            If m_UpColor <> value Then
                m_UpColor = value
                If bLoaded Then
                    SetFontColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Private m_AutoComplete As Boolean = True
    Public Property AutoComplete() As Boolean
        Get
            Return m_AutoComplete
        End Get
        Set(ByVal value As Boolean)
            If m_AutoComplete <> value Then
                m_AutoComplete = value
                If bLoaded Then
                    VisibleComboBox()
                    ' This switches the overlay between a suggesting drop-down and a plain box.
                    ' With AutoComplete off, the KeyDown and SelectedValueChanged handlers skip
                    ' submitted text, so no symbol can be entered.
                    initialAutoComplete()
                End If
            End If
        End Set
    End Property
    Public Property URL() As String
        Get
            Return m_URL
        End Get
        Set(ByVal value As String)
            If m_URL <> value Then
                m_URL = value
                ' Both clients always point at the same address. ws serves single-symbol lookups
                ' and load_ws whole lists.
                ws.Url = m_URL
                load_ws.Url = m_URL
            End If
        End Set
    End Property


    Public WriteOnly Property SetIProxy() As Net.WebProxy
        Set(ByVal value As Net.WebProxy)
            ' The same proxy object is given to both clients.
            ws.Proxy = value
            load_ws.Proxy = value
        End Set
    End Property
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            ' Each connection setting goes to whichever of the two clients exists.
            If Not ws Is Nothing Then ws.Timeout = value
            If Not load_ws Is Nothing Then load_ws.Timeout = value
        End Set
    End Property
    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            If Not ws Is Nothing Then ws.MyKeepAlive = value
            If Not load_ws Is Nothing Then load_ws.MyKeepAlive = value
        End Set
    End Property
    Public WriteOnly Property SetMySoapVersion() As Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As Web.Services.Protocols.SoapProtocolVersion)
            If Not ws Is Nothing Then ws.SoapVersion = value
            If Not load_ws Is Nothing Then load_ws.SoapVersion = value
        End Set
    End Property
    Public WriteOnly Property SetMyHttpVersion() As Version
        Set(ByVal value As Version)
            If Not ws Is Nothing Then ws.MyHttpVersion = value
            If Not load_ws Is Nothing Then load_ws.MyHttpVersion = value
        End Set
    End Property


    Public Property NoChgColor() As Color
        Get
            Return m_NoChgColor
        End Get
        Set(ByVal value As Drawing.Color)
            If m_NoChgColor <> value Then
                m_NoChgColor = value
                If bLoaded = True Then
                    VisibleComboBox()
                    SetFontColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set

    End Property

    Public Property KeyAuth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal value As String)
            If m_KeyAuth <> value Then
                ' Passed as the first argument of every web-service call, so a change affects only
                ' later requests.
                m_KeyAuth = value
            End If
        End Set
    End Property

    Public Property BgColor() As Drawing.Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal value As Drawing.Color)
            If m_BgColor <> value Then
                m_BgColor = value
                If bLoaded = True Then
                    SetBgColor()
                    PictureBox1.Refresh()
                End If

            End If
        End Set

    End Property

    Public Property GridColor() As Drawing.Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal value As Drawing.Color)
            If m_GridColor <> value Then
                m_GridColor = value
                If bLoaded = True Then
                    SetGridColor()
                    PictureBox.Refresh()
                End If
            End If
        End Set

    End Property

    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            If m_FontName <> value Then
                m_FontName = value
                If bLoaded = True Then
                    SetFontName()
                    PictureBox.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            If m_FontSize <> value Then
                m_FontSize = value
                If bLoaded = True Then
                    SetFontSize()
                    PictureBox.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property HeaderBgColor() As Drawing.Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal value As Drawing.Color)
            If m_HeaderBgColor <> value Then
                m_HeaderBgColor = value
                If bLoaded = True Then
                    SetHeaderBgColor()
                    PictureBox.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FontHeaderColor() As Drawing.Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal value As Drawing.Color)
            If m_FontHeaderColor <> value Then
                m_FontHeaderColor = value
                If bLoaded = True Then
                    SetFontHeaderColor()
                    PictureBox.Refresh()
                End If
            End If

        End Set
    End Property

    Private Sub SetFontHeaderColor()
        Try
            Dim i As Integer = 0
            ' Row 0 is the header row, and columns 1 to 11 are the columns built by DrawTable.
            For i = 1 To 11
                oGridlist.ForeColorMatrix(0, i) = m_FontHeaderColor
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try
    End Sub

    Private Sub SetHeaderBgColor()
        Try
            Dim i As Integer = 0
            For i = 1 To 11
                oGridlist.BackColorMatrix(0, i) = m_HeaderBgColor
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try
    End Sub

    Private Sub SetSortHeaderBgColor()
        Try
            oGridlist.SortColor = m_SortHeaderBgColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try
    End Sub

    Private Sub SetFontColor()
        Try
            Dim sym As clsSymbol
            Dim colorMaxMin As Drawing.Color
            If Not oPages.ActivePage Is Nothing Then
                With oGridlist
                    For Each sym In oPages.ActivePage.Symbols.Values
                        ' A symbol with no last price or no prior settle shows in the no-change
                        ' color. Ceiling is tested before floor and before the comparison. For
                        ' example, prior settle 950, last 960 and ceiling 960 gives the ceiling
                        ' color rather than the up color.
                        If sym.Last <> 0 AndAlso sym.PriorSettle <> 0 Then
                            If sym.Last = sym.Ceiling Then
                                colorMaxMin = m_CeilingColor
                            ElseIf sym.Last = sym.Floor Then
                                colorMaxMin = m_FloorColor
                            Else
                                ' The prior settle is the reference and the last price the value
                                ' compared, so a last above the prior settle is colored as up.
                                colorMaxMin = GetCompareColor(sym.PriorSettle, sym.Last)
                            End If
                            .ForeColorMatrix(sym.Row, idx.Symbol) = colorMaxMin
                            .ForeColorMatrix(sym.Row, idx.Last) = colorMaxMin
                        Else
                            .ForeColorMatrix(sym.Row, idx.Symbol) = m_NoChgColor
                            .ForeColorMatrix(sym.Row, idx.Last) = m_NoChgColor

                        End If
                    Next
                End With
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try
    End Sub
    Private Sub SetDateTimeColor()
        Try
            Dim i As Integer
            If Not oPages.ActivePage Is Nothing Then

                ' The keys of Symbols are grid row numbers, so each key addresses its own row
                ' directly.
                For Each i In oPages.ActivePage.Symbols.Keys
                    oGridlist.ForeColorMatrix(i, idx.Time) = m_DateTimeColor
                Next
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try
    End Sub
    Private Sub SetValueColor()
        Try
            Dim i As Integer
            If Not oPages.ActivePage Is Nothing Then

                For Each i In oPages.ActivePage.Symbols.Keys
                    oGridlist.ForeColorMatrix(i, idx.FairValue) = m_ValueColor
                    oGridlist.ForeColorMatrix(i, idx.FairBasis) = m_ValueColor
                    oGridlist.ForeColorMatrix(i, idx.Basis) = m_ValueColor
                    oGridlist.ForeColorMatrix(i, idx.Premium) = m_ValueColor
                    oGridlist.ForeColorMatrix(i, idx.ImpliedRate) = m_ValueColor
                    oGridlist.ForeColorMatrix(i, idx.VolumeSame) = m_ValueColor
                    oGridlist.ForeColorMatrix(i, idx.FundRate) = m_ValueColor
                    oGridlist.ForeColorMatrix(i, idx.DividendYield) = m_ValueColor
                Next
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try
    End Sub
    Private Sub initialAutoComplete()
        Try
            If m_AutoComplete = True Then
                cboAutoComplete.DropDownStyle = ComboBoxStyle.DropDown
                cboAutoComplete.AutoCompleteMode = AutoCompleteMode.Suggest
            Else
                cboAutoComplete.DropDownStyle = ComboBoxStyle.Simple
                cboAutoComplete.AutoCompleteMode = AutoCompleteMode.None
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try
    End Sub

    Private Sub SetBgColor()
        Try
            Dim i As Byte
            Try
                oGridlist.BackColor = m_BgColor
                Me.BackColor = m_BgColor
                PictureBox1.BackColor = m_BgColor

                ' Only the seven idx columns from Last to VolumeSame get an explicit background
                ' per row. The other columns show the grid's BackColor set just above.
                For i = 1 To oGridlist.Rows
                    oGridlist.BackColorMatrix(i, idx.Last) = m_BgColor
                    oGridlist.BackColorMatrix(i, idx.FairValue) = m_BgColor
                    oGridlist.BackColorMatrix(i, idx.FairBasis) = m_BgColor
                    oGridlist.BackColorMatrix(i, idx.Basis) = m_BgColor
                    oGridlist.BackColorMatrix(i, idx.Premium) = m_BgColor
                    oGridlist.BackColorMatrix(i, idx.ImpliedRate) = m_BgColor
                    oGridlist.BackColorMatrix(i, idx.VolumeSame) = m_BgColor
                Next

            Catch ex As Exception
                RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
            End Try
        Finally
            ' LoadControl calls this before bLoaded is set, so the first call skips the repaint.
            If bLoaded = True Then
                PictureBox1.Refresh()
            End If

        End Try

    End Sub

    Private Sub SetGridColor()
        Try
            oGridlist.ColumnBorderColor = m_GridColor
            oGridlist.BorderColor = m_GridColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try
    End Sub

    Private Sub SetFontSize()
        Try
            oGridlist.FontSize = m_FontSize
            ' The overlay font is rebuilt from both the stored name and the stored size, so it
            ' matches the grid after either one changes.
            cboAutoComplete.Font = New Font(m_FontName, m_FontSize)
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try
    End Sub

    Private Sub SetFontName()
        Try
            oGridlist.FontName = m_FontName
            cboAutoComplete.Font = New Font(m_FontName, m_FontSize)
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try
    End Sub

    Public Sub OnESC()
        VisibleComboBox()
    End Sub

    Public Sub OnSpaceBar()
        Try
            VisibleComboBox()
            Dim fontTBL As Drawing.Font
            ' While a request is in flight, the overlay is only hidden and the active row does not
            ' move.
            If Not bGetWs Then Return
            ' The active row advances by one and wraps. With 10 slots, row 3 goes to row 4, and
            ' row 10 goes to row 1; so does having no active symbol.
            If oPages.ActiveSymbol IsNot Nothing AndAlso oPages.ActiveSymbol.Row < oPages.ActivePage.Symbols.Count Then
                Dim iActiveRow As Byte = oPages.ActiveSymbol.Row
                oPages.ActiveSymbol = oPages.ActivePage.Symbols(iActiveRow + 1)
            Else
                oPages.ActiveSymbol = oPages.ActivePage.Symbols(1)
            End If
            fontTBL = New Font(m_FontName, m_FontSize)
            cboAutoComplete.Font = fontTBL
            cboAutoComplete.SelectedText = ""
            ' The overlay is laid exactly over column 1 of the new row and starts with that cell's
            ' text, so Enter or a selection submits it through the combo handlers.
            cboAutoComplete.Text = oGridlist.TextMatrix(oPages.ActiveSymbol.Row, 1)
            cboAutoComplete.Left = oGridlist.GetCellLeft(oPages.ActiveSymbol.Row, 1)
            cboAutoComplete.Top = oGridlist.GetCellTop(oPages.ActiveSymbol.Row, 1)
            cboAutoComplete.Height = oGridlist.RowHeight
            cboAutoComplete.Width = oGridlist.ColumnWidth(1)
            ShowComboBox()
            cboAutoComplete.Focus()
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try
    End Sub

    Public Sub ClearListOfSymbol()
        Dim i, j As Integer
        Dim x As Integer = 0
        Try
            VisibleComboBox()
            ' All four lookups of the active page are emptied before the rows, so broadcasts stop
            ' reaching the cleared symbols.
            oPages.ActivePage.ListUnderlyInPage.Clear()
            oPages.ActivePage.DictSymbolInPage.Clear()
            oPages.ActivePage.DictSymbolSET50.Clear()
            oPages.ActivePage.DictSymbolSingle.Clear()
            For i = 1 To oGridlist.Rows
                ' Rows with an empty Symbol cell are left alone. x counts up from 0 alongside i,
                ' so ItemChange reports each cleared row by its zero-based index.
                If oGridlist.TextMatrix(i, 1) <> "" Then
                    For j = 1 To 11
                        oGridlist.TextMatrix(i, j) = ""
                    Next
                    Dim oSymbol As New clsSymbol
                    oSymbol.Row = i
                    oPages.ActivePage.Symbols(i) = oSymbol
                    RaiseEvent ItemChange(oPages.ListOfSymbols.IndexOf(oPages.ActivePage), "", x)
                End If
                x = x + 1
            Next
            PictureBox1.Refresh()
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        Finally
            If bLoaded = True Then
                PictureBox1.Refresh()
            End If
        End Try
    End Sub

    Public Sub SetNewPageIndex(ByVal pIndex As Integer)
        Try
            ' Only the active page changes here; nothing is redrawn, unlike SetPageIndex.
            oPages.ActivePage = oPages.ListOfSymbols(pIndex)
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try

    End Sub

    Public Sub RemovePage(ByVal removePIndex As Integer)
        Try
            VisibleComboBox()
            ' Neither oPages.ActivePage nor nPageIndex is changed here.
            oPages.ListOfSymbols.RemoveAt(removePIndex)
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try

    End Sub

    Public Sub AddPage()
        Try
            VisibleComboBox()
            Dim oListOfSymbols As New clsListOfSymbols
            Dim i As Integer
            ' The new page gets one empty slot per current grid row, keyed 1 to Rows, and is
            ' appended without becoming active.
            For i = 1 To oGridlist.Rows
                Dim oSymbol As New clsSymbol
                oSymbol.Row = i
                oListOfSymbols.Symbols.Add(i, oSymbol)
            Next
            oPages.ListOfSymbols.Add(oListOfSymbols)
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try

    End Sub

    Public Sub ClearAllGridList()
        Try
            Dim i, j As Integer
            ' Only the displayed text is blanked. The slots and the page's lookups stay, so
            ' broadcasts still update these symbols, and ActiveSymbol ends on the last slot.
            For i = 1 To oPages.ActivePage.Symbols.Count
                oPages.ActiveSymbol = oPages.ActivePage.Symbols(i)
                If (oGridlist.TextMatrix(i, 1) <> "") Then
                    For j = 1 To 11
                        oGridlist.TextMatrix(i, j) = ""
                    Next
                End If
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        Finally
            If bLoaded = True Then
                PictureBox1.Refresh()
            End If
        End Try
    End Sub

    Public Sub SetPageIndex(ByVal Page As Integer)
        Try
            VisibleComboBox()
            Dim Symbol As clsSymbol
            Dim i As Integer
            ' Switches the page and rewrites every row from its slot. VB compares a Nothing Symbol
            ' as equal to "", so never-filled slots take the blank branch. ActiveSymbol is left on
            ' the last slot visited.
            oPages.ActivePage = oPages.ListOfSymbols(Page)
            For Each Symbol In oPages.ActivePage.Symbols.Values
                oPages.ActiveSymbol = Symbol
                If Symbol.Symbol <> "" Then
                    Symbol.RefreshTextData(Me)
                Else
                    For i = 1 To 11
                        oGridlist.TextMatrix(Symbol.Row, i) = ""
                    Next
                End If
            Next

        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        Finally
            If bLoaded = True Then
                PictureBox1.Refresh()
            End If
        End Try

    End Sub

    Public Sub InnitialPages(ByVal Page As Integer, ByVal Row As Integer)
        Try
            ' Discards all existing pages, then builds Page pages of Row empty slots each, keyed 1
            ' to Row, and activates page 0. This must run before LoadControl, because DrawRow
            ' reads ActivePage.Symbols.Count.
            oPages.ListOfSymbols.Clear()
            Dim i, j As Byte
            For i = 1 To Page
                Dim lstSymbols As New clsListOfSymbols
                For j = 1 To Row
                    Dim oSym As New clsSymbol
                    oSym.Row = j
                    lstSymbols.Symbols.Add(j, oSym)
                Next
                oPages.ListOfSymbols.Add(lstSymbols)
            Next
            oPages.ActivePage = oPages.ListOfSymbols(0)

        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try

    End Sub


    Private Sub RefreshPicturebox()
        PictureBox1.Refresh()
    End Sub

    Private Sub RefreshPictureboxProcess()
        ' Repaint requests from broadcasts are dropped, not queued, while the worker is still busy
        ' from an earlier one.
        If BgWorkerPictureBox.IsBusy <> True Then
            ' Start the asynchronous operation.
            BgWorkerPictureBox.RunWorkerAsync()
        End If
    End Sub
    Public Delegate Sub RefreshPictureboxCallBack()
    Private Sub BgWorkerPictureBox_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BgWorkerPictureBox.DoWork
        ' The repaint runs on the UI thread. The worker then sleeps 200 ms while still counted as
        ' busy, which caps broadcast-driven repaints at about five a second.
        Me.Invoke(New RefreshPictureboxCallBack(AddressOf RefreshPicturebox))
        Thread.Sleep(200)
    End Sub

    Public Sub DataIn(ByVal TextdataIn As String)
        Try
            ' Invoke blocks the calling thread until DataInProcess has run on the UI thread, so
            ' each message is fully applied before DataIn returns. If Invoke fails, for example
            ' before the control has a handle, the error is reported instead.
            Me.Invoke(New DataInHandler(AddressOf DataInProcess), TextdataIn)
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try
    End Sub


    Public Delegate Sub DataInHandler(ByVal TextDataIn As String)
    Private Sub DataInProcess(ByVal Text As String)

        Dim strMessageError As String = ""
        Dim strValue As String = ""
        Dim strValue2 As String = ""

        Dim dblOldPriceLast As Double = 0
        Dim oSymbol As clsSymbol = Nothing
        Dim oSymbol1 As clsSymbol = Nothing
        Dim oSymbol2 As clsSymbol = Nothing

        Dim oSET50 As clsSymbol = Nothing
        Try
            ' Messages that arrive while a web request is pending are discarded, not buffered, so
            ' values can lag until the next update for that symbol.
            If Text = "" Then Return
            If bGetWs = False Then Return
            ' oMsg is parsed in place and read by the cases below, so it holds only the current
            ' message.
            oMsg.DataInMsg(Text)
            Select Case oMsg.MsgType
                Case "IS" 'set50index
                    strValue = ""
                    strValue2 = ""
                    Try
                        strValue = oMsg.GetValue(Message.SET_IS.MarketDomain)
                        strValue2 = oMsg.GetValue(Message.SET_IS.MarketRefCd)
                        ' Only an index message carrying exactly these two field values is
                        ' applied. Any other message of this type changes nothing.
                        If strValue = "A" AndAlso strValue2 = "95" Then
                            Dim dblOldIndex As Double = 0
                            ' Every page is scanned, not just the active one, so hidden pages stay
                            ' current. Every symbol in a page's SET50 dictionary gets the new
                            ' index; it is recalculated only when the value changed, and only rows
                            ' on the active page are redrawn.
                            For Each oSym As clsListOfSymbols In oPages.ListOfSymbols
                                If oSym.ListUnderlyInPage.Contains("SET50") Then
                                    For Each oSET50 In oSym.DictSymbolSET50.Values
                                        With oSET50
                                            dblOldIndex = ChkVal(.SET50Index)
                                            .SET50Index = ChkVal(oMsg.GetValue(Message.SET_IS.IndexValue))
                                            If dblOldIndex <> .SET50Index Then
                                                .CalFutureAnalysis()
                                                If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oSym) Then
                                                    '--- Refresh marketdepth textData information
                                                    .RefreshTextData(Me)
                                                    ' Flashing is limited to the five columns that
                                                    ' depend on the index, and is skipped for rows whose
                                                    ' last price is zero.
                                                    If Flash AndAlso ChkVal(.Last) <> 0.0 Then
                                                        oGridlist.FlashActive(.Row, idx.FairValue)
                                                        oGridlist.FlashActive(.Row, idx.FairBasis)
                                                        oGridlist.FlashActive(.Row, idx.Basis)
                                                        oGridlist.FlashActive(.Row, idx.Premium)
                                                        oGridlist.FlashActive(.Row, idx.ImpliedRate)
                                                    End If
                                                    RefreshPictureboxProcess()
                                                End If
                                            End If
                                        End With
                                    Next
                                End If
                            Next
                        End If
                    Catch ex As Exception
                        strMessageError = "Case IS "
                    End Try

                Case "3S" 'TFEX symbol info.
                    Dim dblOldLast As Double = 0
                    Dim oldVolumn As Integer = 0
                    Dim oldCeiling As Double = 0
                    Dim oldFloor As Double = 0

                    Dim sym As clsSymbol = Nothing
                    Dim bMatched As Boolean = False
                    Try
                        strValue = oMsg.GetValue(Message.TFEX_3S.Symbol)
                        For Each oSym As clsListOfSymbols In oPages.ListOfSymbols
                            ' A symbol can be on several pages, and each page holds its own
                            ' clsSymbol, so every copy is updated and recalculated separately.
                            If oSym.DictSymbolInPage.ContainsKey(strValue) Then : sym = oSym.DictSymbolInPage(strValue)
                                With sym
                                    '---Save Old value
                                    dblOldLast = ChkVal(.Last)
                                    oldVolumn = ChkVal(.NowVolume)

                                    oldCeiling = ChkVal(.Ceiling)
                                    oldFloor = ChkVal(.Floor)

                                    ' The last price is stored as text in the symbol's own format
                                    ' string, so the old-versus-new comparisons below go through
                                    ' ChkVal on both sides.
                                    .Last = CDbl(ChkVal(oMsg.GetValue(Message.TFEX_3S.LastPrice))).ToString(.FormatStringLast)
                                    .NowVolume = ChkVal(oMsg.GetValue(Message.TFEX_3S.AccSameMonVol))
                                    ' Ceiling and floor are read from the last two fields of the
                                    ' message, whatever its field count.
                                    .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))

                                    .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 1))

                                    '---matched last price
                                    If dblOldLast = ChkVal(.Last) AndAlso oldVolumn = ChkVal(.NowVolume) Then
                                        '---matched ceiling
                                        If oldCeiling <> ChkVal(.Ceiling) Then GoTo MatchCeilVal
                                        '---matched floor
                                        If oldFloor <> ChkVal(.Floor) Then GoTo MatchFloorVal
                                        GoTo NoMatchValue
                                    End If
' Both labels fall through to the same recalculation. When last, volume, ceiling and floor are all
' unchanged, the code jumps past it to NoMatchValue; any change lands here.
MatchCeilVal:
MatchFloorVal:
                                    .CalFutureAnalysis()
                                    If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oSym) Then
                                        '--- Refresh marketdepth textData information
                                        .RefreshTextData(Me)
                                        If Flash Then
                                            ' A price change flashes four columns and a volume
                                            ' change flashes one. For example, old last 950 with
                                            ' volume 1000, then new last 950 with volume 1200,
                                            ' recalculates but flashes only VolumeSame.
                                            If dblOldLast <> ChkVal(.Last) Then
                                                oGridlist.FlashActive(.Row, idx.Last)
                                                oGridlist.FlashActive(.Row, idx.Basis)
                                                oGridlist.FlashActive(.Row, idx.Premium)
                                                oGridlist.FlashActive(.Row, idx.ImpliedRate)
                                            End If
                                            If oldVolumn <> ChkVal(.NowVolume) Then
                                                oGridlist.FlashActive(.Row, idx.VolumeSame)
                                            End If
                                        End If

                                        RefreshPictureboxProcess()
                                    End If
NoMatchValue:
                                End With
                            End If
                        Next
                    Catch ex As Exception
                        strMessageError = "Case 3S "
                    End Try


                Case "3N" 'TFEX symbol info.
                    Dim dblOldceiling As Double = 0
                    Dim dblOldfloor As Double = 0
                    Dim sym As clsSymbol = Nothing
                    Try
                        strValue = oMsg.GetValue(Message.TFEX_3N.Symbol)
                        ' Messages with 15 fields or fewer are ignored entirely.
                        If oMsg.GetFieldCount > 15 Then

                            For Each oSym As clsListOfSymbols In oPages.ListOfSymbols
                                If oSym.DictSymbolInPage.ContainsKey(strValue) Then : sym = oSym.DictSymbolInPage(strValue)

                                    With sym
                                        '---save old value 
                                        dblOldceiling = ChkVal(.Ceiling)
                                        dblOldfloor = ChkVal(.Floor)
                                        .Ceiling = ChkVal(oMsg.GetValue(Message.TFEX_3N.MaxLimit))
                                        .Floor = ChkVal(oMsg.GetValue(Message.TFEX_3N.MinLimit))
                                        '---matched ceiling
                                        If dblOldceiling <> ChkVal(.Ceiling) OrElse dblOldfloor <> ChkVal(.Floor) Then
                                            ' Recalculates only when a limit actually changed,
                                            ' redraws only on the active page and never flashes.
                                            ' Failures in this case are not passed to
                                            ' SendErrorMsg.
                                            .CalFutureAnalysis()
                                            If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oSym) Then
                                                '--- Refresh marketdepth textData information
                                                .RefreshTextData(Me)
                                                RefreshPictureboxProcess()
                                            End If
                                        End If
                                    End With
                                End If
                            Next
                        End If
                    Catch ex As Exception
                    End Try
                Case "3X" 'TFEX symbol info.
                    Dim dblOldceiling As Double = 0
                    Dim dblOldfloor As Double = 0
                    Dim sym As clsSymbol = Nothing
                    Try
                        strValue = oMsg.GetValue(Message.TFEX_3X.Symbol)
                        For Each oSym As clsListOfSymbols In oPages.ListOfSymbols
                            If oSym.DictSymbolInPage.ContainsKey(strValue) Then : sym = oSym.DictSymbolInPage(strValue)
                                With sym
                                    '---save old value
                                    dblOldceiling = ChkVal(.Ceiling)
                                    dblOldfloor = ChkVal(.Floor)

                                    ' Same flow as "3N", but the limits come from the
                                    ' percentCeiling and percentFloor fields and there is no
                                    ' field-count check.
                                    .Ceiling = ChkVal(oMsg.GetValue(Message.TFEX_3X.percentCeiling))
                                    .Floor = ChkVal(oMsg.GetValue(Message.TFEX_3X.percentFloor))
                                    If dblOldceiling <> ChkVal(.Ceiling) OrElse dblOldfloor <> ChkVal(.Floor) Then
                                        .CalFutureAnalysis()
                                        If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oSym) Then
                                            '--- Refresh marketdepth textData information
                                            .RefreshTextData(Me)
                                            RefreshPictureboxProcess()
                                        End If
                                    End If
                                End With
                            End If
                        Next
                    Catch ex As Exception
                    End Try
                Case "LE" 'set50index
                    Dim dblOldIndex As Double = 0
                    Try
                        strValue = oMsg.GetValue(Message.SET_LE.Symbol)
                        For Each oSym As clsListOfSymbols In oPages.ListOfSymbols
                            ' DictSymbolSingle holds one symbol per underlying, so each page
                            ' updates at most one row per "LE" message. That row is the first
                            ' symbol added for that underlying.
                            If oSym.DictSymbolSingle.ContainsKey(strValue) Then : Dim strSymbol As clsSymbol = oSym.DictSymbolSingle(strValue)
                                With strSymbol
                                    dblOldIndex = ChkVal(.SET50Index)
                                    .SET50Index = ChkVal(oMsg.GetValue(Message.SET_LE.IndexValue))
                                    If dblOldIndex <> .SET50Index Then
                                        .CalFutureAnalysis()
                                        If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oSym) Then
                                            '--- Refresh marketdepth textData information
                                            .RefreshTextData(Me)
                                            If Flash AndAlso ChkVal(.Last) <> 0.0 Then
                                                oGridlist.FlashActive(.Row, idx.FairValue)
                                                oGridlist.FlashActive(.Row, idx.FairBasis)
                                                oGridlist.FlashActive(.Row, idx.Basis)
                                                oGridlist.FlashActive(.Row, idx.Premium)
                                                oGridlist.FlashActive(.Row, idx.ImpliedRate)
                                            End If
                                            RefreshPictureboxProcess()
                                        End If
                                    End If
                                End With
                            End If
                        Next
                    Catch ex As Exception
                        strMessageError = "Case LE "
                    End Try

            End Select
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & " : " & strMessageError)
        End Try
    End Sub

    ''' <summary>
    ''' Both values are rounded to two decimals before comparing, so differences under half a
    ''' hundredth show as no change. For example, 950.004 and 950.001 both become 950.00. They are
    ''' formatted as numbers: Mono's Format returns the style itself for a String.
    ''' </summary>
    Public Function GetCompareColor(ByVal CompareValue As String, ByVal InputValue As String) As Drawing.Color
        CompareValue = Format(CDbl(ChkVal(CompareValue)), "#,##0.00")
        InputValue = Format(CDbl(ChkVal(InputValue)), "#,##0.00")
        ' With both values rounded, a prior settle of 950.00 and an input of 951.50 give the up
        ' color, 948.00 the down color, and 950.00 the no-change color.
        If CDbl(InputValue) > CDbl(CompareValue) Then
            Return m_UpColor
        ElseIf CDbl(InputValue) < CDbl(CompareValue) Then
            Return m_DownColor
        Else
            Return m_NoChgColor
        End If
    End Function

    Private Function GetSizeColumn(ByVal strNameColumn As String) As Double
        Dim Output As Double
        Try
            'Create a graphics object from the PictureBox
            Using pictureBoxGraphics As Graphics = Graphics.FromHwnd(PictureBox1.Handle)

                'Create a font that will be drawn into the PictureBox
                Using fontTBL As New Font(m_FontName, m_FontSize)
                    ' Measures the header text padded with three "X" characters in the current
                    ' font. Output stays 0 if measuring fails.
                    Dim stringSize As SizeF = pictureBoxGraphics.MeasureString("XX" & strNameColumn & "X", fontTBL)
                    ' The width is rounded to whole pixels, formatted, and converted back to
                    ' Double on assignment; for example, 63.4 becomes 63.
                    Output = Math.Round(stringSize.Width).ToString("#,###.00")
                End Using
            End Using
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try
        Return Output
    End Function

    Private Sub DrawTable()
        Dim strNameColumn As String = ""
        Dim SizeCol As Double = 0
        Try
            With oGridlist
                Dim i As Single
                ' Columns are built in a fixed order from 1 to 11. Each header text doubles as the
                ' column name, which the type loop below matches.
                For i = 1 To 11

                    If i = 1 Then
                        strNameColumn = "Symbol"
                    ElseIf i = 2 Then
                        strNameColumn = "Last"
                    ElseIf i = 3 Then
                        strNameColumn = "Fair Value"
                    ElseIf i = 4 Then
                        strNameColumn = "Fair Basis"
                    ElseIf i = 5 Then
                        strNameColumn = "Basis"
                    ElseIf i = 6 Then
                        strNameColumn = "Premium"
                    ElseIf i = 7 Then
                        strNameColumn = "Implied Rate"
                    ElseIf i = 8 Then
                        strNameColumn = "Vol.Chg."
                    ElseIf i = 9 Then
                        strNameColumn = "Fund Rate"
                    ElseIf i = 10 Then
                        strNameColumn = "Dividend Yield"
                    ElseIf i = 11 Then
                        strNameColumn = "Days to Delivery"
                    End If
                    SizeCol = GetSizeColumn(strNameColumn)

                    If strNameColumn = "Symbol" Then
                        SizeCol = SizeCol + SizeCol1
                    End If

                    ' Header colors come straight from the current fields, so header colors set
                    ' before LoadControl need no separate call.
                    .AddColumn(strNameColumn, SizeCol, m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.AlignCenter)
                    .InitialEditColumn(strNameColumn, SizeCol, StockGridList.TypeColumnSort.None)
                    .FontBoldMatrix(0, i) = True
                Next
                .PolygonColor = m_FontHeaderColor

                Dim oCol As clsColumn
                .ColumnBorder3D = System.Windows.Forms.Border3DStyle.RaisedOuter
                For Each oCol In oGridlist.Columns
                    ' The column whose name equals idx.Symbol.ToString sorts as text; every other
                    ' column sorts as a number.
                    If oCol.Name = idx.Symbol.ToString Then
                        oCol.TypeColumn = StockGridList.TypeColumnSort.String
                    Else
                        oCol.TypeColumn = StockGridList.TypeColumnSort.Number
                    End If
                Next

                ' The grid draws into PictureBox1. Mouse and wheel events on the control are
                ' handed to the grid by the handlers below.
                .PictureBox = PictureBox1

                .AutoScrollBar = True
                .ColumnHeaderVisible = True
                .CanSelectionRow = False
                .CanSwapColumn = False
                .CanSortByColumn = True
                .CanResizeColumn = True
            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try
    End Sub

    Private Sub DrawRow()
        Try
            Dim i, j As Integer
            ' Adds one grid row per slot on the active page, so ActivePage must already be set.
            ' The Symbol column aligns left and every other column right.
            For i = 1 To oPages.ActivePage.Symbols.Count
                With oGridlist
                    .AddItem("")
                    For j = 1 To 11
                        If j = 1 Then
                            .TextAlignMatrix(i, 1) = StockGridList.TextAlign.AlignLeft
                        Else
                            .TextAlignMatrix(i, j) = StockGridList.TextAlign.AlignRight
                        End If
                    Next
                End With
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try
    End Sub

    Private Sub VisibleComboBox()
        Try
            If (Not cboAutoComplete Is Nothing) AndAlso cboAutoComplete.Visible Then cboAutoComplete.Visible = False
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try
    End Sub

    Private Sub ShowComboBox()
        Try
            If (Not cboAutoComplete Is Nothing) AndAlso Not cboAutoComplete.Visible Then cboAutoComplete.Visible = True

        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try
    End Sub

    Private Sub ClearGridListByRow(ByVal Row As Integer)
        Try

            ' Removes the row's symbol from every lookup before the slot is replaced, so
            ' broadcasts stop updating it. The DictSymbolSingle entry goes only if it points at
            ' this very object, because another symbol with the same underlying may own it.
            If oPages.ActiveSymbol.Symbol IsNot Nothing Then
                oPages.ActivePage.ListUnderlyInPage.Remove(oPages.ActiveSymbol.Underly)
                oPages.ActivePage.DictSymbolInPage.Remove(oPages.ActiveSymbol.Symbol)
                oPages.ActivePage.DictSymbolSET50.Remove(oPages.ActiveSymbol.Symbol)
                If oPages.ActiveSymbol.Underly IsNot Nothing AndAlso oPages.ActivePage.DictSymbolSingle.ContainsKey(oPages.ActiveSymbol.Underly) AndAlso oPages.ActivePage.DictSymbolSingle(oPages.ActiveSymbol.Underly) Is oPages.ActiveSymbol Then oPages.ActivePage.DictSymbolSingle.Remove(oPages.ActiveSymbol.Underly)
                Dim j As Integer
                For j = 1 To 11
                    oGridlist.TextMatrix(Row, j) = ""
                Next
                ' A fresh clsSymbol takes the slot, and ItemChange reports the emptied row by its
                ' zero-based index.
                oPages.ActiveSymbol = New clsSymbol
                oPages.ActiveSymbol.Row = Row
                oPages.ActivePage.Symbols(Row) = oPages.ActiveSymbol
                RaiseEvent ItemChange(oPages.ListOfSymbols.IndexOf(oPages.ActivePage), oPages.ActiveSymbol.Symbol, oPages.ActiveSymbol.Row - 1)
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try
    End Sub

    Private Function ChkInAutoComplete(ByVal text As String) As Boolean
        If text <> "" Then
            ' This is an exact match against the overlay's custom source. Callers pass upper-cased
            ' text, so only upper-case entries in the source can match.
            If cboAutoComplete.AutoCompleteCustomSource.Contains(text) = True Then Return True
        Else
            Return False
        End If
        Return False
    End Function

    Private Sub ChkStepAgian()
        Dim iActiveRow As Integer = oPages.ActiveSymbol.Row
        ' Steps the active row back by one, with row 1 staying put. The next space-bar advance
        ' then returns to the row just edited: row 5 becomes 4, and OnSpaceBar moves back to 5.
        Select Case iActiveRow
            Case 1
                oPages.ActiveSymbol = oPages.ActivePage.Symbols(iActiveRow)
            Case Else
                oPages.ActiveSymbol = oPages.ActivePage.Symbols(iActiveRow - 1)
        End Select
    End Sub

    ''' <summary>
    ''' Returns True when the symbol is already on the active page; in that case it alerts and steps
    ''' the active row back, with row 1 moving to the last row. Returns False if anything fails.
    ''' </summary>
    Private Function ChkSymbolInPage(ByVal nSymbol As String) As Boolean
        Dim bStatus As Boolean
        Try
            If (Not oPages.ActivePage Is Nothing) AndAlso oPages.ActivePage.DictSymbolInPage.ContainsKey(nSymbol) Then
                RaiseEvent SendAlertMsg("This symbol already exist in this page!")
                '---change forcus
                Dim iActiveRow As Byte = oPages.ActiveSymbol.Row
                Select Case iActiveRow
                    ' Row 1 steps to the last row, so OnSpaceBar, which wraps from the last row to
                    ' row 1, lands back on row 1.
                    Case 1 : oPages.ActiveSymbol = oPages.ActivePage.Symbols(oGridlist.Rows)
                    Case Else
                        oPages.ActiveSymbol = oPages.ActivePage.Symbols(iActiveRow - 1)
                End Select
                bStatus = True
            End If
            Return bStatus
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try
    End Function

    Private Function GetFundRate2Dicimal(ByVal strFundRate As String) As String
        Dim strOuput As String = ""
        Try

            If InStr(strFundRate, ".") > 0 Then
                ' InStr is 1-based, so the substring keeps two digits after the point: "3.14159"
                ' gives "3.14". Without a point, or with fewer than two decimals such as "3.1",
                ' the result is "".
                strOuput = strFundRate.Substring(0, InStr(strFundRate, ".") + 2)
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try

        Return strOuput

    End Function


    ''' <summary>
    ''' Client for single-symbol lookups. Its completion writes into whatever slot
    ''' oPages.ActiveSymbol holds when the result arrives. The mouse and space-bar handlers check
    ''' bGetWs, so they do not move that slot in the meantime.
    ''' </summary>
    Private WithEvents ws As New wsRef.Service
    Private Sub GetWebservice(ByVal strSymbol As String)
        Try
            ' bGetWs is cleared before the call, so no other entry, space-bar move or broadcast
            ' can act until the completion handler sets it again. The typed symbol shows at once
            ' in the no-change color while the request runs.
            If bGetWs Then
                bGetWs = False
                oGridlist.TextMatrix(oPages.ActiveSymbol.Row, 1) = strSymbol
                oGridlist.ForeColorMatrix(oPages.ActiveSymbol.Row, 1) = m_NoChgColor
                RaiseEvent StartGetWs((strSymbol), "TFEX")
                ws.ReturnValueAsync(m_KeyAuth, "097", strSymbol)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try
    End Sub

    Private Sub ws_ReturnValueCompleted(ByVal sender As System.Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Dim text As String = ""
        Try
            text = e.Result
            ' A result that is empty, or that contains "exception" in any case, leaves the slot's
            ' data unchanged.
            If text <> "" AndAlso InStr(text.ToLower, "exception") <= 0 Then
                Dim strArrString2() As String = Nothing
                Dim strArrString1() As String = Nothing
                strArrString2 = text.Split(";")
                With oPages.ActiveSymbol
                    ' Lookups of the symbol this row held before no longer point at this slot.
                    If .Symbol IsNot Nothing AndAlso .Symbol <> "" Then
                        oPages.ActivePage.ListUnderlyInPage.Remove(.Underly)
                        oPages.ActivePage.DictSymbolInPage.Remove(.Symbol)
                        oPages.ActivePage.DictSymbolSET50.Remove(.Symbol)
                        If .Underly IsNot Nothing AndAlso oPages.ActivePage.DictSymbolSingle.ContainsKey(.Underly) AndAlso oPages.ActivePage.DictSymbolSingle(.Underly) Is oPages.ActiveSymbol Then oPages.ActivePage.DictSymbolSingle.Remove(.Underly)
                    End If
                    ' Fields arrive in fixed positions 0 to 11: symbol, last, prior settle,
                    ' ceiling, floor, days to delivery, dividend yield, index, current volume,
                    ' previous volume, fund rate and underlying. Fewer than twelve fields throws,
                    ' and the error is reported.
                    .Symbol = strArrString2(0)
                    .Last = ChkVal(strArrString2(1))
                    .SetFormatValueLast(.Last)
                    .PriorSettle = ChkVal(strArrString2(2))
                    .Ceiling = ChkVal(strArrString2(3))
                    .Floor = ChkVal(strArrString2(4))
                    .DaysDelivery = ChkVal(strArrString2(5))
                    .DividendYield = ChkVal(strArrString2(6))
                    .SET50Index = ChkVal(strArrString2(7))

                    .NowVolume = ChkVal(strArrString2(8))
                    .PrevVolume = ChkVal(strArrString2(9))
                    ' The fund rate is kept as text with two decimals; for example, 2.5 becomes
                    ' "2.50".
                    .FundRate = CDbl(ChkVal(strArrString2(10))).ToString("#,###0.00")
                    .Underly = strArrString2(11)

                    ' The analysis runs before RefreshTextData, so the row shows values derived
                    ' from the new fields.
                    .CalFutureAnalysis()
                    .RefreshTextData(Me)
                    oPages.ActivePage.ListUnderlyInPage.Add(.Underly)
                    If Not oPages.ActivePage.DictSymbolInPage.ContainsKey(.Symbol) Then oPages.ActivePage.DictSymbolInPage.Add(.Symbol, oPages.ActiveSymbol)
                    ' Symbols on "SET50" are indexed by symbol name for "IS" messages; all others
                    ' are indexed by underlying for "LE" messages. For an underlying, the first
                    ' symbol added keeps the entry.
                    If .Underly = "SET50" AndAlso Not oPages.ActivePage.DictSymbolSET50.ContainsKey(.Symbol) Then
                        oPages.ActivePage.DictSymbolSET50.Add(.Symbol, oPages.ActiveSymbol)
                    ElseIf Not oPages.ActivePage.DictSymbolSingle.ContainsKey(.Underly) Then
                        oPages.ActivePage.DictSymbolSingle.Add(.Underly, oPages.ActiveSymbol)
                    End If
                End With
            Else
                oPages.ActiveSymbol.Symbol = oPages.ActiveSymbol.Symbol
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        Finally
            ' The finally block always repaints, raises LoadComplete and ItemChange, and sets
            ' bGetWs back, so a failed or rejected lookup never leaves the control locked.
            PictureBox1.Refresh()
            RaiseEvent LoadComplete("", "TFEX")

            RaiseEvent ItemChange(oPages.ListOfSymbols.IndexOf(oPages.ActivePage), oPages.ActiveSymbol.Symbol, (oPages.ActiveSymbol.Row - 1))
            bGetWs = True
        End Try
    End Sub

    Public Sub LoadSymbolList(ByVal strSymbolList As String, ByVal pIndex As Integer)
        Dim strArrString2() As String = Nothing
        Dim strArrString1() As String = Nothing
        Dim strValue As String = ""

        Try
            VisibleComboBox()
            ' Unlike GetLoadSymbolList, this method takes the page from pIndex and clears that
            ' page's lookups before the request.
            oPages.ActivePage = oPages.ListOfSymbols(pIndex)
            bGetWs = False
            oPages.ActivePage.ListUnderlyInPage.Clear()
            oPages.ActivePage.DictSymbolInPage.Clear()
            oPages.ActivePage.DictSymbolSET50.Clear()
            oPages.ActivePage.DictSymbolSingle.Clear()
            ' Everything before a "#" is dropped: "name#A;B;C" fills slots with A, B and C and
            ' sends "A;B;C". Only the text between the first and second "#" is used.
            If InStr(strSymbolList, "#") > 0 Then
                strArrString1 = strSymbolList.Split("#")
                strArrString2 = strArrString1(1).Split(";")
                strValue = strArrString1(1)
            Else
                strArrString2 = strSymbolList.Split(";")
                strValue = strSymbolList
            End If

            Dim i As Integer
            For i = 1 To strArrString2.Length
                ' Names are written into slots 1 to n before the data arrives. More names than
                ' slots throws, which lands in the catch below.
                oPages.ActivePage.Symbols(i).Symbol = strArrString2(i - 1)
            Next
            RaiseEvent StartGetWs("", "TFEX")
            load_ws.ReturnValueAsync(m_KeyAuth, "097", strValue)
        Catch ex As Exception
            ' After a failure here the completion handler will not run, so this catch raises
            ' LoadComplete and unlocks the control itself.
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
            RaiseEvent LoadComplete("", "TFEX")
            bGetWs = True
        Finally
            PictureBox1.Refresh()
        End Try

    End Sub

    Private WithEvents load_ws As New wsRef.Service

    ''' <summary>
    ''' Same parsing as LoadSymbolList, used by the first LoadControl call. Here the page comes from
    ''' nPageIndex and the page's lookups are not cleared.
    ''' </summary>
    Private Sub GetLoadSymbolList(ByVal strSymbolList As String)
        Dim strArrString2() As String = Nothing
        Dim strArrString1() As String = Nothing
        Dim strValue As String = ""
        Try
            bGetWs = False

            oPages.ActivePage = oPages.ListOfSymbols(nPageIndex)

            If InStr(strSymbolList, "#") > 0 Then
                strArrString1 = strSymbolList.Split("#")
                strArrString2 = strArrString1(1).Split(";")
                strValue = strArrString1(1)
            Else
                strArrString2 = strSymbolList.Split(";")
                strValue = strSymbolList
            End If
            Dim i As Integer
            For i = 1 To strArrString2.Length
                oPages.ActivePage.Symbols(i).Symbol = strArrString2(i - 1)
            Next
            RaiseEvent StartGetWs("", "TFEX")
            load_ws.ReturnValueAsync(m_KeyAuth, "097", strValue)
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
            RaiseEvent LoadComplete("", "TFEX")
            bGetWs = True
        Finally
            PictureBox1.Refresh()
        End Try

    End Sub

    Private Sub load_ws_ReturnValueCompleted(ByVal sender As System.Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles load_ws.ReturnValueCompleted
        Dim strTemp As String = ""
        Dim strArrSymbol() As String = Nothing
        Dim strArrString() As String = Nothing
        Try
            strTemp = e.Result
            ' A result containing "error" or "exception" in any case is ignored entirely, but the
            ' finally block still unlocks the control.
            If InStr(strTemp.ToLower, "error") <= 0 AndAlso InStr(strTemp.ToLower, "exception") <= 0 Then
                ' Records are separated by "|" and fill slots in order, record 0 into row 1. A
                ' record of only semicolons blanks its row, so "A;…|;;;|C;…" leaves row 2 empty.
                strArrSymbol = Split(strTemp, "|")
                Dim i, j As Integer
                For i = 0 To UBound(strArrSymbol)
                    ' ActiveSymbol follows each record, so it ends on the slot of the last record.
                    ' A record beyond the last slot raises an error, which is reported.
                    oPages.ActiveSymbol = oPages.ActivePage.Symbols(i + 1)
                    With oPages.ActiveSymbol
                        If strArrSymbol(i).Replace(";", "") <> "" Then
                            strArrString = strArrSymbol(i).Split(";")
                            .Symbol = strArrString(0)
                            .Last = ChkVal(strArrString(1))
                            .SetFormatValueLast(.Last)
                            .PriorSettle = ChkVal(strArrString(2))

                            .Ceiling = ChkVal(strArrString(3))
                            .Floor = ChkVal(strArrString(4))
                            .DaysDelivery = ChkVal(strArrString(5))
                            .DividendYield = ChkVal(strArrString(6))
                            .SET50Index = ChkVal(strArrString(7))

                            .NowVolume = ChkVal(strArrString(8))
                            .PrevVolume = ChkVal(strArrString(9))
                            .FundRate = CDbl(ChkVal(strArrString(10))).ToString("#,###0.00")
                            .Underly = strArrString(11)

                            .CalFutureAnalysis()
                            .RefreshTextData(Me)
                            oPages.ActivePage.ListUnderlyInPage.Add(.Underly)
                            If Not oPages.ActivePage.DictSymbolInPage.ContainsKey(.Symbol) Then oPages.ActivePage.DictSymbolInPage.Add(.Symbol, oPages.ActiveSymbol)
                            If .Underly = "SET50" AndAlso Not oPages.ActivePage.DictSymbolSET50.ContainsKey(.Symbol) Then
                                oPages.ActivePage.DictSymbolSET50.Add(.Symbol, oPages.ActiveSymbol)
                            ElseIf Not oPages.ActivePage.DictSymbolSingle.ContainsKey(.Underly) Then
                                oPages.ActivePage.DictSymbolSingle.Add(.Underly, oPages.ActiveSymbol)
                            End If
                        Else
                            For j = 1 To 11
                                oGridlist.TextMatrix(.Row, j) = ""
                            Next
                        End If

                    End With

                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        Finally
            ' No ItemChange is raised for the rows filled here, unlike the single-symbol handler.
            RaiseEvent LoadComplete("", "TFEX")
            bGetWs = True
            PictureBox1.Refresh()
        End Try

    End Sub

    Public Sub LoadControl()
        Try
            ' The body runs only once. DrawTable must come before DrawRow so that rows get cells
            ' for all eleven columns. The appearance calls that follow apply values set before
            ' loading.
            If bLoaded = False Then
                DrawTable()
                DrawRow()
                SetFontName()
                SetFontSize()
                SetGridColor()
                SetBgColor()
                SetSortHeaderBgColor()
                initialAutoComplete()

                ' A list that is empty or only semicolons skips the request and just activates
                ' page nPageIndex.
                If m_SymbolList <> "" AndAlso m_SymbolList.Replace(";", "") <> "" Then
                    GetLoadSymbolList(m_SymbolList)

                Else
                    oPages.ActivePage = oPages.ListOfSymbols(nPageIndex)
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        Finally
            ' bLoaded is set even when loading fails, so later property changes go to the grid and
            ' a second call does nothing.
            bLoaded = True
        End Try

    End Sub

    Private Sub wcFuturesAnalysis_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try
    End Sub

    Private Sub wcFuturesAnalysis_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        Try
            ' Wheel events on the control are passed to the grid so it can scroll.
            oGridlist.OnMouseWheel(sender, e)
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try
    End Sub

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        oGridlist = New StockGridList
        oMsg = New Message
        ' The pages collection starts empty; InnitialPages or AddPage fills it.
        oPages = New clsPagesCollection
    End Sub
    Public WithEvents oGridlist As StockGridList
    Private oMsg As Message
    Public oPages As clsPagesCollection
    ''' <summary>
    ''' Page index used by LoadControl and GetLoadSymbolList; LoadSymbolList uses its own argument
    ''' instead.
    ''' </summary>
    Public nPageIndex As Integer = 0
    Private bLoaded As Boolean
    ''' <summary>
    ''' True when no web request is pending. It is public so the host can check whether the control
    ''' is idle.
    ''' </summary>
    Public bGetWs As Boolean = True

    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Try
            Dim CroX, CorY As Integer
            ' Acts only when idle and the point hits a cell. Column 2 of a data row reports its
            ' symbol and row; any other cell reports an empty symbol with the raw row and column.
            If bGetWs AndAlso oGridlist.OnMouseDown(e.X, e.Y) = True Then
                CroX = oGridlist.ColSel : CorY = oGridlist.RowSel
                CroX = oGridlist.ColSel : CorY = oGridlist.RowSel
                If CorY > 0 AndAlso CorY <= oGridlist.Rows AndAlso CroX = 2 Then
                    oPages.ActiveSymbol = oPages.ActivePage.Symbols(CorY)
                    RaiseEvent DoubleClickColumn(oPages.ActiveSymbol.Symbol, oPages.ActiveSymbol.Row, CroX)
                Else
                    RaiseEvent DoubleClickColumn("", CorY, CroX)
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try

    End Sub


    Private Sub PictureBox1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Dim CroX, CorY As Integer
        Try
            ' Activated is raised on every press, even while a request is pending.
            RaiseEvent Activated()
            VisibleComboBox()
            If oGridlist Is Nothing Then : Exit Sub
            ElseIf bGetWs = False Then : Exit Sub
            End If

            If oGridlist.OnMouseDown(e.X, e.Y) = True Then
                CorY = oGridlist.RowSel : CroX = oGridlist.ColSel
                If CorY > 0 AndAlso CorY <= oGridlist.Rows Then
                    ' A left click on a row makes its slot active, and on a filled Symbol cell it
                    ' also raises Drag with the cell's text and color. A right click raises
                    ' OpenWith with the row's symbol, or with "" on empty rows and outside the
                    ' rows.
                    If e.Button = MouseButtons.Left Then
                        oPages.ActiveSymbol = oPages.ActivePage.Symbols(CorY)
                        If CroX = 1 AndAlso oGridlist.TextMatrix(CorY, CroX) <> "" Then
                            RaiseEvent Drag(oGridlist.TextMatrix(CorY, CroX), oGridlist.ForeColorMatrix(CorY, CroX))
                        End If
                    ElseIf e.Button = MouseButtons.Right Then
                        If oGridlist.TextMatrix(CorY, idx.Symbol) <> "" Then
                            RaiseEvent OpenWith(oGridlist.TextMatrix(CorY, idx.Symbol))
                        Else
                            RaiseEvent OpenWith("")
                        End If
                    End If
                Else
                    If e.Button = MouseButtons.Right Then : RaiseEvent OpenWith("") : End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try

    End Sub

    Private Sub PictureBox1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        Try
            ' The overlay is hidden before its text is cleared, so the combo handlers, which
            ' return while it is hidden, ignore this change.
            VisibleComboBox()
            cboAutoComplete.Text = ""
            If Not oGridlist Is Nothing AndAlso bGetWs = True AndAlso e.Button <> MouseButtons.Right Then
                If oGridlist.OnMouseDown(e.X, e.Y) = True Then
                    Dim iRow As Integer = oGridlist.RowSel
                    Dim iCol As Integer = oGridlist.ColSel
                    ' Only the Symbol column of a data row opens the overlay. The existing symbol
                    ' is upper-cased and fully selected, so typing replaces it. The combo handlers
                    ' then act on the slot that MouseDown made active.
                    If iRow > 0 AndAlso iRow <= oGridlist.Rows AndAlso iCol = idx.Symbol Then
                        If oGridlist.TextMatrix(iRow, idx.Symbol) <> "" Then
                            cboAutoComplete.Text = oGridlist.TextMatrix(iRow, idx.Symbol).ToUpper
                        End If

                        cboAutoComplete.SelectionLength = Len(cboAutoComplete.Text)
                        cboAutoComplete.Left = oGridlist.GetCellLeft(iRow, idx.Symbol)
                        cboAutoComplete.Top = oGridlist.GetCellTop(iRow, idx.Symbol)
                        cboAutoComplete.Width = oGridlist.ColumnWidth(idx.Symbol)
                        cboAutoComplete.Height = oGridlist.RowHeight
                        ShowComboBox()
                        cboAutoComplete.Focus()

                    End If
                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)

        Finally
            ' bKeyDown is reset on every release, so an Enter after a new click is not mistaken
            ' for one already handled.
            bKeyDown = False
        End Try
    End Sub

    Private Sub oGridlist_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridlist.MouseLeave
        Try
            RaiseEvent MouseLeaveColumn(False)
            If bGetWs = True Then
                ' The hand cursor appears only over the Last column of a filled row, the same
                ' column the double-click reports. When the control is busy or the row is out of
                ' range, the cursor is left as it was.
                If Row < 1 Then Exit Sub
                If Row > oGridlist.Rows Then Exit Sub
                If oPages.ActivePage.Symbols(Row) Is Nothing Then Exit Sub
            Else
                Exit Sub
            End If
            If Col = idx.Last AndAlso oGridlist.TextMatrix(Row, 1) <> "" Then
                PictureBox1.Cursor = Cursors.Hand
            Else
                PictureBox1.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try

    End Sub


    Private Sub oGridlist_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridlist.MouseOver
        Try
            RaiseEvent MouseLeaveColumn(False)
            If bGetWs = True Then
                ' Same checks and cursor rule as the MouseLeave handler above.
                If Row < 1 Then Exit Sub
                If Row > oGridlist.Rows Then Exit Sub
                If oPages.ActivePage.Symbols(Row) Is Nothing Then Exit Sub
            Else
                Exit Sub
            End If
            If Col = idx.Last AndAlso oGridlist.TextMatrix(Row, 1) <> "" Then
                PictureBox1.Cursor = Cursors.Hand
            Else
                PictureBox1.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' SelectedValueChanged sets this when it has handled an entry, so the Enter key that came with
    ''' that selection is not handled a second time.
    ''' </summary>
    Dim bKeyDown As Boolean
    Dim bMouseWheel As Boolean

    Private Sub cboAutoComplete_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboAutoComplete.KeyDown
        Try
            If cboAutoComplete.Visible = False Then Return
            ' Enter on an empty overlay clears the row and its lookups. An unknown symbol only
            ' steps back, and a known symbol already on the page alerts and steps back. Any other
            ' known symbol starts a web request.
            If e.KeyCode = Keys.Enter AndAlso m_AutoComplete = True AndAlso Not bKeyDown Then
                bKeyDown = False
                Dim componentType As String = cboAutoComplete.Text.ToUpper
                If componentType = "" Then
                    ClearGridListByRow(oPages.ActiveSymbol.Row)
                    ChkStepAgian()
                    PictureBox1.Refresh()
                Else
                    If Not ChkInAutoComplete(componentType) Then
                        ChkStepAgian()
                    Else
                        If Not ChkSymbolInPage(componentType) Then GetWebservice(componentType)
                    End If
                End If
                ' The overlay is emptied and hidden after every Enter outcome.
                cboAutoComplete.Text = ""
                VisibleComboBox()

            End If
            bKeyDown = False
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try
    End Sub


    Private Sub cboAutoComplete_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboAutoComplete.KeyPress

    End Sub


    Private Sub cboAutoComplete_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAutoComplete.SelectedValueChanged

        Try
            If cboAutoComplete.Visible = False Then Exit Sub

            ' Acts only when the chosen text differs from the cell, so re-selecting the row's own
            ' symbol does nothing. Empty text fails the autocomplete check and only steps back; it
            ' does not clear the row as Enter does.
            If oGridlist.TextMatrix(oPages.ActiveSymbol.Row, 1) <> cboAutoComplete.Text AndAlso _
                m_AutoComplete = True AndAlso Not bMouseWheel AndAlso cboAutoComplete.Visible Then
                bKeyDown = True

                Dim componentType As String = cboAutoComplete.Text.ToUpper
                If Not ChkInAutoComplete(componentType) Then
                    ChkStepAgian()
                Else
                    If Not ChkSymbolInPage(componentType) Then GetWebservice(componentType)
                End If
                cboAutoComplete.Text = ""
                VisibleComboBox()

            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message)
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.ClearAllGridList()
    End Sub

End Class
