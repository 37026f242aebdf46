' A Windows Forms user control that asks a web service for the dated value series of one chosen
' symbol and of its market, industry and sector. It shows the Beta, Alpha, Corr Coeff and Coeff
' Deter results in a sixteen-row grid that it draws on PictureBox1. Every request goes through
' GetWebService, which locks the inputs and marks a request pending until
' WebServices_ReturnValueCompleted splits the reply and hands it to PaintDataDoWork. That method
' aligns each series to the market dates and runs ShowCompMarket, ShowCompIndustry and
' ShowCompSector, which share one Beta object and write rows 3-6, 8-11 and 13-16. After a load,
' DataIn applies live broadcast messages by replacing the last value of a series and recomputing
' its block. LoadControl must run once before styling properties reach the grid; until then their
' setters only store values.
Imports clsGridList

Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.WebService.wsRef
Imports TorneRel.Libraries.DailyBeta
Imports System.ComponentModel
Imports TorneRel.Libraries.EncryptCharacter



''' <summary>
''' The grid uses 1-based rows and columns throughout. Row 1 is the header, and rows 2, 7 and 12 are
''' the titles of the market, industry and sector blocks. Each block title is followed by four
''' window rows labelled Display, 6, 30 and 90 in column 1. Columns 2 to 5 hold the four results.
''' </summary>
Public Class wcBetaView
    ' declare file global
    Private gDC As System.Drawing.Graphics
    ''' <summary>
    ''' Set True in LoadControl's Finally block, even when setup failed. Until then, property
    ''' setters only store their values, and LoadControl applies the stored values in one pass.
    ''' </summary>
    Private Loaded As Boolean
    ''' <summary>
    ''' Five entries, indices 0 to 4, for grid columns 1 to 5. Each holds the pixel width of that
    ''' column's sample text in arrTextColumn at the current font. ResizeGrid uses it as the floor
    ''' for the column.
    ''' </summary>
    Private arrMinWidthColumn(4) As Long
    Private arrTextColumn(4) As String
    ''' <summary>
    ''' True while no service request is outstanding. GetWebService sets it False, and the
    ''' completion handler's Finally sets it back. This makes a second request, live DataIn updates,
    ''' combo selection loads and the drag offer wait until the reply arrives.
    ''' </summary>
    Private FlagGetWS As Boolean = True
    ''' <summary>
    ''' Set by SelectedValueChanged after it has already committed the symbol, so the Enter KeyDown
    ''' that follows does not commit it a second time. Both key handlers clear it after every key.
    ''' </summary>
    Private FlagKeyDown As Boolean
    ''' <summary>
    ''' True after the wheel turns over the closed combo. It stops SelectedValueChanged from loading
    ''' each symbol scrolled past. A wheel turn over the open list, or any commit through
    ''' SetValueComboBox, clears it.
    ''' </summary>
    Private FlagMouseWheel As Boolean
    ''' <summary>
    ''' Market dates in the reverse order of the reply, rebuilt by AddDataOfMarket.
    ''' ChkValueForCalulate reads it to align every other series, so the market series must be
    ''' parsed before the others.
    ''' </summary>
    Private listDateMarket As New List(Of String)
    ' con & var -Type Symbol
    Private MarketID As String
    ''' <summary>
    ''' Industry and sector IDs taken from the reply. DataIn turns them into field positions inside
    ''' IV and SI broadcast messages.
    ''' </summary>
    Private IndusID As String
    Private SectorID As String

    ' con & var -Type Symbol name
    Private SymbolName As String
    ''' <summary>
    ''' Block names from the reply, used in the title rows as " symbol - name".
    ''' </summary>
    Private MarketName As String
    Private IndusName As String
    Private SectorName As String

    ''' <summary>
    ''' Declared without a type, so it is an Object, and DataInMsg, MsgType and GetValue are bound
    ''' at run time. DataIn parses each broadcast into it, then reads fields by position.
    ''' </summary>
    Private oMsg = New Message
    ' ------ grid variable --------
    Const SizeCol1 = 28
    ''' <summary>
    ''' Column widths in percent of PictureBox1's width: 28 for the label column and 18 for each of
    ''' the four value columns, which add up to 100. At 500 pixels the label column gets 140 pixels
    ''' and each value column gets 90.
    ''' </summary>
    Const SizeCol2 As Double = 18

    ''' <summary>
    ''' Row is the grid row last clicked, and RowOld is the row SetBgcolor left unpainted. ActiveRow
    ''' is the row HighLightRow last highlighted. All three use the grid's 1-based numbering, where
    ''' 0 means no row was hit.
    ''' </summary>
    Private Row As Integer
    Private RowOld As Integer
    Private ActiveRow As Integer

    ''' <summary>
    ''' Filled by the host. When the shown symbol is a key of dictIndustry, IV broadcasts are read
    ''' for it at the key's value + 4. dictSector works the same way for SI broadcasts, at the key's
    ''' value - 1. DataIn reads both maps directly, so the host must assign them before live data
    ''' arrives.
    ''' </summary>
    Public dictIndustry As Dictionary(Of String, Integer)
    Public dictSector As Dictionary(Of String, Integer)

    ''' <summary>
    ''' Created in the constructor. WithEvents routes its MouseOver and MouseLeave events to the
    ''' handlers in the Grid Events region.
    ''' </summary>
    Private WithEvents oGridlist As clsGridList.clsGridList


#Region "Public Event"
    ''' <summary>
    ''' Notifications to the host. SendErrorMsg carries each exception these methods catch and
    ''' report, with the method's name. StartGetWs with LoadComplete, and EnableLoading with
    ''' DisableLoading, bracket each service request. ItemChanged reports the current settings after
    ''' a reply.
    ''' </summary>
    Public Event Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
    Public Event Active()
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer)
    Public Event ItemChanged(ByVal Name As String, ByVal Symbol As String)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event EnableLoading()
    Public Event DisableLoading()
#End Region

#Region "Properties"
    Private m_AutoComplete As Boolean = True
    Private m_GridColor As System.Drawing.Color = Color.DimGray
    Private m_BgColor As System.Drawing.Color = Color.Black
    Private m_FontSize As Integer = 10
    Private m_FontName As String = "MS Sans Serif"
    ''' <summary>
    ''' Passed as the first argument of each ReturnValueAsync call.
    ''' </summary>
    Private m_KeyAuth As String = "YOUR_KEY_AUTH"
    Private m_URL As String = ""
    ''' <summary>
    ''' Service proxy, created with the control. WithEvents connects its ReturnValueCompleted event
    ''' to WebServices_ReturnValueCompleted. The Web service properties below write straight through
    ''' to it.
    ''' </summary>
    Private WithEvents WebServices As Service = New Service()
    Private m_SymbolList As String = ""
    ''' <summary>
    ''' The requested range, normalized to yyyy-MM-dd before each request. DataIn only acts while
    ''' m_EndDate equals today's date in that same format.
    ''' </summary>
    Private m_StartDate As String = ""
    Private m_EndDate As String = ""

    ''' <summary>
    ''' Styling colors that the Set... helpers write into grid cells. As a Color structure, each
    ''' holds Color.Empty until the host sets it.
    ''' </summary>
    Private m_HeaderBgColor As System.Drawing.Color
    Private m_SubHeaderBgColor As System.Drawing.Color
    Private m_FontHeaderColor As System.Drawing.Color
    Private m_ValueColor As System.Drawing.Color
    Private m_TitleBgColor As System.Drawing.Color
    Private m_HighlightColor As System.Drawing.Color
    ''' <summary>
    ''' Baseline of the last applied symbol and range. CheckValueChang compares against it to decide
    ''' whether assigning SymbolList should send a new request.
    ''' </summary>
    Private OldStartDate As Date
    Private OldEndDate As Date
    Private OldSymbolList As String = ""
    Private m_BgComboBoxColor As Drawing.Color
    ''' <summary>
    ''' m_DefaultStartDate is the earliest start a request outside graph mode may use. GetWebService
    ''' raises any earlier start to it, and LoadControl puts it in the start picker.
    ''' </summary>
    Private m_DefaultEndDate As String
    Private m_DefaultStartDate As String

    ''' <summary>
    ''' True when the control shows a range picked in a graph. LoadControl then hides the toolbar
    ''' inputs and labels rows 3, 8 and 13 'Calendar Graph', and GetWebService skips the
    ''' default-start clamp.
    ''' </summary>
    Private _bOpenFromGrahp As Boolean
    Private m_FontComboBoxColor As Drawing.Color


    Public Property OpenFromGrahp() As Boolean
        Get
            Return _bOpenFromGrahp
        End Get
        Set(ByVal value As Boolean)
            _bOpenFromGrahp = value
        End Set
    End Property

    Public Property DefaultEndDate() As String
        Get
            Return m_DefaultEndDate
        End Get
        Set(ByVal value As String)
            If m_DefaultEndDate <> value Then
                m_DefaultEndDate = value
            End If
        End Set
    End Property

    Public Property DefaultStartDate() As String
        Get
            Return m_DefaultStartDate
        End Get
        Set(ByVal value As String)
            If m_DefaultStartDate <> value Then
                m_DefaultStartDate = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like each styling property below, the setter ignores an unchanged value and stores a new
    ''' one. It applies the value to the control only after LoadControl has run, because LoadControl
    ''' applies all stored values itself.
    ''' </summary>
    Public Property BgComboBoxColor() As Drawing.Color
        Get
            Return m_BgComboBoxColor
        End Get
        Set(ByVal value As Drawing.Color)
            If m_BgComboBoxColor <> value Then
                m_BgComboBoxColor = value
                If Loaded Then
                    SetBgComboBoxColor()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Public, so the host can reapply the color at any time; a failure is reported through
    ''' SendErrorMsg instead of being thrown.
    ''' </summary>
    Public Sub SetBgComboBoxColor()
        Try
            Me.ComboBox.BackColor = m_BgComboBoxColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetBgComboBoxColor ", ex.Message)
        End Try
    End Sub

    Public Property FontComboBoxColor() As Drawing.Color
        Get
            Return m_FontComboBoxColor
        End Get
        Set(ByVal value As Drawing.Color)
            If m_FontComboBoxColor <> value Then
                m_FontComboBoxColor = value
                If Loaded Then
                    SetFontComboBoxColor()
                End If
            End If
        End Set
    End Property
    Public Sub SetFontComboBoxColor()
        Try
            Me.ComboBox.ForeColor = m_FontComboBoxColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontComboBoxColor ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Exposes the toolbar panel and the drawing surface so the host can place or style them.
    ''' </summary>
    Public ReadOnly Property PanelToolbar() As Panel
        Get
            Return pnlControl
        End Get
    End Property

    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return Me.PictureBox1
        End Get
    End Property
    ''' <summary>
    ''' SetBgComboBoxColor and SetFontComboBoxColor style whatever combo this property returns.
    ''' </summary>
    Public Property [ComboBox]() As System.Windows.Forms.ComboBox
        Get
            Return Me.ComboBox_AutoComplete
        End Get
        Set(ByVal value As System.Windows.Forms.ComboBox)
            Me.ComboBox_AutoComplete = value
        End Set
    End Property

    ''' <summary>
    ''' After load, the setter also recolors columns 2-5 of the clicked Row. SetHighlightColor
    ''' leaves row 1, the header, unchanged.
    ''' </summary>
    Public Property HighlightColor() As System.Drawing.Color
        Get
            Return m_HighlightColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_HighlightColor <> value Then
                m_HighlightColor = value
                If Loaded Then
                    SetHighlightColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property TitleBgColor() As System.Drawing.Color
        Get
            Return m_TitleBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_TitleBgColor <> value Then
                m_TitleBgColor = value
                If Loaded Then
                    SetTitleBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property ValueColor() As System.Drawing.Color
        Get
            Return m_ValueColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_ValueColor <> value Then
                m_ValueColor = value
                If Loaded Then
                    SetValueColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property


    Public Property FontHeaderColor() As System.Drawing.Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_FontHeaderColor <> value Then
                m_FontHeaderColor = value
                If Loaded Then
                    SetFontHeaderColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property SubHeaderBgColor() As System.Drawing.Color
        Get
            Return m_SubHeaderBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_SubHeaderBgColor <> value Then
                m_SubHeaderBgColor = value
                If Loaded Then
                    SetSubHeaderBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property HeaderBgColor() As System.Drawing.Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_HeaderBgColor <> value Then
                m_HeaderBgColor = value
                If Loaded Then
                    SetHeaderBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
#Region " Web service "
    ''' <summary>
    ''' Write-only settings that go straight to the service proxy, so they affect requests made
    ''' after they are set.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As Net.WebProxy
        Set(ByVal Value As Net.WebProxy)
            WebServices.Proxy = Value
        End Set
    End Property

    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal Value As Integer)
            If WebServices IsNot Nothing Then
                WebServices.Timeout = Value
            End If

        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal Value As Boolean)
            If WebServices IsNot Nothing Then
                WebServices.MyKeepAlive = Value
            End If

        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal Value As System.Web.Services.Protocols.SoapProtocolVersion)
            If WebServices IsNot Nothing Then
                WebServices.SoapVersion = Value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion() As Version
        Set(ByVal Value As Version)
            If WebServices IsNot Nothing Then
                WebServices.MyHttpVersion = Value
            End If
        End Set
    End Property
#End Region

    ''' <summary>
    ''' True gives a drop-down with suggestions, and False a plain text box with no suggestions. The
    ''' flag also decides which key handler commits on Enter: KeyDown when True, KeyPress when
    ''' False. After load, the new mode is applied at once.
    ''' </summary>
    Public Property AutoComplete() As Boolean
        Get
            Return m_AutoComplete
        End Get
        Set(ByVal value As Boolean)
            m_AutoComplete = value
            If Loaded Then
                initialAutoComplete()
            End If
        End Set
    End Property

    ''' <summary>
    ''' EndDate and StartDate only store values. A new range is sent only when SymbolList is
    ''' assigned or GO is pressed.
    ''' </summary>
    Public Property EndDate() As String
        Get
            Return m_EndDate
        End Get
        Set(ByVal value As String)
            m_EndDate = value
        End Set
    End Property

    Public Property StartDate() As String
        Get
            Return m_StartDate
        End Get
        Set(ByVal value As String)
            m_StartDate = value
        End Set
    End Property

    ''' <summary>
    ''' The setter always stores the value. It sends a request only after load, only when the symbol
    ''' is in the combo's suggestion list, and only when CheckValueChang sees a new symbol or range.
    ''' In every other case it only runs AlertWarningMsg, which shows a message only when the end
    ''' picker is before the start picker.
    ''' </summary>
    Public Property SymbolList() As String
        Get
            Return m_SymbolList
        End Get
        Set(ByVal value As String)
            m_SymbolList = value
            If Loaded AndAlso CheckInAutoComplete(m_SymbolList) AndAlso CheckValueChang() Then
                ComboBox_AutoComplete.Text = m_SymbolList
                GetWebService()
            Else
                AlertWarningMsg()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Declared without a type, so it is an Object. The setter converts the value with CStr and
    ''' gives the address to the proxy at once.
    ''' </summary>
    Public Property URL()
        Get
            Return m_URL
        End Get
        Set(ByVal value)
            m_URL = CStr(value)
            WebServices.URL = m_URL
        End Set
    End Property

    Public Property KeyAuth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal value As String)
            If (m_KeyAuth <> value) Then
                m_KeyAuth = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' A font change alters the measured minimum widths. So, after load, the setter applies the
    ''' font, re-measures, resizes the columns and repaints, in that order.
    ''' </summary>
    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            If (m_FontName <> value) Then
                m_FontName = value
                If Loaded Then
                    SetFontName()
                    SetMinColumnWidth()
                    ResizeGrid()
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
            If (m_FontSize <> value) Then
                m_FontSize = value
                If Loaded Then
                    SetFontSize()
                    SetMinColumnWidth()
                    ResizeGrid()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property BgColor() As System.Drawing.Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If (m_BgColor <> value) Then
                m_BgColor = value
                If Loaded Then
                    SetBgcolor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property GridColor() As System.Drawing.Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If (value <> m_GridColor) Then
                m_GridColor = value
                If Loaded Then
                    SetGridColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Entry point used by a graph. strSymbol is only checked against the suggestion list; the
    ''' request itself is built from m_SymbolList. Both dates are normalized to yyyy-MM-dd and sent
    ''' without the CheckValueChang test, so the same range can be loaded again. A date that CDate
    ''' cannot parse throws and is reported, and then nothing is sent.
    ''' </summary>
    Public Sub LoadDataFromGrahp(ByVal strSymbol As String, ByVal strStartDate As String, ByVal strEndDate As String, ByVal bIsOpenFromGrahp As Boolean)
        Try
            OpenFromGrahp = bIsOpenFromGrahp
            If CheckInAutoComplete(strSymbol) Then

                m_StartDate = CDate(strStartDate).ToString("yyyy-MM-dd")
                m_EndDate = CDate(strEndDate).ToString("yyyy-MM-dd")
                ' The graph label shows the range as dd/MM/yy, which differs from the yyyy-MM-dd
                ' strings sent to the service.
                lblDateTimeFromGraph.Text = CDate(m_StartDate).ToString("dd/MM/yy") & "  To  " & CDate(m_EndDate).ToString("dd/MM/yy")

                GetWebService()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub LoadDataFromGrahp ", ex.Message)
        End Try
    End Sub
    Private Sub SetFontName()
        Try
            oGridlist.FontName = m_FontName
        Catch ex As exception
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

    ''' <summary>
    ''' Paints columns 2-5 of rows 2-16 with the background color, skipping the clicked Row so its
    ''' highlight survives, and records that row in RowOld. The title rows 2, 7 and 12 are included.
    ''' So, after LoadControl, only column 1 of those rows keeps the title color until TitleBgColor
    ''' is set again.
    ''' </summary>
    Private Sub SetBgcolor()
        Try
            Me.pnlControl.BackColor = m_BgColor

            For i As Integer = 2 To 16
                If i <> Row Then
                    For j As Integer = 2 To 5
                        oGridlist.BackColorMatrix(i, j) = m_BgColor
                    Next
                End If
            Next
            RowOld = Row

        Catch ex As exception
            RaiseEvent SendErrorMsg("Sub SetBgcolor", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Draws the grid's outer border and the column-1 border of ActiveRow in the grid color.
    ''' </summary>
    Private Sub SetGridColor()
        Try
            oGridlist.BorderTextMatrix(ActiveRow, 1) = True
            oGridlist.BorderColorTextMatrix(ActiveRow, 1) = m_GridColor
            oGridlist.Border = True
            oGridlist.BorderColor = m_GridColor


        Catch ex As exception
            RaiseEvent SendErrorMsg("Sub SetGridColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Host hotkey: moves keyboard focus to the symbol box so a symbol can be typed.
    ''' </summary>
    Public Sub OnSpacebar()
        Try
            ComboBox_AutoComplete.Focus()
        Catch ex As exception
            RaiseEvent SendErrorMsg("Sub OnSpacebar", ex.Message)
        End Try
    End Sub

    ''' <summary>Esc (the host sends it also when the window is deactivated): text typed in the symbol box is dropped for the symbol shown ("Enter" before any).</summary>
    Public Sub OnEsc()
        Try
            ComboBox_AutoComplete.Text = If(m_SymbolList = "", "Enter", m_SymbolList)
        Catch ex As exception
            RaiseEvent SendErrorMsg("Sub OnEsc", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stepping by 5 from 2 visits rows 2, 7 and 12, the three block titles, and colors all five of
    ''' their columns.
    ''' </summary>
    Private Sub SetTitleBgColor()
        Try
            For i As Integer = 2 To 12 Step 5
                For j As Integer = 1 To 5
                    oGridlist.BackColorMatrix(i, j) = m_TitleBgColor
                Next
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetTitleBgColor", ex.Message)
        End Try
    End Sub

    Private Sub SetHighlightColor()
        Try
            If Row <> 1 Then
                oGridlist.BackColorMatrix(Row, 2) = m_HighlightColor
                oGridlist.BackColorMatrix(Row, 3) = m_HighlightColor
                oGridlist.BackColorMatrix(Row, 4) = m_HighlightColor
                oGridlist.BackColorMatrix(Row, 5) = m_HighlightColor
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetHighlightColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Lays out the toolbar from the label column's width. The combo sits at 0, the start picker 5
    ''' pixels after it, Label1 10 pixels after that, the end picker 20 pixels past the three, and
    ''' GO 23 pixels past all four. With a 140-pixel label column and a 20-pixel Label1: start
    ''' picker at 145, Label1 at 290, end picker at 320, GO at 463.
    ''' </summary>
    Private Sub SetPositionControl()
        Try
            ComboBox_AutoComplete.Left = 0
            ComboBox_AutoComplete.Width = oGridlist.ColumnWidth(1)

            DateTimePicker1.Left = ComboBox_AutoComplete.Width + 5
            DateTimePicker1.Width = oGridlist.ColumnWidth(1)

            Label1.Top = 3
            Label1.Left = ComboBox_AutoComplete.Width + 10 + DateTimePicker1.Width

            DateTimePicker2.Left = ComboBox_AutoComplete.Width + DateTimePicker1.Width + Label1.Width + 20
            DateTimePicker2.Width = oGridlist.ColumnWidth(1)

            Button_GO.Top = 0
            Button_GO.Left = ComboBox_AutoComplete.Width + DateTimePicker1.Width + Label1.Width + DateTimePicker2.Width + 23
            Button_GO.Width = 50

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetPositionControl", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Switches the combo between a drop-down with suggestions and a simple box without them.
    ''' </summary>
    Private Sub initialAutoComplete()
        Try
            If m_AutoComplete Then
                ComboBox_AutoComplete.DropDownStyle = ComboBoxStyle.DropDown
                ComboBox_AutoComplete.AutoCompleteMode = AutoCompleteMode.Suggest
            Else
                ComboBox_AutoComplete.DropDownStyle = ComboBoxStyle.Simple
                ComboBox_AutoComplete.AutoCompleteMode = AutoCompleteMode.None
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub initialAutoComplete", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts only a non-empty string held in the combo's AutoCompleteCustomSource. The whole
    ''' string must match exactly, so callers that read the combo upper-case the text first.
    ''' </summary>
    Private Function CheckInAutoComplete(ByVal text As String) As Boolean
        If text <> "" Then
            If ComboBox_AutoComplete.AutoCompleteCustomSource.Contains(text) Then Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Blanks columns 2-5 of rows RStart to REnd. The title rows 2, 7 and 12 also lose their title
    ''' text in column 1; every other row gets '-' in each cell. An RStart of 0 leaves the grid
    ''' untouched. The Show helpers pass the first row whose window is too long, so that row and the
    ''' rows below it in the block show dashes.
    ''' </summary>
    Private Sub ClearData(ByVal RStart As Integer, ByVal REnd As Integer)
        Try
            If RStart <> 0 Then
                For R As Integer = RStart To REnd
                    For C As Integer = 2 To 5
                        Select Case R
                            Case 2, 7, 12
                                oGridlist.TextMatrix(R, 1) = ""
                                oGridlist.TextMatrix(R, C) = ""
                            Case Else
                                oGridlist.TextMatrix(R, C) = "-"
                        End Select

                    Next
                Next
            End If
        Catch ex As exception
            RaiseEvent SendErrorMsg("Sub PainMarkToGrid ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Empties the industry and sector blocks. For title rows 7 and 12 it clears only the title
    ''' text in column 1. For rows 8-11 and 13-16 it clears value columns 2-5, keeping the window
    ''' labels.
    ''' </summary>
    Private Sub ClearRowIndusAndSector()
        Try

            For R As Integer = 7 To 16
                For C As Integer = 2 To 5

                    If R = 7 OrElse R = 12 Then
                        oGridlist.TextMatrix(R, 1) = ""
                    Else
                        oGridlist.TextMatrix(R, C) = ""
                    End If


                Next
            Next
        Catch ex As exception
            RaiseEvent SendErrorMsg("Sub PainMarkToGrid ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same as ClearRowIndusAndSector, but for the sector block only: the title in row 12, and the
    ''' values of rows 13-16.
    ''' </summary>
    Private Sub ClearRowSector()
        Try

            For R As Integer = 12 To 16
                For C As Integer = 2 To 5

                    If R = 12 Then
                        oGridlist.TextMatrix(R, 1) = ""
                    Else
                        oGridlist.TextMatrix(R, C) = ""
                    End If


                Next
            Next
        Catch ex As exception
            RaiseEvent SendErrorMsg("Sub PainMarkToGrid ", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Writes one result row. The category title goes one row up, into the block's title row (row 3
    ''' writes row 2, 8 writes 7, 13 writes 12). Only a non-empty category is written, so just the
    ''' first window of each block sets the title. Each value passes through CheckStrNull before
    ''' display.
    ''' </summary>
    Private Sub PainValueToGrid(ByVal RRow As Integer, ByVal strCategory As String, ByVal strBeta As String, ByVal strAlpha As String, ByVal strCorr As String, ByVal strCoef As String)
        Try
            With oGridlist

                If strCategory <> "" Then
                    .TextMatrix(RRow - 1, 1) = strCategory
                End If
                .TextMatrix(RRow, 2) = CheckStrNull(strBeta)
                .TextMatrix(RRow, 3) = CheckStrNull(strAlpha)
                .TextMatrix(RRow, 4) = CheckStrNull(strCorr)
                .TextMatrix(RRow, 5) = CheckStrNull(strCoef)

            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PainMarkToGrid ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enables or disables all four inputs together while a request runs. On re-enable it drops the
    ''' combo's text selection. Exceptions here are ignored rather than reported.
    ''' </summary>
    Private Sub SetVisibleControl(ByVal bVis As Boolean)
        Try
            ComboBox_AutoComplete.Enabled = bVis
            DateTimePicker1.Enabled = bVis
            DateTimePicker2.Enabled = bVis
            Button_GO.Enabled = bVis
            If bVis Then
                ComboBox_AutoComplete.SelectionLength = 0
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' An empty date is taken from its picker, a parseable one is pushed into the picker (in the
    ''' picker's own format: Mono's picker parses its text with exactly that format), and other
    ''' text goes in as is. The baseline is then set from these strings, and a non-date throws at
    ''' CType and is reported.
    ''' </summary>
    Private Sub SetValueDateTime()
        Try
            If m_StartDate = "" Then
                m_StartDate = DateTimePicker1.Value.ToString("yyyy-MM-dd")
            ElseIf IsDate(m_StartDate) Then
                DateTimePicker1.Text = CDate(m_StartDate).ToString(DateTimePicker1.CustomFormat)
            Else
                DateTimePicker1.Text = m_StartDate
            End If

            If m_EndDate = "" Then
                m_EndDate = DateTimePicker2.Value.ToString("yyyy-MM-dd")
            ElseIf IsDate(m_EndDate) Then
                DateTimePicker2.Text = CDate(m_EndDate).ToString(DateTimePicker2.CustomFormat)
            Else
                DateTimePicker2.Text = m_EndDate
            End If
            ' The baseline is taken from the strings, not from the pickers, so it matches exactly
            ' what GetWebService sends.
            OldStartDate = CType(m_StartDate, Date)
            OldEndDate = CType(m_EndDate, Date)
        Catch ex As exception
            RaiseEvent SendErrorMsg("Sub SetValueDateTime ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sends one request for m_SymbolList over the range. It does nothing when the symbol is empty,
    ''' when a reply is still pending, or when the pickers show an end before the start. Otherwise
    ''' it clears the grid, locks the inputs and marks the request pending before touching the
    ''' dates. The reply handler's Finally unlocks the inputs and clears the pending mark.
    ''' </summary>
    Private Sub GetWebService()
        Try
            If m_SymbolList <> "" Then
                If FlagGetWS AndAlso AlertWarningMsg() Then
                    ClearAllGrid()
                    SetVisibleControl(False)
                    FlagGetWS = False

                    ' Fills any empty date from its picker, or pushes a given date into its
                    ' picker, and resets the baseline before the dates are normalized below.
                    SetValueDateTime()
                    If IsDate(m_StartDate) Then
                        m_StartDate = CDate(m_StartDate).ToString("yyyy-MM-dd")
                    End If
                    If OpenFromGrahp Then
                        DateTimePicker1.Value = CDate(m_StartDate)
                    Else
                        ' Outside graph mode the start may not precede DefaultStartDate. DateDiff
                        ' counts days from the start to the default: a start 10 days before the
                        ' default gives 10 and is raised to the default, while an equal or later
                        ' start gives 0 or less and stays. DefaultStartDate must hold a date here,
                        ' or CDate throws.
                        If DateDiff(DateInterval.Day, CDate(m_StartDate), CDate(m_DefaultStartDate)) > 0 Then
                            m_StartDate = CDate(m_DefaultStartDate).ToString("yyyy-MM-dd")
                            DateTimePicker1.Value = CDate(m_StartDate)
                        End If
                    End If
                    If IsDate(m_EndDate) Then
                        m_EndDate = CDate(m_EndDate).ToString("yyyy-MM-dd")

                    End If
                    ' The argument has the form symbol|start|end, for example ABC|<start>|<end>,
                    ' with both dates as yyyy-MM-dd. The reply arrives asynchronously in
                    ' WebServices_ReturnValueCompleted.
                    WebServices.ReturnValueAsync(m_KeyAuth, "1003", m_SymbolList & "|" & m_StartDate & "|" & m_EndDate)

                    ' StartGetWs always passes the type 'SET' here, while LoadComplete later
                    ' passes an empty type.
                    RaiseEvent StartGetWs(m_SymbolList, "SET")
                    RaiseEvent EnableLoading()
                End If

            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetWebService ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Parses the market series 'date;value#date;value…' into a list of values in reply order. It
    ''' also rebuilds listDateMarket, with the dates in reverse order and each parseable date
    ''' normalized to yyyy-MM-dd. For 'd1;100#d2;101' it returns 100, 101, and listDateMarket
    ''' becomes d2, d1. An entry without ';' throws; the error is reported, and the values parsed
    ''' before it are returned.
    ''' </summary>
    Private Function AddDataOfMarket(ByVal strMarket As String) As Generic.List(Of String)
        Dim listMarket As New Generic.List(Of String)

        Dim arrEntries() As String
        Dim arrFields() As String
        Dim strDate As String = ""
        Try
            listDateMarket.Clear()
            arrEntries = strMarket.Split("#")

            For i As Integer = 0 To UBound(arrEntries)
                arrFields = arrEntries(i).Split(";")
                listMarket.Add(arrFields(1))
                If IsDate(arrFields(0)) Then
                    strDate = CDate(arrFields(0)).ToString("yyyy-MM-dd")
                Else
                    strDate = arrFields(0)
                End If
                ' Inserting at 0 reverses the order, so listDateMarket runs opposite to the
                ' returned values.
                listDateMarket.Insert(0, strDate)
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub addData ", ex.Message)
        End Try
        Return listMarket
    End Function

    ''' <summary>
    ''' Aligns a symbol, industry or sector series of 'date;value' pairs to the market dates in
    ''' listDateMarket, and returns its values in ascending date order. Dates in this series that
    ''' are not market dates are dropped. A date repeated in the input makes Dictionary.Add throw;
    ''' the error is reported and an empty list comes back, because results are collected only at
    ''' the end.
    ''' </summary>
    Private Function ChkValueForCalulate(ByVal strChk As String) As Generic.List(Of String)
        Dim listData As New Generic.List(Of String)
        Dim strDate As String = ""
        Dim strValue As String = ""
        Dim arrEntries(), arrFields() As String

        Dim dictData As New Dictionary(Of String, String)
        Dim listDateData As New Generic.List(Of String)
        Dim listDateString As New Generic.List(Of String)

        Try
            arrEntries = strChk.Split("#")
            For i As Integer = 0 To UBound(arrEntries)
                arrFields = arrEntries(i).Split(";")
                If IsDate(arrFields(0)) Then
                    strDate = CDate(arrFields(0)).ToString("yyyy-MM-dd")
                Else
                    strDate = arrFields(0)
                End If
                strValue = arrFields(1)
                ' Each date may appear once: the dictionary maps it to its value for the lookup at
                ' the end.
                dictData.Add(strDate, strValue)
                listDateString.Insert(0, strDate)

                If listDateMarket.Contains(strDate) Then
                    listDateData.Insert(0, strDate)
                End If
            Next
            strDate = ""
            strValue = ""

            strDate = ""
            strValue = ""

            ' Fills gaps so the result lines up with the market series. For each market date the
            ' series lacks, the first earlier date in listDateString is added, which carries the
            ' previous value forward when the input is in ascending date order. Example: market
            ' dates 2008-12-01, -02 and -03 with series dates -01 and -03 give -03, -01, -01.
            ' These sort to -01, -01, -03, giving three values with the 1 December value repeated.
            ' A market date earlier than every series date adds nothing, so the result is then
            ' shorter than the market list.
            For Each strMarketDate As String In listDateMarket
                If Not listDateData.Contains(strMarketDate) Then
                    For a As Integer = 0 To listDateString.Count - 1
                        strDate = listDateString(a)
                        If CDate(strMarketDate) > CDate(strDate) Then
                            listDateData.Add(strDate)
                            Exit For
                        End If
                    Next

                End If
            Next
            ' A plain string sort. yyyy-MM-dd strings sort in date order, but a date that could
            ' not be parsed keeps its raw text and may sort elsewhere.
            listDateData.Sort()
            Dim listDateA As New Generic.List(Of String)

            ' Each sorted date maps back to its value. A date added twice by the gap fill yields
            ' its value twice, which keeps the count equal to the market's.
            For b As Integer = 0 To listDateData.Count - 1
                If dictData.ContainsKey(listDateData(b)) Then
                    strValue = dictData(listDateData(b))
                    listData.Add(strValue)
                End If
            Next

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function ChkValueForCalulate ", ex.Message)
        End Try

        Return listData
    End Function

#Region "Make Data market and Incicator"
    ''' <summary>
    ''' Loads the market and symbol lists into the shared Beta object, then fills market rows 3-6
    ''' from four windows. The Display row uses index count - 2. The rows labelled 6, 30 and 90 use
    ''' that number as the index when count minus it is at least 2. The first window that fails
    ''' clears its row through row 6 to dashes and stops. With 40 symbol values, rows 3-5 get
    ''' indices 38, 6 and 30, and row 6 shows dashes.
    ''' </summary>
    Private Sub ShowCompMarket(ByVal listMarket As Generic.List(Of String), ByVal listSymbol As Generic.List(Of String))
        Dim Index As Integer
        Dim RowClear As Integer = 0
        Dim strBeta As String = ""
        Dim strAlpha As String = ""
        Dim strCorr As String = ""
        Dim strCoef As String = ""
        Dim strCategory As String = ""
        Dim arrData() As String = {"0", "6", "30", "90"}
        Dim RowBetaGrid As Integer = 0
        Dim cntSymbol As Integer = 0
        Try
            cntSymbol = listSymbol.Count

            ' InitialBeta reloads the shared libBeta. The getters below must therefore read their
            ' results before any other Show call reinitializes it with a different pair of lists.
            libBeta.InitialBeta(listMarket, listSymbol)

            For i As Integer = 0 To UBound(arrData)
                Index = -1
                If arrData(i) = "0" Then
                    ' The Display row needs at least two values; with fewer, the whole block from
                    ' row 3 down shows dashes.
                    If cntSymbol - 2 >= 0 Then
                        Index = cntSymbol - 2
                        strCategory = " " & SymbolName & " - " & MarketName
                        RowBetaGrid = 3
                    End If
                Else
                    strCategory = ""
                    If arrData(i) = "6" Then
                        If cntSymbol - 6 >= 2 Then
                            Index = 6
                            RowBetaGrid = 4
                        End If
                    ElseIf arrData(i) = "30" Then
                        If cntSymbol - 30 >= 2 Then
                            Index = 30
                            RowBetaGrid = 5
                        End If
                    ElseIf arrData(i) = "90" Then
                        If cntSymbol - 90 >= 2 Then
                            Index = 90
                            RowBetaGrid = 6
                        End If
                    End If
                End If

                ' Windows are checked from shortest to longest, so once one is too long, every
                ' later one would be too; clearing the rest and leaving the method loses nothing.
                If Index >= 0 Then
                    strBeta = libBeta.GetValueBeta(Index)
                    strAlpha = libBeta.GetValueAlpha(Index)
                    strCorr = libBeta.GetValueCorrCoeff(Index)
                    strCoef = libBeta.GetValueCoeffDeter(Index)
                    PainValueToGrid(RowBetaGrid, strCategory, strBeta, strAlpha, strCorr, strCoef)
                Else
                    If arrData(i) = "0" Then
                        RowClear = 3
                    ElseIf arrData(i) = "6" Then
                        RowClear = 4
                    ElseIf arrData(i) = "30" Then
                        RowClear = 5
                    ElseIf arrData(i) = "90" Then
                        RowClear = 6
                    End If
                    ClearData(RowClear, 6)
                    Exit Sub
                End If

            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ShowCompMarket ", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same scheme as ShowCompMarket, on industry rows 8-11: the title goes in row 7, and a window
    ''' that is too long clears its row through row 11.
    ''' </summary>
    Private Sub ShowCompIndustry(ByVal listIndustry As Generic.List(Of String), ByVal listSymbol As Generic.List(Of String))
        Dim Index As Integer
        Dim RowClear As Integer = 0
        Dim strBeta As String = ""
        Dim strAlpha As String = ""
        Dim strCorr As String = ""
        Dim strCoef As String = ""
        Dim strCategory As String = ""
        Dim arrData() As String = {"0", "6", "30", "90"}
        Dim RowBetaGrid As Integer = 0
        Dim cntSymbol As Integer = 0
        Try
            cntSymbol = listSymbol.Count

            libBeta.InitialBeta(listIndustry, listSymbol)

            For i As Integer = 0 To UBound(arrData)
                Index = -1
                If arrData(i) = "0" Then
                    If cntSymbol - 2 >= 0 Then
                        Index = cntSymbol - 2
                        strCategory = " " & SymbolName & " - " & IndusName
                        RowBetaGrid = 8
                    End If
                Else
                    strCategory = ""
                    If arrData(i) = "6" Then
                        If cntSymbol - 6 >= 2 Then
                            Index = 6
                            RowBetaGrid = 9
                        End If
                    ElseIf arrData(i) = "30" Then
                        If cntSymbol - 30 >= 2 Then
                            Index = 30
                            RowBetaGrid = 10
                        End If
                    ElseIf arrData(i) = "90" Then
                        If cntSymbol - 90 >= 2 Then
                            Index = 90
                            RowBetaGrid = 11
                        End If
                    End If
                End If

                If Index >= 0 Then
                    strBeta = libBeta.GetValueBeta(Index)
                    strAlpha = libBeta.GetValueAlpha(Index)
                    strCorr = libBeta.GetValueCorrCoeff(Index)
                    strCoef = libBeta.GetValueCoeffDeter(Index)
                    PainValueToGrid(RowBetaGrid, strCategory, strBeta, strAlpha, strCorr, strCoef)
                Else
                    If arrData(i) = "0" Then
                        RowClear = 8
                    ElseIf arrData(i) = "6" Then
                        RowClear = 9
                    ElseIf arrData(i) = "30" Then
                        RowClear = 10
                    ElseIf arrData(i) = "90" Then
                        RowClear = 11
                    End If
                    ClearData(RowClear, 11)
                    Exit Sub
                End If

            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ShowCompMarket ", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same scheme as ShowCompMarket, on sector rows 13-16: the title goes in row 12, and a window
    ''' that is too long clears its row through row 16.
    ''' </summary>
    Private Sub ShowCompSector(ByVal listSector As Generic.List(Of String), ByVal listSymbol As Generic.List(Of String))
        Dim Index As Integer
        Dim RowClear As Integer = 0
        Dim strBeta As String = ""
        Dim strAlpha As String = ""
        Dim strCorr As String = ""
        Dim strCoef As String = ""
        Dim strCategory As String = ""
        Dim arrData() As String = {"0", "6", "30", "90"}
        Dim RowBetaGrid As Integer = 0
        Dim cntSymbol As Integer = 0
        Try
            cntSymbol = listSymbol.Count

            libBeta.InitialBeta(listSector, listSymbol)

            For i As Integer = 0 To UBound(arrData)
                Index = -1
                If arrData(i) = "0" Then
                    If cntSymbol - 2 >= 0 Then
                        Index = cntSymbol - 2
                        strCategory = " " & SymbolName & " - " & SectorName
                        RowBetaGrid = 13
                    End If
                Else
                    strCategory = ""
                    If arrData(i) = "6" Then
                        If cntSymbol - 6 >= 2 Then
                            Index = 6
                            RowBetaGrid = 14
                        End If
                    ElseIf arrData(i) = "30" Then
                        If cntSymbol - 30 >= 2 Then
                            Index = 30
                            RowBetaGrid = 15
                        End If
                    ElseIf arrData(i) = "90" Then
                        If cntSymbol - 90 >= 2 Then
                            Index = 90
                            RowBetaGrid = 16
                        End If
                    End If
                End If

                If Index >= 0 Then
                    strBeta = libBeta.GetValueBeta(Index)
                    strAlpha = libBeta.GetValueAlpha(Index)
                    strCorr = libBeta.GetValueCorrCoeff(Index)
                    strCoef = libBeta.GetValueCoeffDeter(Index)
                    PainValueToGrid(RowBetaGrid, strCategory, strBeta, strAlpha, strCorr, strCoef)
                Else
                    If arrData(i) = "0" Then
                        RowClear = 13
                    ElseIf arrData(i) = "6" Then
                        RowClear = 14
                    ElseIf arrData(i) = "30" Then
                        RowClear = 15
                    ElseIf arrData(i) = "90" Then
                        RowClear = 16
                    End If
                    ClearData(RowClear, 16)
                    Exit Sub
                End If

            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ShowCompMarket ", ex.Message)
        End Try

    End Sub
#End Region

    'Load Data from webservice
    Public Delegate Sub LoadSymbolHandler(ByVal _listSymbol As String)
    ''' <summary>
    ''' Aligns a symbol series to the market dates and stores it. The worker's DoWork runs this
    ''' method on the UI thread through Invoke.
    ''' </summary>
    Public Sub LoadSymbol(ByVal _listSymbol As String)
        Try
            listSymbol = ChkValueForCalulate(_listSymbol)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub LoadSymbol ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' One of three chained workers. Each DoWork only marshals its Load method onto the UI thread
    ''' with Invoke and waits. Each RunWorkerCompleted shows its block and may start the next
    ''' worker: symbol, then industry unless MarketID is 'S', then sector only when MarketID is 'A'.
    ''' When a block is absent, the chain stops and repaints.
    ''' </summary>
    Private WithEvents bgLoadDataSymbol As BackgroundWorker
    Private Sub bgLoadDataSymbol_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgLoadDataSymbol.DoWork
        Try
            Me.Invoke(New LoadSymbolHandler(AddressOf LoadSymbol), e.Argument)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub bgLoadDataSymbol_DoWork ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Branches on MarketID the same way PaintDataDoWork does. 'A' continues to industry and then
    ''' sector. 'S' clears both lower blocks. Any other value continues to industry and clears the
    ''' sector block.
    ''' </summary>
    Private Sub bgLoadDataSymbol_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgLoadDataSymbol.RunWorkerCompleted
        Try

            ShowCompMarket(listMarket, listSymbol)

            If MarketID = "A" Then
                If IndusTemp(0) <> "" Then
                    IndusName = IndusTemp(0)
                    IndusID = IndusTemp(1)

                    ' Assigning a new worker to a WithEvents field attaches the methods with a
                    ' matching Handles clause, so this worker's DoWork and completion events reach
                    ' the handlers below.
                    bgLoadDataIndustry = New BackgroundWorker
                    bgLoadDataIndustry.RunWorkerAsync(IndusTemp(2))
                Else
                    PictureBox1.Refresh()
                End If
            ElseIf MarketID = "S" Then
                ClearRowIndusAndSector()
                PictureBox1.Refresh()
            Else
                If IndusTemp(0) <> "" Then
                    ClearRowSector()
                    IndusName = IndusTemp(0)
                    IndusID = IndusTemp(1)

                    bgLoadDataIndustry = New BackgroundWorker
                    bgLoadDataIndustry.RunWorkerAsync(IndusTemp(2))
                Else
                    PictureBox1.Refresh()
                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub bgLoadDataSymbol_RunWorkerCompleted ", ex.Message)
        End Try
    End Sub

    Public Delegate Sub LoadIndustryHandler(ByVal _listIndustry As String)
    Public Sub LoadIndustry(ByVal _listIndustry As String)
        Try
            listIndustry = ChkValueForCalulate(_listIndustry)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub LoadSymbol ", ex.Message)
        End Try
    End Sub

    Private WithEvents bgLoadDataIndustry As BackgroundWorker
    Private Sub bgLoadDataIndustry_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgLoadDataIndustry.DoWork
        Try
            Me.Invoke(New LoadIndustryHandler(AddressOf LoadIndustry), e.Argument)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub bgLoadDataIndustry_DoWork ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the industry block, then hands on to the sector worker only in an 'A' market with a
    ''' sector named; otherwise the chain ends here with a repaint.
    ''' </summary>
    Private Sub bgLoadDataIndustry_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgLoadDataIndustry.RunWorkerCompleted
        Try

            ShowCompIndustry(listIndustry, listSymbol)

            ' The sector name and ID are taken before the worker starts, so DataIn can map SI
            ' fields as soon as the sector data is in place.
            If MarketID = "A" AndAlso SectorTemp(0) <> "" Then
                SectorName = SectorTemp(0)
                SectorID = SectorTemp(1)

                bgLoadDataSector = New BackgroundWorker
                bgLoadDataSector.RunWorkerAsync(SectorTemp(2))
            Else
                PictureBox1.Refresh()
            End If


        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub bgLoadDataIndustry_RunWorkerCompleted ", ex.Message)
        End Try
    End Sub

    Public Delegate Sub LoadSectorHandler(ByVal _listSector As String)
    Public Sub LoadSector(ByVal _listSector As String)
        Try
            listSector = ChkValueForCalulate(_listSector)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub LoadSymbol ", ex.Message)
        End Try
    End Sub

    Private WithEvents bgLoadDataSector As BackgroundWorker
    Private Sub bgLoadDataSector_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgLoadDataSector.DoWork
        Try
            Me.Invoke(New LoadSectorHandler(AddressOf LoadSector), e.Argument)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub bgLoadDataSector_DoWork ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Last link of the chain: shows the sector block and repaints the grid.
    ''' </summary>
    Private Sub bgLoadDataSector_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgLoadDataSector.RunWorkerCompleted
        Try
            ShowCompSector(listSector, listSymbol)

            PictureBox1.Refresh()

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub bgLoadDataSector_RunWorkerCompleted ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Started once per reply by WebServices_ReturnValueCompleted. DoWork marshals PaintDataDoWork
    ''' to the UI thread, so all parsing and grid writes happen there while the worker thread waits.
    ''' The completion handler repaints the grid. Exceptions in these two handlers are swallowed,
    ''' but PaintDataDoWork reports its own.
    ''' </summary>
    Private WithEvents bgLoadData As BackgroundWorker
    Private Sub bgLoadData_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) _
     Handles bgLoadData.DoWork
        Try
            Me.Invoke(New PaintDataHandle(AddressOf PaintDataDoWork))
        Catch ex As Exception

        End Try
    End Sub

    Private Sub bgLoadData_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) _
     Handles bgLoadData.RunWorkerCompleted
        Try
            Me.Invoke(New PictureBoxHandle(AddressOf PictureBoxDoWork))
        Catch ex As Exception

        End Try
    End Sub

    Public Delegate Sub PictureBoxHandle()
    Private Sub PictureBoxDoWork()
        Try
            PictureBox1.Refresh()
        Catch ex As exception
            RaiseEvent SendErrorMsg("Sub PictureBoxDoWork ", ex.Message)
        End Try
    End Sub

    Public Delegate Sub PaintDataHandle()
    ''' <summary>
    ''' Builds every series from the reply fields. The market is parsed first because
    ''' AddDataOfMarket fills listDateMarket, which the symbol, industry and sector alignment needs.
    ''' Blocks are then drawn by MarketID: 'A' shows industry and sector when their names are
    ''' present, 'S' clears both, and any other value shows industry and clears sector. This method
    ''' does not repaint; bgLoadData's completion does.
    ''' </summary>
    Private Sub PaintDataDoWork()
        Try
            MarketName = MarketTemp(0).Trim
            listMarket = AddDataOfMarket(MarketTemp(1))

            ' The symbol name comes encoded in the reply and is stored decoded; it appears in all
            ' three block titles.
            SymbolName = oEncryptDecrypt.Decode(SymbolTemp(0).Trim)
            listSymbol = ChkValueForCalulate(SymbolTemp(1))


            ShowCompMarket(listMarket, listSymbol)


            If MarketID = "A" Then
                If IndusTemp(0) <> "" Then
                    IndusName = IndusTemp(0)
                    IndusID = IndusTemp(1)
                    listIndustry = ChkValueForCalulate(IndusTemp(2))
                    ShowCompIndustry(listIndustry, listSymbol)
                End If
                If SectorTemp(0) <> "" Then
                    SectorName = SectorTemp(0)
                    SectorID = SectorTemp(1)
                    listSector = ChkValueForCalulate(SectorTemp(2))
                    ShowCompSector(listSector, listSymbol)
                End If

            Else
                If MarketID = "S" Then
                    ClearRowIndusAndSector()
                Else
                    If IndusTemp(0) <> "" Then
                        IndusName = IndusTemp(0)
                        IndusID = IndusTemp(1)
                        listIndustry = ChkValueForCalulate(IndusTemp(2))
                        ShowCompIndustry(listIndustry, listSymbol)
                        ClearRowSector()
                    End If
                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PaintDataDoWork ", ex.Message)
        End Try
    End Sub


#Region "WebService-Calc8-Market-Setgroup"
    ''' <summary>
    ''' Value series, with the symbol, industry and sector lists aligned to the market dates. DataIn
    ''' overwrites the last element of each with a live value and recomputes from the whole list.
    ''' </summary>
    Private listMarket As Generic.List(Of String)
    Private listSymbol As Generic.List(Of String)
    Private listIndustry As Generic.List(Of String)
    Private listSector As Generic.List(Of String)

    ''' <summary>
    ''' Comma-split fields of the last reply. SymbolTemp and MarketTemp hold name, series. IndusTemp
    ''' and SectorTemp hold name, ID, series. An empty name means that block has no data.
    ''' </summary>
    Private IndusTemp() As String = Nothing
    Private SectorTemp() As String = Nothing
    Private SymbolTemp() As String = Nothing
    Private MarketTemp() As String = Nothing

    ''' <summary>
    ''' One shared calculator for all three blocks; each Show call reinitializes it with its own
    ''' pair of lists.
    ''' </summary>
    Private libBeta As New Beta
    Private oEncryptDecrypt As New TorneRel.Libraries.EncryptCharacter.EncryptCharacter

    ''' <summary>
    ''' Splits the reply on '|' into at least five parts: symbol, market, industry, sector and
    ''' MarketID. Each of the first four is split again on ','. A reply with fewer parts throws and
    ''' is reported. The Finally runs whether or not parsing succeeded, and it runs before
    ''' bgLoadData has finished drawing.
    ''' </summary>
    Private Sub WebServices_ReturnValueCompleted(ByVal sender As Object, ByVal e As ReturnValueCompletedEventArgs) Handles WebServices.ReturnValueCompleted
        Dim result() As String = Nothing
        Dim strTmp As String = ""
        Dim strValue As String = ""
        Dim strDocName As String = ""
        Dim strMsgID As String = ""

        Try
            result = e.Result.Split("|")
            SymbolTemp = result(0).Split(",")
            MarketTemp = result(1).Split(",")
            IndusTemp = result(2).Split(",")
            SectorTemp = result(3).Split(",")

            MarketID = result(4).Trim

            ' An empty symbol series clears the grid instead of starting the drawing worker.
            If SymbolTemp(1) <> "" Then

                bgLoadData = New BackgroundWorker
                bgLoadData.RunWorkerAsync()

            Else

                ClearAllGrid()
                PictureBox1.Refresh()
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("WebServices_ReturnValueCompleted ", ex.Message)
        Finally
            ' Clears the pending mark and unlocks the inputs, then tells the host the current
            ' settings and that loading has ended.
            FlagGetWS = True
            SetVisibleControl(True)
            RaiseEvent ItemChanged("SymbolList", m_SymbolList)
            RaiseEvent ItemChanged("StartDate", m_StartDate)
            RaiseEvent ItemChanged("EndDate", m_EndDate)
            ' The Boolean is passed to a String parameter and converted to 'True' or 'False'.
            RaiseEvent ItemChanged("OpenFromGraph", OpenFromGrahp)
            RaiseEvent LoadComplete(m_SymbolList, "")
            RaiseEvent DisableLoading()
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Empties the shared lists in place rather than dropping them, so they stay non-Nothing but
    ''' hold no values. It then blanks the three titles and columns 2-5 of every result row, keeping
    ''' the window labels, and repaints. The host is also told the current symbol.
    ''' </summary>
    Private Sub ClearAllGrid()
        Try

            ' Emptying in place also empties the lists held by any other reference, because the
            ' same list objects are kept.
            If listSymbol IsNot Nothing Then listSymbol.Clear()
            If listSector IsNot Nothing Then listSector.Clear()
            If listIndustry IsNot Nothing Then listIndustry.Clear()
            If listMarket IsNot Nothing Then listMarket.Clear()
            If listDateMarket IsNot Nothing Then listDateMarket.Clear()

            RaiseEvent ItemChanged("SymbolList", m_SymbolList)

            oGridlist.TextMatrix(2, 1) = ""
            oGridlist.TextMatrix(7, 1) = ""
            oGridlist.TextMatrix(12, 1) = ""

            For R As Integer = 3 To 16
                For C As Integer = 2 To 5

                    If R = 3 OrElse R = 4 OrElse R = 5 OrElse R = 6 OrElse R = 8 OrElse R = 9 OrElse R = 10 OrElse R = 11 OrElse R = 13 OrElse R = 14 OrElse R = 15 OrElse R = 16 Then
                        oGridlist.TextMatrix(R, C) = ""
                    End If

                Next
            Next

            PictureBox1.Refresh()

        Catch ex As exception
            RaiseEvent SendErrorMsg("Sub ClearGrid", ex.Message)
        End Try
    End Sub


#Region "DataIn"
    ''' <summary>
    ''' Applies one live broadcast message to the loaded series. Each handled type replaces the last
    ''' value of one or more series when the new number differs numerically, then recomputes the
    ''' affected block. Unknown types return without a repaint.
    ''' </summary>
    Public Sub DataIn(ByVal text As String)
        Dim bSet As Boolean
        Dim strDate As String = ""
        Dim _Col As Integer = 0
        Dim value As String = ""
        Dim IU As String = "0.00"
        Dim IV As String = "0.00"
        Dim SI As String = "0.00"
        Dim LEVALUE As String = "0.00"
        Dim MIU As String = "0.00"
        Dim strValue As String = "0.00"
        Dim strValue2 As String = "0.00"
        Dim strValue3 As String = "0.00"
        Dim strDate2 As String = ""
        Dim strDate3 As String = ""
        Dim LE_symbol As String = "0.00"

        Try
            ' Today's date in yyyy-MM-dd, the format m_EndDate is normalized to, so the test below
            ' passes only when the loaded range ends today.
            Dim dateTimeNow As Date = Now
            strDate = dateTimeNow.ToString("yyyy-MM-dd")

            If Not m_SymbolList = "" Then
                If text = "" Then Exit Sub

                ' Live data is ignored while a reply is pending or before any symbol series
                ' exists, since the updates below overwrite the last element of loaded lists.
                If m_EndDate <> strDate Then Exit Sub
                If Not FlagGetWS Then Exit Sub
                If listSymbol Is Nothing Then Exit Sub

                ' Parses the text into oMsg; MsgType then picks the case, and GetValue reads
                ' fields by position.
                oMsg.DataInMsg(text)
                Select Case (oMsg.MsgType)
                    Case "IU"
                        ' Applies when MarketID is 'A' or the symbol is not 'MAI'. The index value
                        ' replaces the market's last value. When the shown symbol is 'SET', it
                        ' also replaces the symbol's last value.
                        If MarketID = "A" OrElse m_SymbolList.ToUpper <> "MAI" Then
                            If (listMarket IsNot Nothing AndAlso listSymbol IsNot Nothing) Then
                                ' Values are formatted as '#,##0.00000' and read back with CDec
                                ' under the en-GB culture set in the constructor. For example,
                                ' 1234.5 becomes '1,234.50000', which compares equal to 1234.5.
                                IU = CDec(oMsg.GetValue(Message.SET_IU.Index)).ToString("#,##0.00000")
                                strValue = listMarket(listMarket.Count - 1)
                                If CDec(IU) <> CDec(strValue) Then
                                    listMarket.RemoveAt(listMarket.Count - 1)
                                    listMarket.Add(IU)
                                    bSet = True
                                Else
                                    bSet = False
                                End If

                                ' For 'SET' this second comparison overwrites bSet, so the
                                ' recompute then depends only on whether the symbol's last value
                                ' changed.
                                If m_SymbolList.ToUpper = "SET" Then
                                    LE_symbol = IU
                                    strValue2 = listSymbol(listSymbol.Count - 1)
                                    If CDec(LE_symbol) <> CDec(strValue2) Then
                                        listSymbol.RemoveAt(listSymbol.Count - 1)
                                        listSymbol.Add(LE_symbol)
                                        bSet = True
                                    Else
                                        bSet = False
                                    End If
                                End If
                                If bSet Then
                                    ShowCompMarket(listMarket, listSymbol)

                                End If
                            End If
                        End If

                        '---------IV ---------
                    Case "IV"
                        ' In an 'A' market with industry data, the industry's value sits at field
                        ' IndusID + 4, so ID 3 reads field 7. Otherwise the message can still
                        ' update the symbol itself when it is a key of dictIndustry.
                        If MarketID = "A" AndAlso IndusID <> "" AndAlso listIndustry IsNot Nothing AndAlso listIndustry.Count > 0 Then
                            _Col = CDbl(IndusID) + 4
                            IV = CDec(oMsg.GetValue(_Col)).ToString("#,##0.00000")

                            strValue = listIndustry(listIndustry.Count - 1)

                            If CDec(IV) <> CDec(strValue) Then
                                listIndustry.RemoveAt(listIndustry.Count - 1)
                                listIndustry.Add(IV)
                                ShowCompIndustry(listIndustry, listSymbol)
                            End If

                        Else

                            ' The shown symbol is one of the industry values in the message. Its
                            ' value replaces the symbol's last value, and the market block is
                            ' recomputed.
                            If dictIndustry.ContainsKey(m_SymbolList) Then
                                _Col = dictIndustry(m_SymbolList) + 4
                                LE_symbol = CDec(oMsg.GetValue(_Col)).ToString("#,##0.00000")
                                strValue2 = listSymbol(listSymbol.Count - 1)

                                If CDec(LE_symbol) <> CDec(strValue2) Then
                                    listSymbol.RemoveAt(listSymbol.Count - 1)
                                    listSymbol.Add(LE_symbol)
                                    ShowCompMarket(listMarket, listSymbol)
                                End If
                            End If

                        End If

                    Case "SI"
                        'SI---------------
                        If MarketID = "A" AndAlso SectorID <> "" AndAlso listSector IsNot Nothing AndAlso listSector.Count > 0 Then
                            ' Sector values sit at field SectorID - 1, so ID 5 reads field 4. The
                            ' sector series and block are updated as for industry.
                            _Col = CDbl(SectorID) - 1
                            SI = CDec(oMsg.GetValue(_Col)).ToString("#,##0.00000")

                            strValue = listSector(listSector.Count - 1)
                            If CDec(SI) <> CDec(strValue) Then
                                listSector.RemoveAt(listSector.Count - 1)
                                listSector.Add(SI)
                                ShowCompSector(listSector, listSymbol)
                            End If

                        Else

                            ' The shown symbol is one of the sector values in the message. It is
                            ' read at the dictSector value - 1 and updates the symbol series and
                            ' the market block.
                            If dictSector.ContainsKey(m_SymbolList) Then
                                _Col = dictSector(m_SymbolList) - 1
                                LE_symbol = CDec(oMsg.GetValue(_Col)).ToString("#,##0.00000")
                                strValue2 = listSymbol(listSymbol.Count - 1)

                                If CDec(LE_symbol) <> CDec(strValue2) Then
                                    listSymbol.RemoveAt(listSymbol.Count - 1)
                                    listSymbol.Add(LE_symbol)
                                    ShowCompMarket(listMarket, listSymbol)
                                End If

                            End If

                        End If

                    Case "LE"
                        ' Only trades for the shown symbol count. A changed last price updates the
                        ' symbol series and recomputes every block that currently holds data.
                        If oMsg.GetValue(Message.SET_LE.Symbol) = m_SymbolList Then

                            LE_symbol = CDec(oMsg.GetValue(Message.SET_LE.Last)).ToString("#,##0.00000")

                            strValue2 = listSymbol(listSymbol.Count - 1)
                            If CDec(LE_symbol) <> CDec(strValue2) Then
                                listSymbol.RemoveAt(listSymbol.Count - 1)
                                listSymbol.Add(LE_symbol)


                                ShowCompMarket(listMarket, listSymbol)

                                If listIndustry IsNot Nothing AndAlso listIndustry.Count > 0 Then
                                    ShowCompIndustry(listIndustry, listSymbol)
                                End If

                                If listSector IsNot Nothing AndAlso listSector.Count > 0 Then
                                    ShowCompSector(listSector, listSymbol)
                                End If
                            End If

                        End If


                    Case "MIU"
                        ' Mirror of the IU case, used when MarketID is 'S' or the symbol is 'MAI'.
                        ' For 'MAI' the second comparison again decides bSet.
                        If MarketID = "S" OrElse m_SymbolList.ToUpper = "MAI" Then

                            If (listMarket IsNot Nothing AndAlso listSymbol IsNot Nothing) Then
                                MIU = CDec(oMsg.GetValue(Message.SET_MIU.Index)).ToString("#,##0.00000")

                                strValue = listMarket(listMarket.Count - 1)
                                If CDec(MIU) <> CDec(strValue) Then
                                    listMarket.RemoveAt(listMarket.Count - 1)
                                    listMarket.Add(MIU)
                                    bSet = True
                                Else
                                    bSet = False
                                End If

                                If m_SymbolList.ToUpper = "MAI" Then

                                    LE_symbol = CDec(oMsg.GetValue(Message.SET_MIU.Index)).ToString("#,##0.00000")

                                    strValue2 = listSymbol(listSymbol.Count - 1)

                                    If CDec(LE_symbol) <> CDec(strValue2) Then
                                        listSymbol.RemoveAt(listSymbol.Count - 1)
                                        listSymbol.Add(LE_symbol)
                                        bSet = True
                                    Else
                                        bSet = False
                                    End If

                                End If

                                If bSet Then
                                    ShowCompMarket(listMarket, listSymbol)

                                End If
                            End If

                        End If

                    ' Applies only when the symbol is 'SET50' or 'SET100'. A message for market
                    ' 'A' with index code '90' updates 'SET100', and code '95' updates 'SET50'.
                    ' Other codes and markets are ignored.
                    Case "IS"
                        'SET50-------------and SET100 IS
                        If m_SymbolList.ToUpper = "SET50" OrElse m_SymbolList.ToUpper = "SET100" Then

                            If (listMarket IsNot Nothing AndAlso listSymbol IsNot Nothing) Then
                                Dim str As String = oMsg.GetValue(Message.SET_IS.Market)
                                Dim indexCode As String = oMsg.GetValue(Message.SET_IS.IndexCode)
                                bSet = False

                                If str <> "" AndAlso str.ToUpper = "A" Then

                                    If indexCode = "90" OrElse indexCode = "95" Then

                                        If indexCode = "90" AndAlso m_SymbolList.ToUpper = "SET100" Then
                                            bSet = True
                                        ElseIf indexCode = "95" AndAlso m_SymbolList.ToUpper = "SET50" Then
                                            bSet = True
                                        End If

                                        If bSet Then
                                            LE_symbol = CDec(oMsg.GetValue(Message.SET_IS.Index)).ToString("#,##0.00000")
                                            strValue2 = listSymbol(listSymbol.Count - 1)
                                            If CDec(LE_symbol) <> CDec(strValue2) Then
                                                listSymbol.RemoveAt(listSymbol.Count - 1)
                                                listSymbol.Add(LE_symbol)

                                                ShowCompMarket(listMarket, listSymbol)

                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Case Else
                        Exit Sub
                End Select

                ' Repaints after every handled type, whether or not a value changed.
                PictureBox1.Refresh()

            End If

        Catch ex As Exception
            ' The report includes the message type, so a conversion or index error can be traced
            ' to the case that raised it.
            RaiseEvent SendErrorMsg("Sub DataIn Case " & oMsg.MsgType & " ", ex.Message)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Row 1 is the column header; all five of its cells take the header color.
    ''' </summary>
    Private Sub SetHeaderBgColor()
        Try
            For j As Integer = 1 To 5
                oGridlist.BackColorMatrix(1, j) = m_HeaderBgColor

            Next
            PictureBox1.Refresh()

        Catch ex As exception
            RaiseEvent SendErrorMsg("Sub SetHeaderBgColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Colors column 1 of the window-label rows 3-6, 8-11 and 13-16; all four branches set the same
    ''' color.
    ''' </summary>
    Private Sub SetSubHeaderBgColor()
        Try
            For i As Integer = 1 To 16

                If i = 3 Or i = 8 Or i = 13 Then
                    oGridlist.BackColorMatrix(i, 1) = m_SubHeaderBgColor
                ElseIf i = 4 Or i = 9 Or i = 14 Then
                    oGridlist.BackColorMatrix(i, 1) = m_SubHeaderBgColor
                ElseIf i = 5 Or i = 10 Or i = 15 Then
                    oGridlist.BackColorMatrix(i, 1) = m_SubHeaderBgColor
                ElseIf i = 6 Or i = 11 Or i = 16 Then
                    oGridlist.BackColorMatrix(i, 1) = m_SubHeaderBgColor
                End If
            Next

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetSubHeaderBgColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The row test lists every row from 3 to 16 except the title rows 7 and 12, so only result
    ''' cells take the value color.
    ''' </summary>
    Private Sub SetValueColor()
        Try
            For i As Integer = 3 To 16

                For j As Integer = 2 To 5

                    If i = 3 OrElse i = 4 OrElse i = 5 OrElse i = 6 OrElse i = 8 OrElse i = 9 OrElse i = 10 OrElse i = 11 OrElse i = 13 OrElse i = 14 OrElse i = 15 OrElse i = 16 Then
                        oGridlist.ForeColorMatrix(i, j) = m_ValueColor
                    End If

                Next
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontColor", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The header row and column 1 of every row from 2 to 16, titles and window labels alike, take
    ''' the header font color.
    ''' </summary>
    Private Sub SetFontHeaderColor()
        Try


            With oGridlist

                For i As Integer = 1 To 5
                    .ForeColorMatrix(1, i) = m_FontHeaderColor
                Next

                .ForeColorMatrix(3, 1) = m_FontHeaderColor
                .ForeColorMatrix(8, 1) = m_FontHeaderColor
                .ForeColorMatrix(13, 1) = m_FontHeaderColor

                .ForeColorMatrix(4, 1) = m_FontHeaderColor
                .ForeColorMatrix(9, 1) = m_FontHeaderColor
                .ForeColorMatrix(14, 1) = m_FontHeaderColor

                .ForeColorMatrix(5, 1) = m_FontHeaderColor
                .ForeColorMatrix(10, 1) = m_FontHeaderColor
                .ForeColorMatrix(15, 1) = m_FontHeaderColor

                .ForeColorMatrix(6, 1) = m_FontHeaderColor
                .ForeColorMatrix(11, 1) = m_FontHeaderColor
                .ForeColorMatrix(16, 1) = m_FontHeaderColor

                .ForeColorMatrix(2, 1) = m_FontHeaderColor

                .ForeColorMatrix(7, 1) = m_FontHeaderColor
                .ForeColorMatrix(12, 1) = m_FontHeaderColor

            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontHeaderColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Titles align left and results align right; LoadControl has already centred the header and
    ''' window labels.
    ''' </summary>
    Private Sub SetTextAlight()
        Try
            With oGridlist
                .TextAlignMatrix(2, 1) = Global.clsGridList.TextAlign.Left
                .TextAlignMatrix(7, 1) = Global.clsGridList.TextAlign.Left
                .TextAlignMatrix(12, 1) = Global.clsGridList.TextAlign.Left

                For i As Integer = 3 To 16

                    For j As Integer = 2 To 5
                        If i = 3 OrElse i = 4 OrElse i = 5 OrElse i = 6 OrElse i = 8 OrElse i = 9 OrElse i = 10 OrElse i = 11 OrElse i = 13 OrElse i = 14 OrElse i = 15 OrElse i = 16 Then
                            .TextAlignMatrix(i, j) = Global.clsGridList.TextAlign.Right
                        End If


                    Next
                Next

            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetTextAlight ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when a request is needed. If either date is empty, a request is always needed,
    ''' and only the symbol is recorded. Otherwise the symbol is compared trimmed and
    ''' case-insensitively, and the dates by whole days, against the Old baseline; any change
    ''' updates the baseline. 'abc ' against 'ABC' with the same dates gives False.
    ''' </summary>
    Private Function CheckValueChang() As Boolean
        Dim bSet As Boolean = False
        Try

            ' Without both dates there is nothing to compare, so the request goes ahead and the
            ' dates are filled from the pickers later.
            If m_StartDate = "" OrElse m_EndDate = "" Then
                OldSymbolList = m_SymbolList
                Return True
            End If

            Dim newStart As Date = CDate(m_StartDate)
            Dim newEnd As Date = CDate(m_EndDate)
            Dim diffStart As TimeSpan = newStart - OldStartDate
            Dim diffEnd As TimeSpan = newEnd - OldEndDate
            ' After a caught exception the function ends without a Return, which yields False.
            If m_SymbolList.ToUpper.Trim <> OldSymbolList.ToUpper.Trim OrElse diffStart.Days <> 0 OrElse diffEnd.Days <> 0 Then
                bSet = True
            End If
            If bSet Then
                OldStartDate = newStart
                OldEndDate = newEnd
                OldSymbolList = m_SymbolList
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function CheckDateChang ", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Checks the pickers, not m_StartDate and m_EndDate. An end at least one day before the start
    ''' shows a warning and gives False. TimeSpan.Days truncates toward zero, so an end only hours
    ''' earlier gives 0 and passes.
    ''' </summary>
    Private Function AlertWarningMsg() As Boolean
        Try
            ' After a caught exception the function ends without a Return, which yields False, so
            ' no request is sent.
            If (DateTimePicker2.Value.Subtract(DateTimePicker1.Value).Days < 0) Then
                MsgBox(STRING_INVALID_STARTEND_DATE, MsgBoxStyle.Exclamation, "Warning")
                Return False
            End If
            Return True

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SwapDateTime ", ex.Message)
        End Try
    End Function

#Region "Picture Event"

    ' -- Resize Event --
    Private Sub GetDC()
        Try
            ' Rebuilt on each resize and highlight so measurement and grid drawing use a Graphics
            ' for the picture box's current handle.
            If gDC IsNot Nothing Then gDC.Dispose()
            gDC = System.Drawing.Graphics.FromHwnd(PictureBox1.Handle)
            oGridlist.gDC = gDC
        Catch ex As exception
            RaiseEvent SendErrorMsg("Sub GetDC", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Before LoadControl has built the grid, resizing does nothing.
    ''' </summary>
    Private Sub PictureBox1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        Try
            If Loaded Then
                ResizeGrid()
            End If

        Catch ex As exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_Resize", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs only after load and only when the picture box has a visible area. Each column takes its
    ''' percentage of the width, but never less than its measured minimum. At 300 pixels, column 1
    ''' gets 84 and the others 54; a minimum of 90 lifts column 1 to 90, and the columns then
    ''' overflow the box.
    ''' </summary>
    Private Sub ResizeGrid()
        Try
            If Loaded AndAlso (PictureBox1.Width > 0) And (PictureBox1.Height > 0) Then
                Dim ColWidth As Long
                GetDC()

                For i As Integer = 1 To 5
                    If i = 1 Then
                        ColWidth = System.Math.Round(SizeCol1 * PictureBox1.Width / 100)
                    Else
                        ColWidth = System.Math.Round(SizeCol2 * PictureBox1.Width / 100)
                    End If

                    ' The minimum is the width of the column's sample text, so a value such as
                    ' '00.0000' is never clipped at the current font.
                    If (ColWidth < arrMinWidthColumn((i - 1))) Then
                        ColWidth = arrMinWidthColumn((i - 1))
                    End If
                    oGridlist.ColumnWidth(i) = ColWidth
                Next
                SetPositionControl()
                PictureBox1.Refresh()
            End If

        Catch ex As exception
            RaiseEvent SendErrorMsg("Sub ResizeGrid", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Measures the sample texts set in LoadControl with the current font on gDC, so GetDC must
    ''' have run first. The font is disposed after measuring.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Try
            Dim textSize As SizeF
            Dim ttlFont As New System.Drawing.Font(m_FontName, m_FontSize)
            For i As Integer = 1 To 5
                textSize = gDC.MeasureString(arrTextColumn(i - 1), ttlFont)
                arrMinWidthColumn(i - 1) = CLng(System.Math.Round(textSize.Width))
            Next
            ttlFont.Dispose()

        Catch ex As exception
            RaiseEvent SendErrorMsg("Sub SetMinColumnWidth", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Commits the combo's text. A listed symbol goes through SymbolList, which decides whether to
    ''' request. Empty, 'ENTER' or unknown text resets the control to idle: symbol and baseline
    ''' forgotten, 'Enter' shown, inputs enabled, grid cleared. Exceptions are ignored.
    ''' </summary>
    Private Sub SetValueComboBox()
        Try
            FlagMouseWheel = False
            Dim text As String = ""
            text = ComboBox_AutoComplete.Text.ToUpper()

            ' 'ENTER' is the upper-cased placeholder that OnEsc and LoadControl put in the box, so
            ' it is never taken as a symbol.
            If text <> "" AndAlso text <> "ENTER" AndAlso CheckInAutoComplete(text) Then
                SymbolList = text
            Else
                m_SymbolList = ""
                OldSymbolList = ""
                ComboBox_AutoComplete.Text = "Enter"
                ComboBox_AutoComplete.Enabled = True
                ComboBox_AutoComplete.Focus()
                DateTimePicker1.Enabled = True
                DateTimePicker2.Enabled = True
                Button_GO.Enabled = True
                ClearAllGrid()
                PictureBox1.Refresh()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rows 0 and 1 (no row hit, or the header) only clear the current highlight and keep
    ''' ActiveRow. Any other row in 2-16 gets the hand cursor, a grid-colored border on its label
    ''' and the highlight color on columns 2-5, while every other row in that range is reset to the
    ''' background. The row then becomes ActiveRow.
    ''' </summary>
    Private Sub HighLightRow(ByVal strRow As Integer)
        Try
            GetDC()
            Dim _grid As clsGridList.clsGridList = oGridlist

            ' Header and misses clear ActiveRow's border and fill but leave it as ActiveRow, so
            ' SetGridColor later borders that same row again.
            If strRow = 0 Or strRow = 1 Then
                oGridlist.BorderTextMatrix(ActiveRow, 1) = False
                _grid.BackColorMatrix(ActiveRow, 2) = m_BgColor
                _grid.BackColorMatrix(ActiveRow, 3) = m_BgColor
                _grid.BackColorMatrix(ActiveRow, 4) = m_BgColor
                _grid.BackColorMatrix(ActiveRow, 5) = m_BgColor
            Else
                For i As Integer = 2 To 16

                    If i = strRow Then
                        PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
                        _grid.BorderTextMatrix(strRow, 1) = True
                        _grid.BorderColorTextMatrix(strRow, 1) = m_GridColor
                        _grid.BackColorMatrix(strRow, 2) = m_HighlightColor
                        _grid.BackColorMatrix(strRow, 3) = m_HighlightColor
                        _grid.BackColorMatrix(strRow, 4) = m_HighlightColor
                        _grid.BackColorMatrix(strRow, 5) = m_HighlightColor
                    Else
                        _grid.BorderTextMatrix(i, 1) = False
                        _grid.BackColorMatrix(i, 2) = m_BgColor
                        _grid.BackColorMatrix(i, 3) = m_BgColor
                        _grid.BackColorMatrix(i, 4) = m_BgColor
                        _grid.BackColorMatrix(i, 5) = m_BgColor
                    End If
                Next

                _grid = Nothing
                ActiveRow = strRow
            End If
        Catch ex As exception
            RaiseEvent SendErrorMsg("Sub HighLightRow", ex.Message)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' One-time setup guarded by Loaded, which the Finally sets even when setup fails, so the body
    ''' never runs twice. It builds the 5-column, 16-row grid and puts DefaultStartDate in the start
    ''' picker, which must hold a date. It then applies every stored styling value. If symbol and
    ''' both dates were set beforehand, it requests them at once; otherwise the inputs wait for
    ''' entry.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If Not Loaded Then
                ' In graph mode the range comes from the graph, so the manual inputs stay hidden.
                ComboBox_AutoComplete.Visible = Not OpenFromGrahp
                DateTimePicker1.Visible = Not OpenFromGrahp
                Label1.Visible = Not OpenFromGrahp
                DateTimePicker2.Visible = Not OpenFromGrahp
                Button_GO.Visible = Not OpenFromGrahp

                ' Widest expected text per column, measured by SetMinColumnWidth to give each
                ' column its minimum width.
                arrTextColumn(0) = "xxxxxx RESOURC"
                arrTextColumn(1) = "00.0000"
                arrTextColumn(2) = "00.0000"
                arrTextColumn(3) = "Corr Coeff"
                arrTextColumn(4) = "Coeff Deter"

                GetDC()

                pnlControl.Height = ComboBox_AutoComplete.Height
                Label1.ForeColor = Color.Black

                With oGridlist
                    ' Initial widths use the same 28 / 18 percent split as ResizeGrid, but without
                    ' the minimum.
                    .AddColumn("Trading days", System.Math.Round(((SizeCol1 * PictureBox1.Width)) / 100), System.Drawing.Color.Black, System.Drawing.ColorTranslator.FromHtml("#ECE9D8"), Global.clsGridList.TextAlign.Left)
                    .AddColumn("Beta", System.Math.Round(((SizeCol2 * PictureBox1.Width) / 100)), System.Drawing.Color.Black, System.Drawing.ColorTranslator.FromHtml("#ECE9D8"), Global.clsGridList.TextAlign.Left)
                    .AddColumn("Alpha", System.Math.Round(((SizeCol2 * PictureBox1.Width)) / 100), System.Drawing.Color.Black, System.Drawing.ColorTranslator.FromHtml("#ECE9D8"), Global.clsGridList.TextAlign.Left)
                    .AddColumn("Corr Coeff", System.Math.Round(((SizeCol2 * PictureBox1.Width)) / 100), System.Drawing.Color.Black, System.Drawing.ColorTranslator.FromHtml("#ECE9D8"), Global.clsGridList.TextAlign.Left)
                    .AddColumn("Coeff Deter", System.Math.Round(((SizeCol2 * PictureBox1.Width)) / 100), System.Drawing.Color.Black, System.Drawing.ColorTranslator.FromHtml("#ECE9D8"), Global.clsGridList.TextAlign.Left)

                    .ColumnHeaderVisible = False
                    .TopPos = 0
                    ' Row layout: 1 is the header; 2, 7 and 12 are block titles; 3-6, 8-11 and
                    ' 13-16 are the Display, 6, 30 and 90 windows of the market, industry and
                    ' sector blocks.
                    For i As Integer = 1 To 16
                        .AddItem("")
                        If i = 1 Then
                            .TextMatrix(i, 1) = "Trading Days"
                            .TextMatrix(i, 2) = "Beta"
                            .TextMatrix(i, 3) = "Alpha"
                            .TextMatrix(i, 4) = "Corr Coeff"
                            .TextMatrix(i, 5) = "Coeff Deter"
                            For j As Integer = 1 To 5
                                .TextAlignMatrix(i, j) = Global.clsGridList.TextAlign.Center
                                .BackColorMatrix(i, j) = m_HeaderBgColor
                                .ForeColorMatrix(i, j) = m_FontHeaderColor
                                .FontBoldMatrix(i, j) = True

                            Next

                        ElseIf i = 2 Or i = 7 Or i = 12 Then
                            For j As Integer = 1 To 5
                                .BackColorMatrix(i, j) = m_TitleBgColor
                            Next
                            .TextAlignMatrix(i, 1) = Global.clsGridList.TextAlign.Left
                            .ForeColorMatrix(i, 1) = m_FontHeaderColor
                        ElseIf i = 3 Or i = 8 Or i = 13 Then
                            .TextAlignMatrix(i, 1) = Global.clsGridList.TextAlign.Center
                            .BackColorMatrix(i, 1) = m_SubHeaderBgColor
                            If OpenFromGrahp Then
                                .TextMatrix(i, 1) = "Calendar Graph"
                            Else
                                .TextMatrix(i, 1) = "Display"
                            End If
                            .ForeColorMatrix(i, 1) = m_FontHeaderColor
                        ElseIf i = 4 Or i = 9 Or i = 14 Then
                            .TextAlignMatrix(i, 1) = Global.clsGridList.TextAlign.Center
                            .BackColorMatrix(i, 1) = m_SubHeaderBgColor
                            .TextMatrix(i, 1) = "6"
                            .ForeColorMatrix(i, 1) = m_FontHeaderColor
                        ElseIf i = 5 Or i = 10 Or i = 15 Then
                            .TextAlignMatrix(i, 1) = Global.clsGridList.TextAlign.Center
                            .BackColorMatrix(i, 1) = m_SubHeaderBgColor
                            .TextMatrix(i, 1) = "30"
                            .ForeColorMatrix(i, 1) = m_FontHeaderColor
                        ElseIf i = 6 Or i = 11 Or i = 16 Then
                            .TextAlignMatrix(i, 1) = Global.clsGridList.TextAlign.Center
                            .BackColorMatrix(i, 1) = m_SubHeaderBgColor
                            .TextMatrix(i, 1) = "90"
                            .ForeColorMatrix(i, 1) = m_FontHeaderColor
                        Else
                            .TextAlignMatrix(i, 1) = Global.clsGridList.TextAlign.Right
                            .ForeColorMatrix(i, 1) = m_FontHeaderColor

                        End If

                    Next
                    ' Control height is the grid height plus the toolbar.
                    Me.Height = CInt(.Height + ComboBox_AutoComplete.Height - 4)
                End With


                ' Gives the start picker its first value; GetWebService later also clamps manual
                ' starts to this date.
                DateTimePicker1.Value = CDate(m_DefaultStartDate)


                ComboBox_AutoComplete.Text = "Enter"

                SetPositionControl()
                initialAutoComplete()
                SetGridColor()
                SetBgcolor()
                SetValueColor()
                SetBgComboBoxColor()
                SetFontComboBoxColor()
                SetTextAlight()
                SetFontName()
                SetFontSize()
                SetMinColumnWidth()
                ' 'And' evaluates all three tests, and all three values must be non-empty for an
                ' immediate request.
                If m_SymbolList <> "" And m_StartDate <> "" And m_EndDate <> "" Then

                    ComboBox_AutoComplete.Text = m_SymbolList
                    OldSymbolList = m_SymbolList

                    ' Only graph mode shows the range as a label, because the pickers are hidden
                    ' there.
                    If OpenFromGrahp Then
                        lblDateTimeFromGraph.Text = CDate(m_StartDate).ToString("dd/MM/yy") & "  To  " & CDate(m_EndDate).ToString("dd/MM/yy")
                        lblDateTimeFromGraph.Visible = True
                    Else
                        lblDateTimeFromGraph.Visible = False
                    End If
                    GetWebService()
                Else

                    ComboBox_AutoComplete.Enabled = True
                    ComboBox_AutoComplete.Focus()
                    DateTimePicker1.Enabled = True
                    DateTimePicker2.Enabled = True
                    Button_GO.Enabled = True
                End If

            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub wcBetaView_Load", ex.Message)
        Finally
            ' Set even after a failure, so property setters start applying values directly and
            ' LoadControl will not repeat.
            Loaded = True
        End Try
    End Sub

    Private Sub wcBetaView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Any click on the grid or toolbar tells the host this control became active.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseClick, _
        Label1.MouseClick, Button_GO.MouseClick, pnlControl.MouseClick
        RaiseEvent Active()
    End Sub

    ''' <summary>
    ''' A hit on a cell selects its row and highlights it; when the row differs from RowOld,
    ''' RowOld's value columns are reset. OpenWith carries the symbol when one is shown and a row
    ''' was hit, otherwise an empty string.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Try
            Dim i As Integer

            If oGridlist.OnMouseDown(e.X, e.Y) Then
                Row = oGridlist.RowSel
                HighLightRow(Row)

                ' Clears the fill left on RowOld, which HighLightRow's reset loop does not touch
                ' when RowOld is outside rows 2-16.
                If Row <> RowOld Then

                    For i = 2 To 5
                        oGridlist.BackColorMatrix(RowOld, i) = m_BgColor
                    Next
                End If

                If m_SymbolList <> "" AndAlso Row <> 0 Then
                    RaiseEvent OpenWith(m_SymbolList)
                Else
                    RaiseEvent OpenWith("")
                End If

                RaiseEvent Active()
                PictureBox1.Refresh()
            End If
        Catch ex As exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDown", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the grid track the pointer and raise MouseOver or MouseLeave.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove

        If oGridlist IsNot Nothing Then
            oGridlist.OnMouseOver(e.X, e.Y)
        End If


    End Sub

    ''' <summary>
    ''' The whole grid is drawn on every paint: columns first, then rows, onto the paint event's
    ''' Graphics.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        Try
            Me.oGridlist.DrawColumns(e.Graphics)
            Me.oGridlist.DrawRows(e.Graphics)
        Catch ex As exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_Paint", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the designer controls and the grid, then sets the en-GB culture.
    ''' </summary>
    Public Sub New()
        Try
            InitializeComponent()
            oGridlist = New clsGridList.clsGridList
            ' Sets the en-GB culture on the creating thread, not just this control, so CDate reads
            ' day before month and numbers use '.' as the decimal sign everywhere on that thread.
            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-GB")
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub New", ex.Message)
        End Try
    End Sub

#Region "Control events"
    ''' <summary>
    ''' With auto-complete on, Enter commits here, unless SelectedValueChanged has just committed
    ''' the same choice.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox_AutoComplete.KeyDown
        Try
            If e.KeyCode = Keys.Enter And m_AutoComplete And Not FlagKeyDown Then
                SetValueComboBox()
            End If
            FlagKeyDown = False
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboBox_AutoComplete_KeyDown", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' With auto-complete off, carriage return (13) commits here. The two key handlers test
    ''' opposite modes, so one press never commits twice.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox_AutoComplete.KeyPress
        Try
            If Asc(e.KeyChar) = 13 And Not m_AutoComplete Then
                SetValueComboBox()
            End If
            FlagKeyDown = False
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboBox_AutoComplete_KeyPress", ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_AutoComplete_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox_AutoComplete.MouseClick
        RaiseEvent Active()
    End Sub

    ''' <summary>
    ''' When idle with a symbol shown, pressing the combo offers the symbol to the host for
    ''' dragging, colored yellow.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox_AutoComplete.MouseDown
        If FlagGetWS AndAlso oGridlist IsNot Nothing AndAlso m_SymbolList <> "" AndAlso m_SymbolList <> "Enter" Then
            RaiseEvent Drag(m_SymbolList, System.Drawing.Color.Yellow)
        End If
    End Sub

    ''' <summary>
    ''' A wheel turn over the closed combo changes its selection without the user choosing, so the
    ''' flag blocks the load that would follow.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox_AutoComplete.MouseWheel
        If ComboBox_AutoComplete.DroppedDown And ComboBox_AutoComplete.Visible Then
            FlagMouseWheel = False
        Else
            FlagMouseWheel = True
        End If
    End Sub

    ''' <summary>
    ''' Picking an entry commits it at once with auto-complete on, but not while a reply is pending
    ''' or after a wheel scroll.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_AutoComplete.SelectedValueChanged
        Try
            If m_AutoComplete And Not FlagMouseWheel And FlagGetWS Then
                FlagKeyDown = True
                SetValueComboBox()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboBox1_SelectedValueChanged", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Takes both dates from the pickers and commits the trimmed, upper-case symbol through
    ''' SymbolList. An unlisted symbol leaves everything unchanged.
    ''' </summary>
    Private Sub Button_GO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_GO.Click
        Try
            If CheckInAutoComplete(ComboBox_AutoComplete.Text.ToUpper.Trim) Then
                m_StartDate = DateTimePicker1.Value.ToString("yyyy-MM-dd")
                m_EndDate = DateTimePicker2.Value.ToString("yyyy-MM-dd")
                SymbolList = ComboBox_AutoComplete.Text.ToUpper.Trim
            End If
        Catch ex As exception
            RaiseEvent SendErrorMsg("Sub Button_GO_Click", ex.Message)
        End Try

    End Sub

    Private Sub DateTimePicker1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DateTimePicker1.MouseDown
        DateTimePicker1.Focus()
        RaiseEvent Active()
    End Sub

    ''' <summary>
    ''' Moves the baseline back to the applied start date, or to the picker's day when none is
    ''' applied. A later GO then compares against what was last sent.
    ''' </summary>
    Private Sub DateTimePicker1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        If Loaded Then
            If m_StartDate = "" Then
                OldStartDate = CDate(DateTimePicker1.Value.ToString("yyyy-MM-dd"))
            Else
                OldStartDate = CDate(m_StartDate)
            End If
        End If
    End Sub

    Private Sub DateTimePicker2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DateTimePicker2.MouseDown
        DateTimePicker2.Focus()
        RaiseEvent Active()
    End Sub

    ''' <summary>
    ''' Same rule as the start picker, for the end date baseline.
    ''' </summary>
    Private Sub DateTimePicker2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker2.ValueChanged
        If Loaded Then
            If m_EndDate = "" Then
                OldEndDate = CDate(DateTimePicker2.Value.ToString("yyyy-MM-dd"))
            Else
                OldEndDate = CDate(m_EndDate)
            End If
        End If
    End Sub

#End Region

#Region "Test Data"
    ''' <summary>
    ''' Feeds a fixed sample message through DataIn so the live-update path can be exercised.
    ''' DataIn's guards still apply, so it only acts while a loaded range ends today.
    ''' </summary>
    Private Sub IU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IU.Click
        DataIn("IU,435.47;-11.54;-2.58;6153086;81924;1585130000;231578000;1242831000;102769000;80;205;94;0;A; ;2008-12-22 15:50:19;0;;")
    End Sub
    Private Sub IV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IV.Click
        DataIn("IV,A;1;8;15:50:19;2008-12-22;82.38;66.93;48.30;35.99;31.95;92.97;64.15;58.67;;")
    End Sub

    Private Sub SI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SI.Click
        DataIn("SI,40.00;144.33;2779.37;229.32;3721.87;58.70;0.00;369.88;10588.52;27.28;412.30;2965.87;556.48;186.84;9.72;3402.73;0.00;0.00;0.00;9.78;1250.48;238.74;0.00;81.48;56.54;379.66;431.39;48.16;157.02;0.00;0.00;44.94;15:50:19;2008-12-22;;")
    End Sub

    Private Sub LE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DataIn("LE,BBL;0.67;27515;0.71;0.67;1500;15:49:28;1896;.690;.680;-.01;-1.471;.031;1802;25.11;109576;0;7849.2;S;13126;13889;908;953;;100;S;1.11;0.25;")
    End Sub

    Private Sub MIU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIU.Click
        DataIn("MIU,156.96;-1.3;-.82;42012;3214;47994000;34967000;10732000;2295000;13;22;9;0;S; ;2008-12-22 15:51:19;;")
    End Sub

#End Region

#Region "Grid Events"
    ''' <summary>
    ''' Raises MouseLeaveColumn with False whenever the grid reports the pointer leaving a cell.
    ''' </summary>
    Private Sub oGridlist_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridlist.MouseLeave
        If oGridlist IsNot Nothing Then
            RaiseEvent MouseLeaveColumn(False)
        End If
    End Sub

    ''' <summary>
    ''' Only non-empty, non-numeric cell text is reported. So the header, titles and labels such as
    ''' 'Display' raise MouseOverColumn, while numbers and the 6, 30 and 90 labels do not.
    ''' </summary>
    Private Sub oGridlist_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridlist.MouseOver
        If oGridlist IsNot Nothing Then
            If oGridlist.TextMatrix(Row, Col) <> "" AndAlso Not IsNumeric(oGridlist.TextMatrix(Row, Col)) Then
                RaiseEvent MouseOverColumn(oGridlist.TextMatrix(Row, Col).Trim)
            End If
        End If
    End Sub

#End Region

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DataIn("LE,BBL;0.67;27515;0.71;0.67;1500;15:49:28;1896;.690;.680;-.01;-1.471;.031;1802;25.11;109576;0;7849.2;S;13126;13889;908;953;;100;S;1.11;0.25;")
    End Sub

End Class
