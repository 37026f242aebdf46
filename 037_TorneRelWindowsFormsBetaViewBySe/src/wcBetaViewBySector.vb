' A user control that shows, for one chosen sector, a five-column grid (Symbol, Beta, Alpha, Corr
' Coeff, Coeff Deter) that a StockGridList paints onto PictureBox1. LoadControl builds the grid
' and applies the stored settings, then GetWebservice sends an asynchronous request for the
' selected sector. WebServices_ReturnValueCompleted parses the reply into oList, which holds a
' market series, a sector series and one date/value series per symbol, and then lays out and sorts
' the rows. After that, DataIn hands live messages to the UI thread, where DataInProcess updates
' today's entry of the matching series and redraws. The bGetWS flag ties these paths together: it
' is False while a request is outstanding, and during that time new requests, live updates and
' hover cursor changes are ignored.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.BroadcastMsg.Message
Imports System.Web.Services.Protocols
Imports TorneRel.Libraries.WebService.wsRef


Public Class wcBetaViewBySector
    ''' <summary>
    ''' Grid engine that holds the cell text, colours and columns. It is created in the constructor
    ''' and attached to PictureBox1 in DrawHeadTable. Its MouseOver and MouseLeave events are
    ''' handled near the end of the class.
    ''' </summary>
    Public WithEvents oGridlist As TorneRel.Libraries.StockGridView.StockGridList
    ''' <summary>
    ''' Set True only at the end of LoadControl. Until then, property setters only store their
    ''' values for LoadControl to apply, and SelectedValueChanged does not start requests.
    ''' </summary>
    Private bLoaded As Boolean = False
    ''' <summary>
    ''' True when no web service request is outstanding. GetWebservice sets it False before calling
    ''' ReturnValueAsync, and the reply handler's Finally block sets it back. The radio-button
    ''' handlers also clear it for the length of their redraw.
    ''' </summary>
    Private bGetWS As Boolean = True
    ''' <summary>
    ''' Set after a list selection has already started a request, so the Enter KeyDown that follows
    ''' does not start a second one. The KeyDown and KeyPress handlers reset it on each key.
    ''' </summary>
    Private bKeyDown As Boolean = False
    ''' <summary>
    ''' True when the wheel turned the combo while its list was closed. SelectedValueChanged then
    ''' skips the request, so scrolling through sectors with the wheel does not fetch each one.
    ''' </summary>
    Private bMouseWheel As Boolean = False
    ''' <summary>
    ''' Measured minimum pixel width for the five columns, where index 0 is column 1.
    ''' SetMinColumnWidth fills it, and ResizeGrid uses it as a floor.
    ''' </summary>
    Private arrMinWidthColumn(4) As Long
    ''' <summary>
    ''' Widest sample text expected in each column, with index 0 for column 1. SetArrTextColumn sets
    ''' it and SetMinColumnWidth measures it.
    ''' </summary>
    Private arrTextColumn(4) As String
    
    ''' <summary>
    ''' Service proxy whose ReturnValueAsync replies arrive in WebServices_ReturnValueCompleted. It
    ''' is created with the control, so the Url and transport properties can configure it before
    ''' LoadControl runs.
    ''' </summary>
    Private WithEvents WebServices As New Service
    ''' <summary>
    ''' Loaded market, sector and symbol series. Each reply refills it, and DataInProcess updates it
    ''' in place.
    ''' </summary>
    Dim oList As clsListOfSymbol
    ''' <summary>
    ''' Text the combo shows when no sector is chosen. GetWebservice refuses to send a request while
    ''' the combo shows this text in any letter case.
    ''' </summary>
    Dim TextComboDefault As String = "Select Group"
    Public DictPage As New Dictionary(Of String, clsPage)
    ''' <summary>
    ''' Parser for live messages. DataInProcess loads each text into it and then reads MsgType and
    ''' fields by index.
    ''' </summary>
    Dim oMsg As TorneRel.Libraries.BroadcastMsg.Message
    
    ''' <summary>
    ''' Column widths as percentages of PictureBox1's width. Column 1 takes 25 and each of the four
    ''' value columns takes 18.75, so 25 + 4 × 18.75 = 100.
    ''' </summary>
    Private Const SizeCol1 As Integer = 25
    Private Const SizeCol2 As Double = 18.75

    ''' <summary>
    ''' Signature DataIn uses to marshal a message onto the UI thread.
    ''' </summary>
    Public Delegate Sub DataInHandler(ByVal strDataIn As String)

#Region "Event"
    Public Event Active()
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event ItemChanged(ByVal Name As String, ByVal Symbol As String)
    Public Event Drag(ByVal Symbol As String, ByVal Color As Color)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event MouseDoubleClickColumn(ByVal Symbol As String)
#End Region

#Region "Properties"
    ''' <summary>
    ''' Sent as the first argument of each ReturnValueAsync request. The KeyAuth property replaces
    ''' it.
    ''' </summary>
    Private m_KeyAuth As String = "YOUR_KEY_AUTH"

    Private m_AutoComplete As Boolean
    Private m_ValueColor, m_HighlightColor, m_HeaderBgColor, m_FontHeaderColor, m_GridColor As Color
    Private m_BgColor As Color
    Private m_FontSize As Integer
    Private m_FontName As String
    Private m_Url As String
    Private strSectorName As String
    Private strSectorID As String
    Private strListOfSector As String
    Private m_Period As Integer
    Private m_BgComboBoxColor As Color
    Private m_FontComboBoxColor As Color
    Private m_NormalColor As Color
    Private m_SymbolList As String
    Private m_TimeServer As String
    Private m_CompareType As enumCompType

    Private m_SortHeaderBgColor As Color = Color.Crimson
    ''' <summary>
    ''' Like the other appearance properties, this setter ignores an unchanged value. After loading
    ''' it pushes the new value to the grid and repaints; before loading, LoadControl applies the
    ''' stored value.
    ''' </summary>
    Public Property SortHeaderBgColor() As Color
        Get
            Return m_SortHeaderBgColor
        End Get
        Set(ByVal value As Color)
            If m_SortHeaderBgColor <> value Then
                m_SortHeaderBgColor = value
                If bLoaded Then
                    SetSortHeaderBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' A non-empty name is written into the combo text only if it appears in the combo's
    ''' AutoCompleteCustomSource. Any other value is stored but leaves the combo unchanged.
    ''' </summary>
    Public Property SymbolList() As String
        Get
            Return m_SymbolList
        End Get
        Set(ByVal value As String)
            If m_SymbolList = value Then Exit Property
            m_SymbolList = value
            If m_SymbolList <> "" Then
                If CheckInAutoComplete(m_SymbolList) Then ComboBox_Sector.Text = m_SymbolList
            End If
        End Set
    End Property

    ''' <summary>
    ''' DataInProcess parses this with CDate and formats it as yyyy-MM-dd to find today's key in
    ''' each series. It must therefore hold text CDate can read before live messages arrive,
    ''' otherwise each message fails and is reported through SendErrorMsg.
    ''' </summary>
    Public Property TimeServer() As String
        Get
            Return m_TimeServer
        End Get
        Set(ByVal value As String)
            m_TimeServer = value
        End Set
    End Property

    ''' <summary>
    ''' Set from the radio buttons by InitialCompType. It is sent to the host through ItemChanged
    ''' after conversion with CType to String.
    ''' </summary>
    Public Property CompareType() As enumCompType
        Get
            Return m_CompareType
        End Get
        Set(ByVal value As enumCompType)
            m_CompareType = value
        End Set
    End Property

    Public ReadOnly Property PanelToolbar() As Panel
        Get
            Return Panel1
        End Get
    End Property
    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return PictureBox1
        End Get
    End Property
    ''' <summary>
    ''' The setter swaps the field that the layout, colour and event code in this class all use.
    ''' </summary>
    Public Property ComboBox() As ComboBox
        Get
            Return ComboBox_Sector
        End Get
        Set(ByVal value As ComboBox)
            ComboBox_Sector = value
        End Set
    End Property
    ''' <summary>
    ''' Colour for text cells: symbol names, the No Data message, and any value cell whose text is
    ''' not numeric. The Drag event also carries this colour.
    ''' </summary>
    Public Property NormalColor() As Color
        Get
            Return m_NormalColor
        End Get
        Set(ByVal value As Color)
            If m_NormalColor = value Then Exit Property
            m_NormalColor = value
            If bLoaded Then
                SetNormalColor()
                PictureBox1.Refresh()
            End If
        End Set
    End Property

    Public Property BgComboBoxColor() As Color
        Get
            Return m_BgComboBoxColor
        End Get
        Set(ByVal value As Color)
            If m_BgComboBoxColor <> value Then
                m_BgComboBoxColor = value
                If bLoaded Then SetBgComboBoxColor()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Public so a host can reapply the colour. As in the other appearance helpers, an error is
    ''' reported through SendErrorMsg instead of being thrown.
    ''' </summary>
    Public Sub SetBgComboBoxColor()
        Try
            ComboBox_Sector.BackColor = m_BgComboBoxColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetBgComboBoxColor ", ex.Message)
        End Try
    End Sub

    Public Property FontComboBoxColor() As Color
        Get
            Return m_FontComboBoxColor
        End Get
        Set(ByVal value As Color)
            If m_FontComboBoxColor <> value Then
                m_FontComboBoxColor = value
                If bLoaded Then SetFontComboBoxColor()
            End If
        End Set
    End Property

    Public Sub SetFontComboBoxColor()
        Try
            ComboBox_Sector.ForeColor = m_FontComboBoxColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontComboBoxColor ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Number of days shown in lbPeriod. InitialNewPeriod sends this value plus two with each
    ''' request. A change after loading neither refreshes the label nor starts a new request.
    ''' </summary>
    Public Property Period() As Integer
        Get
            Return m_Period
        End Get
        Set(ByVal value As Integer)
            m_Period = value
        End Set
    End Property
    ''' <summary>
    ''' Decides how the combo starts a request. When True, a list selection or Enter in KeyDown
    ''' starts one; when False, only Enter in KeyPress does. After loading, the setter reapplies the
    ''' combo style.
    ''' </summary>
    Public Property AutoComplete() As Boolean
        Get
            Return m_AutoComplete
        End Get
        Set(ByVal value As Boolean)
            m_AutoComplete = value
            If bLoaded Then initialAutoComplete()
        End Set
    End Property

    ''' <summary>
    ''' Current sector. While it is empty, DataInProcess drops every live message.
    ''' InitialParamSector sets it from the combo text, and Enter on a name not in DictSector clears
    ''' it.
    ''' </summary>
    Public Property SectorName() As String
        Get
            Return strSectorName
        End Get
        Set(ByVal value As String)
            If strSectorName = value Then Exit Property
            strSectorName = value
        End Set
    End Property
    ''' <summary>
    ''' Sector number as text. It is sent first in the request parameter, and for SI messages
    ''' DataInProcess uses it as a field index, so it must convert with CDbl.
    ''' </summary>
    Public Property SectorID() As String
        Get
            Return strSectorID
        End Get
        Set(ByVal value As String)
            If strSectorID = value Then Exit Property
            strSectorID = value
        End Set
    End Property
    ''' <summary>
    ''' Sector catalogue text in the form name|number|symbol;symbol;..., with entries separated by
    ''' #. InitialTempSector parses it during LoadControl, and changing it later does not rebuild
    ''' DictSector.
    ''' </summary>
    Public Property ListOfSector() As String
        Get
            Return strListOfSector
        End Get
        Set(ByVal value As String)
            If strListOfSector = value Then Exit Property
            strListOfSector = value
        End Set
    End Property

    ''' <summary>
    ''' The address is also pushed to the proxy at once, so it applies to the next request even
    ''' after loading.
    ''' </summary>
    Public Property Url() As String
        Get
            Return m_Url
        End Get
        Set(ByVal value As String)
            If m_Url = value Then Exit Property
            m_Url = value
            WebServices.Url = m_Url
        End Set
    End Property

    ''' <summary>
    ''' A font change alters the measured minimum widths. The setter therefore remeasures before
    ''' resizing the columns and repainting.
    ''' </summary>
    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            If m_FontName = value Then Exit Property
            m_FontName = value
            If bLoaded Then
                SetFontName()
                SetMinColumnWidth()
                ResizeGrid()
                PictureBox1.Refresh()
            End If

        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            If m_FontSize = value Then Exit Property
            m_FontSize = value
            If bLoaded Then
                SetFontSize()
                SetMinColumnWidth()
                ResizeGrid()
                PictureBox1.Refresh()
            End If
        End Set
    End Property

    Public Property BgColor() As Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal value As Color)
            If m_BgColor = value Then Exit Property
            m_BgColor = value
            If bLoaded Then
                SetBgcolor()
                PictureBox1.Refresh()
            End If

        End Set
    End Property

    ''' <summary>
    ''' Applied as both the grid's column border colour and its outer border colour.
    ''' </summary>
    Public Property GridColor() As Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal value As Color)
            If value = m_GridColor Then Exit Property
            m_GridColor = value
            If bLoaded Then
                SetGridColor()
                PictureBox1.Refresh()
            End If
        End Set
    End Property

    Public Property KeyAuth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal value As String)
            If value = m_KeyAuth Then Exit Property
            m_KeyAuth = value
        End Set
    End Property
    'Property เปลี่ยนสีตัวเลข
    Public Property ValueColor() As Color
        Get
            Return m_ValueColor
        End Get
        Set(ByVal value As Color)
            If m_ValueColor = value Then Exit Property
            m_ValueColor = value
            If bLoaded Then
                SetValueColor()
                PictureBox1.Refresh()
            End If
        End Set
    End Property
    Public Property HighlightColor() As Color
        Get
            Return m_HighlightColor
        End Get
        Set(ByVal value As Color)
            If m_HighlightColor = value Then Exit Property
            m_HighlightColor = value
            If bLoaded Then
                PictureBox1.Refresh()
            End If
        End Set
    End Property
    Public Property FontHeaderColor() As Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal value As Color)
            If m_FontHeaderColor = value Then Exit Property
            m_FontHeaderColor = value
            If bLoaded Then
                SetFontHeaderColor()
                PictureBox1.Refresh()

            End If
        End Set
    End Property
    Public Property HeaderBgColor() As Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal value As Color)
            If m_HeaderBgColor = value Then Exit Property
            m_HeaderBgColor = value
            If bLoaded Then
                SetHeaderBgColor()
                PictureBox1.Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' These write-only transport settings each cast the service object to the base protocol type
    ''' that owns the setting, such as HttpWebClientProtocol for the proxy, so later requests use
    ''' it.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            Dim pxy As HttpWebClientProtocol = WebServices
            pxy.Proxy = value
        End Set
    End Property
    ''' <summary>
    ''' WebClientProtocol measures Timeout in milliseconds.
    ''' </summary>
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            If Not WebServices Is Nothing Then
                Dim webClient As WebClientProtocol
                webClient = Me.WebServices
                webClient.Timeout = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal Value As Boolean)
            If Not WebServices Is Nothing Then Me.WebServices.MyKeepAlive = Value
        End Set
    End Property
    Public WriteOnly Property SetMySoapVersion() As SoapProtocolVersion
        Set(ByVal Value As SoapProtocolVersion)
            If Not WebServices Is Nothing Then
                Dim webClient As SoapHttpClientProtocol
                webClient = Me.WebServices
                webClient.SoapVersion = Value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion() As Version
        Set(ByVal Value As Version)
            If Not WebServices Is Nothing Then Me.WebServices.MyHttpVersion = Value
        End Set
    End Property
#End Region

#Region "Function & Sub ปกติ"
    Public Sub OnEsc()
    End Sub
    ''' <summary>
    ''' Moves focus to the sector combo so the user can type or pick a sector.
    ''' </summary>
    Public Sub OnSpaceBar()
        ComboBox_Sector.Focus()
    End Sub

    ''' <summary>
    ''' Row 0 is the header row, and the grid's matrices number columns from 1 to 5.
    ''' </summary>
    Private Sub SetHeaderBgColor()
        Dim intColumn As Int32

        Try
            With oGridlist
                For intColumn = 1 To 5
                    .BackColorMatrix(0, intColumn) = m_HeaderBgColor
                Next
            End With

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetHeaderBgColor ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The header text colour is shared by the period label, both radio buttons, the header cells
    ''' and the grid's PolygonColor.
    ''' </summary>
    Private Sub SetFontHeaderColor()
        Dim i As Int32
        Try
            lbPeriod.ForeColor = m_FontHeaderColor
            rdbSET.ForeColor = m_FontHeaderColor
            rdbSector.ForeColor = m_FontHeaderColor
            For i = 1 To 5
                oGridlist.ForeColorMatrix(0, i) = m_FontHeaderColor
            Next
            oGridlist.PolygonColor = m_FontHeaderColor

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontHeaderColor ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' With no symbols loaded, only the merged No Data cell (1,1) is coloured. Otherwise the loop
    ''' treats the symbol count as the row count, which DrawRow guarantees. For each filled row it
    ''' colours the symbol cell and each non-numeric value cell; SetValueColor colours the numeric
    ''' value cells.
    ''' </summary>
    Private Sub SetNormalColor()
        Dim i As Int32
        Try
            If oList.ListOfSymbol.Count = 0 Then
                oGridlist.ForeColorMatrix(1, 1) = m_NormalColor
                Exit Sub
            End If

            With oGridlist
                For i = 1 To oList.ListOfSymbol.Count
                    If .TextMatrix(i, 1) <> "" Then
                        .ForeColorMatrix(i, 1) = m_NormalColor
                        If (Not IsNumeric(.TextMatrix(i, 2))) Then .ForeColorMatrix(i, 2) = m_NormalColor
                        If (Not IsNumeric(.TextMatrix(i, 3))) Then .ForeColorMatrix(i, 3) = m_NormalColor
                        If (Not IsNumeric(.TextMatrix(i, 4))) Then .ForeColorMatrix(i, 4) = m_NormalColor
                        If (Not IsNumeric(.TextMatrix(i, 5))) Then .ForeColorMatrix(i, 5) = m_NormalColor
                    End If
                Next
            End With

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetValueColor ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Counterpart of SetNormalColor: only value cells whose text IsNumeric accepts get ValueColor.
    ''' For example "1.25" qualifies, but "-" or an empty cell keeps the normal colour.
    ''' </summary>
    Private Sub SetValueColor()
        Dim i As Integer
        Try
            If oList.ListOfSymbol.Count = 0 Then Exit Sub
            With oGridlist
                For i = 1 To oList.ListOfSymbol.Count
                    If .TextMatrix(i, 1) <> "" Then
                        If (IsNumeric(.TextMatrix(i, 2))) Then .ForeColorMatrix(i, 2) = (m_ValueColor)
                        If (IsNumeric(.TextMatrix(i, 3))) Then .ForeColorMatrix(i, 3) = (m_ValueColor)
                        If (IsNumeric(.TextMatrix(i, 4))) Then .ForeColorMatrix(i, 4) = (m_ValueColor)
                        If (IsNumeric(.TextMatrix(i, 5))) Then .ForeColorMatrix(i, 5) = (m_ValueColor)
                    End If
                Next
            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetValueColor ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Measures each sample text from arrTextColumn in the current font on PictureBox1's graphics
    ''' and stores the rounded width, so SetArrTextColumn must run first. For example, a value
    ''' sample measuring 96.6 pixels gives value columns a floor of 97.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Dim intColumn As Int32
        Dim szString As SizeF
        Dim fo As Font
        Dim g As Graphics
        Try
            g = Graphics.FromHwnd(PictureBox1.Handle)
            fo = New Font(m_FontName, m_FontSize)
            For intColumn = 1 To 5
                szString = g.MeasureString(arrTextColumn(intColumn - 1), fo)
                arrMinWidthColumn(intColumn - 1) = Math.Round(szString.Width)
            Next
            fo.Dispose()
            g.Dispose()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetMinColumnWidth", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Gives each column its share of PictureBox1's width, unless the share is below that column's
    ''' measured minimum. At width 400, column 1 gets 100 and each value column gets 75. At width
    ''' 200 a value column's share is 37.5 before Integer rounding, and a larger minimum replaces
    ''' it. Nothing changes before loading or while the box has no area.
    ''' </summary>
    Private Sub ResizeGrid()
        Dim intColumn As Int32
        Dim tempWidth As Integer = 0
        Try
            If (bLoaded) Then
                If PictureBox1.Width > 0 And PictureBox1.Height > 0 And bLoaded Then
                    For intColumn = 1 To 5
                        If intColumn = 1 Then
                            tempWidth = SizeCol1 * PictureBox1.Width / 100
                        Else
                            tempWidth = SizeCol2 * PictureBox1.Width / 100
                        End If
                        If (tempWidth < arrMinWidthColumn(intColumn - 1)) Then
                            tempWidth = arrMinWidthColumn(intColumn - 1)
                        End If
                        oGridlist.ColumnWidth(intColumn) = tempWidth
                    Next
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ResizeGrid ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces all rows with one row whose first cell spans the five columns and reads No Data,
    ''' and drops the current sort through UnSorted. It returns early when oList holds no symbols,
    ''' so callers that also empty oList must call this first.
    ''' </summary>
    Public Sub ClearGrid()
        Try
            If oList.ListOfSymbol.Count = 0 Then Exit Sub

            With oGridlist
                .RemoveAllItem()
                .AddItem("")
                .MergeColumnMatrix(1, 1) = 5
                .TextMatrix(1, 1) = "No Data"
                .TextAlignMatrix(1, 1) = StockGridList.TextAlign.Middle
                .ForeColorMatrix(1, 1) = m_NormalColor
                .UnSorted()
            End With

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ClearGrid ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Takes the sector from the combo text. The number comes from GetSectorNoBySectorName for that
    ''' text.
    ''' </summary>
    Private Sub InitialParamSector()
        Try
            SectorName = ComboBox_Sector.Text
            SectorID = GetSectorNoBySectorName(ComboBox_Sector.Text)

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialParamSubSymbolType ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A checked SET radio means Market comparison; otherwise the comparison is Sector.
    ''' </summary>
    Private Sub InitialCompType()
        Try
            If rdbSET.Checked Then
                CompareType = enumCompType.Market
            Else
                CompareType = enumCompType.Sector
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialParamSubSymbolType ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Entry point for live messages from any thread. Invoke runs DataInProcess on the control's UI
    ''' thread and waits for it to finish. Any exception, such as one raised because the control's
    ''' handle does not exist yet, is discarded here.
    ''' </summary>
    Public Sub DataIn(ByVal strText As String)
        Try
            Me.Invoke(New DataInHandler(AddressOf DataInProcess), strText)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DataIn("SI,40.00;144.33;2779.37;229.32;3721.87;58.70;0.00;369.88;10588.52;27.28;412.30;2965.87;556.48;186.84;9.72;3402.73;0.00;0.00;0.00;9.78;1250.48;238.74;0.00;81.48;56.54;379.66;431.39;48.16;157.02;0.00;0.00;44.94;15:50:19;2008-12-22;;")
    End Sub

    Private Function SetValueForCal(ByVal strList As List(Of String)) As String
        Dim strValue As String = ""
        Try
            strValue = String.Join(";", strList.ToArray)
        Catch ex As Exception
        End Try
        Return strValue
    End Function

    ''' <summary>
    ''' Only IU, SI and LE return True. Any other type, including an empty one, returns False.
    ''' </summary>
    Public Function ChkTypeMsg(ByVal Msgtype As String) As Boolean

        Try

            If Msgtype = "IU" Then
                Return True
            ElseIf Msgtype = "SI" Then
                Return True
            ElseIf Msgtype = "LE" Then
                Return True
            End If


        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Each series in oList is a SortedList keyed by the yyyy-MM-dd date taken from TimeServer. If
    ''' today's key exists, its value is replaced. Otherwise the entry at index 0, the oldest since
    ''' such keys sort by date, is removed and today is added, so the window keeps its length. With
    ''' keys for days 1 to 30, a message on day 31 removes day 1.
    ''' </summary>
    Public Sub DataInProcess(ByVal TextDataIn As String)
        Dim keyMarket As String = ""
        Dim KeySector As String = ""
        Dim KeySymbol As String = ""
        Dim intSI As Integer
        Dim strIndexSymbol As String = ""
        Dim tempSymbol As String
        Dim strValueMaket As String
        Dim strValueSector As String
        Dim strValueSymbol As String
        Dim keyLE As String = ""
        
        Try
            ' The text is parsed before the checks so that MsgType can be read. The message is
            ' then dropped if no sector or sector number is set, the text is empty, a request is
            ' outstanding (its reply replaces the data anyway), or the type is not one of the
            ' three handled.
            oMsg.DataInMsg(TextDataIn)
            If SectorName <> "" Then
                If SectorID = "" Then
                    Exit Sub
                End If
                If TextDataIn = "" Then Exit Sub
                If bGetWS = False Then Exit Sub
                If Not ChkTypeMsg(oMsg.MsgType) Then Exit Sub
            Else
                Exit Sub
            End If

            Select Case oMsg.MsgType
                Case "IU"
                    strIndexSymbol = oMsg.GetValue(SET_IU.Symbol)
                    ' Only index updates whose symbol field is "A" change the market series. Other
                    ' IU messages are ignored.
                    If strIndexSymbol = "A" Then
                        strValueMaket = oMsg.GetValue(SET_IU.LastPrice)
                        keyMarket = CDate(TimeServer).ToString("yyyy-MM-dd")
                        ' Nothing is updated until a reply has loaded symbols, so live messages
                        ' never start a series on their own.
                        If oList.ListOfSymbol.Count > 0 Then
                            If oList.SortValueMarket.ContainsKey(keyMarket) Then
                                oList.SortValueMarket(keyMarket) = strValueMaket
                            Else
                                ' A new day: removing index 0 before adding keeps the count equal
                                ' to the loaded window.
                                oList.SortValueMarket.RemoveAt(0)
                                oList.SortValueMarket.Add(keyMarket, strValueMaket)
                            End If
                            oList.ShowData(Me)
                            PictureBox1.Refresh()
                        End If
                    End If

                Case "SI"
                    ' The field read is SectorID minus one, so SectorID "5" reads field 4. A
                    ' non-numeric SectorID raises here and is reported with the message type.
                    intSI = CDbl(SectorID) - 1
                    strValueSector = oMsg.GetValue(intSI)

                    KeySector = CDate(TimeServer).ToString("yyyy-MM-dd")
                    If oList.ListOfSymbol.Count > 0 Then
                        If oList.SortValueSector.ContainsKey(KeySector) Then
                            oList.SortValueSector(KeySector) = strValueSector
                        Else
                            oList.SortValueSector.RemoveAt(0)
                            oList.SortValueSector.Add(KeySector, strValueSector)
                        End If

                        oList.ShowData(Me)
                        PictureBox1.Refresh()
                    End If

                Case "LE"
                    ' The last field of an LE message names the sector. Messages for any other
                    ' sector are ignored.
                    keyLE = oMsg.GetValue(oMsg.GetFieldCount - 1)
                    If keyLE <> SectorName Then Exit Sub
                    tempSymbol = oMsg.GetValue(SET_LE.Symbol)
                    strValueSymbol = oMsg.GetValue(SET_LE.LastPrice)
                    KeySymbol = CDate(TimeServer).ToString("yyyy-MM-dd")
                    If oList.ListOfSymbol.Count > 0 Then
                        ' Every list entry with a matching name is updated, not just the first.
                        For Each objSymbolInList As clsSymbol In oList.ListOfSymbol
                            If objSymbolInList.NameSymbol = tempSymbol Then
                                If objSymbolInList.SortValueSymbol.ContainsKey(KeySymbol) Then
                                    Dim tempChangeNewValue As String = CType(objSymbolInList.SortValueSymbol(KeySymbol), String)
                                    ' Today's value is replaced only when it differs at two
                                    ' decimals. For example, stored 12.341 and incoming 12.344
                                    ' both format as 12.34, so the stored text stays. The grid is
                                    ' redrawn either way.
                                    If CDbl(tempChangeNewValue).ToString("#,##0.00") <> CDbl(strValueSymbol).ToString("#,##0.00") Then
                                        objSymbolInList.SortValueSymbol(KeySymbol) = strValueSymbol
                                    End If
                                Else
                                    objSymbolInList.SortValueSymbol.RemoveAt(0)
                                    objSymbolInList.SortValueSymbol.Add(KeySymbol, strValueSymbol)
                                End If

                            End If
                        Next
                        oList.ShowData(Me)
                        PictureBox1.Refresh()
                    End If

            End Select

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DataIn Case " & oMsg.MsgType & " ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns Period plus two as text; for example, Period 30 gives "32". This becomes the last
    ''' part of the request parameter.
    ''' </summary>
    Private Function InitialNewPeriod() As String
        Dim strValue As String = ""
        Try
            strValue = Period + 2
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function InitialNewPeriod ", ex.Message)
        End Try
        Return strValue
    End Function
    ''' <summary>
    ''' Starts at most one request at a time. It does nothing while bGetWS is False or while the
    ''' combo shows the default text. The combo is disabled and bGetWS cleared before the call, and
    ''' the reply handler's Finally block undoes both.
    ''' </summary>
    Private Sub GetWebservice()
        Try
            If bGetWS = True Then
                If ComboBox_Sector.Text.ToUpper <> "SELECT GROUP" Then
                    ComboBox_Sector.Enabled = False

                    bGetWS = False
                    InitialParamSector()
                    InitialCompType()

                    ' The parameter is SectorID|SectorName|days, for example 5|NAME|32 when Period
                    ' is 30. The ItemChanged and StartGetWs events below fire as soon as the
                    ' request is sent, not when the reply arrives.
                    WebServices.ReturnValueAsync(m_KeyAuth, "090", SectorID & "|" & SectorName & "|" & InitialNewPeriod)

                    RaiseEvent ItemChanged("SectorSymbol", SectorName)
                    RaiseEvent ItemChanged("SortType", CType(CompareType, String))
                    RaiseEvent StartGetWs("", "")
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetWebservice ", ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Parses date;value pairs separated by # into a dictionary in text order, so d1;10.5#d2;10.7
    ''' gives two entries. A repeated date or a pair without ";" raises; it is shown in a message
    ''' box and reported, and the entries read so far are returned. Empty input gives an empty
    ''' dictionary.
    ''' </summary>
    Public Function SetValueToDict(ByVal strValue As String)
        Dim DictData As New Dictionary(Of String, String)
        Dim i As Integer
        Try
            If strValue <> "" Then
                For i = 0 To UBound(strValue.Split("#"))
                    DictData.Add(strValue.Split("#")(i).Split(";")(0), strValue.Split("#")(i).Split(";")(1))
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            RaiseEvent SendErrorMsg("Function SetValueToDict ", ex.Message)
        End Try
        Return DictData
    End Function
    ''' <summary>
    ''' Same pair format as SetValueToDict, but stored in a SortedList so entries stay ordered by
    ''' key. Keys in yyyy-MM-dd form therefore sort by date. Errors are swallowed, and the entries
    ''' read before the failure are kept.
    ''' </summary>
    Public Function SetValueToSort(ByVal tempValue As String) As SortedList
        Dim tempSort As New SortedList
        Dim i As Integer
        Try
            If tempValue <> "" Then
                For i = 0 To UBound(tempValue.Split("#"))
                    tempSort.Add(tempValue.Split("#")(i).Split(";")(0), tempValue.Split("#")(i).Split(";")(1))
                Next
            End If
        Catch ex As Exception
        End Try
        Return tempSort
    End Function
    
    ''' <summary>
    ''' Empties DictPage and the market, sector and symbol data in oList before a reply is loaded.
    ''' </summary>
    Private Sub ClearDataDefault()
        DictPage.Clear()
        oList.ListOfSymbol.Clear()
        oList.SortValueMarket.Clear()
        oList.SortValueSector.Clear()
    End Sub

#End Region

#Region "Sub GetWebservice"

    ''' <summary>
    ''' A reply is a set of comma-separated parts. Part 0 is market|pairs, part 1 is sector|pairs,
    ''' and each later part is symbol|pairs, where pairs uses the date;value#date;value format of
    ''' SetValueToSort.
    ''' </summary>
    Private Sub WebServices_ReturnValueCompleted(ByVal sender As Object, ByVal e As ReturnValueCompletedEventArgs) Handles WebServices.ReturnValueCompleted

        Dim tempResult As String = ""
        Dim arrSplit() As String = Nothing
        Try
            ' A reply containing EXCEPTION or ERROR in any case leaves the current grid and data
            ' as they are. The Finally block still re-enables the combo, sets bGetWS and raises
            ' LoadComplete.
            If (InStr(e.Result.ToUpper, "EXCEPTION") > 0) Or (InStr(e.Result.ToUpper, "ERROR") > 0) Then
                Exit Sub
            End If
            tempResult = e.Result
            ' ClearGrid must run before ClearDataDefault, because ClearGrid returns early once
            ' oList holds no symbols.
            ClearGrid()
            ClearDataDefault()
            If tempResult <> "" Then
                Dim i As Integer
                Dim objSymbol As clsSymbol
                ' strLastPrice is declared outside the per-symbol loop and is cleared for each
                ' symbol.
                Dim strLastPrice As String = ""

                '-------------------------------------Cut data & Insert record to List DefineData--------------------------------------------
                arrSplit = tempResult.Split(",")
                oList.NameMarket = arrSplit(0).Split("|")(0)
                oList.SortValueMarket = SetValueToSort(arrSplit(0).Split("|")(1))
                oList.NameSector = arrSplit(1).Split("|")(0)
                oList.SortValueSector = SetValueToSort(arrSplit(1).Split("|")(1))
                ' Symbols are built only when the sector series is non-empty. Otherwise no rows
                ' are laid out, and the grid keeps what ClearGrid left.
                If arrSplit(1).Split("|")(1) <> "" Then
                    For i = 2 To UBound(arrSplit)
                        objSymbol = New clsSymbol
                        strLastPrice = ""
                        objSymbol.NameSymbol = arrSplit(i).Split("|")(0)
                        objSymbol.DictSymbol = SetValueToDict(arrSplit(i).Split("|")(1))

                        ' Aligns each symbol to the market's dates. A date the symbol has is
                        ' copied. For a missing date, the symbol's dates are walked, remembering
                        ' the last value not later than the market date, and that value is stored
                        ' at the first later symbol date. Market d1, d2, d3 with symbol d1=10 and
                        ' d3=12 gives d1=10, d2=10, d3=12. A market date after the symbol's last
                        ' date gets no entry; one before its first date gets an empty value.
                        For Each KeyMarket As String In oList.SortValueMarket.Keys
                            If objSymbol.DictSymbol.ContainsKey(KeyMarket) = False Then
                                For Each keySymbol As String In objSymbol.DictSymbol.Keys
                                    ' Both keys must be text CDate can read. Otherwise the whole
                                    ' reply stops here, is reported, and the grid stays cleared.
                                    If CDate(keySymbol) > CDate(KeyMarket) Then
                                        objSymbol.SortValueSymbol.Add(KeyMarket, strLastPrice)
                                        Exit For
                                    Else
                                        strLastPrice = objSymbol.DictSymbol(keySymbol)
                                    End If
                                Next
                            Else
                                objSymbol.SortValueSymbol.Add(KeyMarket, objSymbol.DictSymbol(KeyMarket))
                            End If
                        Next
                        oList.ListOfSymbol.Add(objSymbol)
                    Next

                    ' DrawRow creates one empty row per symbol before ShowData is called. The Beta
                    ' sort follows, and then sorting is switched off on every column.
                    DrawRow()
                    oList.ShowData(Me)
                    SetSortBeginColumn()
                    SetNonSortColumn()
                End If


            End If

            ' The repaint runs in every path that passes the error check, including an empty
            ' reply, which leaves the grid cleared.
            PictureBox1.Refresh()

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub WebServices_ReturnValueCompleted ", ex.Message)
        Finally
            ' Re-enabling the combo raises EnabledChanged, whose handler moves focus to
            ' PictureBox1.
            ComboBox_Sector.Enabled = True
            bGetWS = True   'บอกว่าสามารถ Get webservice ต่อไปได้
            RaiseEvent LoadComplete("", "")
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Sorts the rows by Beta, highest first, through the grid's own sort. It runs after each load
    ''' and after each comparison switch.
    ''' </summary>
    Private Sub SetSortBeginColumn()
        Try
            oGridlist.CurrentColumnSort = oGridlist.GetColumnByName(StatColumn.Beta.ToString())
            oGridlist.TypeSorting = StockGridList.TypeSort.Descending
            oGridlist.SortProcess(oGridlist.GetColumnByName(StatColumn.Beta.ToString()))
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetSortBeginCol ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Turns off CanSort on each column, leaving the order set by SetSortBeginColumn.
    ''' </summary>
    Private Sub SetNonSortColumn()
        Try
            For Each clsCol As TorneRel.Libraries.StockGridView.clsColumn In oGridlist.Columns
                clsCol.CanSort = False
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetNonSortColumn ", ex.Message)
        End Try
    End Sub

    Private Function SetValueSymbolToList(ByVal strValue As String)
        Dim DictData As New Dictionary(Of String, String)
        Dim i As Integer
        Dim strLastPrice As String = ""
        Try
            If strValue <> "" Then
                For i = 0 To UBound(strValue.Split("#"))
                    DictData.Add(strValue.Split("#")(i).Split(";")(0), strValue.Split("#")(i).Split(";")(1))
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function SetValueToList ", ex.Message)
        End Try
        Return DictData
    End Function

    Private Sub SetAllSymbolToList()
        Dim Count As Integer
        Dim CountAll As Integer
        Dim objSymbol As clsSymbol
        Try
            CountAll = oList.ListOfSymbol.Count
            Count = DictSector(SectorName).ValueSymbol.Count
            If CountAll > 0 And Count > 0 Then
                If CountAll <> Count Then
                    For Each tempName As String In DictSector(SectorName).ValueSymbol
                        If Not oList.ChkSymbolInList(tempName) Then
                            objSymbol = New clsSymbol
                            objSymbol.NameSymbol = tempName
                            oList.ListOfSymbol.Add(objSymbol)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetAllSymbolToList ", ex.Message)
        End Try

    End Sub
#Region "Sub_and_Function"
    ''' <summary>
    ''' The panel, period label, grid and picture box share one background colour.
    ''' </summary>
    Private Sub SetBgcolor()
       
        Try
            lbPeriod.BackColor = BgColor
            Me.Panel1.BackColor = BgColor
            Me.oGridlist.BackColor = BgColor
            PictureBox1.BackColor = BgColor

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetBgcolor", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The temporary Font is built first so that values the Font constructor rejects, such as a
    ''' size of zero or less, raise before the grid is changed.
    ''' </summary>
    Private Sub SetFontName()
        Try
            Dim font As New Font(m_FontName, m_FontSize)
            font.Dispose()
            oGridlist.FontName = m_FontName
        Catch ex As Exception
            RaiseEvent SendErrorMsg("SetFontName", ex.Message)
        End Try
    End Sub

    Private Sub SetFontSize()
        Try
            oGridlist.FontSize = m_FontSize

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontSize", ex.Message)
        End Try
    End Sub

    Private Sub SetGridColor()
        Try
            oGridlist.ColumnBorderColor = m_GridColor
            oGridlist.BorderColor = m_GridColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetGridColor", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Default is Crimson, from the field initialiser.
    ''' </summary>
    Private Sub SetSortHeaderBgColor()
        Try
            oGridlist.SortColor = m_SortHeaderBgColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetSortHeaderBgColor ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Lays out the toolbar from the grid. The combo is as wide as column 1, the period label sits
    ''' 10 pixels to its right, and the SET radio sits 20 pixels past the label's width. The panel
    ''' is one pixel taller than the combo. Only LoadControl calls this, so later column resizes do
    ''' not move these controls.
    ''' </summary>
    Private Sub SetPositionControl()
        Try
            ComboBox_Sector.Top = 0
            ComboBox_Sector.Left = 0
            ComboBox_Sector.Width = oGridlist.ColumnWidth(1)
            lbPeriod.Top = 3
            lbPeriod.Left = ComboBox_Sector.Width + (10)

            rdbSET.Top = 3
            rdbSET.Left = ComboBox_Sector.Width + lbPeriod.Width + (20)

            Panel1.Height = ComboBox_Sector.Height + 1
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetPositionCombo", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' True only for non-empty text found in the combo's AutoCompleteCustomSource.
    ''' </summary>
    Private Function CheckInAutoComplete(ByVal text As String) As Boolean
        If text <> "" Then
            If ComboBox_Sector.AutoCompleteCustomSource.Contains(text) Then Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Builds DictSector from ListOfSector only while DictSector is empty. Entries split on #,
    ''' fields on |, and the third field's symbols on ;, so "NAME|5|S1;S2" creates sector NAME with
    ''' number 5 and symbols S1 and S2. Blank entries and blank names are skipped, and a repeated
    ''' name keeps its first entry. An entry with fewer than three fields raises and stops the
    ''' parse, keeping the sectors already added.
    ''' </summary>
    Private Sub InitialTempSector()
        Dim arrSplit() As String
        Dim arrSymbol() As String
        Dim i As Byte
        Dim j As Integer
        Dim objSector As clsSector
        Try
            If strListOfSector <> "" Then
                If DictSector.Count <> 0 Then Exit Sub
                Dim temp() As String = Nothing
                arrSplit = Split(strListOfSector, "#")
                arrSymbol = Nothing
                For i = 0 To UBound(arrSplit)
                    If arrSplit(i) <> "" Then
                        temp = Split(arrSplit(i), "|")
                        If temp(0) <> "" Then
                            If Not DictSector.ContainsKey(temp(0)) Then
                                objSector = New clsSector
                                objSector.Name = temp(0)
                                objSector.No = temp(1)
                                arrSymbol = temp(2).Split(";")
                                For j = 0 To UBound(arrSymbol)
                                    objSector.ValueSymbol.Add(arrSymbol(j))
                                Next
                                DictSector.Add(objSector.Name, objSector)
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialSector ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A sector name that is empty or not in DictSector is cleared, and the combo shows the default
    ''' text. This keeps GetWebservice from requesting an unknown sector at load.
    ''' </summary>
    Private Sub InitialComboSector()
        Try
            If SectorName = "" OrElse DictSector.ContainsKey(SectorName) = False Then
                SectorName = ""
                ComboBox_Sector.Text = TextComboDefault
            Else
                ComboBox_Sector.Text = SectorName
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialComboSector ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' When on, the combo gets an editable box with a drop-down list and suggestions. When off, it
    ''' uses the Simple style, with the list shown under the box and no suggestions.
    ''' </summary>
    Private Sub initialAutoComplete()
        Try
            If m_AutoComplete Then
                ComboBox_Sector.DropDownStyle = ComboBoxStyle.DropDown
                ComboBox_Sector.AutoCompleteMode = AutoCompleteMode.Suggest

            Else

                ComboBox_Sector.DropDownStyle = ComboBoxStyle.Simple
                ComboBox_Sector.AutoCompleteMode = AutoCompleteMode.None
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub initialAutoComplete", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' These sample texts set the narrowest width each column may take. Column 1 gets a
    ''' symbol-length text, and each value column gets a grouped number with four decimals.
    ''' </summary>
    Private Sub SetArrTextColumn()
        Try
            arrTextColumn(0) = "XXXXXX RESOURC"
            arrTextColumn(1) = "0,000,000.0000"
            arrTextColumn(2) = "0,000,000.0000"
            arrTextColumn(3) = "0,000,000.0000"
            arrTextColumn(4) = "0,000,000.0000"

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetArrTextColumn ", ex.Message)
        End Try
    End Sub

    'Sub CreateTable ใส่ค่าเริ่มต้นให้กับ Grid เพือให้แสดงผลขึ้นมา
    Private Sub DrawHeadTable()
        Dim strNameColumn As String = ""
        Dim dblSizeColumn As Double = 0
        Dim sngColumn As Single
        Dim objColumn As TorneRel.Libraries.StockGridView.clsColumn
        Try

            With oGridlist

                ' Adds the five columns in order, each sized from its share of the current picture
                ' width. The lookups after the loop find columns by these same names, either as
                ' literals or from StatColumn members' ToString.
                For sngColumn = 1 To 5      'มี 5 column
                    If sngColumn = 1 Then
                        strNameColumn = "Symbol"
                        dblSizeColumn = SizeCol1
                    ElseIf sngColumn = 2 Then
                        strNameColumn = "Beta"
                        dblSizeColumn = SizeCol2
                    ElseIf sngColumn = 3 Then
                        strNameColumn = "Alpha"
                        dblSizeColumn = SizeCol2
                    ElseIf sngColumn = 4 Then
                        strNameColumn = "Corr Coeff"
                        dblSizeColumn = SizeCol2
                    ElseIf sngColumn = 5 Then
                        strNameColumn = "Coeff Deter"
                        dblSizeColumn = SizeCol2
                    End If
                    .AddColumn(strNameColumn, dblSizeColumn * PictureBox1.Width / 100, m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.Middle)
                    .InitialEditColumn(strNameColumn, Math.Round(dblSizeColumn * PictureBox1.Width / 100), StockGridList.TypeColumnSort.None)
                    .FontBoldMatrix(0, sngColumn) = True
                    
                Next
                .PolygonColor = m_FontHeaderColor
                .ColumnBorder3D = System.Windows.Forms.Border3DStyle.Adjust
                .TopPos = ComboBox_Sector.Height
                objColumn = oGridlist.GetColumnByName(StatColumn.Symbol.ToString())
                ' Symbol sorts as text, and the four value columns sort as DOUBLE2, so the Beta
                ' sort is numeric.
                objColumn.TypeColumn = StockGridList.TypeColumnSort.STRING
                objColumn = oGridlist.GetColumnByName(StatColumn.Beta.ToString())
                objColumn.TypeColumn = StockGridList.TypeColumnSort.DOUBLE2
                objColumn = oGridlist.GetColumnByName(StatColumn.Alpha.ToString())
                objColumn.TypeColumn = StockGridList.TypeColumnSort.DOUBLE2
                objColumn = oGridlist.GetColumnByName("Corr Coeff")
                objColumn.TypeColumn = StockGridList.TypeColumnSort.DOUBLE2
                objColumn = oGridlist.GetColumnByName("Coeff Deter")
                objColumn.TypeColumn = StockGridList.TypeColumnSort.DOUBLE2
                ' Attaches the grid to PictureBox1 and switches off row selection and the user's
                ' column swapping, sorting and resizing.
                .PictureBox = PictureBox1
                .AutoScrollBar = True
                .ColumnHeaderVisible = True
                .CanSelectionRow = False
                .CanSwapColumn = False
                .CanSortByColumn = False
                .CanResizeColumn = False
                ' Starts with the single merged No Data row, the same state ClearGrid restores.
                .AddItem("")
                .MergeColumnMatrix(1, 1) = 5
                .TextMatrix(1, 1) = "No Data"
                .ForeColorMatrix(1, 1) = m_NormalColor
                .TextAlignMatrix(1, 1) = StockGridList.TextAlign.Middle
            End With

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub CreateTable ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the rows with one empty row per loaded symbol, left-aligned in column 1 and
    ''' right-aligned in the value columns. With no symbols it leaves the grid as it is. The colour
    ''' helpers depend on this one-row-per-symbol layout.
    ''' </summary>
    Private Sub DrawRow()
        Dim strRow As Byte
        Try
            'ถ้าใน ListOfSymbol ไม่ว่าง Addrow แถวเปล่าๆ ลงไปเท่ากับ จำนวนของข้อมูล
            If oList.ListOfSymbol.Count = 0 Then Exit Sub
            oGridlist.RemoveAllItem()
            For strRow = 1 To oList.ListOfSymbol.Count
                With oGridlist
                    .AddItem("")
                    .TextAlignMatrix(strRow, 1) = StockGridList.TextAlign.Left
                    .TextAlignMatrix(strRow, 2) = StockGridList.TextAlign.Right
                    .TextAlignMatrix(strRow, 3) = StockGridList.TextAlign.Right
                    .TextAlignMatrix(strRow, 4) = StockGridList.TextAlign.Right
                    .TextAlignMatrix(strRow, 5) = StockGridList.TextAlign.Right

                End With
            Next


        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawRow ", ex.Message)
        End Try
    End Sub


#End Region

#Region "Sub LoadControl"
    Private Sub SetTextPeriod()
        Dim colIndex As Integer = 0
        Try
            ' Period 30 gives "Period  30  Days". The label is set only during loading.
            lbPeriod.Text = "Period  " & Period & "  Days"

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetTextPeriod ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors CompareType onto the radio buttons. During LoadControl bLoaded is still False, so
    ''' the CheckedChanged handlers do nothing. Errors are ignored.
    ''' </summary>
    Public Sub SetCompareType()
        Try
            If (CompareType = enumCompType.Market) Then
                rdbSET.Checked = True
            Else
                rdbSector.Checked = True
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Runs once, and the order matters. Sample texts are set before they are measured,
    ''' DrawHeadTable runs before cells are coloured, and InitialTempSector fills DictSector before
    ''' InitialComboSector checks the name. GetWebservice comes last so the request uses the final
    ''' sector and comparison. bLoaded is set only afterwards, so setters and SelectedValueChanged
    ''' stay passive during loading.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If (Not bLoaded) Then
                SetArrTextColumn()      'set ขนาด column กรณีที่ตัวใหญ่สุด
                SetMinColumnWidth()     'set ให้ขนาด column กว้างไม่ต่ำกว่า arrTextColumn
                DrawHeadTable()         'วาง header และข้อความ "NO Data"
                DrawRow()               'add record ลง grid
                SetTextPeriod()         'set text Period
                InitialTempSector()
                InitialComboSector()    'ใส่ค่าเริ่มต้นให้ combo Sector 
                SetCompareType()
                initialAutoComplete()   'set การใช้ AutoComplete ของ ComboBox
                SetGridColor()
                SetBgcolor()
                SetBgComboBoxColor()
                SetFontComboBoxColor()
                SetFontSize()           'size ของตัวอักษรใน Grid
                SetFontName()           'ชื่อ font ของตัวอักษร
                SetPositionControl()   'set การวาง Control
                SetSortHeaderBgColor()
                GetWebservice()
                bLoaded = True
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub LoadControl ", ex.Message)
        End Try
    End Sub

#End Region

    Private Sub wcBetaViewBySector_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        Try
            ' Hands wheel scrolling over the control to the grid.
            oGridlist.OnMouseWheel(sender, e)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub wcBetaViewBySector_MouseWheel ", ex.Message)
        End Try
    End Sub

    Private Sub wcBetaViewBySector_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
           

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub wcBetaViewBySector_Load", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The designer controls are created first, then the grid, the data list and the message parser
    ''' the other methods rely on. The grid stays empty until LoadControl runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Try
            InitializeComponent()
            oGridlist = New TorneRel.Libraries.StockGridView.StockGridList
            oList = New clsListOfSymbol
            oMsg = New TorneRel.Libraries.BroadcastMsg.Message
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub New ", ex.Message)
        End Try
    End Sub

#Region "Event"


    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Dim colIndex As Integer = 0
        Dim rowIndex As Integer = 0

        Try
            ' The grid's OnMouseDown serves as the hit test. Only a double-click on a data row of
            ' column 1 that has text raises MouseDoubleClickColumn, with the symbol.
            If (oGridlist.OnMouseDown(e.X, e.Y)) Then       'มีการคลิก
                colIndex = 0
                rowIndex = 0
                colIndex = oGridlist.ColSel
                rowIndex = oGridlist.RowSel
                If Not oGridlist Is Nothing And oList.ListOfSymbol.Count > 0 Then
                    If rowIndex > 0 Then
                        If (colIndex = 1) Then
                            If (oGridlist.TextMatrix(rowIndex, 1) <> "") Then
                                RaiseEvent MouseDoubleClickColumn(oGridlist.TextMatrix(rowIndex, 1))

                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDoubleClick ", ex.Message)
        End Try
    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Dim colIndex As Integer = 0
        Dim rowIndex As Integer = 0

        Try
            ' A press on a data row that has a symbol reacts by button: right raises OpenWith with
            ' the symbol, left raises Drag with the symbol and NormalColor, and any other button
            ' raises OpenWith with an empty string. The symbol is read from column 1 whichever
            ' column was hit.
            If (oGridlist.OnMouseDown(e.X, e.Y)) Then       'มีการคลิก
                colIndex = 0
                rowIndex = 0
                colIndex = oGridlist.ColSel
                rowIndex = oGridlist.RowSel

                If Not oGridlist Is Nothing And oList.ListOfSymbol.Count > 0 Then
                    If rowIndex > 0 Then
                        If oGridlist.TextMatrix(rowIndex, 1) <> "" Then
                            If e.Button = MouseButtons.Right Then
                                RaiseEvent OpenWith(oGridlist.TextMatrix(rowIndex, 1))
                            ElseIf e.Button = MouseButtons.Left Then
                                RaiseEvent Drag(oGridlist.TextMatrix(rowIndex, 1), m_NormalColor)
                            Else
                                RaiseEvent OpenWith("")
                            End If
                        End If
                    End If

                End If
            End If

            ' Raised after every handled press, whether or not a row was hit.
            RaiseEvent Active()

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDown ", ex.Message)
        End Try
    End Sub

    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        Try
            ' Recomputes the column widths for the new size before repainting.
            ResizeGrid()
            PictureBox1.Refresh()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_Resize ", ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_Sector_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Sector.EnabledChanged
        Try

            ' Runs on both disabling and re-enabling, so focus leaves the combo when a request
            ' starts and again when it ends.
            PictureBox1.Focus()

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboBox_Sector_EnabledChanged ", ex.Message)
        End Try
    End Sub


    Private Sub ComboBox_Sector_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox_Sector.KeyDown
        Try
            ' With AutoComplete on, Enter starts a request if the upper-cased text is a DictSector
            ' key, unless a list selection already started one. Otherwise a blank combo gets the
            ' default text, SectorName is cleared so live messages stop, and the grid is emptied.
            If e.KeyCode = Keys.Enter Then
                If m_AutoComplete Then
                    If Not bKeyDown Then
                        ' The lookup upper-cases the typed text, so DictSector keys match only
                        ' when stored in upper case.
                        If ComboBox_Sector.Text <> "" And DictSector.ContainsKey(ComboBox_Sector.Text.ToUpper) Then
                            GetWebservice()
                        Else
                            If ComboBox_Sector.Text = "" Then
                                ComboBox_Sector.Text = TextComboDefault
                            End If
                            SectorName = ""
                            ClearGrid()
                            PictureBox1.Refresh()
                        End If
                    End If
                End If
            End If
            bKeyDown = False

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboBox_Sector_KeyDown ", ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_Sector_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox_Sector.KeyPress
        Try
            ' KeyPress reports Enter as character 13. This handler covers AutoComplete off and
            ' follows the same steps as KeyDown.
            If Asc(e.KeyChar) = 13 Then
                If Not m_AutoComplete Then
                    If ComboBox_Sector.Text <> "" And DictSector.ContainsKey(ComboBox_Sector.Text.ToUpper) Then
                        GetWebservice()
                    Else
                        If ComboBox_Sector.Text = "" Then
                            ComboBox_Sector.Text = TextComboDefault
                        End If
                        SectorName = ""
                        ClearGrid()
                        PictureBox1.Refresh()
                    End If
                End If
            End If
            bKeyDown = False
            

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboBox_Sector_KeyPress ", ex.Message)
        End Try
    End Sub


    Private Sub ComboBox_Sector_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox_Sector.MouseWheel
        ' bMouseWheel is True only when the wheel turns the combo while its list is closed or the
        ' combo is disabled.
        If ComboBox_Sector.DroppedDown And ComboBox_Sector.Enabled Then
            bMouseWheel = False
        Else
            bMouseWheel = True
        End If
    End Sub

    Private Sub ComboBox_Sector_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Sector.DropDown
        ' Opening the list lets a selection from it start a request again.
        bMouseWheel = False
    End Sub

    ''' <summary>
    ''' With AutoComplete on, a change of selection after loading starts a request, unless the wheel
    ''' changed it. bKeyDown then stops the Enter that often follows from starting another.
    ''' </summary>
    Private Sub ComboBox_Sector_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Sector.SelectedValueChanged
        Try
            If m_AutoComplete Then
                If Not bMouseWheel Then
                    If bLoaded Then
                        GetWebservice()
                        bKeyDown = True
                    End If
                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboBox_Sector_SelectedValueChanged ", ex.Message)
        End Try
    End Sub

    Private Sub Panel1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseDown
        Try
            RaiseEvent Active()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub Panel1_MouseDown ", ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_Sector_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox_Sector.MouseDown

        ' Pressing the combo while idle with a real sector chosen raises Drag with the sector
        ' name, as a grid row does with its symbol.
        If bGetWS Then
            If Not SectorName = "" Then
                If Not SectorName = TextComboDefault Then
                    RaiseEvent Drag(SectorName, m_NormalColor)
                End If
            End If
        End If
    End Sub

    Private Sub oGridlist_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridlist.MouseLeave
        Try
            ' Raised before the bGetWS check, so the host is told even during a request. The
            ' cursor is updated only when idle.
            RaiseEvent MouseLeaveColumn(False)
            If (bGetWS = False) Then Exit Sub
            If (Row > 0 And Col = 1) Then
                If oGridlist.TextMatrix(Row, Col) <> "" Then
                    PictureBox1.Cursor = Cursors.Hand
                Else
                    PictureBox1.Cursor = Cursors.Default
                End If
            Else
                PictureBox1.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridlist_MouseLeave ", ex.Message)
        End Try
    End Sub

    Private Sub oGridlist_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridlist.MouseOver
        ' While idle, hovering a header cell raises MouseOverColumn with its trimmed text if that
        ' text is not numeric; a blank header or a data row raises it with an empty string, and a
        ' numeric header raises nothing. The cursor turns into a hand over non-empty symbol cells.
        If (bGetWS = False) Then Exit Sub
        Try

            If (Row = 0) Then
                If oGridlist.TextMatrix(Row, Col) <> "" Then
                    If (Not IsNumeric(oGridlist.TextMatrix(Row, Col))) Then RaiseEvent MouseOverColumn(oGridlist.TextMatrix(Row, Col).Trim)
                Else
                    RaiseEvent MouseOverColumn("")
                End If
            Else
                RaiseEvent MouseOverColumn("")
            End If


            If (Row > 0 And Col = 1) Then
                If oGridlist.TextMatrix(Row, Col) <> "" Then
                    PictureBox1.Cursor = Cursors.Hand
                Else
                    PictureBox1.Cursor = Cursors.Default

                End If
            Else
                PictureBox1.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridVertical_MouseOver", ex.Message)
        End Try
    End Sub
#End Region

    Private Sub rdbSET_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbSET.CheckedChanged
        ' Switching comparison redraws the loaded data without a new request. Both radios raise
        ' CheckedChanged on a switch, and each handler acts only for the radio now checked, so the
        ' work runs once. bGetWS is held False during the redraw, as during a request.
        If bLoaded Then
            If oList.ListOfSymbol.Count > 0 Then
                If rdbSET.Checked Then
                    bGetWS = False
                    InitialCompType()
                    oList.ShowData(Me)
                    SetSortBeginColumn()
                    SetNonSortColumn()
                    PictureBox1.Refresh()
                    RaiseEvent ItemChanged("SortType", CType(CompareType, String))
                    bGetWS = True
                End If
            End If
        End If
    End Sub

    Private Sub rdbSector_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbSector.CheckedChanged
        ' Sector-side counterpart of rdbSET_CheckedChanged. It runs only when this radio becomes
        ' checked and symbols are loaded.
        If bLoaded Then
            If oList.ListOfSymbol.Count > 0 Then
                If rdbSector.Checked Then
                    bGetWS = False
                    InitialCompType()
                    oList.ShowData(Me)
                    SetSortBeginColumn()
                    SetNonSortColumn()
                    PictureBox1.Refresh()
                    RaiseEvent ItemChanged("SortType", CType(CompareType, String))
                    bGetWS = True
                End If
            End If
        End If

    End Sub


    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SetSortBeginColumn()
    End Sub
End Class
