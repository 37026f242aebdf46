' Fetches a ranking of symbols from a web service and shows it in a StockGridList painted on
' PictureBox1, then keeps the price cells current from streamed messages. LoadControl fills the
' three option combo boxes, measures column widths, builds the header and calls GetWebService.
' GetWebService joins the toolbar choices into a pipe-delimited query and sends it asynchronously.
' ws_ReturnValueCompleted parses the reply, rebuilds dictSymbols and the grid rows, and colours
' the cells. DataIn then applies "LE" messages to the symbols already in dictSymbols. The busy
' flag bGetWs blocks new requests, streamed updates and grid clicks from the moment a request is
' sent until its reply has been handled.
Imports System.Reflection
Imports System.Web.Services.Protocols
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.BroadcastMsg
Public Class ucAccumulateNvdrRanking

    ''' <summary>
    ''' Stays False until the Finally block of LoadControl sets it. Until then, property setters
    ''' only store their values and LoadControl applies them. Once it is True, LoadControl returns
    ''' at once, so initialisation runs a single time.
    ''' </summary>
    Private bLoaded As Boolean = False

#Region "Property"

    Private oBgColor As New Color
    Private strFontName As String = ""
    Private intFontSize As Integer = 0
    ''' <summary>
    ''' Created in New, so setters that write to it work even before LoadControl. Row 1 is the
    ''' header and data rows start at row 2. Columns are numbered 1 to 7 and named "Col 1" to "Col
    ''' 7", and SetSortRankingMode relies on those names.
    ''' </summary>
    Public WithEvents oGridlist As StockGridList = Nothing
    ''' <summary>
    ''' Pipe-separated "name;value" pairs parsed by InitialRankingPeriod, for example "A;5|B;20".
    ''' </summary>
    Private strRankingPeriods As String = ""
    ''' <summary>
    ''' SaveRankingMode, SaveRankingPeriod and SaveRankingModeType preselect combo entries in the
    ''' Initial* methods. GetWebService overwrites them with the choices used for each request, so
    ''' the host can read back the last query.
    ''' </summary>
    Private strSaveRankingMode As String = ""
    Private strSaveRankingPeriod As String = ""
    Private strSaveRankingModeType As String = ""
    ''' <summary>
    ''' Created in New, so Url and the write-only SetMy* properties can configure it before
    ''' LoadControl. Replies arrive in ws_ReturnValueCompleted through WithEvents.
    ''' </summary>
    Private WithEvents ws As wsRef.Service = Nothing
    Private strUrl As String = ""
    ''' <summary>
    ''' Passed as the first argument of every ReturnValueAsync call.
    ''' </summary>
    Private strKeyAuth As String = ""
    ''' <summary>
    ''' Busy flag. GetWebService sets it before sending, and the Finally block of the completion
    ''' handler clears it. The Catch in GetWebService also clears it when sending fails. While it is
    ''' True, DataIn, both grid mouse handlers and further GetWebService calls return early.
    ''' </summary>
    Private bGetWs As Boolean = False
    ''' <summary>
    ''' Sample strings whose measured width sets each column's minimum width. Index 0 is unused.
    ''' </summary>
    Private arrTextColumn(7) As String
    ''' <summary>
    ''' Pixel widths measured by SetMinColumnWidth from arrTextColumn and consumed by DrawHeadTable
    ''' and ResizePictureBox.
    ''' </summary>
    Private arrMinWidthColumn(7) As Double
    ''' <summary>
    ''' Header captions, where index i goes to grid column i. The empty entry at index 0 makes
    ''' UBound equal the column count, 7.
    ''' </summary>
    Private arrColumnName() As String = {"", "No.", "Symbol", "Last", "Chg", "%Chg", "AccVal(M฿)", "Cost Avg"}
    Private oFontHeaderColor As New Color
    Private oHeaderBgColor As New Color
    Private oGridColor As New Color
    ''' <summary>
    ''' Maps a symbol to its clsSymbol, which remembers its grid Row. ClearTable empties it before
    ''' each request, the completion handler refills it, and DataIn and SetFontColor read it.
    ''' </summary>
    Private dictSymbols As Dictionary(Of String, clsSymbol) = Nothing
    Private oUpColor As New Color
    Private oNoChgColor As New Color
    Private oDownColor As New Color
    Private oCeilingColor As New Color
    Private oFloorColor As New Color
    ''' <summary>
    ''' Repaint coalescer. The Refresh* cell setters start it, and its Tick stops it and repaints
    ''' once.
    ''' </summary>
    Private tmTimer As Timer = Nothing
    Private oValueColor As New Color
    Private oSortHeaderBgColor As New Color
    ''' <summary>
    ''' Parser reused for every streamed message in DataIn.
    ''' </summary>
    Private oMsg As Message = Nothing
    Private oMyComboBoxs As List(Of ToolStripComboBox) = Nothing
    Private oMyTextBoxs As List(Of ToolStripTextBox) = Nothing
    ''' <summary>
    ''' Only DataIn reads this. When it is True, a change in Last flashes the Last cell.
    ''' </summary>
    Private bFlash As Boolean = False
    Private oFlashColor As New Color
    Private strStartDate As String = ""
    Private strEndDate As String = ""
    ''' <summary>
    ''' Largest period value found by InitialRankingPeriod. It is sent as the last query field in
    ''' Between mode.
    ''' </summary>
    Private intMaxIntervalDay As Integer = 0

    Public Property BgColor() As Color
        Get
            Return oBgColor
        End Get
        Set(value As Color)
            ' The inequality check makes repeated assignments free. Before load, the colour is
            ' only stored and SetBgColor applies it later from LoadControl.
            If oBgColor <> value Then
                oBgColor = value
                If bLoaded Then
                    SetBgColor()
                    PictureBox1.Refresh()
                End If
            End If

        End Set
    End Property

    Public Property MaxIntervalDay() As Integer
        Get
            Return intMaxIntervalDay
        End Get
        Set(value As Integer)
            intMaxIntervalDay = value
        End Set
    End Property

    Public ReadOnly Property PanelToolbar() As Panel
        Get
            Return pnlTopMenu
        End Get
    End Property

    Public Property StartDate() As String
        Get
            Return strStartDate
        End Get
        Set(value As String)
            If IsDate(value) = False Then
                Return
            End If
            ' Normalises to yyyy/MM/dd and pulls years above 2500 down by 543. For example,
            ' 2567/01/05 becomes 2024/01/05. Invalid dates are ignored and the old value kept.
            Dim strTempValue As String = CDate(value).ToString("yyyy/MM/dd")
            If CDate(strTempValue).Year > 2500 Then
                strTempValue = (CDate(strTempValue).Year - 543) & "/" & CDate(strTempValue).ToString("MM/dd")
            End If
            strStartDate = strTempValue
            txtStartDate.Text = ConvertShowDate(strStartDate)


            ' Keeps the pop-up calendar in step with the stored date. The value is a string
            ' converted implicitly to a date.
            mcStartDate.SelectionRange.Start = strStartDate
            mcStartDate.SelectionRange.End = strStartDate

        End Set
    End Property

    Public Property EndDate() As String
        Get
            Return strEndDate
        End Get
        Set(value As String)
            If IsDate(value) = False Then
                Return
            End If
            ' Same normalisation as StartDate: yyyy/MM/dd, with years above 2500 reduced by 543.
            Dim strTempValue As String = CDate(value).ToString("yyyy/MM/dd")
            If CDate(strTempValue).Year > 2500 Then
                strTempValue = (CDate(strTempValue).Year - 543) & "/" & CDate(strTempValue).ToString("MM/dd")
            End If
            strEndDate = strTempValue
            txtEndDate.Text = ConvertShowDate(strEndDate)

            mcEndDate.SelectionRange.Start = strEndDate
            mcEndDate.SelectionRange.End = strEndDate


        End Set
    End Property
    Public Property SaveRankingModeType() As String
        Get
            Return strSaveRankingModeType
        End Get
        Set(value As String)
            strSaveRankingModeType = value
        End Set
    End Property
    Public Property FlashColor() As Color
        Get
            Return oFlashColor
        End Get
        Set(value As Color)
            If oFlashColor <> value Then
                oFlashColor = value
                ' Pushed to the grid straight away whether or not the control has loaded. This
                ' works because oGridlist exists from construction.
                oGridlist.FlashColor = FlashColor
            End If
        End Set
    End Property
    Public Property Flash() As Boolean
        Get
            Return bFlash
        End Get
        Set(value As Boolean)
            If bFlash <> value Then
                bFlash = value
            End If
        End Set
    End Property
    Public Property SortHeaderBgColor() As Color
        Get
            Return oSortHeaderBgColor
        End Get
        Set(value As Color)
            If oSortHeaderBgColor <> value Then
                oSortHeaderBgColor = value
                If bLoaded Then
                    SetSortHeaderBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property ValueColor() As Color
        Get
            Return oValueColor
        End Get
        Set(value As Color)
            If oValueColor <> value Then
                oValueColor = value
                If bLoaded Then
                    SetValueColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property UpColor() As Color
        Get
            Return oUpColor
        End Get
        Set(value As Color)
            If oUpColor <> value Then
                oUpColor = value

                If bLoaded Then
                    ' SetFontColor recolours every listed symbol through RefreshFontColor, which
                    ' schedules the repaint via tmTimer, so no explicit Refresh is needed here or
                    ' in the other up/down/ceiling/floor setters.
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property PictureBox() As PictureBox
        Get
            Return PictureBox1
        End Get
        Set(value As PictureBox)
            PictureBox1 = value
        End Set
    End Property
    ''' <summary>
    ''' List of ToolStripTextBox relate to Control add with this control.
    ''' </summary>
    Public Property MyTextBoxs() As List(Of ToolStripTextBox)
        Get
            Return oMyTextBoxs
        End Get
        Set(value As List(Of ToolStripTextBox))
            oMyTextBoxs = value
        End Set
    End Property
    ''' <summary>
    ''' List of Toolstripcombobox relate to Control add with this control.
    ''' </summary>
    Public Property MyComboBoxs() As List(Of ToolStripComboBox)
        Get
            Return oMyComboBoxs
        End Get
        Set(value As List(Of ToolStripComboBox))
            oMyComboBoxs = value
        End Set
    End Property
    ''' <summary>
    ''' ToolStrip control was add into this control
    ''' </summary>
    Public Property MyToolStrip() As ToolStrip
        Get
            Return tsTopMenu
        End Get
        Set(value As ToolStrip)
            tsTopMenu = value
        End Set
    End Property
    Public Property NoChgColor() As Color
        Get
            Return oNoChgColor
        End Get
        Set(value As Color)
            If oNoChgColor <> value Then
                oNoChgColor = value

                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property
    Public Property DownColor() As Color
        Get
            Return oDownColor
        End Get
        Set(value As Color)
            If oDownColor <> value Then
                oDownColor = value

                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property
    Public Property CeilingColor() As Color
        Get
            Return oCeilingColor
        End Get
        Set(value As Color)
            If oCeilingColor <> value Then
                oCeilingColor = value

                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property
    Public Property FloorColor() As Color
        Get
            Return oFloorColor
        End Get
        Set(value As Color)
            If oFloorColor <> value Then
                oFloorColor = value

                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property
    Public Property GridColor() As Color
        Get
            Return oGridColor
        End Get
        Set(value As Color)
            If oGridColor <> value Then
                oGridColor = value
                If bLoaded Then
                    SetGridColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property HeaderBgColor() As Color
        Get
            Return oHeaderBgColor
        End Get
        Set(value As Color)
            If oHeaderBgColor <> value Then
                oHeaderBgColor = value
                If bLoaded Then
                    SetTableHeaderFormat()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property FontHeaderColor() As Color
        Get
            Return oFontHeaderColor
        End Get
        Set(value As Color)
            If oFontHeaderColor <> value Then
                oFontHeaderColor = value
                If bLoaded Then
                    SetTableHeaderFormat()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

#End Region

    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(value As System.Net.WebProxy)
            ' These write-only setters pass straight through to ws and take effect on the next
            ' request.
            ws.Proxy = value
        End Set
    End Property

    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(value As Integer)
            ws.Timeout = value
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(value As Boolean)
            ws.MyKeepAlive = value
        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(value As System.Web.Services.Protocols.SoapProtocolVersion)
            ws.SoapVersion = value
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion() As System.Version
        Set(value As System.Version)
            ws.MyHttpVersion = value
        End Set
    End Property

    ''' <summary>
    ''' Hides both pop-up calendars and does nothing before load. Nearly every click handler calls
    ''' it, so an open calendar closes when the user interacts elsewhere.
    ''' </summary>
    Private Sub VisibleMonthCalendar()
        Try
            If bLoaded = False Then
                Return
            End If

            mcStartDate.Visible = False
            mcEndDate.Visible = False

        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

#Region "Create WebService"


    Public Property Url() As String
        Get
            Return strUrl
        End Get
        Set(value As String)
            strUrl = value
            ' Forwards the address to ws at once, so later requests go there.
            ws.Url = Url
        End Set
    End Property
    Public Property KeyAuth() As String
        Get
            Return strKeyAuth
        End Get
        Set(value As String)
            strKeyAuth = value
        End Set
    End Property


#End Region

    Public Property SaveRankingPeriod() As String
        Get
            Return strSaveRankingPeriod
        End Get
        Set(value As String)
            strSaveRankingPeriod = value
        End Set
    End Property

    Public Property SaveRankingMode() As String
        Get
            Return strSaveRankingMode
        End Get
        Set(value As String)
            strSaveRankingMode = value
        End Set
    End Property

    Public Property RankingPeriods() As String
        Get
            Return strRankingPeriods
        End Get
        Set(value As String)
            strRankingPeriods = value
        End Set
    End Property
#Region "Font and Fontsize"
    Public Property FontName() As String
        Get
            Return strFontName
        End Get
        Set(value As String)
            If strFontName <> value Then
                strFontName = value
                If bLoaded Then
                    ' Order matters: the grid font changes first, then the sample strings are
                    ' measured again in that font, then the new widths are pushed to the grid
                    ' columns before repainting.
                    SetFont()
                    SetMinColumnWidth()
                    ResizePictureBox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property FontSize() As Integer
        Get
            Return intFontSize
        End Get
        Set(value As Integer)
            If intFontSize <> value Then
                intFontSize = value
                If bLoaded Then
                    SetFont()
                    SetMinColumnWidth()
                    ResizePictureBox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property


#End Region
    ''' <summary>
    ''' Column widths follow the length of these strings, so a column is widened by lengthening its
    ''' sample text.
    ''' </summary>
    Private Sub SetArrayTextColumn()
        Try
            arrTextColumn(0) = ""
            arrTextColumn(1) = "XXXXx"
            arrTextColumn(2) = "XXXXXXXXXXXXXXXX"
            arrTextColumn(3) = "XXXXXXXXXXXX"
            arrTextColumn(4) = "XXXXXXX"
            arrTextColumn(5) = "XXXXXXX"
            arrTextColumn(6) = "XXXXXXXXXXXXXXX"
            arrTextColumn(7) = "XXXXXXXXXXXX"
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the measured widths into grid columns 1 to 7. This overwrites any widths the user set
    ''' by dragging, which CanResizeColumn allows.
    ''' </summary>
    Public Sub ResizePictureBox()
        Dim intRow As Integer = 0
        Try
            Dim dblMinWidth As Double = 0

            For intCol As Byte = 1 To UBound(arrMinWidthColumn)
                intRow = intCol
                dblMinWidth = arrMinWidthColumn(intRow)
                intRow = intCol
                oGridlist.ColumnWidth(intRow) = dblMinWidth
            Next


        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub SetMinColumnWidth()
        Dim sf As SizeF = New SizeF
        ' Measurement uses the control's own FontName and FontSize, so it must run after they are
        ' set. Both the font and the Graphics are disposed in Finally.
        Dim MyFont As Font = New Font(FontName, FontSize)
        ' The Graphics comes from the PictureBox handle so measurements match the surface the grid
        ' paints on.
        Dim gr As Graphics = Graphics.FromHwnd(PictureBox1.Handle)
        Try
            For intCol As Integer = 1 To 7

                sf = gr.MeasureString(arrTextColumn(intCol), MyFont)
                ' Widths are rounded to whole pixels. For example, a sample measuring 41.6 becomes
                ' 42.
                arrMinWidthColumn(intCol) = Math.Round(sf.Width)
            Next
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        Finally
            gr.Dispose()
            MyFont.Dispose()
        End Try

    End Sub

#Region "Function"
    ''' <summary>
    ''' Applies one streamed message to the ranking. It is ignored while a request is pending,
    ''' because the grid and dictSymbols are being rebuilt. Only "LE" messages whose symbol is
    ''' already ranked are used, and anything else is dropped silently.
    ''' </summary>
    Sub DataIn(ByVal strRet As String)
        If bGetWs = True Then
            Exit Sub
        End If

        Dim strSymbol As String = ""
        Dim dblSell As Double, dblBuy As Double, dblLast As Double, dblLastQty As Double
        Dim oSymbol As clsSymbol

        Dim dblBefLast As Double
        Try
            oMsg.DataInMsg(strRet)
            Select Case oMsg.MsgType
                Case "LE"

                    strSymbol = oMsg.GetValue(Message.SET_LE.SYMBOL)
                    If dictSymbols.ContainsKey(strSymbol) = False Then
                        Return
                    End If

                    oSymbol = dictSymbols.Item(strSymbol)

                    dblLast = oMsg.GetValue(Message.SET_LE.LAST)
                    dblLastQty = oMsg.GetValue(Message.SET_LE.LASTQTY)

                    ' The two values are taken counting back from the end of the message. With 20
                    ' fields, they come from indexes 17 and 18.
                    dblBuy = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                    dblSell = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))

                    With oSymbol
                        ' The previous Last is captured before it is overwritten, so the flash at
                        ' the end only fires when the price actually changed.
                        dblBefLast = .Last


                        ' The values are stored as the code maps them: the third-from-last field
                        ' into Ceiling, the second-from-last into Floor, LAST into Last and
                        ' LASTQTY into Prev. SetFontColorProcess compares against these
                        ' properties.
                        .Ceiling = dblBuy
                        .Floor = dblSell
                        .Last = dblLast
                        .Prev = dblLastQty
                        .RefreshTextData(Me)
                    End With

                    dictSymbols(strSymbol) = oSymbol

                    ' Column 3 is the Last column.
                    If Flash AndAlso (dblBefLast <> dblLast) Then oGridlist.FlashActive(oSymbol.Row, 3)
            End Select
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the seven columns with the measured widths, binds the grid to PictureBox1 and writes
    ''' the header row. LoadControl calls it after SetMinColumnWidth, whose widths it uses.
    ''' </summary>
    Private Sub DrawHeadTable()
        Dim intRow As Integer = 0
        Try
            With oGridlist
                For intRow = 1 To UBound(arrColumnName)

                    .AddColumn("Col " & intRow, arrMinWidthColumn(intRow))


                    .InitialEditColumn("Col " & intRow, arrMinWidthColumn(intRow), StockGridList.TypeColumnSort.TYPE_SORT_NORMAL)
                Next
                .TopPos = 1
                .PictureBox = PictureBox1
                .ColumnHeaderVisible = True
                .CanSwapColumn = False
                .CanResizeColumn = True
                ' Header clicks do not re-sort. Only SetSortRankingMode chooses the sort column
                ' and direction.
                .CanSortByColumn = False
                .ColumnBorder3D = Border3DStyle.Adjust
                .CanSelectionRow = False
                .AutoScrollBar = True
                ' Data starts on row 2. This matches every loop from 2 to Rows and every intRow >
                ' 1 check in the mouse handlers.
                .StepFirstRow = 2
                .StepFirstCol = 1
            End With
            SetTableHeaderFormat()
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Writes captions and header colours into row 1. It also runs again when HeaderBgColor or
    ''' FontHeaderColor changes after load, so it needs the columns DrawHeadTable created.
    ''' </summary>
    Private Sub SetTableHeaderFormat()
        Dim intRow As Integer
        Try
            With oGridlist
                .PolygonColor = FontHeaderColor
                For intRow = 1 To UBound(arrColumnName)
                    .TextMatrix(1, intRow) = arrColumnName(intRow)
                    .TextAlignMatrix(1, intRow) = StockGridList.TextAlign.TEXT_ALIGN_CENTER
                    .ForeColorMatrix(1, intRow) = FontHeaderColor
                    .BackColorMatrix(1, intRow) = HeaderBgColor
                    .FontBoldMatrix(1, intRow) = True
                Next
            End With

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' The order is required. The timer must exist before any Refresh* call. The sample strings
    ''' must be set before they are measured, and the widths must be measured before DrawHeadTable
    ''' uses them. The combo boxes must be filled before SetDisplayModeType and GetWebService read
    ''' their selections. Host properties such as RankingPeriods, the Save* values and the font
    ''' should be set before this is called.
    ''' </summary>
    Sub LoadControl()
        Try
            If bLoaded Then
                Return
            End If
            mcStartDate.Visible = False
            mcEndDate.Visible = False
            InitialTimerRefresh()
            SetArrayTextColumn()
            SetMinColumnWidth()

            InitialRankingPeriod()
            InitialRankingMode()
            InitialRankingModeType()
            SetDisplayModeType()
            SetSelectionRangeMonthCalendar()
            SetFont()
            SetGridColor()
            SetBgColor()
            DrawHeadTable()
            SetSortHeaderBgColor()

            GetWebService()
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        Finally
            ' Set even when a step above threw, so the control is treated as loaded and the
            ' setters start applying changes live.
            bLoaded = True
            PictureBox1.Refresh()
        End Try
    End Sub

    Private Sub SetFont()
        Try
            With oGridlist
                .FontName = FontName
                .FontSize = FontSize
            End With
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the period combo box from RankingPeriods. It records the largest period value and
    ''' preselects the entry whose value matches SaveRankingPeriod.
    ''' </summary>
    Private Sub InitialRankingPeriod()
        Try
            Dim intMaxInterval As Integer = 0

            Dim arrRankingPeriod() As String
            Dim strTempRankingPeriod As String
            Dim oSelectedRankingPeriod As clsRankingPeriod = Nothing
            Dim arrSplitTemp() As String, oClsTemp As clsRankingPeriod, intTemp As Integer

            cmbRankingPeriod.Items.Clear()
            If RankingPeriods.Trim <> "" Then
                strTempRankingPeriod = ""
                arrSplitTemp = Split(RankingPeriods, "|", , CompareMethod.Text)
                For intTemp = 0 To UBound(arrSplitTemp)
                    strTempRankingPeriod = arrSplitTemp(intTemp).Trim
                    ' Empty segments, such as one from a trailing "|", are skipped.
                    If strTempRankingPeriod = "" Then
                        Continue For
                    End If

                    arrRankingPeriod = Split(strTempRankingPeriod, ";", , CompareMethod.Text)

                    oClsTemp = New clsRankingPeriod
                    With oClsTemp
                        .PeriodName = arrRankingPeriod(0).Trim
                        ' An entry without ";" throws here. The Catch then abandons the remaining
                        ' entries, and the selection step below is skipped.
                        .PeriodValue = arrRankingPeriod(1).Trim
                        ' PeriodValue is converted to a number for this comparison, so a
                        ' non-numeric value also ends in the Catch.
                        If .PeriodValue > intMaxInterval Then
                            intMaxInterval = .PeriodValue
                        End If
                        If Not SaveRankingPeriod Is Nothing Then
                            ' The saved period is matched on value, ignoring case and surrounding
                            ' spaces.
                            If .PeriodValue.Trim.ToLower = SaveRankingPeriod.Trim.ToLower Then
                                oSelectedRankingPeriod = oClsTemp
                            End If
                        End If
                    End With
                    cmbRankingPeriod.Items.Add(oClsTemp)
                Next
            End If

            ' With "A;5|B;20", this becomes 20.
            MaxIntervalDay = intMaxInterval

            If SaveRankingPeriod <> "" AndAlso oSelectedRankingPeriod IsNot Nothing Then
                cmbRankingPeriod.SelectedItem = oSelectedRankingPeriod

            Else
                ' With no saved match, the first entry is chosen. An empty combo box makes this
                ' assignment throw ArgumentOutOfRangeException, which the Catch absorbs.
                cmbRankingPeriod.SelectedIndex = 0
            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Must run after the reply's rows are added, because it formats rows 2 to Rows only. Column 2
    ''' (Symbol) keeps its defaults.
    ''' </summary>
    Private Sub SetTableFormat()
        Dim intRow As Integer
        Try
            With oGridlist
                For intRow = 2 To .Rows
                    .TextAlignMatrix(intRow, 1) = StockGridList.TextAlign.TEXT_ALIGN_RIGHT
                    .TextAlignMatrix(intRow, 3) = StockGridList.TextAlign.TEXT_ALIGN_LEFT
                    .TextAlignMatrix(intRow, 4) = StockGridList.TextAlign.TEXT_ALIGN_LEFT
                    .TextAlignMatrix(intRow, 5) = StockGridList.TextAlign.TEXT_ALIGN_LEFT
                    .TextAlignMatrix(intRow, 6) = StockGridList.TextAlign.TEXT_ALIGN_LEFT
                    .TextAlignMatrix(intRow, 7) = StockGridList.TextAlign.TEXT_ALIGN_LEFT

                    ' Column 1 shows whole numbers, so 1234 is drawn as "1,234". Columns 3 to 7
                    ' show two decimals, so 1234.5 is drawn as "1,234.50".
                    .FormatStringMatrix(intRow, 1) = "#,##0"
                    .FormatStringMatrix(intRow, 3) = "#,##0.00"
                    .FormatStringMatrix(intRow, 4) = "#,##0.00"
                    .FormatStringMatrix(intRow, 5) = "#,##0.00"
                    .FormatStringMatrix(intRow, 6) = "#,##0.00"
                    .FormatStringMatrix(intRow, 7) = "#,##0.00"


                    ' The underline marks the Last column as the double-click target, matching the
                    ' hand cursor in oGridlist_MouseOver.
                    .TextUnderlineMatrix(intRow, 3) = True

                Next
            End With
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Handles the reply to GetWebService. It rebuilds the rows, applies formats and colours, and
    ''' always clears the busy state in Finally.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Dim intRow As Integer = 0
        Dim strRet As String = ""
        Dim strAccummulateNvdrRankingDescription As String = ""
        Try

            Try
                ' Result throws when the asynchronous call failed. That case is treated like an
                ' empty reply, so the grid stays cleared and Finally still re-enables the toolbar.
                strRet = e.Result
            Catch ex As Exception
                strRet = ""
            End Try

            If strRet <> "" Then

                Dim arrData() As String, arrColumns() As String
                Dim strTimeStamp As String, strEndTime As String, strRecord As String, strSymbol As String
                Dim oSymbol As clsSymbol

                arrColumns = Nothing
                strSymbol = ""
                ' The reply is start date#end date#records. Records are separated by "|", and each
                ' record holds eight ";" fields: symbol, cost average, previous close, accumulated
                ' value, last, prev, ceiling and floor. A reply with fewer than three "#" parts
                ' throws into the outer Catch.
                arrData = Split(strRet, "#", , CompareMethod.Text)
                strTimeStamp = arrData(0).Trim
                strEndTime = arrData(1).Trim
                strRecord = arrData(2).Trim

                ' The remark shows both dates as dd/MM/yyyy. If either date cannot be parsed, the
                ' exception skips the rows, and the description sent later stays empty.
                strAccummulateNvdrRankingDescription = "*Remark : Data between " & CDate(strTimeStamp).ToString("dd/MM/yyyy") & " - " & CDate(strEndTime).ToString("dd/MM/yyyy")

                If strRecord.Trim <> "" Then
                    arrData = Split(strRecord, "|", , CompareMethod.Text)
                    For arrRow = 0 To UBound(arrData)
                        strSymbol = arrData(arrRow).Trim
                        If strSymbol = "" Then Continue For
                        Try
                            arrColumns = strSymbol.Split(";")


                            ' The row is added first, so Rows is the new row's index when it is
                            ' stored in .Row. intRow numbers the records 1, 2, 3 in the order the
                            ' server sent them.
                            oGridlist.AddItem("")
                            intRow += 1
                            oSymbol = New clsSymbol
                            With oSymbol
                                .Row = oGridlist.Rows
                                .Symbol = arrColumns(0).Trim
                                .No = intRow
                                .CostAvg = ChkVal(arrColumns(1))
                                .ClosePriceBefore = ChkVal(arrColumns(2))
                                .NvdrAccVal = ChkVal(arrColumns(3))
                                .Last = ChkVal(arrColumns(4))
                                .Prev = ChkVal(arrColumns(5))
                                .Ceiling = ChkVal(arrColumns(6))
                                .Floor = ChkVal(arrColumns(7))
                                ' Example: "S1;10.2;10;55.5;10.5;10.5;13;7" gives Prev 10.5 and
                                ' ClosePriceBefore 10. That makes Chg 0.5 and PChg 0.5 × 100 / 10
                                ' = 5.
                                .Chg = .Prev - .ClosePriceBefore
                                .PChg = .Chg * 100 / .ClosePriceBefore
                                ' A symbol already in the dictionary makes Add throw. The row
                                ' added above remains, the numbering has already advanced, and the
                                ' inner Catch reports it through SendErrorMsg before moving on to
                                ' the next record.
                                dictSymbols.Add(.Symbol, oSymbol)
                                oSymbol.AddDataToGridlist(Me)
                            End With
                        Catch ex As Exception
                            RaiseEvent SendErrorMsg(MethodBase.GetCurrentMethod().ToString & ", Loop : ", ex.Message)
                        End Try

                    Next
                End If

                ' Formats and colours are applied once after all rows exist, rather than per
                ' record.
                SetTableFormat()

                SetFontColor()
                SetValueColor()
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        Finally
            ' Runs on success and failure alike, so the toolbar, DataIn and the mouse handlers
            ' become usable again after every reply.
            bGetWs = False
            pnlTopMenu.Enabled = True
            RaiseEvent LoadComplete("", "SET")
            RaiseEvent Disableloading()
            PictureBox1.Focus()
            PictureBox1.Refresh()

            ' The remark is handed over through a 100 ms timer, so SetDescription and Activated
            ' are raised after this handler has finished its own events and repaint.
            strTempSetDescriptionMsg = strAccummulateNvdrRankingDescription
            If tmSetDescription Is Nothing Then
                tmSetDescription = New System.Timers.Timer
                tmSetDescription.Interval = 100
                tmSetDescription.Enabled = True
            End If
            tmSetDescription.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Created on first use in the completion handler and reused. Its Elapsed handler stops it,
    ''' which makes it a one-shot timer.
    ''' </summary>
    Private WithEvents tmSetDescription As System.Timers.Timer = Nothing
    ''' <summary>
    ''' A System.Timers.Timer with no SynchronizingObject raises Elapsed on a thread-pool thread, so
    ''' handlers of SetDescription and Activated run off the UI thread.
    ''' </summary>
    Private Sub tmSetDescription_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles tmSetDescription.Elapsed
        Try
            tmSetDescription.Stop()
            RaiseEvent SetDescription(strTempSetDescriptionMsg)
            RaiseEvent Activated()
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Net buy sorts descending on column 6 (AccVal), and any other mode sorts ascending. A Nothing
    ''' argument throws, and the Catch here absorbs it.
    ''' </summary>
    Private Sub SetSortRankingMode(oTempRankingMode As clsRankingMode)
        Try
            If oTempRankingMode.RankingMode = enumRankingMode.ModeNetBuy Then
                oGridlist.TypeSorting = StockGridList.TypeSort.SORT_DECREASING
            Else
                oGridlist.TypeSorting = StockGridList.TypeSort.SORT_INCREASING
            End If
            oGridlist.CurrentColumnSort = oGridlist.GetColumnByName("Col " & 6)

        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows either the period combo box (Previous) or the start and end date fields (Between) for
    ''' the selected mode type. It returns without change when nothing is selected.
    ''' </summary>
    Private Sub SetDisplayModeType()
        Dim oTempModeType As clsModeType = Nothing
        Try
            If cmbModeType.SelectedItem Is Nothing Then
                Return
            End If
            oTempModeType = cmbModeType.SelectedItem
            Select Case oTempModeType.ModeType
                Case enumModeType.Between
                    lblRankingPeriod.Visible = False
                    cmbRankingPeriod.Visible = False
                    lblEnd.Visible = True
                    lblStart.Visible = True
                    txtStartDate.Visible = True
                    txtEndDate.Visible = True
                    imgEndDate.Visible = True
                    imgStartDate.Visible = True
                Case enumModeType.Previous
                    lblRankingPeriod.Visible = True
                    cmbRankingPeriod.Visible = True

                    lblEnd.Visible = False
                    lblStart.Visible = False
                    txtStartDate.Visible = False
                    txtEndDate.Visible = False
                    imgEndDate.Visible = False
                    imgStartDate.Visible = False
            End Select
            VisibleMonthCalendar()
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sends one ranking query. The bGetWs guard allows only one request in flight, and the toolbar
    ''' stays disabled until the completion handler or the Catch re-enables it.
    ''' </summary>
    Private Sub GetWebService()
        If bGetWs Then Return
        bGetWs = True

        Dim oTempRankingMode As clsRankingMode, strRankingMode As String
        Dim oTempModeType As clsModeType, strModeType As String
        Dim oTempRankingPeriod As clsRankingPeriod, strRankingPeriod As String
        Dim strStartDate As String, strEndDate As String, strMaxIntervalDay As String

        Try
            pnlTopMenu.Enabled = False

            oTempRankingMode = Nothing
            oTempRankingPeriod = Nothing
            oTempModeType = Nothing

            ' Defaults used when a combo box has no valid selection. The dereferences further down
            ' still throw in that case.
            strRankingMode = "1"
            strRankingPeriod = "1"
            strModeType = "1"

            Try
                If Not cmbRankingMode.SelectedItem Is Nothing AndAlso TypeOf (cmbRankingMode.SelectedItem) Is clsRankingMode Then
                    oTempRankingMode = cmbRankingMode.SelectedItem
                    strRankingMode = oTempRankingMode.RankingMode
                End If

                If Not cmbRankingPeriod.SelectedItem Is Nothing AndAlso TypeOf (cmbRankingPeriod.SelectedItem) Is clsRankingPeriod Then
                    oTempRankingPeriod = cmbRankingPeriod.SelectedItem
                    strRankingPeriod = oTempRankingPeriod.PeriodValue
                End If

                If Not cmbModeType.SelectedItem Is Nothing AndAlso TypeOf (cmbModeType.SelectedItem) Is clsModeType Then
                    oTempModeType = cmbModeType.SelectedItem
                    strModeType = oTempModeType.ModeType
                End If
            Catch ex As Exception

            End Try
            ' The old rows and dictionary entries are removed before sending, so stale data is not
            ' shown while waiting.
            ClearTable()
            SetSortRankingMode(oTempRankingMode)
            ' These lines throw if any combo box lacked a valid selection. The Catch then clears
            ' bGetWs and re-enables the toolbar, and no request is sent.
            SaveRankingMode = oTempRankingMode.RankingMode
            SaveRankingPeriod = oTempRankingPeriod.PeriodValue
            SaveRankingModeType = oTempModeType.ModeType
            ' From here on, the mode type is sent as the word "Between" or "Previous", not as its
            ' enum value.
            strModeType = ""
            strStartDate = ""
            strEndDate = ""
            strMaxIntervalDay = ""
            Select Case oTempModeType.ModeType
                Case enumModeType.Between
                    strModeType = "Between"
                    ' Dates go out as yyyy-MM-dd, so "2024/01/05" becomes "2024-01-05". An empty
                    ' or invalid StartDate makes CDate throw into the Catch. These locals shadow
                    ' the fields of the same name, so the fields are read through the properties.
                    strStartDate = CDate(StartDate).ToString("yyyy-MM-dd")
                    strEndDate = CDate(EndDate).ToString("yyyy-MM-dd")
                    strMaxIntervalDay = MaxIntervalDay
                Case Else
                    strModeType = "Previous"
                    strStartDate = ""
                    strMaxIntervalDay = ""
                    strEndDate = ""
            End Select
            ' Query format: mode|period|modeType|start|end|maxDays. In Between mode with
            ' MaxIntervalDay 20, it ends "|Between|2024-01-05|2024-02-01|20". In Previous mode, it
            ' ends "|Previous|||".
            ws.ReturnValueAsync(KeyAuth, "0109", strRankingMode & "|" & strRankingPeriod & "|" & strModeType & "|" & strStartDate & "|" & strEndDate & "|" & strMaxIntervalDay)

        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
            bGetWs = False
            pnlTopMenu.Enabled = True
        Finally
            ' Raised whether or not the request was sent.
            PictureBox1.Refresh()
            RaiseEvent EnableLoading()
            RaiseEvent StartGetWs("", "SET")
            RaiseEvent ItemChanged()
        End Try
    End Sub

    ''' <summary>
    ''' Previous is added first, so it is the default at index 0 and Between sits at index 1. A
    ''' saved type is selected by matching the combo text against its display name.
    ''' </summary>
    Private Sub InitialRankingModeType()
        Dim oClsRankingModeCount As clsModeType, oClsRankingModeYear As clsModeType
        Try

            cmbModeType.Items.Clear()
            oClsRankingModeYear = New clsModeType
            With oClsRankingModeYear
                .ModeType = enumModeType.Previous

                .ModeTypeName = GetModeTypeName(.ModeType)
            End With

            cmbModeType.Items.Add(oClsRankingModeYear)

            oClsRankingModeCount = New clsModeType
            With oClsRankingModeCount
                .ModeType = enumModeType.Between
                .ModeTypeName = GetModeTypeName(.ModeType)
            End With
            cmbModeType.Items.Add(oClsRankingModeCount)

            If SaveRankingModeType Is Nothing OrElse SaveRankingModeType = "" Then

                cmbModeType.SelectedIndex = 0
            Else
                cmbModeType.Text = GetModeTypeName(SaveRankingModeType)
            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try

    End Sub
    ''' <summary>
    ''' Net buy is added first and is the default. A saved mode is selected by its display name, as
    ''' with the mode type.
    ''' </summary>
    Private Sub InitialRankingMode()
        Dim oClsNetByRankingMode As clsRankingMode, oClsNetSellRankingMode As clsRankingMode
        Try
            cmbRankingMode.Items.Clear()
            oClsNetByRankingMode = New clsRankingMode
            With oClsNetByRankingMode
                .RankingMode = enumRankingMode.ModeNetBuy
                .RankingModeName = GetRankingModeName(.RankingMode)
            End With

            cmbRankingMode.Items.Add(oClsNetByRankingMode)
            oClsNetSellRankingMode = New clsRankingMode
            With oClsNetSellRankingMode
                .RankingMode = enumRankingMode.ModeNetSell
                .RankingModeName = GetRankingModeName(.RankingMode)
            End With
            cmbRankingMode.Items.Add(oClsNetSellRankingMode)

            If SaveRankingMode Is Nothing OrElse SaveRankingMode = "" Then
                cmbRankingMode.SelectedIndex = 0
            Else
                cmbRankingMode.Text = GetRankingModeName(SaveRankingMode)
            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Empties dictSymbols as well as the grid rows, so DataIn finds no symbols until the next
    ''' reply is loaded.
    ''' </summary>
    Private Sub ClearTable()
        Try
            dictSymbols.Clear()

            With oGridlist
                .RemoveAllItem()
            End With
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Uses one colour for both the cell separators and the outer border.
    ''' </summary>
    Private Sub SetGridColor()
        Try
            With oGridlist
                .Border = True
                .ColumnBorderColor = GridColor
                .BorderColor = GridColor
            End With
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    Private Sub SetSortHeaderBgColor()
        Try
            With oGridlist
                .SortColor = SortHeaderBgColor
            End With

        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Writes column 6 (AccVal) directly, not through RefreshFontColor, so no repaint is scheduled
    ''' here. Callers refresh PictureBox1 themselves.
    ''' </summary>
    Private Sub SetValueColor()
        Dim intRow As Integer
        Try
            With oGridlist
                For intRow = 2 To .Rows
                    .ForeColorMatrix(intRow, 6) = ValueColor
                Next
            End With
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Recolours every ranked symbol. It is called after a reply is loaded and whenever one of the
    ''' movement colours changes after load.
    ''' </summary>
    Private Sub SetFontColor()
        Dim strSymbol As String
        Dim oSymbol As clsSymbol

        Try
            For Each strSymbol In dictSymbols.Keys
                oSymbol = dictSymbols.Item(strSymbol)
                SetFontColorProcess(oSymbol)
            Next
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try

    End Sub
    ''' <summary>
    ''' In the first and last chains, the first match wins: zero, then equal to Ceiling, then equal
    ''' to Floor, then below or above Prev. A value equal to Prev keeps NoChgColor. For example,
    ''' Last 10 with Ceiling 13, Floor 7 and Prev 9.5 gives UpColor for columns 1 to 3.
    ''' </summary>
    Private Sub SetFontColorProcess(ByVal oSymbol As clsSymbol)
        Dim Color As Color
        Try

            With oSymbol
                'Last Column
                Color = NoChgColor
                If .Last = 0 Then
                    Color = NoChgColor
                ElseIf .Last = .Ceiling Then
                    Color = CeilingColor
                ElseIf .Last = .Floor Then
                    Color = FloorColor
                ElseIf .Last < .Prev Then
                    Color = DownColor
                ElseIf .Last > .Prev Then
                    Color = UpColor
                End If
                RefreshFontColor(.Row, 1, Color)
                RefreshFontColor(.Row, 2, Color)
                RefreshFontColor(.Row, 3, Color)

                'Change Column
                Color = NoChgColor
                ' Column 4 uses only the sign of Chg. Column 5 below does the same with PChg.
                If .Chg = 0 Then
                    Color = NoChgColor
                ElseIf .Chg > 0 Then
                    Color = UpColor
                ElseIf .Chg < 0 Then
                    Color = DownColor
                End If
                RefreshFontColor(.Row, 4, Color)

                'Chg column
                Color = NoChgColor
                If .PChg = 0 Then
                    Color = NoChgColor
                ElseIf .PChg < 0 Then
                    Color = DownColor
                ElseIf .PChg > 0 Then
                    Color = UpColor
                End If
                RefreshFontColor(.Row, 5, Color)

                'Cost Avg Column
                Color = NoChgColor
                ' CostAvg uses the same chain as Last, also compared with Prev. CostAvg 9.8
                ' against Prev 10.5, matching neither Ceiling nor Floor, gives DownColor.
                If .CostAvg = 0 Then
                    Color = NoChgColor
                ElseIf .CostAvg = .Ceiling Then
                    Color = CeilingColor
                ElseIf .CostAvg = .Floor Then
                    Color = FloorColor
                ElseIf .CostAvg < .Prev Then
                    Color = DownColor
                ElseIf .CostAvg > .Prev Then
                    Color = UpColor
                End If
                RefreshFontColor(.Row, 7, Color)

            End With
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Public cell setters shared by RefreshBgColor, RefreshFontColor and RefreshTextMatrix. Each
    ''' returns early when the cell already holds the value, so only real changes schedule a repaint
    ''' via tmTimer.
    ''' </summary>
    Sub RefreshBgColor(ByVal intRow As Integer, ByVal intCol As Integer, ByVal oColor As Color)
        Try
            If oGridlist.BackColorMatrix(intRow, intCol) = oColor Then Return
            oGridlist.BackColorMatrix(intRow, intCol) = oColor
            tmTimer.Start()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    Sub RefreshFontColor(ByVal intRow As Integer, ByVal intCol As Integer, ByVal Color As Color)
        Try
            If oGridlist.ForeColorMatrix(intRow, intCol) = Color Then Return
            oGridlist.ForeColorMatrix(intRow, intCol) = Color
            tmTimer.Start()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    Sub RefreshTextMatrix(ByVal intRow As Integer, ByVal intCol As Integer, ByVal strRet As String)
        Try
            If oGridlist.TextMatrix(intRow, intCol) = strRet Then Return
            oGridlist.TextMatrix(intRow, intCol) = strRet
            tmTimer.Start()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Stops the timer and repaints once, so several cell changes made before the tick share one
    ''' refresh.
    ''' </summary>
    Private Sub tmTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            tmTimer.Stop()
            PictureBox1.Refresh()
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Leaves the timer stopped with its Tick handler attached. AddHandler runs on every call,
    ''' which is why the bLoaded guard in LoadControl keeps it to a single call.
    ''' </summary>
    Private Sub InitialTimerRefresh()
        Try
            tmTimer.Interval = 300
            AddHandler tmTimer.Tick, AddressOf tmTimer_Tick
            tmTimer.Enabled = True
            tmTimer.Stop()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Colours both the grid and the PictureBox, so any area the grid does not cover matches.
    ''' </summary>
    Private Sub SetBgColor()

        Try
            oGridlist.BackColor = BgColor
            PictureBox1.BackColor = BgColor
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub ucAccumulateNvdrRanking_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Lets other code report errors through this control's SendErrorMsg event.
    ''' </summary>
    Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal strErrorMsg As String)
        RaiseEvent SendErrorMsg(strMethodName, strErrorMsg)
    End Sub

    ''' <summary>
    ''' Creates the grid, web service proxy, dictionary, timer and message parser here. That lets
    ''' the host set properties that touch them before calling LoadControl.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        frmMainAppRef = Me
        ' Add any initialization after the InitializeComponent() call.
        oGridlist = New StockGridList
        ws = New wsRef.Service
        dictSymbols = New Dictionary(Of String, clsSymbol)
        tmTimer = New Timer
        oMsg = New Message
        oMyComboBoxs = New List(Of ToolStripComboBox)
        ' Only the ranking-mode and period combo boxes and the two date text boxes are listed.
        ' cmbModeType is not included.
        MyComboBoxs.Add(cmbRankingMode)
        MyComboBoxs.Add(cmbRankingPeriod)

        MyTextBoxs = New List(Of ToolStripTextBox)
        MyTextBoxs.Add(txtStartDate)
        MyTextBoxs.Add(txtEndDate)

    End Sub

    ''' <summary>
    ''' Closes any open calendar and sends a query with the current toolbar choices.
    ''' </summary>
    Private Sub btnGo_Click(sender As System.Object, e As System.EventArgs) Handles btnGo.Click
        RaiseEvent Activated()
        VisibleMonthCalendar()
        GetWebService()
    End Sub

    Private Sub ucAccumulateNvdrRanking_MouseWheel(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel

        ' Forwards wheel scrolling to the grid, since the grid paints on a PictureBox.
        If Not oGridlist Is Nothing Then oGridlist.OnMouseWheel(sender, e)

    End Sub

    ''' <summary>
    ''' A double-click on a data row in column 3 raises DoubleClickColumn with the symbol from
    ''' column 2 and the clicked column's header caption. Other cells do nothing.
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Dim intCol As Integer = 0, intRow As Integer = 0, strSymbol As String = ""
        RaiseEvent Activated()
        PictureBox1.Focus()

        If bGetWs = True Then
            Exit Sub
        End If

        Try
            ' OnMouseDown hit-tests the point and updates RowSel and ColSel. It returns False when
            ' the point misses the cells.
            If oGridlist.OnMouseDown(e.X, e.Y) = False Then Exit Sub
            intRow = oGridlist.RowSel
            intCol = oGridlist.ColSel

            strSymbol = ""

            If intRow > 1 Then
                Select Case intCol
                    Case 3
                        strSymbol = oGridlist.TextMatrix(intRow, 2).Trim
                End Select

                If strSymbol = "" Then Exit Sub
                RaiseEvent DoubleClickColumn(strSymbol, intRow, intCol, Trim(oGridlist.TextMatrix(1, intCol)))
            End If

        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Left-clicking column 2 starts a Drag with the symbol and its current text colour.
    ''' Right-clicking raises OpenWith, with the symbol on data rows and an empty string on the
    ''' header.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown

        Dim intCol As Integer = 0, intRow As Integer = 0, Color As Color, strSymbol As String = ""
        RaiseEvent Activated()
        PictureBox1.Focus()

        If bGetWs = True Then
            Exit Sub
        End If

        Try
            If oGridlist.OnMouseDown(e.X, e.Y) = False Then Exit Sub

            intRow = oGridlist.RowSel
            intCol = oGridlist.ColSel

            strSymbol = ""
            Color = NoChgColor

            If e.Button = Windows.Forms.MouseButtons.Left Then

                If intCol = 2 Then
                    strSymbol = Trim(oGridlist.TextMatrix(intRow, 2))
                    Color = oGridlist.ForeColorMatrix(intRow, 2)
                    RaiseEvent Drag(strSymbol, Color)
                End If
            ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
                If intRow > 1 Then
                    strSymbol = Trim(oGridlist.TextMatrix(intRow, 2))
                Else
                    strSymbol = ""
                End If
                RaiseEvent OpenWith(strSymbol)
            End If

            VisibleMonthCalendar()
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Signals the host to close its column tooltip, but only after the control has loaded.
    ''' </summary>
    Private Sub oGridlist_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridlist.MouseLeave
        Try
            If Not bLoaded Then Exit Sub
            If Not oGridlist Is Nothing Then
                RaiseEvent MouseLeaveColumn(False)
            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' On the header row, a non-empty, non-numeric caption is reported through MouseOverColumn.
    ''' Everywhere else, an empty string is reported, which the host can use to clear a tooltip.
    ''' </summary>
    Private Sub oGridlist_MouseOver(ByVal intRow As Long, ByVal intCol As Long, ByVal x As Single, ByVal y As Single) Handles oGridlist.MouseOver
        Try
            If intRow <= 1 AndAlso oGridlist.TextMatrix(intRow, intCol).Trim <> "" AndAlso Not IsNumeric(oGridlist.TextMatrix(intRow, intCol)) Then
                RaiseEvent MouseOverColumn(Trim(oGridlist.TextMatrix(intRow, intCol)))
            Else
                RaiseEvent MouseOverColumn("")
            End If

            ' The hand cursor marks the same cells that respond to double-click: data rows in
            ' column 3.
            If intRow > 1 AndAlso intCol = 3 Then
                PictureBox1.Cursor = Cursors.Hand
            Else
                PictureBox1.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub tsTopMenu_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles tsTopMenu.MouseDown
        VisibleMonthCalendar()
        RaiseEvent Activated()
        PictureBox1.Focus()
    End Sub
    Private Sub lblRankingMode_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lblRankingMode.MouseDown, lblRankingPeriod.MouseDown
        RaiseEvent Activated()
    End Sub

    ''' <summary>
    ''' Before load, LoadControl calls SetDisplayModeType itself, so changes made while the combo
    ''' box is being filled are ignored here.
    ''' </summary>
    Private Sub cmbModeType_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbModeType.SelectedIndexChanged
        Try

            If Not bLoaded Then Return
            SetDisplayModeType()
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Moves both calendars to the stored dates when those dates are valid. LoadControl calls it so
    ''' the pop-ups open on the current range.
    ''' </summary>
    Private Sub SetSelectionRangeMonthCalendar()
        Try


            If IsDate(StartDate) Then
                mcStartDate.SelectionRange.Start = StartDate
                mcStartDate.SelectionRange.End = StartDate
                mcStartDate.SelectionStart = StartDate
                mcStartDate.SelectionEnd = StartDate
            End If

            If IsDate(EndDate) Then
                mcEndDate.SelectionRange.Start = EndDate
                mcEndDate.SelectionRange.End = EndDate
                mcEndDate.SelectionStart = EndDate
                mcEndDate.SelectionEnd = EndDate
            End If

        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Toggles the end-date calendar. When it would overflow the PictureBox's right edge, it is
    ''' shifted left to align with that edge. For example, with a width of 400, a calendar width of
    ''' 230 and Left 250, the right edge is 480, so Left becomes 170.
    ''' </summary>
    Private Sub SetShowCalendarEndDate()
        Try
            If mcEndDate.Visible Then
                mcEndDate.Visible = False
            Else
                mcEndDate.Top = 0
                If mcEndDate.Left + mcEndDate.Width > PictureBox1.Width Then
                    mcEndDate.Left = PictureBox1.Width - mcEndDate.Width
                    mcEndDate.Top *= 2.5
                End If
                mcEndDate.Visible = True
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetShowCalendarStart ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of SetShowCalendarEndDate for the start-date calendar.
    ''' </summary>
    Private Sub SetShowCalendarStartDate()
        Try
            If mcStartDate.Visible Then
                mcStartDate.Visible = False
            Else
                mcStartDate.Top = 0
                If mcStartDate.Left + mcStartDate.Width > PictureBox1.Width Then
                    mcStartDate.Left = PictureBox1.Width - mcStartDate.Width
                    mcStartDate.Top *= 2.5
                End If
                mcStartDate.Visible = True
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetShowCalendarStart ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Hides the other calendar first, so only one calendar is shown at a time.
    ''' </summary>
    Private Sub imgStartDate_Click(sender As System.Object, e As System.EventArgs) Handles imgStartDate.Click
        Try
            mcEndDate.Visible = False
            SetShowCalendarStartDate()
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub imgEndDate_Click(sender As System.Object, e As System.EventArgs) Handles imgEndDate.Click
        Try
            mcStartDate.Visible = False
            SetShowCalendarEndDate()
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub cmbModeType_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles cmbModeType.MouseDown
        Try
            VisibleMonthCalendar()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub cmbRankingMode_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles cmbRankingMode.MouseDown
        Try
            VisibleMonthCalendar()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts a picked start date only if it is not after the end calendar's date. Otherwise, the
    ''' calendar and text box go back to the stored StartDate.
    ''' </summary>
    Private Sub mcStartDate_DateSelected(sender As Object, e As System.Windows.Forms.DateRangeEventArgs) Handles mcStartDate.DateSelected
        Dim strDate As String = ""
        Try
            If bLoaded = False Then
                Return
            End If
            mcStartDate.Visible = False
            If IsValidStartEndDate() Then
                strDate = mcStartDate.SelectionRange.Start.ToString("yyyy/MM/dd")
                ' Years of 2500 or more are reduced by 543 before storing, so 2567/03/01 becomes
                ' 2024/03/01.
                If CDate(strDate).Year >= 2500 Then
                    strDate = (CDate(strDate).Year - 543) & "/" & CDate(strDate).ToString("MM/dd")
                End If

                ' Goes through the property so the text box and calendar update too. ItemChanged
                ' is raised, but no request is sent until Go is clicked.
                StartDate = strDate
                RaiseEvent ItemChanged()
            Else
                If IsDate(StartDate) Then
                    mcStartDate.SelectionRange.Start = StartDate
                    mcStartDate.SelectionRange.End = StartDate
                    mcStartDate.SelectionStart = StartDate
                    mcStartDate.SelectionEnd = StartDate
                End If
                txtStartDate.Text = ConvertShowDate(StartDate)
            End If


        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub mcEndDate_DateSelected(sender As Object, e As System.Windows.Forms.DateRangeEventArgs) Handles mcEndDate.DateSelected
        Dim strDate As String = ""
        Try

            If bLoaded = False Then
                Return
            End If
            mcEndDate.Visible = False

            If IsValidStartEndDate() Then
                strDate = mcEndDate.SelectionRange.Start.ToString("yyyy/MM/dd")
                If CDate(strDate).Year >= 2500 Then
                    strDate = (CDate(strDate).Year - 543) & "/" & CDate(strDate).ToString("MM/dd")
                End If
                EndDate = strDate
                RaiseEvent ItemChanged()

            Else
                If IsDate(EndDate) Then
                    mcEndDate.SelectionRange.Start = EndDate
                    mcEndDate.SelectionRange.End = EndDate
                    mcEndDate.SelectionStart = EndDate
                    mcEndDate.SelectionEnd = EndDate

                End If

                txtEndDate.Text = ConvertShowDate(EndDate)
            End If

        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Compares the two calendars' current selections, so equal dates pass. A warning box appears
    ''' when the start is later than the end. If the comparison throws, the function still returns
    ''' True.
    ''' </summary>
    Private Function IsValidStartEndDate() As Boolean
        ''If start date is later then end date, then return false
        IsValidStartEndDate = True
        Try

            If mcStartDate.SelectionRange.Start > mcEndDate.SelectionRange.Start Then
                MsgBox("Invalid selection range date.", vbExclamation, "Warning")
                Return False
            End If


        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Handles four labels. lblRankingMode and lblRankingPeriod are also handled by
    ''' lblRankingMode_MouseDown, so both handlers run for them.
    ''' </summary>
    Private Sub lblEnd_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lblRankingMode.MouseDown, lblRankingPeriod.MouseDown, lblStart.MouseDown, lblEnd.MouseDown
        Try
            VisibleMonthCalendar()
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clicking the text box opens or closes the end-date calendar and first hides the start
    ''' calendar.
    ''' </summary>
    Private Sub txtEndDate_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles txtEndDate.MouseDown
        Try
            mcStartDate.Visible = False
            SetShowCalendarEndDate()
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clicking the text box opens or closes the start-date calendar and first hides the end
    ''' calendar.
    ''' </summary>
    Private Sub txtStartDate_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles txtStartDate.MouseDown
        Try
            mcEndDate.Visible = False
            SetShowCalendarStartDate()
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

#Region "Event and Action"
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event Drag(ByVal strSymbol As String, ByVal oColor As Color)
    Public Event OpenWith(ByVal strSymbol As String)
    Public Event DoubleClickColumn(ByVal strSymbol As String, ByVal Row As Integer, ByVal Col As Integer, ByVal strColName As String)
    Public Event Activated()
    ''' <summary>
    ''' EnableLoading is raised when a request is started. Disableloading is raised in the Finally
    ''' of the completion handler.
    ''' </summary>
    Public Event EnableLoading()
    Public Event Disableloading()
    ''' <summary>
    ''' Both events pass an empty symbol and "SET" as the type. StartGetWs is raised as a request is
    ''' started and LoadComplete when its reply has been handled.
    ''' </summary>
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event SendErrorMsg(strMethodName As String, strErrorMsg As String)
    Public Event ItemChanged()
    Public Event SetDescription(strRet As String)
    ''' <summary>
    ''' Holds the remark built by ws_ReturnValueCompleted until tmSetDescription raises
    ''' SetDescription with it.
    ''' </summary>
    Public strTempSetDescriptionMsg As String = ""

#End Region

End Class
