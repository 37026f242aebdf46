' Sets up a fund price grid that is drawn into PictureBox1 and handles the mouse, keyboard and
' combo box events that act on it. LoadControl runs the setup steps once. The mouse handlers
' hit-test through oGridList.OnMouseDown, read RowSel and ColSel, point oPages.ActiveSymbol at the
' clicked row and raise events for the host. A left click in column 1 places ComboBox_Autocomplete
' over that cell, and Enter or a list selection then checks the typed symbol and either clears the
' row or fetches the symbol with GetWebService. The flags bIsKeyDown and bIsMouseWheel make sure
' KeyDown, KeyPress and SelectedValueChanged act once per entry.
Imports System.ComponentModel
Imports TorneRel.Libraries.WebService
Imports System.Drawing.Printing
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebServiceAPI
Imports TorneRel.Libraries


Partial Public Class ucPriceFundAdvance
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Setup runs only while bLoaded is False. The Finally block sets bLoaded to True even when a
    ''' step throws, so a failed first load is never retried. The order matters: column definitions,
    ''' texts and minimum widths come before the header and rows are drawn, colors and fonts are
    ''' applied to the drawn grid, and symbols load last.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If bLoaded = False Then
                Call SetColumnBegin()
                Call SetArrTextColumn()
                Call SetMinColumnWidth()
                Call VisibleComboBox()
                'new Layout
                Call ChgStringToList()
                Call DrawHeadTable()
                Call DrawRow()
                Call SetBgColor()
                Call SetFont()
                Call SetGridColor()
                Call SetSortHeaderBgColor()
                Call initialAutoComplete()
                ' GetDateTimeServer is raised after the grid is built and before any symbol list
                ' is loaded.
                RaiseEvent GetDateTimeServer()
                If Not m_SymbolList Is Nothing Then
                    ' A list made only of separators, such as ";;;", becomes "" here and counts as
                    ' empty. The page at nPageIndex is then just made active and no symbols are
                    ' loaded.
                    If m_SymbolList.Replace(";", "") = "" Then
                        oPages.ActivePage = oPages.ListOfSymbols(nPageIndex)
                    Else
                        Call GetLoadSymbolList(m_SymbolList)
                    End If
                Else
                    oPages.ActivePage = oPages.ListOfSymbols(nPageIndex)
                End If

            End If
        Catch ex As Exception
            ' Every handler in this class reports failures the same way: DetectErrorMsg gets
            ' "DeclaringType, Method" text and the exception, and the exception is not rethrown.
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        Finally
            ' Repaints the grid whether setup succeeded, failed or was skipped.
            PictureBox1.Refresh()
            bLoaded = True
        End Try

    End Sub

    Private Sub wcPriceSETAdvance_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Wheel input over the user control is passed to the grid, so the grid scrolls even when the
    ''' pointer is not over PictureBox1.
    ''' </summary>
    Private Sub wcPriceSETAdvance_MouseWheel(sender As Object, e As MouseEventArgs) Handles MyBase.MouseWheel
        Try
            oGridList.OnMouseWheel(sender, e)
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Does anything only when bGetWs is True and the double-click lands on a grid cell. Row 0 is
    ''' the header, so only data rows select a symbol.
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Try
            If bGetWs = True Then
                If oGridList.OnMouseDown(e.X, e.Y) Then
                    Dim Col_DoubleClick As Integer = oGridList.ColSel
                    Dim Row_DoubleClick As Integer = 0
                    Row_DoubleClick = oGridList.RowSel
                    If Row_DoubleClick > 0 Then
                        Dim oIsSymbol As Boolean = False
                        ' FindIndexOf maps the grid row to a symbol of the active page. Storing
                        ' Row on it lets the combo box handlers later know which grid row to edit
                        ' or clear.
                        oPages.ActiveSymbol = oPages.ActivePage.FindIndexOf(Row_DoubleClick)
                        oPages.ActiveSymbol.Row = Row_DoubleClick
                        If Row_DoubleClick > 0 AndAlso oGridList.TextMatrix(Row_DoubleClick, 1) <> "" Then
                            If e.Button = MouseButtons.Left Then
                                ' Only left double-clicks on columns 4 and 6 of a row that has a
                                ' symbol raise DoubleClickColumn. Both pass the column number, so
                                ' the host can tell them apart.
                                Select Case Col_DoubleClick
                                    Case 4
                                        RaiseEvent DoubleClickColumn(oPages.ActiveSymbol.Symbol, Row_DoubleClick, Col_DoubleClick, "", "")
                                    Case 6
                                        RaiseEvent DoubleClickColumn(oPages.ActiveSymbol.Symbol, Row_DoubleClick, Col_DoubleClick, "", "")
                                End Select
                            End If
                        End If
                        oIsSymbol = True
                    End If
                End If
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Activated and VisibleComboBox run on every press. The rest needs a grid, bGetWs set to True,
    ''' and a hit on a cell.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDown
        Try
            RaiseEvent Activated()
            Call VisibleComboBox()
            If Not oGridList Is Nothing Then
                If Not bGetWs = True Then
                    Exit Sub
                End If
                Dim Row_MouseDown As Integer = 0
                Dim Col_MouseDown As Integer = 0
                If oGridList.OnMouseDown(e.X, e.Y) Then
                    Row_MouseDown = oGridList.RowSel
                    Col_MouseDown = oGridList.ColSel
                    If Row_MouseDown > 0 Then
                        oPages.ActiveSymbol = oPages.ActivePage.FindIndexOf(Row_MouseDown)
                        oPages.ActiveSymbol.Row = Row_MouseDown

                    End If
                    If Row_MouseDown > 0 AndAlso Not oGridList.TextMatrix(Row_MouseDown, 1) = "" AndAlso e.Button = MouseButtons.Left Then
                        Dim intCol As Integer = Col_MouseDown
                    End If
                    'menu context
                    If Not oGridList Is Nothing AndAlso Not oGridList.TextMatrix(Row_MouseDown, 1) = "" AndAlso Row_MouseDown > 0 AndAlso e.Button = MouseButtons.Right Then
                        ' A right click on a row that has a symbol raises OpenWith with that
                        ' symbol. Every other press that hits a cell raises OpenWith with an empty
                        ' string.
                        RaiseEvent OpenWith(oGridList.TextMatrix(Row_MouseDown, 1))
                    Else
                        RaiseEvent OpenWith("")
                    End If

                    ' A left press on a filled symbol cell in column 1 starts a drag, passing the
                    ' symbol text and its fore color.
                    If (Not oGridList Is Nothing) AndAlso (Row_MouseDown <> 0) AndAlso (Col_MouseDown = 1) AndAlso (Not oGridList.TextMatrix(Row_MouseDown, Col_MouseDown) = "") AndAlso (e.Button = MouseButtons.Left) Then
                        RaiseEvent Drag(oGridList.TextMatrix(Row_MouseDown, Col_MouseDown), oGridList.ForeColorMatrix(Row_MouseDown, Col_MouseDown))

                    End If


                End If

            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Clears the combo box text before the hit test. The handler then exits early, in this order:
    ''' after saving the column state, when bGetWs is False, when the row is outside 1 to Rows, or
    ''' when the release is below the grid.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseUp
        Try
            Call VisibleComboBox()

            ComboBox_Autocomplete.Text = ""
            If oGridList.OnMouseDown(e.X, e.Y) Then
                Dim Row_MouseDown As Integer = 0
                Dim Col_MouseDown As Integer = 0
                Row_MouseDown = oGridList.RowSel
                Col_MouseDown = oGridList.ColSel
                ' Releasing on the header row resets the grid's scroll bar.
                If Row_MouseDown = 0 Then
                    oGridList.SetDefaultScrollBar()
                End If

                If e.Button = MouseButtons.Left Then
                    ' Any left release on a cell, header included, stores SetSaveColumn in
                    ' SaveColumn before the bGetWs check. This captures column changes made by
                    ' dragging a header.
                    SaveColumn = SetSaveColumn()
                End If
                '''' bug - 9857
                If bGetWs = False Then
                    Exit Sub
                Else
                    ' Keeps FindIndexOf from receiving the header row or a row past the last one.
                    If Row_MouseDown > oGridList.Rows OrElse Row_MouseDown < 1 Then Exit Sub
                End If
                ' With TopPos 10 and Height 400, a release at Y 410 still continues, but at Y 411
                ' it is ignored as below the grid.
                If (e.Y > oGridList.TopPos + oGridList.Height) Then Exit Sub
                oPages.ActiveSymbol = oPages.ActivePage.FindIndexOf(Row_MouseDown)
                oPages.ActiveSymbol.Row = Row_MouseDown
                Dim FactSheet As String = ""
                If e.Button = MouseButtons.Left Then
                    ' A left click in column 57 opens the fact sheet only when one exists. A blank
                    ' or "-" value means there is none, and nothing is raised.
                    If Col_MouseDown = 57 Then
                        FactSheet = oPages.ActiveSymbol.FactSheet
                        If FactSheet.Trim = "" OrElse FactSheet.Trim = "-" Then
                        Else
                            RaiseEvent OpenFactSheetUrl(oPages.ActiveSymbol.Symbol, FactSheet)
                        End If
                    End If
                End If

                ' Clicking the symbol column opens the inline editor. The combo box gets the cell
                ' text in upper case, all of it selected, and is moved and sized to the cell:
                ' column 1 width and row height. Any other button in column 1 returns focus to the
                ' grid.
                If oGridList.ColSel = 1 Then
                    If Col_MouseDown = 1 AndAlso e.Button = MouseButtons.Left Then
                        If oGridList.TextMatrix(Row_MouseDown, 1) Is Nothing Then
                        Else
                            ComboBox_Autocomplete.Text = oGridList.TextMatrix(Row_MouseDown, 1).ToUpper
                        End If
                        '--auto select all text when click
                        ComboBox_Autocomplete.SelectionLength = Len(ComboBox_Autocomplete.Text)
                        ComboBox_Autocomplete.Left = oGridList.GetCellLeft(Row_MouseDown, 1)
                        ComboBox_Autocomplete.Top = oGridList.GetCellTop(Row_MouseDown, 1)
                        ComboBox_Autocomplete.Width = oGridList.ColumnWidth(1)
                        ComboBox_Autocomplete.Height = oGridList.RowHeight
                        Call ShowComboBoxAutoComplete()
                        ComboBox_Autocomplete.Focus()
                    Else
                        PictureBox1.Focus()
                    End If
                Else
                End If
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        Finally
            ' bIsKeyDown is reset after every release, so an earlier selection cannot block the
            ' next Enter.
            bIsKeyDown = False
        End Try
    End Sub

    Private Sub ComboBox_Autocomplete_Click(sender As Object, e As EventArgs) Handles ComboBox_Autocomplete.Click
        RaiseEvent Activated()
    End Sub

    Private Sub ComboBox_Autocomplete_DropDown(sender As Object, e As EventArgs) Handles ComboBox_Autocomplete.DropDown

        ' When the list opens, bIsMouseWheel is cleared, so a value picked from the open list is
        ' handled by SelectedValueChanged.
        bIsMouseWheel = False
    End Sub

    ''' <summary>
    ''' Schedules repeated clears of one grid row. The row travels in the timer's Tag, and
    ''' intClearNumber is reset so the new timer counts from zero.
    ''' </summary>
    Private Sub ConfirmClearAgian(ByVal intTempCurIdx As Integer)
        Try
            Dim tmConfirmClearAgian As New Timer
            AddHandler tmConfirmClearAgian.Tick, AddressOf tmConfirmClearAgian_Tick
            tmConfirmClearAgian.Tag = intTempCurIdx
            tmConfirmClearAgian.Interval = 50
            intClearNumber = 0
            tmConfirmClearAgian.Start()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Every tick clears the row. On the tenth tick the timer stops, so the row is cleared ten
    ''' times over about 500 ms at the 50 ms interval.
    ''' </summary>
    Private Sub tmConfirmClearAgian_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim intTempCurIdx As Integer = 0
        Try
            intClearNumber = intClearNumber + 1
            intTempCurIdx = CType(CType(sender, Timer).Tag, Integer)
            If intClearNumber >= 10 Then
                CType(sender, Timer).Stop()
                sender = Nothing
            End If
            Call ClearGridList(intTempCurIdx)
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Enter is handled here only when m_AutoComplete is True. KeyPress handles it when
    ''' m_AutoComplete is False, so each setting has one path. bIsKeyDown True means
    ''' SelectedValueChanged has already handled this entry.
    ''' </summary>
    Private Sub ComboBox_Autocomplete_KeyDown(sender As Object, e As KeyEventArgs) Handles ComboBox_Autocomplete.KeyDown
        Try
            If ComboBox_Autocomplete.Visible = False Then Exit Sub
            Dim strTempSymbol As String
            If e.KeyCode = Keys.Enter AndAlso m_AutoComplete = True AndAlso bIsKeyDown = False Then
                bIsKeyDown = False
                strTempSymbol = ComboBox_Autocomplete.Text.ToUpper
                ' An empty entry means remove the symbol from the row. The row is cleared at once,
                ' then again by the timer, and CheckStepAgian follows.
                If strTempSymbol = "" Then
                    RaiseEvent SetCutomizeSymbolGroup()
                    Call ClearGridList(oPages.ActiveSymbol.Row)

                    Call ConfirmClearAgian(oPages.ActiveSymbol.Row)

                    Call CheckStepAgian()
                Else

                    ' An unknown symbol leads only to CheckStepAgian. A known symbol is fetched
                    ' only when CheckSymbolInPrice is False, and one already present causes no
                    ' request.
                    If CheckInAutoComplete(strTempSymbol) = False Then
                        'errormsg
                        Call CheckStepAgian()
                    Else
                        If CheckSymbolInPrice(strTempSymbol) = False Then
                            RaiseEvent SetCutomizeSymbolGroup()
                            Call GetWebService(strTempSymbol)
                        Else
                            'dnt get ws
                        End If

                    End If
                End If
                ' Every Enter path ends with an empty combo box and a call to VisibleComboBox.
                ComboBox_Autocomplete.Text = ""
                Call VisibleComboBox()

            End If
            bIsKeyDown = False
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Character 13 is Enter. The logic matches the KeyDown path but runs only when m_AutoComplete
    ''' is False.
    ''' </summary>
    Private Sub ComboBox_Autocomplete_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox_Autocomplete.KeyPress
        Try
            If ComboBox_Autocomplete.Visible = False Then Exit Sub
            Dim strTempSymbol As String = ""
            Dim intsymbolindex As Integer = 0
            ''----- keydown maybe get keyenter and event selectedvaluechange firstly
            ''----- set blnkeydown to be true and go doing in keydown event only
            If Asc(e.KeyChar) = 13 AndAlso m_AutoComplete = False Then
                bIsKeyDown = False
                strTempSymbol = ComboBox_Autocomplete.Text.ToUpper
                If strTempSymbol = "" Then
                    RaiseEvent SetCutomizeSymbolGroup()
                    Call ClearGridList(oPages.ActiveSymbol.Row)
                    Call ConfirmClearAgian(oPages.ActiveSymbol.Row)
                    Call CheckStepAgian()
                Else

                    If CheckInAutoComplete(strTempSymbol) = False Then
                        'errormsg
                        Call CheckStepAgian()
                    Else
                        If CheckSymbolInPrice(strTempSymbol) = False Then
                            RaiseEvent SetCutomizeSymbolGroup()
                            Call GetWebService(strTempSymbol)
                        Else
                            'dnt get ws
                        End If
                    End If
                End If
                ComboBox_Autocomplete.Text = ""
                Call VisibleComboBox()
            End If
            bIsKeyDown = False
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Scrolling over a closed combo box sets bIsMouseWheel, so the value change the wheel causes
    ''' is ignored. While the list is open, the wheel only moves through the list, and the flag
    ''' stays False.
    ''' </summary>
    Private Sub ComboBox_Autocomplete_MouseWheel(sender As Object, e As MouseEventArgs) Handles ComboBox_Autocomplete.MouseWheel
        Try
            If ComboBox_Autocomplete.DroppedDown AndAlso ComboBox_Autocomplete.Visible Then
                bIsMouseWheel = False
            Else
                bIsMouseWheel = True
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when the text differs from the symbol already in row ActiveSymbol.Row,
    ''' autocomplete is on and the change was not caused by the wheel. Setting bIsKeyDown keeps a
    ''' following Enter in KeyDown from processing the same symbol again. This path has no
    ''' empty-text clear branch.
    ''' </summary>
    Private Sub ComboBox_Autocomplete_SelectedValueChanged(sender As Object, e As EventArgs) Handles ComboBox_Autocomplete.SelectedValueChanged
        Dim strTempSymbol As String
        Try
            If ComboBox_Autocomplete.Visible = False Then Exit Sub

            If Not oGridList.TextMatrix(oPages.ActiveSymbol.Row, 1) = ComboBox_Autocomplete.Text AndAlso m_AutoComplete = True AndAlso bIsMouseWheel = False AndAlso ComboBox_Autocomplete.Visible = True Then
                bIsKeyDown = True
                strTempSymbol = ComboBox_Autocomplete.Text.ToUpper
                If CheckInAutoComplete(strTempSymbol) = False Then
                    Call CheckStepAgian()
                Else
                    If CheckSymbolInPrice(strTempSymbol) = False Then
                        RaiseEvent SetCutomizeSymbolGroup()
                        Call GetWebService(strTempSymbol)
                    Else
                    End If
                End If
                ComboBox_Autocomplete.Text = ""
                Call VisibleComboBox()
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Names of the ParamPriceFundAdvance enum members, in declaration order.
    ''' </summary>
    Dim arrColNames As String() = [Enum].GetNames(GetType(ParamPriceFundAdvance))
    Public WithEvents oGridList As New StockGridList
    ''' <summary>
    ''' Twelve widths, indexed from 0. arrMinWidthColumn and arrTextColumn, declared with upper
    ''' bound 11, also have twelve entries.
    ''' </summary>
    Public arrColWidth() As Double = {0, 13, 12, 7, 7, 9, 9, 9, 9, 8.6, 8, 8}
    Public bLoaded As Boolean = False
    ''' <summary>
    ''' When False, the mouse handlers skip row selection, events and the editor.
    ''' </summary>
    Public bGetWs As Boolean = True
    ''' <summary>
    ''' True between a list selection and the next mouse release. While it is True, KeyDown ignores
    ''' Enter.
    ''' </summary>
    Private bIsKeyDown As Boolean = False
    ''' <summary>
    ''' True when the latest combo box value change came from the wheel over a closed list.
    ''' </summary>
    Private bIsMouseWheel As Boolean = False
    Public strTimeOfServer As String = ""
    Public ColumnList As String = ""
    Public ColumnListDefault As String = ""
    Public ColumnBackList As String = ""
    Public arrMinWidthColumn(11) As Long
    Public arrTextColumn(11) As String
    Public strPOPC As String = ""
    Public dictDisplayATOATC As New Dictionary(Of String, clsTimeItem)
    Public dictDisplayPOPC As New Dictionary(Of String, String)
    Public strCurMarketStatus As String = ""
    Public timeFlashActice As Integer = 500
    Public strPO_PC As String = "PO/C"
    Public strDisplayIndicators As String = ""
    Public strPO_PC_Volume As String = "PO/CVol"
    Dim oSymbolTypes As List(Of String) = New List(Of String)
    Dim oIndustrys As List(Of String) = New List(Of String)
    Dim oSectors As List(Of String) = New List(Of String)
    Dim oTfexs As List(Of String) = New List(Of String)
    Public strCurrentSelected As String = ""
    Public dictDisplayMP As Dictionary(Of String, clsTimeItem) = New Dictionary(Of String, clsTimeItem)
    Public strCurrentSortColumn As String = ""
    Public strCurrentSortType As String = ""
    ''' <summary>
    ''' Two clients of each service type are kept, one named for loading and one for other calls.
    ''' </summary>
    Private WithEvents ws As New wsRef.Service
    Private WithEvents load_ws As New wsRef.Service
    Private WithEvents ws2 As New RefAPI
    Private WithEvents load_ws2 As New RefAPI
    Public strDragSymbol As String = ""

    ''' <summary>
    ''' A semicolon-separated symbol list that LoadControl passes to GetLoadSymbolList.
    ''' </summary>
    Public m_SymbolList As String = ""
    Public nPageIndex As Integer = 0
    Public m_FontName As String = ""
    Public m_FontSize As Double = 0

    'settings
    Private m_AutoCompleteSymbolList As String = ""
    Public m_AutoComplete As Boolean = True
    Public m_DisplayVolume As Boolean = True
    Public bDisplayBuySell As Boolean = True
    Public m_URL As String = ""
    Public m_KeyAuth As String = ""
    Public m_Flash As Boolean = True
    Public m_ToolTip As Boolean = True
    Private m_BgLinkColor As Color = Color.Coral
    Private m_SaveColumn As String = ""
    Public bTradingSet As Boolean = False
    Public strMaxPOTimeSET As String = ""
    Public m_DisplayPOVolume As Boolean = False
    Public oTimesDisplayPOBg As New List(Of clsTimeItem)
    Public bDisplayPoTime As Boolean = False
    Public m_FlashBidOffVol As Boolean = False
    Public oControlType As enumControlType = enumControlType.PriceAdvance


    Dim oEncryptDecrypt As New EncryptCharacter.EncryptCharacter
    Public MaxTimeStampPO As String = ""
    Public oOpenType As enumSymbolType = enumSymbolType.Fund
    ''' <summary>
    ''' Counts the ticks of the clear timer and is shared by every timer that ConfirmClearAgian
    ''' starts.
    ''' </summary>
    Dim intClearNumber As Integer = 0

    ''' <summary>
    ''' InitializeComponent must run first so the designer controls exist. The collections that
    ''' LoadControl and the handlers rely on are then created fresh, and frmMainAppRef is pointed at
    ''' this instance.
    ''' </summary>
    Public Sub New()
        Try
            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            frmMainAppRef = Me
            FrmCustomize = New frmCustomizeColumn
            oPages = New clsPagesCollection
            dictIPO = New Dictionary(Of String, Single)
            listColumnDefault = New ArrayList
            listColumnBacklist = New ArrayList
            listValueColumnDefault = New ArrayList
            ListShowColumn = New List(Of String)
            arrIsFundSymbols = New List(Of String)
            strCurMarketStatus = ""
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' After the grid sorts, the grid column name is mapped back to an enum name. Only a non-blank
    ''' name is stored and sent with SaveSortColumn, but the sort type is stored in every case.
    ''' </summary>
    Private Sub oGridList_CurrentSortColumnSuccess() Handles oGridList.CurrentSortColumnSuccess
        Try
            Dim strNameColumn As String
            If Not oGridList Is Nothing AndAlso Not oGridList.CurrentColumnSort Is Nothing Then
                strNameColumn = ""
                strNameColumn = Me.GetNameEnumByColumn(oGridList.CurrentColumnSort.Name)
                If Not strNameColumn.Trim = "" Then
                    Me.CurrentSortColumn = strNameColumn
                    RaiseEvent SaveSortColumn(strNameColumn, Me.oGridList.TypeSorting)
                End If
                Me.CurrentSortType = Me.oGridList.TypeSorting
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' A pending drag symbol is handled first for the hovered row. Header text that is not numeric
    ''' is reported through MouseOverColumn.
    ''' </summary>
    Private Sub oGridList_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver

        Dim bReturnTrip As Boolean = False
        Try
            If Not Me.strDragSymbol = "" Then
                GetWsFromDragSymbol(Row)
            End If
            If Row = 0 AndAlso Not oGridList.TextMatrix(Row, Col) = "" AndAlso Not IsNumeric(oGridList.TextMatrix(Row, Col)) Then
                RaiseEvent MouseOverColumn(oGridList.TextMatrix(Row, Col))
            Else
                RaiseEvent MouseOverColumn("")
            End If

            ' On the header, the tooltip is emptied and turned off, and bReturnTrip keeps Finally
            ' from turning it back on.
            If Row = 0 Then
                bReturnTrip = True
                Me.ToolTip1.SetToolTip(Me.PictureBox1, "")
                Me.ToolTip1.Active = False
                Exit Sub
            Else
                ' The first data-row hover after the header finds the tooltip inactive and sets
                ' its text. Later hovers exit here, so the text holds until the pointer returns to
                ' the header.
                If Me.ToolTip1.Active = True Then Exit Sub
            End If

            Dim strToolTip As String = ""
            Dim bDisplayToolTip As Boolean = False

            ' Columns 47, 6 and 4 show a hand cursor. Column 2 shows the fund type name and column
            ' 1 the full name, and column 57 does so only when a fact sheet value is present.
            If Row > 0 AndAlso Col = 47 AndAlso Not (oGridList.TextMatrix(Row, 1) = "") Then
                Me.PictureBox1.Cursor = Cursors.Hand
            ElseIf Row > 0 AndAlso Not oGridList.TextMatrix(Row, 1) = "" AndAlso Col = 6 Then
                Me.PictureBox1.Cursor = Cursors.Hand
            ElseIf Row > 0 AndAlso Not oGridList.TextMatrix(Row, 1) = "" AndAlso Col = 4 Then
                Me.PictureBox1.Cursor = Cursors.Hand
            ElseIf Row >= 1 AndAlso Not oGridList.TextMatrix(Row, 1) = "" AndAlso Col = 2 Then
                bDisplayToolTip = True
                Me.PictureBox1.Cursor = Cursors.Default
                strToolTip = oPages.ActivePage.Symbols(Row).FundTypeName
            ElseIf Row >= 1 AndAlso Not oGridList.TextMatrix(Row, 1) = "" AndAlso Col = 1 Then
                bDisplayToolTip = True
                strToolTip = oPages.ActivePage.Symbols(Row).FullName
            ElseIf Row >= 1 AndAlso Not oGridList.TextMatrix(Row, 1) = "" AndAlso Col = 57 AndAlso Not oGridList.TextMatrix(Row, 57).ToString.Trim = "" AndAlso Not oGridList.TextMatrix(Row, 57).ToString.Trim = "-" Then
                bDisplayToolTip = True
                Me.PictureBox1.Cursor = Cursors.Hand
                strToolTip = "Click to download Fact Sheet."
            Else
                Me.PictureBox1.Cursor = Cursors.Default
            End If
            ' Tooltips appear only when m_ToolTip is True.
            If bDisplayToolTip AndAlso Me.m_ToolTip Then
                Me.ToolTip1.SetToolTip(Me.PictureBox1, strToolTip)
                Me.ToolTip1.Active = True
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        Finally
            ' Turns the tooltip back on for every path except the header, including after an
            ' exception.
            If bReturnTrip = False Then Me.ToolTip1.Active = True
        End Try
    End Sub

End Class
