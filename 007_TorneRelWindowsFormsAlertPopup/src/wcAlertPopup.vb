' Shows alerts in two grids drawn into picture boxes: oGridList on PictureBox1 (nine visible
' columns, with column 10 holding a news ID) and oGridListSimGraph on PictureBox2 (five columns).
' Callers set colours, fonts and oAlertPopupSize, then call LoadControls once; it builds columns,
' headers and 30 blank rows and then sets Loaded, after which the property setters repaint live
' cells. AddAlert and AddAlertSimulate write rows in one of two modes: Waterfall puts the newest
' row at row 2 and shifts older rows down, while Replace moves a cursor round the rows. Repaints
' are deferred to one timer per grid, and failures are reported through SendErrorMsg.
Imports System.Drawing.Drawing2D
Imports TorneRel.Libraries.StockGridView
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Public Class wcAlertPopup

#Region "Event"
    ''' <summary>
    ''' Selects the number format in FormatField; only Last, Chg, PChg, Vol, Value and Time have a
    ''' case there, so Timestamp and BuySell produce an empty string.
    ''' </summary>
    Public Enum FieldType
        [Last]
        Chg
        PChg
        Vol
        Value
        Time
        Timestamp
        BuySell
    End Enum

    ''' <summary>
    ''' Main alert grid; row 1 is the header and data rows start at 2 (StepFirstRow); column 10
    ''' keeps the news ID read on double-click and hover, and its default width is 0.
    ''' </summary>
    Public WithEvents oGridList As StockGridList = Nothing
    ''' <summary>
    ''' Second grid with five columns (symbol, indicator name, B/S, last, time), laid out like the
    ''' main grid but without a news column.
    ''' </summary>
    Public WithEvents oGridListSimGraph As StockGridList = Nothing
    ''' <summary>
    ''' Set by clicking either picture box and used only to route mouse-wheel scrolling; it stays
    ''' Nothing until the first click.
    ''' </summary>
    Private CurrentGridActive As StockGridList = Nothing

    Private oAlertList As clsAlertList = Nothing
    Private oAlert As clsAlert = Nothing
    ''' <summary>
    ''' Overwritten on every FormatField call with the field type being formatted.
    ''' </summary>
    Public fieldTypeTemp As FieldType
    ''' <summary>
    ''' Symbols in this list have their Last and Chg values formatted with strFormatTFEXInterest
    ''' (four decimals) instead of the two-decimal defaults.
    ''' </summary>
    Public ListOfTFEXInterest As New List(Of String)
    Private strFormatTFEXInterest As String = "#,##0.0000" ' Config Format  
    ''' <summary>
    ''' Holds the saved display mode and per-column widths for both grids; LoadControls fills empty
    ''' width lists and the Load handler reapplies them.
    ''' </summary>
    Public oAlertPopupSize As New AlertPopupSize
    ''' <summary>
    ''' Default is Replace; InitialDisplayMode overwrites it from oAlertPopupSize before the radio
    ''' buttons are set.
    ''' </summary>
    Private oDisplayMode As enumDisplayMode = enumDisplayMode.Replace
    ''' <summary>
    ''' Integer value of the mode kept as a string; the code converts it back with CInt when
    ''' comparing.
    ''' </summary>
    Private strSaveDisplayMode As String = CInt(enumDisplayMode.Replace)
    ''' <summary>
    ''' Pixel widths per column of the main grid, indexed 1 to 10, computed from arrColWidth in
    ''' SetMinColumnWidth.
    ''' </summary>
    Private arrMinWidthColumn(10) As Long
    Private arrTextColumn(10) As String
    ''' <summary>
    ''' Column widths as percentages of the picture box width, index 0 unused; e.g. for a 500-pixel
    ''' box column 2 gets 19 * 500 / 100 = 95 pixels, and column 10 gets 0.
    ''' </summary>
    Private arrColWidth() As Double = {0, 9, 19, 4, 7, 7, 11, 13, 12, 22, 0}

    ''' <summary>
    ''' Same pair for the second grid, indexed 1 to 5.
    ''' </summary>
    Private arrMinWidthColumn2(5) As Long
    Private arrTextColumn2(5) As String
    ''' <summary>
    ''' Percentages for the second grid's five columns; index 0 unused.
    ''' </summary>
    Private arrColWidth2() As Double = {0, 9, 24, 4, 7, 14}

    ''' <summary>
    ''' Raised on clicks, tab changes, mode changes and mouse-downs on the top panel so the host can
    ''' treat this control as active.
    ''' </summary>
    Public Event Actived()
    ''' <summary>
    ''' Carries the failing method's label and the exception message; most methods report through it
    ''' instead of rethrowing, except where the DEBUG build removes the Try.
    ''' </summary>
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltipActive As Boolean)
    Public Event OpenNews(ByVal strNewsID As String)


#End Region

#Region "Sub Properties"
    Dim m_UpColor As System.Drawing.Color
    Dim m_DownColor As System.Drawing.Color
    Dim m_NoChgColor As System.Drawing.Color
    Dim m_HeaderBgColor As System.Drawing.Color
    Dim m_FontHeaderColor As System.Drawing.Color
    Dim m_FontSize As Integer = 1
    Dim m_FontName As String
    Dim m_BgColor As System.Drawing.Color
    Dim m_GridColor As System.Drawing.Color
    Dim m_VolumeColor As System.Drawing.Color
    Dim m_ValueColor As System.Drawing.Color
    Dim m_NormalColor As System.Drawing.Color
    Dim m_DateTimeColor As System.Drawing.Color
    ''' <summary>
    ''' When False, the volume header tooltip is never shown; the ToolTip property sets it.
    ''' </summary>
    Dim m_ToolTip As Boolean = True
    Dim oBuyColor As System.Drawing.Color
    Dim oSellColor As System.Drawing.Color
    ''' <summary>
    ''' Bold and regular fonts for the mode radio buttons, created once on first use by
    ''' SetDisplayFormat and then reused.
    ''' </summary>
    Private oFontBold As System.Drawing.Font = Nothing
    Private oFontNormal As System.Drawing.Font = Nothing

    ''' <summary>
    ''' Unlike most colour setters, this one has no same-value check, so every set recolours all
    ''' rows once loaded; SetFontColor recomputes colours from the cell text.
    ''' </summary>
    Public Property SellColor() As System.Drawing.Color
        Get
            Return oSellColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            oSellColor = Value
            If Loaded Then
                SetFontColor()
            End If
        End Set
    End Property

    Public Property BuyColor() As System.Drawing.Color
        Get
            Return oBuyColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            oBuyColor = Value
            If Loaded Then
                SetFontColor()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Exposes PictureBox1 itself; SetMinColumnWidth measures the main and second grid widths
    ''' through this property.
    ''' </summary>
    Public Property PictureBox() As System.Windows.Forms.PictureBox
        Get
            Return PictureBox1
        End Get
        Set(ByVal Value As System.Windows.Forms.PictureBox)
            PictureBox1 = Value
        End Set
    End Property

    ''' <summary>
    ''' Setters in this group only store the value until LoadControls has set Loaded, because the
    ''' grids have no columns or rows to recolour before then.
    ''' </summary>
    Public Property HeadBgColor() As System.Drawing.Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_HeaderBgColor <> Value Then
                m_HeaderBgColor = Value
                If Loaded Then
                    SetHeaderBgColor()
                End If
            End If
        End Set
    End Property

    Public Property FontHeadColor() As System.Drawing.Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_FontHeaderColor <> Value Then
                m_FontHeaderColor = Value
                If Loaded Then
                    SetFontHeaderColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Once loaded, SetFontColor recomputes the row colours from each row's change value and then
    ''' both boxes are redrawn; DownColor and NoChgColor follow the same path.
    ''' </summary>
    Public Property UpColor() As System.Drawing.Color
        Get
            Return m_UpColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Value <> m_UpColor Then
                m_UpColor = Value
                If Loaded Then
                    SetFontColor()
                    PictureBoxRefresh()
                End If
            End If
        End Set
    End Property

    Public Property DownColor() As System.Drawing.Color
        Get
            Return m_DownColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Value <> m_DownColor Then
                m_DownColor = Value
                If Loaded Then
                    SetFontColor()
                    PictureBoxRefresh()
                End If
            End If
        End Set
    End Property

    Public Property NoChgColor() As System.Drawing.Color
        Get
            Return m_NoChgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Value <> m_NoChgColor Then
                m_NoChgColor = Value
                If Loaded Then
                    SetFontColor()
                    PictureBoxRefresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Applies to the time column of both grids (column 8 of the main grid, column 5 of the
    ''' second).
    ''' </summary>
    Public Property DateTimeColor() As System.Drawing.Color
        Get
            Return m_DateTimeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_DateTimeColor <> Value Then
                m_DateTimeColor = Value
                If Loaded Then
                    SetDateTimeColor()
                End If
            End If
        End Set
    End Property

    Public Property NormalColor() As System.Drawing.Color
        Get
            Return m_NormalColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Value <> m_NormalColor Then
                m_NormalColor = Value
                If Loaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property VolumeColor() As System.Drawing.Color
        Get
            Return m_VolumeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Value <> m_VolumeColor Then
                m_VolumeColor = Value
                If Loaded Then
                    SetVolumeColor()
                End If
            End If
        End Set
    End Property

    Public Property ValueColor() As System.Drawing.Color
        Get
            Return m_ValueColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Value <> m_ValueColor Then
                m_ValueColor = Value
                If Loaded Then
                    SetValueColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' A grid colour also switches the border on for both grids.
    ''' </summary>
    Public Property GridColor() As System.Drawing.Color
        Set(ByVal Value As System.Drawing.Color)
            If Value <> m_GridColor Then
                m_GridColor = Value
                If Loaded Then
                    SetGridColor()
                    PictureBoxRefresh()
                End If
            End If
        End Set
        Get
            Return m_GridColor
        End Get
    End Property

    Private Sub SetGridColor()
        oGridList.Border = True
        oGridList.BorderColor = m_GridColor
        oGridListSimGraph.Border = True
        oGridListSimGraph.BorderColor = m_GridColor
    End Sub

    Public Property BgColor() As System.Drawing.Color
        Set(ByVal Value As System.Drawing.Color)
            If Value <> m_BgColor Then
                m_BgColor = Value
                If Loaded Then
                    SetBgcolor()
                    PictureBoxRefresh()
                End If
            End If
        End Set
        Get
            Return m_BgColor

        End Get
    End Property

    ''' <summary>
    ''' Background goes to the control, both grids and both picture boxes so that empty areas match
    ''' the cells.
    ''' </summary>
    Private Sub SetBgcolor()
        Me.BackColor = m_BgColor
        oGridList.BackColor = m_BgColor
        oGridListSimGraph.BackColor = m_BgColor
        PictureBox1.BackColor = m_BgColor
        PictureBox2.BackColor = m_BgColor


    End Sub
    ''' <summary>
    ''' Font name and size are passed to both grids; the picture boxes are then redrawn so the new
    ''' metrics take effect.
    ''' </summary>
    Public Property FontName() As String
        Set(ByVal Value As String)
            If Value <> m_FontName Then
                m_FontName = Value
                If Loaded Then
                    SetFontName()
                    PictureBoxRefresh()
                End If
            End If
        End Set
        Get
            Return m_FontName

        End Get
    End Property
    Private Sub SetFontName()
        oGridList.FontName = m_FontName
        oGridListSimGraph.FontName = m_FontName
    End Sub
    Public Property FontSize() As Integer
        Set(ByVal Value As Integer)
            If Value <> m_FontSize Then
                m_FontSize = Value
                If Loaded Then
                    SetFontSize()
                    PictureBoxRefresh()
                End If
            End If
        End Set
        Get
            Return m_FontSize

        End Get
    End Property
    Private Sub SetFontSize()
        oGridList.FontSize = m_FontSize
        oGridListSimGraph.FontSize = m_FontSize

    End Sub
    ''' <summary>
    ''' Converts the percentage tables into pixel widths and seeds oAlertPopupSize with them when
    ''' its lists are empty, so DrawTable and ReloadResizeColumn then have a full saved set to read.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Try
            Dim i As Byte
            Dim j As Byte
            ' Assigning the Double result to a Long rounds it, e.g. a 333-pixel box gives 19 * 333
            ' / 100 = 63.27, which becomes 63 for column 2.
            For i = 1 To arrColWidth.Length - 1
                arrMinWidthColumn(i) = PictureBox.Width * arrColWidth(i) / 100
            Next i
            gDC2 = Graphics.FromHwnd(PictureBox2.Handle)
            ' The second grid's widths are also taken from PictureBox1's width, through the
            ' PictureBox property.
            For j = 1 To arrColWidth2.Length - 1
                arrMinWidthColumn2(j) = PictureBox.Width * arrColWidth2(j) / 100
            Next j

            If Not oAlertPopupSize Is Nothing Then
                ' Only an empty, non-Nothing list is seeded, so widths saved earlier are kept; a
                ' Nothing list is skipped here and handled by the fallback in DrawTable.
                If Not oAlertPopupSize.ListAlertCol Is Nothing AndAlso oAlertPopupSize.ListAlertCol.Count = 0 Then
                    Dim oAlertColTmp As clsAlertColumn
                    ' UBound(arrColWidth) is 10, so ten entries with ColIndex 1 to 10 are added,
                    ' including the zero-width news column.
                    For i = 1 To UBound(arrColWidth)
                        oAlertColTmp = New clsAlertColumn
                        With oAlertColTmp
                            .ColIndex = i
                            .ColWidth = arrMinWidthColumn(i)
                        End With
                        oAlertPopupSize.ListAlertCol.Add(oAlertColTmp)
                    Next
                End If

                ' The second grid gets five entries with ColIndex 1 to 5.
                If Not oAlertPopupSize.ListAlertGraphCol Is Nothing AndAlso oAlertPopupSize.ListAlertGraphCol.Count = 0 Then
                    Dim oAlertColTmp As clsAlertColumn
                    For i = 1 To UBound(arrMinWidthColumn2)
                        oAlertColTmp = New clsAlertColumn
                        With oAlertColTmp
                            .ColIndex = i
                            .ColWidth = arrMinWidthColumn2(i)
                        End With
                        oAlertPopupSize.ListAlertGraphCol.Add(oAlertColTmp)
                    Next
                End If
            End If

        Catch exSetMinColumnWidth As Exception
            RaiseEvent SendErrorMsg("Sub SetMinColumnWidth", exSetMinColumnWidth.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Recolours column 6 (volume) of every data row; RefreshFontColor redraws only cells whose
    ''' colour actually changes.
    ''' </summary>
    Private Sub SetVolumeColor()
        Dim row As Byte
        For row = 2 To oGridList.Rows
            RefreshFontColor(row, 6, m_VolumeColor)
        Next
    End Sub

    ''' <summary>
    ''' Same for column 7 (value).
    ''' </summary>
    Private Sub SetValueColor()
        Dim row As Byte
        For row = 2 To oGridList.Rows
            RefreshFontColor(row, 7, m_ValueColor)
        Next
    End Sub

    ''' <summary>
    ''' Reads the saved mode, checks the matching radio button and attaches a clsDisplayMode tag to
    ''' each button.
    ''' </summary>
    Private Sub InitialDisplayMode()
        Try
            If Not oAlertPopupSize Is Nothing Then DisplayMode = oAlertPopupSize.DisplayMode
            SaveDisplayMode = CInt(DisplayMode)
            Dim oDisplayModeTemp1 As New clsDisplayMode()
            With oDisplayModeTemp1
                .DisplayMode = enumDisplayMode.Replace
                .DisplayName = GetDisplayModeName(.DisplayMode)
            End With

            ' Checked is set while Loaded is still False and before the tags exist, so
            ' rdbDisplayMode_CheckedChanged returns without acting during start-up.
            If CInt(SaveDisplayMode) = CInt(enumDisplayMode.Replace) Then
                rdbReplaceMode.Checked = True
                rdbWaterfallMode.Checked = False
            End If
            Dim oDisplayModeTemp2 As New clsDisplayMode()
            With oDisplayModeTemp2
                .DisplayMode = enumDisplayMode.Waterfall
                .DisplayName = GetDisplayModeName(.DisplayMode)
            End With
            If CInt(SaveDisplayMode) = CInt(enumDisplayMode.Waterfall) Then
                rdbReplaceMode.Checked = False
                rdbWaterfallMode.Checked = True
            End If
            ' The tags are what the CheckedChanged handler casts to learn which mode a button
            ' stands for.
            rdbReplaceMode.Tag = oDisplayModeTemp1
            rdbWaterfallMode.Tag = oDisplayModeTemp2
            SetDisplayFormat()
        Catch exInitialDisplayMode As Exception
            RaiseEvent SendErrorMsg("Sub InitialDisplayMode", exInitialDisplayMode.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the active mode by making its radio button bold and the other regular.
    ''' </summary>
    Private Sub SetDisplayFormat()
        Try
            If oFontBold Is Nothing Then oFontBold = New System.Drawing.Font(rdbWaterfallMode.Font.Name, rdbWaterfallMode.Font.Size, FontStyle.Bold)
            If oFontNormal Is Nothing Then oFontNormal = New System.Drawing.Font(rdbWaterfallMode.Font.Name, rdbWaterfallMode.Font.Size, FontStyle.Regular)
            If DisplayMode = enumDisplayMode.Replace Then
                rdbReplaceMode.Font = oFontBold
                rdbWaterfallMode.Font = oFontNormal
            Else
                rdbReplaceMode.Font = oFontNormal
                rdbWaterfallMode.Font = oFontBold
            End If
        Catch exSetDisplayFormat As Exception
            RaiseEvent SendErrorMsg("Sub SetDisplayFormat", exSetDisplayFormat.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Gives the label stored in clsDisplayMode.DisplayName; any other value returns an empty
    ''' string.
    ''' </summary>
    Private Function GetDisplayModeName(ByVal oRet As enumDisplayMode) As String
        Dim stRet As String = ""
        Try
            Select Case oRet
                Case enumDisplayMode.Replace
                    stRet = "Replace"
                Case enumDisplayMode.Waterfall
                    stRet = "Waterfall"
            End Select
        Catch ex As Exception
        End Try
        Return stRet
    End Function

    ''' <summary>
    ''' Recomputes the colours of every data row from the text already in it, through SetRowColor.
    ''' </summary>
    Private Sub SetFontColor()
        For i As Integer = 2 To oGridList.Rows
            SetRowColor(i)
        Next
    End Sub

    ''' <summary>
    ''' Recolours the time columns of both grids.
    ''' </summary>
    Private Sub SetDateTimeColor()
        Dim row As Byte
        For row = 2 To oGridList.Rows
            RefreshFontColor(row, 8, m_DateTimeColor)
        Next
        For row = 2 To oGridListSimGraph.Rows
            RefreshFontColor2(row, 5, m_DateTimeColor)
        Next
    End Sub

    ''' <summary>
    ''' Recolours only header row 1 of both grids, across all defined columns.
    ''' </summary>
    Private Sub SetHeaderBgColor()
        For col As Integer = 1 To arrColWidth.Length - 1
            RefreshBgColor(1, col, m_HeaderBgColor)
        Next
        For col As Integer = 1 To arrColWidth2.Length - 1
            RefreshBgColor2(1, col, m_HeaderBgColor)
        Next
    End Sub

    Private Sub SetFontHeaderColor()
        For col As Integer = 1 To arrColWidth.Length - 1
            RefreshFontColor(1, col, m_FontHeaderColor)
        Next
        For col As Integer = 1 To arrColWidth2.Length - 1
            RefreshFontColor2(1, col, m_FontHeaderColor)
        Next
    End Sub


    ''' <summary>
    ''' Applies NormalColor to header cells through RefreshFontColor.
    ''' </summary>
    Private Sub SetNormalColor()
        For col As Integer = 1 To arrColWidth.Length - 1
            RefreshFontColor(1, col, m_NormalColor)
        Next
        For col As Integer = 1 To arrColWidth2.Length - 1
            RefreshFontColor(1, col, m_NormalColor)
        Next
    End Sub


    ''' <summary>
    ''' Both grids exist from construction on, so property setters and handlers can refer to them
    ''' before LoadControls; the picture boxes fill their containers so grid widths follow the
    ''' layout.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        oGridList = New StockGridList
        oGridListSimGraph = New StockGridList
        oAlertList = New clsAlertList
        PictureBox1.Dock = DockStyle.Fill
        PictureBox2.Dock = DockStyle.Fill
    End Sub

    ''' <summary>
    ''' A full synchronous redraw of both boxes; used after changes that affect every cell.
    ''' </summary>
    Private Sub PictureBoxRefresh()
        PictureBox1.Refresh()
        PictureBox2.Refresh()
    End Sub

    ''' <summary>
    ''' False until LoadControls finishes; gates property setters, the mode handler and the one-time
    ''' row build in SetDisplayModeType.
    ''' </summary>
    Private Loaded As Boolean
    ''' <summary>
    ''' Graphics passed to DrawCell by the Refresh helpers.
    ''' </summary>
    Private gDC As Graphics = Nothing
    Private gDC2 As Graphics = Nothing

    ''' <summary>
    ''' The order matters: the mode and radio tags come first, then colours and fonts for the grids,
    ''' then SetMinColumnWidth seeds the saved widths that DrawTable reads when it creates columns,
    ''' headers and rows.
    ''' </summary>
    Public Sub LoadControls()
#If DEBUG Then
#Else
        Try
#End If
        ' A second call does nothing, because Loaded is already True.
        If Loaded = False Then
            InitialDisplayMode()
            SetBgcolor()


            SetGridColor()

            SetFontName()
            SetFontSize()
            SetMinColumnWidth()
            DrawTable()

            PictureBoxRefresh()

        End If
#If DEBUG Then
#Else
        Catch exLoadControls As Exception
            RaiseEvent SendErrorMsg("Sub LoadControls", exLoadControls.Message)
        End Try
#End If
        ' Set even when a release-build exception was caught above, so a failed load is not
        ' retried.
        Loaded = True

    End Sub
    ''' <summary>
    ''' Runs when the control loads and reapplies the saved column widths to the grids.
    ''' </summary>
    Private Sub wcAlertPopup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ReloadResizeColumn()
            PictureBoxRefresh()
        Catch exLoad As Exception
            RaiseEvent SendErrorMsg("Sub wcAlertPopup_Load", exLoad.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The saved lists are zero-based while grid columns start at 1, so column iCol reads item iCol
    ''' - 1; e.g. grid column 3 takes ListAlertCol(2).
    ''' </summary>
    Private Sub ReloadResizeColumn()
        Try
            Dim dCol As Double, iCol As Integer
            For iCol = 1 To oAlertPopupSize.ListAlertCol.Count
                dCol = oAlertPopupSize.ListAlertCol.Item(iCol - 1).ColWidth
                oGridList.ColumnWidth(iCol) = dCol
            Next
            For iCol = 1 To oAlertPopupSize.ListAlertGraphCol.Count
                dCol = oAlertPopupSize.ListAlertGraphCol.Item(iCol - 1).ColWidth
                oGridListSimGraph.ColumnWidth(iCol) = dCol
            Next
        Catch exReloadResizeColumn As Exception
            RaiseEvent SendErrorMsg("Sub ReloadResizeColumn", exReloadResizeColumn.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Configures both grids for display only (no row selection, sorting or column swapping),
    ''' creates the columns from saved or percentage widths, styles the header row and then builds
    ''' the rows through SetDisplayModeType.
    ''' </summary>
    Private Sub DrawTable()
#If DEBUG Then
#Else
        Try
#End If
            Dim row As Byte = 0
            With oGridList
                ' Binds the grid to the picture box it draws on.
                .PictureBox = PictureBox1
                ' Row 1 is the header, so data rows start at 2; every loop in this control treats
                ' rows 2 and up as data.
                .StepFirstRow = 2
                .StepFirstCol = 1
                .AutoScrollBar = True
                .CanSelectionRow = False
                .CanSortByColumn = False
                .CanSwapColumn = False
                .PolygonColor = m_FontHeaderColor
                .ColumnBorder3D = Border3DStyle.RaisedOuter
                .TopPos = 0
                Dim col As Byte
                Try
                    If oAlertPopupSize Is Nothing Then oAlertPopupSize = New AlertPopupSize
                    ' After SetMinColumnWidth the list is normally filled, so the saved widths are
                    ' used; the percentage branch runs only when it is still empty.
                    If oAlertPopupSize.ListAlertCol.Count = 0 Then
                        For col = 1 To arrColWidth.Length - 1
                            .AddColumn(col, CInt(Math.Round(arrColWidth(col) * PictureBox1.Width / 100)))
                            .InitialEditColumn(col, Math.Round(arrColWidth(col) * PictureBox1.Width / 100), StockGridList.TypeColumnSort.OrderASC)
                        Next
                    Else
                        For col = 1 To oAlertPopupSize.ListAlertCol.Count
                            .AddColumn(col, CInt(Math.Round(oAlertPopupSize.ListAlertCol(col - 1).ColWidth)))
                            .InitialEditColumn(col, Math.Round(oAlertPopupSize.ListAlertCol.Item(col - 1).ColWidth), StockGridList.TypeColumnSort.OrderASC)

                        Next
                    End If
                Catch ex As Exception
                    ' Any failure above, such as a Nothing width list, falls back to the
                    ' percentage widths so the grid still gets all ten columns.
                    For col = 1 To arrColWidth.Length - 1
                        .AddColumn(col, CInt(Math.Round(arrColWidth(col) * PictureBox1.Width / 100)))
                        .InitialEditColumn(col, Math.Round(arrColWidth(col) * PictureBox1.Width / 100), StockGridList.TypeColumnSort.OrderASC)
                    Next
                End Try

                If oAlertPopupSize Is Nothing Then oAlertPopupSize = New AlertPopupSize
                For col = 1 To arrColWidth.Length - 1
                    .BackColorMatrix(1, col) = m_HeaderBgColor
                    .ForeColorMatrix(1, col) = m_FontHeaderColor
                    .FontBoldMatrix(1, col) = True
                    .TextAlignMatrix(1, col) = StockGridList.TextAlign.Middle
                    Try
                        ' While the saved list's count differs from the grid's column count, each
                        ' pass appends one entry with that column's minimum width, e.g. an empty
                        ' list reaches ten entries over the ten passes.
                        If oAlertPopupSize.ListAlertCol.Count <> oGridList.Cols Then
                            Dim oAlertCol As New clsAlertColumn
                            oAlertCol.ColIndex = col
                            oAlertCol.ColWidth = arrMinWidthColumn(col)
                            oAlertPopupSize.ListAlertCol.Add(oAlertCol)
                            oAlertCol = Nothing
                        End If
                    Catch exDrawTable As Exception
                        RaiseEvent SendErrorMsg("Sub DrawTable 3.4.1 ", exDrawTable.Message)
                    End Try
                Next
                ' Header texts for the nine visible columns; column 10 has no header.
                .TextMatrix(1, 1) = "Symbol"
                .TextMatrix(1, 2) = "Alert"
                .TextMatrix(1, 3) = "B/S"
                .TextMatrix(1, 4) = "Last"
                .TextMatrix(1, 5) = "Chg"
                .TextMatrix(1, 6) = "Volume"
                .TextMatrix(1, 7) = "Value(K฿)"
                .TextMatrix(1, 8) = "Time"
                .TextMatrix(1, 9) = "Memo"
                ' Fixed sample strings per column, with indexes 0 and 10 left empty.
                arrTextColumn(0) = ""
                arrTextColumn(1) = "S50M08C650"
                arrTextColumn(2) = "VOLUME>=1,000K฿_AND_SYMBOL=PTTCH"
                arrTextColumn(3) = "B/S"
                arrTextColumn(4) = "15,000.00"
                arrTextColumn(5) = "-00.00"
                arrTextColumn(6) = "0,000,000"
                arrTextColumn(7) = "000,000,000.00"
                arrTextColumn(8) = "00:00:00   "
                arrTextColumn(9) = "Alert_Setting_MemoList"
                arrTextColumn(10) = ""

            End With


            With oGridListSimGraph
                Dim col As Byte
                .PictureBox = PictureBox2
                .StepFirstRow = 2
                .StepFirstCol = 1
                .AutoScrollBar = True
                .CanSelectionRow = False
                .CanSortByColumn = False
                .CanSwapColumn = False
                .PolygonColor = m_FontHeaderColor
                .ColumnBorder3D = Border3DStyle.RaisedOuter
                .TopPos = 0
                If oAlertPopupSize Is Nothing Then oAlertPopupSize = New AlertPopupSize
                Try
                    ' The same saved-or-percentage choice and fallback as for the main grid, using
                    ' ListAlertGraphCol and arrColWidth2.
                    If oAlertPopupSize.ListAlertGraphCol.Count = 0 Then
                        For col = 1 To arrColWidth2.Length - 1
                            .AddColumn(col, CInt(Math.Round(arrColWidth2(col) * PictureBox2.Width / 100)))
                            .InitialEditColumn(col, Math.Round(arrColWidth2(col) * PictureBox2.Width / 100), StockGridList.TypeColumnSort.OrderASC)
                        Next
                    Else
                        For col = 1 To oAlertPopupSize.ListAlertGraphCol.Count
                            .AddColumn(col, CInt(Math.Round(oAlertPopupSize.ListAlertGraphCol(col - 1).ColWidth)))
                            .InitialEditColumn(col, Math.Round(oAlertPopupSize.ListAlertGraphCol(col - 1).ColWidth), StockGridList.TypeColumnSort.OrderASC)
                        Next
                    End If
                Catch exDrawTable2 As Exception
                    For col = 1 To arrColWidth2.Length - 1
                        .AddColumn(col, CInt(Math.Round(arrColWidth2(col) * PictureBox2.Width / 100)))
                        .InitialEditColumn(col, Math.Round(arrColWidth2(col) * PictureBox2.Width / 100), StockGridList.TypeColumnSort.OrderASC)
                    Next
                End Try
                For col = 1 To arrColWidth2.Length - 1
                    .BackColorMatrix(1, col) = m_HeaderBgColor
                    .ForeColorMatrix(1, col) = m_FontHeaderColor
                    .FontBoldMatrix(1, col) = True
                    .TextAlignMatrix(1, col) = StockGridList.TextAlign.Middle
                    Try

                        ' Tops up ListAlertGraphCol with minimum widths while its count differs
                        ' from the grid's column count.
                        If oAlertPopupSize.ListAlertGraphCol.Count <> oGridListSimGraph.Cols Then
                            Dim oAlertCol As New clsAlertColumn
                            oAlertCol.ColIndex = col
                            oAlertCol.ColWidth = arrMinWidthColumn2(col)
                            oAlertPopupSize.ListAlertGraphCol.Add(oAlertCol)
                            oAlertCol = Nothing
                        End If
                    Catch exDrawTable341 As Exception
                        RaiseEvent SendErrorMsg("Sub DrawTable 3.4.1 ", exDrawTable341.Message)
                    End Try
                Next
                .TextMatrix(1, 1) = "Symbol"
                .TextMatrix(1, 2) = "Indicator Name"
                .TextMatrix(1, 3) = "B/S"
                .TextMatrix(1, 4) = "Last"
                .TextMatrix(1, 5) = "Time"
                arrTextColumn2(0) = ""
                arrTextColumn2(1) = "S50M08C650"
                arrTextColumn2(2) = "VOLUME>=1,000K฿_AND_SYMBOL=PTTCH"
                arrTextColumn2(3) = "B/S"
                arrTextColumn2(4) = "15,000.00"
                arrTextColumn2(5) = "00:00:00"
            End With
            ' Builds the 30 data rows and the refresh timers; it must follow column creation
            ' because it sets per-column alignment.
            SetDisplayModeType()
#If DEBUG Then
#Else
        Catch exDrawTable4 As Exception
            RaiseEvent SendErrorMsg("Sub DrawTable", exDrawTable4.Message)
        End Try
#End If
    End Sub

    ''' <summary>
    ''' Shows "Initializing Replace Mode..." or "Initializing Waterfall Mode..." until
    ''' tmInitializing ticks and hides the label.
    ''' </summary>
    Private Sub SetDisplayInitilizing()
        Dim strDisplayName As String = "Waterfall Mode"
        Try
            If DisplayMode = enumDisplayMode.Replace Then strDisplayName = "Replace Mode"
            lblInitializing.Text = "Initializing " + strDisplayName + "..."
            lblInitializing.Visible = True
            tmInitializing.Start()
        Catch exSetDisplayInitilizing As Exception
            RaiseEvent SendErrorMsg("Sub SetDisplayInitilizing", exSetDisplayInitilizing.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Per-grid repaint timers: AddAlert and AddAlertSimulate start them, and each tick stops its
    ''' timer and redraws once.
    ''' </summary>
    Private tmRefresh01 As Timer      'CDBL , Duration .. 1000
    Private tmRefresh02 As Timer       'CDBL , Duration .. 1000
    ''' <summary>
    ''' Called at load and on every mode change: it (re)times the repaint timers and, only before
    ''' Loaded, fills both grids with empty rows.
    ''' </summary>
    Private Sub SetDisplayModeType()
#If DEBUG Then
#Else
        Try
#End If
            SetDisplayInitilizing()
            ' Timers and handlers are created once; later calls only change the interval.
            If tmRefresh01 Is Nothing Then
                tmRefresh01 = New Timer
                tmRefresh01.Enabled = True
                AddHandler tmRefresh01.Tick, AddressOf tmRefreshPictureBox1_Tick
            End If
            If tmRefresh02 Is Nothing Then
                tmRefresh02 = New Timer
                tmRefresh02.Enabled = True
                AddHandler tmRefresh02.Tick, AddressOf tmRefreshPictureBox2_Tick
            End If
            ' Waterfall waits intIntervalTime (1000 ms) between repaints; Replace waits 450 ms.
            If DisplayMode = enumDisplayMode.Waterfall Then
                tmRefresh01.Interval = intIntervalTime
                tmRefresh02.Interval = intIntervalTime
            Else
                tmRefresh01.Interval = 450
                tmRefresh02.Interval = 450
            End If
            ' Stopped here so no repaint is pending until the next alert starts the timer again.
            tmRefresh01.Stop()
            tmRefresh02.Stop()
            oGridList.SetDefaultScrollBar()
            oGridListSimGraph.SetDefaultScrollBar()
            Dim row As Integer, k As Integer
            Dim col As Integer
            Dim r As Integer = 30
            ' Rows are built only in the first call from LoadControls; mode changes after that
            ' keep the existing rows and text.
            If Loaded = False Then
                oGridList.RemoveAllItem()
                oGridListSimGraph.RemoveAllItem()
                ' Adds 30 rows; k = row + 1 maps them to grid rows 2 to 31 after the header.
                For row = 1 To r
                    With oGridList
                        ' Text columns are left-aligned, B/S and time centred, and numeric columns
                        ' 4 to 7 right-aligned.
                        k = row + 1
                        .AddItem("")
                        .TextAlignMatrix(k, 1) = StockGridList.TextAlign.Left
                        .TextAlignMatrix(k, 2) = StockGridList.TextAlign.Left
                        .TextAlignMatrix(k, 3) = StockGridList.TextAlign.Middle
                        For col = 4 To 7
                            .TextAlignMatrix(k, col) = StockGridList.TextAlign.Right
                        Next
                        .TextAlignMatrix(k, 8) = StockGridList.TextAlign.Middle
                        .TextAlignMatrix(k, 9) = StockGridList.TextAlign.Left
                    End With
                    ' Adds the matching row to the second grid using the same index k.
                    With oGridListSimGraph
                        .AddItem("")
                        .TextAlignMatrix(k, 1) = StockGridList.TextAlign.Left
                        .TextAlignMatrix(k, 2) = StockGridList.TextAlign.Left
                        .TextAlignMatrix(k, 3) = StockGridList.TextAlign.Middle
                        .TextAlignMatrix(k, 4) = StockGridList.TextAlign.Right
                        .TextAlignMatrix(k, 5) = StockGridList.TextAlign.Middle
                    End With
                Next
            End If
#If DEBUG Then
#Else
        Catch exSetDisplayModeType As Exception
            RaiseEvent SendErrorMsg("Sub SetDisplayModeType", exSetDisplayModeType.Message)
        End Try
#End If
    End Sub


    ''' <summary>
    ''' Stopping first makes this a single deferred redraw rather than a repeating one.
    ''' </summary>
    Private Sub tmRefreshPictureBox1_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            tmRefresh01.Stop()
            PictureBox1.Refresh()
        Catch exRefpic1 As Exception
            RaiseEvent SendErrorMsg("Sub tmRefreshPictureBox1_Tick ", exRefpic1.Message)
        End Try
    End Sub

    Private Sub tmRefreshPictureBox2_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            tmRefresh02.Stop()
            PictureBox2.Refresh()
        Catch exRefpic2 As Exception
            RaiseEvent SendErrorMsg("Sub tmRefreshPictureBox2_Tick ", exRefpic2.Message)
        End Try
    End Sub

#End Region

#Region "Interface"

    ''' <summary>
    ''' Writes one alert into the main grid: in Waterfall mode at row 2 after shifting the others
    ''' down, in Replace mode at the cursor row, which is highlighted. A non-numeric price, change,
    ''' volume or value makes FormatField throw; in release builds this is reported through
    ''' SendErrorMsg.
    ''' </summary>
    Public Sub AddAlert(ByVal Symbol As String, ByVal AlertType As String, ByVal LastPrice As String, ByVal ChgString As String, _
        ByVal VolString As String, ByVal ValueString As String, ByVal Timestamp As String, ByVal Memo As String, ByVal BuySell As String, ByVal strNewsID As String, ByVal strTitleNews As String)

#If DEBUG Then
#Else
        Try
#End If

            Dim row As Integer = 0
            Dim col As Integer = 0
            Dim SelectAlertBg As Color = Color.DimGray

            If DisplayMode = enumDisplayMode.Waterfall Then
                ' Frees row 2; the previous last row's content is dropped.
                MoveItemDown()
                With oGridList
                    .TextMatrix(2, 1) = " " & Symbol
                    ' Alert types containing "News" (case-sensitive) show the news title too; the
                    ' double-click handler uses the same test before raising OpenNews.
                    If InStr(AlertType, "News", CompareMethod.Binary) > 0 Then
                        .TextMatrix(2, 2) = AlertType & " : " & strTitleNews
                    Else
                        .TextMatrix(2, 2) = AlertType
                    End If
                    .TextMatrix(2, 3) = BuySell
                    ' Symbols in ListOfTFEXInterest get four-decimal prices, e.g. 12.5 becomes
                    ' "12.5000" instead of "12.50".
                    If (ListOfTFEXInterest IsNot Nothing AndAlso ListOfTFEXInterest.Contains(Symbol)) Then
                        .TextMatrix(2, 4) = FormatField(FieldType.Last, LastPrice, strFormatTFEXInterest)
                        .TextMatrix(2, 5) = FormatField(FieldType.Chg, ChgString, strFormatTFEXInterest)
                    Else
                        .TextMatrix(2, 4) = FormatField(FieldType.Last, LastPrice)
                        .TextMatrix(2, 5) = FormatField(FieldType.Chg, ChgString)
                    End If
                    .TextMatrix(2, 6) = FormatField(FieldType.Vol, VolString)
                    .TextMatrix(2, 7) = FormatField(FieldType.Value, ValueString)
                    .TextMatrix(2, 8) = Timestamp
                    .TextMatrix(2, 9) = " " & Memo.Trim
                    .TextMatrix(2, 10) = strNewsID
                    ' Colours are recomputed from the text just written, with the sign of column 5
                    ' choosing up, down or no-change colours.
                    SetRowColor(2)

                End With
            Else
                With oGridList
                    Dim sColor As Color = NoChgColor
                    Dim sCompare As String = ChgString
                    Dim dMessage As Double

                    ' The sign of the raw change string picks the colour: e.g. "0.75" gives
                    ' UpColor, "-0.75" DownColor, and "0" or non-numeric text NoChgColor.
                    If IsNumeric(sCompare) Then
                        dMessage = CDbl(sCompare)
                        If dMessage > 0 Then
                            sColor = UpColor
                        ElseIf dMessage < 0 Then
                            sColor = DownColor
                        End If
                    End If
                    ' B/S defaults to the change colour; Nothing and "" both match the first two
                    ' cases, since VB compares a Nothing string as empty, so they keep that
                    ' default.
                    Dim sBSColor As Color
                    sBSColor = sColor

                    ' Check color B/S
                    Select Case BuySell
                        Case Nothing
                        Case Is = ""
                        Case Else
                            ' Select Case True style: the first case that evaluates True wins, so
                            ' " B " gives BuyColor and "S" SellColor; this comparison is
                            ' case-sensitive, unlike SetRowColor.
                            Select Case Not BuySell Is Nothing
                                Case BuySell.Trim() = "B"
                                    sBSColor = BuyColor
                                Case BuySell.Trim() = "S"
                                    sBSColor = SellColor
                            End Select
                    End Select

                    ' Three cursors: row receives this alert, rowClear is blanked ahead of it, and
                    ' rowAfter, the previous alert's row (0 before the first alert), loses its
                    ' highlight.
                    row = Me.intCurRowAlert
                    Dim rowClear As Integer = intCurRowAlertClear
                    Dim rowAfter As Integer = Me.intCurRowAlertAfter

                    ' Every column, including the hidden news column, is cleared in rowClear so
                    ' that a blank row always marks where the next alert will go.
                    For col = 1 To oGridList.Cols
                        If rowAfter <> 0 Then
                            .BackColorMatrix(rowAfter, col) = BgColor
                        End If
                        .BackColorMatrix(rowClear, col) = BgColor
                        .TextMatrix(rowClear, col) = ""
                        .BackColorMatrix(row, col) = SelectAlertBg
                    Next
                    .TextMatrix(row, 1) = " " & Symbol
                    .ForeColorMatrix(row, 1) = sColor
                    If InStr(AlertType, "News", CompareMethod.Binary) > 0 Then
                        .TextMatrix(row, 2) = AlertType & " : " & strTitleNews
                    Else
                        .TextMatrix(row, 2) = AlertType
                    End If

                    .ForeColorMatrix(row, 2) = NormalColor
                    .TextMatrix(row, 3) = BuySell
                    .ForeColorMatrix(row, 3) = sBSColor

                    If (ListOfTFEXInterest IsNot Nothing AndAlso ListOfTFEXInterest.Contains(Symbol)) Then
                        .TextMatrix(row, 4) = FormatField(FieldType.Last, LastPrice, strFormatTFEXInterest)
                        .TextMatrix(row, 5) = FormatField(FieldType.Chg, ChgString, strFormatTFEXInterest)
                    Else
                        .TextMatrix(row, 4) = FormatField(FieldType.Last, LastPrice)
                        .TextMatrix(row, 5) = FormatField(FieldType.Chg, ChgString)
                    End If
                    .ForeColorMatrix(row, 4) = sColor
                    .ForeColorMatrix(row, 5) = sColor
                    .TextMatrix(row, 6) = FormatField(FieldType.Vol, VolString)
                    .ForeColorMatrix(row, 6) = VolumeColor
                    .TextMatrix(row, 7) = FormatField(FieldType.Value, ValueString)
                    .ForeColorMatrix(row, 7) = ValueColor
                    .TextMatrix(row, 8) = Timestamp
                    .ForeColorMatrix(row, 8) = DateTimeColor
                    .TextMatrix(row, 9) = " " & Memo.Trim
                    .ForeColorMatrix(row, 9) = NormalColor
                    ' News
                    .TextMatrix(row, 10) = strNewsID

                    ' Advance and wrap: with rows 2 to 31, after writing row 30 the cursor is 31
                    ' and the clear row wraps to 2; after writing row 31 the cursor becomes 2, the
                    ' clear row 3 and the after row 31.
                    intCurRowAlert = intCurRowAlert + 1
                    If intCurRowAlert > oGridList.Rows Then intCurRowAlert = 2

                    If intCurRowAlert = oGridList.Rows Then
                        intCurRowAlertClear = 2
                    Else
                        intCurRowAlertClear = intCurRowAlert + 1
                    End If

                    ' The row just written becomes the one to unhighlight next time; when the
                    ' cursor wraps to 2 that is the last row.
                    intCurRowAlertAfter = intCurRowAlert - 1
                    If intCurRowAlert = 2 Then intCurRowAlertAfter = oGridList.Rows

                End With
            End If
            ' Schedules a repaint of PictureBox1 instead of redrawing on every alert.
            tmRefresh01.Start()
#If DEBUG Then
#Else
        Catch exAddAlert As Exception
            RaiseEvent SendErrorMsg("Sub AddAlert", exAddAlert.Message)
        End Try
#End If
    End Sub

    ''' <summary>
    ''' Setting SelectedIndex raises TabControl1_Selecting, which moves the picture boxes into the
    ''' chosen page.
    ''' </summary>
    Public Sub SwapPageIdx(ByVal intIdx As Integer)
        Try
            Me.TabControl1.SelectedIndex = intIdx
        Catch exSwapPageIdx As Exception
            RaiseEvent SendErrorMsg("Sub SwapPageIdx", exSwapPageIdx.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes an indicator row into the second grid using the same Waterfall or Replace rules as
    ''' AddAlert. oColor, when given, must be a boxed Color, otherwise DirectCast throws; when
    ''' Nothing, the cells keep their current fore colours.
    ''' </summary>
    Public Sub AddAlertSimulate(ByVal Symbol As String, ByVal IndicatorName As String, ByVal LastPrice As String, ByVal Timestamp As String, ByVal BuySell As String, ByVal oColor As Object)

#If DEBUG Then
#Else
        Try
#End If

            Dim row As Integer = 0
            Dim col As Integer = 0
            Dim SelectAlertBg As Color = Color.DimGray

            Dim oFontColor As System.Drawing.Color
            If DisplayMode = enumDisplayMode.Waterfall Then
                ' Shifts text and fore colours down; in Waterfall mode without oColor, row 2
                ' therefore keeps the colours of the previous newest row.
                MoveItemDown2()
                With oGridListSimGraph
                    .TextMatrix(2, 1) = " " & Symbol
                    .TextMatrix(2, 2) = IndicatorName
                    .TextMatrix(2, 3) = BuySell
                    If (ListOfTFEXInterest IsNot Nothing AndAlso ListOfTFEXInterest.Contains(Symbol)) Then
                        .TextMatrix(2, 4) = FormatField(FieldType.Last, LastPrice, strFormatTFEXInterest)
                    Else
                        .TextMatrix(2, 4) = FormatField(FieldType.Last, LastPrice)
                    End If

                    If oColor IsNot Nothing Then
                        oFontColor = DirectCast(oColor, System.Drawing.Color)

                        .ForeColorMatrix(2, 1) = oFontColor
                        .ForeColorMatrix(2, 2) = oFontColor
                        .ForeColorMatrix(2, 3) = oFontColor
                        .ForeColorMatrix(2, 4) = oFontColor
                        .ForeColorMatrix(2, 5) = oFontColor
                    End If
                    ' Timestamp goes through CDate and is shown as HH:mm:ss, e.g. "2:05:09 PM"
                    ' becomes "14:05:09"; text that is not a date throws.
                    .TextMatrix(2, 5) = FormatField(FieldType.Time, Timestamp)
                End With
            Else
                ' Replace mode with its own cursor set, independent of the main grid's cursors.
                With oGridListSimGraph
                    row = intCurRowSimulate
                    Dim rowClear As Integer = intCurRowSimulateClear
                    Dim rowAfter As Integer = intCurRowSimulateAfter
                    For col = 1 To .Cols
                        If rowAfter <> 0 Then
                            .BackColorMatrix(rowAfter, col) = BgColor
                        End If
                        .BackColorMatrix(rowClear, col) = BgColor
                        .TextMatrix(rowClear, col) = ""
                        .BackColorMatrix(row, col) = SelectAlertBg
                    Next

                    .TextMatrix(row, 1) = " " & Symbol
                    .TextMatrix(row, 2) = IndicatorName
                    .TextMatrix(row, 3) = BuySell


                    If (ListOfTFEXInterest IsNot Nothing AndAlso ListOfTFEXInterest.Contains(Symbol)) Then
                        .TextMatrix(row, 4) = FormatField(FieldType.Last, LastPrice, strFormatTFEXInterest)
                    Else
                        .TextMatrix(row, 4) = FormatField(FieldType.Last, LastPrice)
                    End If

                    If oColor IsNot Nothing Then
                        oFontColor = DirectCast(oColor, System.Drawing.Color)
                        .ForeColorMatrix(row, 1) = oFontColor
                        .ForeColorMatrix(row, 2) = oFontColor
                        .ForeColorMatrix(row, 3) = oFontColor
                        .ForeColorMatrix(row, 4) = oFontColor
                        .ForeColorMatrix(row, 5) = oFontColor
                    End If

                    .TextMatrix(row, 5) = FormatField(FieldType.Time, Timestamp)
                End With

                ' Same wrap arithmetic as in AddAlert, applied to the second grid's row count.
                intCurRowSimulate = intCurRowSimulate + 1
                If intCurRowSimulate > oGridListSimGraph.Rows Then intCurRowSimulate = 2

                If intCurRowSimulate = oGridListSimGraph.Rows Then
                    intCurRowSimulateClear = 2
                Else
                    intCurRowSimulateClear = intCurRowSimulate + 1
                End If

                intCurRowSimulateAfter = intCurRowSimulate - 1
                If intCurRowSimulate = 2 Then intCurRowSimulateAfter = oGridListSimGraph.Rows

            End If
            ' Schedules a repaint of PictureBox2.
            tmRefresh02.Start()

#If DEBUG Then
#Else
        Catch exAddAlertSimulate As Exception
            RaiseEvent SendErrorMsg("Sub AddAlertSimulate", exAddAlertSimulate.Message)
        End Try
#End If
    End Sub

    ''' <summary>
    ''' Walks bottom-up so that no row is overwritten before it has been copied: row Rows-1 moves
    ''' into Rows first, then each row above, leaving row 2 blank.
    ''' </summary>
    Private Sub MoveItemDown()
        For row As Integer = oGridList.Rows - 1 To 2 Step -1
            For col As Integer = 1 To arrColWidth.Length - 1
                oGridList.ForeColorMatrix(row + 1, col) = oGridList.ForeColorMatrix(row, col)
                oGridList.TextMatrix(row + 1, col) = oGridList.TextMatrix(row, col)
                oGridList.TextMatrix(row, col) = ""
            Next
            ' Colours are recomputed for each moved row from its change text, rather than kept as
            ' copied.
            SetRowColor(row + 1)
        Next

    End Sub

    ''' <summary>
    ''' Same bottom-up shift for the second grid, but only copies fore colours and does no
    ''' recolouring.
    ''' </summary>
    Private Sub MoveItemDown2()
        For row As Integer = oGridListSimGraph.Rows - 1 To 2 Step -1
            For col As Integer = 1 To arrColWidth2.Length - 1
                oGridListSimGraph.ForeColorMatrix(row + 1, col) = oGridListSimGraph.ForeColorMatrix(row, col)
                oGridListSimGraph.TextMatrix(row + 1, col) = oGridListSimGraph.TextMatrix(row, col)
                oGridListSimGraph.TextMatrix(row, col) = ""
            Next
        Next

    End Sub

    ''' <summary>
    ''' Derives a main-grid row's colours from its text: the sign of column 5 colours symbol, last
    ''' and change, and B/S uses the buy or sell colour, falling back to the sign colour. Columns 2
    ''' and 6 to 9 always get their fixed colours.
    ''' </summary>
    Private Sub SetRowColor(ByVal Row As Integer)
        Dim sValue As Double

        With oGridList
            ' Rows whose change cell is empty (e.g. blank rows) keep colours in columns 1, 3, 4
            ' and 5; a non-numeric non-empty value makes CDbl throw.
            If .TextMatrix(Row, 5) <> "" Then
                sValue = CDbl(.TextMatrix(Row, 5))

                ' Formatted text such as "+1.25" converts back to 1.25, so the plus sign added by
                ' FormatField does not affect the test.
                If sValue > 0 Then
                    .ForeColorMatrix(Row, 1) = UpColor
                    ' Here B/S is trimmed and upper-cased, so "b" also gets BuyColor.
                    If .TextMatrix(Row, 3) <> "" Then
                        ' Set B/S
                        Select Case .TextMatrix(Row, 3).Trim.ToUpper
                            Case "B"
                                .ForeColorMatrix(Row, 3) = BuyColor
                            Case "S"
                                .ForeColorMatrix(Row, 3) = SellColor
                            Case Else
                                .ForeColorMatrix(Row, 3) = UpColor
                        End Select
                    End If
                    .ForeColorMatrix(Row, 4) = UpColor
                    .ForeColorMatrix(Row, 5) = UpColor

                ElseIf sValue < 0 Then
                    .ForeColorMatrix(Row, 1) = DownColor
                    If .TextMatrix(Row, 3) <> "" Then
                        ' Set B/S
                        Select Case .TextMatrix(Row, 3).Trim.ToUpper
                            Case "B"
                                .ForeColorMatrix(Row, 3) = BuyColor
                            Case "S"
                                .ForeColorMatrix(Row, 3) = SellColor
                            Case Else
                                .ForeColorMatrix(Row, 3) = DownColor
                        End Select
                    End If
                    .ForeColorMatrix(Row, 4) = DownColor
                    .ForeColorMatrix(Row, 5) = DownColor

                Else
                    .ForeColorMatrix(Row, 1) = NoChgColor
                    If .TextMatrix(Row, 3) <> "" Then
                        ' Set B/S
                        Select Case .TextMatrix(Row, 3).Trim.ToUpper
                            Case "B"
                                .ForeColorMatrix(Row, 3) = BuyColor
                            Case "S"
                                .ForeColorMatrix(Row, 3) = SellColor
                            Case Else
                                .ForeColorMatrix(Row, 3) = NoChgColor
                        End Select
                    End If
                    .ForeColorMatrix(Row, 4) = NoChgColor
                    .ForeColorMatrix(Row, 5) = NoChgColor
                End If
            End If

            .ForeColorMatrix(Row, 6) = VolumeColor
            .ForeColorMatrix(Row, 7) = ValueColor
            .ForeColorMatrix(Row, 8) = DateTimeColor
            .ForeColorMatrix(Row, 9) = NormalColor
            .ForeColorMatrix(Row, 2) = NormalColor

        End With

    End Sub

    ''' <summary>
    ''' Converts a numeric or date string to display text for the given field; an optional format
    ''' overrides the default for Last and Chg. Non-numeric input throws from CDbl or CDate and is
    ''' not caught here.
    ''' </summary>
    Public Function FormatField(ByVal fType As FieldType, ByVal fValue As String, Optional ByVal StringFormat As String = "") As String
        ' Empty input is returned unchanged, so blank cells stay blank.
        If fValue = "" Then Return fValue

        Dim strRet As String = ""
        fieldTypeTemp = fType

        Select Case fieldTypeTemp
            ' Default price format has thousands separators and two decimals, e.g. "1234.5" gives
            ' "1,234.50".
            Case FieldType.Last
                If StringFormat <> "" Then
                    strRet = Format(CDbl(fValue), StringFormat)
                Else
                    strRet = Format(CDbl(fValue), "#,##0.00")
                End If

            ' Only values above zero get an explicit "+", e.g. "0.5" gives "+0.50", "-0.5" gives
            ' "-0.50" and "0" gives "0.00".
            Case FieldType.Chg
                If StringFormat <> "" Then
                    If CDbl(fValue) > 0 Then
                        strRet = "+" & Format(CDbl(fValue), StringFormat)
                    Else
                        strRet = Format(CDbl(fValue), StringFormat)
                    End If
                Else
                    If CDbl(fValue) > 0 Then
                        strRet = "+" & Format(CDbl(fValue), "0.00")
                    Else
                        strRet = Format(CDbl(fValue), "0.00")
                    End If
                End If


            ' As Chg but with a percent sign, e.g. "1.234" gives "+1.23%".
            Case FieldType.PChg
                If CDbl(fValue) > 0 Then
                    strRet = "+" & Format(CDbl(fValue), "0.00") & "%"
                Else
                    strRet = Format(CDbl(fValue), "0.00") & "%"
                End If

            ' Whole numbers with separators, e.g. "1234567" gives "1,234,567".
            Case FieldType.Vol
                strRet = Format(CDbl(fValue), "#,##0")

            Case FieldType.Value
                strRet = Format(CDbl(fValue), "#,##0.00")

            Case FieldType.Time
                strRet = Format(CDate(fValue), "HH:mm:ss")

        End Select

        Return strRet
    End Function

#End Region

#Region "Refresh Color"
    '--------------------------------------------------------------------------------------------------------------------------
    '          Refresh GUI
    '--------------------------------------------------------------------------------------------------------------------------
    '**************************************************************************************************************************
    '                                                   R E F R E S H   T E X T
    '**************************************************************************************************************************
    Private Sub RefreshTextMatrix(ByVal row As Integer, ByVal column As Integer, ByVal Value As String)
        ' Writes and redraws a single cell only when its text changes, avoiding a redraw of the
        ' whole picture box.
        Try
            If oGridList.TextMatrix(row, column) <> Value Then
                oGridList.TextMatrix(row, column) = Value
                oGridList.DrawCell(row, column, gDC)
            End If
            Exit Sub
        Catch exRefreshTextMatrix As Exception
            RaiseEvent SendErrorMsg("Sub RefreshTextMatrix", exRefreshTextMatrix.Message)
        End Try
    End Sub

    '**************************************************************************************************************************
    '                                                   R E F R E S H   C O L O R
    '**************************************************************************************************************************
    Private Sub RefreshFontColor(ByVal row As Integer, ByVal column As Integer, ByVal FontColor As System.Drawing.Color)
#If DEBUG Then
#Else
        Try
#End If
        ' Compare-before-set skips the DrawCell call when the colour is already right, so bulk
        ' recolour loops draw only changed cells.
        If oGridList.ForeColorMatrix(row, column) <> FontColor Then
            oGridList.ForeColorMatrix(row, column) = FontColor
            oGridList.DrawCell(row, column, gDC)
        End If
#If DEBUG Then
#Else
        Catch exRefreshFontColor As Exception
            RaiseEvent SendErrorMsg("Sub RefreshFontColor", exRefreshFontColor.Message)
        End Try
#End If
    End Sub

    Private Sub RefreshFontColor2(ByVal row As Integer, ByVal column As Integer, ByVal FontColor As System.Drawing.Color)
#If DEBUG Then
#Else
        Try
#End If
        ' Same check-then-draw for the second grid's fore colours.
        If oGridListSimGraph.ForeColorMatrix(row, column) <> FontColor Then
            oGridListSimGraph.ForeColorMatrix(row, column) = FontColor
            oGridListSimGraph.DrawCell(row, column, gDC)
        End If
#If DEBUG Then
#Else
        Catch exRefreshFontColor2 As Exception
            RaiseEvent SendErrorMsg("Sub RefreshFontColor", exRefreshFontColor2.Message)
        End Try
#End If
    End Sub

    Private Sub RefreshBgColor(ByVal row As Integer, ByVal column As Integer, ByVal FontColor As System.Drawing.Color)
#If DEBUG Then
#Else
        Try
#End If
        ' Background counterpart used for the header row and cursor highlights.
        If oGridList.BackColorMatrix(row, column) <> FontColor Then
            oGridList.BackColorMatrix(row, column) = FontColor
            oGridList.DrawCell(row, column, gDC)
        End If
#If DEBUG Then
#Else
        Catch exRefreshBgColor As Exception
            RaiseEvent SendErrorMsg("Sub RefreshBgColor", exRefreshBgColor.Message)
        End Try
#End If
    End Sub

    Private Sub RefreshBgColor2(ByVal row As Integer, ByVal column As Integer, ByVal FontColor As System.Drawing.Color)
#If DEBUG Then
#Else
        Try
#End If
        If oGridListSimGraph.BackColorMatrix(row, column) <> FontColor Then
            oGridListSimGraph.BackColorMatrix(row, column) = FontColor
            oGridListSimGraph.DrawCell(row, column, gDC)
        End If
#If DEBUG Then
#Else
        Catch exRefreshBgColor2 As Exception
            RaiseEvent SendErrorMsg("Sub RefreshBgColor2", exRefreshBgColor2.Message)
        End Try
#End If
    End Sub

    ''' <summary>
    ''' Returns the up colour when InputValue is above CompareValue, the down colour when below, and
    ''' the no-change colour when equal; e.g. comparing 10 with 12 gives m_UpColor.
    ''' </summary>
    Private Function GetCompareColor(ByVal CompareValue As Double, ByVal InputValue As Double) As System.Drawing.Color
#If DEBUG Then
#Else
        Try
#End If

        If InputValue > CompareValue Then
            Return m_UpColor
        ElseIf InputValue < CompareValue Then
            Return m_DownColor
        Else
            Return m_NoChgColor
        End If
#If DEBUG Then
#Else
        Catch exGetCompareColor As Exception
            RaiseEvent SendErrorMsg("Sub GetCompareColor", exGetCompareColor.Message)
        End Try
#End If
    End Function

#End Region

#Region "PictureBox Event"
    ''' <summary>
    ''' The clicked box decides which grid receives wheel scrolling; it also takes focus so the
    ''' control gets wheel messages.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click, PictureBox2.Click
        If sender Is PictureBox1 Then
            CurrentGridActive = oGridList
            PictureBox1.Focus()
        Else
            CurrentGridActive = oGridListSimGraph
            PictureBox2.Focus()
        End If

        RaiseEvent Actived()
    End Sub

    ''' <summary>
    ''' Double-clicking a data row of the main grid opens its news: the row must be 2 or more, have
    ''' a news ID in column 10 and an alert text containing "News".
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick, PictureBox2.MouseDoubleClick
        Try
            Dim row As Integer
            Dim col As Integer
            Dim strNewID As String
            If sender Is PictureBox1 AndAlso oGridList IsNot Nothing Then
                ' OnMouseDown does the hit test and sets RowSel and ColSel; a False return means
                ' the click hit no cell.
                If oGridList.OnMouseDown(e.X, e.Y) Then
                    row = oGridList.RowSel
                    col = oGridList.ColSel
                    strNewID = oGridList.TextMatrix(row, 10)

                    If row >= 2 AndAlso strNewID <> "" AndAlso InStr(oGridList.TextMatrix(row, 2), "News", CompareMethod.Binary) > 0 Then
                        RaiseEvent OpenNews(strNewID)
                    End If
                End If
            End If
        Catch exMouseDoubleClick As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDoubleClick ", exMouseDoubleClick.Message)
        End Try

    End Sub


    Private Sub oGridList_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver
        Try

            Try

                ' Only Row 0 reports header text to the host, and numeric text is suppressed;
                ' every other position sends an empty string so the host can clear its display.
                If Row = 0 AndAlso oGridList.TextMatrix(Row, Col) <> "" AndAlso Not IsNumeric(oGridList.TextMatrix(Row, Col)) Then

                    RaiseEvent MouseOverColumn(oGridList.TextMatrix(Row, Col))
                Else
                    RaiseEvent MouseOverColumn("")
                End If

                ' News
                If Row > 1 AndAlso oGridList.TextMatrix(Row, 10) <> "" Then
                    ' Rows past the header that carry a news ID show a hand cursor, the same rows
                    ' the double-click handler opens.
                    PictureBox1.Cursor = Cursors.Hand
                Else
                    PictureBox1.Cursor = Cursors.Default
                End If

                Dim sToolTipText As String = ""

                ' The volume header gets an explanatory tooltip; returning while it is already
                ' active avoids setting it again on each mouse move, and m_ToolTip can turn it
                ' off.
                If Row = 0 AndAlso Col = 6 Then
                    ' volume 
                    If ToolTip1.Active Then Exit Sub
                    sToolTipText = "TFEX Vol : Contract(s)"
                    If m_ToolTip Then
                        ToolTip1.SetToolTip(PictureBox1, sToolTipText)
                        ToolTip1.Active = True
                    End If
                Else
                    ' Any other position hides and clears the tooltip so it does not linger over
                    ' other cells.
                    ToolTip1.Active = False
                    ToolTip1.SetToolTip(PictureBox1, "")
                End If

            Catch ex As Exception
                RaiseEvent SendErrorMsg("Sub oGridList_MouseOver ", ex.Message)
            End Try
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Tells the host the pointer left and hides the tooltip; Finally deactivates it even if
    ''' raising the event throws.
    ''' </summary>
    Private Sub oGridList_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridList.MouseLeave
        Try
            RaiseEvent MouseLeaveColumn(False)
            If ToolTip1.Active Then
                ToolTip1.Active = False
                ToolTip1.SetToolTip(PictureBox1, "")
            End If

        Catch exMouseLeave As Exception
            RaiseEvent SendErrorMsg("Sub oGridList_MouseLeave ", exMouseLeave.Message)
        Finally
            ToolTip1.Active = False
        End Try
    End Sub


    ''' <summary>
    ''' Wheel input is forwarded to the grid chosen by the last click; before any click it is
    ''' ignored.
    ''' </summary>
    Private Sub wcAlertPopup_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseWheel
        If CurrentGridActive IsNot Nothing Then
            CurrentGridActive.OnMouseWheel(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Same cleanup as the main grid, for PictureBox2.
    ''' </summary>
    Private Sub oGridListSimGraph_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridListSimGraph.MouseLeave
        RaiseEvent MouseLeaveColumn(False)
        If ToolTip1.Active Then
            ToolTip1.Active = False
            ToolTip1.SetToolTip(PictureBox2, "")
        End If
        ToolTip1.Active = False
    End Sub


    ''' <summary>
    ''' Mirrors the main grid's hover logic, but data rows always get the default cursor since this
    ''' grid has no news column.
    ''' </summary>
    Private Sub oGridListSimGraph_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridListSimGraph.MouseOver
        Try
            Try

                If Row = 0 AndAlso oGridListSimGraph.TextMatrix(Row, Col) <> "" AndAlso Not IsNumeric(oGridListSimGraph.TextMatrix(Row, Col)) Then

                    RaiseEvent MouseOverColumn(oGridListSimGraph.TextMatrix(Row, Col))
                Else
                    RaiseEvent MouseOverColumn("")
                End If

                If Row > 1 Then
                    PictureBox2.Cursor = Cursors.Default
                End If
                Dim sToolTipText As String = ""
                If Row = 0 AndAlso Col = 6 Then
                    ' volume 
                    If ToolTip1.Active Then Exit Sub
                    sToolTipText = "TFEX Vol : Contract(s)"
                    If m_ToolTip Then
                        ToolTip1.SetToolTip(PictureBox2, sToolTipText)
                        ToolTip1.Active = True
                    End If
                Else
                    ToolTip1.Active = False
                    ToolTip1.SetToolTip(PictureBox2, "")
                End If

            Catch ex As Exception
                RaiseEvent SendErrorMsg("Sub oGridListSimGraph_MouseOver ", ex.Message)
            End Try
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Replace-mode cursors, starting at row 2 with row 3 blanked next and no previous row;
    ''' SetStartUpReplaceMode restores these values.
    ''' </summary>
    Private intCurRowAlert As Integer = 2
    Private intCurRowAlertClear As Integer = intCurRowAlert + 1
    Private intCurRowAlertAfter As Integer = 0
    Private intCurRowSimulate As Integer = 2
    Private intCurRowSimulateClear As Integer = intCurRowSimulate + 1
    Private intCurRowSimulateAfter As Integer = 0


    ''' <summary>
    ''' Resets Replace-mode state on a mode change: clears every highlight in both grids and moves
    ''' both cursors back to row 2, so the next alert starts at the top.
    ''' </summary>
    Private Sub SetStartUpReplaceMode()
        Try
            Dim row As Integer = 0
            Dim col As Integer = 0
            For row = 2 To Me.oGridList.Rows
                For col = 1 To oGridList.Cols
                    oGridList.BackColorMatrix(row, col) = BgColor
                Next
            Next

            intCurRowAlert = 2
            Me.intCurRowAlertClear = intCurRowAlert + 1
            Me.intCurRowAlertAfter = 0

            ' The current simulate row is redrawn through RefreshBgColor2 before the loop below
            ' resets the background values of all rows.
            If intCurRowSimulate <> 0 Then
                For col = 1 To Me.oGridListSimGraph.Cols
                    RefreshBgColor2(intCurRowSimulate, col, BgColor)
                Next
            End If
            For row = 2 To Me.oGridListSimGraph.Rows
                For col = 1 To oGridListSimGraph.Cols
                    oGridListSimGraph.BackColorMatrix(row, col) = BgColor
                Next
            Next
            Me.intCurRowSimulate = 2
            Me.intCurRowSimulateClear = intCurRowSimulate + 1
            Me.intCurRowSimulateAfter = 0
        Catch exSetStartUpReplaceMode As Exception
            RaiseEvent SendErrorMsg("Sub SetStartUpReplaceMode ", exSetStartUpReplaceMode.Message)
        End Try

    End Sub


#End Region


#Region "Radio Button DisplayMode "
    Public Event DisplayAlertSetting()
    Public Property DisplayMode() As enumDisplayMode
        Get
            Return oDisplayMode
        End Get
        Set(ByVal value As enumDisplayMode)
            If oDisplayMode <> value Then
                oDisplayMode = value
                If Loaded Then
                End If
            End If
        End Set
    End Property
    Public Property SaveDisplayMode() As String
        Get
            Return strSaveDisplayMode
        End Get
        Set(ByVal value As String)
            strSaveDisplayMode = value
        End Set
    End Property

    ''' <summary>
    ''' Handles both radio buttons, so it runs for each button whose Checked state flips; the tag
    ''' and Loaded check skip the start-up changes made by InitialDisplayMode.
    ''' </summary>
    Private Sub rdbDisplayMode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbWaterfallMode.CheckedChanged, rdbReplaceMode.CheckedChanged
        Try
            If sender.tag IsNot Nothing AndAlso Loaded Then
                RaiseEvent Actived()
                Dim sDisplayModeTemp As clsDisplayMode = DirectCast(sender.tag, clsDisplayMode)
                DisplayMode = sDisplayModeTemp.DisplayMode

                ' Highlights are cleared before the new mode takes effect; rows keep their text.
                SetStartUpReplaceMode()
                ' Stores the mode in oAlertPopupSize so it is saved with the column widths.
                oAlertPopupSize.DisplayMode = DisplayMode
                SaveDisplayMode = CInt(DisplayMode)
                ' With Loaded True this only retimes the repaint timers; no rows are rebuilt.
                SetDisplayModeType()
                SetDisplayFormat()
                PictureBoxRefresh()
                PictureBox1.Focus()
            End If
        Catch exrdbReplaceMode_CheckedChanged As Exception
            RaiseEvent SendErrorMsg("Sub rdbReplaceMode_CheckedChanged ", exrdbReplaceMode_CheckedChanged.Message)
        End Try

    End Sub
#End Region

#Region "New Properties TimeOut ToolTip Limit"
    ''' <summary>
    ''' Waterfall repaint interval in milliseconds, read by SetDisplayModeType.
    ''' </summary>
    Private intIntervalTime As Integer = 1000
    Public Property ToolTip() As Boolean
        Get
            Return m_ToolTip
        End Get
        Set(ByVal Value As Boolean)
            m_ToolTip = Value
        End Set
    End Property
#End Region

#Region "GUI"
    ''' <summary>
    ''' One-shot: hides the "Initializing" label shown by SetDisplayInitilizing.
    ''' </summary>
    Private Sub tmInitializing_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmInitializing.Tick
        Try
            tmInitializing.Stop()
            lblInitializing.Visible = False
        Catch exInitializing As Exception
            RaiseEvent SendErrorMsg("Sub tmInitializing_Tick ", exInitializing.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only raises events; the host is expected to show the settings.
    ''' </summary>
    Private Sub btnAlertSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAlertSetting.Click
        PictureBox1.Focus()
        RaiseEvent Actived()
        RaiseEvent DisplayAlertSetting()
    End Sub
#End Region


    ''' <summary>
    ''' Re-parents the two picture boxes into the page being selected: page 0 shows both in the
    ''' split container, page 1 only the main grid and page 2 only the second grid.
    ''' </summary>
    Private Sub TabControl1_Selecting(ByVal sender As System.Object, ByVal e As TabControlCancelEventArgs) Handles TabControl1.Selecting
        Try
            Dim tabIndex As Integer = CInt(e.TabPageIndex)
            RaiseEvent Actived()
            ' A control can have only one parent, so every host is emptied before the boxes are
            ' added to the new page.
            tpAlertSetting.Controls.Clear()
            tpIndicator.Controls.Clear()
            SplitContainer1.Panel1.Controls.Clear()
            SplitContainer1.Panel2.Controls.Clear()
            Select Case tabIndex
                Case 0
                    SplitContainer1.Panel2.Controls.Add(PictureBox2)
                    SplitContainer1.Panel1.Controls.Add(PictureBox1)
                Case 1
                    tpAlertSetting.Controls.Add(PictureBox1)
                Case 2
                    tpIndicator.Controls.Add(PictureBox2)
            End Select
            ' Records the selected page index.
            intCurSelectedIdx = tabIndex
        Catch exTabControl1_Selecting As Exception
            RaiseEvent SendErrorMsg("Sub TabControl1_Selecting ", exTabControl1_Selecting.Message)
        End Try
    End Sub
   
    Private intCurSelectedIdx As Integer = -1

    ''' <summary>
    ''' Clicking the initializing label or the top panel also marks this control active.
    ''' </summary>
    Private Sub lblInitializing_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblInitializing.MouseDown, pnlTopMenu.MouseDown
        RaiseEvent Actived()
    End Sub
   
   
End Class
