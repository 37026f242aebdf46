' A user control that shows a symbol with two series and their five-level bid/ask book in a grid
' drawn onto a picture box. Setting SymbolList after LoadControl checks the symbol against the
' combo box's AutoCompleteCustomSource, clears the grid and starts an asynchronous web-service
' request. ws_ReturnValueCompleted then parses the semicolon-separated reply into a fresh
' clsSymbol, which writes its values into the grid. After that, DataIn applies streamed 3Q and 3X
' messages to the same clsSymbol. The flags bLoaded and bLoadingWs gate this work: setters redraw
' only once loaded, and a fetch or streamed update runs only while no request is outstanding.
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.BroadcastMsg
Public Class wcCombinationSeries

    Public Event Activated()
    Public Event GetDateTimeServer()
    Public Event Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
    Public Event SendErrorMsg(ByVal strSubName As String, ByVal strErrorMsg As String)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Byte, ByVal Col As Byte)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event ItemChange(ByVal strSymbol As String)

    ''' <summary>
    ''' Set to True in the Finally of LoadControl, even when loading fails. Until then, appearance
    ''' setters only store their values, and the SymbolList setter neither validates nor fetches.
    ''' </summary>
    Private bLoaded As Boolean
    Public WithEvents oGridList As clsGridList.clsGridList
    Private WithEvents ws As wsRef.Service
    Private gDC As System.Drawing.Graphics
    ''' <summary>
    ''' Column widths as a percentage of the picture box width. Index 0 is a placeholder so the
    ''' indices match the grid's 1-based columns. For example, a 400 px wide box gives each column
    ''' 25 * 400 / 100 = 100 px.
    ''' </summary>
    Private arrColWidth() As Double = New Double() {0, 25, 25, 25, 25}
    ''' <summary>
    ''' Pixel widths measured from arrTextColumn by SetMinColumnWidth. ResizePictureBox never lets a
    ''' column become narrower than these.
    ''' </summary>
    Private arrMinWidthColumn(4) As Double
    Private arrTextColumn(4) As String
    ''' <summary>
    ''' Header texts written into row 3 by DrawingTable. Index 0 is unused, like arrColWidth.
    ''' </summary>
    Private arrColName() As String = New String() {"", "BidVol", "Bid", "Ask", "AskVol"}
    ''' <summary>
    ''' True means no web request is pending. GetWebService sets it to False, and the reply
    ''' handler's Finally sets it back to True. While it is False, DataIn drops messages,
    ''' GetWebService refuses a new fetch, and a click on the entry cell does not open the editor.
    ''' </summary>
    Private bLoadingWs As Boolean = True
    ''' <summary>
    ''' Current symbol data. It is replaced by a fresh instance on every web reply and in
    ''' DeleteSymbol, so stale levels never carry over.
    ''' </summary>
    Private oSymbol As clsSymbol
    Private oMsg As Message
    ''' <summary>
    ''' Set when the wheel turns over a closed combo box. SelectedValueChanged then ignores the
    ''' selection change this causes.
    ''' </summary>
    Private bIsMouseWheel As Boolean
    ''' <summary>
    ''' Set when SelectedValueChanged has already committed a symbol, so the following Enter in
    ''' KeyDown does not commit it a second time. It is cleared at the end of each key handler.
    ''' </summary>
    Private bIsKeyDown As Boolean
    ''' <summary>
    ''' Time windows filled by SetMPTime and searched by CompareMP using strTimeOfServer.
    ''' </summary>
    Private oListsOfMP As New clsListsOfMP

#Region "Property"

#Region "Color"
    Private oNoChgColor As System.Drawing.Color
    Private oNormalColor As System.Drawing.Color
    Private oFontHeaderColor As System.Drawing.Color
    Private oHeaderBgColor As System.Drawing.Color
    Private oGridColor As System.Drawing.Color
    Private oBgColor As System.Drawing.Color
#End Region

#Region "Font"
    Private strFontName As String
    Private intFontSize As Integer
#End Region

    Private bAutoComplete As Boolean
    Private bFlash As Boolean
    Private bToolTip As Boolean
    Private strUrl As String
    Private strKeyAuth As String
    Private strSymbolList As String
    Private oVolumeColor As System.Drawing.Color
    Private bytDisplayNumber As Byte = 5
    ''' <summary>
    ''' Written by DataIn from the time in 3Q messages, prefixed with today's date. CompareMP uses
    ''' it to pick wording from oListsOfMP.
    ''' </summary>
    Private strTimeOfServer As String
    ''' <summary>
    ''' Overwritten by the format that each web reply derives. CompareMP formats numbers with it.
    ''' </summary>
    Private strDecimalFormat As String = "#,##0.00"

    Public Property TimeOfServer() As String
        Get
            Return strTimeOfServer
        End Get
        Set(ByVal value As String)
            If strTimeOfServer <> value Then
                strTimeOfServer = value
            End If
        End Set
    End Property

    Public Property DisplayNumber() As Byte
        Get
            Return bytDisplayNumber
        End Get
        Set(ByVal value As Byte)
            If bytDisplayNumber <> value Then
                bytDisplayNumber = value
            End If
        End Set
    End Property

    Public Property SymbolList() As String
        Get
            ' Maps Nothing to "", so callers can compare with "" without a null check.
            If strSymbolList Is Nothing Then
                Return ""
            Else
                Return strSymbolList
            End If
        End Get
        Set(ByVal value As String)
            ' Once loaded, a non-empty value is kept only if the combo's AutoCompleteCustomSource
            ' contains it; ItemChange is then raised and a fetch starts. An unknown non-empty
            ' value reverts to the previous symbol. For example, with "ABC" current, setting an
            ' unlisted "XYZ" leaves "ABC" and raises nothing. Before load, the value is stored
            ' unchecked, and LoadControl fetches it. VB string comparison treats Nothing as "", so
            ' assigning "" to an unset symbol is no change.
            If strSymbolList <> value Then
                Dim OldSymbol As String
                OldSymbol = strSymbolList
                strSymbolList = value

                If bLoaded Then

                    If Not strSymbolList = "" AndAlso cmbAutoComplete.AutoCompleteCustomSource.Contains(strSymbolList) Then
                        RaiseEvent ItemChange(strSymbolList)
                        GetWebService()
                    ElseIf bLoaded AndAlso Not strSymbolList = "" Then
                        strSymbolList = OldSymbol
                    Else
                        strSymbolList = ""
                    End If


                End If

            End If
        End Set
    End Property

    Public Property NormalColor() As System.Drawing.Color
        Get
            Return oNormalColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Only the price and entry-cell colours depend on this value, and they are repainted
            ' through SetFontColor once the control is loaded.
            If oNormalColor <> value Then
                oNormalColor = value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    ReadOnly Property PictureBox() As System.Windows.Forms.PictureBox
        Get
            Return PictureBox1
        End Get
    End Property

    ''' <summary>
    ''' Replacing the WithEvents field moves the Handles-based combo handlers in this class onto the
    ''' new instance.
    ''' </summary>
    Public Property ComboBox() As System.Windows.Forms.ComboBox
        Get
            Return cmbAutoComplete
        End Get
        Set(ByVal value As System.Windows.Forms.ComboBox)
            cmbAutoComplete = value
        End Set
    End Property

    Public Property KeyAuth() As String
        Get
            Return strKeyAuth
        End Get
        Set(ByVal value As String)
            If strKeyAuth <> value Then
                strKeyAuth = value
            End If
        End Set
    End Property

    Public Property Url() As String
        Get
            Return strUrl
        End Get
        Set(ByVal value As String)
            If strUrl <> value Then
                strUrl = value
                ' ws is created in the constructor, so the endpoint can be set before LoadControl.
                ws.Url = strUrl
            End If

        End Set
    End Property

    Public Property ToolTip() As Boolean
        Get
            Return bToolTip
        End Get
        Set(ByVal value As Boolean)
            If bToolTip <> value Then
                bToolTip = value
            End If

        End Set
    End Property

    Public Property Flash() As Boolean
        Get
            Return bFlash
        End Get
        Set(ByVal value As Boolean)
            If bFlash <> value Then
                bFlash = value
            End If
        End Set
    End Property

    Public Property AutoComplete() As Boolean
        Get
            Return bAutoComplete
        End Get
        Set(ByVal value As Boolean)
            If bAutoComplete <> value Then
                bAutoComplete = value
                If bLoaded Then
                    VisibleComBoBox()
                    InitialAutoComplete()
                End If
            End If
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return intFontSize
        End Get
        Set(ByVal value As Integer)
            ' A font change hides the editor, pushes the font to the grid and the combo,
            ' recomputes the column widths and repaints. Nothing is redrawn before load.
            If intFontSize <> value Then
                intFontSize = value
                If bLoaded Then
                    VisibleComBoBox()
                    SetFont()
                    ResizePictureBox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return strFontName
        End Get
        Set(ByVal value As String)
            If strFontName <> value Then
                strFontName = value
                If bLoaded Then
                    VisibleComBoBox()
                    SetFont()
                    ResizePictureBox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            ws.Proxy = value
        End Set
    End Property
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            ' ws is created in New, so these connection setters apply to the same client that
            ' GetWebService uses.
            If Not ws Is Nothing Then ws.Timeout = value
        End Set
    End Property
    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            If Not ws Is Nothing Then ws.MyKeepAlive = value
        End Set
    End Property
    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            If Not ws Is Nothing Then ws.SoapVersion = value
        End Set
    End Property
    Public WriteOnly Property SetMyHttpVersion() As System.Version
        Set(ByVal value As System.Version)
            If Not ws Is Nothing Then ws.MyHttpVersion = value
        End Set
    End Property

    Public Property GridColor() As System.Drawing.Color
        Get
            Return oGridColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Only the grid border colour changes. Cells keep their own colours.
            If oGridColor <> value Then
                oGridColor = value
                If bLoaded Then
                    VisibleComBoBox()
                    SetGridColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property BgColor() As System.Drawing.Color
        Get
            Return oBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' The background is applied to the grid, the control and the picture box together, so
            ' no strip of another colour shows around the grid.
            If oBgColor <> value Then
                oBgColor = value
                If bLoaded Then
                    VisibleComBoBox()
                    SetBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property NoChgColor() As System.Drawing.Color
        Get
            Return oNoChgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oNoChgColor <> value Then
                oNoChgColor = value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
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
                    VisibleComBoBox()
                    SetFontHeaderColor()
                End If
            End If
        End Set
    End Property

    Public Property VolumeColor() As System.Drawing.Color
        Get
            Return oVolumeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oVolumeColor <> value Then
                oVolumeColor = value
                If bLoaded Then
                    VisibleComBoBox()
                    SetVolumeColor()
                End If
            End If
        End Set
    End Property

    Public Property HeaderBgColor() As System.Drawing.Color
        Get
            Return oHeaderBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oHeaderBgColor <> value Then
                oHeaderBgColor = value
                If bLoaded Then
                    VisibleComBoBox()
                    SetHeaderBgColor()
                End If
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Cell map: row 1, column 2 is the symbol entry cell; row 2, columns 2 and 4 hold the series
    ''' names; rows 4 onward hold the book. In those rows, columns 1 and 4 are volumes and columns 2
    ''' and 3 are prices. Prices and names get NormalColor, volumes get VolumeColor.
    ''' </summary>
    Private Sub SetFontColor()
        Try
            'Table9
            RefreshFontColor(1, 2, oNormalColor) 'EditBoxText
            RefreshFontColor(2, 2, oNormalColor) 'Series1
            RefreshFontColor(2, 4, oNormalColor)   'Series2

            Dim i, j As Byte
            ' Byte counters match the Byte row and column parameters of RefreshFontColor.
            For i = 4 To oGridList.Rows
                For j = 1 To 4
                    If j = 2 OrElse j = 3 Then
                        RefreshFontColor(i, j, oNormalColor)
                    Else
                        RefreshFontColor(i, j, oVolumeColor)
                    End If
                Next
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a new Graphics for the picture box's current window handle and disposes the old one,
    ''' then gives it to the grid. It is called before each single-cell draw, so drawing follows the
    ''' box after a resize or a handle change.
    ''' </summary>
    Private Sub GetDC()
        Try
            If Not gDC Is Nothing Then gDC.Dispose()
            gDC = System.Drawing.Graphics.FromHwnd(PictureBox1.Handle)
            oGridList.gDC = gDC
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetDC", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Touches the grid only when the colour differs, so repeating a call with the same colour
    ''' costs no drawing. The one cell is drawn straight to the window instead of invalidating the
    ''' whole box.
    ''' </summary>
    Public Sub RefreshFontColor(ByVal Row As Byte, ByVal Col As Byte, ByVal Color As System.Drawing.Color)
        Try
            If oGridList.ForeColorMatrix(Row, Col) <> Color Then
                GetDC()
                oGridList.ForeColorMatrix(Row, Col) = Color
                oGridList.DrawCell(Row, Col, gDC)
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub RefreshFontColor", ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Same compare, set and draw-one-cell pattern as RefreshFontColor, applied to the cell
    ''' background.
    ''' </summary>
    Private Sub RefreshBgColor(ByVal Row As Byte, ByVal Col As Byte, ByVal Color As System.Drawing.Color)
        Try
            If oGridList.BackColorMatrix(Row, Col) <> Color Then
                GetDC()
                oGridList.BackColorMatrix(Row, Col) = Color
                oGridList.DrawCell(Row, Col, gDC)
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub RefreshBgColor", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Public, so clsSymbol can push values into single cells. An unchanged text causes no redraw,
    ''' which keeps frequent streamed updates cheap.
    ''' </summary>
    Public Sub RefreshTextMatrix(ByVal Row As Byte, ByVal Col As Byte, ByVal value As String)
        Try
            If oGridList.TextMatrix(Row, Col) <> value Then
                GetDC()
                oGridList.TextMatrix(Row, Col) = value
                oGridList.DrawCell(Row, Col, gDC)
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub RefreshTextMatrix", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Header cells are the labels at row 1 column 1 and at row 2 columns 1 and 3, plus the four
    ''' column names in row 3.
    ''' </summary>
    Private Sub SetFontHeaderColor()
        Try
            '----------------------------Table 9-----------------------------
            'Symbol
            RefreshFontColor(1, 1, oFontHeaderColor)   '1.EditBoxText
            RefreshFontColor(2, 1, oFontHeaderColor)   '2.Series1
            RefreshFontColor(2, 3, oFontHeaderColor)   '3.Series2

            '4.Pic
            Dim i As Byte
            For i = 1 To 4
                RefreshFontColor(3, i, oFontHeaderColor)
            Next

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontHeaderColor", ex.Message)
        End Try
    End Sub

    Private Sub SetHeaderBgColor()
        Try
            '----------------------------Table 9-----------------------------
            'Symbol
            RefreshBgColor(1, 1, oHeaderBgColor)   '1.EditBoxText
            RefreshBgColor(2, 1, oHeaderBgColor)   '2.Series1
            RefreshBgColor(2, 3, oHeaderBgColor)   '3.Series2

            '4.Pic
            Dim i As Byte
            For i = 1 To 4
                RefreshBgColor(3, i, oHeaderBgColor)
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetHeaderBgColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only columns 1 and 4 of the book rows hold volumes, so only they take VolumeColor.
    ''' </summary>
    Private Sub SetVolumeColor()
        Try
            Dim i As Byte
            For i = 4 To oGridList.Rows
                RefreshFontColor(i, 1, oVolumeColor)
                RefreshFontColor(i, 4, oVolumeColor)
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetVolumeColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the fixed layout once during LoadControl. It sets four columns sized by percentage,
    ''' hides the grid's own header row, adds blank rows, then writes the labels and headers.
    ''' Colours are written straight into the matrices without drawing, because LoadControl repaints
    ''' everything afterwards.
    ''' </summary>
    Private Sub DrawingTable()
        Try
            Dim i, k As Byte
            'Set SymbolInfo
            For i = 1 To arrColWidth.Length - 1
                ' For example, on a 300 px box each 25% column starts at 75 px. ResizePictureBox
                ' later applies the measured minimums.
                oGridList.AddColumn(i, arrColWidth(i) * PictureBox1.Width / 100)
            Next

            oGridList.ColumnHeaderVisible = False
            ' Adds eight blank rows for the entry, series and header rows and the book levels.
            For i = 1 To (9 - 1)
                oGridList.AddItem("")
            Next

            oGridList.MergeColumnMatrix(1, 2) = 2
            oGridList.TextMatrix(1, 1) = "Symbol"
            oGridList.FontBoldMatrix(1, 1) = True
            oGridList.BackColorMatrix(1, 1) = oHeaderBgColor
            oGridList.ForeColorMatrix(1, 1) = oFontHeaderColor
            ' Placeholder shown until a symbol is chosen. ClearDataInGrid and DeleteSymbol put it
            ' back.
            oGridList.TextMatrix(1, 2) = "Enter"
            oGridList.TextAlignMatrix(1, 2) = clsGridList.TextAlign.taLeftTop
            oGridList.ForeColorMatrix(1, 2) = oNoChgColor

            oGridList.TextMatrix(2, 1) = "Series1"
            oGridList.ForeColorMatrix(2, 1) = oFontHeaderColor
            oGridList.FontBoldMatrix(2, 1) = True
            oGridList.BackColorMatrix(2, 1) = oHeaderBgColor

            oGridList.TextMatrix(2, 3) = "Series2"
            oGridList.ForeColorMatrix(2, 3) = oFontHeaderColor
            oGridList.FontBoldMatrix(2, 3) = True
            oGridList.BackColorMatrix(2, 3) = oHeaderBgColor

            'Quantity
            For k = 1 To arrColName.Length - 1
                oGridList.TextMatrix(3, k) = arrColName(k)
                oGridList.ForeColorMatrix(3, k) = oFontHeaderColor
                oGridList.FontBoldMatrix(3, k) = True
                oGridList.BackColorMatrix(3, k) = oHeaderBgColor
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawingTable", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Needs gDC from GetDC and the samples from SetArrayText, which is why LoadControl calls those
    ''' first. Each width is rounded. For example, a sample measuring 58.6 px gives a minimum of 59.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Try
            Dim intValue As System.Drawing.SizeF
            Dim oFont As System.Drawing.Font = New System.Drawing.Font(strFontName, intFontSize)

            For i As Byte = 1 To arrColName.Length - 1
                intValue = gDC.MeasureString(arrTextColumn(i), oFont)
                arrMinWidthColumn(i) = Math.Round(intValue.Width)
            Next
            oFont.Dispose()

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetMinColumnWidth", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sample texts as wide as the expected values: volumes with a thousands separator in columns 1
    ''' and 4, prices in columns 2 and 3.
    ''' </summary>
    Private Sub SetArrayText()
        Try
            arrTextColumn(0) = ""
            arrTextColumn(1) = "00,000.00"
            arrTextColumn(2) = "000.00"
            arrTextColumn(3) = "000.00"
            arrTextColumn(4) = "00,000.00"
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetArrayText", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Starts a fetch only when none is pending. A symbol set while a reply is outstanding stays
    ''' stored but is not fetched. It clears the grid, raises StartGetWs, calls the service
    ''' asynchronously with the trimmed key, a fixed code and the symbol, then shows the symbol in
    ''' the entry cell. The result arrives in ws_ReturnValueCompleted.
    ''' </summary>
    Private Sub GetWebService()
        Try
            If bLoadingWs Then
                ClearDataInGrid()
                ' Cleared before the asynchronous call, so DataIn stops applying messages to the
                ' old book until the reply has rebuilt it.
                bLoadingWs = False
                RaiseEvent StartGetWs(SymbolList, "TFEX")
                ws.ReturnValueAsync(KeyAuth.Trim, "087", SymbolList)
                RefreshFontColor(1, 2, oNoChgColor)
                RefreshTextMatrix(1, 2, SymbolList)
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetWebService", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Order matters. The DC and the sample texts must exist before measuring; the font, colours
    ''' and border before the layout; and the layout before a fetch writes cells. Inside this call
    ''' bLoaded is still False, so ClearDataInGrid skips its redraw. The Finally marks the control
    ''' loaded even after an error, and a later call only repaints.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If bLoaded = False Then
                InitialAutoComplete()
                GetDC()
                SetArrayText()
                SetMinColumnWidth()
                SetFont()
                SetBgColor()
                SetGridColor()
                DrawingTable()
                ' Fetches only a symbol that was assigned before load, because the setter did not
                ' fetch then.
                If Not SymbolList Is Nothing AndAlso SymbolList <> "" Then
                    GetWebService()
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub LoadControl", ex.Message)
        Finally
            bLoaded = True
            PictureBox1.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Fills appearance and connection settings through the public properties, then calls
    ''' LoadControl. bLoaded is False during these assignments, so the setters only store values and
    ''' LoadControl applies them all at once.
    ''' </summary>
    Private Sub ConfigDebug()
        Try
            'Set Color Control
            AutoComplete = True
            DisplayNumber = 5

            BgColor = Color.Black
            GridColor = Color.DimGray
            FontSize = 9
            FontName = "Arial"
            NoChgColor = Color.Yellow
            Flash = True
            FontHeaderColor = Color.White
            HeaderBgColor = Color.RoyalBlue

            KeyAuth = "YOUR_AUTH_KEY"
            Url = "http://service.example/SmartWs/Service.asmx"
            SymbolList = "AAVM14H15"
            VolumeColor = Color.White
            LoadControl()

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ConfigDebug", ex.Message)
        Finally
            bLoaded = True
            PictureBox1.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' The grid and the combo box get the same font name and size, so the editor text lines up with
    ''' the entry cell it covers.
    ''' </summary>
    Private Sub SetFont()
        Try
            oGridList.FontSize = intFontSize
            oGridList.FontName = strFontName

            'ComboBox    
            Dim oFont As System.Drawing.Font = New System.Drawing.Font(strFontName, intFontSize)
            cmbAutoComplete.Font = oFont
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFont", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the border on and sets its colour. The cells themselves are unchanged.
    ''' </summary>
    Private Sub SetGridColor()
        Try
            oGridList.Border = True
            oGridList.BorderColor = oGridColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetBgColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Parses one streamed message through oMsg. Work is done only when a symbol is set, a web
    ''' reply has filled oSymbol.Symbol, the text is not empty, and no request is pending. 3X
    ''' updates the status of whichever series matches. 3Q replaces one whole side of the book for
    ''' the current symbol. 3C is matched against the symbol but changes nothing.
    ''' </summary>
    Public Sub DataIn(ByVal Text As String)
        Try
            If Not SymbolList = "" AndAlso Not oSymbol Is Nothing AndAlso Not oSymbol.Symbol = "" AndAlso Not Text = "" AndAlso bLoadingWs Then
                oMsg.DataInMsg(Text)

                '--------------------------Check Symbol-------------------------
                If oMsg.MsgType = "3Q" OrElse oMsg.MsgType = "3C" OrElse oMsg.MsgType = "3X" Then
                    Dim strSymbol, strAskBid, strTime As String
                    strSymbol = ""
                    strAskBid = ""
                    Select Case oMsg.MsgType
                        Case "3X"

                            ' Errors while handling 3X are swallowed here, so a bad status message
                            ' does not reach SendErrorMsg.
                            Try
                                If Not oSymbol Is Nothing Then
                                    strSymbol = oMsg.GetValue(Message.TFEX_3X.symbol)

                                    ' The two series are checked separately, and each match
                                    ' redraws through oSymbol.
                                    If strSymbol = oSymbol.Series1 Then
                                        oSymbol.StatusSeries01 = oMsg.GetValue(Message.TFEX_3X.Series1_Status)
                                        oSymbol.RefeshTextMatrix(Me)
                                    End If
                                    If strSymbol = oSymbol.Series2 Then
                                        oSymbol.StatusSeries02 = oMsg.GetValue(Message.TFEX_3X.Series1_Status)
                                        oSymbol.RefeshTextMatrix(Me)
                                    End If
                                End If
                            Catch ex As Exception

                            End Try

                        Case "3Q"

                            strSymbol = oMsg.GetValue(Message.TFEX_3Q.symbol)
                            ' Only messages for the displayed symbol are applied. Messages for the
                            ' series themselves are ignored here.
                            If strSymbol = SymbolList Then
                                strAskBid = oMsg.GetValue(Message.TFEX_3Q.Offer_Bid_Side)
                                With oSymbol
                                    ' Side "B" fills the bid levels and "S" fills the ask levels.
                                    ' Any other side changes no level but still triggers the
                                    ' redraw below.
                                    If strAskBid = "B" Then
                                        strTime = oMsg.GetValue(Message.TFEX_3Q.Time)
                                        ' Text that is not a time leaves strTimeOfServer
                                        ' unchanged. A time of "10:21:59" becomes today's date in
                                        ' yyyy-MM-dd form, a space, then "10:21:59".
                                        If IsDate(strTime) Then
                                            strTime = Now.ToString("yyyy-MM-dd") & " " & strTime
                                            strTimeOfServer = strTime
                                        End If
                                        .BidVol1 = ChkVal(oMsg.GetValue(Message.TFEX_3Q.Bid_Volume1))
                                        .BidVol2 = ChkVal(oMsg.GetValue(Message.TFEX_3Q.Bid_Volume2))
                                        .BidVol3 = ChkVal(oMsg.GetValue(Message.TFEX_3Q.Bid_Volume3))
                                        .BidVol4 = ChkVal(oMsg.GetValue(Message.TFEX_3Q.Bid_Volume4))
                                        .BidVol5 = ChkVal(oMsg.GetValue(Message.TFEX_3Q.Bid_Volume5))
                                        .Bid1 = ChkVal(oMsg.GetValue(Message.TFEX_3Q.Bid_Price1))
                                        .Bid2 = ChkVal(oMsg.GetValue(Message.TFEX_3Q.Bid_Price2))
                                        .Bid3 = ChkVal(oMsg.GetValue(Message.TFEX_3Q.Bid_Price3))
                                        .Bid4 = ChkVal(oMsg.GetValue(Message.TFEX_3Q.Bid_Price4))
                                        .Bid5 = ChkVal(oMsg.GetValue(Message.TFEX_3Q.Bid_Price5))

                                    ElseIf strAskBid = "S" Then
                                        strTime = oMsg.GetValue(Message.TFEX_3Q.Time)
                                        If IsDate(strTime) Then
                                            strTime = Now.ToString("yyyy-MM-dd") & " " & strTime
                                            strTimeOfServer = strTime
                                        End If
                                        .AskVol1 = ChkVal(oMsg.GetValue(Message.TFEX_3Q.Bid_Volume1))
                                        .AskVol2 = ChkVal(oMsg.GetValue(Message.TFEX_3Q.Bid_Volume2))
                                        .AskVol3 = ChkVal(oMsg.GetValue(Message.TFEX_3Q.Bid_Volume3))
                                        .AskVol4 = ChkVal(oMsg.GetValue(Message.TFEX_3Q.Bid_Volume4))
                                        .AskVol5 = ChkVal(oMsg.GetValue(Message.TFEX_3Q.Bid_Volume5))
                                        .Ask1 = ChkVal(oMsg.GetValue(Message.TFEX_3Q.Bid_Price1))
                                        .Ask2 = ChkVal(oMsg.GetValue(Message.TFEX_3Q.Bid_Price2))
                                        .Ask3 = ChkVal(oMsg.GetValue(Message.TFEX_3Q.Bid_Price3))
                                        .Ask4 = ChkVal(oMsg.GetValue(Message.TFEX_3Q.Bid_Price4))
                                        .Ask5 = ChkVal(oMsg.GetValue(Message.TFEX_3Q.Bid_Price5))
                                    End If
                                    ' oSymbol writes its values back through this control's
                                    ' Refresh methods, which redraw only the cells that changed.
                                    oSymbol.RefeshTextMatrix(Me)
                                End With
                            End If
                        Case "3C"
                            strSymbol = oMsg.GetValue(Message.TFEX_3C.symbol)
                            If strSymbol = SymbolList Then
                            End If
                    End Select
                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DataIn", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' With auto-complete on, the combo is a DropDown with suggestions and Enter is handled in
    ''' KeyDown. With it off, the combo is a Simple text box and Enter is handled in KeyPress.
    ''' </summary>
    Private Sub InitialAutoComplete()
        Try
            If bAutoComplete Then
                cmbAutoComplete.DropDownStyle = ComboBoxStyle.DropDown
                cmbAutoComplete.AutoCompleteMode = AutoCompleteMode.Suggest
            Else
                cmbAutoComplete.DropDownStyle = ComboBoxStyle.Simple
                cmbAutoComplete.AutoCompleteMode = AutoCompleteMode.None

            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialAutoComplete ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Also sets the picture box background, which shows in any area the grid does not paint.
    ''' </summary>
    Private Sub SetBgColor()
        Try
            oGridList.BackColor = oBgColor
            Me.BackColor = oBgColor
            PictureBox1.BackColor = oBgColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetBgColor", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Creates the grid, the service client, an empty symbol and the message parser before any
    ''' setter or handler runs. Assigning the WithEvents fields wires their Handles clauses.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        oGridList = New clsGridList.clsGridList
        ws = New wsRef.Service
        oSymbol = New clsSymbol
        oMsg = New Message
    End Sub

    ''' <summary>
    ''' Lets the host close the symbol editor without committing anything.
    ''' </summary>
    Public Sub OnEsc()
        VisibleComBoBox()
    End Sub

    ''' <summary>
    ''' Places the combo box exactly over the entry cell (row 1, column 2) using the grid's
    ''' geometry, fills it with the current symbol, then shows and focuses it. Focus only works
    ''' after it is shown, because VisibleChanged enables the combo only while it is visible.
    ''' </summary>
    Public Sub OnSpaceBar()
        Try
            cmbAutoComplete.Visible = False
            cmbAutoComplete.SelectedText = ""
            cmbAutoComplete.Text = SymbolList
            cmbAutoComplete.Left = oGridList.GetCellLeft(1, 2)
            cmbAutoComplete.Top = oGridList.GetCellTop(1, 2)
            cmbAutoComplete.Height = oGridList.RowHeight
            cmbAutoComplete.Width = oGridList.ColumnWidth(2)
            ShowComBoBox()
            cmbAutoComplete.Focus()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub OnSpacebar", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Expects records separated by "|", each holding "start;end;wording". For example,
    ''' "09:00;09:30;A|09:30;10:00;B" adds two entries. Entries are appended, not replaced. A record
    ''' with fewer than three fields throws and stops the loop, keeping the records already added.
    ''' </summary>
    Public Sub SetMPTime(ByVal strRet As String)
        Try

            Dim arrRet() As String = Split(strRet, "|")
            Dim oMP As clsTimeMP
            For i As Integer = 0 To UBound(arrRet)
                oMP = New clsTimeMP
                oMP.StartTime = arrRet(i).Split(";")(0)
                oMP.EndTime = arrRet(i).Split(";")(1)
                oMP.Wording = arrRet(i).Split(";")(2)
                oListsOfMP.ListsOfTimeMP.Add(oMP)

            Next

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetMPTime ", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' When ChkVal gives 0 for the value and the volume is positive, it asks oListsOfMP for wording
    ''' that matches strTimeOfServer. If none is found, the value itself is used. A numeric result
    ''' is formatted with strDecimalFormat, so "1234.5" becomes "1,234.50" under the default format.
    ''' Errors are rethrown to the caller, not raised as SendErrorMsg.
    ''' </summary>
    Public Function CompareMP(ByVal strValue As String, ByVal dblVol As Double) As String
        Dim strMP As String = ""
        Try
            If ChkVal(strValue) = 0 AndAlso dblVol > 0 Then
                oListsOfMP.GetStringMP(strMP, strTimeOfServer)
            End If

            If strMP = "" Then
                strMP = strValue
            End If
            If IsNumeric(strMP) Then
                strMP = Format(CDbl(strMP), strDecimalFormat)
            End If

        Catch ex As Exception
            Throw New Exception("Sub CompareMP " & ex.Message)
        End Try

        Return strMP
    End Function

    ''' <summary>
    ''' Recomputes each column as a percentage of the current width, clamped to its measured
    ''' minimum. For example, at 160 px a 25% column is 40 px; with a minimum of 59 it becomes 59,
    ''' so the columns can then be wider than the box.
    ''' </summary>
    Private Sub ResizePictureBox()
        Try

            Dim dblValue As Double
            GetDC()

            For i As Single = 1 To arrColName.Length - 1
                dblValue = arrColWidth(i) * PictureBox1.Width / 100
                If dblValue < arrMinWidthColumn(i) Then
                    dblValue = arrMinWidthColumn(i)
                End If
                oGridList.ColumnWidth(i) = dblValue
            Next

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ResizePictureBox", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Runs when the user commits empty text. It replaces oSymbol, clears SymbolList (the setter
    ''' accepts "" without a fetch), restores the "Enter" placeholder and blanks the series and book
    ''' cells. Cell colours are kept.
    ''' </summary>
    Private Sub DeleteSymbol()
        Try
            If bLoaded Then
                If Not oSymbol Is Nothing Then
                    oSymbol = Nothing
                    oSymbol = New clsSymbol
                End If
                SymbolList = ""

                RefreshFontColor(1, 2, oNoChgColor)
                RefreshTextMatrix(1, 2, "Enter")
                RefreshTextMatrix(2, 2, "")
                RefreshTextMatrix(2, 4, "")
                Dim i, j As Byte
                For i = 4 To oGridList.Rows
                    For j = 1 To 4
                        RefreshTextMatrix(i, j, "")
                    Next
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ClearSymbol", ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Unlike DeleteSymbol, it keeps the symbol and resets the book colours to the no-change and
    ''' volume colours before each cell is blanked. It does nothing before load.
    ''' </summary>
    Private Sub ClearDataInGrid()
        Try
            If bLoaded Then
                RefreshFontColor(1, 2, oNoChgColor)
                RefreshTextMatrix(1, 2, "Enter")
                RefreshTextMatrix(2, 2, "")
                RefreshTextMatrix(2, 4, "")

                Dim i, j As Byte
                For i = 4 To oGridList.Rows
                    For j = 1 To 4
                        If j = 2 OrElse j = 3 Then
                            RefreshFontColor(i, j, oNoChgColor)
                        Else
                            RefreshFontColor(i, j, oVolumeColor)
                        End If
                        RefreshTextMatrix(i, j, "")
                    Next
                Next

            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ClearSymbol", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Hides the editor combo if it is showing. Setters and clicks call it so the editor never
    ''' stays on top of a redrawn grid.
    ''' </summary>
    Private Sub VisibleComBoBox()
        Try
            If cmbAutoComplete.Visible Then
                cmbAutoComplete.Visible = False
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub VisibleComBoBox", ex.Message)
        End Try
    End Sub

    Private Sub ShowComBoBox()
        Try

            If Not cmbAutoComplete.Visible Then
                cmbAutoComplete.Visible = True
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ShowComBoBox", ex.Message)
        End Try

    End Sub

    Private Sub wcCombinationSeries_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Tells the host to close its tooltip and restores the cursor that MouseOver set on the series
    ''' cells.
    ''' </summary>
    Private Sub oGridList_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridList.MouseLeave
        Try
            RaiseEvent MouseLeaveColumn(False)
            If Row = 2 AndAlso (Col = 2 OrElse Col = 4) Then
                PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridList_MouseLeave", ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Reports a cell's text only when it is non-empty and not numeric, such as labels and symbols,
    ''' so hovering over prices or volumes gives "". Series cells that hold a name get a hand cursor
    ''' to show they can be clicked.
    ''' </summary>
    Private Sub oGridList_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver
        Try

            If Not oGridList.TextMatrix(Row, Col) = "" AndAlso Not IsNumeric(oGridList.TextMatrix(Row, Col)) Then
                RaiseEvent MouseOverColumn(oGridList.TextMatrix(Row, Col))
            Else
                RaiseEvent MouseOverColumn("")
            End If

            If Row = 2 AndAlso (Col = 2 OrElse Col = 4) Then
                If Not oGridList.TextMatrix(Row, Col) = "" Then
                    PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
                Else
                    PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridList_MouseOver", ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Reply fields are separated by ";". Field 0 is the symbol, 1 and 2 are the series, 3 to 12
    ''' are bid volume/price pairs for levels 1 to 5, 13 to 22 are the ask pairs, and 23 and 24 are
    ''' the optional series statuses. An empty reply, or one containing "error" in any case, leaves
    ''' the grid cleared. The Finally always reopens updates and raises LoadComplete, even on
    ''' failure.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Dim strRet As String = ""
        Try

            Try
                ' The old symbol is discarded before parsing, so a failed reply leaves an empty
                ' oSymbol. DataIn then ignores messages because Symbol is empty.
                oSymbol = Nothing
                oSymbol = New clsSymbol
                strRet = e.Result
                If Not strRet = "" AndAlso InStr(strRet.ToLower, "error") <= 0 Then
                    Dim arrRet() As String = Split(strRet, ";")
                    With oSymbol
                        RaiseEvent GetDateTimeServer()
                        .Symbol = arrRet(0)
                        .Series1 = arrRet(1)
                        .Series2 = arrRet(2)
                        .BidVol1 = ChkVal(arrRet(3))
                        .Bid1 = ChkVal(arrRet(4))
                        .DecimalFormat = "#,##0.00"
                        ' The format is derived from the level-1 bid text and copied to
                        ' strDecimalFormat, so CompareMP formats numbers the same way as the grid.
                        .DecimalFormat = InitialDecimal(arrRet(4))
                        strDecimalFormat = .DecimalFormat

                        .BidVol2 = ChkVal(arrRet(5))
                        .Bid2 = ChkVal(arrRet(6))
                        .BidVol3 = ChkVal(arrRet(7))
                        .Bid3 = ChkVal(arrRet(8))
                        .BidVol4 = ChkVal(arrRet(9))
                        .Bid4 = ChkVal(arrRet(10))
                        .BidVol5 = ChkVal(arrRet(11))
                        .Bid5 = ChkVal(arrRet(12))

                        .AskVol1 = ChkVal(arrRet(13))
                        .Ask1 = ChkVal(arrRet(14))
                        .AskVol2 = ChkVal(arrRet(15))
                        .Ask2 = ChkVal(arrRet(16))
                        .AskVol3 = ChkVal(arrRet(17))
                        .Ask3 = ChkVal(arrRet(18))
                        .AskVol4 = ChkVal(arrRet(19))
                        .Ask4 = ChkVal(arrRet(20))
                        .AskVol5 = ChkVal(arrRet(21))
                        .Ask5 = ChkVal(arrRet(22))

                        ' A reply without the two status fields still loads. The statuses are
                        ' simply left unset.
                        Try
                            .StatusSeries01 = arrRet(23)
                            .StatusSeries02 = arrRet(24)
                        Catch ex As Exception

                        End Try

                    End With

                    ' AddDataToGrid writes every cell through this control, and then the whole box
                    ' is repainted.
                    If Not oSymbol.Symbol = "" Then
                        oSymbol.AddDataToGrid(Me)
                        PictureBox1.Refresh()
                    End If

                End If
            Catch ex As Exception
                RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted", ex.Message)
            End Try

        Finally
            bLoadingWs = True
            RaiseEvent LoadComplete(SymbolList, "TFEX")
        End Try

    End Sub

    ''' <summary>
    ''' OnMouseDown serves as a hit test that sets RowSel and ColSel. DoubleClickColumn is raised
    ''' only for the series cells (row 2, columns 2 and 4) once a reply has filled the symbol.
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Dim Row, Col As Byte
        RaiseEvent Activated()
        VisibleComBoBox()
        If oGridList.OnMouseDown(e.X, e.Y) Then
            Dim strSymbol As String
            strSymbol = ""
            Row = oGridList.RowSel
            Col = oGridList.ColSel
            If Not oSymbol Is Nothing AndAlso Not oSymbol.Symbol = "" AndAlso Row = 2 AndAlso (Col = 2 OrElse Col = 4) Then
                If Col = 2 Then
                    strSymbol = oSymbol.Series1
                ElseIf Col = 4 Then
                    strSymbol = oSymbol.Series2
                End If

                If Not strSymbol = "" Then
                    RaiseEvent DoubleClickColumn(strSymbol, Row, Col)
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' OpenWith gets the matching series on a right-click over a series cell, and the main symbol
    ''' in every other case. A left-click then raises Drag with the entry cell's text, the series
    ''' name, or the symbol, together with that cell's text colour.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Dim Row, Col As Byte
        RaiseEvent Activated()
        VisibleComBoBox()
        If oGridList.OnMouseDown(e.X, e.Y) Then
            Row = oGridList.RowSel
            Col = oGridList.ColSel
            If Not oSymbol Is Nothing AndAlso Row = 2 AndAlso (Col = 2 OrElse Col = 4) Then
                If e.Button = System.Windows.Forms.MouseButtons.Right Then
                    If Col = 2 Then
                        RaiseEvent OpenWith(oSymbol.Series1)

                    Else 'Col=4
                        RaiseEvent OpenWith(oSymbol.Series2)
                    End If

                Else
                    RaiseEvent OpenWith(SymbolList)

                End If
            Else
                RaiseEvent OpenWith(SymbolList)
            End If

            ' A left press on the entry or a series cell drags that item. Any other cell drags the
            ' main symbol, using the entry cell's colour.
            If Not oSymbol Is Nothing AndAlso e.Button = System.Windows.Forms.MouseButtons.Left Then
                If Not SymbolList = "" AndAlso Row = 1 AndAlso Col = 2 Then
                    RaiseEvent Drag(oGridList.TextMatrix(Row, Col), oGridList.ForeColorMatrix(Row, Col))
                ElseIf Not SymbolList = "" AndAlso Row = 2 AndAlso (Col = 2 OrElse Col = 4) Then
                    If Col = 2 Then
                        RaiseEvent Drag(oSymbol.Series1, oGridList.ForeColorMatrix(Row, Col))
                    Else 'Col=4
                        RaiseEvent Drag(oSymbol.Series2, oGridList.ForeColorMatrix(Row, Col))
                    End If
                Else
                    RaiseEvent Drag(SymbolList, oGridList.ForeColorMatrix(1, 2))
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Forwards the position so the grid raises the MouseOver and MouseLeave events handled above.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        If Not oGridList Is Nothing Then
            oGridList.OnMouseOver(e.X, e.Y)
        End If
    End Sub

    ''' <summary>
    ''' Releasing the mouse over the entry cell opens the editor through OnSpaceBar, but only while
    ''' no request is pending. Releasing it anywhere else hides the editor.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        Try
            RaiseEvent Activated()
            Dim Row, Col As Byte
            If bLoadingWs AndAlso oGridList.OnMouseDown(e.X, e.Y) Then
                Row = oGridList.RowSel
                Col = oGridList.ColSel
                If Col = 2 AndAlso Row = 1 Then
                    OnSpaceBar()
                Else
                    VisibleComBoBox()
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseUp", ex.Message)

        End Try


    End Sub

    ''' <summary>
    ''' A full repaint from the grid's stored model using the paint Graphics. Between repaints, the
    ''' Refresh methods draw single cells through gDC.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        If Not oGridList Is Nothing Then
            oGridList.DrawColumns(e.Graphics)
            oGridList.DrawRows(e.Graphics)
        End If

    End Sub

    ''' <summary>
    ''' A selection made from the opened list must commit, so the wheel flag is cleared.
    ''' </summary>
    Private Sub cmbAutoComplete_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAutoComplete.DropDown
        bIsMouseWheel = False
    End Sub

    ''' <summary>
    ''' Commits on Enter when auto-complete is on and SelectedValueChanged has not already
    ''' committed. Text is uppercased. Empty text deletes the symbol, unknown text is cleared, and a
    ''' listed symbol goes through the SymbolList setter, which fetches it.
    ''' </summary>
    Private Sub cmbAutoComplete_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbAutoComplete.KeyDown
        If cmbAutoComplete.Visible Then
            If e.KeyCode = Keys.Enter AndAlso bAutoComplete AndAlso Not bIsKeyDown Then
                bIsKeyDown = False
                Dim SymbolText As String = cmbAutoComplete.Text.ToUpper
                VisibleComBoBox()
                If SymbolText = "" Then
                    DeleteSymbol()
                Else
                    If Not cmbAutoComplete.AutoCompleteCustomSource.Contains(SymbolText) Then
                        cmbAutoComplete.Text = ""
                        cmbAutoComplete.Focus()
                    Else
                        SymbolList = SymbolText
                    End If
                End If

            End If
        End If

        bIsKeyDown = False

    End Sub

    ''' <summary>
    ''' Same commit logic for Simple mode. KeyChar Enter has code 13, the value of Keys.Enter.
    ''' </summary>
    Private Sub cmbAutoComplete_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbAutoComplete.KeyPress
        If cmbAutoComplete.Visible Then
            If Asc(e.KeyChar) = Keys.Enter AndAlso Not bAutoComplete Then
                bIsKeyDown = False
                Dim SymbolText As String = cmbAutoComplete.Text.ToUpper
                VisibleComBoBox()
                If SymbolText = "" Then
                    DeleteSymbol()
                Else
                    If Not cmbAutoComplete.AutoCompleteCustomSource.Contains(SymbolText) Then
                        cmbAutoComplete.Text = ""
                        cmbAutoComplete.Focus()
                    Else
                        SymbolList = SymbolText
                    End If
                End If

            End If
        End If

        bIsKeyDown = False
    End Sub

    Private Sub cmbAutoComplete_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbAutoComplete.MouseClick
        RaiseEvent Activated()
    End Sub

    ''' <summary>
    ''' After a resize the widths are recomputed and a new DC is taken for the new size before
    ''' repainting. Nothing happens before load.
    ''' </summary>
    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        If bLoaded Then
            VisibleComBoBox()
            ResizePictureBox()
            GetDC()
            PictureBox1.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Wheel scrolling over a closed combo would change the selection. The flag makes
    ''' SelectedValueChanged ignore that change, while scrolling inside an open list stays allowed.
    ''' </summary>
    Private Sub cmbAutoComplete_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbAutoComplete.MouseWheel
        If cmbAutoComplete.DroppedDown AndAlso cmbAutoComplete.Visible Then
            bIsMouseWheel = False
        Else
            bIsMouseWheel = True
        End If

    End Sub

    ''' <summary>
    ''' Commits a selection only when auto-complete is on, the change did not come from the wheel,
    ''' and the text differs from the row 2, column 1 cell. It sets bIsKeyDown so the Enter that
    ''' follows is skipped. The editor is hidden in every case.
    ''' </summary>
    Private Sub cmbAutoComplete_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAutoComplete.SelectedValueChanged
        If cmbAutoComplete.Visible Then
            If Not oGridList.TextMatrix(2, 1) = cmbAutoComplete.Text AndAlso bAutoComplete AndAlso Not bIsMouseWheel AndAlso cmbAutoComplete.Visible Then
                bIsKeyDown = True
                Dim strSymbolText As String = cmbAutoComplete.Text.ToUpper
                VisibleComBoBox()
                If Not cmbAutoComplete.AutoCompleteCustomSource.Contains(strSymbolText) Then
                    cmbAutoComplete.Text = ""
                Else
                    SymbolList = strSymbolText
                End If

            End If
        End If
        VisibleComBoBox()

    End Sub

    ''' <summary>
    ''' Enabled follows Visible, so a hidden combo cannot take keyboard input or focus.
    ''' </summary>
    Private Sub cmbAutoComplete_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAutoComplete.VisibleChanged
        If cmbAutoComplete.Visible = False Then
            cmbAutoComplete.Enabled = False
        ElseIf cmbAutoComplete.Visible = True Then
            cmbAutoComplete.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Sends one fixed 3X message through DataIn, which applies it only under DataIn's usual
    ''' conditions.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DataIn("3X,AAVH15;TXS;F;IRF;BB3F;BB3;;0;17092014;19032014;000000;17092014;110000;25000;;THB;4;IRF;BB3F;99.98;95.11;;N;97.545;1;2014-04-28 10:21:59")
    End Sub

End Class
