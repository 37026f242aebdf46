' A Windows Forms user control that shows one symbol's revenue in two views: a chart painted on
' PictureBox1 by oAxis, and a six-column Year/Q1–Q4/Sum table that oGridList draws on PictureBox2.
' A fetch starts in GetWebService, which sends "symbol|fromYear|toYear" through the asynchronous
' ws call. ws_ReturnValueCompleted then parses the reply into clsGroup/clsSeries objects held in
' oAxis.ListGroup for the chart, and into grid rows for the table. FlagGetWS allows only one
' request at a time, and Loaded, set at the very end of LoadControl, holds back restyling,
' refetching and resize work until the host has called LoadControl. Property setters keep settings
' in fields, in oAxis, or in the Tag of a combo box, so LoadControlComboBox and the Go button can
' apply them later. When bIsBuddhistDate is set, years are shown in Buddhist Era and converted
' back before they are sent.
Imports System.Drawing.Drawing2D
Imports TorneRel.Libraries.WebService.wsRef
Imports TorneRel.Libraries.StockGridView
Imports System.Math

''' <summary>
''' oAxis, oGridList and ws are all created in New and kept for the life of the control, so the
''' colour and font properties that read oAxis fields work even before LoadControl has run.
''' </summary>
Public Class wcRevenueAnalysis

#Region "Variable Declaration"

    ''' <summary>
    ''' Stays False until LoadControl finishes. Setters and resize handlers test it so that before
    ''' then they only store values, which LoadControl applies in one pass.
    ''' </summary>
    Private Loaded As Boolean

    Private oGroup As clsGroup
    Private oSeries As clsSeries
    Private oAxis As clsAxis
    ''' <summary>
    ''' Graphics tied to PictureBox1, rebuilt by GetDC. SetComBoBox and SetMinColumnWidth measure
    ''' text with it, and RefreshBgColor/RefreshFontColor draw single cells with it, so GetDC must
    ''' run before any of them.
    ''' </summary>
    Private gDC As Graphics
    ''' <summary>
    ''' Table renderer whose cells are addressed as (row, column) from 1. Row 1 holds the headers,
    ''' and data rows start at row 2.
    ''' </summary>
    Public WithEvents oGridList As StockGridList = Nothing
    ''' <summary>
    ''' Declared WithEvents so that the asynchronous reply is delivered to ws_ReturnValueCompleted.
    ''' </summary>
    Private WithEvents ws As Service = Nothing

    ''' <summary>
    ''' Minimum pixel width for table columns 1 to 6, stored at indexes 0 to 5. SetMinColumnWidth
    ''' fills it, and ResizePictureBox uses it as a floor.
    ''' </summary>
    Private arrMinWidthColumn(5) As Long

    ''' <summary>
    ''' Sample text per column whose measured width becomes that column's minimum width in
    ''' SetMinColumnWidth.
    ''' </summary>
    Private arrTextColumn(5) As String
    ''' <summary>
    ''' Set after a symbol is picked from the drop-down list, so the Enter key that follows does not
    ''' start a second load. The KeyDown handler clears it again.
    ''' </summary>
    Private FlagKeyDown As Boolean = False

    ''' <summary>
    ''' True when the wheel turned the symbol combo while it was closed. SelectedValueChanged then
    ''' ignores the change, so scrolling past items does not load each one.
    ''' </summary>
    Private FlagMouseWheel As Boolean = False
    ''' <summary>
    ''' The same key and wheel guards, kept separately for the From-year (fr) and To-year (to)
    ''' combos.
    ''' </summary>
    Private frFlagKeyDown As Boolean = False
    Private frFlagMouseWheel As Boolean = False
    Private toFlagKeyDown As Boolean = False
    Private toFlagMouseWheel As Boolean = False
    Private FlagClearComplete As Boolean = True
    ''' <summary>
    ''' True while no service request is pending. GetWebService does nothing while it is False, and
    ''' the Finally block of ws_ReturnValueCompleted sets it back to True.
    ''' </summary>
    Private FlagGetWS As Boolean = True
    ''' <summary>
    ''' Number of data rows now in the grid (rows 2 to RowData+1). SetNormalColor colours only that
    ''' range, and RefreshFontColor always redraws while it is above zero.
    ''' </summary>
    Private RowData As Integer = 0
    ''' <summary>
    ''' Divisor applied to every value from the service by checkNull and checkNullforGrid. For
    ''' example, "2500000" becomes 2500.
    ''' </summary>
    Private Unit As Integer = 1000
    ''' <summary>
    ''' Set by the SymbolList setter so that the next reply resets the value type to Cons before the
    ''' zero-total fallback is checked.
    ''' </summary>
    Private bChangeSymbol As Boolean
#End Region

#Region "Variables For Read only Property"

    ''' <summary>
    ''' Notifications to the host: activation, drag of the current symbol, loading start and end,
    ''' errors, fiscal-year toggling and header hover.
    ''' </summary>
    Public Event Activated()
    Public Event Drag(ByVal Symbol As String, ByVal Color As Color)
    Public Event ItemChange(ByVal Symbol As String)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event ShowFiscal(ByVal bShowFiscal As Boolean)
    Public Event EnableLoading()
    Public Event Disableloading()
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    ''' <summary>
    ''' Symbols the SymbolList setter will accept. A value not in this list is ignored, so the host
    ''' must fill it before it sets a symbol.
    ''' </summary>
    Public oListOfSymbolSetMai As New List(Of String)

#End Region

#Region "Variables For Read\Write Property   "

    ''' <summary>
    ''' Credential passed as the first argument of every ReturnValueAsync call.
    ''' </summary>
    Private m_KeyAuth As String = "YOUR_AUTH_KEY"
    Private m_BgHeadColor As Color = Color.Blue
    Private m_SubHeaderBgColor As Color = Color.DimGray
    Private m_FontHeadColor As Color = Color.White
    Private m_HighlightColor As Color = Color.Chocolate
    Private m_URL As String = ""
    Private m_AutoComplete As Boolean = True

    Private m_SymbolList As String = ""
    Private m_TempSymbolList As String = ""

    Private m_NormalColor As Color
    Private m_FromYear As String = ""
    Private m_ToYear As String = ""
    ''' <summary>
    ''' Selects which comma field of each quarter cell is shown. The value itself is used as the
    ''' array index in the grid fill.
    ''' </summary>
    Private m_TypeValue As DisplayValue = DisplayValue.Cons
    Private m_TypeCompare As CompareBy = CompareBy.Quarter
    Private m_DisplayMode3D As Boolean = True
    ''' <summary>
    ''' Colour style flag paired with DisplayMode3D. btnGo sets it to 0 or 1, and
    ''' LoadControlComboBox maps the Tag "1" to the "-UpDown" entries.
    ''' </summary>
    Private m_DisplayModeColor As Byte
    Private m_BgComboBoxColor As Color
    Private m_FontComboBoxColor As Color
    Private m_BgToolStripColor As Color
    Private m_FontToolStripColor As Color
    Private m_ShowFiscalYearEnd As Boolean
    ''' <summary>
    ''' Number of years back from the current year offered in the year combos. It also sets the
    ''' lowest year FromYear accepts.
    ''' </summary>
    Private m_MaxDataYear As Integer
    ''' <summary>
    ''' Number of table columns (6). Loops run from 1 To bytColumn for every column, or from 2 To
    ''' bytColumn for the numeric columns.
    ''' </summary>
    Private bytColumn As Object = 6
    ''' <summary>
    ''' Percentage of PictureBox1's width given to each column. Six columns × 16.6 = 99.6 % of the
    ''' width.
    ''' </summary>
    Private Width1 As Double = 16.6
    Private CultureDefault As Globalization.CultureInfo
    ''' <summary>
    ''' Zero until SetCurrentYear fills it; for an Integer, comparing with Nothing means comparing
    ''' with 0. It holds the current year in the user's default culture calendar.
    ''' </summary>
    Private YearCurrent As Integer = Nothing
    ''' <summary>
    ''' Copied from bIsBuddhistDate in LoadControlComboBox. While it is False, both year conversion
    ''' functions return their input unchanged.
    ''' </summary>
    Private bUseYearBE As Boolean = False
    Public _bIsBuddhistDate As Boolean = False
    ''' <summary>
    ''' Grid cell that is highlighted now. Row 0 means no cell, and RefreshBgColor skips row 0, so
    ''' the first click has nothing to restore.
    ''' </summary>
    Private old_Row As Single = 0
    Private old_Col As Single = 0
    ''' <summary>
    ''' Totals of the consolidated and company fields across the whole last reply. A zero total
    ''' makes the completion handler switch to the other value type.
    ''' </summary>
    Private ValueCons As Double
    Private ValueComp As Double
    ''' <summary>
    ''' Retry marker. It is cleared before each request and set when an empty reply triggers the
    ''' single automatic re-request.
    ''' </summary>
    Private ChkErrorNewSmartWS As Boolean
    ''' <summary>
    ''' Text that came before "#" in the last reply, handed to DrawAxis when the fiscal-year-end
    ''' option is shown.
    ''' </summary>
    Private FiscalYearEnd As String = ""
#End Region

#Region "Property Declaration"
    Public Property MaxDataYear() As Integer
        Get
            Return Me.m_MaxDataYear
        End Get
        Set(ByVal value As Integer)
            Me.m_MaxDataYear = value
        End Set
    End Property

    Public Property ShowFiscalYearEnd() As Boolean
        Get
            Return m_ShowFiscalYearEnd
        End Get
        Set(ByVal value As Boolean)
            m_ShowFiscalYearEnd = value
        End Set
    End Property

    Public Property BgToolStripColor() As Color
        Get
            Return m_BgToolStripColor
        End Get
        Set(ByVal value As Color)
            ' The value is applied only when it changes and the control is loaded. Before
            ' LoadControl it is just stored, and LoadControl's own SetBgToolStripColor call
            ' applies it.
            If m_BgToolStripColor <> value Then
                m_BgToolStripColor = value
                If Loaded = True Then
                    SetBgToolStripColor()
                End If
            End If
        End Set
    End Property

    Public Property FontToolStripColor() As Color
        Get
            Return m_FontToolStripColor
        End Get
        Set(ByVal value As Color)
            If m_FontToolStripColor <> value Then
                m_FontToolStripColor = value
                If Loaded = True Then
                    SetFontToolStripColor()
                End If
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
                If Loaded = True Then
                    SetBgComboBoxColor()
                End If
            End If
        End Set
    End Property

    Public Property FontComboBoxColor() As Color
        Get
            Return m_FontComboBoxColor
        End Get
        Set(ByVal value As Color)
            If m_FontComboBoxColor <> value Then
                m_FontComboBoxColor = value
                If Loaded = True Then
                    SetFontComboBoxColor()
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return PictureBox1
        End Get
    End Property

    Public Property KeyAuth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal Value As String)
            If m_KeyAuth <> Value Then
                m_KeyAuth = Value
            End If
        End Set
    End Property

    Public Property URL() As String
        Get
            Return m_URL
        End Get
        Set(ByVal Value As String)
            ' The new address goes straight to the proxy, so the next GetWebService call uses it.
            ' ws already exists from New.
            If m_URL <> Value Then
                m_URL = Value
                ws.Url = m_URL
            End If
        End Set
    End Property

    Public Property TypeValue() As DisplayValue
        Get
            Return m_TypeValue
        End Get
        Set(ByVal Value As DisplayValue)
            If m_TypeValue <> Value Then
                m_TypeValue = Value
                ' Stored in the Tag because LoadControlComboBox later assigns the Tag to
                ' cboValueType.SelectedIndex. The enum value must therefore be a valid index into
                ' "Consolidated"/"Company".
                Me.cboValueType.Tag = Value
            End If
        End Set
    End Property

    Public Property SymbolList() As String
        Get
            Return m_SymbolList
        End Get
        Set(ByVal value As String)
            ' The value is accepted only when it differs from the current symbol and is listed in
            ' oListOfSymbolSetMai. Any other value leaves every field and the combo text
            ' unchanged.
            If (value <> m_SymbolList AndAlso oListOfSymbolSetMai.Contains(value)) Then
                ComboBox_AutoComplete.Text = value
                m_SymbolList = value
                m_TempSymbolList = value
                ' A new symbol always starts from the consolidated view. bChangeSymbol makes the
                ' reply handler also reset the combo selection.
                Me.TypeValue = DisplayValue.Cons
                bChangeSymbol = True
                ' Before Loaded, no request is sent here. LoadControl fetches the stored symbol
                ' once the grid and combos exist.
                If Loaded = True Then
                    GetWebService()
                End If
            End If
        End Set
    End Property

    Public Property TempSymbolList() As String
        Get
            Return m_TempSymbolList
        End Get
        Set(ByVal Value As String)
            If m_TempSymbolList <> Value Then
                m_TempSymbolList = Value
            End If
        End Set
    End Property

    Public Property FromYear() As String
        Get
            Return m_FromYear
        End Get
        Set(ByVal value As String)
            If m_FromYear <> value Then
                Try
                    ' AndAlso binds tighter than OrElse, so the test reads: empty, or numeric and
                    ' below the floor. With MaxDataYear 5 the floor is Now.Year − 4, and "" or any
                    ' lower year becomes that floor. Non-numeric text is stored unchanged.
                    If value = "" OrElse IsNumeric(value) AndAlso CDbl(value) < Now.Year - (Me.m_MaxDataYear - 1) Then
                        value = Now.Year - (Me.m_MaxDataYear - 1)
                    End If
                    m_FromYear = value

                    Me.cboFromYear.Tag = value
                Catch ex As Exception
                    ' A conversion failure stores the floor year but leaves cboFromYear.Tag at its
                    ' earlier value.
                    m_FromYear = Now.Year - (Me.m_MaxDataYear - 1)
                End Try
            End If
        End Set
    End Property

    Public Property ToYear() As String
        Get
            Return m_ToYear
        End Get
        Set(ByVal Value As String)
            If m_ToYear <> Value Then
                m_ToYear = Value
                ' ToYear has no range check. GetWebService rejects a From year above the To year
                ' before it sends anything.
                Me.cboToYear.Tag = Value
            End If
        End Set
    End Property


    Public Property HeaderBgColor() As Color
        Get
            Return m_BgHeadColor
        End Get
        Set(ByVal Value As Color)
            ' Assigned without a change test, so setting the same colour still repaints both
            ' picture boxes once loaded.
            m_BgHeadColor = Value
            If Loaded = True Then
                SetBgHeadColor()
                PictureBox1.Refresh()
                PictureBox2.Refresh()
            End If

        End Set
    End Property
    Public Property SubHeaderBgColor() As Color
        Get
            Return m_SubHeaderBgColor
        End Get
        Set(ByVal Value As Color)
            m_SubHeaderBgColor = Value
            If Loaded = True Then
                SetSubHeaderBgColor()
                PictureBox1.Refresh()
                PictureBox2.Refresh()
            End If

        End Set
    End Property
    Public Property FontHeaderColor() As Color
        Get
            Return m_FontHeadColor
        End Get
        Set(ByVal Value As Color)
            m_FontHeadColor = Value
            If Loaded = True Then
                SetFontHeadColor()
                PictureBox1.Refresh()
                PictureBox2.Refresh()
            End If

        End Set
    End Property
    Public Property HighLightColor() As Color
        Get
            Return m_HighlightColor
        End Get
        Set(ByVal Value As Color)
            m_HighlightColor = Value
            If Loaded = True Then
                SetHighLightColor()
                PictureBox1.Refresh()
                PictureBox2.Refresh()
            End If
        End Set
    End Property

    Public Property BgColor() As Color
        Get
            ' Background colour lives in oAxis so that the chart painter and SetBgcolor's grid
            ' pass read the same value.
            Return oAxis.m_BgColor
        End Get

        Set(ByVal Value As Color)
            If Value <> oAxis.m_BgColor Then
                oAxis.m_BgColor = Value
                If Loaded = True Then
                    SetBgcolor()
                    PictureBox1.Refresh()
                    PictureBox2.Refresh()
                End If

            End If
        End Set
    End Property

    Public Property UpColor() As Color
        Get
            Return oAxis.m_ColorUp
        End Get

        Set(ByVal Value As Color)
            If oAxis.m_ColorUp <> Value Then
                oAxis.m_ColorUp = Value
                If Loaded = True Then
                    ' SetNormalColor reads the UpColor/DownColor properties, so storing into oAxis
                    ' first is what lets it recolour positive and negative cells.
                    SetNormalColor()
                    PictureBox1.Refresh()
                    PictureBox2.Refresh()
                End If

            End If
        End Set
    End Property

    Public Property DownColor() As Color
        Get
            Return oAxis.m_ColorDown
        End Get

        Set(ByVal Value As Color)
            If oAxis.m_ColorDown <> Value Then
                oAxis.m_ColorDown = Value
                If Loaded = True Then
                    SetNormalColor()
                    PictureBox1.Refresh()
                    PictureBox2.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property NoChgColor() As Color
        Get
            Return oAxis.m_ColorNoChg
        End Get

        Set(ByVal Value As Color)
            If oAxis.m_ColorNoChg <> Value Then
                oAxis.m_ColorNoChg = Value
                ' Only repaints. Grid cells with a zero value take m_NormalColor in
                ' SetNormalColor, not this colour.
                If Loaded = True Then
                    PictureBox1.Refresh()
                    PictureBox2.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property GridColor() As Color
        Get
            Return oAxis.m_GridColor
        End Get

        Set(ByVal Value As Color)
            If oAxis.m_GridColor <> Value Then
                oAxis.m_GridColor = Value
                ' The grid line colour is also used for the chart's scale lines.
                oAxis.m_ColorScaleLine = Value
                If Loaded = True Then
                    SetGridColor()
                    PictureBox1.Refresh()
                    PictureBox2.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return oAxis.m_FontName
        End Get
        Set(ByVal Value As String)
            If Value <> oAxis.m_FontName Then
                oAxis.m_FontName = Value
                If Loaded = True Then
                    ' Order matters: the grid font is set first, then the minimum widths are
                    ' measured with the new font, and only then does ResizePictureBox apply those
                    ' minimums to the columns.
                    SetFontName()
                    SetMinColumnWidth()
                    ResizePictureBox()
                    PictureBox1.Refresh()
                    PictureBox2.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return oAxis.m_FontSize
        End Get
        Set(ByVal Value As Integer)
            If Value <> oAxis.m_FontSize Then
                oAxis.m_FontSize = Value
                If Loaded = True Then
                    SetFontSize()
                    SetMinColumnWidth()
                    ResizePictureBox()
                    PictureBox1.Refresh()
                    PictureBox2.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property NormalColor() As Color
        Get
            Return m_NormalColor
        End Get
        Set(ByVal Value As Color)
            If Value <> m_NormalColor Then
                m_NormalColor = Value
                If Loaded = True Then
                    ' The chart scale colour follows NormalColor only when the change happens
                    ' after loading.
                    SetNormalColor()
                    oAxis.m_ScaleColor = Value
                    PictureBox1.Refresh()
                    PictureBox2.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property AutoComplete() As Boolean
        Get
            Return m_AutoComplete
        End Get
        Set(ByVal value As Boolean)
            m_AutoComplete = value
            If Loaded = True Then
                ' Switches the symbol combo between a suggest drop-down and a plain text box. This
                ' also decides whether KeyDown or KeyPress handles Enter.
                initialAutoComplete()
            End If
        End Set
    End Property

    Public WriteOnly Property SetIProxy() As Net.WebProxy
        Set(ByVal value As Net.WebProxy)
            ' Sets the proxy on the underlying HTTP client protocol. Unlike the other proxy
            ' settings, it has no null check on ws.
            CType(ws, Web.Services.Protocols.HttpWebClientProtocol).Proxy = value
        End Set
    End Property

    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            If Not ws Is Nothing Then
                ' Timeout in milliseconds for the service client.
                CType(ws, Web.Services.Protocols.WebClientProtocol).Timeout = value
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

    Public WriteOnly Property SetMySoapVersion() As Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As Web.Services.Protocols.SoapProtocolVersion)
            If Not ws Is Nothing Then
                CType(ws, Web.Services.Protocols.SoapHttpClientProtocol).SoapVersion = value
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

    Public Property ComboBox() As ComboBox
        Get
            Return ComboBox_AutoComplete
        End Get
        Set(ByVal Value As ComboBox)
            ComboBox_AutoComplete = Value
        End Set
    End Property

    Public Property TypeCompare() As CompareBy
        Get
            Return m_TypeCompare
        End Get
        Set(ByVal Value As CompareBy)
            ' Also stored in the Tag, which LoadControlComboBox uses as
            ' cboCompareBy.SelectedIndex.
            If m_TypeCompare <> Value Then m_TypeCompare = Value : Me.cboCompareBy.Tag = Value
        End Set
    End Property

    Public Property DisplayMode3D() As Boolean
        Get
            Return m_DisplayMode3D
        End Get
        Set(ByVal Value As Boolean)
            ' The Tag holds "True" or "False". LoadControlComboBox compares it as text to pick the
            ' 2D or 3D entry.
            m_DisplayMode3D = Value : Me.cboMode3D.Tag = Value
        End Set
    End Property

    Public Property DisplayModeColor() As Byte
        Get
            Return m_DisplayModeColor
        End Get
        Set(ByVal Value As Byte)
            If m_DisplayModeColor <> Value Then
                m_DisplayModeColor = Value
                Me.cboModeColor.Tag = Value
            End If
        End Set
    End Property

#End Region

#Region "Method Declaration"

    Public Sub OnEsc()
    End Sub

    Public Sub OnSpaceBar()
        ' Puts keyboard focus in the symbol box so the user can type a new symbol.
        ComboBox_AutoComplete.Focus()
    End Sub


    Private Sub SetFontToolStripColor()
        Try
            Me.lblFrom.ForeColor = m_FontToolStripColor
            Me.lblTo.ForeColor = m_FontToolStripColor
        Catch ex As Exception
            ' Errors go to DetectErrorMsg with "declaring type, method signature" as the location;
            ' the same pattern is used throughout the control.
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub SetBgToolStripColor()
        Try
            Me.lblFrom.BackColor = m_BgToolStripColor
            Me.lblTo.BackColor = m_BgToolStripColor
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub SetFontComboBoxColor()
        Try
            Me.cboCompareBy.ForeColor = m_FontComboBoxColor
            Me.cboFromYear.ForeColor = m_FontComboBoxColor
            Me.cboMode3D.ForeColor = m_FontComboBoxColor
            Me.cboToYear.ForeColor = m_FontComboBoxColor
            Me.cboValueType.ForeColor = m_FontComboBoxColor

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub SetBgComboBoxColor()
        Try
            Me.cboCompareBy.BackColor = m_BgComboBoxColor
            Me.cboFromYear.BackColor = m_BgComboBoxColor
            Me.cboMode3D.BackColor = m_BgComboBoxColor
            Me.cboToYear.BackColor = m_BgComboBoxColor
            Me.cboValueType.BackColor = m_BgComboBoxColor
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub SetGridColor()
        ' The outer border and the column separators both take the axis grid colour.
        oGridList.Border = True
        oGridList.BorderColor = oAxis.m_GridColor
        oGridList.ColumnBorderColor = oAxis.m_GridColor
    End Sub


    Private Sub SetBgcolor()
        Dim row As Byte = 2
        Dim columns As Byte = 2
        Try
            PictureBox1.BackColor = oAxis.m_BgColor
            Me.BackColor = oAxis.m_BgColor
            ' Only data cells are repainted: rows 2 to Rows and columns 2 to bytColumn. The header
            ' row and the Year column keep their own colours.
            If oGridList.Rows > 1 Then
                For columns = 2 To bytColumn
                    For row = 2 To oGridList.Rows
                        RefreshBgColor(row, columns, oAxis.m_BgColor)
                    Next
                Next
            End If
            Me.chbShowFiscalYearEnd.BackColor = oAxis.m_BgColor
            PictureBox2.BackColor = oAxis.m_BgColor
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try

    End Sub

    Private Sub SetBgHeadColor()
        Dim column As Byte
        ' Header row only. Data-row labels in column 1 get their colour from SetSubHeaderBgColor.
        For column = 1 To bytColumn
            oGridList.BackColorMatrix(1, column) = m_BgHeadColor
        Next
    End Sub

    Private Sub SetSubHeaderBgColor()
        Dim line As Byte
        Try
            If oGridList.Rows > 1 Then
                For line = 2 To oGridList.Rows
                    ' The merged "No Data" row made by ShowBlankTable keeps its own background.
                    If InStr(oGridList.TextMatrix(line, 1), "No Data") < 1 Then
                        oGridList.BackColorMatrix(line, 1) = m_SubHeaderBgColor
                    End If
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try

    End Sub

    Private Sub SetFontHeadColor()
        Dim line As Byte
        Dim colum As Byte
        Try
            ' Header text is bolded again on every call, since the grid can lose per-cell styling
            ' when rows are removed.
            For colum = 1 To bytColumn
                oGridList.ForeColorMatrix(1, colum) = m_FontHeadColor
                oGridList.FontBoldMatrix(1, colum) = True
            Next
            If oGridList.Rows > 1 Then
                For line = 2 To oGridList.Rows
                    oGridList.ForeColorMatrix(line, 1) = m_FontHeadColor
                Next
            End If
            Me.chbShowFiscalYearEnd.ForeColor = m_FontHeadColor
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try

    End Sub

    Private Sub SetHighLightColor()
        Try
            ' Repaints the remembered cell with the new highlight colour. If nothing was clicked
            ' yet, row 0 makes this do nothing.
            RefreshBgColor(Me.old_Row, Me.old_Col, m_HighlightColor)
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub SetFontSize()
        Try
            oGridList.FontSize = oAxis.m_FontSize
            Me.SetPositionFiscalYearEnd()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub SetFontName()
        Try
            oGridList.FontName = oAxis.m_FontName
            Me.SetPositionFiscalYearEnd()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub SetNormalColor()
        Dim line As Byte = 0
        Dim colum As Byte = 0
        Dim textValue As String = ""

        Try

            If oGridList.Rows > 1 Then

                ' Colours each numeric cell by sign. For example, "12.50" gets UpColor, "-3" gets
                ' DownColor, and "0.00", "N/A" or blank get m_NormalColor.
                For line = 2 To RowData + 1
                    For colum = 2 To bytColumn
                        textValue = oGridList.TextMatrix(line, colum)
                        If textValue <> "" AndAlso IsNumeric(textValue) Then
                            If textValue > 0 Then
                                oGridList.ForeColorMatrix(line, colum) = UpColor
                            ElseIf textValue < 0 Then
                                oGridList.ForeColorMatrix(line, colum) = DownColor
                            Else
                                oGridList.ForeColorMatrix(line, colum) = m_NormalColor
                            End If
                        Else
                            oGridList.ForeColorMatrix(line, colum) = m_NormalColor
                        End If
                    Next
                Next
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try


    End Sub

    Private Sub SetComBoBox()

        Try

            Dim mfontS As New Font(ComboBox_AutoComplete.Font.Name, ComboBox_AutoComplete.Font.Size)
            Dim mFontB As New Font(ComboBox_AutoComplete.Font.Name, ComboBox_AutoComplete.Font.Size, FontStyle.Bold)
            Dim PosY As Integer = 1

            ComboBox_AutoComplete.Left = 1
            ComboBox_AutoComplete.Top = PosY
            ' Widths come from fixed sample strings measured with gDC, so they scale with the
            ' combo font. Each control is placed to the right of the previous one with an 8 or 9
            ' pixel gap.
            ComboBox_AutoComplete.Width = gDC.MeasureString("XXXXXXXXXXXXX", mfontS).Width
            lblFrom.Left = ComboBox_AutoComplete.Right + 8

            cboFromYear.Top = PosY
            cboFromYear.Left = lblFrom.Left + lblFrom.Width
            cboFromYear.Width = gDC.MeasureString("xxxxxxxx", mfontS).Width
            lblTo.Left = cboFromYear.Right + 8
            cboToYear.Top = PosY
            cboToYear.Left = lblTo.Right
            cboToYear.Width = gDC.MeasureString("xxxxxxxx", mfontS).Width

            cboValueType.Top = PosY
            cboValueType.Left = cboToYear.Right + 9
            cboCompareBy.Top = PosY
            cboCompareBy.Left = cboValueType.Right + 9
            cboMode3D.Top = PosY
            cboMode3D.Left = cboCompareBy.Right + 9
            btnGo.Left = cboMode3D.Right + 9

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub SetGridPosition()
        Try
            ' The chart takes 60 % of the control's height: H/2 + 2H/20. For example, H = 500
            ' gives 250 + 50 = 300.
            PictureBox1.Height = CInt(Me.Height / 2 + (Me.Height * 2) / 20)
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Public Sub LoadControl()
        Try
            ' Runs once. Later calls do nothing because Loaded is already True.
            If Loaded = False Then
                chbShowFiscalYearEnd.Visible = False
                chbShowFiscalYearEnd.BackColor = oAxis.m_BgColor
                PictureBox1.BackColor = oAxis.m_BgColor
                PictureBox2.BackColor = oAxis.m_BgColor

                oAxis.Height = Me.Height
                oAxis.Width = Me.Width
                ' GetDC must come before SetComBoBox and SetMinColumnWidth, which measure text
                ' through gDC.
                GetDC()
                initialAutoComplete()
                LoadControlComboBox()
                DrawTableNewGrid()
                SetFontSize()
                SetFontName()

                SetFontHeadColor()
                SetNormalColor()
                SetGridColor()
                SetComBoBox()
                SetMinColumnWidth()
                SetGridPosition()
                ' Handlers are attached only after LoadControlComboBox has filled and preselected
                ' the year combos, so the first selections do not reach the FromYear/ToYear
                ' setters.
                AddHandler cboFromYear.SelectedIndexChanged, AddressOf cboYear_SelectedValueChanged
                AddHandler cboToYear.SelectedIndexChanged, AddressOf cboYear_SelectedValueChanged
                SetBgComboBoxColor()
                SetFontComboBoxColor()
                SetBgToolStripColor()
                SetFontToolStripColor()

                ' Sends the first request for a symbol that was set before loading. At this point
                ' Loaded is still False, so setters run during this step do not refresh anything.
                If m_SymbolList <> "" Then
                    GetWebService()
                    ComboBox_AutoComplete.Text = m_SymbolList
                End If
                PictureBox1.Refresh()
                PictureBox2.Refresh()
                ' Set last so that the resize events fired during layout above are ignored by the
                ' Loaded checks.
                Loaded = True
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub SetPositionFiscalYearEnd()
        Try
            ' Places the fiscal-year checkbox directly above the grid's picture box, at the left
            ' edge.
            chbShowFiscalYearEnd.Top = PictureBox2.Top - chbShowFiscalYearEnd.Height
            chbShowFiscalYearEnd.Left = 1
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub


    Private Sub wcRevenueAnalysis_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Public Sub New()
        Try
            InitializeComponent()

            ' The objects are created inside Try, so a failure is reported and leaves the fields
            ' it did not reach as Nothing.
            frmMainApp = Me
            oGridList = New StockGridList
            oAxis = New clsAxis
            ws = New Service
            frmMainApp = Me
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub ClearData()
        Try
            Try
                ' This inner Try swallows grid clearing errors, so the header restyle and the
                ' events below still run.
                If oGridList.Rows > 0 Then
                    oGridList.RemoveAllItem()
                End If
                PictureBox2.Refresh()
            Catch ex As Exception

            End Try
            SetBgHeadColor()
            SetFontHeadColor()
            ' Emptying ListGroup leaves the chart with nothing to draw until the next reply fills
            ' it again.
            oAxis.ListGroup.Clear()
            FlagClearComplete = True
            ' The fiscal-year state is reset only when the symbol box is empty. Otherwise it stays
            ' until the reply replaces it.
            If ComboBox_AutoComplete.Text = "" Then
                FiscalYearEnd = ""
                chbShowFiscalYearEnd.Visible = False
                chbShowFiscalYearEnd.Checked = False
            End If
            ' Tells the host that no item is shown and reports the current fiscal checkbox state.
            RaiseEvent ItemChange("")
            RaiseEvent ShowFiscal(chbShowFiscalYearEnd.Checked)
            PictureBox1.Refresh()
            PictureBox2.Refresh()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Public Property bIsBuddhistDate As Boolean
        Get
            Return _bIsBuddhistDate
        End Get
        Set(ByVal value As Boolean)
            _bIsBuddhistDate = value
        End Set
    End Property

    ''' <summary>
    ''' Turns a Gregorian year into a Buddhist Era year when BE display is on. Years shown in the
    ''' combos and grid all pass through here.
    ''' </summary>
    Public Function CompareToYearBE(ByVal strYear As Integer) As Integer
        Dim nYearReturn As Integer

        nYearReturn = strYear
        Try

            If YearCurrent = Nothing Then
                SetCurrentYear()
            End If

            If bUseYearBE Then
                ' If YearCurrent is Y (a BE year) and the input is Y − 543, the gap 543 is ≥ 500,
                ' so 543 is added and the result is Y. An input that is already BE has a gap near
                ' 0 and is returned unchanged.
                If YearCurrent - strYear >= 500 Then
                    nYearReturn = strYear + 543
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
        Return nYearReturn
    End Function

    ''' <summary>
    ''' The inverse of CompareToYearBE, used on combo text before it is sent to the service.
    ''' </summary>
    Public Function CompareToYearAD(ByVal strYear As String) As String
        Dim strYearReturn As String

        strYearReturn = strYear
        Try
            If YearCurrent = Nothing Then
                SetCurrentYear()
            End If

            If bUseYearBE Then
                ' With YearCurrent Y, an input Y has gap 0 < 543 and becomes Y − 543. An input
                ' that is already Gregorian, Y − 543, has gap 543, which is not below 543, so it
                ' stays unchanged. A non-numeric string fails CInt and is returned as it came.
                If YearCurrent - CInt(strYear) < 543 Then
                    strYearReturn = CInt(strYear) - 543
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
        Return strYearReturn
    End Function

    Private Sub SetCurrentYear()
        Try
            Dim TypeCultureInfo As System.Type = GetType(System.Globalization.CultureInfo)
            ' Reads the non-public static CultureInfo.UserDefaultCulture through reflection to get
            ' the user's own culture, including its calendar, rather than the thread culture.
            Dim Prop As System.Reflection.PropertyInfo = TypeCultureInfo.GetProperty("UserDefaultCulture", System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.GetProperty)
            Me.CultureDefault = TryCast(Prop.GetValue(Nothing, Nothing), System.Globalization.CultureInfo)

            ' Under a Thai Buddhist calendar culture, "yyyy" gives a year 543 above the Gregorian
            ' one. This gap is what the 500 and 543 thresholds in the conversion functions rely
            ' on.
            YearCurrent = DateTime.Now.ToString("yyyy", CultureDefault)
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub LoadControlComboBox()
        Dim nYear As Integer = 0
        Dim n3d As String = "2D-UpDown"
        Dim nmode3D As String = "3D-UpDown"
        Dim i As Byte

        ' Must be set before the year list is built, since each item passes through
        ' CompareToYearBE.
        If bIsBuddhistDate Then
            bUseYearBE = True
        End If
        Try

            ' Adds MaxDataYear + 1 years in descending order. With MaxDataYear 5 the list runs
            ' from Now.Year + 1 down to Now.Year − 4, and both combos get the same six entries.
            For i = 0 To m_MaxDataYear
                nYear = Me.CompareToYearBE(Now.Year + 1 - i)
                cboFromYear.Items.Add(nYear)
                cboToYear.Items.Add(nYear)
            Next

            ' A Tag stored earlier by the FromYear setter wins. Otherwise the From combo selects
            ' the oldest year that FromYear accepts.
            If Not cboFromYear.Tag Is Nothing AndAlso IsNumeric(cboFromYear.Tag) Then
                cboFromYear.Text = cboFromYear.Tag
            Else
                cboFromYear.SelectedItem = Me.CompareToYearBE(Now.Year - (Me.m_MaxDataYear - 1))
            End If

            If Not cboToYear.Tag Is Nothing AndAlso IsNumeric(cboToYear.Tag) Then
                cboToYear.Text = cboToYear.Tag
            Else
                cboToYear.SelectedItem = Me.CompareToYearBE(CInt(Now.Year + 1))
            End If

            cboValueType.Items.Add("Consolidated")
            cboValueType.Items.Add("Company")

            ' The Tag holds the DisplayValue stored by the TypeValue setter and is used directly
            ' as an index.
            If Not cboValueType.Tag Is Nothing AndAlso cboValueType.Tag.ToString <> "" Then
                cboValueType.SelectedIndex = cboValueType.Tag
            Else
                cboValueType.SelectedItem = "Consolidated"
            End If

            cboCompareBy.Items.Add("Quarter")
            cboCompareBy.Items.Add("Year")

            If Not cboCompareBy.Tag Is Nothing AndAlso cboCompareBy.Tag.ToString <> "" Then
                cboCompareBy.SelectedIndex = cboCompareBy.Tag
            Else
                cboCompareBy.SelectedItem = "Quarter"
            End If

            cboMode3D.Items.Add("2D")
            cboMode3D.Items.Add(n3d)

            cboMode3D.Items.Add("3D")

            cboMode3D.Items.Add(nmode3D)

            ' Four entries map to (3D, colour): "2D" = (False, 0), "2D-UpDown" = (False, 1), "3D"
            ' = (True, 0), "3D-UpDown" = (True, 1). These indexes match the Select Case in
            ' btnGo_Click.
            cboMode3D.SelectedItem = "2D"
            If Not cboMode3D.Tag Is Nothing AndAlso cboMode3D.Tag.ToString <> "" Then
                If cboMode3D.Tag.ToString = "True" Then
                    cboMode3D.SelectedItem = "3D"
                    If Not cboModeColor.Tag Is Nothing AndAlso cboModeColor.Tag.ToString <> "" Then
                        If cboModeColor.Tag.ToString = "1" Then
                            cboMode3D.SelectedItem = nmode3D
                        End If
                    End If
                Else
                    If Not cboModeColor.Tag Is Nothing AndAlso cboModeColor.Tag.ToString <> "" Then
                        If cboModeColor.Tag.ToString = "1" Then
                            cboMode3D.SelectedItem = n3d
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub


    ''' <summary>
    ''' Builds the table with the header as an ordinary first item row, labelled Year, 1Q to 4Q and
    ''' Sum. It also sets the "XXXX" samples that SetMinColumnWidth measures.
    ''' </summary>
    Private Sub DrawTable()
        Dim idx As Byte = 0
        Try
            With oGridList
                .AddColumn("", CInt(Width1 * PictureBox1.Width / 100))
                .AddColumn("", CInt(Width1 * PictureBox1.Width / 100))
                .AddColumn("", CInt(Width1 * PictureBox1.Width / 100))
                .AddColumn("", CInt(Width1 * PictureBox1.Width / 100))
                .AddColumn("", CInt(Width1 * PictureBox1.Width / 100))
                .AddColumn("", CInt(Width1 * PictureBox1.Width / 100))
                .ColumnHeaderVisible = False

                .AddItem("")

                .Border = True
                'Set the bg color for header
                .BackColorMatrix(1, 1) = m_BgHeadColor
                'Set the font color for header
                .ForeColorMatrix(1, 1) = m_FontHeadColor

                .BackColorMatrix(1, 2) = m_BgHeadColor
                .ForeColorMatrix(1, 2) = m_FontHeadColor

                .BackColorMatrix(1, 3) = m_BgHeadColor
                .ForeColorMatrix(1, 3) = m_FontHeadColor

                .BackColorMatrix(1, 4) = m_BgHeadColor
                .ForeColorMatrix(1, 4) = m_FontHeadColor

                .BackColorMatrix(1, 5) = m_BgHeadColor
                .ForeColorMatrix(1, 5) = m_FontHeadColor

                .BackColorMatrix(1, 6) = m_BgHeadColor
                .ForeColorMatrix(1, 6) = m_FontHeadColor

                .TextMatrix(1, 1) = "Year"
                .TextMatrix(1, 2) = "1Q"
                .TextMatrix(1, 3) = "2Q"
                .TextMatrix(1, 4) = "3Q"
                .TextMatrix(1, 5) = "4Q"
                .TextMatrix(1, 6) = "Sum"

                .FontBoldMatrix(1, 1) = True
                .FontBoldMatrix(1, 2) = True
                .FontBoldMatrix(1, 3) = True
                .FontBoldMatrix(1, 4) = True
                .FontBoldMatrix(1, 5) = True
                .FontBoldMatrix(1, 6) = True
                arrTextColumn(0) = "XXXX"
                arrTextColumn(1) = "XXXX"
                arrTextColumn(2) = "XXXX"
                arrTextColumn(3) = "XXXX"
                arrTextColumn(4) = "XXXX"
                arrTextColumn(5) = "XXXX"

            End With
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub DrawTableNewGrid()
        Try
            With oGridList
                ' Each column starts at 16.6 % of PictureBox1's width with header colours set, and
                ' is then registered for editing with the same width and no sort type (-1).
                .AddColumn("Year", Round(Width1 * PictureBox1.Width / 100), m_FontHeadColor, m_BgHeadColor, StockGridList.TextAlign.TextAlignCenter)
                .InitialEditColumn("Year", Round(Width1 * PictureBox1.Width / 100), CType(-1, StockGridList.TypeColumnSort))
                .AddColumn("Q1", Round(Width1 * PictureBox1.Width / 100), m_FontHeadColor, m_BgHeadColor, StockGridList.TextAlign.TextAlignCenter)
                .InitialEditColumn("Q1", Round(Width1 * PictureBox1.Width / 100), CType(-1, StockGridList.TypeColumnSort))
                .AddColumn("Q2", Round(Width1 * PictureBox1.Width / 100), m_FontHeadColor, m_BgHeadColor, StockGridList.TextAlign.TextAlignCenter)
                .InitialEditColumn("Q2", Round(Width1 * PictureBox1.Width / 100), CType(-1, StockGridList.TypeColumnSort))
                .AddColumn("Q3", Round(Width1 * PictureBox1.Width / 100), m_FontHeadColor, m_BgHeadColor, StockGridList.TextAlign.TextAlignCenter)
                .InitialEditColumn("Q3", Round(Width1 * PictureBox1.Width / 100), CType(-1, StockGridList.TypeColumnSort))
                .AddColumn("Q4", Round(Width1 * PictureBox1.Width / 100), m_FontHeadColor, m_BgHeadColor, StockGridList.TextAlign.TextAlignCenter)
                .InitialEditColumn("Q4", Round(Width1 * PictureBox1.Width / 100), CType(-1, StockGridList.TypeColumnSort))
                .AddColumn("Sum", Round(Width1 * PictureBox1.Width / 100), m_FontHeadColor, m_BgHeadColor, StockGridList.TextAlign.TextAlignCenter)
                .InitialEditColumn("Sum", Round(Width1 * PictureBox1.Width / 100), CType(-1, StockGridList.TypeColumnSort))
                ' The table draws onto PictureBox2, while PictureBox1 stays with the chart.
                .PictureBox = PictureBox2
                .ColumnHeaderVisible = True
                .CanSwapColumn = False
                .CanResizeColumn = False
                .CanSortByColumn = False
                .ColumnBorder3D = Border3DStyle.Adjust
                .CanSelectionRow = False
                .AutoScrollBar = True
                ' Matches the rest of the code, which writes data from row 2 and uses column 1 for
                ' the year label.
                .StepFirstRow = 2
                .StepFirstCol = 1
            End With

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Adds a single row whose first cell is merged across the five value columns and holds "No
    ''' Data". SetSubHeaderBgColor skips that text when it recolours rows.
    ''' </summary>
    Private Sub ShowBlankTable()
        Try
            With oGridList
                'Khai bao them 1 dong
                .AddItem("")
                'Noi cot
                .MergeColumnMatrix(2, 1) = 5
                'Gan gia tri "No Data" vao o vua noi cot
                .TextMatrix(2, 1) = "No Data"
            End With
            'Set color for blank table
            SetBgHeadColor()
            ' Header and year-column colours are applied again because the row was added after the
            ' last restyle.
            SetFontHeadColor()
            SetNormalColor()

            PictureBox1.Refresh()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' A click on either picture box tells the host that this control became active.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseClick, PictureBox2.MouseClick
        RaiseEvent Activated()
    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Try
            RaiseEvent Activated()
            Dim i_X, i_Y As Single
            Dim i_Row, i_Col As Single

            i_X = e.X
            i_Y = e.Y

            i_Row = 2
            i_Col = 2

            ' Raised on every mouse down, whether or not a bar was hit.
            RaiseEvent OpenWith(m_SymbolList)

            ' Restores the cell highlighted last time before a new hit test, so at most one cell
            ' stays highlighted.
            Me.RefreshBgColor(Me.old_Row, Me.old_Col, oAxis.m_BgColor)

            If TypeCompare = CompareBy.Year Then
                Dim oGroup As clsGroup
                For Each oGroup In oAxis.ListGroup
                    If (i_X >= oGroup.Left And i_X <= oGroup.Left + oGroup.Width) AndAlso (i_Y >= oGroup.Top And i_Y <= oGroup.Top + oGroup.Height) Then
                        ' The grid lists rows in reverse reply order, so group index j maps to row
                        ' Count + 1 − j. With three groups, index 0 maps to row 4 and index 2 to
                        ' row 2. Column 6 is the Sum column that yearly bars stand for.
                        i_Row = oAxis.ListGroup.Count + 1 - oAxis.ListGroup.IndexOf(oGroup)
                        i_Col = 6
                        Me.RefreshBgColor(i_Row, i_Col, m_HighlightColor)

                        Me.old_Row = i_Row
                        Me.old_Col = i_Col

                        Exit Sub
                    End If
                Next
            Else
                Dim oGroup As clsGroup
                For Each oGroup In oAxis.ListGroup
                    Dim oSeries As clsSeries
                    For Each oSeries In oGroup.ListSeries
                        If (i_X >= oSeries.Left And i_X <= oSeries.Left + oSeries.Width) AndAlso (i_Y >= oSeries.Top And i_Y <= oSeries.Top + oSeries.Height) Then
                            i_Row = oGroup.ListSeries.Count + 1 - oGroup.ListSeries.IndexOf(oSeries)
                            ' The quarter digit in the group name picks the column: "Q3" gives
                            ' Substring(1, 1) = "3", plus 1, so column 4. The series index maps to
                            ' a row the same reversed way as in year mode.
                            i_Col = CDbl(oGroup.Name.Substring(1, 1)) + 1
                            Me.RefreshBgColor(i_Row, i_Col, m_HighlightColor)

                            Me.old_Row = i_Row
                            Me.old_Col = i_Col
                            Exit Sub
                        End If
                    Next
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub


    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        Try
            ' The whole chart is drawn by oAxis from the current groups and display settings on
            ' every paint.
            oAxis.DrawAxis(e.Graphics, TypeValue, TypeCompare, DisplayMode3D, DisplayModeColor, ShowFiscalYearEnd, FiscalYearEnd, e)
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        Try
            ' Both picture boxes resize together with the control. Before Loaded, the layout is
            ' left to LoadControl.
            If Loaded = True Then
                oAxis.Width = Me.Width
                oAxis.Height = Me.Height
                ResizePictureBox()
                PictureBox1.Refresh()
                Me.SetPositionFiscalYearEnd()
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try

    End Sub

    Private Sub ResizePictureBox()
        Dim colum As Byte
        Dim width As Long

        Try
            colum = 0
            width = 0
            Me.SetGridPosition()
            ' Each column gets round(16.6 % of PictureBox1's width), but never less than its
            ' measured minimum. For example, a width of 600 gives 99.6, which rounds to 100 px per
            ' column.
            If PictureBox1.Width > 0 And PictureBox1.Height > 0 And Loaded = True Then
                For colum = 1 To bytColumn
                    width = CLng(Round(Width1 * PictureBox1.Width / 100))
                    If width < arrMinWidthColumn(colum - 1) Then
                        width = arrMinWidthColumn(colum - 1)
                    End If
                    oGridList.ColumnWidth(colum) = width
                Next
                ' gDC is recreated after the size change so that later cell drawing uses a
                ' Graphics for the current surface.
                GetDC()
                PictureBox1.Refresh()
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub


    Private Sub ComboBox_AutoComplete_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_AutoComplete.DropDown
        Me.FlagMouseWheel = False
    End Sub

    Private Sub ComboBox_AutoComplete_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox_AutoComplete.KeyDown
        Dim strValue As String = ""
        Try
            ' In auto-complete mode, Enter is handled here. It is skipped once after a list pick,
            ' since SelectedValueChanged has already loaded that symbol.
            If e.KeyCode = Keys.Enter And m_AutoComplete = True And FlagKeyDown = False Then
                strValue = ComboBox_AutoComplete.Text.ToUpper()
                If strValue = "" Then

                    ' An empty box clears the table and chart instead of sending a request.
                    ClearData()
                    TempSymbolList = ""
                    FlagMouseWheel = False
                    Exit Sub

                End If
                ' Only text that is found in the combo's AutoCompleteCustomSource, in upper case,
                ' is loaded. Other text does nothing.
                If CheckInAutoComplete(strValue) = False Then Exit Sub
                TempSymbolList = UCase(Trim(ComboBox_AutoComplete.Text))
                ' The SymbolList setter also requires the symbol to be in oListOfSymbolSetMai, and
                ' it sends the request itself once loaded.
                SymbolList = TempSymbolList
            End If
            FlagKeyDown = False

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub ComboBox_AutoComplete_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox_AutoComplete.KeyPress
        Dim strValue As String = ""

        Try
            ' Without auto-complete, Enter arrives here as character 13 instead, so exactly one of
            ' the two handlers acts on it.
            If Asc(e.KeyChar) = 13 And m_AutoComplete = False Then
                strValue = ComboBox_AutoComplete.Text.ToUpper()
                If strValue = "" Then

                    ClearData()
                    TempSymbolList = ""
                    FlagMouseWheel = False
                    Exit Sub

                End If
                If CheckInAutoComplete(strValue) = False Then Exit Sub
                TempSymbolList = UCase(Trim(ComboBox_AutoComplete.Text))
                SymbolList = TempSymbolList
                FlagKeyDown = False
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub ComboBox_AutoComplete_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_AutoComplete.SelectedValueChanged
        ' A pick from the open list loads at once, but values scrolled in by the mouse wheel on a
        ' closed combo are ignored.
        If m_AutoComplete = True And FlagMouseWheel = False Then
            TempSymbolList = CType(ComboBox_AutoComplete.SelectedItem, String)
            SymbolList = TempSymbolList
            ' Marks the pick so that the Enter key that often confirms it is not handled as a
            ' second load.
            FlagKeyDown = True
        End If

    End Sub

    Private Sub ComboBox_AutoComplete_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox_AutoComplete.MouseWheel
        ' Wheel movement over an open list counts as normal browsing. Over a closed combo it sets
        ' the guard flag.
        If ComboBox_AutoComplete.DroppedDown = True Then
            FlagMouseWheel = False
        Else
            FlagMouseWheel = True
        End If

    End Sub

    ' "From Year" ComboBox
    Private Sub cboFromYear_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFromYear.DropDown
        frFlagMouseWheel = False
    End Sub


    Private Sub cboFromYear_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboFromYear.KeyDown
        ' Key code 13 is Enter. The same pattern as the symbol combo applies, using this combo's
        ' own flags.
        If e.KeyCode = 13 And m_AutoComplete = True And frFlagKeyDown = False Then
            FromYear = cboFromYear.SelectedItem
        End If
        frFlagKeyDown = False
    End Sub

    Private Sub cboFromYear_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboFromYear.KeyPress
        If Asc(e.KeyChar) = 13 And m_AutoComplete = False Then
            FromYear = CType(cboFromYear.SelectedItem, String)
            frFlagKeyDown = False
        End If

    End Sub

    Private Sub cboFromYear_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cboFromYear.MouseWheel
        If cboFromYear.DroppedDown = True Then
            frFlagMouseWheel = False
        Else
            frFlagMouseWheel = True
        End If
    End Sub


    ' "To Year" ComboBox 

    Private Sub cboToYear_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboToYear.DropDown
        toFlagMouseWheel = False

    End Sub

    Private Sub cboToYear_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboToYear.KeyDown
        If e.KeyCode = 13 And m_AutoComplete = True And toFlagKeyDown = False Then
            ToYear = cboToYear.SelectedItem

        End If
        toFlagKeyDown = False
    End Sub

    Private Sub cboToYear_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboToYear.KeyPress
        If Asc(e.KeyChar) = 13 And m_AutoComplete = False Then
            ToYear = CType(cboToYear.SelectedItem, String)
            toFlagKeyDown = False
        End If
    End Sub

    Private Sub cboToYear_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cboToYear.MouseWheel
        If cboToYear.DroppedDown = True Then
            toFlagMouseWheel = False
        Else
            toFlagMouseWheel = True
        End If
    End Sub

    ''' <summary>
    ''' One handler serves both year combos, told apart by control name. It is attached in
    ''' LoadControl, not with Handles.
    ''' </summary>
    Private Sub cboYear_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If CType(sender, ComboBox).Name = "cboFromYear" Then
                If frFlagMouseWheel = False Then
                    FromYear = CType(cboFromYear.SelectedItem, String)
                End If
            ElseIf CType(sender, ComboBox).Name = "cboToYear" Then
                If toFlagMouseWheel = False Then
                    ToYear = CType(cboToYear.SelectedItem, String)
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Reads all four selectors into the properties and then requests data again.
    ''' </summary>
    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click
        Try
            RaiseEvent Activated()
            'Set new valueType.
            TypeValue = CType(cboValueType.SelectedIndex, DisplayValue)
            'Set new compareBy.
            TypeCompare = CType(cboCompareBy.SelectedIndex, CompareBy)
            ' The index maps to the (DisplayMode3D, DisplayModeColor) pairs listed in
            ' LoadControlComboBox.
            Select Case cboMode3D.SelectedIndex
                Case 0 : DisplayMode3D = False : DisplayModeColor = 0
                Case 1 : DisplayMode3D = False : DisplayModeColor = 1
                Case 2 : DisplayMode3D = True : DisplayModeColor = 0
                Case 3 : DisplayMode3D = True : DisplayModeColor = 1
            End Select

            'Set new Year
            FromYear = cboFromYear.Text
            ToYear = cboToYear.Text
            ' If TempSymbolList is a new listed symbol, the setter already sends the request. The
            ' GetWebService call below then finds FlagGetWS False and does nothing, so only one
            ' request goes out.
            SymbolList = TempSymbolList
            GetWebService()

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub cboCompareBy_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCompareBy.SelectedValueChanged
        Try
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub cboMode3D_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboMode3D.SelectedValueChanged
    End Sub

    Private Sub cboValueType_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboValueType.SelectedValueChanged
        Try

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub ComboBox_AutoComplete_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox_AutoComplete.MouseDown
        Try
            ' Dragging starts only when no request is pending and a real symbol is shown.
            If FlagGetWS = True AndAlso Not oGridList Is Nothing AndAlso m_SymbolList <> "" AndAlso m_SymbolList <> "Enter" Then
                RaiseEvent Drag(m_SymbolList, Color.Yellow)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Delegate Sub SetControlTextHandler(ByVal oitem As Object, ByVal strRet As String)
    ''' <summary>
    ''' Sets the text of a ComboBox or ToolStripComboBox, re-invoking itself on the UI thread when
    ''' called from another thread.
    ''' </summary>
    Private Sub SetControlText(ByVal oitem As Object, ByVal strRet As String)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetControlTextHandler(AddressOf SetControlText), New Object() {oitem, strRet})
            Else
                If TypeOf (oitem) Is ComboBox Then
                    CType(oitem, ComboBox).Text = strRet
                ElseIf TypeOf (oitem) Is ToolStripComboBox Then
                    CType(oitem, ToolStripComboBox).Text = strRet
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub GetWebService()
        Try

            ' Returns quietly while a request is pending, so extra clicks or setter calls do not
            ' queue further requests.
            If FlagGetWS = True Then

                If m_SymbolList = "" Then
                    ComboBox_AutoComplete.Focus()
                    Exit Sub
                End If
                Try
                    If Not cboFromYear.Tag Is Nothing Then
                        ' Values stored through FromYear/ToYear are written back into the combos
                        ' in display (BE) form, so the combo text is what gets validated and sent.
                        SetControlText(cboFromYear, CompareToYearBE(CInt(cboFromYear.Tag)))
                    End If
                    If Not cboToYear.Tag Is Nothing Then
                        SetControlText(cboToYear, CompareToYearBE(CInt(cboToYear.Tag)))
                    End If

                    ' A From year above the To year stops the request with a warning. No ClearData
                    ' happens in that case, so the old data stays on screen.
                    If CDbl(cboFromYear.Text) > CDbl(cboToYear.Text) Then
                        MsgBox("Invalid Selection Year", MsgBoxStyle.Exclamation, "Alert Warning")
                        cboFromYear.Focus()
                        Exit Sub
                    End If
                Catch ex As Exception
                    ' Non-numeric year text lands here. The selections are reset to the default
                    ' range and the request continues with them.
                    cboFromYear.SelectedItem = Now.Year - (Me.m_MaxDataYear - 1)
                    cboToYear.SelectedItem = Now.Year + 1
                End Try
                ' The old rows and groups are removed before the request, so the reply always
                ' builds on an empty grid and chart.
                ClearData()
                Me.ChkErrorNewSmartWS = False
                ' The payload is the symbol and both years converted back to Gregorian, joined
                ' with "|". The completion handler sends the same payload again if it needs to
                ' retry.
                ws.ReturnValueAsync(m_KeyAuth, "0089", SymbolList & "|" & CompareToYearAD(cboFromYear.Text) & "|" & CompareToYearAD(cboToYear.Text))

                RaiseEvent StartGetWs(SymbolList, "SET")
                RaiseEvent EnableLoading()
                ' Cleared only after the request is sent; the completion handler's Finally sets it
                ' back to True.
                FlagGetWS = False
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Lets other code raise SendErrorMsg through this control.
    ''' </summary>
    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal strErrorMsg As String)
        RaiseEvent SendErrorMsg(strMethodName, strErrorMsg)
    End Sub

    ''' <summary>
    ''' Expected reply: an optional "fiscalYearEnd#" prefix, then year rows separated by "|". Each
    ''' row is "year;Q1;Q2;Q3;Q4", and each quarter is "cons,comp[,fiscalYearEnd]". The reply fills
    ''' oAxis.ListGroup for the chart and the grid for the table.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Dim arrData() As String
        Dim pFir() As String
        Dim pSec() As String
        Dim pThird() As String
        Dim pFourth() As String

        Dim value As String
        Dim sum As Double
        Dim oGroup As clsGroup
        Dim oSeries As clsSeries


        Dim i As Integer
        Dim k As Byte
        Dim c As Integer
        Dim n As Integer
        Dim b As Integer
        Dim z As Integer
        Dim x As Integer
        Dim a As Byte


        Dim arrGroup() As String

        Dim ws_Error As Exception

        Dim arrFY() As String

        Try
            value = ""              'Gia tri tam
            pFir = Nothing           'Mang 1
            pSec = Nothing           'Mang 2
            pThird = Nothing         'Mang 3
            pFourth = Nothing
            sum = 0                 'Tong cua du lieu
            arrData = Nothing        'Mang chua du lieu cua webservice tra ve, co format: 2007Q1(cong,phi,la),2007Q2; 2008Q1;..............; 2011Y1|2010Y2..

            Me.FiscalYearEnd = ""
            ValueCons = 0
            ValueComp = 0

            value = e.Result
            ' An empty reply is re-requested once. The Exit Sub still runs the Finally block, so
            ' LoadComplete and Disableloading fire and FlagGetWS is True again before the second
            ' reply arrives.
            If value = "" AndAlso ChkErrorNewSmartWS = False Then
                Me.ChkErrorNewSmartWS = True
                ws.ReturnValueAsync(m_KeyAuth, "0089", SymbolList & "|" & CompareToYearAD(cboFromYear.Text) & "|" & CompareToYearAD(cboToYear.Text))
                'Ket qua nhan duoc rong(do server bi loi) thi chay lai 1 lan nua.
                Exit Sub
            End If

            ' A second empty reply, or an error marker, shows the "No Data" table. RowData = 1
            ' makes later recolouring cover that single row.
            If value = "" OrElse InStr(value, "WS_ERROR:[GetRevenue]") <> 0 Then
                'Hien thi bang rong
                ShowBlankTable()
                RowData = 1
                FlagGetWS = True
                Exit Sub
            End If
            ' Text before "#" becomes FiscalYearEnd, and the rest is parsed as data. Only the
            ' first two parts after splitting are used.
            If InStr(value, "#") > 0 Then
                arrFY = value.Split("#")
                Me.FiscalYearEnd = arrFY(0)
                value = arrFY(1)
            End If


            arrData = value.Split("|")

            If arrData.Length > 0 Then
                'Gom cac du lieu: nam,quy theo nhom
                If TypeCompare = CompareBy.Year Then
                    For i = 0 To arrData.Length - 1
                        pSec = Split(arrData(i), ";")

                        ' Short rows are padded with ";N/A,$,..." entries until they have at least
                        ' five fields. For example, "2010;5,6" (2 parts) gets 4 pads and ends up
                        ' with 6 parts. "N/A" and "$" are non-numeric, so checkNull counts them as
                        ' 0.
                        If pSec.Length < 5 Then
                            For b = pSec.Length To 5
                                arrData(i) = arrData(i) & ";N/A,$," & Me.FiscalYearEnd
                            Next
                            pSec = Split(arrData(i), ";")
                        End If

                        oGroup = New clsGroup
                        oGroup.Name = CompareToYearBE(pSec(0))
                        For k = 1 To pSec.Length - 1
                            pFir = pSec(k).Split(",")
                            ' Each group sums all its quarter cells, and ValueCons/ValueComp
                            ' accumulate over every row for the fallback check below. All values
                            ' are already divided by Unit.
                            ValueCons += checkNull(pFir(0))
                            ValueComp += checkNull(pFir(1))
                            oGroup.ValueCons += checkNull(pFir(0))
                            oGroup.ValueComp += checkNull(pFir(1))
                            If pFir.Length > 2 Then oGroup.FiscalYearEnd = pFir(2)
                        Next
                        oAxis.ListGroup.Add(oGroup)
                        oGroup = Nothing
                    Next
                Else
                    ' In quarter mode there are four groups, Q1 to Q4. Each group holds one series
                    ' per reply row, and the series takes field c of that row, so each group
                    ' compares the same quarter across years.
                    For c = 1 To 4
                        oGroup = New clsGroup
                        oGroup.Name = "Q" & c
                        For k = 0 To arrData.Length - 1
                            pSec = Split(arrData(k), ";")

                            If pSec.Length < 5 Then
                                For z = pSec.Length To 5
                                    arrData(k) = arrData(k) & ";N/A,$,"
                                Next z
                                pSec = Split(arrData(k), ";")
                            End If

                            oSeries = New clsSeries
                            pThird = Split(arrData(k), ";")
                            ' Rows with an empty year field add no series, so a group's series
                            ' count can be smaller than the number of rows.
                            If pThird(0) <> "" Then
                                oSeries.Name = CompareToYearBE(pThird(0))

                                pFourth = pThird(c).Split(",")
                                ValueCons += checkNull(pFourth(0))
                                ValueComp += checkNull(pFourth(1))
                                oSeries.ValueCons = checkNull(pFourth(0))
                                oSeries.ValueComp = CSng(checkNull(pFourth(1)))
                                If pFourth.Length > 2 Then oSeries.FiscalYearEnd = pFourth(2)

                                oGroup.ListSeries.Add(oSeries)
                                oSeries = Nothing
                            End If
                        Next
                        oAxis.ListGroup.Add(oGroup)
                        oGroup = Nothing
                    Next
                End If
            End If
            'Trong truong hop thay doi ma chung khoan thi Cons va Comp phai tra ve mac dinh set la cons neu neu dang
            'nam o Comp.
            If bChangeSymbol = True Then
                ' After a symbol change, the value type and combo go back to Cons before the
                ' zero-total test below.
                Me.TypeValue = DisplayValue.Cons
                cboValueType.SelectedIndex = DisplayValue.Cons
                bChangeSymbol = False
            End If
            ' If the selected type has no non-zero data (total 0), the view switches to the other
            ' type. The grid below is filled with the type chosen here.
            If TypeValue = DisplayValue.Cons AndAlso ValueCons = 0 Then
                TypeValue = DisplayValue.Comp
                cboValueType.SelectedIndex = DisplayValue.Comp
            ElseIf TypeValue = DisplayValue.Comp AndAlso ValueComp = 0 Then
                TypeValue = DisplayValue.Cons
                cboValueType.SelectedIndex = DisplayValue.Cons
            End If

            If value <> "" Then
                'Dien du lieu vao luoi                   
                RowData = 0
                n = 0

                ' Rows are written in reverse reply order: the last reply row goes to grid row 2
                ' and the first to row Length + 1. The mouse hit test relies on this order.
                For b = arrData.Length - 1 To 0 Step -1
                    pSec = Split(arrData(b), ";")
                    If pSec.Length < 5 Then
                        For x = pSec.Length To 5
                            arrData(b) = arrData(b) & ";N/A,$,"
                        Next x
                        pSec = Split(arrData(b), ";")
                    End If


                    With oGridList
                        'Them 1 hang moi
                        .AddItem("")
                        RowData = RowData + 1
                        'Lay du lieu va dien vao bang
                        .TextMatrix(n + 2, 1) = CompareToYearBE(pSec(0))
                        .FontBoldMatrix(n + 2, 1) = True
                        For a = 2 To 6
                            .FormatStringMatrix(n + 2, a) = "#,##0.00"
                            .TextAlignMatrix(n + 2, a) = StockGridList.TextAlign.TextAlignRight
                        Next

                        arrGroup = pSec(1).Split(",")
                        ' TypeValue is used as the index into "cons,comp", so the grid shows one
                        ' of the two fields. Missing or non-numeric values show as "N/A" but add 0
                        ' to the sum.
                        .TextMatrix(n + 2, 2) = checkNullforGrid(arrGroup(TypeValue))
                        sum = sum + checkNull(arrGroup(TypeValue))

                        arrGroup = pSec(2).Split(",")
                        .TextMatrix(n + 2, 3) = checkNullforGrid(arrGroup(TypeValue))
                        sum = sum + checkNull(arrGroup(TypeValue))

                        arrGroup = pSec(3).Split(",")
                        .TextMatrix(n + 2, 4) = checkNullforGrid(arrGroup(TypeValue))
                        sum = sum + checkNull(arrGroup(TypeValue))

                        arrGroup = pSec(4).Split(",")
                        .TextMatrix(n + 2, 5) = checkNullforGrid(arrGroup(TypeValue))
                        sum = sum + checkNull(arrGroup(TypeValue))
                        ' Sum is the four quarters after division by Unit. For example, 1000,
                        ' 2000, N/A and 3000 give 6000 in the raw data, which is 6 in the sum
                        ' column.
                        .TextMatrix(n + 2, 6) = sum
                    End With
                    sum = 0
                    n = n + 1
                Next
                chbShowFiscalYearEnd.Visible = True
                chbShowFiscalYearEnd.Checked = Me.ShowFiscalYearEnd
            Else
                Me.FiscalYearEnd = ""
                chbShowFiscalYearEnd.Visible = False
                chbShowFiscalYearEnd.Checked = False
            End If
            ' The freshly added cells are restyled: header colours, year-label background, then
            ' sign-based number colours over rows 2 to RowData+1.
            SetBgHeadColor()
            SetSubHeaderBgColor()
            SetFontHeadColor()
            SetNormalColor()

            If Loaded Then
                PictureBox1.Refresh()
                PictureBox2.Refresh()
            End If
            FlagClearComplete = False

        Catch ex As Exception
            'Xu ly ngoai le
            ws_Error = ex
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ws_Error, "")
        Finally
            ' The Finally block runs on every exit, including the retry and "No Data" paths. It
            ' reopens the request gate and tells the host that loading ended.
            SetPositionFiscalYearEnd()
            PictureBox2.Focus()
            FlagGetWS = True
            RaiseEvent LoadComplete(SymbolList, "SET")

            RaiseEvent Disableloading()
        End Try

    End Sub

    Private Sub SetMinColumnWidth()

        ' Measures each column's sample text in the axis font. The font is disposed after the
        ' loop, so it must not be kept.
        Dim mFontS As New Font(oAxis.m_FontName, oAxis.m_FontSize)

        Dim columns As Byte
        Dim widthColumn As SizeF

        For columns = 1 To bytColumn
            widthColumn = gDC.MeasureString(arrTextColumn(columns - 1), mFontS)
            arrMinWidthColumn(columns - 1) = Round(widthColumn.Width)
        Next
        mFontS.Dispose()

    End Sub


    Private Sub RefreshTextMatrix(ByVal row As Integer, ByVal column As Integer, ByVal Value As String)
        Try
            ' Writes and redraws a single cell only when its text actually changes, which avoids a
            ' full repaint.
            If oGridList.TextMatrix(row, column) <> Value Then
                Me.GetDC()
                oGridList.TextMatrix(row, column) = Value
                oGridList.DrawCell(row, column, Me.gDC)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub RefreshTextMatrix", ex.Message)
        End Try
    End Sub

    Private Sub RefreshFontColor(ByVal row As Integer, ByVal column As Integer, ByVal FontColor As Color)

        Dim a As Byte

        Try
            ' Redraws whenever data rows exist, even if the colour is unchanged. A change in row 1
            ' also bolds the whole header row again.
            If RowData > 0 OrElse oGridList.ForeColorMatrix(row, column) <> FontColor Then
                GetDC()

                oGridList.ForeColorMatrix(row, column) = FontColor
                If row = 1 Then
                    For a = 1 To bytColumn
                        oGridList.FontBoldMatrix(1, a) = True
                    Next
                End If
                oGridList.DrawCell(row, column, gDC)
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub RefreshFontColor", ex.Message)
        End Try
    End Sub

    Private Sub RefreshBgColor(ByVal row As Integer, ByVal column As Integer, ByVal BgColor As Color)
        Try
            ' Row 0 (the "no highlight" value of old_Row) is skipped, and any drawing error is
            ' ignored, so highlight changes cannot break mouse handling.
            If Not row = Nothing Then
                GetDC()

                oGridList.BackColorMatrix(row, column) = BgColor
                oGridList.DrawCell(row, column, Me.gDC)
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub GetDC()
        ' Graphics for PictureBox1, used to measure text and to draw single cells; a new one is
        ' made on every call and the previous one is released.
        If Not gDC Is Nothing Then gDC.Dispose()
        gDC = Graphics.FromHwnd(PictureBox1.Handle)
    End Sub

    Private Sub initialAutoComplete()
        Try
            ' Suggest mode needs the DropDown style. Turning auto-complete off makes the box a
            ' simple text field without suggestions.
            If m_AutoComplete = True Then
                Me.ComboBox_AutoComplete.DropDownStyle = ComboBoxStyle.DropDown
                Me.ComboBox_AutoComplete.AutoCompleteMode = AutoCompleteMode.Suggest

            Else
                Me.ComboBox_AutoComplete.DropDownStyle = ComboBoxStyle.Simple
                Me.ComboBox_AutoComplete.AutoCompleteMode = AutoCompleteMode.None

            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub initialAutoComplete ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' An exact, case-sensitive lookup in the combo's custom source. Callers pass upper-case text,
    ''' so the source must hold upper-case symbols.
    ''' </summary>
    Private Function CheckInAutoComplete(ByVal text As String) As Boolean
        CheckInAutoComplete = False
        If text <> "" Then
            If ComboBox_AutoComplete.AutoCompleteCustomSource.Contains(text) Then CheckInAutoComplete = True
        End If
    End Function

    ''' <summary>
    ''' Numeric text is scaled by Unit, and anything else counts as 0. For example, "1500" gives
    ''' 1.5, while "N/A" or "" gives 0.
    ''' </summary>
    Private Function checkNull(ByVal Val As String) As Object
        If Val = "" OrElse IsNumeric(Val) = False Then
            Return 0
        End If
        Return CDbl(Val) / Unit
    End Function

    ''' <summary>
    ''' Same scaling as checkNull, but non-numeric input gives the text "N/A" for display instead of
    ''' 0.
    ''' </summary>
    Private Function checkNullforGrid(ByVal Val As String) As Object
        If Val = "" OrElse IsNumeric(Val) = False Then
            Return "N/A"
        End If
        Return CDbl(Val) / Unit
    End Function
    ''' <summary>
    ''' Clicking the toolbar panel, its labels or any of these combos marks the control as active,
    ''' just like clicking the chart.
    ''' </summary>
    Private Sub Panel1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.Click, lblTo.Click, lblFrom.Click, ComboBox_AutoComplete.Click, cboFromYear.Click, cboToYear.Click
        RaiseEvent Activated()
    End Sub

    Private Sub oGridList_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridList.MouseLeave
        RaiseEvent MouseLeaveColumn(False)
    End Sub

    Private Sub oGridList_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver
        ' Only non-numeric header labels (Year, Q1 to Q4, Sum) are reported, so the host can show
        ' a tooltip for that column.
        If Row = 1 AndAlso oGridList.TextMatrix(Row, Col) <> "" AndAlso Not IsNumeric(oGridList.TextMatrix(Row, Col)) Then
            RaiseEvent MouseOverColumn(oGridList.TextMatrix(Row, Col))
        End If
    End Sub

#End Region

#Region "Event Handlers"

    Private Sub chbShowFiscalYearEnd_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chbShowFiscalYearEnd.CheckedChanged
        Try
            ' The checkbox is also changed while loading and in ClearData. The Loaded test keeps
            ' those changes from firing a redraw and the event before the control is ready.
            If Loaded = True Then
                ShowFiscalYearEnd = chbShowFiscalYearEnd.Checked
                PictureBox1.Refresh()
                RaiseEvent ShowFiscal(ShowFiscalYearEnd)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub PictureBox2_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseMove
    End Sub

    Private Sub PictureBox2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox2.Paint
        Try
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        oGridList.RemoveAllItem()
        PictureBox2.Refresh()
    End Sub

    ''' <summary>
    ''' Same resize work as PictureBox1_Resize, so a size change of either box keeps column widths
    ''' and the checkbox position in step.
    ''' </summary>
    Private Sub PictureBox2_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox2.Resize
        Try
            If Loaded = True Then
                oAxis.Width = Me.Width
                oAxis.Height = Me.Height
                ResizePictureBox()
                PictureBox2.Refresh()
                SetPositionFiscalYearEnd()
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub wcRevenueAnalysis_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        Try
            ' Wheel input over the control is forwarded to the grid so the table scrolls wherever
            ' the pointer is.
            If Not oGridList Is Nothing Then
                oGridList.OnMouseWheel(sender, e)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try

    End Sub

#End Region

End Class
