' Shows a two-column ranking of symbols and values, fetched asynchronously from a web service and
' drawn by a StockGridList onto PictureBox1. The host must call LoadControl once; it builds the
' header, fonts and column widths and sends the first request, and until it has run the property
' setters only store values. GetWebservice sends the ranking and sort type.
' ws_ReturnValueCompleted parses the reply into one of two cached item lists, one per sort
' direction, and fills the grid from it. FlagGetWS is False while a request is pending and blocks
' clicks, refreshes and new requests until the reply arrives. The mouse handlers map a grid row
' back to a list index and raise events carrying the symbol.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.WebService.wsRef
Imports System.Net
Imports System.Web.Services.Protocols
Imports TorneRel.Libraries.EncryptCharacter


Partial Public Class wcTopRanking
    ''' <summary>
    ''' Created in the constructor and attached to PictureBox1 in DrawHeadTable. It is declared
    ''' WithEvents so that its MouseOver and MouseLeave events reach the handlers at the end of this
    ''' class.
    ''' </summary>
    Public WithEvents oGridList As StockGridList
    ''' <summary>
    ''' There is one cache per sort direction. SetSortType reuses a cache that is not empty, so only
    ''' the first visit to a direction, or a refresh, sends a request.
    ''' </summary>
    Dim oListOfItemDesc As clsListOfItems = New clsListOfItems
    Dim oListOfItemAsc As clsListOfItems = New clsListOfItems
    ''' <summary>
    ''' Stays False until the Finally block of LoadControl runs. Until then the setters skip
    ''' redrawing, ResizePictureBox does nothing, and DrawHeadTable is still allowed to add columns.
    ''' </summary>
    Private Loaded As Boolean = False
    ''' <summary>
    ''' The request is sent in GetWebservice, and its completion is handled by
    ''' ws_ReturnValueCompleted.
    ''' </summary>
    Private WithEvents ws As New TorneRel.Libraries.WebService.wsRef.Service
    ''' <summary>
    ''' Holds True when no request is pending. GetWebservice sets it False, and the completion
    ''' handler sets it back to True.
    ''' </summary>
    Private FlagGetWS As Boolean = True
    ''' <summary>
    ''' Holds the minimum pixel widths measured by SetMinColumnWidth from arrTextColumn.
    ''' ResizePictureBox reads indexes 1 and 2.
    ''' </summary>
    Dim arrMinWidthColumn(2) As Long
    ''' <summary>
    ''' Holds sample text per column whose rendered width sets that column's floor. DrawHeadTable
    ''' fills indexes 1 and 2.
    ''' </summary>
    Dim arrTextColumn(2) As String
    Public Event Drag(ByVal Symbol As String, ByVal Color As Color)
    Public Event Activated()
    Public Event ItemChange(ByVal SortType As String)
    Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer)
    Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    ''' <summary>
    ''' Column widths as percentages of the PictureBox1 width; index 0 is unused. At a width of 300
    ''' px, each column gets 150 px.
    ''' </summary>
    Dim arrColWidth() As Double = {0, 50.0, 50.0}
    Private m_NormalColor As Color = Color.Yellow
    Private m_ValueColor As Color = Color.White
    ''' <summary>
    ''' Sent as the first argument of every request.
    ''' </summary>
    Private m_KeyAuth As String = ""
    Private m_FontSize As Integer = 10
    Private m_FontName As String = "ARIAL"
    Private m_URL As String = ""
    Private m_BgColor As Color = Color.Black
    Private m_GridColor As Color = Color.DimGray
    Private m_Flash As Boolean = True
    Private m_RankingType As enumRankingType = enumRankingType.EarningPerShare
    Private m_SortType As enumSortType = enumSortType.Asc
    Private m_HeaderBgColor As Color = Color.Red
    Private m_FontHeaderColor As Color = Color.Blue
    Private m_SortHeaderBgColor As Color = Color.Coral
    Private m_ToolStripBgColor As Color
    Private m_ToolStripForeColor As Color

    ''' <summary>
    ''' Decodes the symbol field of each reply entry before it is stored in an item.
    ''' </summary>
    Private oEncryptDecrypt As New EncryptCharacter

#Region "Properties"

    Public Property ToolStripBgColor() As Color
        Get
            Return m_ToolStripBgColor
        End Get
        Set(ByVal value As Color)
            ' An unchanged value is ignored. Before LoadControl only the field is stored, and
            ' LoadControl applies it later through SetToolStripColor.
            If m_ToolStripBgColor <> value Then
                m_ToolStripBgColor = value
                If Loaded Then
                    SetToolStripColor()
                End If
            End If
        End Set
    End Property

    Public Property ToolStripForeColor() As Color
        Get
            Return m_ToolStripForeColor
        End Get
        Set(ByVal value As Color)
            If m_ToolStripForeColor <> value Then
                m_ToolStripForeColor = value
                If Loaded Then
                    SetToolStripColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the surface the grid paints on.
    ''' </summary>
    Public ReadOnly Property PictureBox() As System.Windows.Forms.PictureBox
        Get
            Return PictureBox1
        End Get
    End Property

    Public Property HeaderBgColor() As Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal value As Color)
            If m_HeaderBgColor <> value Then
                m_HeaderBgColor = value
                If Loaded Then
                    SetHeaderBgColor()
                End If
            End If
        End Set
    End Property

    Public Property FontHeaderColor() As Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal value As Color)
            If m_FontHeaderColor <> value Then
                m_FontHeaderColor = value
                If Loaded Then
                    SetFontHeaderColor()
                End If
            End If
        End Set
    End Property

    Public Property SortHeaderBgColor() As Color
        Get
            Return m_SortHeaderBgColor
        End Get
        Set(ByVal value As Color)
            If m_SortHeaderBgColor <> value Then
                m_SortHeaderBgColor = value
                If Loaded Then
                    SetSortHeaderBgColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' A new font changes text widths. So the minimum widths are measured again before
    ''' ResizePictureBox applies them and the picture is repainted.
    ''' </summary>
    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            If m_FontName <> value Then
                m_FontName = value
                If Loaded Then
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
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            If m_FontSize <> value Then
                m_FontSize = value
                If Loaded Then
                    SetFont()
                    SetMinColumnWidth()
                    ResizePictureBox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Once loaded, a change clears the grid and refills it from the cache or from the service. The
    ''' radio button handlers also come through this setter.
    ''' </summary>
    Public Property SortType() As enumSortType
        Get
            Return m_SortType
        End Get
        Set(ByVal value As enumSortType)
            If m_SortType <> value Then
                m_SortType = value
                If Loaded Then
                    SetSortType()
                    PictureBox1.Refresh()
                End If
                ' Raised even before LoadControl. CStr of the enum value gives its number as text.
                RaiseEvent ItemChange(CStr(m_SortType))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only stored. The next request sends it, but header text follows it only if it is set before
    ''' LoadControl, because DrawHeadTable names columns only on its first run.
    ''' </summary>
    Public Property RankingType() As enumRankingType
        Get
            Return m_RankingType
        End Get
        Set(ByVal value As enumRankingType)
            If m_RankingType <> value Then
                m_RankingType = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Takes effect on the service proxy at once, so it applies to the next request.
    ''' </summary>
    Public Property URL() As String
        Get
            Return m_URL
        End Get
        Set(ByVal value As String)
            m_URL = value
            ws.Url = m_URL
        End Set
    End Property

    ''' <summary>
    ''' Passes the proxy straight to the service object. Later requests use it.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As WebProxy
        Set(ByVal value As WebProxy)
            ws.Proxy = value
        End Set
    End Property

    ''' <summary>
    ''' This and the setters below copy transport settings to the service object when one exists.
    ''' </summary>
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            If Not ws Is Nothing Then
                ws.Timeout = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            If Not ws Is Nothing Then
                ws.MyKeepAlive = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion() As SoapProtocolVersion
        Set(ByVal value As SoapProtocolVersion)
            If Not ws Is Nothing Then
                ws.SoapVersion = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion() As Version
        Set(ByVal value As Version)
            If Not ws Is Nothing Then
                ws.MyHttpVersion = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only stored; GetWebservice reads it at request time.
    ''' </summary>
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

    Public Property Flash() As Boolean
        Get
            Return m_Flash
        End Get
        Set(ByVal value As Boolean)
            If m_Flash <> value Then
                m_Flash = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Border and column lines share this color.
    ''' </summary>
    Public Property GridColor() As Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal value As Color)
            If m_GridColor <> value Then
                m_GridColor = value
                If Loaded Then
                    SetGridColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property BgColor() As Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal value As Color)
            If m_BgColor <> value Then
                m_BgColor = value
                If Loaded Then
                    SetBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Once loaded, each item in the cache for the current direction repaints through its
    ''' AddDataToGrid with the flag True.
    ''' </summary>
    Public Property NormalColor() As Color
        Get
            Return m_NormalColor
        End Get
        Set(ByVal value As Color)
            If m_NormalColor <> value Then
                m_NormalColor = value
                If Loaded Then
                    SetNormalColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Handled the same way as NormalColor: the current cache redraws with the flag True.
    ''' </summary>
    Public Property ValueColor() As Color
        Get
            Return m_ValueColor
        End Get
        Set(ByVal value As Color)
            If m_ValueColor <> value Then
                m_ValueColor = value
                If Loaded Then
                    SetValueColor()
                End If
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' The grid exists from here on but has no columns or surface until LoadControl calls
    ''' DrawHeadTable.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        oGridList = New StockGridList
        ' Add any initialization after the InitializeComponent() call.

    End Sub


    ''' <summary>
    ''' The order matters. DrawHeadTable creates the columns and fills arrTextColumn, which
    ''' SetMinColumnWidth measures. The Tags must be set before CheckRadioButton toggles the
    ''' buttons, because their handlers compare the Tags. ResizePictureBox does nothing here because
    ''' Loaded is still False.
    ''' </summary>
    Public Sub LoadControl()
        Try

            If Loaded = False Then

                RadioButtonAsc.Tag = enumSortType.Asc
                RadioButtonDesc.Tag = enumSortType.Desc

                DrawHeadTable()
                SetFont()
                SetMinColumnWidth()
                GetWebservice()
                SetGridColor()
                SetBgColor()
                ResizePictureBox()
                SetPosition()
                CheckRadioButton()
                SetToolStripColor()

            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub wcRanking_Load", ex.Message)
        Finally
            ' Set in Finally, so a failure partway through still marks the control loaded. A
            ' second call then skips all setup.
            Loaded = True
            PictureBox1.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Has no body; setup happens only when the host calls LoadControl.
    ''' </summary>
    Private Sub wcRanking_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' Header text, grid columns and sample widths are set only on the first run. Grid settings and
    ''' the row-0 header styling are applied on every call.
    ''' </summary>
    Private Sub DrawHeadTable()
        Dim i As Byte
        Dim strTextisLess As String = "Default"
        Try
            With oGridList
                If Not Loaded Then

                    .ColumnHeaderVisible = True
                    ' The ranking type picks the value column's header. For PBV and PE the width
                    ' sample is a number pattern; for the other two it is the header text itself.
                    ' Any other ranking type leaves the header as "Default" and arrTextColumn(2)
                    ' empty.
                    If m_RankingType = enumRankingType.PBV Then
                        strTextisLess = "P/BV"
                        arrTextColumn(2) = "0,000.00"

                    ElseIf m_RankingType = enumRankingType.DividendYield Then
                        strTextisLess = "DividendYield"
                        arrTextColumn(2) = strTextisLess
                    ElseIf m_RankingType = enumRankingType.EarningPerShare Then
                        strTextisLess = "EarningPerShare"
                        arrTextColumn(2) = strTextisLess
                    ElseIf m_RankingType = enumRankingType.PE Then
                        strTextisLess = "PE"
                        arrTextColumn(2) = "0,000.00"
                    End If

                    ' Widths are percentages of the current surface width. For example, 50% of 240
                    ' px rounds to 120.
                    .AddColumn("Symbol", Math.Round(arrColWidth(1) * PictureBox1.Width / 100))
                    .AddColumn(strTextisLess, Math.Round(arrColWidth(2) * PictureBox1.Width / 100))

                    .InitialEditColumn("Symbol", Math.Round(arrColWidth(1) * PictureBox1.Width / 100))
                    .InitialEditColumn(strTextisLess, Math.Round(arrColWidth(2) * PictureBox1.Width / 100))

                    ' A fixed sample string. Its measured width becomes the minimum width of the
                    ' symbol column.
                    arrTextColumn(1) = "31._ROJANA-W1X"

                End If

                .PictureBox = PictureBox1
                .AutoScrollBar = True
                .CanSortByColumn = False
                .CanSwapColumn = False
                .ColumnHeaderVisible = True

                .ColumnBorder3D = Border3DStyle.Adjust
                .StepFirstRow = 2
                .CanSelectionRow = False

                ' Styles row 0 of both columns. Column 1 takes the header color and column 2 takes
                ' the sort-header color.
                For i = 1 To 2
                    If i = 1 Then
                        .BackColorMatrix(0, i) = m_HeaderBgColor
                    Else
                        .BackColorMatrix(0, i) = m_SortHeaderBgColor
                    End If
                    .ForeColorMatrix(0, i) = m_FontHeaderColor
                    .FontBoldMatrix(0, i) = True
                    .TextAlignMatrix(0, i) = StockGridList.TextAlign.CenterJustify
                Next
            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawTable", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Works only when no request is pending. OnMouseDown hit-tests the point and sets RowSel. Rows
    ''' 0 and 1 hold no item, and the symbol is read from the cache rather than the cell, so RowSel
    ''' 5 reads list index 3.
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        If FlagGetWS Then
            If oGridList.OnMouseDown(e.X, e.Y) = True Then
                If oGridList.RowSel = 1 Then
                    Exit Sub
                End If

                If oGridList.RowSel = 0 Then
                    Exit Sub
                Else
                    If oGridList.TextMatrix(oGridList.RowSel, 1) <> "" Then
                        Dim strSymbol As String = ""
                        Select Case m_SortType
                            Case enumSortType.Asc

                                strSymbol = oListOfItemAsc.Items(oGridList.RowSel - 2).Symbol
                            Case enumSortType.Desc
                                strSymbol = oListOfItemDesc.Items(oGridList.RowSel - 2).Symbol
                        End Select

                        If strSymbol <> "" Then
                            RaiseEvent DoubleClickColumn(strSymbol, oGridList.RowSel, oGridList.ColSel)
                        End If

                    End If
                End If
            End If

        End If
    End Sub


    ''' <summary>
    ''' Clicking either the picture or the date label raises Activated.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click, LabelDate.Click
        RaiseEvent Activated()
    End Sub

    ''' <summary>
    ''' Before LoadControl has run, resizing is ignored; afterwards the columns are scaled to the
    ''' new width.
    ''' </summary>
    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        If Loaded Then
            ResizePictureBox()
            PictureBox1.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Returns the date as day/month/two-digit year. Trimmed input shorter than 8 or longer than 10
    ''' characters is returned unchanged. Input of the right length without "-" or "/" leaves
    ''' strFormatDate as Nothing, so the length check throws and the error is rethrown wrapped.
    ''' </summary>
    Private Function NormalizeFormatDate(ByVal strDate As String) As String
        Dim strDateNormalize, strDay, strMonth, strYear As String
        Dim strFormatDate() As String = Nothing
        strYear = ""
        strMonth = ""
        strDay = ""
        Try

            strDate = Trim(strDate)

            If strDate.Length > 10 OrElse strDate.Length < 8 Then
                Return strDate
            End If

            If InStr(strDate, "-") <> 0 Then
                strFormatDate = strDate.Split("-")
            ElseIf InStr(strDate, "/") <> 0 Then
                strFormatDate = strDate.Split("/")
            End If

            ' Only a three-part date is parsed; other part counts fall through to return the
            ' trimmed input.
            If strFormatDate.Length = 3 Then
                For i As Integer = 0 To strFormatDate.Length - 1

                    Try
                        ' Single digits are padded, so "5" becomes "05" and then counts as a
                        ' two-character part.
                        If strFormatDate(i).Length = 1 Then
                            strFormatDate(i) = "0" + strFormatDate(i)
                        End If
                        If strFormatDate(i).Length = 4 Then
                            ' A year above 2500 has 543 subtracted. For example, "20/05/2553"
                            ' gives day 20, month 05 and year 2010, and returns "20/05/10".
                            If CDbl(strFormatDate(i)) > 2500 Then
                                strYear = CDbl(strFormatDate(i)) - 543
                            Else
                                strYear = strFormatDate(i)
                            End If

                        ElseIf strFormatDate(i).Length = 2 Then

                            ' A two-digit part above 12 can only be a day. Parts of 12 or less are
                            ' placed by what has already been found.
                            If CInt(strFormatDate(i)) > 12 Then
                                strDay = strFormatDate(i)
                            Else
                                If strMonth = "" AndAlso strDay <> "" Then 'StrDay Must Not = "" For Check Normal first
                                    strMonth = strFormatDate(i)
                                ElseIf strDay = "" AndAlso strMonth <> "" Then
                                    strDay = strFormatDate(i)
                                ElseIf strMonth = "" AndAlso strDay = "" Then
                                    ' When neither day nor month is known, the next part decides.
                                    ' If it is above 12, this part is the month, so "2010-05-20"
                                    ' returns "20/05/10". At the last part the lookahead throws,
                                    ' and the Catch takes this part as the day and the previous
                                    ' part as the month: "2010-05-07" returns "07/05/10".
                                    Try
                                        If strFormatDate(i + 1).Length = 2 Then
                                            If CInt(strFormatDate(i + 1)) > 12 Then
                                                strDay = strFormatDate(i + 1)
                                                strMonth = strFormatDate(i)
                                            End If
                                        End If
                                    Catch ex As Exception
                                        strDay = strFormatDate(i)
                                        strMonth = strFormatDate(i - 1)
                                    End Try


                                    ' Returns as soon as all three fields are known, which the
                                    ' lookahead can achieve before the loop ends.
                                    If strDay <> "" AndAlso strMonth <> "" AndAlso strYear <> "" Then
                                        strYear = strYear.Substring(2, 2)
                                        strDateNormalize = strDay + "/" + strMonth + "/" + strYear
                                        Return strDateNormalize
                                    End If
                                End If

                            End If
                        End If
                    Catch ex As Exception

                    End Try
                Next
            End If
        Catch ex As Exception
            Throw New Exception("Function NormalizeFormatDate cls3BBO " & ex.Message)
        End Try

        ' The year keeps only its last two digits, so 2010 becomes "10".
        If strDay <> "" AndAlso strMonth <> "" AndAlso strYear <> "" Then
            strYear = strYear.Substring(2, 2)
            strDateNormalize = strDay + "/" + strMonth + "/" + strYear
            Return strDateNormalize

        ElseIf strYear <> "" AndAlso strDay = "" AndAlso strMonth = "" Then
            Try
                strDay = strFormatDate(0)
                strMonth = strFormatDate(1)
                strYear = strYear.Substring(2, 2)
                strDateNormalize = strDay + "/" + strMonth + "/" + strYear
            Catch ex As Exception
                Throw New Exception("Function NormalizeFormatDate cls3BBO " & ex.Message)
            End Try

        Else
            ' Partial results, such as a day without a month, return the trimmed input.
            Return strDate
        End If
        Return strDateNormalize
    End Function

    ''' <summary>
    ''' Makes the radio buttons match m_SortType. LoadControl calls it after setting the Tags that
    ''' the change handlers read.
    ''' </summary>
    Private Sub CheckRadioButton()
        If m_SortType = enumSortType.Asc Then
            RadioButtonAsc.Checked = True
            RadioButtonDesc.Checked = False
        Else
            RadioButtonAsc.Checked = False
            RadioButtonDesc.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' The cell is redrawn only when its text actually changes. Unchanged updates therefore cause
    ''' no painting.
    ''' </summary>
    Public Sub RefreshTextMatrix(ByVal row As Integer, ByVal column As Integer, ByVal Value As String)
        Try
            If oGridList.TextMatrix(row, column) <> Value Then
                oGridList.TextMatrix(row, column) = Value
                oGridList.DrawCell(row, column)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub RefreshTextMatrix ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Measures each sample in arrTextColumn with the current font on a Graphics made from the
    ''' PictureBox1 handle. The widths become the floors that ResizePictureBox applies.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Dim myFont As System.Drawing.Font = Nothing
        Dim oSize As New System.Drawing.SizeF
        Dim Max As Integer = 2
        Dim g As Graphics = Graphics.FromHwnd(PictureBox1.Handle)
        Try

            myFont = New System.Drawing.Font(m_FontName, m_FontSize)

            For I As Byte = 0 To Max
                oSize = g.MeasureString(arrTextColumn(I), myFont)
                arrMinWidthColumn(I) = oSize.Width()
            Next
        Catch ex As System.Exception
            RaiseEvent SendErrorMsg("Sub SetMinColumnWidth ", ex.Message)
        Finally
            myFont.Dispose()
            oSize = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Compares first, so a cell is redrawn only when its color changes.
    ''' </summary>
    Public Sub RefreshFontColor(ByVal Row As Integer, ByVal Column As Integer, ByVal fontColor As Color)
        Try
            If oGridList.ForeColorMatrix(Row, Column) <> fontColor Then
                oGridList.ForeColorMatrix(Row, Column) = fontColor
                oGridList.DrawCell(Row, Column)
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub RefreshFontColor ", ex.Message)
        Finally
            fontColor = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Works like RefreshFontColor, but on the back color.
    ''' </summary>
    Public Sub RefreshBgColor(ByVal Row As Integer, ByVal Column As Integer, ByVal BgColor As Color)
        Try
            If oGridList.BackColorMatrix(Row, Column) <> BgColor Then
                oGridList.BackColorMatrix(Row, Column) = BgColor
                oGridList.DrawCell(Row, Column)
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub RefreshFontColor ", ex.Message)
        Finally
            BgColor = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Switching direction redraws the arrow and empties the grid. The grid is then refilled from
    ''' that direction's cache, or, if the cache is empty, a request is sent. The first switch to
    ''' Desc fetches; switching back to Asc reuses the stored items.
    ''' </summary>
    Private Sub SetSortType()
        Try
            DrawArrow()
            oGridList.RemoveAllItem()

            Select Case m_SortType
                Case enumSortType.Asc
                    If oListOfItemAsc.Items.Count <= 0 Then
                        GetWebservice()

                    Else
                        AddDataToGrid()
                    End If

                Case enumSortType.Desc
                    If oListOfItemDesc.Items.Count <= 0 Then
                        GetWebservice()
                    Else
                        AddDataToGrid()
                    End If
            End Select
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetSortType ", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Wraps GetWebservice for the refresh button and reports any failure through SendErrorMsg.
    ''' </summary>
    Private Sub RefreshNew()
        Try
            GetWebservice()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub RefreshNew ", ex.Message)
        End Try
    End Sub

    Public Sub OnSpacBar()
    End Sub

    Public Sub OnEsc()
    End Sub

#Region "ControlAppearance"

    ''' <summary>
    ''' The border and column lines take the grid color.
    ''' </summary>
    Private Sub SetGridColor()
        oGridList.Border = True
        oGridList.BorderColor = m_GridColor
        oGridList.ColumnBorderColor = m_GridColor
    End Sub

    Private Sub SetToolStripColor()
        Panel1.BackColor = ToolStripBgColor
        Panel1.ForeColor = ToolStripForeColor
        LabelDate.BackColor = ToolStripBgColor
        LabelDate.ForeColor = ToolStripForeColor
        RadioButtonAsc.BackColor = ToolStripBgColor
        RadioButtonAsc.ForeColor = ToolStripForeColor
        RadioButtonDesc.BackColor = ToolStripBgColor
        RadioButtonDesc.ForeColor = ToolStripForeColor
    End Sub

    Private Sub SetHeaderBgColor()
        RefreshBgColor(1, 1, m_HeaderBgColor)
        RefreshBgColor(1, 2, m_SortHeaderBgColor)
    End Sub

    Private Sub SetFontHeaderColor()
        RefreshFontColor(1, 1, m_FontHeaderColor)
        RefreshFontColor(1, 2, m_FontHeaderColor)

    End Sub

    Private Sub SetSortHeaderBgColor()
        RefreshBgColor(1, 1, m_HeaderBgColor)
        RefreshBgColor(1, 2, m_SortHeaderBgColor)

    End Sub


    ''' <summary>
    ''' The grid uses the chosen name and size. The radio buttons and refresh button use the same
    ''' family at a fixed 8 pt bold, and the date label at 10 pt bold.
    ''' </summary>
    Private Sub SetFont()
        oGridList.FontName = m_FontName
        oGridList.FontSize = m_FontSize

        Dim f As Font = New Font(m_FontName, 8, FontStyle.Bold)
        RadioButtonAsc.Font = f
        RadioButtonDesc.Font = f
        btnRefresh.Font = f
        f = Nothing

        f = New Font(m_FontName, 10, FontStyle.Bold)
        LabelDate.Font = f

    End Sub


#End Region


    ''' <summary>
    ''' Each column gets its percentage of the surface width, but never less than its measured
    ''' sample. For example, at 200 px a 50% column is 100 px, but it widens to 130 px if the sample
    ''' measures 130. It does nothing until Loaded is True.
    ''' </summary>
    Private Sub ResizePictureBox()
        Dim intColNoToReSize As Integer
        Dim dblWidth As Double
        Dim i As Single
        Try
            intColNoToReSize = 2
            If Loaded Then

                For i = 1 To intColNoToReSize
                    dblWidth = Math.Round(arrColWidth(CInt(i)) * PictureBox1.Width / 100)

                    If dblWidth < arrMinWidthColumn(CInt(i)) Then
                        dblWidth = arrMinWidthColumn(CInt(i))
                    End If
                    oGridList.ColumnWidth(CInt(i)) = dblWidth

                Next

            End If
        Catch ex As System.Exception
            RaiseEvent SendErrorMsg("Sub ResizePictureBox ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Redraws the cached items for the current direction with the flag True. The grid keeps its
    ''' rows.
    ''' </summary>
    Private Sub SetValueColor()
        Try
            Select Case m_SortType
                Case enumSortType.Asc

                    For Each oItem As clsItem In Me.oListOfItemAsc.Items
                        oItem.AddDataToGrid(Me, True)
                    Next
                Case enumSortType.Desc
                    For Each oItem As clsItem In Me.oListOfItemDesc.Items
                        oItem.AddDataToGrid(Me, True)
                    Next


            End Select
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetValueColor ", ex.Message)
        End Try

    End Sub

    Private Sub SetNormalColor()
        Try
            Select Case m_SortType
                Case enumSortType.Asc

                    For Each oItem As clsItem In Me.oListOfItemAsc.Items
                        oItem.AddDataToGrid(Me, True)
                    Next
                Case enumSortType.Desc
                    For Each oItem As clsItem In Me.oListOfItemDesc.Items
                        oItem.AddDataToGrid(Me, True)
                    Next


            End Select
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetNormalColor ", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Applies the background to both the grid and the surface under it.
    ''' </summary>
    Private Sub SetBgColor()
        oGridList.BackColor = m_BgColor
        PictureBox1.BackColor = m_BgColor
        BgColor = m_BgColor

    End Sub


    Private Sub SetPosition()
        Panel1.Top = 0
        Panel1.Visible = True
    End Sub

    ''' <summary>
    ''' Empty or non-numeric text becomes "0"; anything else passes through. "abc" gives "0" and
    ''' "12.5" stays "12.5".
    ''' </summary>
    Private Function ChkVal(ByVal Value As String) As String
        If Value = "" OrElse Not IsNumeric(Value) Then
            Value = 0
        Else
            Value = Value

        End If
        Return Value
    End Function

    ''' <summary>
    ''' Adds one blank row per item and lets the item fill it with the flag False. The list order is
    ''' the row order, so list index k lands on row k + 2. Callers empty the grid first so that rows
    ''' do not pile up.
    ''' </summary>
    Private Sub AddDataToGrid()
        Try
            Select Case m_SortType
                Case enumSortType.Asc

                    For Each oItem As clsItem In Me.oListOfItemAsc.Items
                        oGridList.AddItem("")
                        oItem.AddDataToGrid(Me, False)
                    Next
                Case enumSortType.Desc
                    For Each oItem As clsItem In Me.oListOfItemDesc.Items
                        oGridList.AddItem("")
                        oItem.AddDataToGrid(Me, False)
                    Next

            End Select
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub AddDataToGrid ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Draws the sort-direction marker in column 1 to match m_SortType.
    ''' </summary>
    Private Sub DrawArrow()
        Try

            oGridList.Columns(1).DrawPolygon = True
            If m_SortType = enumSortType.Asc Then
                oGridList.Columns(1).TypeDrawPolygon = StockGridList.TypeSort.Asc
            Else
                oGridList.Columns(1).TypeDrawPolygon = StockGridList.TypeSort.Desc
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawArrow", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the ranking type and sort type as their enum numbers joined by "|". The fixed code
    ''' string is the second argument. The reply arrives in ws_ReturnValueCompleted.
    ''' </summary>
    Private Sub GetWebservice()
        Try
            ' While a request is pending, nothing new is sent. The Finally block still runs, so
            ' the buttons are disabled and StartGetWs is raised again.
            If FlagGetWS Then 'Issues Condition for prevent Getweb Service Same Time 
                DrawArrow()
                oGridList.RemoveAllItem()
                LabelDate.Text = "Loading..."

                Dim strParam As String
                strParam = m_RankingType & "|" & m_SortType
                ws.ReturnValueAsync(m_KeyAuth, "058", strParam)
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetWebservice", ex.Message)
        Finally
            ' The radio buttons stay disabled until the completion handler re-enables them. This
            ' keeps the direction from being switched while items for the current direction are
            ' arriving.
            Me.RadioButtonAsc.Enabled = False
            Me.RadioButtonDesc.Enabled = False
            RaiseEvent StartGetWs("", "SET")
            FlagGetWS = False
        End Try
    End Sub

#Region "Webservice"

    ''' <summary>
    ''' Reading e.Result throws when the call failed or was cancelled, so those cases become an
    ''' empty string. Empty replies, and replies containing "error" or "exception", are dropped, and
    ''' only the Finally block runs.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Try
            Dim arr1() As String
            Dim arr2() As String
            Dim strDataValue As String = ""
            Try
                strDataValue = e.Result
            Catch ex As Exception
                strDataValue = ""
            End Try

            arr1 = Nothing
            arr2 = Nothing

            If strDataValue <> "" AndAlso InStr(strDataValue, "error") <= 0 AndAlso InStr(strDataValue, "exception") <= 0 Then

                Dim strDate As String = ""
                Dim oItems As clsItem = Nothing

                ' The reply is the date, then "#", then comma-separated entries, each an encoded
                ' symbol and a value separated by ";". A reply without "#" throws at arr1(1), is
                ' caught, and shows "Error msg...".
                arr1 = Split(strDataValue, "#")

                strDate = arr1(0)
                strDataValue = arr1(1)

                If strDataValue <> "" Then
                    arr1 = Split(strDataValue, ",")
                    Dim i As Integer
                    For i = 0 To arr1.Length - 1
                        strDataValue = arr1(i)

                        arr2 = Split(strDataValue, ";")
                        If arr2(0) <> "" Then
                            oItems = New clsItem
                            oItems.Symbol = oEncryptDecrypt.Decode(arr2(0))
                            ' Rows 0 and 1 hold no item, so the item at list index k sits on grid
                            ' row k + 2. The click handlers undo this with RowSel - 2.
                            oItems.Row = If(m_SortType = enumSortType.Asc, oListOfItemAsc, oListOfItemDesc).Items.Count + 2
                            oItems.Value = ChkVal(arr2(1))
                        Else
                            ' A blank entry, as after a trailing comma, holds no item.
                            Continue For
                        End If

                        ' For PE and PBV in ascending order, only positive values are kept, so a
                        ' "0" from ChkVal or "-3.2" is dropped. A dropped item is never added to
                        ' the list, so the next item's Row is taken from the same count and no row
                        ' is skipped.
                        If m_SortType = enumSortType.Asc Then
                            If m_RankingType = enumRankingType.PE OrElse m_RankingType = enumRankingType.PBV Then
                                If oItems.Value > 0 Then
                                    oListOfItemAsc.Items.Add(oItems)
                                End If
                            Else
                                oListOfItemAsc.Items.Add(oItems)
                            End If

                        Else
                            ' The descending list keeps every entry, whatever its value.
                            oListOfItemDesc.Items.Add(oItems)
                        End If
                    Next

                    ' The date label changes only when the entry part is not empty; otherwise it
                    ' keeps showing "Loading...".
                    LabelDate.Text = NormalizeFormatDate(strDate)
                    AddDataToGrid()

                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted", ex.Message)
            LabelDate.Text = "Error msg..."
        Finally
            ' Runs on every outcome. It re-enables the direction buttons, clears the busy state
            ' and tells the host the load has finished.
            Me.RadioButtonAsc.Enabled = True
            Me.RadioButtonDesc.Enabled = True
            PictureBox1.Refresh()
            FlagGetWS = True
            RaiseEvent LoadComplete("", "SET")

        End Try
    End Sub

#End Region

#Region "Event for control To Sort Stock"


    ''' <summary>
    ''' The Tag, set in LoadControl, names this button's direction. The handler ignores the Checked
    ''' value. When a button is unchecked, its Tag equals the current sort and nothing happens; when
    ''' a button is checked, its Tag differs and SortType changes.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonAsc.CheckedChanged
        Dim at As Object

        at = RadioButtonAsc.Tag

        If at <> m_SortType Then
            If at = enumSortType.Asc Then
                SortType = enumSortType.Asc
            Else
                SortType = enumSortType.Desc
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the Asc handler, with the Desc button's Tag.
    ''' </summary>
    Private Sub RadioButtonDesc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonDesc.CheckedChanged
        Dim at As Object

        at = RadioButtonDesc.Tag

        If at <> m_SortType Then
            If at = enumSortType.Asc Then
                SortType = enumSortType.Asc
            Else
                SortType = enumSortType.Desc
            End If
        End If

    End Sub



    ''' <summary>
    ''' Clears only the current direction's cache, so the other direction keeps its old items until
    ''' it is refreshed itself. Nothing happens while a request is pending.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        RaiseEvent Activated()
        If FlagGetWS Then 'Issues Condition for prevent Getweb Service Same Time 
            If m_SortType = enumSortType.Asc Then
                oListOfItemAsc.Items.Clear()
            Else
                oListOfItemDesc.Items.Clear()
            End If
            RefreshNew()
            PictureBox1.Refresh()
        End If

    End Sub

#End Region

#Region "Right MouseClick Event"
    ''' <summary>
    ''' While a request is pending, only OpenWith("") is raised. With the right button on a data row
    ''' that has text, OpenWith carries the symbol in trimmed upper case; any other click raises
    ''' OpenWith(""). A left click on column 1 of a data row then raises Drag with the symbol and
    ''' that cell's text color.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Dim intColSel As Integer
        Dim intRowSel As Integer
        Dim strSymbol As String
        If FlagGetWS AndAlso Not oGridList Is Nothing Then 'Issues Condition for prevent Getweb Service Same Time and for CGrid Not Initialize
            intRowSel = 0 : intColSel = 0
            If oGridList.OnMouseDown(e.X, e.Y) = True Then
                intRowSel = oGridList.RowSel
                intColSel = oGridList.ColSel
                If e.Button = System.Windows.Forms.MouseButtons.Right Then
                    If intRowSel <> 0 AndAlso intRowSel <> 1 AndAlso oGridList.TextMatrix(intRowSel, 1) <> "" AndAlso FlagGetWS Then

                        strSymbol = ""
                        If m_SortType = enumSortType.Asc Then
                            ' As in the double-click handler, grid row minus 2 gives the index
                            ' into the current direction's cache.
                            strSymbol = oListOfItemAsc.Items(intRowSel - 2).Symbol
                        Else
                            strSymbol = oListOfItemDesc.Items(intRowSel - 2).Symbol
                        End If

                        RaiseEvent OpenWith(strSymbol.Trim.ToUpper)
                    Else
                        RaiseEvent OpenWith("")
                    End If
                Else ' Undefine Case for Right Click
                    RaiseEvent OpenWith("")
                End If

                ' If Click Left Mouse 
                If intRowSel = 0 Then
                    Exit Sub
                End If

                If intRowSel = 1 Then
                    Exit Sub
                End If

                If intColSel <> 1 Then
                    Exit Sub
                End If

                If e.Button = System.Windows.Forms.MouseButtons.Left Then
                    If oGridList.TextMatrix(intRowSel, intColSel) <> "" Then
                        Dim strSymbol2 As String
                        strSymbol2 = ""
                        If m_SortType = enumSortType.Asc Then
                            strSymbol2 = oListOfItemAsc.Items(intRowSel - 2).Symbol
                        Else
                            strSymbol2 = oListOfItemDesc.Items(intRowSel - 2).Symbol
                        End If

                        RaiseEvent Drag(strSymbol2, oGridList.ForeColorMatrix(intRowSel, intColSel))
                    End If
                End If


            End If
        Else
            RaiseEvent OpenWith("")
        End If
    End Sub
#End Region

    Private Sub RadioButtonAsc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonAsc.Click, RadioButtonDesc.Click, Panel1.Click
        RaiseEvent Activated()
    End Sub

    ''' <summary>
    ''' Tells the host to hide whatever it showed for the last column.
    ''' </summary>
    Private Sub oGridList_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridList.MouseLeave
        If Not oGridList Is Nothing Then
            RaiseEvent MouseLeaveColumn(False)
        End If
    End Sub

    ''' <summary>
    ''' Row 1 cells whose text is not empty and not numeric report that text. Column 1 of row 1 and
    ''' below shows a hand cursor; every other cell shows the default cursor.
    ''' </summary>
    Private Sub oGridList_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver
        If Not oGridList Is Nothing Then
            If Row = 1 AndAlso oGridList.TextMatrix(Row, Col) <> "" AndAlso Not IsNumeric(oGridList.TextMatrix(Row, Col)) Then
                RaiseEvent MouseOverColumn(oGridList.TextMatrix(Row, Col))
            End If

            If Row >= 1 AndAlso Col = 1 Then
                PictureBox1.Cursor = Cursors.Hand
            Else
                PictureBox1.Cursor = Cursors.Default
            End If
        End If
    End Sub

    ''' <summary>
    ''' Wheel events on the control are passed to the grid, which handles its own scrolling.
    ''' </summary>
    Private Sub wcTopRanking_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        oGridList.OnMouseWheel(sender, e)
    End Sub

End Class
