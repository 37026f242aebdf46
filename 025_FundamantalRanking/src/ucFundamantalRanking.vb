' A user control that requests a fundamental ranking from a web service and shows it two ways: as
' a six-column grid drawn into PictureBox1 by a StockGridList, and as a picture of the first five
' records painted into PictureBoxRanking. The host sets ParaPermission, ParamGroup, fonts, colours
' and service settings, then calls LoadControl once; LoadControl fills the combo boxes from those
' strings, builds the grid and sends the first request. LoadControl and ToolStripButton2 both go
' through SendDataComboBoxToWS and GetWebService, which post an asynchronous call.
' ws_ReturnValueCompleted parses the reply into clsSymbol records, fills arrayDataInTable and
' dataListSymbol, and releases the bGetWS guard. bLoaded keeps the property setters away from the
' grid until LoadControl has run, and wsIsLoadFinished keeps the ranking picture blank until the
' first reply.
Imports System.IO
Namespace FundamantalRanking
Public Class ucFundamantalRanking

    ''' <summary>
    ''' Set in LoadControl's Finally. Until then the font, colour and resize handlers only store
    ''' their values, because the grid has no columns yet. Nothing sets it back to False, so the
    ''' body of LoadControl runs at most once.
    ''' </summary>
    Private bLoaded As Boolean = False
    ''' <summary>
    ''' Grid engine that draws the table into PictureBox1. Row 1 holds the captions and data starts
    ''' at row 2 (StepFirstRow); columns 1 to 6 match arrColName entries 1 to 6.
    ''' </summary>
    Public WithEvents oGridList As TorneRel.Libraries.StockGridView.StockGridList = Nothing
    ''' <summary>
    ''' Created in New, so the Url and Set* properties reach it whenever they are set. Its
    ''' ReturnValueCompleted event is handled by ws_ReturnValueCompleted.
    ''' </summary>
    Dim WithEvents ws As TorneRel.Libraries.WebService.wsRef.Service = Nothing
    ''' <summary>
    ''' Holds every record of the latest reply, in reply order. Each clsSymbol carries its grid row
    ''' in rowIndex, and the colour methods use that value to address cells.
    ''' </summary>
    Dim arrayDataInTable As List(Of clsSymbol)
    ''' <summary>
    ''' True from GetWebService until the Finally of the reply handler. While it is set, a second
    ''' request is refused and clicks on the grid are ignored.
    ''' </summary>
    Private bGetWS As Boolean = False
    Private bIsFirst As Boolean = True
    Private strKeyAuth As String = ""
    Private strUrl As String = ""
    Private strFontName As String = ""
    Private intFontSize As Integer = 0
    ''' <summary>
    ''' These three indexes are saved when ToolStripButton2 is clicked and exposed through IndexCmd,
    ''' IndexPriod and IndexSelectGroup. initRankingType reapplies them and treats a value of 0 or
    ''' less as the first item.
    ''' </summary>
    Private intIndexCmd As Integer = 0
    Private intIndexPriod As Integer = 0
    Private intIndexSelectGroup As Integer = 0
    ''' <summary>
    ''' Height for PictureBoxRanking. initRankingType replaces a value of 0 or less with 250, the
    ''' first paint applies it to the splitter, and each later paint stores the actual height back.
    ''' </summary>
    Private heightPBRanking As Double = 0
    ''' <summary>
    ''' Upper bounds, in pixels, for the rank circle in the ranking picture. When half a slot's
    ''' height is larger than either bound, the circle is drawn at these fixed sizes instead.
    ''' </summary>
    Public fixHeightRactangle As Double = 30
    Public fixWidthRactangle As Double = 30
    Public fixXLocation As Double = 0
    Public fixYLocation As Double = 0
    ''' <summary>
    ''' Request text built by SendDataComboBoxToWS as ranking value|period|group code, e.g.
    ''' "R|3M|X". It can also be set from outside through ParaSendToWS.
    ''' </summary>
    Dim strParamPushGoButtonToWS As String = ""
    ''' <summary>
    ''' Source text for the ranking-type and period lists; initRankingType parses it.
    ''' </summary>
    Dim strParamPermission As String = ""
    Dim oRowAColor As New Drawing.Color
    Dim oRowBColor As New Drawing.Color
    ''' <summary>
    ''' Holds the strings "True" or "False" rather than a Boolean. setClickOnOff compares it with
    ''' "True" exactly, so any other text counts as off.
    ''' </summary>
    Dim isOnOrOff As String = "False"
    Dim oBgColor As New Drawing.Color
    Dim oGridColor As System.Drawing.Color
    Dim oHeaderBgColor As Drawing.Color
    Dim oFontHeaderColor As Drawing.Color
    Dim oNormalColor As Drawing.Color
    Dim oBgTimeLineSymbolColor As Drawing.Color
    Dim oBgPerChgColumnColor As Drawing.Color
    Dim oUpColor As Drawing.Color
    Dim oDownColor As Drawing.Color
    Dim oDateColor As Drawing.Color
    Dim colorArray() As String = {"#ff0000", "#A3FF47", "#FF6699", "#993399", "#FFCC66", "#669900", "#666699", "#6699FF", "#006666", "#008F00", "#0000FF"}
    Dim intPosVertical As Integer
    '*** setting graph
    Private strParamGroup As String = ""
    Private dictGroup As Dictionary(Of String, String) = Nothing
    ''' <summary>
    ''' Column captions. Index 0 is a placeholder so that indexes 1 to 6 match grid columns.
    ''' RefreshHeaderTable rewrites entries 3 and 4 with the selected period.
    ''' </summary>
    Private arrColName() As String = {"", "No.", "Symbol", "Prev(3M)", "Last(3M)", "%Chg", "as of Date"}
    Private arrColWidth() As Double = {0, 12, 12, 12, 8, 8, 8}
    ''' <summary>
    ''' An upper bound of 6 gives seven slots, so the indexes match arrColName. SetMinColumnWidth
    ''' fills it, and ResizePictureBox reads it as the floor for each column's width.
    ''' </summary>
    Private arrMinWidthColumn(6) As Double
    ''' <summary>
    ''' One sample text per column. The width of that text in the current font becomes the column's
    ''' minimum width.
    ''' </summary>
    Private arrTextColumn(6) As String
    ''' <summary>
    ''' Graphics object for PictureBox1's window, used only to measure text. GetDC disposes the
    ''' previous one before creating a new one.
    ''' </summary>
    Private gDC As System.Drawing.Graphics
    Private strDragSymbol As String = ""
    Dim FlagGetWs As Boolean
    Dim isGetWSDrag As Boolean
    Dim m_SymbolList As String = ""
    Dim rowRank As Integer = 4
    ''' <summary>
    ''' Holds at most the first five records of a reply. The ranking picture draws one slot for each
    ''' entry.
    ''' </summary>
    Dim dataListSymbol As New ArrayList
    ''' <summary>
    ''' Set after the first reply arrives, whether it succeeded or not. PictureBoxRanking_Paint
    ''' draws nothing before that.
    ''' </summary>
    Public wsIsLoadFinished As Boolean = False
    ''' <summary>
    ''' Makes the first ranking paint apply heightPBRanking to the splitter and the picture box.
    ''' Later paints leave the size the user has set.
    ''' </summary>
    Public isFirstDrawPBRank As Boolean = True
    Public showFacebookBt As Boolean

    ''' <summary>
    ''' Optional lookup from symbol to full name, supplied by the host. When it is Nothing or lacks
    ''' a symbol, that record's FullNameSymbo is not assigned.
    ''' </summary>
    Public dicSymbols As Dictionary(Of String, String) = Nothing
    Private Delegate Sub NewSizeHandler(ByVal RefControl As Object, ByVal Width As Integer, ByVal Height As Integer)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)

    Public Event OpenWith(ByVal Symbol As String)
    Public Event ItemChange()
    Public Event Activated()
    Public Event Disableloading()
    Public Event EnableLoading()
    Public Event Drag(ByVal oSymbol As String, ByVal oColor As Drawing.Color)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)

    ''' <summary>
    ''' drawingRanking sets this to the count of dataListSymbol, and it is the divisor for each
    ''' slot's height.
    ''' </summary>
    Public Property RowRanking As Integer
        Get
            Return rowRank
        End Get
        Set(ByVal value As Integer)
            If rowRank <> value Then
                rowRank = value
            End If
        End Set
    End Property
    Public Property OnOffSymbol() As String

        Get
            Return isOnOrOff
        End Get
        Set(ByVal value As String)
            isOnOrOff = value
        End Set
    End Property

    ''' <summary>
    ''' Setting a non-empty value rebuilds both the group combo and dictGroup. An empty value leaves
    ''' both as they were.
    ''' </summary>
    Public Property ParamGroup As String
        Get
            Return strParamGroup
        End Get
        Set(ByVal value As String)
            strParamGroup = value
            Try
                If strParamGroup <> "" Then
                    cmdSelectGroupType.Items.Clear()
                    If dictGroup Is Nothing Then
                        dictGroup = New Dictionary(Of String, String)
                    Else
                        dictGroup.Clear()
                    End If

                    ' Expected shape: groups separated by '|', each written as
                    ' 'Title#code,name;code,name'. For "A#X,Alpha;Y,Beta" the combo gets the
                    ' heading "-------- A --------" followed by "     Alpha" and "     Beta", and
                    ' dictGroup maps Alpha to X and Beta to Y.
                    Dim arrGroup() As String = strParamGroup.Split("|")
                    Dim arrSubGroup() As String = Nothing
                    Dim arrGGroup() As String = Nothing
                    Dim oValue() As String = Nothing
                    For k As Integer = 0 To UBound(arrGroup)
                        Dim result As String = arrGroup(k)
                        arrSubGroup = result.Split("#")

                        cmdSelectGroupType.Items.Add("-------- " & arrSubGroup(0) & " --------")
                        ' A group without '#', or an entry without ',', throws here or in the loop
                        ' below. The Catch logs the error and keeps whatever was added before the
                        ' bad part.
                        Dim resultGGroup As String = arrSubGroup(1)
                        arrGGroup = resultGGroup.Split(";")
                        For l As Integer = 0 To UBound(arrGGroup)
                            Dim resultOneGroup As String = arrGGroup(l)
                            oValue = resultOneGroup.Split(",")

                            ' Keys are the trimmed display names. A name already seen is skipped,
                            ' so the first code for a name wins and no duplicate combo item
                            ' appears.
                            If Not dictGroup.ContainsKey(oValue(1).Trim) Then
                                dictGroup.Add(oValue(1).Trim, oValue(0))
                                cmdSelectGroupType.Items.Add("     " & oValue(1))
                            End If
                        Next
                    Next
                End If
            Catch ex As Exception
                ' Errors here and in the other methods are logged under the declaring type's name
                ' rather than rethrown, so the caller carries on with whatever state the method
                ' reached.
                AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
            End Try
        End Set
    End Property
    Public Property ParaPermission() As String
        Get
            Return strParamPermission
        End Get
        Set(ByVal value As String)
            strParamPermission = value
        End Set
    End Property

    Public Property ParaSendToWS() As String
        Get
            Return strParamPushGoButtonToWS
        End Get
        Set(ByVal value As String)
            strParamPushGoButtonToWS = value
        End Set
    End Property

    ''' <summary>
    ''' The value is stored and also pushed to the service proxy at once, so it can be set either
    ''' before or after LoadControl.
    ''' </summary>
    Public Property Url() As String
        Get
            Return strUrl
        End Get
        Set(ByVal value As String)
            strUrl = value
            If Not Me.ws Is Nothing Then Me.ws.Url = value
        End Set
    End Property

    ''' <summary>
    ''' Only a real change made after loading triggers work. SetFont pushes the font to the grid,
    ''' SetMinColumnWidth re-measures the sample texts in it, and ResizePictureBox applies the new
    ''' minimums before both picture boxes repaint.
    ''' </summary>
    Public Property FontName() As String
        Get
            Return strFontName
        End Get
        Set(ByVal value As String)
            If strFontName <> value Then
                strFontName = value
                If bLoaded Then
                    SetFont()
                    SetMinColumnWidth()
                    ResizePictureBox()
                    Me.PictureBoxRanking.Refresh()
                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return intFontSize
        End Get
        Set(ByVal value As Integer)
            If intFontSize <> value Then
                intFontSize = value

                If bLoaded Then
                    SetFont()
                    SetMinColumnWidth()
                    ResizePictureBox()
                    Me.PictureBoxRanking.Refresh()
                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property


#Region "setting color table & graph"
    ''' <summary>
    ''' The colour properties below share one pattern: store the value, and once loaded push it into
    ''' the grid's colour matrices and repaint. Before loading, the value is picked up by
    ''' LoadControl or by the next table fill.
    ''' </summary>
    Public Property HeaderBgColor() As System.Drawing.Color
        Get
            Return oHeaderBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oHeaderBgColor <> value Then
                oHeaderBgColor = value
                If bLoaded Then
                    SetHeaderBgColor()
                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property NormalColor() As System.Drawing.Color
        Get
            Return oNormalColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oNormalColor <> value Then
                oNormalColor = value
                If bLoaded Then
                    SetNormalColor()
                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike the neighbouring setters, this one has no equality check, so every assignment made
    ''' after loading reapplies the colour and repaints.
    ''' </summary>
    Public Property BgColumnPerChgColor() As System.Drawing.Color
        Get
            Return oBgPerChgColumnColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            oBgPerChgColumnColor = value
            If bLoaded Then
                SetBgPerChgColor()
                Me.PictureBox1.Refresh()
            End If
        End Set
    End Property
    Public Property UpColor() As System.Drawing.Color
        Get
            Return oUpColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oUpColor <> value Then
                oUpColor = value
                If bLoaded Then
                    setFontUpDownColor()
                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property DownColor() As System.Drawing.Color
        Get
            Return oDownColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oDownColor <> value Then
                oDownColor = value
                If bLoaded Then
                    setFontUpDownColor()
                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property DateColor() As System.Drawing.Color
        Get
            Return oDateColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oDateColor <> value Then
                oDateColor = value
                If bLoaded Then
                    setDateColor()
                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' This setter changes only PictureBoxRanking's BackColor and does not force a repaint.
    ''' </summary>
    Public Property BgTimeLineSymbColor() As System.Drawing.Color
        Get
            Return oBgTimeLineSymbolColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oBgTimeLineSymbolColor <> value Then
                oBgTimeLineSymbolColor = value
                If bLoaded Then
                    SetBgTimeLineSymbolColor()
                End If
            End If
        End Set
    End Property
    Private Sub SetBgTimeLineSymbolColor()
        Me.PictureBoxRanking.BackColor = oBgTimeLineSymbolColor
    End Sub

    ''' <summary>
    ''' Forwards an exception to the host as the SendErrorMsg event, with the text from
    ''' GetErrorLineNumber appended after the message.
    ''' </summary>
    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal ex As Exception)
        RaiseEvent SendErrorMsg(strMethodName, ex.Message & ", " & GetErrorLineNumber(ex))
    End Sub

    Public Property TableRowAColor() As System.Drawing.Color
        Get
            Return oRowAColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oRowAColor <> value Then
                oRowAColor = value
                If bLoaded Then
                    SetRowAColor()
                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Recolours rows whose rowIndex is even. The first data row is 2, so rows 2, 4, 6 and so on
    ''' take oRowAColor, while SetRowBColor handles the odd rows. Only the rows of the current
    ''' records are touched.
    ''' </summary>
    Private Sub SetRowAColor()
        Try
            For i As Integer = 0 To Me.arrayDataInTable.Count - 1
                Dim oSymbol As clsSymbol = Me.arrayDataInTable(i)
                If oSymbol.rowIndex Mod 2 = 0 Then
                    Me.oGridList.BackColorMatrix(oSymbol.rowIndex, 1) = oRowAColor
                    Me.oGridList.BackColorMatrix(oSymbol.rowIndex, 2) = oRowAColor
                    Me.oGridList.BackColorMatrix(oSymbol.rowIndex, 3) = oRowAColor
                    Me.oGridList.BackColorMatrix(oSymbol.rowIndex, 4) = oRowAColor
                    Me.oGridList.BackColorMatrix(oSymbol.rowIndex, 5) = oRowAColor
                    Me.oGridList.BackColorMatrix(oSymbol.rowIndex, 6) = oRowAColor
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    Public Property TableRowBColor() As System.Drawing.Color
        Get
            Return oRowBColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oRowBColor <> value Then
                oRowBColor = value
                If bLoaded Then
                    SetRowBColor()
                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Private Sub SetRowBColor()
        Try
            For i As Integer = 0 To Me.arrayDataInTable.Count - 1
                Dim oSymbol As clsSymbol = Me.arrayDataInTable(i)
                ' rowIndex is always i + 2 and therefore positive, so together these two tests
                ' select the odd rows.
                If oSymbol.rowIndex Mod 2 > 0 Or oSymbol.rowIndex Mod 2 < 0 Then
                    Me.oGridList.BackColorMatrix(oSymbol.rowIndex, 1) = oRowBColor
                    Me.oGridList.BackColorMatrix(oSymbol.rowIndex, 2) = oRowBColor
                    Me.oGridList.BackColorMatrix(oSymbol.rowIndex, 3) = oRowBColor
                    Me.oGridList.BackColorMatrix(oSymbol.rowIndex, 4) = oRowBColor
                    Me.oGridList.BackColorMatrix(oSymbol.rowIndex, 5) = oRowBColor
                    Me.oGridList.BackColorMatrix(oSymbol.rowIndex, 6) = oRowBColor
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies oDateColor to the as-of-date cell of each current record.
    ''' </summary>
    Private Sub setDateColor()
        Try
            For i As Integer = 0 To arrayDataInTable.Count - 1
                Dim oSymbol As clsSymbol = arrayDataInTable.Item(i)
                oGridList.ForeColorMatrix(oSymbol.rowIndex, ReportColumn.AsOfDate) = oDateColor
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Colours only the %Chg caption cell in row 1. Data cells in that column keep their row
    ''' colours.
    ''' </summary>
    Private Sub SetBgPerChgColor()
        Try
            If Not Me.oGridList Is Nothing Then
                Me.oGridList.BackColorMatrix(1, ReportColumn.PercentChange) = oBgPerChgColumnColor
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    ''' <summary>
    ''' The new value is copied into strDragSymbol only when it differs from the old one and the
    ''' control has already loaded.
    ''' </summary>
    Public Property SymbolList() As String
        Get
            Return m_SymbolList
        End Get
        Set(ByVal value As String)
            If m_SymbolList <> value Then
                m_SymbolList = value
                If bLoaded Then
                    strDragSymbol = m_SymbolList
                End If

            End If
        End Set
    End Property
    Public Property KeyAuth() As String
        Get
            Return strKeyAuth
        End Get
        Set(ByVal value As String)
            strKeyAuth = value
        End Set
    End Property

    Public Property GridColor As System.Drawing.Color
        Get
            Return oGridColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oGridColor <> value Then
                oGridColor = value
                If bLoaded Then
                    SetGridColor()
                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The write-only Set* properties pass their settings straight to the service proxy. They do
    ''' nothing while ws is Nothing.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            If Not Me.ws Is Nothing Then Me.ws.Proxy = value
        End Set
    End Property

    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            If Not Me.ws Is Nothing Then Me.ws.Timeout = value
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            If Not Me.ws Is Nothing Then Me.ws.MyKeepAlive = value
        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            If Not Me.ws Is Nothing Then Me.ws.SoapVersion = value
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion() As System.Version
        Set(ByVal value As System.Version)
            If Not Me.ws Is Nothing Then Me.ws.MyHttpVersion = value
        End Set
    End Property

    Public Property FontHeaderColor() As System.Drawing.Color
        Get
            Return oFontHeaderColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oFontHeaderColor <> value Then
                oFontHeaderColor = value
                If bLoaded Then
                    SetFontHeaderColor()

                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property BgColor() As System.Drawing.Color
        Get
            Return oBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oBgColor <> value Then
                oBgColor = value
                If bLoaded Then
                    SetBgColor()

                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

#End Region

#Region "combobox option "

    ''' <summary>
    ''' These properties expose the toolbar combo boxes. The fields are WithEvents, so the Handles
    ''' clauses move to any replacement instance.
    ''' </summary>
    Public Property ComboBoxRankingType() As ToolStripComboBox
        Get
            Return cmbRankingType
        End Get
        Set(ByVal value As ToolStripComboBox)
            cmbRankingType = value
        End Set
    End Property
    Public Property ComboBoxPriodType() As ToolStripComboBox
        Get
            Return cmdPriodType
        End Get
        Set(ByVal value As ToolStripComboBox)
            cmdPriodType = value
        End Set
    End Property
    Public Property ComboBoxSelectGroup() As ToolStripComboBox
        Get
            Return cmdSelectGroupType
        End Get
        Set(ByVal value As ToolStripComboBox)
            cmdSelectGroupType = value
        End Set
    End Property

    ''' <summary>
    ''' initRankingType reads this during LoadControl. Setting it after loading only changes what
    ''' the getter returns, until the next ToolStripButton2 click overwrites it.
    ''' </summary>
    Public Property IndexCmd() As Integer
        Get
            Return intIndexCmd
        End Get
        Set(value As Integer)
            intIndexCmd = value
        End Set
    End Property

    Public Property IndexPriod() As Integer
        Get
            Return intIndexPriod
        End Get
        Set(value As Integer)
            intIndexPriod = value
        End Set
    End Property

    Public Property IndexSelectGroup() As Integer
        Get
            Return intIndexSelectGroup
        End Get
        Set(value As Integer)
            intIndexSelectGroup = value
        End Set
    End Property
    Public Property HeightPictureBoxRanking() As Double
        Get
            Return heightPBRanking
        End Get
        Set(value As Double)
            heightPBRanking = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Applies GridColor to both the outer border and the column borders, and turns the border on.
    ''' </summary>
    Private Sub SetGridColor()
        Try
            Me.oGridList.BorderColor = GridColor
            Me.oGridList.ColumnBorderColor = GridColor
            Me.oGridList.Border = True
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    ''' <summary>
    ''' NormalColor is the colour for zero values in the up/down colouring, so the whole up/down
    ''' pass is redone.
    ''' </summary>
    Private Sub SetNormalColor()
        Try

            setFontUpDownColor()
            Me.PictureBox1.Refresh()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Paints the control, the grid and PictureBox1 with the same background colour.
    ''' </summary>
    Private Sub SetBgColor()
        Try
            Me.BackColor = BgColor

            Me.oGridList.BackColor = BgColor
            Me.PictureBox1.BackColor = BgColor
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the caption text colour for columns 1 to 6 of row 1.
    ''' </summary>
    Private Sub SetFontHeaderColor()
        Try
            For i As Integer = 1 To UBound(arrColName)
                Me.oGridList.ForeColorMatrix(1, i) = FontHeaderColor
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try

    End Sub
    ''' <summary>
    ''' Header row 1 gets HeaderBgColor, except the %Chg caption, which keeps oBgPerChgColumnColor.
    ''' This way the two colour setters do not overwrite each other.
    ''' </summary>
    Private Sub SetHeaderBgColor()
        Try
            For i As Integer = 1 To UBound(arrColName)
                If i <> ReportColumn.PercentChange Then
                    Me.oGridList.BackColorMatrix(1, i) = HeaderBgColor
                Else
                    Me.oGridList.BackColorMatrix(1, ReportColumn.PercentChange) = oBgPerChgColumnColor
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Turns the three combo selections into strParamPushGoButtonToWS and starts a request. If
    ''' dictGroup was never created, because ParamGroup was never given a non-empty value, the
    ''' lookup throws, the error is logged and nothing is sent.
    ''' </summary>
    Private Sub SendDataComboBoxToWS()
        Try
            Dim oItemRankingType As clsRankingType = Me.cmbRankingType.SelectedItem
            Dim oItemCmdPriodType As String = Me.cmdPriodType.SelectedItem
            Dim oItemCmdSelectGroupType As String = Me.cmdSelectGroupType.SelectedItem
            Dim oValue As String = ""
            ' Group items are stored with leading spaces, so trimming recovers the dictGroup key.
            ' A heading such as "-------- A --------" loses its dashes in the second test and maps
            ' only if a group named "A" exists. Any other item falls back to "SET".
            If dictGroup.ContainsKey(oItemCmdSelectGroupType.Trim) Then
                oValue = dictGroup.Item(oItemCmdSelectGroupType.Trim)
            ElseIf dictGroup.ContainsKey(oItemCmdSelectGroupType.Trim.Replace("-", "").Trim) Then
                oValue = dictGroup.Item(oItemCmdSelectGroupType.Trim.Replace("-", "").Trim)
            Else
                oValue = "SET"
            End If
            ' VB treats Nothing as an empty string when comparing strings, so both tests reject
            ' only an empty code, such as one from an entry written ",Alpha".
            If oValue <> "" And oValue <> Nothing Then
                ' With ranking value "R", period "3M" and code "X", this builds "R|3M|X".
                strParamPushGoButtonToWS = oItemRankingType.Value & "|" & oItemCmdPriodType & "|" & oValue
                GetWebService()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    Private Sub SetFont()
        Try
            Me.oGridList.FontName = FontName
            Me.oGridList.FontSize = FontSize
            strFontName = FontName
            intFontSize = FontSize
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs its body only once, and the order of steps matters. The drawing context comes before
    ''' any text measuring, the combo boxes are filled before the first request reads them, and the
    ''' grid columns exist before the header and colour calls address them.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If Not bLoaded Then
                If showFacebookBt Then
                    ToolStripButton3.Enabled = True
                Else
                    ToolStripButton3.Enabled = False
                End If
                ' GetDC must come before SetMinColumnWidth, which measures text with gDC.
                GetDC()
                ' Fills the combo boxes and selects their items; SendDataComboBoxToWS reads those
                ' selections below.
                initRankingType()
                SetGridColor()
                SetBgColor()
                SetFont()

                ' Adds the six columns; the header and colour calls that follow address cells in
                ' these columns.
                DrawTable()

                SetHeaderBgColor()
                SetBgPerChgColor()
                ' The sample texts must be in place before SetMinColumnWidth measures them.
                SetArrTextColWidth()
                SetMinColumnWidth()
                ' Flips the on/off state once, so the value given to OnOffSymbol before loading
                ' ends up inverted. The default "False" ends showing "On", with Panel1 visible.
                setClickOnOff()
                SetFontHeaderColor()

                ' Starts the first asynchronous request. The grid is filled later in
                ' ws_ReturnValueCompleted, so arrayDataInTable is normally still empty for the
                ' colour calls below.
                SendDataComboBoxToWS()
                SetFont()
                SetBgTimeLineSymbolColor()
                setDateColor()
                SetNormalColor()
                If Me.arrayDataInTable.Count <> 0 Then
                    setFontUpDownColor()
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        Finally
            ' This runs even when a step above threw, so a failed load is still marked as loaded
            ' and is not retried.
            bLoaded = True
            Me.PictureBox1.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Each column starts at an equal share of PictureBox1's width, e.g. 600 px / 6 = 100 px.
    ''' ResizePictureBox later adjusts the widths for the scroll bar and the minimums. This method
    ''' also links the grid to PictureBox1 and turns off column swapping, resizing, sorting and row
    ''' selection.
    ''' </summary>
    Private Sub DrawTable()
        Try
            Dim strColNameCaption As String = ""
            For i As Integer = 1 To UBound(arrColName)
                strColNameCaption = arrColName(i)
                oGridList.AddColumn(strColNameCaption, Math.Round(Me.PictureBox1.Width / (arrColName.Length - 1)))
                oGridList.InitialEditColumn(strColNameCaption, Math.Round(Me.PictureBox1.Width / (arrColName.Length - 1)), -1)
                Me.oGridList.TextAlignMatrix(0, i) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.AlignCenter
                Me.oGridList.FontBoldMatrix(0, i) = True
            Next

            oGridList.PictureBox = Me.PictureBox1 'Link control picturebox
            oGridList.ColumnHeaderVisible = True 'Show column header
            oGridList.CanSwapColumn = False 'Can text in column swap to other column or not?
            oGridList.CanResizeColumn = False 'Can resize column by mouse ?
            oGridList.CanSortByColumn = False 'Can sort by column ?
            oGridList.ColumnBorder3D = Border3DStyle.Adjust
            oGridList.CanSelectionRow = False
            oGridList.AutoScrollBar = True
            ' Data starts at grid row 2, which matches rowIndex = i + 2 in the reply handler and
            ' the row used for the "Loading..." text.
            oGridList.StepFirstRow = 2
            oGridList.StepFirstCol = 1
            Dim scrollbar As New System.Windows.Forms.HScrollBar
            scrollbar.Location = New System.Drawing.Point(10, 200)
            scrollbar.Size = New System.Drawing.Size(175, 15)
            scrollbar.Value = 50
            Me.Controls.Add(scrollbar)


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    Private Sub ucFundamantalRanking_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the designer controls, then the record list, the grid and the service proxy.
    ''' Assigning the WithEvents ws field connects ws_ReturnValueCompleted. The instance is also
    ''' stored in mdlMain.frmMainRef.
    ''' </summary>
    Public Sub New()

        Try
            mdlMain.frmMainRef = Me
            InitializeComponent()
            arrayDataInTable = New List(Of clsSymbol)
            oGridList = New TorneRel.Libraries.StockGridView.StockGridList
            ws = New TorneRel.Libraries.WebService.wsRef.Service
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes arrColName's captions into row 1, which makes period changes from RefreshHeaderTable
    ''' visible.
    ''' </summary>
    Private Sub ChangeTextHeaderTable()
        Try
            Dim strColNameCaption As String = ""
            For i As Integer = 1 To UBound(arrColName)
                strColNameCaption = arrColName(i)
                Me.oGridList.TextMatrix(1, i) = strColNameCaption
            Next
        Catch ex As System.Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one row and merges its first cell across all six columns to show centred placeholder
    ''' text. SetNothingDataInTable later reuses this same row 2.
    ''' </summary>
    Private Sub SetTextLoading()
        Try
            Me.oGridList.AddItem("")
            Me.oGridList.MergeColumnMatrix(2, 1) = UBound(Me.arrColName)
            Me.oGridList.TextAlignMatrix(2, 1) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.AlignCenter
            Me.oGridList.BackColorMatrix(2, 1) = BgColor
            Me.oGridList.TextMatrix(2, 1) = "Loading..."
            Me.oGridList.ForeColorMatrix(2, 1) = NormalColor
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds no row of its own; it overwrites row 2, which SetTextLoading creates in GetWebService
    ''' before every request.
    ''' </summary>
    Private Sub SetNothingDataInTable()
        Try

            Me.oGridList.MergeColumnMatrix(2, 1) = UBound(Me.arrColName)
            Me.oGridList.TextAlignMatrix(2, 1) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.AlignCenter
            Me.oGridList.BackColorMatrix(2, 1) = BgColor
            Me.oGridList.TextMatrix(2, 1) = "No Data"
            Me.oGridList.ForeColorMatrix(2, 1) = NormalColor
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' With period "3M" the captions become "Prev(3M)" and "Last(3M)". The toolbar stays disabled
    ''' until the Finally of the reply handler re-enables it, so the selections cannot change while
    ''' a request is in flight.
    ''' </summary>
    Private Sub RefreshHeaderTable()
        Try
            Dim txt As String = "Prev(" & Me.cmdPriodType.SelectedItem & ")"
            Dim txt1 As String = "Last(" & Me.cmdPriodType.SelectedItem & ")"
            arrColName(3) = txt
            arrColName(4) = txt1
            ChangeTextHeaderTable()
            SetTextLoading()
            ToolStrip1.Enabled = False
            Me.PictureBox1.Refresh()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' bGetWS allows only one request to be outstanding, and the Finally of ws_ReturnValueCompleted
    ''' clears it. The top-five list is emptied before the call, so once a first reply has arrived
    ''' the ranking picture repaints as just its background while waiting.
    ''' </summary>
    Private Sub GetWebService()
        If bGetWS Then Exit Sub
        bGetWS = True
        Try
            RaiseEvent EnableLoading()
            RefreshHeaderTable()
            dataListSymbol.Clear()
            PictureBoxRanking.Refresh()
            ' The call returns at once, and the result arrives through ReturnValueCompleted.
            ws.ReturnValueAsync(KeyAuth, "0124", strParamPushGoButtonToWS)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    ''' <summary>
    ''' ParaPermission is split on '|' into ranking types, each written as
    ''' 'value,name#period,period'. For "R,Name1#3M,6M" one item gets Value "R", Name "Name1" and
    ''' the periods 3M and 6M.
    ''' </summary>
    Private Sub initRankingType()
        Try
            cmbRankingType.Items.Clear()
            cmdPriodType.Items.Clear()

            Dim arrRankingType() As String = strParamPermission.Split("|")

            Dim arrSubRankingType() As String = Nothing
            Dim arrPeroids() As String = Nothing


            For i As Integer = 0 To UBound(arrRankingType)
                Dim oItemRankingType As clsRankingType = New clsRankingType
                Dim result As String = arrRankingType(i)
                ' An entry without '#', or without ',' before it, throws here. The Catch logs the
                ' error, and the lists stay as they were built up to that point.
                arrSubRankingType = result.Split("#")

                Dim resultPeroids As String = arrSubRankingType(0)

                arrPeroids = resultPeroids.Split(",")

                oItemRankingType.Name = arrPeroids(1)
                oItemRankingType.Value = arrPeroids(0)

                Dim resultValue As String = arrSubRankingType(1)
                arrPeroids = resultValue.Split(",")

                For j As Integer = 0 To UBound(arrPeroids)
                    oItemRankingType.Peroids.Add(arrPeroids(j))
                Next

                cmbRankingType.Items.Add(oItemRankingType)
            Next

            ' Setting SelectedIndex raises cmbRankingType_SelectedIndexChanged, but that handler
            ' does nothing before bLoaded is set. That is why the period list is filled here
            ' instead.
            If intIndexCmd > 0 Then
                cmbRankingType.SelectedIndex = intIndexCmd
            Else
                cmbRankingType.SelectedIndex = 0
            End If

            cmdPriodType.Items.Clear()

            Dim oItemRT As clsRankingType = Me.cmbRankingType.SelectedItem

            For Each Peroids As String In oItemRT.Peroids
                cmdPriodType.Items.Add(Peroids)
            Next

            If intIndexPriod > 0 Then
                cmdPriodType.SelectedIndex = intIndexPriod
            Else
                cmdPriodType.SelectedIndex = 0
            End If

            ' A saved index beyond the end of the group list throws and falls back to the first
            ' item, which is normally a heading. If the group list is empty, the fallback throws
            ' as well, and the outer Catch skips the height default below.
            If intIndexSelectGroup > 0 Then
                Try
                    cmdSelectGroupType.SelectedIndex = intIndexSelectGroup
                Catch ex As Exception
                    cmdSelectGroupType.SelectedIndex = 0
                End Try
            Else
                cmdSelectGroupType.SelectedIndex = 0
            End If

            ' A height of 0 or less becomes 250 pixels.
            If heightPBRanking > 0 Then
                heightPBRanking = heightPBRanking
            Else
                heightPBRanking = 250
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the asynchronous reply. Every outcome ends in the Finally, which unlocks the toolbar
    ''' and releases the request guard.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Dim strReturn As String = ""
        Dim Returns() As String = Nothing

        Try
            Try
                ' Reading Result throws when the call failed. Such a failure, or a reply whose
                ' text before the first ':' is "WS_ERROR", is treated as empty and shown as "No
                ' Data".
                strReturn = e.Result
                Dim arrStrReturn() As String = strReturn.Split(":")
                If arrStrReturn(0) = "WS_ERROR" Then
                    strReturn = ""
                End If
            Catch ex As Exception
                strReturn = ""
            End Try

            If strReturn <> "" Then
                ' Records are separated by '|' and fields by ';', in this order: symbol, first
                ' value, last value, change, percent change, date.
                Returns = Split(strReturn, "|", , vbTextCompare)

                Me.arrayDataInTable.Clear()
                Dim arr() As String = Nothing
                dataListSymbol.Clear()
                For i As Integer = 0 To UBound(Returns)
                    ' A record with fewer than six fields throws on the lines below. The Catch
                    ' logs the error, the grid keeps its "Loading..." row, and the Finally still
                    ' clears bGetWS and re-enables the toolbar.
                    arr = Split(Returns(i), ";", , vbTextCompare)
                    Dim oSymbol As New clsSymbol
                    oSymbol.Symbol = arr(0)
                    oSymbol.NetProfitFirst = arr(1)
                    oSymbol.NetProfitLast = arr(2)
                    oSymbol.Chg = arr(3)
                    oSymbol.PerChg = arr(4)
                    oSymbol.DateOf = arr(5)
                    ' Record 0 goes to grid row 2, record 1 to row 3, and so on.
                    oSymbol.rowIndex = i + 2
                    If Not dicSymbols Is Nothing Then
                        If dicSymbols.ContainsKey(oSymbol.Symbol) Then oSymbol.FullNameSymbo = dicSymbols.Item(oSymbol.Symbol)
                    End If

                    ' Only records 0 to 4 feed the ranking picture; the grid shows all records.
                    If i >= 0 And i < 5 Then
                        dataListSymbol.Add(oSymbol)
                    End If
                    Me.arrayDataInTable.Add(oSymbol)
                Next

                ' Removes the placeholder row, then rows are added back in record order so that
                ' row numbers match rowIndex.
                oGridList.RemoveAllItem()
                SetDataInTable()
            Else
                SetNothingDataInTable()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        Finally
            ' Marks the first reply as done so the ranking picture may paint, releases the guard,
            ' re-enables the toolbar and notifies the host.
            Me.wsIsLoadFinished = True
            PictureBoxRanking.Refresh()
            bGetWS = False
            ToolStrip1.Enabled = True
            Me.PictureBox1.Refresh()
            RaiseEvent Disableloading()
            RaiseEvent ItemChange()
        End Try
    End Sub

    ''' <summary>
    ''' Parses hex pairs after removing '#'. For example, "#102030" gives red 16, green 32 and blue
    ''' 48.
    ''' </summary>
    Public Function ConvertToRbg(ByVal HexColor As String) As System.Drawing.Color
        'converts a hex color to your UI objects
        HexColor = Replace(HexColor, "#", "")

        Dim redColor As String = Val("&H" & Mid(HexColor, 1, 2))
        Dim greenColor As String = Val("&H" & Mid(HexColor, 3, 2))
        Dim blueColor As String = Val("&H" & Mid(HexColor, 5, 2))
        Return System.Drawing.Color.FromArgb(CInt(redColor), CInt(greenColor), CInt(blueColor))

    End Function
    Private Sub SortGraph()
        Try
            Me.oGridList.RemoveAllItem()
            Dim oSymbol As New clsSymbol
            Dim x As Integer = 0
            Dim isLessThanTen As Boolean = True
            Dim i As Integer = 9
            Do
                If Me.arrayDataInTable.Count < 10 And isLessThanTen = True Then
                    i = Me.arrayDataInTable.Count - 1
                    isLessThanTen = False
                End If
                oSymbol = Me.arrayDataInTable.Item(i)
                Dim oDataPoint As New System.Windows.Forms.DataVisualization.Charting.DataPoint(x, oSymbol.PerChg)
                oDataPoint.AxisLabel = oSymbol.Symbol
                oDataPoint.Label = oSymbol.PerChg.ToString("#,##0.00")
                oDataPoint.Color = System.Drawing.ColorTranslator.FromHtml(colorArray(i))
                x += 1
                i -= 1
            Loop Until i < 0
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Rows are added in list order, so the grid row count keeps pace with rowIndex. A zero value
    ''' displays "N/A", as does NaN. "#,##0.#0" shows 1234.5 as "1,234.50".
    ''' </summary>
    Private Sub SetDataInTable()
        Try
            For i As Integer = 0 To Me.arrayDataInTable.Count - 1
                Dim oSymbol As clsSymbol = Me.arrayDataInTable(i)
                Me.oGridList.AddItem("")

                ' Even rows take oRowAColor and odd rows take oRowBColor, the same split that
                ' SetRowAColor and SetRowBColor apply later.
                If oSymbol.rowIndex Mod 2 = 0 Then
                    Me.oGridList.BackColorMatrix(oSymbol.rowIndex, 1) = oRowAColor
                    Me.oGridList.BackColorMatrix(oSymbol.rowIndex, 2) = oRowAColor
                    Me.oGridList.BackColorMatrix(oSymbol.rowIndex, 3) = oRowAColor
                    Me.oGridList.BackColorMatrix(oSymbol.rowIndex, 4) = oRowAColor
                    Me.oGridList.BackColorMatrix(oSymbol.rowIndex, 5) = oRowAColor
                    Me.oGridList.BackColorMatrix(oSymbol.rowIndex, 6) = oRowAColor
                Else
                    Me.oGridList.BackColorMatrix(oSymbol.rowIndex, 1) = oRowBColor
                    Me.oGridList.BackColorMatrix(oSymbol.rowIndex, 2) = oRowBColor
                    Me.oGridList.BackColorMatrix(oSymbol.rowIndex, 3) = oRowBColor
                    Me.oGridList.BackColorMatrix(oSymbol.rowIndex, 4) = oRowBColor
                    Me.oGridList.BackColorMatrix(oSymbol.rowIndex, 5) = oRowBColor
                    Me.oGridList.BackColorMatrix(oSymbol.rowIndex, 6) = oRowBColor
                End If
                ' The displayed number is rowIndex - 1, so grid row 2 shows " 1". The leading
                ' space pads the cell.
                Me.oGridList.TextMatrix(oSymbol.rowIndex, ReportColumn.Number) = " " & (oSymbol.rowIndex - 1).ToString("#,##0")
                ' The symbol text carries a leading space, which PictureBox1_MouseDown trims
                ' before raising Drag.
                Me.oGridList.TextMatrix(oSymbol.rowIndex, ReportColumn.Symbol) = " " & oSymbol.Symbol

                If oSymbol.NetProfitFirst = 0 Then
                    Me.oGridList.TextMatrix(oSymbol.rowIndex, ReportColumn.Prev) = "N/A"
                ElseIf Double.IsNaN(oSymbol.NetProfitFirst) Then
                    Me.oGridList.TextMatrix(oSymbol.rowIndex, ReportColumn.Prev) = "N/A"
                Else
                    Me.oGridList.TextMatrix(oSymbol.rowIndex, ReportColumn.Prev) = oSymbol.NetProfitFirst.ToString("#,##0.#0")
                End If


                If oSymbol.NetProfitLast = 0 Then
                    Me.oGridList.TextMatrix(oSymbol.rowIndex, ReportColumn.Last) = "N/A"
                ElseIf Double.IsNaN(oSymbol.NetProfitLast) Then
                    Me.oGridList.TextMatrix(oSymbol.rowIndex, ReportColumn.Last) = "N/A"
                Else
                    Me.oGridList.TextMatrix(oSymbol.rowIndex, ReportColumn.Last) = oSymbol.NetProfitLast.ToString("##,##0.#0")
                End If


                If oSymbol.PerChg = 0 Then
                    Me.oGridList.TextMatrix(oSymbol.rowIndex, ReportColumn.PercentChange) = "N/A"
                ElseIf Double.IsNaN(oSymbol.PerChg) Then
                    Me.oGridList.TextMatrix(oSymbol.rowIndex, ReportColumn.PercentChange) = "N/A"
                Else
                    Me.oGridList.TextMatrix(oSymbol.rowIndex, ReportColumn.PercentChange) = oSymbol.PerChg.ToString("#,##0.#0")
                End If


                Me.oGridList.TextMatrix(oSymbol.rowIndex, ReportColumn.AsOfDate) = oSymbol.DateOf

                ' When both values are non-zero and the change is not NaN, the percent cell is
                ' written again. A zero change then shows as 0.00 rather than "N/A".
                If Not oSymbol.NetProfitFirst = 0 And Not oSymbol.NetProfitLast = 0 And Not Double.IsNaN(oSymbol.PerChg) Then
                    Me.oGridList.TextMatrix(oSymbol.rowIndex, ReportColumn.PercentChange) = oSymbol.PerChg.ToString("#,##0.#0")
                End If
                Me.oGridList.TextAlignMatrix(oSymbol.rowIndex, ReportColumn.Number) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.AlignCenter
                Me.oGridList.TextAlignMatrix(oSymbol.rowIndex, ReportColumn.Symbol) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.AlignLeft
                Me.oGridList.TextAlignMatrix(oSymbol.rowIndex, ReportColumn.Prev) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.AlignRight
                Me.oGridList.TextAlignMatrix(oSymbol.rowIndex, ReportColumn.Last) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.AlignRight
                Me.oGridList.TextAlignMatrix(oSymbol.rowIndex, ReportColumn.PercentChange) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.AlignRight
                Me.oGridList.TextAlignMatrix(oSymbol.rowIndex, ReportColumn.AsOfDate) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.AlignRight

                ' Sets the date colour for this row now; setDateColor reapplies it when DateColor
                ' changes later.
                Me.oGridList.ForeColorMatrix(oSymbol.rowIndex, ReportColumn.AsOfDate) = oDateColor

            Next
            ' The colours follow the sign of each value, so this must run after all the rows
            ' exist.
            setFontUpDownColor()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Empties both the record list and the grid rows, then repaints, before a new request is sent.
    ''' </summary>
    Private Sub ClearTable()
        Try
            arrayDataInTable.Clear()
            oGridList.RemoveAllItem()
            PictureBox1.Refresh()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Each column gets an equal share of PictureBox1's width minus the vertical scroll bar, raised
    ''' to the column's minimum width. For example, (606 - 18) / 6 = 98, and a column whose minimum
    ''' is 105 gets 105. GetDC is called first so that the measuring context matches the current
    ''' window.
    ''' </summary>
    Private Sub ResizePictureBox()
        Try
            GetDC()
            Dim sizeCol As Double
            For i As Integer = 1 To UBound(Me.arrColName)

                sizeCol = Math.Round((Me.PictureBox1.Width - oGridList.VScorllBar.Width) / (Me.arrColName.Length - 1))
                If sizeCol < arrMinWidthColumn(i) Then
                    sizeCol = arrMinWidthColumn(i)

                End If
                Me.oGridList.ColumnWidth(i) = sizeCol
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Raises Activated on every press, then maps the click to a grid cell.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Try

            RaiseEvent Activated()
            PictureBox1.Focus()

            ' Clicks are ignored while a request is pending.
            If Me.oGridList Is Nothing OrElse bGetWS Then Exit Sub
            If Me.oGridList.OnMouseDown(e.X, e.Y) Then
                Dim intRow, intCol As Integer
                intRow = Me.oGridList.RowSel
                intCol = Me.oGridList.ColSel
                ' A right click raises OpenWith with the clicked row's symbol text, still
                ' untrimmed. It raises OpenWith with an empty string on the caption row or on a
                ' blank cell.
                If e.Button = MouseButtons.Right Then
                    If Not Me.oGridList Is Nothing AndAlso Me.oGridList.TextMatrix(intRow, ReportColumn.Symbol) <> "" And intRow <> 1 Then
                        RaiseEvent OpenWith(Me.oGridList.TextMatrix(intRow, ReportColumn.Symbol))
                    Else
                        RaiseEvent OpenWith("")
                    End If
                End If

                ' Row 1 is the caption row; only data rows continue to the drag check.
                If intRow < 2 Then Exit Sub

                If intCol = ReportColumn.Symbol Then
                    If e.Button = MouseButtons.Left Then
                        If Not (Me.oGridList Is Nothing) Then
                            If Me.oGridList.TextMatrix(intRow, intCol) <> "" Then
                                ' A cell reading exactly "Enter" raises nothing.
                                If oGridList.TextMatrix(intRow, intCol) = "Enter" Then
                                    'nothing
                                Else
                                    ' Drag carries the trimmed symbol and the cell's current text
                                    ' colour, which setFontUpDownColor chose from the sign of the
                                    ' percent change.
                                    RaiseEvent Drag(Me.oGridList.TextMatrix(intRow, intCol).Trim, oGridList.ForeColorMatrix(intRow, intCol))
                                End If
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    ''' <summary>
    ''' After loading, a resize re-measures the minimum widths and recomputes the column widths;
    ''' before loading it does nothing.
    ''' </summary>
    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        Try

            If bLoaded Then
                SetMinColumnWidth()
                ResizePictureBox()
                PictureBox1.Refresh()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only after loading, this rebuilds the period list from the chosen ranking type and selects
    ''' its first period. No request is sent until ToolStripButton2 is clicked.
    ''' </summary>
    Private Sub cmbRankingType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRankingType.SelectedIndexChanged
        Try
            If bLoaded Then
                Dim oRankingType As clsRankingType = Me.cmbRankingType.SelectedItem

                Me.cmdPriodType.Items.Clear()
                For Each Peroids As String In oRankingType.Peroids
                    Me.cmdPriodType.Items.Add(Peroids)
                Next
                Me.cmdPriodType.SelectedIndex = 0
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the three selections so the host can read them through the Index properties, clears
    ''' the old rows, then sends a new request.
    ''' </summary>
    Private Sub ToolStripButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        Try
            intIndexCmd = Me.cmbRankingType.SelectedIndex
            intIndexPriod = Me.cmdPriodType.SelectedIndex
            intIndexSelectGroup = Me.cmdSelectGroupType.SelectedIndex
            ClearTable()
            SendDataComboBoxToWS()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Wheel events on the control are forwarded to the grid for scrolling.
    ''' </summary>
    Private Sub ucFundamantalRanking_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        oGridList.OnMouseWheel(sender, e)
    End Sub
    Private Sub Chart1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Try
            RaiseEvent Activated()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Index 0 is not read by SetMinColumnWidth, which starts at column 1.
    ''' </summary>
    Private Sub SetArrTextColWidth()
        Try
            arrTextColumn(0) = "x"
            arrTextColumn(1) = "1000"
            arrTextColumn(2) = "CHARAN-F"
            arrTextColumn(3) = "00,000.00"
            arrTextColumn(4) = "00,000.00"
            arrTextColumn(5) = "000,000.00"
            arrTextColumn(6) = "__2015-03-01_"
        Catch ex As System.Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Recreates gDC from PictureBox1's handle. Callers that measure text run it first, as
    ''' ResizePictureBox and LoadControl do.
    ''' </summary>
    Public Sub GetDC()
        If Not gDC Is Nothing Then gDC.Dispose()
        gDC = System.Drawing.Graphics.FromHwnd(Me.PictureBox1.Handle)
    End Sub
    ''' <summary>
    ''' Each column's minimum is the rounded width of its sample text in strFontName at intFontSize;
    ''' for example, a sample measuring 87.6 px gives 88. The Finally disposes the font.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Dim strSize As System.Drawing.SizeF
        Dim oFont As New System.Drawing.Font(strFontName, intFontSize)
        Try
            For ColOfFloat As Byte = 1 To arrColName.Length - 1
                strSize = gDC.MeasureString(arrTextColumn(ColOfFloat), oFont)
                arrMinWidthColumn(ColOfFloat) = Math.Round(strSize.Width)
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        Finally
            oFont.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Each click flips the on/off state.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        setClickOnOff()
    End Sub
    ''' <summary>
    ''' Flips between two states. "True" becomes Off: red text, Panel1 collapsed and the share
    ''' button disabled. Anything else becomes On: green text, Panel1 shown, and the share button
    ''' enabled only when showFacebookBt is set. ItemChange tells the host about the change.
    ''' </summary>
    Private Sub setClickOnOff()
        Try
            If isOnOrOff = "True" Then
                ToolStripButton1.Text = "Off"
                ToolStripButton1.ForeColor = System.Drawing.Color.Red
                Me.OnOffSymbol = "False"
                If showFacebookBt Then
                    ToolStripButton3.Enabled = False
                End If
                SplitContainer1.Panel1Collapsed = True
            Else
                ToolStripButton1.Text = "On"
                ToolStripButton1.ForeColor = System.Drawing.Color.Green
                Me.OnOffSymbol = "True"
                If showFacebookBt Then
                    ToolStripButton3.Enabled = True
                End If
                SplitContainer1.Panel1Collapsed = False
            End If
            isOnOrOff = OnOffSymbol
            RaiseEvent ItemChange()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Paints the ranking picture: a hatched background, a two-line title, a vertical centre line,
    ''' and one slot per record in dataListSymbol. Each slot has a numbered circle on the line and
    ''' the symbol with its full name on alternating sides. Called only from
    ''' PictureBoxRanking_Paint, after the first reply.
    ''' </summary>
    Private Sub drawingRanking(ByVal e As Graphics)
        Try
            ' Applies the stored height once, so later paints keep whatever size the splitter
            ' gives.
            If isFirstDrawPBRank Then
                SplitContainer1.SplitterDistance = Me.heightPBRanking
                Me.PictureBoxRanking.Height = Me.heightPBRanking
                isFirstDrawPBRank = False
            End If

            Dim oGraphic As System.Drawing.Graphics = e
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '              SET COLOR 
            Dim strColorFloor As String = "#7bc142"
            Dim BorderLine As New Drawing.ColorConverter
            Dim Floor As Color
            Floor = CType(BorderLine.ConvertFromString(strColorFloor), Drawing.Color)
            Dim penCircle3 As New Pen(Floor, 3)
            Dim penCircle2 As New Pen(Floor, 2)
            Dim brushFillColor As New SolidBrush(Floor)
            penCircle3.EndCap = Drawing2D.LineCap.RoundAnchor

            Dim strColorFromBorder As String = "#343434"
            Dim BorderFontColor As New Drawing.ColorConverter
            Dim colorBorderLine As Color
            colorBorderLine = CType(BorderFontColor.ConvertFromString(strColorFromBorder), Drawing.Color)
            Dim pnBorderLine As New Pen(colorBorderLine, 3)

            Dim strColorFromFont As String = "#878787"
            Dim BackColorFont As New Drawing.ColorConverter
            Dim ColorBackFont As Color
            ColorBackFont = CType(BackColorFont.ConvertFromString(strColorFromFont), Drawing.Color)
            Dim brushBackFont As New SolidBrush(ColorBackFont)

            Dim strColorFromBgRect As String = "#ffffff"
            Dim BackColorRect As New Drawing.ColorConverter
            Dim ColorBackRect As Color
            ColorBackRect = CType(BackColorRect.ConvertFromString(strColorFromBgRect), Drawing.Color)
            Dim brushBackRect As New SolidBrush(ColorBackRect)

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '             SMOOTH 
            oGraphic.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            oGraphic.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
            oGraphic.CompositingQuality = Drawing2D.CompositingQuality.HighQuality

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '           SET HATCH  color BgColor 
            Dim strColorHat As String = "#161616"
            Dim oConverterHatch As New Drawing.ColorConverter
            Dim oColor As Color
            oColor = CType(oConverterHatch.ConvertFromString(strColorHat), Drawing.Color)
            Dim patternBrush As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.WideUpwardDiagonal, oColor)
            ' The hatch covers the whole picture box, including when there are no records.
            oGraphic.FillRectangle(patternBrush, New System.Drawing.Rectangle(0, 0, PictureBoxRanking.Width, PictureBoxRanking.Height))

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            RowRanking = dataListSymbol.Count
            ' With no records, only the hatched background is drawn. The pens and brushes are
            ' disposed before exiting, and the Finally still records the height.
            If RowRanking = 0 Then
                DisposeAll(penCircle3, penCircle2, brushFillColor, pnBorderLine, brushBackFont, brushBackRect, patternBrush)
                Exit Sub
            End If
            Dim heightRectangle As Integer
            ' heightRectangle is an Integer, so the division result is rounded on assignment.
            heightRectangle = (PictureBoxRanking.Height - 5) / RowRanking

            Dim beforeFontSize As Object
            Dim topSymbolFontSize As Object
            Dim bottomFontSize As Object
            Dim valueNumberFont As Object

            ' Each font starts three or five points above the control's font size, and calFontSize
            ' shrinks it until four characters fit in half a slot. The results are held as Object
            ' and disposed at the end through DisposeAll.
            beforeFontSize = calFontSize(New Font(strFontName, intFontSize + 3, FontStyle.Regular), heightRectangle, oGraphic)
            topSymbolFontSize = calFontSize(New Font(strFontName, intFontSize + 5, FontStyle.Bold), heightRectangle, oGraphic)
            bottomFontSize = calFontSize(New Font(strFontName, intFontSize + 3, FontStyle.Regular), heightRectangle, oGraphic)
            valueNumberFont = calFontSize(New Font(strFontName, intFontSize + 3, FontStyle.Bold), heightRectangle, oGraphic)

            Dim sizeFundamental As New Drawing.SizeF
            Dim sizeRanking As New Drawing.SizeF

            sizeFundamental = oGraphic.MeasureString("Fundamental", topSymbolFontSize)
            sizeRanking = oGraphic.MeasureString("Ranking", valueNumberFont)

            ' "Fundamental" is centred horizontally. "Ranking" starts a quarter of the first
            ' title's width further right, on the line below it.
            oGraphic.DrawString("Fundamental", topSymbolFontSize, brushFillColor, New PointF(Math.Round(PictureBoxRanking.Width / 2) - Math.Round(sizeFundamental.Width / 2), 0))
            oGraphic.DrawString("Ranking", valueNumberFont, brushBackRect, New PointF(Math.Round(PictureBoxRanking.Width / 2) - Math.Round(sizeFundamental.Width / 2) + sizeFundamental.Width / 4, 0 + sizeFundamental.Height))

            ' The slot height is recomputed below the two titles. For example, a height of 250
            ' with title heights of 20 and 15 and five records gives (250 - 5 - 20 - 15) / 5 = 42.
            heightRectangle = (PictureBoxRanking.Height - 5 - sizeFundamental.Height - sizeRanking.Height) / RowRanking

            Dim oWidthRectangleForFont As Integer = heightRectangle * 0.5
            ' The centre line runs from just below the titles to the bottom of the picture box.
            oGraphic.DrawLine(pnBorderLine, CSng(Math.Round(PictureBoxRanking.Width / 2)), CSng(Math.Round(sizeFundamental.Height) + sizeRanking.Height), CSng(Math.Round(PictureBoxRanking.Width / 2)), PictureBoxRanking.Height)

            Dim locationSymbolLeft As Integer = 0
            Dim locationSymbolTop As Integer = 0
            Dim locationTextNameLeft As Integer = 0
            Dim locationTextNameTop As Integer = 0
            Dim oLocation As New PointF

            Dim FollowingFont As Integer
            ' Slot i is centred at heightRectangle × (i + 1) − heightRectangle / 2 below the
            ' titles. With a 42 px slot, the third record (i = 2) is centred at 126 − 21 = 105 px.
            For i As Integer = 0 To RowRanking - 1
                Dim oSymbol As clsSymbol = dataListSymbol.Item(i)
                Dim SizeSymbol As New Drawing.SizeF
                Dim sizeFullNameSymbol As New Drawing.SizeF
                SizeSymbol = oGraphic.MeasureString(oSymbol.Symbol, beforeFontSize)
                sizeFullNameSymbol = oGraphic.MeasureString(oSymbol.FullNameSymbo, bottomFontSize)
                FollowingFont = i + 1

                ' Even indexes put the symbol and full name right of the centre line, joined to it
                ' by a short line. Odd indexes mirror them on the left, so consecutive records
                ' alternate sides.
                If i Mod 2 = 0 Then
                    locationSymbolLeft = Math.Round(PictureBoxRanking.Width / 2) + 30 + 5
                    locationSymbolTop = (heightRectangle * FollowingFont) - Math.Round(heightRectangle / 2) - SizeSymbol.Height + sizeFundamental.Height + sizeRanking.Height
                    oGraphic.DrawString(oSymbol.Symbol, beforeFontSize, Brushes.White, New PointF(locationSymbolLeft, locationSymbolTop))
                    oGraphic.DrawString(oSymbol.FullNameSymbo, bottomFontSize, brushBackFont, New PointF(Math.Round(PictureBoxRanking.Width / 2) + 30 + 5, Math.Round(heightRectangle * FollowingFont - Math.Round(heightRectangle / 2) + sizeFundamental.Height + sizeRanking.Height) + 3))
                    oGraphic.DrawLine(penCircle3, CSng(Math.Round(PictureBoxRanking.Width / 2 + (sizeFullNameSymbol.Width + 30) - 5)), CSng(Math.Round(heightRectangle * FollowingFont - heightRectangle / 2 + sizeFundamental.Height + sizeRanking.Height)), CSng(Math.Round(PictureBoxRanking.Width / 2 + 30) + 5), CSng(Math.Round(heightRectangle * FollowingFont - heightRectangle / 2 + sizeFundamental.Height + sizeRanking.Height)))
                Else
                    locationSymbolLeft = Math.Round(PictureBoxRanking.Width / 2) - 30 - SizeSymbol.Width - 7
                    locationSymbolTop = (heightRectangle * FollowingFont) - Math.Round(heightRectangle / 2) - SizeSymbol.Height + sizeFundamental.Height + sizeRanking.Height
                    oGraphic.DrawString(oSymbol.Symbol, beforeFontSize, Brushes.White, New PointF(locationSymbolLeft, locationSymbolTop))
                    oGraphic.DrawString(oSymbol.FullNameSymbo, bottomFontSize, brushBackFont, New PointF(Math.Round(PictureBoxRanking.Width / 2) - Math.Round(30 + sizeFullNameSymbol.Width), Math.Round(heightRectangle * FollowingFont - Math.Round(heightRectangle / 2) + sizeFundamental.Height + sizeRanking.Height) + 3))
                    oGraphic.DrawLine(penCircle3, CSng(Math.Round(PictureBoxRanking.Width / 2 - (sizeFullNameSymbol.Width + 30))), CSng(Math.Round(heightRectangle * FollowingFont - heightRectangle / 2 + sizeFundamental.Height + sizeRanking.Height)), CSng(Math.Round(PictureBoxRanking.Width / 2 - 30 - 10)), CSng(Math.Round(heightRectangle * FollowingFont - heightRectangle / 2 + sizeFundamental.Height + sizeRanking.Height)))
                End If
                locationSymbolLeft = CInt(PictureBoxRanking.Width / 2) - CInt((heightRectangle - heightRectangle * 0.5) / 2) - 1
                locationSymbolTop = heightRectangle * FollowingFont - CInt(heightRectangle / 2) - CInt((heightRectangle - heightRectangle * 0.5) / 2) - 1 + sizeFundamental.Height + sizeRanking.Height
                locationTextNameLeft = (heightRectangle - heightRectangle * 0.5)
                locationTextNameTop = (heightRectangle - heightRectangle * 0.5)
                ' The circle is half the slot height across; with a 42 px slot it is 21 px.
                Dim oCircleHeight As Double = Math.Round(heightRectangle - heightRectangle * 0.5)
                Dim oCircleWidth As Double = Math.Round(heightRectangle - heightRectangle * 0.5)

                ' When half the slot is larger than fixWidthRactangle or fixHeightRactangle (both
                ' 30 by default), a fixed-size circle is drawn instead; for example, a 70 px slot
                ' gives 35 > 30. GoTo nextIndex then skips the scaled circle.
                If oCircleHeight > fixHeightRactangle Or oCircleWidth > fixWidthRactangle Then
                    oGraphic.FillEllipse(Brushes.Black, CSng(Math.Round(PictureBoxRanking.Width / 2) - 16), CSng(Math.Round(heightRectangle * FollowingFont - Math.Round(heightRectangle / 2) - SizeSymbol.Height + sizeFundamental.Height + sizeRanking.Height) + 4), CSng(fixWidthRactangle), CSng(fixHeightRactangle))
                    oGraphic.DrawEllipse(penCircle2, CSng(Math.Round(PictureBoxRanking.Width / 2) - 16), CSng(Math.Round(heightRectangle * FollowingFont - Math.Round(heightRectangle / 2) - SizeSymbol.Height + sizeFundamental.Height + sizeRanking.Height) + 4), CSng(fixWidthRactangle), CSng(fixHeightRactangle))
                    Dim sizeFont As Drawing.SizeF
                    sizeFont = oGraphic.MeasureString(FollowingFont, beforeFontSize)
                    oGraphic.DrawString(FollowingFont, beforeFontSize, Brushes.White, New PointF(Math.Round(PictureBoxRanking.Width / 2) - 8, Math.Round(heightRectangle * FollowingFont - Math.Round(heightRectangle / 2) - Math.Round(sizeFont.Height / 2)) + sizeFundamental.Height + sizeRanking.Height))
                    GoTo nextIndex
                End If
                ' The scaled circle is centred on the centre line and on the slot's middle, and
                ' the rank number 1 to 5 is centred inside it.
                oGraphic.FillEllipse(Brushes.Black, CSng(Math.Round(PictureBoxRanking.Width / 2 - (heightRectangle - heightRectangle * 0.5) / 2 - 1)), CSng(Math.Round(heightRectangle * FollowingFont - heightRectangle / 2 - (heightRectangle - heightRectangle * 0.5) / 2 - 1 + sizeFundamental.Height + sizeRanking.Height)), CSng(Math.Round(heightRectangle - heightRectangle * 0.5)), CSng(Math.Round(heightRectangle - heightRectangle * 0.5)))

                oGraphic.DrawEllipse(penCircle2, locationSymbolLeft, locationSymbolTop, locationTextNameLeft, locationTextNameTop)
                Dim sizeFollowingFont As Drawing.SizeF
                sizeFollowingFont = oGraphic.MeasureString(FollowingFont, beforeFontSize)
                oGraphic.DrawString(FollowingFont, beforeFontSize, Brushes.White, New PointF(Math.Round(PictureBoxRanking.Width / 2) - Math.Round(sizeFollowingFont.Width / 2), Math.Round(heightRectangle * FollowingFont - Math.Round(heightRectangle / 2) - Math.Round(sizeFollowingFont.Height / 2)) + sizeFundamental.Height + sizeRanking.Height))
nextIndex:
            Next
            ' The four fonts returned by calFontSize are disposed together with the pens and
            ' brushes.
            DisposeAll(penCircle3, penCircle2, brushFillColor, pnBorderLine, brushBackFont, brushBackRect, patternBrush, beforeFontSize, topSymbolFontSize, bottomFontSize, valueNumberFont)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        Finally
            ' Runs after every paint, so the host can persist the current height through
            ' HeightPictureBoxRanking; ItemChange is raised each time.
            HeightPictureBoxRanking = PictureBoxRanking.Height
            RaiseEvent ItemChange()
        End Try

    End Sub

    ''' <summary>
    ''' Disposes each argument that implements IDisposable and skips the rest, including Nothing.
    ''' </summary>
    Private Sub DisposeAll(ByVal ParamArray items() As Object)
        For Each item As Object In items
            Dim d As IDisposable = TryCast(item, IDisposable)
            If Not d Is Nothing Then d.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Any press on the ranking picture raises Activated and then OpenWith with an empty symbol.
    ''' </summary>
    Private Sub PictureBoxRanking_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBoxRanking.MouseDown
        Try
            RaiseEvent Activated()
            RaiseEvent OpenWith("")
            PictureBoxRanking.Focus()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Paints are skipped until the first reply has been handled.
    ''' </summary>
    Private Sub PictureBoxRanking_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBoxRanking.Paint
        If wsIsLoadFinished Then
            drawingRanking(e.Graphics)
        End If
    End Sub
    ''' <summary>
    ''' Shrinks the font one point at a time while the height of "####" is at least half of
    ''' heightPic; with heightPic 40, it stops at the first size less than 20 px tall. The loop
    ''' bound is fixed from the starting size, so at most Size − 1 steps run. Each replaced font is
    ''' disposed, so the caller must not reuse the font it passed in. The function returns Object
    ''' because no return type is declared.
    ''' </summary>
    Private Function calFontSize(ByVal font As Font, ByVal heightPic As Integer, ByVal e As System.Drawing.Graphics)
        Dim sizeF As New Drawing.SizeF
        Dim g As Graphics
        g = e
        Try
            For i As Single = 1 To (font.Size - 1)
                sizeF = g.MeasureString("####", font)
                If sizeF.Height >= heightPic / 2 Then
                    Dim smaller As New Font(font.Name, font.Size - 1, font.Style)
                    font.Dispose()
                    font = smaller
                Else
                    Exit For
                End If
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub calFontSize ", ex.Message)
        End Try
        Return font
    End Function
    ''' <summary>
    ''' Colours cells by the sign of a value. The Last and Prev cells follow their own values, while
    ''' the Symbol and %Chg cells both follow the percent change. A zero value uses NormalColor.
    ''' </summary>
    Private Sub setFontUpDownColor()
        Try
            With Me
                For i As Integer = 0 To arrayDataInTable.Count - 1
                    Dim oSymbol As clsSymbol = arrayDataInTable.Item(i)
                    If oSymbol.NetProfitLast > 0 Then
                        .oGridList.ForeColorMatrix(oSymbol.rowIndex, ReportColumn.Last) = UpColor
                    ElseIf oSymbol.NetProfitLast < 0 Then
                        .oGridList.ForeColorMatrix(oSymbol.rowIndex, ReportColumn.Last) = DownColor
                    Else
                        .oGridList.ForeColorMatrix(oSymbol.rowIndex, ReportColumn.Last) = NormalColor
                    End If

                    If oSymbol.NetProfitFirst > 0 Then
                        .oGridList.ForeColorMatrix(oSymbol.rowIndex, ReportColumn.Prev) = UpColor
                    ElseIf oSymbol.NetProfitFirst < 0 Then
                        .oGridList.ForeColorMatrix(oSymbol.rowIndex, ReportColumn.Prev) = DownColor
                    Else
                        .oGridList.ForeColorMatrix(oSymbol.rowIndex, ReportColumn.Prev) = NormalColor
                    End If

                    If oSymbol.PerChg > 0 Then
                        .oGridList.ForeColorMatrix(oSymbol.rowIndex, ReportColumn.Symbol) = UpColor
                        .oGridList.ForeColorMatrix(oSymbol.rowIndex, ReportColumn.PercentChange) = UpColor

                    ElseIf oSymbol.PerChg < 0 Then
                        .oGridList.ForeColorMatrix(oSymbol.rowIndex, ReportColumn.Symbol) = DownColor
                        .oGridList.ForeColorMatrix(oSymbol.rowIndex, ReportColumn.PercentChange) = DownColor
                    Else
                        .oGridList.ForeColorMatrix(oSymbol.rowIndex, ReportColumn.Symbol) = NormalColor
                        .oGridList.ForeColorMatrix(oSymbol.rowIndex, ReportColumn.PercentChange) = NormalColor
                    End If
                Next
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies screen pixels, starting at the control's top-left corner, into a bitmap as wide as
    ''' PictureBoxRanking and as tall as it plus ToolStrip1, then returns them as a Base64 PNG.
    ''' Because it reads the screen, anything covering the control is captured too. On failure it
    ''' logs the error and returns an empty string.
    ''' </summary>
    Public Function CopyFromScreenImage() As String
        Dim StrBase64 As String = ""
        Dim bmp As New Bitmap(Me.PictureBoxRanking.Width, Me.PictureBoxRanking.Height + ToolStrip1.Height)
        Dim ms As New MemoryStream
        Dim g As Graphics = Nothing
        Try
            Dim p As Point = Me.PointToScreen(Point.Empty)
            g = Graphics.FromImage(bmp)
            g.CopyFromScreen(New Point(p.X, p.Y), Point.Empty, Me.Bounds.Size)

            g.InterpolationMode = Drawing2D.InterpolationMode.Default
            g.SmoothingMode = Drawing2D.SmoothingMode.Default
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.SystemDefault

            bmp.Save(ms, Imaging.ImageFormat.Png)
            Dim byteImage As Byte() = ms.ToArray()
            StrBase64 = Convert.ToBase64String(byteImage)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        Finally
            If Not g Is Nothing Then g.Dispose()
            bmp.Dispose()
            ms.Close()
            ms.Dispose()
        End Try
        Return StrBase64
    End Function
    ''' <summary>
    ''' Raised through Graph_ShareFB when ToolStripButton3 is clicked, with a fixed caption and the
    ''' Base64 image from CopyFromScreenImage.
    ''' </summary>
    Public Event ShareFB(ByVal str As String, ByVal imgStr As String)

    Private Sub Graph_ShareFB()
        Dim imgStr As String = CopyFromScreenImage()
        RaiseEvent ShareFB("Feature Fundamental Ranking efinStockPickUp", imgStr)
    End Sub

    ''' <summary>
    ''' Repaints on resize so that the slots and fonts are recomputed for the new height.
    ''' </summary>
    Private Sub PictureBoxRanking_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBoxRanking.Resize
        Try
            PictureBoxRanking.Refresh()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' A mouse down on any toolbar label, on the toolbar itself, or a click on a toolbar item
    ''' raises Activated, as do presses on the grid and on the ranking picture.
    ''' </summary>
    Private Sub ToolStripLabel1_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles ToolStripLabel1.MouseDown
        RaiseEvent Activated()
    End Sub

    Private Sub ToolStripLabel2_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles ToolStripLabel2.MouseDown
        RaiseEvent Activated()
    End Sub

    Private Sub ToolStripLabel3_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles ToolStripLabel3.MouseDown
        RaiseEvent Activated()
    End Sub

    Private Sub ToolStripLabel4_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles ToolStripLabel4.MouseDown
        RaiseEvent Activated()
    End Sub

    Private Sub ToolStripButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        Graph_ShareFB()
    End Sub

    Private Sub ToolStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked
        RaiseEvent Activated()
    End Sub

    Private Sub ToolStrip1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ToolStrip1.MouseDown
        RaiseEvent Activated()
    End Sub
End Class
End Namespace
