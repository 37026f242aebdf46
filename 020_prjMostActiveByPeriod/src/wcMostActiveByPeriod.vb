' Shows four side-by-side rankings of traded symbols, all fed from the same stream of "LE"
' messages and ranked by trade count, traded value or volume according to MostActiveType. DataIn
' parses each message and SortData applies it to the symbol list behind every grid; after the last
' grid, all four lists are sorted and copied into the grid cells, and the repaint is left to a 300
' ms one-shot timer. A one-second timer counts down a separate period for each column, and when a
' column reaches zero its list and cells are emptied so its totals start again. The lists, grid
' cells and painting share oDataLock, and FlagDo makes DataIn drop messages while a rebuild runs.
' LoadControl must run once after Rows and the appearance properties are set, because it builds
' the columns, rows and measurements that later setters only adjust.
Imports TorneRel.Libraries.BroadcastMsg
Imports System.Timers
Imports System.Globalization

''' <summary>
''' Each of the four columns is addressed by one index k. oGrids(k) holds the ranked table,
''' oHeads(k) the strip above it with the period box and label, and oListofSymbols(k) the
''' accumulated symbols. tbSetTime, lbMin, strTime and PeriodValue numbered k + 1 hold that column's
''' period. In every grid, row 1 is the header and rows 2 to Rows + 1 hold data. Column 1 is the
''' symbol, column 2 is Last or the ranking metric, and column 3 is the change.
''' </summary>
Public Class wcMostActiveByPeriod
    ''' <summary>
    ''' Graphics created from the picture box handle by GetDC and handed to every head and grid. It
    ''' is used both for single-cell redraws and for text measurement, so GetDC must run before
    ''' SetSizeControl or SetMinWidthColumn.
    ''' </summary>
    Private gDC As Graphics = Nothing
    ''' <summary>
    ''' While this is False, DataIn returns at once and feed messages are dropped rather than
    ''' queued. It starts as True.
    ''' </summary>
    Private bStopAuth As Boolean = True
    Public Delegate Sub RefreshTextMinuteHandler(ByVal lblLabel As System.Windows.Forms.Label, ByVal strRet As String)
    ''' <summary>
    ''' Message parsed by DataIn and read by SortData for each of the four lists. It holds a value
    ''' only during a DataIn call and is reset to Nothing in DataIn's Finally block, so SortData
    ''' cannot be called on its own.
    ''' </summary>
    Private oMsg As Message = Nothing
    ''' <summary>
    ''' Becomes True in LoadControl's Finally block. Until then the property setters only store
    ''' their values and leave layout and redraw to LoadControl.
    ''' </summary>
    Private bLoaded As Boolean = False
    ''' <summary>
    ''' Four lists, bounds 0 to 3, created in New. List k feeds grid k, and SortData sorts and
    ''' rewrites every list after each accepted message.
    ''' </summary>
    Private oListofSymbols(3) As clsListOfSymbols
    Public oListsOfGridList As New clsGridListsCollection
    ''' <summary>
    ''' Declared WithEvents so the MouseOver and MouseLeave handlers below bind to them. New adds
    ''' them to oGrids in order 1 to 4, which is why the handler for oGridList1 works on oGrids(0).
    ''' </summary>
    Private WithEvents oGridList1 As clsGridList.clsGridList = Nothing
    Private WithEvents oGridList2 As clsGridList.clsGridList = Nothing
    Private WithEvents oGridList3 As clsGridList.clsGridList = Nothing
    Private WithEvents oGridList4 As clsGridList.clsGridList = Nothing

    ''' <summary>
    ''' One-shot repaint timer. RefreshPictureBox starts it, and its Elapsed handler stops it before
    ''' repainting, so the feed path never paints inline.
    ''' </summary>
    Private WithEvents tmRefreshPictureBox As System.Timers.Timer = Nothing

    Public Event Drag(ByVal strSymbol As String, ByVal Color As System.Drawing.Color)
    Public Event Actived()
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event ItemChange(ByVal MostActiveByPeriod As String, ByVal Period1 As Single, ByVal Period2 As Single, ByVal Period3 As Single, ByVal Period4 As Single)
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Byte, ByVal Col As Byte)

    ''' <summary>
    ''' Column widths in percent of the picture box width, one array per ranking type. Index 0 is a
    ''' placeholder, so loops run from 1 to Length - 1, which gives three columns. In Trade mode
    ''' with a 600 pixel picture box, column 1 gets Round(11.8 * 600 / 100) = 71 pixels before the
    ''' minimum-width clamp.
    ''' </summary>
    Private arrColTrade() As Double = {0, 11.8, 8.06, 5}
    Private arrColValue() As Double = {0, 9.8, 10.06, 5}
    Private arrColVolume() As Double = {0, 9.8, 10.06, 5}
    ''' <summary>
    ''' Header labels for each type. Entries 1 to 3 are the column headers. Entry 4 is the ranking
    ''' label that replaces "Last" in column 2 when the user swaps the view.
    ''' </summary>
    Private arrColNameTrade() As String = {"", "Symbol", "Last", "Chg", "Deals"}
    Private arrColNameVolume() As String = {"", "Symbol", "Last", "Chg", "Volume"}
    Private arrColNameValue() As String = {"", "Symbol", "Last", "Chg", "Value(K฿)"}
    ''' <summary>
    ''' Minimum column widths in pixels, measured from the sample texts in arrTextCol. Both arrays
    ''' are indexed 1 to 3 like the columns.
    ''' </summary>
    Private arrMinWidthCol(3) As Double
    Private arrTextCol(3) As String

    Private m_BgColor As System.Drawing.Color
    Private m_UpColor As System.Drawing.Color
    Private m_NoChgColor As System.Drawing.Color
    Private m_DownColor As System.Drawing.Color
    Private m_GridColor As System.Drawing.Color
    Private m_ValueColor As System.Drawing.Color
    Private m_VolumeColor As System.Drawing.Color
    Private m_FontName As String = "Arial"
    Private m_FontSize As Integer = 10
    Private m_URL As String
    Private m_KeyAuth As String = "YOUR_KEY_AUTH"
    Private m_CeilingColor As System.Drawing.Color
    Private m_FloorColor As System.Drawing.Color
    Private m_Row As Integer
    ''' <summary>
    ''' Period lengths in minutes for columns 1 to 4. Each one drives a countdown, and that column's
    ''' data is emptied whenever its countdown reaches zero.
    ''' </summary>
    Private m_PeriodValue1 As Double = 1
    Private m_PeriodValue2 As Double = 2
    Private m_PeriodValue3 As Double = 3
    Private m_PeriodValue4 As Double = 4
    Private m_MostActiveType As MostActType = MostActType.Value
    Private m_DisplayVolume As Boolean
    Private m_HeaderBgColor As System.Drawing.Color
    Private m_SubHeaderBgColor As System.Drawing.Color
    Private m_FontHeaderColor As System.Drawing.Color
    ''' <summary>
    ''' Number of columns. New uses it to create the heads and symbol lists, while most loops use
    ''' oGrids.Count or a fixed 0 to 3 instead.
    ''' </summary>
    Private m_Col As Integer = 4
    Private m_ToolTip As Boolean = True
    ''' <summary>
    ''' Background painted on the column-2 header cell while the mouse is over it, marking that cell
    ''' as clickable.
    ''' </summary>
    Private m_BgLinkColor As System.Drawing.Color = System.Drawing.Color.Coral
    Private m_SortHeaderBgColor As System.Drawing.Color
    ''' <summary>
    ''' Remaining time of each column's countdown as HH:mm:ss text. tmTimer_Elapsed reads and lowers
    ''' these every second, and SetTime or SetTime1 to SetTime4 reload them from the periods.
    ''' </summary>
    Private strTime1 As String = "00:00:00"
    Private strTime2 As String = "00:00:00"
    Private strTime3 As String = "00:00:00"
    Private strTime4 As String = "00:00:00"
    ''' <summary>
    ''' Busy flag. It is cleared while a message is applied or the view is rebuilt, and DataIn drops
    ''' any message that arrives while it is False.
    ''' </summary>
    Private FlagDo As Boolean = True
    ''' <summary>
    ''' Guards the symbol lists and grid cells shared by the feed, the timer thread and painting.
    ''' </summary>
    Private oDataLock As New Object

    ''' <summary>
    ''' Reads and writes the dictionary held in mdlMain, so every user of that module sees the same
    ''' map. AddDataToGrid looks symbols up in it.
    ''' </summary>
    Public Property SymbolShareType() As Dictionary(Of String, String)
        Get
            Return mdlMain.dictSymbolShareType
        End Get
        Set(ByVal value As Dictionary(Of String, String))
            mdlMain.dictSymbolShareType = value
        End Set
    End Property

    ''' <summary>
    ''' While False, DataIn accepts no messages, and the grids keep whatever they already show.
    ''' </summary>
    Public Property StopAuth() As Boolean
        Get
            Return bStopAuth
        End Get
        Set(ByVal value As Boolean)
            bStopAuth = value
        End Set
    End Property

    Public ReadOnly Property PictureBox() As System.Windows.Forms.PictureBox
        Get
            Return PictureBox1
        End Get
    End Property


    ''' <summary>
    ''' Changes only the column-2 header of grids that currently show the ranking metric. Headers
    ''' that show "Last" keep HeaderBgColor.
    ''' </summary>
    Public Property SortHeaderBgColor() As System.Drawing.Color
        Get
            Return m_SortHeaderBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_SortHeaderBgColor <> value Then
                m_SortHeaderBgColor = value
                If bLoaded = True Then
                    SetSortHeaderBgColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Colour of the metric text in column 2 in Trade and Value modes. After load, SetFontColor
    ''' recolours existing cells in place instead of repainting everything.
    ''' </summary>
    Public Property ValueColor() As System.Drawing.Color
        Get
            Return m_ValueColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_ValueColor <> value Then
                m_ValueColor = value
                If bLoaded = True Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property VolumeColor() As System.Drawing.Color
        Get
            Return m_VolumeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_VolumeColor <> value Then
                m_VolumeColor = value
                If bLoaded = True Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only decides whether the swap header's tooltip text is set and cleared. The hover highlight
    ''' and hand cursor still change while it is False.
    ''' </summary>
    Public Property ToolTip() As Boolean
        Get
            Return m_ToolTip
        End Get
        Set(ByVal value As Boolean)
            m_ToolTip = value
        End Set
    End Property

    ''' <summary>
    ''' After load, SetFontHeaderColor applies this to row 1 of every data grid.
    ''' </summary>
    Public Property FontHeaderColor() As System.Drawing.Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_FontHeaderColor <> value Then
                m_FontHeaderColor = value
                If bLoaded = True Then
                    SetFontHeaderColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' After load, column 2's header cell takes this colour only while it shows "Last"; see
    ''' SetHeaderBgColor.
    ''' </summary>
    Public Property HeaderBgColor() As System.Drawing.Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_HeaderBgColor <> value Then
                m_HeaderBgColor = value
                If bLoaded = True Then
                    SetHeaderBgColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fills the head strips and the period labels. Unlike most colour setters it forces a full
    ''' repaint, because the head cells are not redrawn one by one.
    ''' </summary>
    Public Property SubHeaderBgColor() As System.Drawing.Color
        Get
            Return m_SubHeaderBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_SubHeaderBgColor <> value Then
                m_SubHeaderBgColor = value
                If bLoaded = True Then
                    SetSubHeaderBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decides whether SortData multiplies the feed volume by the board lot (False multiplies).
    ''' Changing it after load empties every list, because totals built under the old setting would
    ''' mix units. The AddDataToGrid pass then runs on the emptied lists.
    ''' </summary>
    Public Property DisplayVolume() As Boolean
        Get
            Return m_DisplayVolume
        End Get
        Set(ByVal value As Boolean)
            If m_DisplayVolume <> value Then
                m_DisplayVolume = value
                If bLoaded = True Then
                    ClearAllData()
                    Dim i As Integer
                    For i = 0 To oListsOfGridList.oGrids.Count - 1
                        ' FlagDo is dropped around each grid rewrite so DataIn discards messages
                        ' while that grid is being written.
                        FlagDo = False
                        AddDataToGrid(i)
                        FlagDo = True
                    Next
                    RefreshPictureBox()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Number of data rows per grid. Only DrawRow during LoadControl and the clearing loops read
    ''' it, so it has to be set before LoadControl. Being a Byte, it allows at most 255 rows.
    ''' </summary>
    Public Property Rows() As Byte
        Get
            Return m_Row
        End Get
        Set(ByVal value As Byte)
            If m_Row <> value Then
                m_Row = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' After load, a new period is reported through ItemChange together with the other three.
    ''' Column 1 is then emptied so its totals restart under the new period, its countdown is
    ''' reloaded and the box repaints. Before load the value is only stored.
    ''' </summary>
    Public Property PeriodValue1() As Double
        Get
            Return m_PeriodValue1
        End Get
        Set(ByVal value As Double)
            If m_PeriodValue1 <> value Then
                m_PeriodValue1 = value
                Dim strItem As String = ""
                If bLoaded = True Then
                    Select Case m_MostActiveType
                        Case MostActType.Trade
                            strItem = "MostActiveTrade"
                        Case MostActType.Value
                            strItem = "MostActiveValue"
                        Case MostActType.Volume
                            strItem = "MostActiveVolume"
                    End Select
                    RaiseEvent ItemChange(strItem, m_PeriodValue1, m_PeriodValue2, m_PeriodValue3, m_PeriodValue4)
                End If
                If bLoaded = True Then
                    ' Index 0 is column 1. ClearDataAtCol empties its rows and list before
                    ' SetTime1 reloads the countdown from the new period.
                    ClearDataAtCol(0)
                    SetTime1()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same sequence as PeriodValue1, for column 2 (grid index 1).
    ''' </summary>
    Public Property PeriodValue2() As Double
        Get
            Return m_PeriodValue2
        End Get
        Set(ByVal value As Double)
            If m_PeriodValue2 <> value Then
                m_PeriodValue2 = value
                Dim strItem As String = ""
                If bLoaded = True Then
                    Select Case m_MostActiveType
                        Case MostActType.Trade
                            strItem = "MostActiveTrade"
                        Case MostActType.Value
                            strItem = "MostActiveValue"
                        Case MostActType.Volume
                            strItem = "MostActiveVolume"
                    End Select
                    RaiseEvent ItemChange(strItem, m_PeriodValue1, m_PeriodValue2, m_PeriodValue3, m_PeriodValue4)
                End If
                If bLoaded = True Then
                    ClearDataAtCol(1)
                    SetTime2()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same sequence as PeriodValue1, for column 3 (grid index 2).
    ''' </summary>
    Public Property PeriodValue3() As Double
        Get
            Return m_PeriodValue3
        End Get
        Set(ByVal value As Double)
            If m_PeriodValue3 <> value Then
                m_PeriodValue3 = value
                Dim strItem As String = ""
                If bLoaded = True Then
                    Select Case m_MostActiveType
                        Case MostActType.Trade
                            strItem = "MostActiveTrade"
                        Case MostActType.Value
                            strItem = "MostActiveValue"
                        Case MostActType.Volume
                            strItem = "MostActiveVolume"
                    End Select
                    RaiseEvent ItemChange(strItem, m_PeriodValue1, m_PeriodValue2, m_PeriodValue3, m_PeriodValue4)
                End If
                If bLoaded = True Then
                    ClearDataAtCol(2)
                    SetTime3()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same sequence as PeriodValue1, for column 4 (grid index 3).
    ''' </summary>
    Public Property PeriodValue4() As Double
        Get
            Return m_PeriodValue4
        End Get
        Set(ByVal value As Double)
            If m_PeriodValue4 <> value Then
                m_PeriodValue4 = value
                Dim strItem As String = ""
                If bLoaded = True Then
                    Select Case m_MostActiveType
                        Case MostActType.Trade
                            strItem = "MostActiveTrade"
                        Case MostActType.Value
                            strItem = "MostActiveValue"
                        Case MostActType.Volume
                            strItem = "MostActiveVolume"
                    End Select
                    RaiseEvent ItemChange(strItem, m_PeriodValue1, m_PeriodValue2, m_PeriodValue3, m_PeriodValue4)
                End If
                If bLoaded = True Then
                    ClearDataAtCol(3)
                    SetTime4()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' After load, a new ranking type is reported through ItemChange and the view is rebuilt with
    ''' FlagDo False, so DataIn drops messages meanwhile. The rebuild sets new sample texts, minimum
    ''' widths and column widths, relabels the headers, and empties the data, because totals of one
    ''' type cannot be re-ranked as another. It then repaints and restarts all four countdowns.
    ''' </summary>
    Public Property MostActiveType() As MostActType
        Get
            Return m_MostActiveType
        End Get
        Set(ByVal value As MostActType)
            If m_MostActiveType <> value Then
                m_MostActiveType = value
                Dim strItem As String = ""
                If bLoaded = True Then
                    Select Case m_MostActiveType
                        Case MostActType.Trade
                            strItem = "MostActiveTrade"
                        Case MostActType.Value
                            strItem = "MostActiveValue"
                        Case MostActType.Volume
                            strItem = "MostActiveVolume"
                    End Select
                    RaiseEvent ItemChange(strItem, Me.PeriodValue1, Me.PeriodValue2, Me.PeriodValue3, Me.PeriodValue4)
                End If
                If bLoaded = True Then

                    FlagDo = False
                    ' Order matters here. SetMinWidthColumn measures the texts SetArrTextColumn
                    ' has just chosen, and ReSizePictureBox clamps column widths to those
                    ' measurements.
                    SetArrTextColumn()
                    SetMinWidthColumn()
                    ReSizePictureBox()
                    SetHeaderNew()
                    ClearAllData()
                    PictureBox1.Refresh()
                    SetTime()
                    FlagDo = True

                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Ceiling and floor colours apply to the symbol and Last cells when Last equals the ceiling or
    ''' floor price. They take precedence over the up or down colour.
    ''' </summary>
    Public Property CeilingColor() As System.Drawing.Color
        Get
            Return m_CeilingColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_CeilingColor <> value Then
                m_CeilingColor = value
                If bLoaded = True Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property FloorColor() As System.Drawing.Color
        Get
            Return m_FloorColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_FloorColor <> value Then
                m_FloorColor = value
                If bLoaded = True Then
                    SetFontColor()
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
            End If
        End Set
    End Property

    Public Property KeyAuth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal value As String)
            If m_KeyAuth <> value Then
                m_KeyAuth = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' After load, a font change resizes the period boxes, reapplies column widths, repositions
    ''' grids and overlaid controls, then repaints. The order matters because SetControlPosition
    ''' reads the box widths from SetSizeControl and the head positions from SetGridPosition.
    ''' </summary>
    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            If m_FontName <> value Then
                m_FontName = value
                If bLoaded = True Then
                    SetFontName()
                    SetSizeControl()
                    ReSizePictureBox()
                    SetGridPosition()
                    SetControlPosition()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same sequence as FontName, started by a size change.
    ''' </summary>
    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            If m_FontSize <> value Then
                m_FontSize = value
                If bLoaded = True Then
                    SetFontSize()
                    SetSizeControl()
                    ReSizePictureBox()
                    SetGridPosition()
                    SetControlPosition()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Turns on the border of every grid and head and draws it in this colour.
    ''' </summary>
    Public Property GridColor() As System.Drawing.Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_GridColor <> value Then
                m_GridColor = value
                If bLoaded = True Then
                    SetGridColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Also recolours the picture box and the control itself, so no area outside the grids keeps
    ''' the old colour.
    ''' </summary>
    Public Property BgColor() As System.Drawing.Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_BgColor <> value Then
                m_BgColor = value
                If bLoaded = True Then
                    SetBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Up, no-change and down colours are chosen by GetCompareColor from the sign of Chg;
    ''' SetFontColor reapplies them to existing cells.
    ''' </summary>
    Public Property UpColor() As System.Drawing.Color
        Get
            Return m_UpColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_UpColor <> value Then
                m_UpColor = value
                If bLoaded = True Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property NoChgColor() As System.Drawing.Color
        Get
            Return m_NoChgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_NoChgColor <> value Then
                m_NoChgColor = value
                If bLoaded = True Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property DownColor() As System.Drawing.Color
        Get
            Return m_DownColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_DownColor <> value Then
                m_DownColor = value
                If bLoaded = True Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

#Region "Send Error Message to Main App."
    ''' <summary>
    ''' Appends the line number from GetErrorLineNumber to the exception message and passes the
    ''' result on through SendErrorMsg.
    ''' </summary>
    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal ex As Exception)
        RaiseEvent SendErrorMsg(strMethodName, ex.Message + ", " + GetErrorLineNumber(ex))
    End Sub
#End Region

#Region "Reset period time to default."
    ''' <summary>
    ''' Restores the default periods of 1 to 4 minutes and, after load, reports them through
    ''' ItemChange. It then puts every grid back to the "Last" view, empties all data and restarts
    ''' the countdowns.
    ''' </summary>
    Public Sub ResetProcess()

        ' The fields are written directly, not through the properties, so no column is cleared one
        ' by one here. When the text boxes below change, TextChanged passes the same values back
        ' through the properties, which see no change and do nothing.
        m_PeriodValue1 = 1
        m_PeriodValue2 = 2
        m_PeriodValue3 = 3
        m_PeriodValue4 = 4
        tbSetTime1.Text = m_PeriodValue1
        tbSetTime2.Text = m_PeriodValue2
        tbSetTime3.Text = m_PeriodValue3
        tbSetTime4.Text = m_PeriodValue4

        Dim strItem As String = ""
        If bLoaded = True Then
            Select Case m_MostActiveType
                Case MostActType.Trade
                    strItem = "MostActiveTrade"
                Case MostActType.Value
                    strItem = "MostActiveValue"
                Case MostActType.Volume
                    strItem = "MostActiveVolume"
            End Select
            RaiseEvent ItemChange(strItem, m_PeriodValue1, m_PeriodValue2, m_PeriodValue3, m_PeriodValue4)
        End If

        ' Resets the view toggle. Column 2's state lives only in its header text, so writing
        ' "Last" switches the grid back to the price view.
        Dim oGL As clsGridList.clsGridList
        For Each oGL In oListsOfGridList.oGrids
            oGL.TextMatrix(1, 2) = "Last"
            oGL.BackColorMatrix(1, 2) = m_HeaderBgColor
        Next

        ClearAllData()
        PictureBox1.Refresh()
        SetTime()
    End Sub

#End Region

#Region "Set font color."
    ''' <summary>
    ''' Recolours the symbol, Last or metric, and change cells of every filled row after a colour
    ''' property changes. Row r of grid j belongs to the symbol at list index r - 2, and rows with
    ''' an empty symbol cell are skipped. Each cell goes through RefreshFontColor, which draws it at
    ''' once only when its colour really changes. FlagDo stays False meanwhile so DataIn does not
    ''' reorder the lists.
    ''' </summary>
    Private Sub SetFontColor()
        Try
            FlagDo = False

            Dim strSymbol As String = ""
            Dim j As Byte
            Dim oGL As clsGridList.clsGridList = Nothing
            Dim oSymbol As clsSymbol = Nothing
            Dim iGridRow As Integer = 0

            Dim curFontColor As System.Drawing.Color
            Dim curChangeColor As System.Drawing.Color
            Dim iSymbol As Integer = 0

            For j = 0 To oListsOfGridList.oGrids.Count - 1
                oGL = oListsOfGridList.oGrids(j)
                iGridRow = 0
                iSymbol = 0

                For Each oSymbol In oListofSymbols(j).Symbols
                    iGridRow = iSymbol + 2
                    strSymbol = oGL.TextMatrix(iGridRow, 1)
                    If strSymbol <> "" Then
                        'Symbol
                        oSymbol = oListofSymbols(j).Symbols(iSymbol)
                        ' Colour rule shared with SetViewStyle and AddDataToGrid. A Last of 0, or
                        ' no previous close and no IPO price, gives the no-change colour;
                        ' otherwise ceiling or floor wins over the sign of Chg. For example, Last
                        ' 10 with Ceiling 10 and Chg +1 shows the ceiling colour, and Last 9.5
                        ' with Chg -0.5 shows the down colour.
                        If oSymbol.Last = 0 OrElse (oSymbol.Prev = 0 AndAlso oSymbol.IPO = 0) Then
                            curFontColor = m_NoChgColor
                        Else
                            If oSymbol.Last = oSymbol.Ceiling Then
                                curFontColor = m_CeilingColor
                            ElseIf oSymbol.Last = oSymbol.Floor Then
                                curFontColor = m_FloorColor
                            Else
                                curFontColor = GetCompareColor(0, oSymbol.Chg)
                            End If
                        End If
                        RefreshFontColor(iGridRow, 1, curFontColor, j)
                        'Change price.
                        curChangeColor = GetCompareColor(0, oSymbol.Chg)
                        RefreshFontColor(iGridRow, 3, curChangeColor, j)
                        'Last 
                        If oGL.TextMatrix(1, 2) <> "Last" Then
                            Select Case m_MostActiveType
                                Case MostActType.Trade
                                    RefreshFontColor(iGridRow, 2, m_ValueColor, j)
                                Case MostActType.Value
                                    RefreshFontColor(iGridRow, 2, m_ValueColor, j)
                                Case MostActType.Volume
                                    RefreshFontColor(iGridRow, 2, m_VolumeColor, j)
                            End Select
                        Else
                            RefreshFontColor(iGridRow, 2, curFontColor, j)
                        End If
                    End If
                    iSymbol = iSymbol + 1

                    ' Stops once the row index reaches the grid's row count, so list entries past
                    ' the last row are not recoloured.
                    If iGridRow >= oGL.Rows Then
                        Exit For
                    End If

                Next
            Next

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            FlagDo = True
        End Try

    End Sub
#End Region

#Region "Set sort header background color."
    ''' <summary>
    ''' The counter i follows oGL1's position in oGrids, because RefreshBgColor addresses grids by
    ''' index.
    ''' </summary>
    Private Sub SetSortHeaderBgColor()
        Try
            Dim i As Integer = 0
            Dim oGL1 As clsGridList.clsGridList
            For Each oGL1 In oListsOfGridList.oGrids
                If oGL1.TextMatrix(1, 2) <> "Last" Then
                    RefreshBgColor(1, 2, m_SortHeaderBgColor, i)
                End If
                i = i + 1
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region "Clear at col"
    ''' <summary>
    ''' Runs on the UI thread through Me.Invoke, which lets ClearDataAtCol be called from the
    ''' countdown timer's thread.
    ''' </summary>
    Delegate Sub ClearAtColHandler()
    Private Sub ClearAtColProcess()
        Try
            PictureBox1.Refresh()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Empties the data rows and the symbol list of column k so that period's totals restart from
    ''' zero. The clearing happens under oDataLock, and the repaint is invoked only after the lock
    ''' is released. The invoked Refresh raises Paint on the UI thread, and Paint takes the same
    ''' lock, so invoking while holding it would leave both threads waiting.
    ''' </summary>
    Private Sub ClearDataAtCol(ByVal k As Byte)
        Try
            Dim oGridList As clsGridList.clsGridList = Nothing
            Dim i As Integer
            oGridList = oListsOfGridList.oGrids(k)
            SyncLock oDataLock
                For i = m_Row + 1 To 2 Step -1
                    oGridList.TextMatrix(i, 1) = ""
                    oGridList.TextMatrix(i, 2) = ""
                    oGridList.TextMatrix(i, 3) = ""
                Next
                oListofSymbols(k).Symbols.Clear()
                oListofSymbols(k).dictSymbols.Clear()
            End SyncLock

            If bLoaded = True Then
                Me.Invoke(New ClearAtColHandler(AddressOf ClearAtColProcess))
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region "Clear all data"
    ''' <summary>
    ''' Empties every grid's data rows and all four symbol lists. Unlike ClearDataAtCol it neither
    ''' locks nor repaints, and each caller repaints afterwards.
    ''' </summary>
    Private Sub ClearAllData()
        Try
            Dim oGridList As clsGridList.clsGridList = Nothing
            Dim i, j As Integer
            For j = 0 To oListsOfGridList.oGrids.Count - 1
                oGridList = oListsOfGridList.oGrids(j)
                For i = m_Row + 1 To 2 Step -1
                    oGridList.TextMatrix(i, 1) = ""
                    oGridList.TextMatrix(i, 2) = ""
                    oGridList.TextMatrix(i, 3) = ""
                Next
            Next
            Dim k As Byte
            ' The fixed bounds 0 to 3 match the four lists allocated in New.
            For k = 0 To 3
                oListofSymbols(k).Symbols.Clear()
                oListofSymbols(k).dictSymbols.Clear()
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region "Set grid color."
    Private Sub SetGridColor()
        Dim oGL As clsGridList.clsGridList = Nothing
        Dim oHead As clsGridList.clsGridList = Nothing
        Dim i As Byte
        Try
            For i = 0 To oListsOfGridList.oGrids.Count - 1
                oGL = oListsOfGridList.oGrids(i)
                oHead = oListsOfGridList.oHeads(i)

                oGL.Border = True
                oGL.BorderColor = m_GridColor

                oHead.Border = True
                oHead.BorderColor = m_GridColor
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            oGL = Nothing
            oHead = Nothing
        End Try
    End Sub
#End Region

#Region "Set bg color."
    Private Sub SetBgColor()
        Dim oGL As clsGridList.clsGridList = Nothing
        Dim oHead As clsGridList.clsGridList = Nothing
        Dim i As Byte
        Try
            For i = 0 To oListsOfGridList.oGrids.Count - 1
                oGL = oListsOfGridList.oGrids(i)
                oHead = oListsOfGridList.oHeads(i)
                oGL.BackColor = m_BgColor
                oHead.BackColor = m_BgColor
            Next
            PictureBox1.BackColor = m_BgColor
            Me.BackColor = m_BgColor
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            oGL = Nothing
            oHead = Nothing
        End Try
    End Sub
#End Region

#Region "Set font name."
    ''' <summary>
    ''' Grids and heads take the chosen face. The period boxes and labels also take it, always at 8
    ''' points bold whatever FontSize is.
    ''' </summary>
    Private Sub SetFontName()
        Dim oGL As clsGridList.clsGridList = Nothing
        Dim oHead As clsGridList.clsGridList = Nothing
        Dim i As Byte
        Try
            For i = 0 To oListsOfGridList.oGrids.Count - 1
                oGL = oListsOfGridList.oGrids(i)
                oHead = oListsOfGridList.oHeads(i)
                oGL.FontName = m_FontName
                oHead.FontName = m_FontName
            Next
            Dim ofont
            ofont = New System.Drawing.Font(m_FontName, 8, FontStyle.Bold)
            tbSetTime1.Font = ofont
            tbSetTime2.Font = ofont
            tbSetTime3.Font = ofont
            tbSetTime4.Font = ofont

            lbMin1.Font = ofont
            lbMin2.Font = ofont
            lbMin3.Font = ofont
            lbMin4.Font = ofont
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            oGL = Nothing
            oHead = Nothing
        End Try
    End Sub
#End Region

#Region "Set font size."
    Private Sub SetFontSize()
        Dim oGL As clsGridList.clsGridList = Nothing
        Dim oHead As clsGridList.clsGridList = Nothing
        Dim i As Byte

        Try
            For i = 0 To oListsOfGridList.oGrids.Count - 1
                oGL = oListsOfGridList.oGrids(i)
                oHead = oListsOfGridList.oHeads(i)
                oGL.FontSize = m_FontSize
                ' Only the data grids follow FontSize; the heads are fixed at 10 points.
                oHead.FontSize = 10
            Next
            Dim ofont
            ofont = New System.Drawing.Font(m_FontName, 8, FontStyle.Bold)
            tbSetTime1.Font = ofont
            tbSetTime2.Font = ofont
            tbSetTime3.Font = ofont
            tbSetTime4.Font = ofont

            lbMin1.Font = ofont
            lbMin2.Font = ofont
            lbMin3.Font = ofont
            lbMin4.Font = ofont
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            oGL = Nothing
            oHead = Nothing
        End Try
    End Sub
#End Region

#Region "Set view style."
    ''' <summary>
    ''' Swaps column 2 of grid k between the Last price and the ranking metric, then rewrites that
    ''' column for every listed symbol. The header text itself is toggled, and all other code reads
    ''' it to know the current view. FlagDo is False and the lock is held so a feed update cannot
    ''' rewrite rows mid-swap. An index past the grid count returns without changing anything.
    ''' </summary>
    Private Sub SetViewStyle(ByVal k As Integer)
        Try
            FlagDo = False

            Dim iGridRow As Integer = 2
            Dim strSymbol As String = ""
            Dim curFontColor As System.Drawing.Color
            Dim curChangeColor As System.Drawing.Color
            Dim oGL As clsGridList.clsGridList = Nothing

            If k >= oListsOfGridList.oGrids.Count Then
                Exit Sub
            Else
                oGL = oListsOfGridList.oGrids(k)
            End If

            SyncLock oDataLock
            ' In Value mode, the header "Last" becomes "Value(K฿)" with the sort header colour; a
            ' second click writes "Last" back with the normal header colour.
            If oGL.TextMatrix(1, 2) = "Last" Then
                Select Case m_MostActiveType
                    Case MostActType.Trade
                        oGL.TextMatrix(1, 2) = arrColNameTrade(4)
                    Case MostActType.Value
                        oGL.TextMatrix(1, 2) = arrColNameValue(4)
                    Case MostActType.Volume
                        oGL.TextMatrix(1, 2) = arrColNameVolume(4)
                End Select
                oGL.BackColorMatrix(1, 2) = m_SortHeaderBgColor
            Else
                oGL.BackColorMatrix(1, 2) = m_HeaderBgColor
                oGL.TextMatrix(1, 2) = "Last"
            End If

            ' Rows follow list order from row 2, so the cell changed is the one AddDataToGrid last
            ' wrote for the same symbol.
            For Each oSymbol As clsSymbol In oListofSymbols(k).Symbols
                strSymbol = oSymbol.Symbol

                If strSymbol <> "" Then
                    'symbol
                    With oSymbol
                        If .Last = 0 OrElse (.Prev = 0 AndAlso .IPO = 0) Then
                            curFontColor = m_NoChgColor
                        Else
                            If .Last = .Ceiling Then
                                curFontColor = m_CeilingColor
                            ElseIf .Last = .Floor Then
                                curFontColor = m_FloorColor
                            Else
                                curFontColor = GetCompareColor(0, .Chg)
                            End If
                        End If
                        oGL.ForeColorMatrix(iGridRow, 1) = curFontColor
                        'Change
                        curChangeColor = GetCompareColor(0, .Chg)
                        oGL.ForeColorMatrix(iGridRow, 3) = curChangeColor
                        'Last 
                        If oGL.TextMatrix(1, 2) <> "Last" Then
                            Dim dbl As Double
                            Dim lLong As Long

                            Select Case m_MostActiveType
                                Case MostActType.Trade
                                    oGL.ForeColorMatrix(iGridRow, 2) = m_ValueColor
                                    oGL.TextMatrix(iGridRow, 2) = Format(.Trade, "#,##0")
                                Case MostActType.Value
                                    oGL.ForeColorMatrix(iGridRow, 2) = m_ValueColor
                                    ' Value is shown in thousands with two decimals, matching the
                                    ' K in the header: 1,234,567 becomes 1,234.57.
                                    dbl = Convert.ToDouble(.Value / 1000)
                                    oGL.TextMatrix(iGridRow, 2) = Format(dbl, "#,##0.00")
                                Case MostActType.Volume
                                    oGL.ForeColorMatrix(iGridRow, 2) = m_VolumeColor
                                    ' When volume is multiplied by the board lot, it is converted
                                    ' to a whole Int64 before formatting.
                                    If Me.m_DisplayVolume = False Then
                                        lLong = Convert.ToInt64(.Volume)
                                        oGL.TextMatrix(iGridRow, 2) = Format(lLong, "#,##0")
                                    Else
                                        oGL.TextMatrix(iGridRow, 2) = Format(.Volume, "#,##0")
                                    End If
                            End Select
                            oGL.TextUnderlineMatrix(iGridRow, 2) = False

                        Else
                            ' In the price view the Last cell is underlined, as the change cells
                            ' are, marking the cells whose double-click is reported.
                            oGL.TextUnderlineMatrix(iGridRow, 2) = True
                            oGL.ForeColorMatrix(iGridRow, 2) = curFontColor
                            oGL.TextMatrix(iGridRow, 2) = Format(.Last, "#,##0.00")
                        End If
                    End With
                End If

                iGridRow = iGridRow + 1
                If iGridRow > oGL.Rows Then
                    Exit For
                End If
            Next
            End SyncLock

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            FlagDo = True
        End Try

    End Sub
#End Region

#Region "PictureBox1"

#Region "MouseClick"
    ''' <summary>
    ''' Any click on the tables tells listeners that this control became active.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseClick
        RaiseEvent Actived()
    End Sub
#End Region

#Region "MouseDoubleClick"
    ''' <summary>
    ''' Reports a double-click on a data cell of the change column, or of column 2 while it shows
    ''' Last. It uses each grid's RowSel and ColSel as set by the preceding MouseDown. Every grid is
    ''' checked, so one double-click can raise the event once for each grid whose selection
    ''' qualifies. Row and Col are narrowed to Byte for the event.
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Try
            Dim i As Integer
            Dim Row As Integer = 0
            Dim Col As Integer = 0
            Dim oGL As clsGridList.clsGridList = Nothing
            For Each oGL In oListsOfGridList.oGrids
                Row = oGL.RowSel
                Col = oGL.ColSel
                ' Column 3 qualifies whenever the cell has text. Column 2 qualifies only while its
                ' header reads Last, since metric cells are not underlined as links.
                If Row > 1 AndAlso Col = 3 AndAlso oGL.TextMatrix(Row, Col) <> "" Then
                    RaiseEvent DoubleClickColumn(oGL.TextMatrix(Row, 1), Row, Col)
                ElseIf Row > 1 AndAlso Col = 2 AndAlso oGL.TextMatrix(1, 2) = "Last" AndAlso oGL.TextMatrix(Row, Col) <> "" Then
                    RaiseEvent DoubleClickColumn(oGL.TextMatrix(Row, 1), Row, Col)
                End If
                i = i + 1
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try

    End Sub
#End Region

#Region "MouseDown"
    ''' <summary>
    ''' Works in two passes over the grids. The first toggles the view of any grid whose column-2
    ''' header was hit. The second checks grids 0 to 3 in order, also requiring x to fall inside
    ''' that grid's span. For the first data row hit in column 1, it starts a drag with the trimmed
    ''' symbol and its current text colour, then returns.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Try
            Dim i As Integer
            Dim Row As Integer = 0
            Dim Col As Integer = 0
            Dim oGridList As clsGridList.clsGridList = Nothing
            i = 0
            For Each oGridList In oListsOfGridList.oGrids
                If oGridList IsNot Nothing Then
                    If oGridList.OnMouseDown(e.X, e.Y) = True Then
                        Row = oGridList.RowSel
                        Col = oGridList.ColSel

                        ' Row 1, column 2 is the swap header. SetViewStyle rewrites the column,
                        ' and the full repaint shows it.
                        If Row = 1 AndAlso Col = 2 Then
                            SetViewStyle(i)
                            PictureBox1.Refresh()
                        End If

                    End If
                End If
                i = i + 1
            Next

            Dim oGL As clsGridList.clsGridList
            oGL = oListsOfGridList.oGrids(0)
            If oGL.OnMouseDown(e.X, e.Y) = True AndAlso e.X >= oGL.LeftPos AndAlso e.X <= oGL.LeftPos + oGL.Width Then
                Row = oGL.RowSel
                Col = oGL.ColSel
                ' Only data rows (Row > 1) of the symbol column that hold text start a drag.
                If Row > 1 AndAlso Col = 1 AndAlso oGL.TextMatrix(Row, Col) <> "" Then
                    RaiseEvent Drag(Trim(oGL.TextMatrix(Row, Col)), oGL.ForeColorMatrix(Row, Col))
                    Exit Sub
                End If
            End If

            oGL = oListsOfGridList.oGrids(1)
            If oGL.OnMouseDown(e.X, e.Y) = True AndAlso e.X >= oGL.LeftPos AndAlso e.X <= oGL.LeftPos + oGL.Width Then
                Row = oGL.RowSel
                Col = oGL.ColSel
                If Row > 1 AndAlso Col = 1 AndAlso oGL.TextMatrix(Row, Col) <> "" Then
                    RaiseEvent Drag(Trim(oGL.TextMatrix(Row, Col)), oGL.ForeColorMatrix(Row, Col))
                    Exit Sub
                End If
            End If

            oGL = oListsOfGridList.oGrids(2)
            If oGL.OnMouseDown(e.X, e.Y) = True AndAlso e.X >= oGL.LeftPos AndAlso e.X <= oGL.LeftPos + oGL.Width Then
                Row = oGL.RowSel
                Col = oGL.ColSel
                If Row > 1 AndAlso Col = 1 AndAlso oGL.TextMatrix(Row, Col) <> "" Then
                    RaiseEvent Drag(Trim(oGL.TextMatrix(Row, Col)), oGL.ForeColorMatrix(Row, Col))
                    Exit Sub
                End If
            End If

            oGL = oListsOfGridList.oGrids(3)
            If oGL.OnMouseDown(e.X, e.Y) = True AndAlso e.X >= oGL.LeftPos AndAlso e.X <= oGL.LeftPos + oGL.Width Then
                Row = oGL.RowSel
                Col = oGL.ColSel
                If Row > 1 AndAlso Col = 1 AndAlso oGL.TextMatrix(Row, Col) <> "" Then
                    RaiseEvent Drag(Trim(oGL.TextMatrix(Row, Col)), oGL.ForeColorMatrix(Row, Col))
                    Exit Sub
                End If
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region "MouseMove"
    ''' <summary>
    ''' Hit-tests x against each grid's horizontal span in order and forwards the move only to the
    ''' first match. The MouseOver and MouseLeave handlers below respond to that grid's events.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        Try
            If oGridList1 IsNot Nothing AndAlso e.X >= oGridList1.LeftPos AndAlso e.X <= oGridList1.LeftPos + oGridList1.Width Then
                oGridList1.OnMouseOver(e.X, e.Y)
            ElseIf oGridList2 IsNot Nothing AndAlso e.X >= oGridList2.LeftPos AndAlso e.X <= oGridList2.LeftPos + oGridList2.Width Then
                oGridList2.OnMouseOver(e.X, e.Y)
            ElseIf oGridList3 IsNot Nothing AndAlso e.X >= oGridList3.LeftPos AndAlso e.X <= oGridList3.LeftPos + oGridList3.Width Then
                oGridList3.OnMouseOver(e.X, e.Y)
            ElseIf oGridList4 IsNot Nothing AndAlso e.X >= oGridList4.LeftPos AndAlso e.X <= oGridList4.LeftPos + oGridList4.Width Then
                oGridList4.OnMouseOver(e.X, e.Y)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region "Paint"
    ''' <summary>
    ''' Draws the four grids and their heads while holding oDataLock, so a feed update on another
    ''' thread cannot change cell text halfway through a paint. The fixed 0 to 3 loop relies on the
    ''' four grids created in New.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        Dim oGL As clsGridList.clsGridList = Nothing
        Dim oHead As clsGridList.clsGridList = Nothing
        Dim i As Byte
        Try
            SyncLock oDataLock
                For i = 0 To 3
                    oGL = oListsOfGridList.oGrids(i)
                    oHead = oListsOfGridList.oHeads(i)
                    oGL.DrawColumns(e.Graphics)
                    oGL.DrawRows(e.Graphics)

                    oHead.DrawColumns(e.Graphics)
                    oHead.DrawRows(e.Graphics)
                Next
            End SyncLock
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            oHead = Nothing
            oGL = Nothing
        End Try
    End Sub

#End Region

#End Region

#Region "Set grid position."
    ''' <summary>
    ''' Lays the columns out left to right. Head i starts at i * (head width + 2), and its grid sits
    ''' under it at head height + 2. With heads 300 pixels wide, the left edges are 0, 302, 604 and
    ''' 906.
    ''' </summary>
    Private Sub SetGridPosition()
        Dim oGL As clsGridList.clsGridList = Nothing
        Dim oHead As clsGridList.clsGridList = Nothing
        Dim i As Byte
        Try
            For i = 0 To oListsOfGridList.oGrids.Count - 1
                oGL = oListsOfGridList.oGrids(i)
                oHead = oListsOfGridList.oHeads(i)
                ' CalGridPos returns the width plus the gap, and the index multiplies it, so every
                ' column is assumed to share head 0's width.
                oHead.LeftPos = i * CalGridPos(oHead.Width, i)
                oGL.TopPos = oHead.Height + 2
                oGL.LeftPos = oHead.LeftPos
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            oGL = Nothing
            oHead = Nothing
        End Try
    End Sub
#End Region

#Region "Cal grid pos."
    ''' <summary>
    ''' Returns the given width plus a 2 pixel gap. The result does not depend on k, and it is 0
    ''' only when there are no grids.
    ''' </summary>
    Private Function CalGridPos(ByVal GridWidth As Double, ByVal k As Byte) As Double
        Dim dGridWidth As Double = 0
        Dim i As Byte
        Try
            dGridWidth = 0
            For i = 0 To oListsOfGridList.oGrids.Count - 1
                dGridWidth = GridWidth + 2
            Next
            Return dGridWidth
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Fixed culture used when the countdown formats its date and time text, so the output does not
    ''' follow the user's regional settings.
    ''' </summary>
    Private oGolobalCulture As CultureInfo = New CultureInfo("en-GB")

    ''' <summary>
    ''' Creates the four data grids, then a head grid and a symbol list for each of the m_Col
    ''' columns, and registers the data grids in oGrids. Nothing is measured or drawn here; that
    ''' waits for LoadControl, which needs the picture box handle.
    ''' </summary>
    Public Sub New()

        Try
            ' Required for Windows Form Designer support
            InitializeComponent()
            ' Add any initialization after the InitializeComponent() call.
            frmMainAppRef = Me
            oGridList1 = New clsGridList.clsGridList
            oGridList2 = New clsGridList.clsGridList
            oGridList3 = New clsGridList.clsGridList
            oGridList4 = New clsGridList.clsGridList

            Dim i As Byte
            Dim oGL As clsGridList.clsGridList

            ' Heads and lists are counted from 1 here but stored from 0, so list i - 1 lines up
            ' with grid i - 1.
            For i = 1 To m_Col
                oGL = New clsGridList.clsGridList
                oListsOfGridList.oHeads.Add(oGL)
                oListofSymbols(i - 1) = New clsListOfSymbols
            Next

            ' The order added here defines the grid index used by every other method and by the
            ' per-grid mouse handlers.
            oListsOfGridList.oGrids.Add(oGridList1)
            oListsOfGridList.oGrids.Add(oGridList2)
            oListsOfGridList.oGrids.Add(oGridList3)
            oListsOfGridList.oGrids.Add(oGridList4)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

#Region "Get dc"
    ''' <summary>
    ''' Disposes the previous Graphics, creates a new one from the picture box handle and gives it
    ''' to every head and grid. The cell redraws in this class call this first, so they draw with a
    ''' Graphics made for the current handle, for instance after a resize.
    ''' </summary>
    Private Sub GetDC()
        Dim i As Integer
        Try
            If gDC IsNot Nothing Then
                gDC.Dispose()
            End If
            gDC = System.Drawing.Graphics.FromHwnd(PictureBox1.Handle)
            For i = 0 To oListsOfGridList.oGrids.Count - 1
                oListsOfGridList.oHeads(i).gDC = gDC
                oListsOfGridList.oGrids(i).gDC = gDC
            Next

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region "Set array text column"
    ''' <summary>
    ''' Chooses one sample text per column for the current ranking type; SetMinWidthColumn measures
    ''' these to set the narrowest width each column may take. Column 2's sample depends on the
    ''' type, so Volume mode gets a longer figure than Trade mode.
    ''' </summary>
    Private Sub SetArrTextColumn()
        Try
            arrTextCol(0) = ""
            arrTextCol(1) = "CHARANXXXXX"

            Select Case m_MostActiveType
                Case MostActType.Trade
                    arrTextCol(2) = "000.00"
                Case MostActType.Value
                    arrTextCol(2) = "000,000.00"
                Case MostActType.Volume
                    arrTextCol(2) = "00,000,000"
            End Select
            arrTextCol(3) = "00.00"
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region "Add Row to Grid 1 to 4"
    ''' <summary>
    ''' Appends Rows empty data rows to every grid, as rows 2 onward after the header row. Alignment
    ''' code 0 goes to the symbol column and 2 to the two numeric columns. It runs once from
    ''' LoadControl, so a later Rows change neither adds nor removes grid rows.
    ''' </summary>
    Private Sub DrawRow()
        Dim oGL As clsGridList.clsGridList = Nothing
        Try
            Dim row As Integer
            Dim k As Byte
            Dim l As Byte

            For k = 0 To oListsOfGridList.oGrids.Count - 1
                oGL = oListsOfGridList.oGrids(k)
                row = 2
                For l = 1 To m_Row
                    oGL.AddItem("")
                    oGL.TextAlignMatrix(row, 1) = 0
                    oGL.TextAlignMatrix(row, 2) = 2
                    oGL.TextAlignMatrix(row, 3) = 2
                    row = row + 1
                Next
            Next

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            oGL = Nothing
        End Try
    End Sub
#End Region

#Region "Set font header color."
    ''' <summary>
    ''' The loop bound is oHeads.Count, but RefreshFontColor addresses oGrids, so this recolours row
    ''' 1 of each data grid; both collections hold four entries.
    ''' </summary>
    Private Sub SetFontHeaderColor()
        Try
            Dim i, j As Byte
            For j = 0 To oListsOfGridList.oHeads.Count - 1
                For i = 1 To arrColTrade.Length - 1
                    RefreshFontColor(1, i, m_FontHeaderColor, j)
                Next
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region "Set header bg color."
    ''' <summary>
    ''' Recolours each grid's header row, except that column 2 is left alone while it shows the
    ''' metric, so the sort header colour survives.
    ''' </summary>
    Private Sub SetHeaderBgColor()
        Try
            Dim i, j As Byte
            Dim oGL As clsGridList.clsGridList = Nothing
            For j = 0 To oListsOfGridList.oHeads.Count - 1
                For i = 1 To arrColTrade.Length - 1
                    ' Column 2 takes the header colour only while it reads "Last".
                    If i <> 2 Then
                        RefreshBgColor(1, i, m_HeaderBgColor, j)
                    Else
                        oGL = oListsOfGridList.oGrids(j)
                        If oGL.TextMatrix(1, 2) = "Last" Then
                            RefreshBgColor(1, i, m_HeaderBgColor, j)
                        End If
                        oGL = Nothing
                    End If

                Next
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region "Set sub header bg color."
    ''' <summary>
    ''' Fills the period labels and each head's single row with the sub-header colour. The head
    ''' cells are not redrawn here, so callers repaint.
    ''' </summary>
    Private Sub SetSubHeaderBgColor()
        Try
            lbMin1.BackColor = m_SubHeaderBgColor
            lbMin2.BackColor = m_SubHeaderBgColor
            lbMin3.BackColor = m_SubHeaderBgColor
            lbMin4.BackColor = m_SubHeaderBgColor
            Dim i, j As Byte
            Dim oGL As clsGridList.clsGridList = Nothing
            For j = 0 To oListsOfGridList.oHeads.Count - 1
                oGL = oListsOfGridList.oHeads(j)
                For i = 1 To arrColTrade.Length - 1
                    oGL.BackColorMatrix(1, i) = m_SubHeaderBgColor
                Next
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region "Initial timer"
    ''' <summary>
    ''' Creates the 300 ms repaint timer once and leaves it stopped: Enabled = True followed by Stop
    ''' ends stopped, and RefreshPictureBox starts it when needed.
    ''' </summary>
    Private Sub InitialTimer()
        Try
            If tmRefreshPictureBox Is Nothing Then
                tmRefreshPictureBox = New System.Timers.Timer()
                tmRefreshPictureBox.Interval = 300 '.300 seconds.
            End If
            tmRefreshPictureBox.Enabled = True
            tmRefreshPictureBox.Stop()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region "Called after form has loaded, to load settings stored prior to last exit"
    ''' <summary>
    ''' Builds the control once its properties are set; the steps run in a fixed order. GetDC comes
    ''' first because later steps measure text. DrawHeadTable and DrawRow create columns and rows
    ''' before any colour or width is applied. SetSizeControl and SetGridPosition both precede
    ''' SetControlPosition, and SetArrTextColumn, SetMinWidthColumn and ReSizePictureBox follow in
    ''' that order. A second call, with bLoaded already True, only repeats the Finally steps.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If bLoaded = False Then

                ' GetDC must come first, because SetSizeControl and SetMinWidthColumn measure text
                ' with gDC.
                GetDC()


                DrawHeadTable()
                DrawRow()

                SetTextBoxValue()

                SetFontName()
                SetFontSize()

                SetBgColor()
                SetGridColor()
                SetSizeControl()
                SetGridPosition()
                SetControlPosition()
                SetSubHeaderBgColor()
                SetFontHeaderColor()
                SetArrTextColumn()
                SetMinWidthColumn()
                ReSizePictureBox()

                ' The repaint timer is created stopped. The countdown tick is set to one second
                ' here and started by SetTime in the Finally block.
                InitialTimer()
                tmTimer.Interval = 1000
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            ' The control is marked loaded even if a step above failed, then repainted, and all
            ' four countdowns are loaded and started.
            bLoaded = True
            PictureBox1.Refresh()

            SetTime()
        End Try
    End Sub
#End Region

    Private Sub wcMostActiveByPeriod_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

#Region "Set time"
    ''' <summary>
    ''' Reloads all four countdowns from the periods and shows them, then restarts tmTimer so the
    ''' first decrement comes a full second later. A period of at most 59 minutes is written as
    ''' 00:MM:00 by padding the number's text; longer periods go through CalculateMinute.
    ''' </summary>
    Private Sub SetTime()
        Try
            Dim sTime As String = "00"
            ' A period of 7 has the text "7", padded to "07", which gives 00:07:00. A period of 60
            ' takes the CalculateMinute path and gives 01:00:00.
            If PeriodValue1 > 59 Then
                strTime1 = CalculateMinute(PeriodValue1)
            Else
                sTime = PeriodValue1
                If sTime.Length < 2 Then
                    sTime = "0" & sTime
                End If
                strTime1 = "00:" & sTime & ":00"
            End If

            Dim sTime1 As String = "00"
            If PeriodValue2 > 59 Then
                strTime2 = CalculateMinute(PeriodValue2)
            Else
                sTime1 = PeriodValue2
                If sTime1.Length < 2 Then
                    sTime1 = "0" & sTime1
                End If
                strTime2 = "00:" & sTime1 & ":00"
            End If

            Dim sTime2 As String = "00"
            If PeriodValue3 > 59 Then
                strTime3 = CalculateMinute(PeriodValue3)
            Else
                sTime2 = PeriodValue3
                If sTime2.Length < 2 Then
                    sTime2 = "0" & sTime2
                End If
                strTime3 = "00:" & sTime2 & ":00"
            End If

            Dim sTime3 As String = "00"
            If PeriodValue4 > 59 Then
                strTime4 = CalculateMinute(PeriodValue4)
            Else
                sTime3 = PeriodValue4
                If sTime3.Length < 2 Then
                    sTime3 = "0" & sTime3
                End If
                strTime4 = "00:" & sTime3 & ":00"
            End If

            lbMin1.Text = "Min(s) - " & CheckFormatTime(strTime1) & " Min(s)"
            lbMin2.Text = "Min(s) - " & CheckFormatTime(strTime2) & " Min(s)"
            lbMin3.Text = "Min(s) - " & CheckFormatTime(strTime3) & " Min(s)"
            lbMin4.Text = "Min(s) - " & CheckFormatTime(strTime4) & " Min(s)"

            ' Stop followed by Start restarts the one-second interval from now.
            tmTimer.Stop()
            tmTimer.Start()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region "Check format time"
    ''' <summary>
    ''' Normalises a time text to two-digit HH:MM:SS. An AM or PM marker after the first character
    ''' is removed, then each of the three colon-separated parts is reformatted, so "1:5:0 PM" gives
    ''' "01:05:00". If a step fails, for example with fewer than three parts, the error is logged
    ''' and the text returns with only the marker removed.
    ''' </summary>
    Private Function CheckFormatTime(ByVal txt As String) As String
        Dim strTemp() As String

        Dim StrRet As String = txt
        Try
            Dim sHour As String

            ' InStr > 1 ignores a marker at the very start of the text.
            If InStr(txt, "AM", CompareMethod.Text) > 1 Then
                StrRet = Trim(txt.Replace("AM", ""))
            End If
            If InStr(txt, "PM", CompareMethod.Text) > 1 Then
                StrRet = Trim(txt.Replace("PM", ""))
            End If

            strTemp = Split(StrRet, ":")
            sHour = strTemp(0)

            StrRet = Trim(Format(CDbl(sHour), "00") & ":" & Format(CDbl(strTemp(1)), "00") & ":" & Format(CDbl(strTemp(2)), "00"))

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try

        Return StrRet
    End Function
#End Region

#Region "Draw head table"
    ''' <summary>
    ''' Creates the three columns of each grid and its head, with widths as percentages of the
    ''' picture box width. It then adds row 1: empty bold cells in the head and labelled bold cells
    ''' in the grid. ColumnHeaderVisible is turned off, so row 1 serves as the visible header.
    ''' </summary>
    Private Sub DrawHeadTable()
        Dim oGL As clsGridList.clsGridList = Nothing
        Dim oHead As clsGridList.clsGridList = Nothing
        Try

            Dim i, j, k As Byte
            For k = 0 To oListsOfGridList.oGrids.Count - 1
                oGL = oListsOfGridList.oGrids(k)
                oHead = oListsOfGridList.oHeads(k)
                For i = 1 To arrColTrade.Length - 1
                    Select Case m_MostActiveType
                        Case MostActType.Trade
                            ' Widths are rounded to whole pixels: 11.8% of a 700 pixel box is
                            ' 82.6, which becomes 83.
                            oHead.AddColumn("", System.Math.Round(arrColTrade(i) * PictureBox1.Width / 100))
                            oHead.ColumnHeaderVisible = False
                            oGL.AddColumn("", System.Math.Round(arrColTrade(i) * PictureBox1.Width / 100))
                            oGL.ColumnHeaderVisible = False
                        Case MostActType.Value
                            oHead.AddColumn("", System.Math.Round(arrColValue(i) * PictureBox1.Width / 100))
                            oHead.ColumnHeaderVisible = False
                            oGL.AddColumn("", System.Math.Round(arrColValue(i) * PictureBox1.Width / 100))
                            oGL.ColumnHeaderVisible = False
                        Case MostActType.Volume
                            oHead.AddColumn("", System.Math.Round(arrColVolume(i) * PictureBox1.Width / 100))
                            oHead.ColumnHeaderVisible = False
                            oGL.AddColumn("", System.Math.Round(arrColVolume(i) * PictureBox1.Width / 100))
                            oGL.ColumnHeaderVisible = False
                    End Select
                Next
                ' AddItem creates row 1 in both the head and the grid before any cell of that row
                ' is written.
                oHead.AddItem("")
                oGL.AddItem("")
                For j = 1 To arrColTrade.Length - 1
                    oHead.TextMatrix(1, j) = ""
                    oHead.ForeColorMatrix(1, j) = m_FontHeaderColor
                    oHead.BackColorMatrix(1, j) = m_SubHeaderBgColor
                    oHead.FontBoldMatrix(1, j) = True
                    Select Case m_MostActiveType
                        Case MostActType.Trade
                            oGL.TextMatrix(1, j) = arrColNameTrade(j)
                        Case MostActType.Value
                            oGL.TextMatrix(1, j) = arrColNameValue(j)
                        Case MostActType.Volume
                            oGL.TextMatrix(1, j) = arrColNameVolume(j)
                    End Select
                    oGL.ForeColorMatrix(1, j) = m_FontHeaderColor
                    oGL.BackColorMatrix(1, j) = m_HeaderBgColor
                    oGL.FontBoldMatrix(1, j) = True
                    ' Column 2's label is underlined as the clickable swap header.
                    If j = 2 Then
                        oGL.TextUnderlineMatrix(1, j) = True
                    End If
                Next
                ' The head's first cell is merged across two columns; SetControlPosition places
                ' the period box and label over this strip.
                oHead.MergeColumnMatrix(1, 1) = 2

            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            oGL = Nothing
            oHead = Nothing
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Keeps each grid's current view but relabels it for the new ranking type. A grid showing the
    ''' metric gets the new label, so "Deals" becomes "Volume" when switching from Trade to Volume.
    ''' A grid showing Last keeps Last with the normal header colour.
    ''' </summary>
    Private Sub SetHeaderNew()
        Dim oGL As clsGridList.clsGridList = Nothing
        Try
            For Each oGL In oListsOfGridList.oGrids
                If oGL.TextMatrix(1, 2) <> "Last" Then
                    oGL.BackColorMatrix(1, 2) = m_SortHeaderBgColor
                    Select Case m_MostActiveType
                        Case MostActType.Trade
                            oGL.TextMatrix(1, 2) = arrColNameTrade(4)
                        Case MostActType.Value
                            oGL.TextMatrix(1, 2) = arrColNameValue(4)
                        Case MostActType.Volume
                            oGL.TextMatrix(1, 2) = arrColNameVolume(4)
                    End Select
                Else
                    oGL.BackColorMatrix(1, 2) = m_HeaderBgColor
                    oGL.TextMatrix(1, 2) = "Last"
                End If
            Next

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

#Region "Set text box value to period time"
    ''' <summary>
    ''' Writing these texts raises TextChanged, which passes each value back through its property.
    ''' The value is unchanged, so the setters do nothing.
    ''' </summary>
    Private Sub SetTextBoxValue()
        Try
            tbSetTime1.Text = PeriodValue1
            tbSetTime2.Text = PeriodValue2
            tbSetTime3.Text = PeriodValue3
            tbSetTime4.Text = PeriodValue4
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region "Check parameter before display to grid"
    ''' <summary>
    ''' Returns 0 for empty or non-numeric text and the text itself otherwise, leaving numeric
    ''' conversion to the assignment in the caller. So "" or "abc" gives 0, and "12.5" stays "12.5".
    ''' The return type is Object, since none is declared.
    ''' </summary>
    Private Function ChkVal(ByVal Value As String)
        Try
            If Value = "" OrElse IsNumeric(Value) = False Then
                Value = 0
            Else
                Value = CStr(Value)
            End If
            Return Value
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
            Return False
        End Try
    End Function
#End Region

#Region "Set data in message"
    ''' <summary>
    ''' Entry point for the feed. Empty text, a busy control (FlagDo False) or StopAuth False drops
    ''' the message, and only messages of type "LE" go further. The message is then applied to all
    ''' four symbol lists under oDataLock, with FlagDo False so any call arriving meanwhile is
    ''' dropped. The lists differ only in when their column was last cleared.
    ''' </summary>
    Public Sub DataIn(ByVal Text As String)
        Try
            If Text = "" OrElse FlagDo = False OrElse bStopAuth = False Then
                Exit Sub
            End If
            oMsg = New Message
            oMsg.DataInMsg(Text)
            If oMsg.MsgType <> "LE" Then
                Exit Sub
            End If
            FlagDo = False
            Dim i As Byte
            SyncLock oDataLock
                For i = 0 To oListsOfGridList.oGrids.Count - 1
                    SortData(Text, i)
                Next
            End SyncLock
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            oMsg = Nothing
            FlagDo = True
        End Try
    End Sub
#End Region

#Region "Sort data"
    ''' <summary>
    ''' Applies the current message to list k. An existing symbol is updated in place; a new one is
    ''' appended with its position number and also entered in dictSymbols. Offsets from the end of
    ''' the message give floor (count - 2), ceiling (- 3), board lot (- 5) and IPO price (- 7). A
    ''' missing or non-numeric field becomes 0 through ChkVal.
    ''' </summary>
    Private Sub SortData(ByVal Text As String, ByVal k As Byte)
        Dim lValue As Decimal = 0
        Dim lVolume As Decimal = 0
        Try
            Dim strSymbol As String = ""
            strSymbol = oMsg.GetValue(Message.SET_LE.LE_SYMBOL)

            ' The three branches differ only in how totals build up. In Value mode, Volume takes
            ' this message's volume and Value adds Volume * Last. In Volume mode, Volume adds this
            ' message's volume and Value is this message's amount alone. In Trade mode, Volume and
            ' Value hold only this message's figures, and Trade counts messages.
            Select Case m_MostActiveType
                Case MostActType.Value
                    If oListofSymbols(k).CheckSymbolInList(strSymbol) = True Then
                        Dim oSym As clsSymbol = Nothing
                        Dim iSymIndex As Integer = 0
                        iSymIndex = oListofSymbols(k).FindIndex(strSymbol)

                        oSym = oListofSymbols(k).Symbols(iSymIndex)
                        With oSym
                            .Symbol = strSymbol
                            .Last = ChkVal(oMsg.GetValue(Message.SET_LE.LE_LAST))
                            .Prev = ChkVal(oMsg.GetValue(Message.SET_LE.LE_PREVIOUS_CLOSE))
                            .Chg = ChkVal(oMsg.GetValue(Message.SET_LE.LE_CHANGE))
                            'Ceiling, Floor 
                            .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                            .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                            'Volume 
                            lVolume = ChkVal(oMsg.GetValue(Message.SET_LE.LE_VOLUME))
                            ' With DisplayVolume False the volume is multiplied by the board lot.
                            ' A volume of 10 with a lot of 100 and Last 5.5 sets Volume to 1,000
                            ' and adds 5,500 to Value.
                            .BoardLot = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 5))
                            If Me.DisplayVolume = False Then
                                lVolume = lVolume * .BoardLot
                            End If
                            .Volume = lVolume
                            'Value
                            lValue = .Volume * .Last
                            ' Value accumulates, so in Value mode a symbol ranks by its total
                            ' traded value since the column was last cleared.
                            .Value += lValue
                            'IPO
                            .IPO = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 7))
                            'Change calculate 
                            If .Prev = 0 AndAlso .IPO = 0 Then
                                ' With no previous close, the change from the message is replaced:
                                ' 0 if there is no IPO price either, otherwise Last - IPO. Last
                                ' 6.5 with IPO 5 gives 1.5.
                                .Chg = 0
                            ElseIf .Prev = 0 AndAlso .IPO <> 0 Then
                                .Chg = .Last - .IPO
                            End If
                        End With
                        oListofSymbols(k).Symbols(iSymIndex) = oSym
                    Else
                        Dim oSy As New clsSymbol
                        With oSy
                            .Symbol = strSymbol
                            .Last = ChkVal(oMsg.GetValue(Message.SET_LE.LE_LAST))
                            .Prev = ChkVal(oMsg.GetValue(Message.SET_LE.LE_PREVIOUS_CLOSE))
                            .Chg = ChkVal(oMsg.GetValue(Message.SET_LE.LE_CHANGE))
                            'Ceiling,Floor
                            .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                            .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                            'Volume 
                            lVolume = ChkVal(oMsg.GetValue(Message.SET_LE.LE_VOLUME))
                            .BoardLot = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 5))

                            If Me.DisplayVolume = False Then
                                lVolume = lVolume * .BoardLot
                            End If
                            .Volume = lVolume
                            'Value
                            lValue = .Volume * .Last
                            .Value += lValue
                            'IPO
                            .IPO = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 7))
                            ' No is the 1-based position at insertion time, before any sort.
                            .No = oListofSymbols(k).Symbols.Count + 1
                            'Change calculate 
                            If .Prev = 0 AndAlso .IPO = 0 Then
                                .Chg = 0
                            ElseIf .Prev = 0 AndAlso .IPO <> 0 Then
                                .Chg = .Last - .IPO
                            End If
                        End With
                        oListofSymbols(k).Symbols.Add(oSy)
                        ' ClearDataAtCol and ClearAllData always empty the list and dictSymbols
                        ' together, which keeps the two in step.
                        oListofSymbols(k).dictSymbols.Add(oSy.Symbol, oSy)
                    End If
                Case MostActType.Volume
                    If oListofSymbols(k).CheckSymbolInList(strSymbol) = True Then
                        Dim oSym As clsSymbol = Nothing
                        Dim iSymIndex As Integer = 0
                        iSymIndex = oListofSymbols(k).FindIndex(strSymbol)

                        oSym = oListofSymbols(k).Symbols(iSymIndex)
                        With oSym
                            .Symbol = strSymbol
                            .Last = ChkVal(oMsg.GetValue(Message.SET_LE.LE_LAST))
                            .Prev = ChkVal(oMsg.GetValue(Message.SET_LE.LE_PREVIOUS_CLOSE))
                            .Chg = ChkVal(oMsg.GetValue(Message.SET_LE.LE_CHANGE))
                            'Ceiling, Floor 
                            .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                            .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                            'Volume 
                            lVolume = ChkVal(oMsg.GetValue(Message.SET_LE.LE_VOLUME))
                            .BoardLot = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 5))
                            If Me.DisplayVolume = False Then
                                lVolume = lVolume * .BoardLot
                            End If
                            ' Volume accumulates across messages here, so the ranking follows
                            ' total volume since the last clear: 1,000 followed by 500 gives
                            ' 1,500.
                            .Volume += lVolume
                            .Value = lVolume * .Last
                            'IPO
                            .IPO = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 7))
                            'Change calculate 
                            If .Prev = 0 AndAlso .IPO = 0 Then
                                .Chg = 0
                            ElseIf .Prev = 0 AndAlso .IPO <> 0 Then
                                .Chg = .Last - .IPO
                            End If
                        End With
                        oListofSymbols(k).Symbols(iSymIndex) = oSym
                    Else
                        Dim oSy As New clsSymbol
                        With oSy
                            .Symbol = strSymbol
                            .Last = ChkVal(oMsg.GetValue(Message.SET_LE.LE_LAST))
                            .Prev = ChkVal(oMsg.GetValue(Message.SET_LE.LE_PREVIOUS_CLOSE))
                            .Chg = ChkVal(oMsg.GetValue(Message.SET_LE.LE_CHANGE))
                            'Ceiling, Floor 
                            .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                            .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                            'Volume 
                            lVolume = ChkVal(oMsg.GetValue(Message.SET_LE.LE_VOLUME))
                            .BoardLot = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 5))
                            If Me.DisplayVolume = False Then
                                lVolume = lVolume * .BoardLot
                            End If
                            .Volume += lVolume
                            'Value
                            .Value = lVolume * .Last
                            'IPO
                            .IPO = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 7))
                            .No = oListofSymbols(k).Symbols.Count + 1
                            'Change calculate 
                            If .Prev = 0 AndAlso .IPO = 0 Then
                                .Chg = 0
                            ElseIf .Prev = 0 AndAlso .IPO <> 0 Then
                                .Chg = .Last - .IPO
                            End If
                        End With
                        oListofSymbols(k).Symbols.Add(oSy)
                        oListofSymbols(k).dictSymbols.Add(oSy.Symbol, oSy)
                    End If
                ' Trade mode ranks by message count. Each accepted message for the symbol adds one
                ' to Trade, while Volume and Value keep only the latest message's figures.
                Case MostActType.Trade
                    If oListofSymbols(k).CheckSymbolInList(strSymbol) = True Then
                        Dim oSym As clsSymbol = Nothing
                        Dim iSymIndex As Integer = 0
                        iSymIndex = oListofSymbols(k).FindIndex(strSymbol)

                        oSym = oListofSymbols(k).Symbols(iSymIndex)
                        With oSym
                            .Symbol = strSymbol
                            .Last = ChkVal(oMsg.GetValue(Message.SET_LE.LE_LAST))
                            .Prev = ChkVal(oMsg.GetValue(Message.SET_LE.LE_PREVIOUS_CLOSE))
                            .Chg = ChkVal(oMsg.GetValue(Message.SET_LE.LE_CHANGE))
                            'Ceiling, Floor 
                            .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                            .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                            'Volume 
                            .Volume = ChkVal(oMsg.GetValue(Message.SET_LE.LE_VOLUME))
                            .BoardLot = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 5))
                            'IPO
                            .IPO = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 7))
                            'Value
                            .Value = .Volume * .Last
                            'Trade count
                            .Trade += 1
                            'Change calculate 
                            If .Prev = 0 AndAlso .IPO = 0 Then
                                .Chg = 0
                            ElseIf .Prev = 0 AndAlso .IPO <> 0 Then
                                .Chg = .Last - .IPO
                            End If
                        End With
                        oListofSymbols(k).Symbols(iSymIndex) = oSym
                    Else
                        Dim oSy As New clsSymbol
                        With oSy
                            .Symbol = strSymbol
                            .Last = ChkVal(oMsg.GetValue(Message.SET_LE.LE_LAST))
                            .Prev = ChkVal(oMsg.GetValue(Message.SET_LE.LE_PREVIOUS_CLOSE))
                            .Chg = ChkVal(oMsg.GetValue(Message.SET_LE.LE_CHANGE))
                            'Ceiling, Floor 
                            .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                            .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                            'Volume 
                            .Volume = ChkVal(oMsg.GetValue(Message.SET_LE.LE_VOLUME))
                            .BoardLot = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 5))
                            'IPO
                            .IPO = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 7))
                            'Value
                            .Value = .Volume * .Last
                            'Trade count
                            .Trade += 1
                            .No = oListofSymbols(k).Symbols.Count + 1
                            'Change calculate 
                            If .Prev = 0 AndAlso .IPO = 0 Then
                                .Chg = 0
                            ElseIf .Prev = 0 AndAlso .IPO <> 0 Then
                                .Chg = .Last - .IPO
                            End If
                        End With
                        oListofSymbols(k).Symbols.Add(oSy)
                        oListofSymbols(k).dictSymbols.Add(oSy.Symbol, oSy)
                    End If
            End Select

            ' Runs only after the last list has been updated, so one message costs one sort and
            ' rewrite pass. The repaint timer is started first, but its paint takes oDataLock, so
            ' it cannot draw until DataIn releases the lock after the grid writes below.
            If k = oListsOfGridList.oGrids.Count - 1 Then
                RefreshPictureBox()

                Dim i As Integer
                For i = 0 To oListsOfGridList.oGrids.Count - 1
                    ' Each list is sorted with Sort, highest metric first, before AddDataToGrid
                    ' copies its leading entries into the visible rows.
                    oListofSymbols(i).Symbols.Sort(AddressOf Sort)
                    AddDataToGrid(i)
                Next
            End If


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Comparer for the symbol lists. Nothing sorts last; otherwise the higher Trade, Value or
    ''' Volume comes first, depending on the ranking type. Equal amounts fall back to ascending
    ''' symbol text. Comparing Y with X gives the descending order, so Value 5,000 comes before
    ''' 3,000, and two symbols at 3,000 stay in alphabetical order.
    ''' </summary>
    Private Function Sort(ByVal oSymbolX As clsSymbol, ByVal oSymbolY As clsSymbol) As Integer
        Dim i As Integer
        Try
            If oSymbolX Is Nothing AndAlso oSymbolY Is Nothing Then
                Return 0
            ElseIf oSymbolX Is Nothing Then
                Return 1
            ElseIf oSymbolY Is Nothing Then
                Return -1
            End If

            Dim dMostX As Decimal
            Dim dMostY As Decimal

            Select Case m_MostActiveType
                Case MostActType.Trade
                    dMostX = oSymbolX.Trade
                    dMostY = oSymbolY.Trade
                Case MostActType.Value
                    dMostX = oSymbolX.Value
                    dMostY = oSymbolY.Value
                Case MostActType.Volume
                    dMostX = oSymbolX.Volume
                    dMostY = oSymbolY.Volume

                Case Else
                    Return oSymbolX.Symbol.CompareTo(oSymbolY.Symbol)
            End Select

            i = dMostY.CompareTo(dMostX)
            If i <> 0 Then
                Return i
            End If

            Return oSymbolX.Symbol.CompareTo(oSymbolY.Symbol)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Copies list k into grid k from row 2 down: the symbol, the change, and column 2 as Last or
    ''' the metric according to its header, coloured by the shared colour rule. The change cell
    ''' shows N/A when there is neither a previous close nor an IPO price. Rows below the last
    ''' listed symbol are not touched here; only the clearing methods empty them. It stops once the
    ''' row index passes the grid's row count.
    ''' </summary>
    Private Sub AddDataToGrid(ByVal k As Byte)
        Dim dbl As Double
        Dim lLong As Long
        Try
            If k >= oListsOfGridList.oGrids.Count Then Exit Sub

            Dim iGridRow As Integer
            Dim curChangeColor As System.Drawing.Color
            Dim curFontColor As Color
            Dim oGL = oListsOfGridList.oGrids(k)

            iGridRow = 2

            For Each oSymbol As clsSymbol In oListofSymbols(k).Symbols
                If oSymbol.Symbol <> "" Then
                    'symbol

                    If mdlMain.dictSymbolShareType.ContainsKey(oSymbol.Symbol) Then
                        If mdlMain.dictSymbolShareType(oSymbol.Symbol) = "DR" Then
                            Dim i As Integer = 9
                        End If
                    End If

                    With oSymbol
                        If .Last = 0 OrElse (.Prev = 0 AndAlso .IPO = 0) Then
                            curFontColor = m_NoChgColor
                        Else
                            If .Last = .Ceiling Then
                                curFontColor = m_CeilingColor
                            ElseIf .Last = .Floor Then
                                curFontColor = m_FloorColor
                            Else
                                curFontColor = GetCompareColor(0, .Chg)
                            End If
                        End If

                        oGL.ForeColorMatrix(iGridRow, 1) = curFontColor
                        'Change
                        curChangeColor = GetCompareColor(0, .Chg)
                        oGL.ForeColorMatrix(iGridRow, 3) = curChangeColor
                        ' Change cells are underlined as links; a double-click on one is reported
                        ' through DoubleClickColumn.
                        oGL.TextUnderlineMatrix(iGridRow, 3) = True
                        oGL.TextMatrix(iGridRow, 1) = .Symbol
                        If oSymbol.Prev = 0 AndAlso oSymbol.IPO = 0 Then
                            oGL.TextMatrix(iGridRow, 3) = "N/A"
                        Else
                            oGL.TextMatrix(iGridRow, 3) = Format(.Chg, "#,##0.00")
                        End If
                        'Last 
                        If oGL.TextMatrix(1, 2) <> "Last" Then
                            ' In the metric view the cell is not a link, so the underline set in
                            ' the price view is removed.
                            oGL.TextUnderlineMatrix(iGridRow, 2) = False
                            Select Case m_MostActiveType
                                Case MostActType.Trade
                                    oGL.ForeColorMatrix(iGridRow, 2) = m_ValueColor
                                    oGL.TextMatrix(iGridRow, 2) = Format(.Trade, "#,##0")
                                Case MostActType.Value
                                    oGL.ForeColorMatrix(iGridRow, 2) = m_ValueColor
                                    dbl = Convert.ToDouble(.Value / 1000)
                                    oGL.TextMatrix(iGridRow, 2) = Format(dbl, "#,##0.00")
                                Case MostActType.Volume
                                    oGL.ForeColorMatrix(iGridRow, 2) = m_VolumeColor
                                    ' Same whole-number conversion as in SetViewStyle when volume
                                    ' is multiplied by the board lot.
                                    If Me.m_DisplayVolume = False Then
                                        lLong = Convert.ToInt64(.Volume)
                                        oGL.TextMatrix(iGridRow, 2) = Format(lLong, "#,##0")
                                    Else
                                        oGL.TextMatrix(iGridRow, 2) = Format(.Volume, "#,##0")
                                    End If
                            End Select
                        Else
                            oGL.TextUnderlineMatrix(iGridRow, 2) = True
                            oGL.ForeColorMatrix(iGridRow, 2) = curFontColor
                            oGL.TextMatrix(iGridRow, 2) = Format(.Last, "#,##0.00")
                        End If

                    End With
                End If

                iGridRow = iGridRow + 1
                If iGridRow > oGL.Rows Then
                    Exit For
                End If

            Next

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region "Get compare color"
    ''' <summary>
    ''' Returns the up colour when InputValue is above CompareValue, the down colour when it is
    ''' below, and the no-change colour when they are equal. Callers pass 0 and a change, so +0.25
    ''' gives up and 0 gives no change.
    ''' </summary>
    Private Function GetCompareColor(ByVal CompareValue As Double, ByVal InputValue As Double) As System.Drawing.Color
        Try
            If InputValue > CompareValue Then
                Return m_UpColor
            ElseIf InputValue < CompareValue Then
                Return m_DownColor
            Else
                Return m_NoChgColor
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Function
#End Region

#Region "Refresh font color"
    ''' <summary>
    ''' Sets one cell's text colour in grid k and draws just that cell at once. Both steps are
    ''' skipped when the colour is already set, so recolouring a grid never forces a full repaint.
    ''' </summary>
    Private Sub RefreshFontColor(ByVal Row As Byte, ByVal Col As Byte, ByVal Color As System.Drawing.Color, ByVal k As Byte)
        Dim oGL As clsGridList.clsGridList = Nothing
        Try
            oGL = oListsOfGridList.oGrids(k)
            If oGL.ForeColorMatrix(Row, Col) <> Color Then
                GetDC()
                oGL.ForeColorMatrix(Row, Col) = Color
                oGL.DrawCell(Row, Col, gDC)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            Color = Nothing
        End Try
    End Sub
#End Region

#Region "Refresh bg color"
    ''' <summary>
    ''' Background counterpart of RefreshFontColor, with the same rule of doing nothing when the
    ''' colour is unchanged.
    ''' </summary>
    Private Sub RefreshBgColor(ByVal Row As Byte, ByVal Col As Byte, ByVal Color As System.Drawing.Color, ByVal k As Byte)
        Dim oGL As clsGridList.clsGridList = Nothing
        Try
            oGL = oListsOfGridList.oGrids(k)

            If oGL.BackColorMatrix(Row, Col) <> Color Then
                GetDC()
                oGL.BackColorMatrix(Row, Col) = Color
                oGL.DrawCell(Row, Col, gDC)
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region "Set head format"
    ''' <summary>
    ''' Rewrites row 1 of every grid from the current type's label array, with header colours and
    ''' bold text. Entry 2 of each array is "Last", so this also returns column 2 to the price view.
    ''' </summary>
    Private Sub SetHeadFormat()
        Dim oGL As clsGridList.clsGridList = Nothing
        Try
            Dim i, j As Byte

            For j = 0 To oListsOfGridList.oGrids.Count - 1
                oGL = oListsOfGridList.oGrids(j)
                For i = 1 To arrColNameVolume.Length - 1
                    Select Case m_MostActiveType
                        Case MostActType.Trade
                            oGL.TextMatrix(1, i) = arrColNameTrade(i)
                            oGL.ForeColorMatrix(1, i) = m_FontHeaderColor
                            oGL.BackColorMatrix(1, i) = m_HeaderBgColor
                            oGL.FontBoldMatrix(1, i) = True
                        Case MostActType.Value
                            oGL.TextMatrix(1, i) = arrColNameValue(i)
                            oGL.ForeColorMatrix(1, i) = m_FontHeaderColor
                            oGL.BackColorMatrix(1, i) = m_HeaderBgColor
                            oGL.FontBoldMatrix(1, i) = True
                        Case MostActType.Volume
                            oGL.TextMatrix(1, i) = arrColNameVolume(i)
                            oGL.ForeColorMatrix(1, i) = m_FontHeaderColor
                            oGL.BackColorMatrix(1, i) = m_HeaderBgColor
                            oGL.FontBoldMatrix(1, i) = True
                    End Select

                Next
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            oGL = Nothing
        End Try
    End Sub
#End Region

#Region "Set control position"
    ''' <summary>
    ''' Places each period box 5 pixels inside its head's left edge and the matching label 2 pixels
    ''' to the right of the box. All of them share the first head's top. SetGridPosition and
    ''' SetSizeControl must run before this.
    ''' </summary>
    Private Sub SetControlPosition()
        Try
            tbSetTime1.Left = oListsOfGridList.oHeads(0).LeftPos + 5
            tbSetTime1.Top = oListsOfGridList.oHeads(0).TopPos

            lbMin1.Left = (oListsOfGridList.oHeads(0).LeftPos + 5) + tbSetTime1.Width + 2
            lbMin1.Top = (oListsOfGridList.oHeads(0).TopPos + 2)

            tbSetTime2.Left = oListsOfGridList.oHeads(1).LeftPos + 5
            tbSetTime2.Top = tbSetTime1.Top

            lbMin2.Left = (oListsOfGridList.oHeads(1).LeftPos + 5) + tbSetTime2.Width + 2
            lbMin2.Top = lbMin1.Top

            tbSetTime3.Left = oListsOfGridList.oHeads(2).LeftPos + 5
            tbSetTime3.Top = tbSetTime1.Top

            lbMin3.Left = (oListsOfGridList.oHeads(2).LeftPos + 5) + tbSetTime3.Width + 2
            lbMin3.Top = lbMin1.Top

            tbSetTime4.Left = oListsOfGridList.oHeads(3).LeftPos + 5
            tbSetTime4.Top = tbSetTime1.Top

            lbMin4.Left = (oListsOfGridList.oHeads(3).LeftPos + 5) + tbSetTime4.Width + 2
            lbMin4.Top = lbMin1.Top
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region "Set size control"
    ''' <summary>
    ''' Sizes each period box to fit six digits in the chosen face at 9 points and to the first
    ''' head's row height. Requires gDC from GetDC.
    ''' </summary>
    Private Sub SetSizeControl()
        Dim objFont As System.Drawing.Font
        Try
            objFont = New System.Drawing.Font(m_FontName, 9)

            tbSetTime1.Width = gDC.MeasureString("000000", objFont).Width()
            tbSetTime2.Width = gDC.MeasureString("000000", objFont).Width()
            tbSetTime3.Width = gDC.MeasureString("000000", objFont).Width()
            tbSetTime4.Width = gDC.MeasureString("000000", objFont).Width()

            tbSetTime1.Height = oListsOfGridList.oHeads(0).RowHeight
            tbSetTime2.Height = tbSetTime1.Height
            tbSetTime3.Height = tbSetTime1.Height
            tbSetTime4.Height = tbSetTime1.Height
            objFont.Dispose()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region "Set min width column"
    ''' <summary>
    ''' Measures each column's sample text in the current font and stores the rounded width as that
    ''' column's minimum. Requires gDC and the samples from SetArrTextColumn.
    ''' </summary>
    Private Sub SetMinWidthColumn()
        Dim oFont As System.Drawing.Font = New System.Drawing.Font(m_FontName, m_FontSize)
        Dim szt As System.Drawing.SizeF
        Dim i As Byte
        Try
            For i = 1 To arrColValue.Length - 1
                szt = gDC.MeasureString(arrTextCol(i), oFont)
                arrMinWidthCol(i) = System.Math.Round(szt.Width)
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            oFont.Dispose()
        End Try
    End Sub
#End Region

#Region "Re-size picture box"
    ''' <summary>
    ''' Recomputes every column width from the picture box width and the current type's percentages,
    ''' never below the measured minimum. Each width goes to both head and grid so they stay
    ''' aligned. In Value mode with a 500 pixel box, column 1 gets Round(9.8 * 500 / 100) = 49
    ''' pixels, raised to the minimum if the sample measured wider.
    ''' </summary>
    Private Sub ReSizePictureBox()
        Dim oGL As clsGridList.clsGridList = Nothing
        Dim oHead As clsGridList.clsGridList = Nothing
        Dim i, j As Byte
        Dim dWidth As Double
        Try
            For j = 0 To 3
                oHead = oListsOfGridList.oHeads(j)
                oGL = oListsOfGridList.oGrids(j)
                For i = 1 To arrColValue.Length - 1
                    Select Case m_MostActiveType
                        Case MostActType.Trade
                            dWidth = System.Math.Round(arrColTrade(i) * PictureBox1.Width / 100)
                        Case MostActType.Value
                            dWidth = System.Math.Round(arrColValue(i) * PictureBox1.Width / 100)
                        Case MostActType.Volume
                            dWidth = System.Math.Round(arrColVolume(i) * PictureBox1.Width / 100)
                    End Select

                    If dWidth < arrMinWidthCol(i) Then
                        dWidth = arrMinWidthCol(i)
                    End If
                    oHead.ColumnWidth(i) = System.Math.Round(dWidth)
                    oGL.ColumnWidth(i) = System.Math.Round(dWidth)
                Next
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region


#Region "Picture box resize event."
    ''' <summary>
    ''' After load, a resize reapplies column widths, renews the Graphics used for direct cell
    ''' drawing, moves grids and controls, and repaints.
    ''' </summary>
    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        Try

            If bLoaded = True Then

                ReSizePictureBox()

                GetDC()
                SetGridPosition()
                SetControlPosition()
                PictureBox1.Refresh()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region "Check value"
    ''' <summary>
    ''' Accepts text that is numeric, has no dot and is above 0; the box keeps it and SetValue takes
    ''' it. Otherwise the box is reset to SetValue and refocused, so "0", "" or "abc" puts back the
    ''' previous period. Callers pass a PeriodValue property ByRef. Visual Basic copies the property
    ''' in and writes it back after the call, so an accepted value reaches the setter, which clears
    ''' that column and restarts its countdown.
    ''' </summary>
    Private Sub ChkValueChange(ByVal Text As String, ByRef TextBox As TextBox, ByRef SetValue As String)
        Try
            If IsNumeric(Text) AndAlso CheckDot(Text) = False Then
                If CDbl(Text) > 0 Then
                    TextBox.Text = Text
                    SetValue = Text
                Else
                    TextBox.Text = SetValue
                    TextBox.Focus()
                End If
            Else
                TextBox.Text = SetValue
                TextBox.Focus()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region "Check dot"
    ''' <summary>
    ''' True when the text contains a dot. The InStr position is turned into text and then read as a
    ''' Boolean, so "0" (no dot) gives False and any other position gives True.
    ''' </summary>
    Private Function CheckDot(ByVal Val As String) As Boolean
        Try
            Dim sDot As String = "."
            Dim Pt As String

            Pt = CStr(InStr(Val, sDot, CompareMethod.Binary))
            If Pt Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Function
#End Region

#Region "tbSetTime1"
    Private Sub tbSetTime1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbSetTime1.KeyDown
        Try
            Dim Text As String
            If bLoaded = True Then
                If e.KeyCode = Keys.Enter Then
                    Text = tbSetTime1.Text
                    ' Enter re-checks the box text and, through the ByRef property, applies it as
                    ' period 1.
                    ChkValueChange(Text, tbSetTime1, PeriodValue1)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub tbSetTime2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbSetTime2.KeyDown
        Try
            Dim Text As String
            If bLoaded = True Then
                If e.KeyCode = Keys.Enter Then
                    Text = tbSetTime2.Text
                    ChkValueChange(Text, tbSetTime2, PeriodValue2)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub tbSetTime3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbSetTime3.KeyDown
        Try
            Dim Text As String
            If bLoaded = True Then
                If e.KeyCode = Keys.Enter Then
                    Text = tbSetTime3.Text
                    ChkValueChange(Text, tbSetTime3, PeriodValue3)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub tbSetTime4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbSetTime4.KeyDown
        Try
            Dim Text As String
            If bLoaded = True Then
                If e.KeyCode = Keys.Enter Then
                    Text = tbSetTime4.Text
                    ChkValueChange(Text, tbSetTime4, PeriodValue4)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region "Set time"
    ''' <summary>
    ''' Label update that SetTime1 to SetTime4 marshal to the UI thread, reusing the label format of
    ''' SetTime.
    ''' </summary>
    Delegate Sub SetTimeHandler(ByVal lblLabel As System.Windows.Forms.Label, ByVal strRet As String)
    Private Sub SetTimeProcess(ByVal lblLabel As System.Windows.Forms.Label, ByVal strRet As String)
        Try
            lblLabel.Text = "Min(s) - " & strRet & " Min(s)"
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Turns a minute count into HH:MM:00. The hour is intMinute / 60, since the extra * 60 / 60
    ''' cancels out. If the hour has a fraction, the whole hours are cut from its invariant text and
    ''' the remainder becomes minutes. So 90 gives 1.5, or 01:30:00, and 120 gives 2, or 02:00:00.
    ''' Callers pass a Double period, which is converted to Integer on the call.
    ''' </summary>
    Private Function CalculateMinute(ByVal intMinute As Integer) As String
        Dim strRet As String = "00:00:00"
        Dim dHour As Double = 0
        Dim sHour As String = ""
        Dim sMinute As String = ""

        Try
            dHour = ((intMinute * 60) / 60) / 60
            ' The fraction test looks for a dot in the invariant-culture text, so a comma decimal
            ' separator in the user's culture does not change the result.
            If InStr(dHour.ToString(CultureInfo.InvariantCulture), ".", CompareMethod.Text) > 0 Then
                Dim strHour() As String
                strHour = dHour.ToString(CultureInfo.InvariantCulture).Split(".")
                dHour = CDbl(strHour(0))
                sMinute = CStr(intMinute - (dHour * 60))
                sHour = CStr(dHour)
                If sHour.Length < 2 Then
                    sHour = "0" & sHour
                End If
                If sMinute.Length < 2 Then
                    sMinute = "0" & sMinute
                End If
                strRet = sHour & ":" & sMinute & ":" & "00"
            Else
                sHour = CStr(dHour)
                If sHour.Length < 2 Then
                    sHour = "0" & sHour
                End If
                strRet = sHour & ":" & "00" & ":" & "00"
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try

        Return strRet
    End Function

    ''' <summary>
    ''' Reloads countdown 1 from PeriodValue1 using SetTime's rule. With bAction True and the
    ''' control loaded, the label is also updated through Invoke. The timer passes False because it
    ''' has already written the label for that tick.
    ''' </summary>
    Private Sub SetTime1(Optional ByVal bAction As Boolean = True)
        Try
            Dim sTime As String = "00:00:00"

            sTime = "00"
            If PeriodValue1 > 59 Then
                strTime1 = CalculateMinute(PeriodValue1)
            Else
                sTime = PeriodValue1
                If sTime.Length < 2 Then
                    sTime = "0" & sTime
                End If
                strTime1 = "00:" & sTime & ":00"
            End If

            If bAction = True AndAlso bLoaded = True Then
                Me.Invoke(New SetTimeHandler(AddressOf SetTimeProcess), New Object() {lbMin1, CheckFormatTime(strTime1)})
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same as SetTime1, for countdown 2 and lbMin2.
    ''' </summary>
    Private Sub SetTime2(Optional ByVal bAction As Boolean = True)
        Try
            Dim sTime As String = "00:00:00"
            sTime = "00"
            If PeriodValue2 > 59 Then
                strTime2 = CalculateMinute(PeriodValue2)
            Else
                sTime = PeriodValue2
                If sTime.Length < 2 Then
                    sTime = "0" & sTime
                End If
                strTime2 = "00:" & sTime & ":00"
            End If

            If bAction = True AndAlso bLoaded = True Then
                Me.Invoke(New SetTimeHandler(AddressOf SetTimeProcess), New Object() {lbMin2, CheckFormatTime(strTime2)})
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same as SetTime1, for countdown 3 and lbMin3.
    ''' </summary>
    Private Sub SetTime3(Optional ByVal bAction As Boolean = True)
        Try
            Dim sTime As String = "00:00:00"
            sTime = "00"
            If PeriodValue3 > 59 Then
                strTime3 = CalculateMinute(PeriodValue3)
            Else
                sTime = PeriodValue3
                If sTime.Length < 2 Then
                    sTime = "0" & sTime
                End If
                strTime3 = "00:" & sTime & ":00"
            End If

            If bAction = True AndAlso bLoaded = True Then
                Me.Invoke(New SetTimeHandler(AddressOf SetTimeProcess), New Object() {lbMin3, CheckFormatTime(strTime3)})
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same as SetTime1, for countdown 4 and lbMin4.
    ''' </summary>
    Private Sub SetTime4(Optional ByVal bAction As Boolean = True)
        Try
            Dim sTime As String = "00:00:00"
            sTime = "00"
            If PeriodValue4 > 59 Then
                strTime4 = CalculateMinute(PeriodValue4)
            Else
                sTime = PeriodValue4
                If sTime.Length < 2 Then
                    sTime = "0" & sTime
                End If
                strTime4 = "00:" & sTime & ":00"
            End If

            If bAction = True AndAlso bLoaded = True Then
                Me.Invoke(New SetTimeHandler(AddressOf SetTimeProcess), New Object() {lbMin4, CheckFormatTime(strTime4)})
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

    'Timer
    Private WithEvents tmTimer As New System.Timers.Timer


    ''' <summary>
    ''' Label writer invoked on the UI thread by tmTimer_Elapsed. tmTimer is a System.Timers.Timer
    ''' with no synchronising object, so its Elapsed runs on a pool thread and cannot set labels
    ''' directly.
    ''' </summary>
    Private Sub RefreshTextMinuteProcess(ByVal lblLabel As System.Windows.Forms.Label, ByVal strRet As String)
        Try
            lblLabel.Text = "Min(s) - " & strRet & " Min(s)"
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' One tick of the four countdowns, every 1000 ms. For each column, a remaining time of
    ''' 00:00:00 first empties its data. The label then shows the time read at the start of the
    ''' tick, and the countdown is either reloaded from the period or lowered by one second. Each
    ''' column has its own Try with an empty Catch, so a failure in one column does not stop the
    ''' others.
    ''' </summary>
    Private Sub tmTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmTimer.Elapsed
        Dim strValue As String
        Dim strRet As String
        Try
            Try
                strValue = ""
                strValue = strTime1
                ' With a 1-minute period the text runs 00:01:00, 00:00:59 and so on to 00:00:00.
                ' The tick that sees 00:00:00 clears the column and reloads 00:01:00, so one cycle
                ' lasts 61 ticks.
                If strValue.Trim.ToUpper = "00:00:00" Then
                    ClearDataAtCol(0)
                End If
                Me.Invoke(New RefreshTextMinuteHandler(AddressOf RefreshTextMinuteProcess), New Object() {lbMin1, strValue})

                If strTime1.Trim.ToUpper = "00:00:00" Then
                    SetTime1(False)

                Else
                    ' Lowers the time by joining it to today's date, parsing, and subtracting one
                    ' second. Formatting with HH and the fixed culture keeps 24-hour text, so
                    ' 01:00:00 becomes 00:59:59.
                    strRet = CDate(Now.ToString("yyyy-MM-dd", oGolobalCulture) & " " & strTime1).AddSeconds(-1).ToString("HH:mm:ss", oGolobalCulture)
                    strTime1 = CheckFormatTime(strRet)
                End If

            Catch ex As Exception

            End Try

            ' Column 2, same steps as column 1.
            Try
                strValue = ""
                strValue = strTime2
                If strValue.Trim.ToUpper = "00:00:00" Then
                    ClearDataAtCol(1)
                End If
                Me.Invoke(New RefreshTextMinuteHandler(AddressOf RefreshTextMinuteProcess), New Object() {lbMin2, strValue})

                If strTime2.Trim.ToUpper = "00:00:00" Then
                    SetTime2(False)

                Else
                    strRet = CDate(Now.ToString("yyyy-MM-dd", oGolobalCulture) & " " & strTime2).AddSeconds(-1).ToString("HH:mm:ss", oGolobalCulture)
                    strTime2 = CheckFormatTime(strRet)
                End If

            Catch ex As Exception

            End Try

            ' Column 3, same steps as column 1.
            Try
                strValue = ""
                strValue = strTime3
                If strValue.Trim.ToUpper = "00:00:00" Then
                    ClearDataAtCol(2)
                End If

                Me.Invoke(New RefreshTextMinuteHandler(AddressOf RefreshTextMinuteProcess), New Object() {lbMin3, strValue})
                If strTime3.Trim.ToUpper = "00:00:00" Then
                    SetTime3(False)

                Else
                    strRet = CDate(Now.ToString("yyyy-MM-dd", oGolobalCulture) & " " & strTime3).AddSeconds(-1).ToString("HH:mm:ss", oGolobalCulture)
                    strTime3 = CheckFormatTime(strRet)
                End If
            Catch ex As Exception

            End Try

            ' Column 4, same steps as column 1.
            Try
                strValue = ""
                strValue = strTime4
                If strValue.Trim.ToUpper = "00:00:00" Then
                    ClearDataAtCol(3)
                End If


                Me.Invoke(New RefreshTextMinuteHandler(AddressOf RefreshTextMinuteProcess), New Object() {lbMin4, strValue})
                If strTime4.Trim.ToUpper = "00:00:00" Then
                    SetTime4(False)
                Else
                    strRet = CDate(Now.ToString("yyyy-MM-dd", oGolobalCulture) & " " & strTime4).AddSeconds(-1).ToString("HH:mm:ss", oGolobalCulture)
                    strTime4 = CheckFormatTime(strRet)
                End If

            Catch ex As Exception

            End Try
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub


#Region "grid1"

#Region "MouseLeave"
    ''' <summary>
    ''' Undoes the hover effects of grid 1. Listeners always get MouseLeaveColumn(False). Beyond
    ''' that, the handler returns early unless a tooltip is active or the cell left is the swap
    ''' header. Leaving the swap header clears the tooltip (when ToolTip is True) and redraws that
    ''' cell with the background for the current view. Leaving a link cell resets the cursor and
    ''' switches the tooltip off.
    ''' </summary>
    Private Sub oGridList1_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridList1.MouseLeave
        Dim oGL As clsGridList.clsGridList = Nothing
        Dim bkColor As System.Drawing.Color
        Try
            RaiseEvent MouseLeaveColumn(False)
            If ToolTip1.Active = False AndAlso Not (Row = 1 AndAlso Col = 2) Then
                Exit Sub
            End If
            oGL = oListsOfGridList.oGrids(0)
            ' The restored background depends on the view, so a metric header keeps its sort
            ' colour after the hover.
            If Row = 1 AndAlso Col = 2 Then
                If m_ToolTip = True Then
                    ToolTip1.Active = False
                    ToolTip1.SetToolTip(PictureBox1, "")
                End If
                If oGL.TextMatrix(1, 2) <> "Last" Then
                    bkColor = m_SortHeaderBgColor
                Else
                    bkColor = m_HeaderBgColor
                End If
                PictureBox1.Cursor = Cursors.Default
                GetDC()
                oGL.BackColorMatrix(Row, Col) = bkColor
                oGL.DrawCell(CInt(Row), CInt(Col), gDC)

            ElseIf Row > 1 AndAlso Col = 3 AndAlso oGL.TextMatrix(Row, 3) <> "" Then
                PictureBox1.Cursor = Cursors.Default
                ToolTip1.Active = False
            ElseIf Row > 1 AndAlso Col = 2 AndAlso oGL.TextMatrix(1, 2) = "Last" AndAlso oGL.TextMatrix(Row, 2) <> "" Then
                PictureBox1.Cursor = Cursors.Default
                ToolTip1.Active = False
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region "MouseOver"
    ''' <summary>
    ''' Hover handling for grid 1. Over row 1, listeners get MouseOverColumn with the header text;
    ''' elsewhere they get an empty string. The swap header gets a hand cursor, the link background
    ''' and, if ToolTip is True, a tooltip naming the view a click would switch to. Change cells,
    ''' and Last cells in the price view, get a hand cursor and an active tooltip.
    ''' </summary>
    Private Sub oGridList1_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList1.MouseOver
        Dim oGL As clsGridList.clsGridList = Nothing
        Dim bToolTipActive As Boolean
        Dim strToolTipText As String
        Try
            oGL = oListsOfGridList.oGrids(0)
            If Row <> 0 AndAlso Col <> 0 AndAlso Row = 1 Then
                If oGL.TextMatrix(Row, Col) <> "" Then
                    RaiseEvent MouseOverColumn(oGL.TextMatrix(Row, Col))
                Else
                    RaiseEvent MouseOverColumn("")
                End If
            Else
                RaiseEvent MouseOverColumn("")
            End If

            If Col = 1 Then
                PictureBox.Cursor = System.Windows.Forms.Cursors.Default
            ElseIf Col = 3 AndAlso Row > 1 AndAlso oGL.TextMatrix(Row, 1) <> "" Then
                PictureBox.Cursor = System.Windows.Forms.Cursors.Hand
            End If

            ' While the tooltip is active, later moves return here, so the highlight and tooltip
            ' text are not rebuilt on every move.
            If ToolTip1.Active = True Then
                Exit Sub
            Else

                strToolTipText = ""

                If Row = 1 AndAlso Col = 2 Then
                    If m_ToolTip = True Then
                        bToolTipActive = True
                        ' The tooltip names the other view: over "Last" it offers the current
                        ' type's metric, otherwise it offers Last.
                        If oGL.TextMatrix(Row, Col) = "Last" Then
                            Select Case m_MostActiveType
                                Case MostActType.Trade
                                    strToolTipText = "Swap to view Trade."
                                Case MostActType.Value
                                    strToolTipText = "Swap to view ExcVal."
                                Case MostActType.Volume
                                    strToolTipText = "Swap to view ExcVol."
                            End Select
                        Else
                            strToolTipText = "Swap to view Last."
                        End If
                    End If

                    If bToolTipActive = True Then
                        ToolTip1.SetToolTip(PictureBox1, strToolTipText)
                        ToolTip1.Active = True
                    End If
                    PictureBox1.Cursor = Cursors.Hand
                    GetDC()
                    oGL.BackColorMatrix(Row, Col) = m_BgLinkColor
                    oGL.DrawCell(CInt(Row), CInt(Col), gDC)
                ElseIf Row > 1 AndAlso Col = 3 AndAlso oGL.TextMatrix(Row, 3) <> "" Then
                    PictureBox1.Cursor = Cursors.Hand
                    ToolTip1.Active = True
                ElseIf Row > 1 AndAlso Col = 2 AndAlso oGL.TextMatrix(1, 2) = "Last" AndAlso oGL.TextMatrix(Row, 2) <> "" Then
                    PictureBox1.Cursor = Cursors.Hand
                    ToolTip1.Active = True
                Else
                    PictureBox1.Cursor = Cursors.Default
                End If

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#End Region

#Region "grid2"

#Region "MouseLeave"
    ''' <summary>
    ''' Same as grid 1's MouseLeave handler, applied to oGrids(1).
    ''' </summary>
    Private Sub oGridList2_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridList2.MouseLeave
        Dim oGL As clsGridList.clsGridList = Nothing
        Dim bkColor As System.Drawing.Color
        Try
            RaiseEvent MouseLeaveColumn(False)
            If ToolTip1.Active = False AndAlso Not (Row = 1 AndAlso Col = 2) Then
                Exit Sub
            End If

            oGL = oListsOfGridList.oGrids(1)
            If Row = 1 AndAlso Col = 2 Then
                If m_ToolTip = True Then
                    ToolTip1.Active = False
                    ToolTip1.SetToolTip(PictureBox1, "")
                End If
                If oGL.TextMatrix(1, 2) <> "Last" Then
                    bkColor = m_SortHeaderBgColor
                Else
                    bkColor = m_HeaderBgColor
                End If
                PictureBox1.Cursor = Cursors.Default
                GetDC()
                oGL.BackColorMatrix(Row, Col) = bkColor
                oGL.DrawCell(CInt(Row), CInt(Col), gDC)
            ElseIf Row > 1 AndAlso Col = 3 AndAlso oGL.TextMatrix(Row, 3) <> "" Then
                PictureBox1.Cursor = Cursors.Default
                ToolTip1.Active = False
            ElseIf Row > 1 AndAlso Col = 2 AndAlso oGL.TextMatrix(1, 2) = "Last" AndAlso oGL.TextMatrix(Row, 2) <> "" Then
                PictureBox1.Cursor = Cursors.Default
                ToolTip1.Active = False
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region "MouseOver"
    ''' <summary>
    ''' Same as grid 1's MouseOver handler, applied to oGrids(1).
    ''' </summary>
    Private Sub oGridList2_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList2.MouseOver
        Dim oGL As clsGridList.clsGridList = Nothing
        Dim bToolTipActive As Boolean
        Dim strToolTipText As String
        Try
            oGL = oListsOfGridList.oGrids(1)
            If Row <> 0 AndAlso Col <> 0 AndAlso Row = 1 Then
                If oGL.TextMatrix(Row, Col) <> "" Then
                    RaiseEvent MouseOverColumn(oGL.TextMatrix(Row, Col))
                Else
                    RaiseEvent MouseOverColumn("")
                End If
            Else
                RaiseEvent MouseOverColumn("")
            End If

            If Col = 1 Then
                PictureBox.Cursor = System.Windows.Forms.Cursors.Default
            ElseIf Col = 3 AndAlso Row > 1 AndAlso oGL.TextMatrix(Row, 1) <> "" Then
                PictureBox.Cursor = System.Windows.Forms.Cursors.Hand
            End If

            If ToolTip1.Active = True Then
                Exit Sub
            Else

                strToolTipText = ""

                If Row = 1 AndAlso Col = 2 Then
                    If m_ToolTip = True Then
                        bToolTipActive = True
                        If oGL.TextMatrix(Row, Col) = "Last" Then
                            Select Case m_MostActiveType
                                Case MostActType.Trade
                                    strToolTipText = "Swap to view Trade."
                                Case MostActType.Value
                                    strToolTipText = "Swap to view ExcVal."
                                Case MostActType.Volume
                                    strToolTipText = "Swap to view ExcVol."
                            End Select
                        Else
                            strToolTipText = "Swap to view Last."
                        End If
                    End If

                    If bToolTipActive = True Then
                        ToolTip1.SetToolTip(PictureBox1, strToolTipText)
                        ToolTip1.Active = True
                    End If
                    PictureBox1.Cursor = Cursors.Hand
                    GetDC()
                    oGL.BackColorMatrix(Row, Col) = m_BgLinkColor
                    oGL.DrawCell(CInt(Row), CInt(Col), gDC)
                ElseIf Row > 1 AndAlso Col = 3 AndAlso oGL.TextMatrix(Row, 3) <> "" Then
                    PictureBox1.Cursor = Cursors.Hand
                    ToolTip1.Active = True
                ElseIf Row > 1 AndAlso Col = 2 AndAlso oGL.TextMatrix(1, 2) = "Last" AndAlso oGL.TextMatrix(Row, 2) <> "" Then
                    PictureBox1.Cursor = Cursors.Hand
                    ToolTip1.Active = True
                Else
                    PictureBox1.Cursor = Cursors.Default
                End If

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#End Region

#Region "grid3"

#Region "MouseLeave"
    ''' <summary>
    ''' Same as grid 1's MouseLeave handler, applied to oGrids(2).
    ''' </summary>
    Private Sub oGridList3_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridList3.MouseLeave
        Dim oGL As clsGridList.clsGridList = Nothing
        Dim bkColor As System.Drawing.Color
        Try
            RaiseEvent MouseLeaveColumn(False)
            If ToolTip1.Active = False AndAlso Not (Row = 1 AndAlso Col = 2) Then
                Exit Sub
            End If

            oGL = oListsOfGridList.oGrids(2)
            If Row = 1 AndAlso Col = 2 Then
                If m_ToolTip = True Then
                    ToolTip1.Active = False
                    ToolTip1.SetToolTip(PictureBox1, "")
                End If
                If oGL.TextMatrix(1, 2) <> "Last" Then
                    bkColor = m_SortHeaderBgColor
                Else
                    bkColor = m_HeaderBgColor
                End If
                PictureBox1.Cursor = Cursors.Default
                GetDC()
                oGL.BackColorMatrix(Row, Col) = bkColor
                oGL.DrawCell(CInt(Row), CInt(Col), gDC)
            ElseIf Row > 1 AndAlso Col = 3 AndAlso oGL.TextMatrix(Row, 3) <> "" Then
                PictureBox1.Cursor = Cursors.Default
                ToolTip1.Active = False
            ElseIf Row > 1 AndAlso Col = 2 AndAlso oGL.TextMatrix(1, 2) = "Last" AndAlso oGL.TextMatrix(Row, 2) <> "" Then
                PictureBox1.Cursor = Cursors.Default
                ToolTip1.Active = False
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region "MouseOver"
    ''' <summary>
    ''' Same as grid 1's MouseOver handler, applied to oGrids(2).
    ''' </summary>
    Private Sub oGridList3_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList3.MouseOver
        Dim oGL As clsGridList.clsGridList = Nothing
        Dim bToolTipActive As Boolean
        Dim strToolTipText As String
        Try
            oGL = oListsOfGridList.oGrids(2)
            If Row <> 0 AndAlso Col <> 0 AndAlso Row = 1 Then
                If oGL.TextMatrix(Row, Col) <> "" Then
                    RaiseEvent MouseOverColumn(oGL.TextMatrix(Row, Col))
                Else
                    RaiseEvent MouseOverColumn("")
                End If
            Else
                RaiseEvent MouseOverColumn("")
            End If

            If Col = 1 Then
                PictureBox.Cursor = System.Windows.Forms.Cursors.Default
            ElseIf Col = 3 AndAlso Row > 1 AndAlso oGL.TextMatrix(Row, 1) <> "" Then
                PictureBox.Cursor = System.Windows.Forms.Cursors.Hand
            End If

            If ToolTip1.Active = True Then
                Exit Sub
            Else

                strToolTipText = ""

                If Row = 1 AndAlso Col = 2 Then
                    If m_ToolTip = True Then
                        bToolTipActive = True
                        If oGL.TextMatrix(Row, Col) = "Last" Then
                            Select Case m_MostActiveType
                                Case MostActType.Trade
                                    strToolTipText = "Swap to view Trade."
                                Case MostActType.Value
                                    strToolTipText = "Swap to view ExcVal."
                                Case MostActType.Volume
                                    strToolTipText = "Swap to view ExcVol."
                            End Select
                        Else
                            strToolTipText = "Swap to view Last."
                        End If
                    End If

                    If bToolTipActive = True Then
                        ToolTip1.SetToolTip(PictureBox1, strToolTipText)
                        ToolTip1.Active = True
                    End If
                    PictureBox1.Cursor = Cursors.Hand
                    GetDC()
                    oGL.BackColorMatrix(Row, Col) = m_BgLinkColor
                    oGL.DrawCell(CInt(Row), CInt(Col), gDC)
                ElseIf Row > 1 AndAlso Col = 3 AndAlso oGL.TextMatrix(Row, 3) <> "" Then
                    PictureBox1.Cursor = Cursors.Hand
                    ToolTip1.Active = True
                ElseIf Row > 1 AndAlso Col = 2 AndAlso oGL.TextMatrix(1, 2) = "Last" AndAlso oGL.TextMatrix(Row, 2) <> "" Then
                    PictureBox1.Cursor = Cursors.Hand
                    ToolTip1.Active = True
                Else
                    PictureBox1.Cursor = Cursors.Default
                End If

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#End Region

#Region "grid4"

#Region "MouseLeave"
    ''' <summary>
    ''' Same as grid 1's MouseLeave handler, applied to oGrids(3).
    ''' </summary>
    Private Sub oGridList4_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridList4.MouseLeave
        Dim oGL As clsGridList.clsGridList = Nothing
        Dim bkColor As System.Drawing.Color
        Try
            RaiseEvent MouseLeaveColumn(False)
            If ToolTip1.Active = False AndAlso Not (Row = 1 AndAlso Col = 2) Then
                Exit Sub
            End If

            oGL = oListsOfGridList.oGrids(3)
            If Row = 1 AndAlso Col = 2 Then
                If m_ToolTip = True Then
                    ToolTip1.Active = False
                    ToolTip1.SetToolTip(PictureBox1, "")
                End If
                If oGL.TextMatrix(1, 2) <> "Last" Then
                    bkColor = m_SortHeaderBgColor
                Else
                    bkColor = m_HeaderBgColor
                End If
                PictureBox1.Cursor = Cursors.Default
                GetDC()
                oGL.BackColorMatrix(Row, Col) = bkColor
                oGL.DrawCell(CInt(Row), CInt(Col), gDC)
            ElseIf Row > 1 AndAlso Col = 3 AndAlso oGL.TextMatrix(Row, 3) <> "" Then
                PictureBox1.Cursor = Cursors.Default
                ToolTip1.Active = False
            ElseIf Row > 1 AndAlso Col = 2 AndAlso oGL.TextMatrix(1, 2) = "Last" AndAlso oGL.TextMatrix(Row, 2) <> "" Then
                PictureBox1.Cursor = Cursors.Default
                ToolTip1.Active = False
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region "MouseOver"
    ''' <summary>
    ''' Same as grid 1's MouseOver handler, applied to oGrids(3).
    ''' </summary>
    Private Sub oGridList4_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList4.MouseOver
        Dim oGL As clsGridList.clsGridList = Nothing
        Dim bToolTipActive As Boolean
        Dim strToolTipText As String
        Try
            oGL = oListsOfGridList.oGrids(3)
            If Row <> 0 AndAlso Col <> 0 AndAlso Row = 1 Then
                If oGL.TextMatrix(Row, Col) <> "" Then
                    RaiseEvent MouseOverColumn(oGL.TextMatrix(Row, Col))
                Else
                    RaiseEvent MouseOverColumn("")
                End If
            Else
                RaiseEvent MouseOverColumn("")
            End If

            If Col = 1 Then
                PictureBox.Cursor = System.Windows.Forms.Cursors.Default
            ElseIf Col = 3 AndAlso Row > 1 AndAlso oGL.TextMatrix(Row, 1) <> "" Then
                PictureBox.Cursor = System.Windows.Forms.Cursors.Hand
            End If

            If ToolTip1.Active = True Then
                Exit Sub
            Else

                strToolTipText = ""

                If Row = 1 AndAlso Col = 2 Then
                    If m_ToolTip = True Then
                        bToolTipActive = True
                        If oGL.TextMatrix(Row, Col) = "Last" Then
                            Select Case m_MostActiveType
                                Case MostActType.Trade
                                    strToolTipText = "Swap to view Trade."
                                Case MostActType.Value
                                    strToolTipText = "Swap to view ExcVal."
                                Case MostActType.Volume
                                    strToolTipText = "Swap to view ExcVol."
                            End Select
                        Else
                            strToolTipText = "Swap to view Last."
                        End If
                    End If

                    If bToolTipActive = True Then
                        ToolTip1.SetToolTip(PictureBox1, strToolTipText)
                        ToolTip1.Active = True
                    End If
                    PictureBox1.Cursor = Cursors.Hand
                    GetDC()
                    oGL.BackColorMatrix(Row, Col) = m_BgLinkColor
                    oGL.DrawCell(CInt(Row), CInt(Col), gDC)
                ElseIf Row > 1 AndAlso Col = 3 AndAlso oGL.TextMatrix(Row, 3) <> "" Then
                    PictureBox1.Cursor = Cursors.Hand
                    ToolTip1.Active = True
                ElseIf Row > 1 AndAlso Col = 2 AndAlso oGL.TextMatrix(1, 2) = "Last" AndAlso oGL.TextMatrix(Row, 2) <> "" Then
                    PictureBox1.Cursor = Cursors.Hand
                    ToolTip1.Active = True
                Else
                    PictureBox1.Cursor = Cursors.Default
                End If

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Shared by the four period boxes. Only digits, Backspace (8) and Enter (13) pass; every other
    ''' key, the dot included, is swallowed. This keeps periods as whole positive numbers, which
    ''' ChkValueChange expects.
    ''' </summary>
    Private Sub tbSetTime1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbSetTime1.KeyPress, tbSetTime2.KeyPress, tbSetTime3.KeyPress, tbSetTime4.KeyPress
        Dim Chars() As Char
        Try
            Chars = New Char() {"0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, Convert.ToChar(8), Convert.ToChar(13)}
            If Array.IndexOf(Chars, e.KeyChar) <> -1 Then
                If CStr(e.KeyChar) = "." Then
                    If InStr(CType(sender, TextBox).Text, ".", CompareMethod.Binary) > 0 Then
                        e.Handled = True
                    End If
                End If
            Else
                e.Handled = True
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clicks on the period boxes and labels, and MouseDown on the first box, report the control as
    ''' active, just as a click on the tables does.
    ''' </summary>
    Private Sub tbSetTime1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tbSetTime1.MouseDown, tbSetTime2.MouseClick, tbSetTime3.MouseClick, tbSetTime4.MouseClick, lbMin1.MouseClick, lbMin2.MouseClick, lbMin3.MouseClick, lbMin4.MouseClick
        RaiseEvent Actived()
    End Sub



    ''' <summary>
    ''' Checks the box on every text change and picks the period by the box's Tag, 1 to 4. Each
    ''' keystroke that leaves a valid number is applied, so typing 15 first applies 1 and then 15.
    ''' After load, each of those changes empties that column and restarts its countdown.
    ''' </summary>
    Private Sub tbSetTime_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSetTime1.TextChanged, tbSetTime2.TextChanged, tbSetTime3.TextChanged, tbSetTime4.TextChanged
        Try


            Select Case CType(sender, TextBox).Tag
                Case 1
                    ChkValueChange(CType(sender, TextBox).Text, CType(sender, TextBox), PeriodValue1)
                Case 2
                    ChkValueChange(CType(sender, TextBox).Text, CType(sender, TextBox), PeriodValue2)
                Case 3
                    ChkValueChange(CType(sender, TextBox).Text, CType(sender, TextBox), PeriodValue3)
                Case 4
                    ChkValueChange(CType(sender, TextBox).Text, CType(sender, TextBox), PeriodValue4)
            End Select


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Delegate Sub RefreshPictureBoxHandler()
    ''' <summary>
    ''' Repaint timer tick. It stops the timer first so it fires once per start, then repaints
    ''' through Invoke when called off the UI thread, or directly otherwise.
    ''' </summary>
    Private Sub tmRefreshPictureBox_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmRefreshPictureBox.Elapsed
        Try
            tmRefreshPictureBox.Stop()
            If Me.IsHandleCreated = True AndAlso Me.InvokeRequired = True Then
                Me.Invoke(New RefreshPictureBoxHandler(AddressOf RefreshPictureBoxProcess))
            Else
                RefreshPictureBoxProcess()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

#Region "Refresh picture box"
    ''' <summary>
    ''' Asks for a deferred repaint by starting the one-shot timer instead of painting inline from
    ''' the feed path.
    ''' </summary>
    Private Sub RefreshPictureBox()
        Try
            tmRefreshPictureBox.Start()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread; Refresh paints at once, and Paint takes oDataLock while it draws.
    ''' </summary>
    Private Sub RefreshPictureBoxProcess()
        Try
            PictureBox1.Refresh()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region
End Class
