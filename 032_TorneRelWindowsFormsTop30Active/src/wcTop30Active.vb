' Fetches a ranked stock list from a web service, parses the delimited reply into clsTop30Active
' records and paints them into a StockGridList drawn on PictureBox1. The host sets properties and
' then calls LoadControl, which applies permissions, fills the type combo, measures and builds 12
' columns and byteRow rows, and starts the first request through GetWebServices. The request is
' asynchronous. WebServices_ReturnValueCompleted rebuilds oListTop30Actives, writes text and
' colours, applies the ranking sort and re-enables the controls. bGetWs is shared by the timer,
' btnOK and the mouse handlers, so only one request runs at a time. bLoaded makes the appearance
' setters only store values until the grid exists and repaint after it does.
Imports System.Web.Services
Imports TorneRel.Libraries.WebService.wsRef
Imports TorneRel.Libraries.StockGridView
Imports System.Net
Imports TorneRel.Libraries.EncryptCharacter
Imports System.Text

Public Class wcTop30Active
    ''' <summary>
    ''' Records from the latest reply, in reply order; record j is painted on grid row j + 1 because
    ''' row 0 holds the headers.
    ''' </summary>
    Dim oListTop30Actives As clsListOfTop30Active
    ''' <summary>
    ''' Cursor reassigned on each iteration of the loops in SetFontColor, RefreshTextMatrix and the
    ''' reply handler, so outside those loops it holds whatever the last loop left in it.
    ''' </summary>
    Dim oTop30Active As clsTop30Active
    ''' <summary>
    ''' False until LoadControl finishes its whole sequence; property setters, ClearGridlist, the
    ''' click handler and the resize handler check it so none of them touch grid cells before the
    ''' columns and rows exist.
    ''' </summary>
    Dim bLoaded As Boolean
    ''' <summary>
    ''' True when no request is pending. GetWebServices clears it just before ReturnValueAsync; the
    ''' reply handler's Finally or GetWebServices' own Catch sets it back.
    ''' </summary>
    Dim bGetWs As Boolean = True
    ''' <summary>
    ''' Minimum pixel width per column, slot i serving grid column i + 1; SetMinColumnWidth fills
    ''' the 12 slots (0 to 11) from arrTextColumn.
    ''' </summary>
    Dim arrMinWidthColumn(11) As Long
    ''' <summary>
    ''' Sample texts whose rendered width becomes each column's minimum; indexed like
    ''' arrMinWidthColumn.
    ''' </summary>
    Dim arrTextColumn(11) As String
    Const SizeCol1 = 9
    Const SizeCol2 = 8
    Const SizeCol3 As Double = 7
    Const SizeCol4 As Double = 10
    Const SizeCol5 As Double = 10
    Const SizeCol6 As Double = 10

    Dim WithEvents oGridlist As StockGridList
    ''' <summary>
    ''' Count of data rows DrawRow creates and the colour and clear loops walk; data rows run 1 to
    ''' byteRow, row 0 being the header.
    ''' </summary>
    Dim byteRow As Byte = 30
    ''' <summary>
    ''' Code sent as the second "|" field of each request; InnitialParamSymbolType derives it from
    ''' MostActiveType just before sending.
    ''' </summary>
    Dim strMostType As String = ""
    ''' <summary>
    ''' Declared WithEvents so WebServices_ReturnValueCompleted receives the asynchronous reply.
    ''' </summary>
    Dim WithEvents WebServices As Service
    ''' <summary>
    ''' Price per symbol, filled by the host. For non-swing types the reply handler uses it as the
    ''' previous price of any record whose Prev arrives as 0; keys must match the decoded symbol
    ''' exactly.
    ''' </summary>
    Public dictIPO As New Dictionary(Of String, Single)

    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Column As String)
    Public Event Active()
    ''' <summary>
    ''' Most caught errors in this control leave through SendErrorMsg as a label plus the exception
    ''' message instead of being rethrown; RefreshTextMatrix and NormalizeString throw to their
    ''' callers, and a few methods swallow errors.
    ''' </summary>
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event ItemChanged(ByVal StrMostActiveType As String)
    Public Event OpenWith(ByVal Symbol As String)

    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event Drag(ByVal strSymbol As String, ByVal Color As Color)

    ''' <summary>
    ''' The selected ranking, a group (gainer, loser, volume, value, swing) on a board; it drives
    ''' BoardType, strMostType, the Chg headers, the %Chg precision, the sort column and which
    ''' records the reply handler keeps.
    ''' </summary>
    Dim m_MostActiveType As enumMostActiveType
    ''' <summary>
    ''' All three modes start Unseen: the swing entry is dropped from the type list and the timer
    ''' and AvgVal5 controls are hidden, unless the host changes them before LoadControl.
    ''' </summary>
    Private oDisplayAdvanceMode As enumPermission = enumPermission.Unseen
    Private oDisplayTimerMode As enumPermission = enumPermission.Unseen
    Private oDisplayFilterAVGVAL5Mode As enumPermission = enumPermission.Unseen
    ''' <summary>
    ''' Semicolon-separated group names for ComboBox_Type, e.g. "Gainer;Loser;Volume;Value;Swing".
    ''' Items are selected by the names GetSymbolGroupType returns, so entries need that spelling to
    ''' be selectable.
    ''' </summary>
    Private strParamSymbolType As String
    Private m_BoardType As String
    'สี header
    Private m_HeaderBgColor As Color = Color.Blue
    'สี ตัวหนังสือ ของ header
    Private m_FontHeaderColor As Color = Color.White
    'ชื่อตัวอักษร
    Private m_FontName As String = "Arial"
    'ขนาดตัวอักษร
    Private m_FontSize As Integer = 12
    'สี background ของ grid
    Private m_BgColor As Color = Color.Black
    'สี ของเส้น ใน grid
    Private m_GridColor As Color = Color.Pink
    ''' <summary>
    ''' Sent unchanged as the first argument of every ReturnValueAsync call.
    ''' </summary>
    Private m_KeyAuth As String = "YOUR_AUTH_KEY"
    Private m_Url As String
    ''' <summary>
    ''' When False, RefreshTextMatrix shows each volume multiplied by the record's BoardLot; when
    ''' True the raw volume is shown.
    ''' </summary>
    Private m_DisplayVolume As Boolean
    Private m_PrevColor As Color = Color.Violet
    Private m_UpColor As Color = Color.Lime
    Private m_DownColor As Color = Color.Red
    Private m_NoChgColor As Color = Color.Yellow
    Private m_CeilingColor As Color = Color.Aqua
    Private m_FloorColor As Color = Color.Orange
    Private m_ValueColor As Color = Color.Purple
    Private m_VolumeColor As Color = Color.Pink
    Private m_SortHeaderBgColor As Color = Color.Crimson
    ''' <summary>
    ''' Upper bound CheckValue applies to the AvgVal5 filter text, compared after conversion to
    ''' Double (10,000,000).
    ''' </summary>
    Public MaxAvgVal5 As String = "10000000"
    ''' <summary>
    ''' Decodes the symbol field of each reply record before it is stored.
    ''' </summary>
    Private oEncryptDecrypt As New EncryptCharacter
#Region "Property ColorForgroundFont"
    ''' <summary>
    ''' Every colour property here follows one pattern: an equal value returns at once, a new one is
    ''' stored, and only when bLoaded is True is it pushed into the grid and PictureBox1 repainted.
    ''' Before that, LoadControl or the next RefreshTextMatrix applies the stored value.
    ''' </summary>
    Public Property SortHeaderBgColor() As Color
        Get
            Return m_SortHeaderBgColor
        End Get
        Set(ByVal Val As Color)
            If m_SortHeaderBgColor = Val Then Exit Property
            m_SortHeaderBgColor = Val
            If bLoaded Then
                Call SetSortHeaderBgColor()
                PictureBox1.Refresh()
            End If
        End Set
    End Property
    Public Property ValueColor() As Color
        Get
            Return m_ValueColor
        End Get
        Set(ByVal Val As Color)
            If m_ValueColor = Val Then Exit Property
            m_ValueColor = Val
            If bLoaded Then
                Call SetValueColor()
                PictureBox1.Refresh()
            End If
        End Set
    End Property
    Public Property VolumeColor() As Color
        Get
            Return m_VolumeColor
        End Get
        Set(ByVal Val As Color)
            If m_VolumeColor = Val Then Exit Property
            m_VolumeColor = Val
            If bLoaded Then
                Call SetVolumeColor()
                PictureBox1.Refresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Ceiling, floor, up, down and no-change colours all go through SetFontColor, which recolours
    ''' every record's price cells at once rather than only the cells currently in that colour.
    ''' </summary>
    Public Property CeilingColor() As Color
        Get
            Return m_CeilingColor
        End Get
        Set(ByVal Val As Color)
            If Val = m_CeilingColor Then Return
            m_CeilingColor = Val
            If bLoaded Then
                Call SetFontColor()
                PictureBox1.Refresh()
            End If
        End Set
    End Property
    Public Property FloorColor() As Color
        Get
            Return m_FloorColor
        End Get
        Set(ByVal Val As Color)
            If Val = m_FloorColor Then Return
            m_FloorColor = Val
            If bLoaded Then
                Call SetFontColor()
                PictureBox1.Refresh()
            End If
        End Set
    End Property
    Public Property UpColor() As Color
        Get
            Return m_UpColor
        End Get
        Set(ByVal Val As Color)
            If m_UpColor = Val Then Exit Property
            m_UpColor = Val
            If bLoaded Then
                Call SetFontColor()
                PictureBox1.Refresh()
            End If
        End Set
    End Property
    Public Property DownColor() As Color
        Get
            Return m_DownColor
        End Get
        Set(ByVal Val As Color)
            If m_DownColor = Val Then Exit Property
            m_DownColor = Val
            If bLoaded Then
                Call SetFontColor()
                PictureBox1.Refresh()
            End If
        End Set
    End Property
    Public Property NoChgColor() As Color
        Get
            Return m_NoChgColor
        End Get
        Set(ByVal Val As Color)
            If m_NoChgColor = Val Then Return
            m_NoChgColor = Val
            If bLoaded Then
                Call SetFontColor()
                PictureBox1.Refresh()
            End If
        End Set
    End Property
    Public Property PrevColor() As Color
        Get
            Return m_PrevColor
        End Get
        Set(ByVal Val As Color)
            If m_PrevColor = Val Then Return
            m_PrevColor = Val
            If bLoaded Then
                Call SetPrevColor()
                PictureBox1.Refresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The one colour is used for both the outer border and the column borders.
    ''' </summary>
    Public Property GridColor() As Color
        Get
            Return m_GridColor
        End Get
        'สีของเส้น ใน grid
        Set(ByVal Val As Color)
            If m_GridColor = Val Then Return
            m_GridColor = Val
            If bLoaded Then
                Call SetBorderColor()
                PictureBox1.Refresh()
            End If
        End Set
    End Property
    Public Property FontHeaderColor() As Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal Val As Color)
            If m_FontHeaderColor = Val Then Return
            m_FontHeaderColor = Val
            If bLoaded Then
                Call SetFontHeaderColor()
                PictureBox1.Refresh()
            End If
        End Set
    End Property
    Public Property HeaderBgColor() As Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal Val As Color)
            If m_HeaderBgColor = Val Then Return
            m_HeaderBgColor = Val
            If bLoaded Then
                Call SetHeaderBgColor()
                PictureBox1.Refresh()
            End If
        End Set
    End Property
    Public Property BgColor() As Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal Val As Color)
            If m_BgColor = Val Then Return
            m_BgColor = Val
            If bLoaded Then
                Call SetBgColor()
                PictureBox1.Refresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Toggling reruns RefreshTextMatrix, so the AccVol text is rewritten with or without the
    ''' BoardLot multiplier.
    ''' </summary>
    Public Property DisplayVolume() As Boolean
        Get
            Return m_DisplayVolume
        End Get
        Set(ByVal Val As Boolean)
            If m_DisplayVolume = Val Then Return
            m_DisplayVolume = Val
            If bLoaded Then
                Call SetDisplayVolume()
                PictureBox1.Refresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Pushed straight into the service proxy whether or not the control is loaded; the constructor
    ''' has already created WebServices.
    ''' </summary>
    Public Property Url() As String
        Get
            Return m_Url
        End Get
        Set(ByVal Val As String)
            If m_Url <> Val Then
                m_Url = Val
                WebServices.Url = m_Url
            End If
        End Set
    End Property
    ''' <summary>
    ''' Untyped, so the value is stored as Object and compared with the current one before replacing
    ''' it.
    ''' </summary>
    Public Property KeyAuth()
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal Val)
            If m_KeyAuth <> Val Then
                m_KeyAuth = Val
            End If
        End Set
    End Property
    ''' <summary>
    ''' These members hand the inner controls to the host so it can style or reposition them.
    ''' </summary>
    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return PictureBox1
        End Get
    End Property
    Public Property ComboBox() As ToolStripComboBox
        Get
            Return ComboBox_Type
        End Get
        Set(ByVal Value As ToolStripComboBox)
            ComboBox_Type = Value
        End Set
    End Property
    Public Property ComboBox2() As ComboBox
        Get
            Return ComboAutoRefresh
        End Get
        Set(ByVal Value As ComboBox)
            ComboAutoRefresh = Value
        End Set
    End Property
    Public Property cTextBox() As ToolStripTextBox
        Get
            Return tbAVGVAl5
        End Get
        Set(ByVal Value As ToolStripTextBox)
            tbAVGVAl5 = Value
        End Set
    End Property
    'ประกาศ Proxy 
    Public WriteOnly Property SetIProxy() As WebProxy
        Set(ByVal value As WebProxy)
            ' The proxy is forwarded to the service object that the constructor created.
            Me.WebServices.Proxy = value
        End Set
    End Property

    ''' <summary>
    ''' The setters below forward to WebServices only when it exists, which is the case from
    ''' construction onward.
    ''' </summary>
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            If Me.WebServices IsNot Nothing Then
                Me.WebServices.Timeout = value
            End If
        End Set
    End Property
    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            If Me.WebServices IsNot Nothing Then
                Me.WebServices.MyKeepAlive = value
            End If
        End Set
    End Property
    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            If Me.WebServices IsNot Nothing Then
                Me.WebServices.SoapVersion = value
            End If
        End Set
    End Property
    Public WriteOnly Property SetMyHttpVersion() As System.Version
        Set(ByVal value As System.Version)
            If Me.WebServices IsNot Nothing Then
                Me.WebServices.MyHttpVersion = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Typed String but stored in an Integer field, so the value must convert to a whole number or
    ''' the assignment throws back to the caller. After load, the column minimum widths are
    ''' re-measured with the new size.
    ''' </summary>
    Public Property FontSize() As String
        Get
            Return m_FontSize
        End Get
        Set(ByVal Val As String)
            If m_FontSize = Val Then Return

            m_FontSize = Val

            If bLoaded Then  'Must let Form finish loading 
                Call SetFontSize()
                Call SetMinColumnWidth()
                PictureBox1.Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' After load, a new font name also triggers a re-measure of the column minimum widths.
    ''' </summary>
    Public Property FontName() As String
        Get
            Return m_FontName
        End Get

        Set(ByVal Val As String)
            If m_FontName = Val Then Return

            m_FontName = Val
            If bLoaded Then
                Call SetFontName()
                Call SetMinColumnWidth()
                PictureBox1.Refresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read only by InitialComboSymbolType during LoadControl, so changing it later does not
    ''' rebuild the type list.
    ''' </summary>
    Public Property ParamSymbolType() As String
        Get
            Return strParamSymbolType
        End Get
        Set(ByVal Value As String)
            strParamSymbolType = Value
        End Set
    End Property
    ''' <summary>
    ''' Overwritten by InitialBoardType before each request and sent as the first "|" field.
    ''' </summary>
    Public Property BoardType() As String
        Get
            Return m_BoardType
        End Get
        Set(ByVal Value As String)
            m_BoardType = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter only stores. InnitialParamSymbolType rebuilds the value from the two combos on
    ''' the next request, so a value set from outside survives only until then, unless the combos
    ''' yield no known group.
    ''' </summary>
    Public Property MostActiveType() As enumMostActiveType
        Get
            Return m_MostActiveType
        End Get
        Set(ByVal Value As enumMostActiveType)
            If Value = m_MostActiveType Then
                Exit Property
            End If
            m_MostActiveType = Value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' The grid, the service proxy and the record list are created here, so property setters that
    ''' forward to them work before LoadControl.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        oGridlist = New StockGridList
        WebServices = New Service
        oListTop30Actives = New clsListOfTop30Active

    End Sub
#Region "Property ControlPermission"
    ''' <summary>
    ''' Read by RestorePermission, InitialComboSymbolType, CheckValue, SetPermissionControl and the
    ''' type combo handler; a change takes effect only where those run next.
    ''' </summary>
    Public Property DisplayAdvanceMode() As enumPermission
        Get
            Return oDisplayAdvanceMode
        End Get
        Set(ByVal Val As enumPermission)
            If oDisplayAdvanceMode = Val Then Return
            oDisplayAdvanceMode = Val
        End Set
    End Property
    ''' <summary>
    ''' Read only by LoadPermissionSetting, which runs once inside LoadControl.
    ''' </summary>
    Public Property DisplayTimerMode() As enumPermission
        Get
            Return oDisplayTimerMode
        End Get
        Set(ByVal Val As enumPermission)
            If oDisplayTimerMode = Val Then Return
            oDisplayTimerMode = Val
        End Set
    End Property
    ''' <summary>
    ''' Read by LoadPermissionSetting, SetEnableControl and GetWebServices; anything but Useable
    ''' also blanks the filter text before each request.
    ''' </summary>
    Public Property DisplayFilterAVGVAL5Mode() As enumPermission
        Get
            Return oDisplayFilterAVGVAL5Mode
        End Get
        Set(ByVal Val As enumPermission)
            If oDisplayFilterAVGVAL5Mode = Val Then Return
            oDisplayFilterAVGVAL5Mode = Val
        End Set
    End Property
#End Region
#Region "Private Sub&Function"
    Private Sub SetFontColor()
        Dim i, j As Integer
        Try
            ' Walks the records, not byteRow, so rows past the record count keep whatever colours
            ' they had; ClearGridlist blanks only their text.
            For j = 0 To oListTop30Actives.ListTop30Active.Count - 1 Step 1
                oTop30Active = Nothing
                oTop30Active = oListTop30Actives.ListTop30Active.Item(j)
                i = j + 1
                With oTop30Active
                    ' Order for Symbol and Last: a zero Last or Prev gives the no-change colour,
                    ' then an exact ceiling match, then an exact floor match, then a comparison
                    ' with Prev. Example: Prev 10.00, Last 10.50, Ceiling 13.00, Floor 7.00 gives
                    ' GetCompareColor(10, 10.5), which is UpColor.
                    If .Last = 0 Or .Prev = 0 Then
                        oGridlist.ForeColorMatrix(i, QuoteField.Symbol) = m_NoChgColor
                        oGridlist.ForeColorMatrix(i, QuoteField.Last) = m_NoChgColor
                    ElseIf .Last = .Ceiling Then
                        oGridlist.ForeColorMatrix(i, QuoteField.Symbol) = m_CeilingColor
                        oGridlist.ForeColorMatrix(i, QuoteField.Last) = m_CeilingColor
                    ElseIf .Last = .Floor Then
                        oGridlist.ForeColorMatrix(i, QuoteField.Symbol) = m_FloorColor
                        oGridlist.ForeColorMatrix(i, QuoteField.Last) = m_FloorColor
                    Else
                        oGridlist.ForeColorMatrix(i, QuoteField.Symbol) = GetCompareColor(.Prev, .Last)
                        oGridlist.ForeColorMatrix(i, QuoteField.Last) = GetCompareColor(.Prev, .Last)
                    End If
                    ' Chg and %Chg are coloured by their own sign against 0, and take the
                    ' no-change colour when they are not numeric or there is no Prev to measure
                    ' from.
                    If IsNumeric(.Chg) AndAlso .Prev <> 0 Then
                        oGridlist.ForeColorMatrix(i, QuoteField.Chg) = GetCompareColor(0, .Chg)
                    Else
                        oGridlist.ForeColorMatrix(i, QuoteField.Chg) = m_NoChgColor
                    End If
                    If IsNumeric(.PChg) AndAlso .Prev <> 0 Then
                        oGridlist.ForeColorMatrix(i, QuoteField.PChg) = GetCompareColor(0, .PChg)
                    Else
                        oGridlist.ForeColorMatrix(i, QuoteField.PChg) = m_NoChgColor
                    End If
                    ' Open, High and Low repeat the Last rules with their own value; e.g. High
                    ' 13.00 equal to Ceiling 13.00 takes the ceiling colour even when Last is
                    ' lower.
                    If .Open = 0 Or .Prev = 0 Then
                        oGridlist.ForeColorMatrix(i, QuoteField.Open) = m_NoChgColor
                    ElseIf .Open = .Ceiling Then
                        oGridlist.ForeColorMatrix(i, QuoteField.Open) = m_CeilingColor
                    ElseIf .Open = .Floor Then
                        oGridlist.ForeColorMatrix(i, QuoteField.Open) = m_FloorColor
                    Else
                        oGridlist.ForeColorMatrix(i, QuoteField.Open) = GetCompareColor(.Prev, .Open)
                    End If
                    If .High = 0 Or .Prev = 0 Then
                        oGridlist.ForeColorMatrix(i, QuoteField.High) = m_NoChgColor
                    ElseIf .High = .Ceiling Then
                        oGridlist.ForeColorMatrix(i, QuoteField.High) = m_CeilingColor
                    ElseIf .High = .Floor Then
                        oGridlist.ForeColorMatrix(i, QuoteField.High) = m_FloorColor
                    Else
                        oGridlist.ForeColorMatrix(i, QuoteField.High) = GetCompareColor(.Prev, .High)
                    End If
                    If .Low = 0 Or .Prev = 0 Then
                        oGridlist.ForeColorMatrix(i, QuoteField.Low) = m_NoChgColor
                    ElseIf .Low = .Ceiling Then
                        oGridlist.ForeColorMatrix(i, QuoteField.Low) = m_CeilingColor
                    ElseIf .Low = .Floor Then
                        oGridlist.ForeColorMatrix(i, QuoteField.Low) = m_FloorColor
                    Else
                        oGridlist.ForeColorMatrix(i, QuoteField.Low) = GetCompareColor(.Prev, .Low)
                    End If
                End With
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontColor ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Colours the %Mkt and AccVal cells of all byteRow rows, filled or not.
    ''' </summary>
    Private Sub SetValueColor()
        Dim i As Integer
        Try
            For i = 1 To byteRow
                oGridlist.ForeColorMatrix(i, QuoteField.PMkt) = m_ValueColor
                oGridlist.ForeColorMatrix(i, QuoteField.AccVal) = m_ValueColor
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("SetPrevColor", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' AccVol cells of every data row take the volume colour.
    ''' </summary>
    Private Sub SetVolumeColor()
        Dim i As Integer
        Try
            For i = 1 To byteRow
                oGridlist.ForeColorMatrix(i, QuoteField.AccVol) = m_VolumeColor
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("SetPrevColor", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Prev cells of every data row take the prev colour.
    ''' </summary>
    Private Sub SetPrevColor()
        Dim i As Integer
        Try
            For i = 1 To byteRow
                oGridlist.ForeColorMatrix(i, QuoteField.Prev) = m_PrevColor
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("SetPrevColor", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Reruns the full text pass, which recomputes AccVol against the current DisplayVolume.
    ''' </summary>
    Private Sub SetDisplayVolume()
        Try
            Call RefreshTextMatrix()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetDisplayVolume ", ex.Message)
        End Try
    End Sub
    Private Sub SetBorderColor()
        Try
            oGridlist.BorderColor = m_GridColor
            oGridlist.ColumnBorderColor = m_GridColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("SetBorderColor", ex.Message)
        End Try
    End Sub
    Private Sub SetSortHeaderBgColor()
        Try
            oGridlist.SortColor = m_SortHeaderBgColor
        Catch ex As Exception
        End Try
    End Sub
    Private Sub SetBgColor()
        Try
            Me.BackColor = m_BgColor
            oGridlist.BackColor = m_BgColor
            PictureBox1.BackColor = m_BgColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("SetBgColor", ex.Message)
        End Try
    End Sub
    Private Sub SetFontName()
        Try
            oGridlist.FontName = m_FontName
        Catch ex As Exception
            RaiseEvent SendErrorMsg("SetFontName", ex.Message)
        End Try
    End Sub
    Private Sub SetFontSize()
        Try
            oGridlist.FontSize = m_FontSize
        Catch ex As Exception
            RaiseEvent SendErrorMsg("SetFontSize", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Row 0 is the header; columns 1 to 12 are every column DrawHeadGrid adds. PolygonColor takes
    ''' the header text colour too, as DrawHeadGrid sets it.
    ''' </summary>
    Private Sub SetFontHeaderColor()
        Dim i As Integer
        Try
            For i = 1 To 12
                oGridlist.ForeColorMatrix(0, i) = m_FontHeaderColor
            Next
            oGridlist.PolygonColor = m_FontHeaderColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontHeaderColor ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Header cells of all 12 columns take the header background.
    ''' </summary>
    Private Sub SetHeaderBgColor()
        Dim i As Integer
        Try
            For i = 1 To 12
                oGridlist.BackColorMatrix(0, i) = m_HeaderBgColor
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetHeaderBgColor ", ex.Message)
        End Try
    End Sub
    Public Sub OnESC()
    End Sub
    ''' <summary>
    ''' The host calls this to move keyboard focus to the type combo.
    ''' </summary>
    Public Sub OnSpaceBar()
        Me.ComboBox_Type.Focus()
    End Sub

#End Region
    ''' <summary>
    ''' Writes every record's cell texts into grid row j + 1 and reapplies all colours. It runs
    ''' after each reply and when DisplayVolume changes.
    ''' </summary>
    Private Sub RefreshTextMatrix()
        Dim i As Integer
        ' Declared once outside the loop: it stays 1 while DisplayVolume is True, and otherwise is
        ' overwritten with each record's BoardLot before use.
        Dim nBoardLot As Integer = 1
        Dim j As Integer

        Try

            For j = 0 To oListTop30Actives.ListTop30Active.Count - 1 Step 1
                oTop30Active = Nothing
                oTop30Active = oListTop30Actives.ListTop30Active.Item(j)
                i = j + 1
                With oTop30Active
                    ' The four colour passes cover all rows and run on each record's iteration, so
                    ' every colour reflects the current records before that row's text is written.
                    Call SetFontColor()
                    Call SetPrevColor()
                    Call SetValueColor()
                    Call SetVolumeColor()
                    ' Example: Volume 2,500 and BoardLot 100 show "250,000" with DisplayVolume
                    ' False, and "2,500" with DisplayVolume True.
                    If Not DisplayVolume Then
                        nBoardLot = .BoardLot
                    End If
                    oGridlist.TextMatrix(i, QuoteField.Symbol) = .Symbol
                    oGridlist.TextMatrix(i, QuoteField.Last) = Format(.Last, "#,##0.00")
                    ' Last, and Chg when numeric, are underlined; the mouse handlers show a hand
                    ' cursor over those same two columns when their text is non-empty.
                    oGridlist.TextUnderlineMatrix(i, QuoteField.Last) = True
                    If IsNumeric(.Chg) AndAlso .Prev <> 0 Then
                        oGridlist.TextUnderlineMatrix(i, QuoteField.Chg) = True
                        oGridlist.TextMatrix(i, QuoteField.Chg) = Format(.Chg, "#,##0.00")
                    Else
                        oGridlist.TextUnderlineMatrix(i, QuoteField.Chg) = False
                        oGridlist.TextMatrix(i, QuoteField.Chg) = "N/A"
                    End If
                    If IsNumeric(.PChg) AndAlso .Prev <> 0 Then
                        ' The four swing types show %Swing with three decimals, e.g. 4.1236
                        ' becomes "4.124". All other types use two decimals ("4.12"), and missing
                        ' values show "N/A".
                        If Me.MostActiveType = enumMostActiveType.MostActiveMainboardSwing Or Me.MostActiveType = enumMostActiveType.MostActiveMainboardNoDWSwing Or Me.MostActiveType = enumMostActiveType.MostActiveForeignSwing Or Me.MostActiveType = enumMostActiveType.MostActiveMAISwing Then
                            oGridlist.TextMatrix(i, QuoteField.PChg) = Format(.PChg, "#,##0.000")
                        Else
                            oGridlist.TextMatrix(i, QuoteField.PChg) = Format(.PChg, "#,##0.00")
                        End If
                    Else
                        oGridlist.TextMatrix(i, QuoteField.PChg) = "N/A"
                    End If

                    ' %Mkt is shown with four decimals, while its column's minimum width was
                    ' measured from the sample "000.000".
                    oGridlist.TextMatrix(i, QuoteField.PMkt) = Format(.PMkt, "#,##0.0000")
                    oGridlist.TextMatrix(i, QuoteField.Open) = Format(.Open, "#,##0.00")
                    oGridlist.TextMatrix(i, QuoteField.High) = Format(.High, "#,##0.00")
                    oGridlist.TextMatrix(i, QuoteField.Low) = Format(.Low, "#,##0.00")
                    oGridlist.TextMatrix(i, QuoteField.Prev) = Format(.Prev, "#,##0.00")
                    oGridlist.TextMatrix(i, QuoteField.AccVol) = Format(.Volume * nBoardLot, "#,##0")
                    oGridlist.TextMatrix(i, QuoteField.AccVal) = Format(.Value, "#,##0")
                    oGridlist.TextMatrix(i, QuoteField.AVGVal5) = Format(.AvgVal5, "#,##0")
                End With
            Next

        Catch ex As Exception
            ' Rethrows with a label instead of raising SendErrorMsg; SetDisplayVolume and the
            ' reply handler catch it and report it.
            Throw New Exception(" Sub PainDataToGrid " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Runs first in LoadControl. A stored Mainboard or Foreign swing type becomes MainboardVolume
    ''' when advanced mode is Unseen or Disable, while NoDW and MAI swing types are left as they
    ''' are.
    ''' </summary>
    Private Sub RestorePermission()
        Try
            If MostActiveType = enumMostActiveType.MostActiveMainboardSwing OrElse MostActiveType = enumMostActiveType.MostActiveForeignSwing Then
                If DisplayAdvanceMode = enumPermission.Unseen OrElse DisplayAdvanceMode = enumPermission.Disable Then
                    MostActiveType = enumMostActiveType.MostActiveMainboardVolume
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub RestorePermission ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Drops the last character, which strips the trailing ";" that InitialComboSymbolType appends
    ''' after every item; e.g. "Gainer;Loser;" becomes "Gainer;Loser". An empty string is left as it
    ''' is.
    ''' </summary>
    Private Sub NormalizeString(ByRef strRet As String)
        Try
            If strRet <> "" Then strRet = Mid(strRet, 1, Len(strRet) - 1)
        Catch ex As Exception
            Throw New Exception("WS_ERROR:[NormalizeString]" & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The parameter is a String and the cases are enum members, so VB converts between them;
    ''' callers pass the enum itself. The result is one of five group names matching the combo
    ''' items, or "All" for any other value or on error.
    ''' </summary>
    Private Function GetSymbolGroupType(ByVal strSymbolGroupType As String) As String
        Dim strName As String = "All"
        Try
            Select Case strSymbolGroupType
                Case enumMostActiveType.MostActiveMainboardGainer, _
                    enumMostActiveType.MostActiveForeignGainer, _
                    enumMostActiveType.MostActiveMAIGainer, _
                    enumMostActiveType.MostActiveMainboardNoDWGainer
                    strName = "Gainer"
                Case enumMostActiveType.MostActiveMainboardLoser, _
                     enumMostActiveType.MostActiveForeignLoser, _
                     enumMostActiveType.MostActiveMAILoser, _
                     enumMostActiveType.MostActiveMainboardNoDWLoser
                    strName = "Loser"
                Case enumMostActiveType.MostActiveForeignSwing, _
                    enumMostActiveType.MostActiveMAISwing, _
                    enumMostActiveType.MostActiveMainboardNoDWSwing, _
                    enumMostActiveType.MostActiveMainboardSwing
                    strName = "Swing"
                Case enumMostActiveType.MostActiveMainboardVolume, _
                     enumMostActiveType.MostActiveForeignVolume, _
                    enumMostActiveType.MostActiveMAIVolume, _
                    enumMostActiveType.MostActiveMainboardNoDWVolume
                    strName = "Volume"
                Case enumMostActiveType.MostActiveForeignValue, _
                     enumMostActiveType.MostActiveMAIValue, _
                     enumMostActiveType.MostActiveMainboardNoDWValue, _
                    enumMostActiveType.MostActiveMainboardValue
                    strName = "Value"
                Case Else
            End Select
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function GetSymbolGroupType ", ex.Message)
        End Try
        Return strName
    End Function
    ''' <summary>
    ''' Fills ComboBox_Type from ParamSymbolType and selects the group of the stored type.
    ''' LoadControl calls it after RestorePermission, so a downgraded type is the one selected.
    ''' </summary>
    Public Sub InitialComboSymbolType()
        Dim strSymbols() As String
        Dim strSymbolGroupType() As String
        Dim dict As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim sb As StringBuilder = New StringBuilder()
        Dim strValue As String
        Dim i As Integer
        Dim strItem As String
        Try
            If ParamSymbolType <> "" Then
                strSymbolGroupType = Split(ParamSymbolType, ";")
                For i = 0 To UBound(strSymbolGroupType)
                    ' Keys are upper-cased, so entries that differ only by case collide. dict.Add
                    ' then throws, the Catch reports it, and the combo keeps its old items because
                    ' they are only cleared later. Values keep the original spelling for display.
                    dict.Add(strSymbolGroupType(i).ToString.ToUpper, strSymbolGroupType(i))
                Next
                ' With advanced mode Unseen, the swing entry is removed through its upper-cased
                ' key whatever case ParamSymbolType used. Under Disable it stays listed but btnOK
                ' is disabled for it.
                If DisplayAdvanceMode = enumPermission.Unseen Then
                    dict.Remove("SWING")
                End If
                For Each strItem In dict.Values
                    sb.Append(strItem)
                    sb.Append(";")
                Next
                ' Example: "Gainer;Loser;Swing" under Unseen becomes "Gainer;Loser;", then
                ' "Gainer;Loser" after NormalizeString, and two items are added.
                strValue = sb.ToString
                NormalizeString(strValue)
                strSymbols = Split(strValue, ";")
                ComboBox_Type.Items.Clear()
                ComboBox_Type.Items.AddRange(strSymbols)
                If ComboBox_Type.Items.Count > 0 Then
                    ' A stored value of 0, which the field holds until something sets it, counts
                    ' as unset: "Volume" is selected and MostActiveType becomes MainboardVolume.
                    ' Otherwise the stored type's group is selected, e.g. MAILoser selects
                    ' "Loser".
                    If IsNumeric(MostActiveType) AndAlso MostActiveType > 0 Then
                        ComboBox_Type.SelectedItem = GetSymbolGroupType(MostActiveType)
                    Else
                        ComboBox_Type.SelectedItem = GetSymbolGroupType(enumMostActiveType.MostActiveMainboardVolume)
                        MostActiveType = enumMostActiveType.MostActiveMainboardVolume
                    End If
                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialSymbolType ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Points cmb_group at the stored type's board: Mainboard 0, NoDW 1, MAI 2, Foreign 3.
    ''' InnitialParamSymbolType maps those indexes back to types, so both must keep the same order.
    ''' </summary>
    Private Sub SetRadioBoardType()
        Try
            Select Case MostActiveType
                Case enumMostActiveType.MostActiveMainboardGainer, _
                    enumMostActiveType.MostActiveMainboardLoser, _
                    enumMostActiveType.MostActiveMainboardVolume, _
                    enumMostActiveType.MostActiveMainboardValue, _
                    enumMostActiveType.MostActiveMainboardSwing
                    Me.cmb_group.SelectedIndex = 0
                Case enumMostActiveType.MostActiveMainboardNoDWGainer, _
                    enumMostActiveType.MostActiveMainboardNoDWLoser, _
                     enumMostActiveType.MostActiveMainboardNoDWVolume, _
                     enumMostActiveType.MostActiveMainboardNoDWValue, _
                     enumMostActiveType.MostActiveMainboardNoDWSwing
                    Me.cmb_group.SelectedIndex = 1
                Case enumMostActiveType.MostActiveForeignGainer, _
                    enumMostActiveType.MostActiveForeignLoser, _
                    enumMostActiveType.MostActiveForeignVolume, _
                    enumMostActiveType.MostActiveForeignValue, _
                    enumMostActiveType.MostActiveForeignSwing
                    Me.cmb_group.SelectedIndex = 3
                Case enumMostActiveType.MostActiveMAIGainer, _
                    enumMostActiveType.MostActiveMAILoser, _
                    enumMostActiveType.MostActiveMAIVolume, _
                    enumMostActiveType.MostActiveMAIValue, _
                    enumMostActiveType.MostActiveMAISwing
                    Me.cmb_group.SelectedIndex = 2
                ' Any other type leaves cmb_group on its current index.
                Case Else
                    Exit Sub
            End Select
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function SetRadioBoardType ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Slot i is the sample for grid column i + 1, in the order Symbol, Last, Chg, %Chg, %Mkt,
    ''' Open, High, Low, Prev, AccVol, AccVal, AvgVal5; the sample's width in the current font
    ''' becomes that column's minimum.
    ''' </summary>
    Private Sub SetArrTextColumn()
        Try
            'Please changge text only**************************************************

            arrTextColumn(0) = "xxXXXXxx"
            arrTextColumn(1) = "000.00"
            arrTextColumn(2) = "000.00"
            arrTextColumn(3) = "000.00"
            arrTextColumn(4) = "000.000"
            arrTextColumn(5) = "000.00"
            arrTextColumn(6) = "000.00"
            arrTextColumn(7) = "000.00"
            arrTextColumn(8) = "000.00"
            arrTextColumn(9) = "00,000,000"
            arrTextColumn(10) = "000,000,000"
            arrTextColumn(11) = "000,000,000"

        Catch ex As Exception
            RaiseEvent SendErrorMsg("", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Measures each sample with the current font on PictureBox1's Graphics and stores the rounded
    ''' width plus 2 px. Example: 47.6 px gives 48 + 2 = 50. Math.Round rounds halves to even, so
    ''' 46.5 gives 46 + 2 = 48.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Dim sz As SizeF
        Dim g As Graphics = Graphics.FromHwnd(PictureBox1.Handle)
        Dim oFont As Font = Nothing
        Dim i As Integer
        Try
            oFont = New Font(m_FontName, m_FontSize)
            For i = 0 To UBound(arrTextColumn)

                sz = g.MeasureString(arrTextColumn(i), oFont)
                arrMinWidthColumn(i) = Math.Round(sz.Width) + 2

            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("SetMinColumnWidth", ex.Message)
        Finally
            ' Font and Graphics are disposed in Finally, so a failed measurement still releases
            ' them.
            If oFont IsNot Nothing Then oFont.Dispose()
            g.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Gives the display name of the four columns whose header differs from the QuoteField name and
    ''' "" for any other field. The same strings create these columns in DrawHeadGrid and find them
    ''' again in SetSortColumnByName, so both uses must keep the same spelling.
    ''' </summary>
    Private Function GetNameColumnByEnum(ByVal strEnum As String)
        Try
            Select Case strEnum
                Case QuoteField.PChg.ToString
                    Return "%Chg"
                Case QuoteField.PMkt.ToString
                    Return "%Mkt"
                Case QuoteField.AccVal.ToString
                    Return "AccVal(K฿)"
                Case QuoteField.AVGVal5.ToString
                    Return "AvgVal5(K฿)"
            End Select
        Catch ex As Exception

        End Try
        Return ""
    End Function
#Region "Draw grid"
    ''' <summary>
    ''' Defines the 12 columns, then sets grid-wide behaviour and binds the grid to PictureBox1.
    ''' </summary>
    Private Sub DrawHeadGrid()
        Dim i As Single
        Try
            With oGridlist
                ' Adds the columns in the order Symbol, Last, Chg, %Chg, %Mkt, Open, High, Low,
                ' Prev, AccVol, AccVal, AvgVal5, each at its measured minimum plus 10 (50 becomes
                ' 60). Most InitialEditColumn widths are a percentage of PictureBox1's width: with
                ' an 800 px box, 9% gives 72 for Symbol and 10% gives 80 for AccVol.
                For i = 1 To 12
                    If i = 1 Then
                        .AddColumn(QuoteField.Symbol.ToString, (arrMinWidthColumn(i - 1) + 10), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.TextCenter)
                        .InitialEditColumn(QuoteField.Symbol.ToString, Math.Round(9 * PictureBox1.Width / 100), StockGridList.TypeColumnSort.TxtSort)
                    ElseIf i = 2 Then
                        .AddColumn(QuoteField.Last.ToString, (arrMinWidthColumn(i - 1) + 10), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.TextCenter)
                        ' Last is the one edit width taken from the measured text rather than from
                        ' PictureBox1's width.
                        .InitialEditColumn(QuoteField.Last.ToString, arrMinWidthColumn(i - 1) + 10, StockGridList.TypeColumnSort.NumberSort)
                    ElseIf i = 3 Then
                        .AddColumn(QuoteField.Chg.ToString, (arrMinWidthColumn(i - 1) + 10), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.TextCenter)
                        .InitialEditColumn(QuoteField.Chg.ToString, Math.Round(8 * PictureBox1.Width / 100), StockGridList.TypeColumnSort.NumberSort)
                    ElseIf i = 4 Then
                        .AddColumn(GetNameColumnByEnum(QuoteField.PChg.ToString), (arrMinWidthColumn(i - 1) + 10), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.TextCenter)
                        .InitialEditColumn(GetNameColumnByEnum(QuoteField.PChg.ToString), Math.Round(8 * PictureBox1.Width / 100), StockGridList.TypeColumnSort.NumberSort)
                    ElseIf i = 5 Then
                        .AddColumn(GetNameColumnByEnum(QuoteField.PMkt.ToString), (arrMinWidthColumn(i - 1) + 10), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.TextCenter)
                        .InitialEditColumn(GetNameColumnByEnum(QuoteField.PMkt.ToString), Math.Round(7 * PictureBox1.Width / 100), StockGridList.TypeColumnSort.NumberSort)
                    ElseIf i = 6 Then
                        .AddColumn("Open", (arrMinWidthColumn(i - 1) + 10), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.TextCenter)
                        .InitialEditColumn("Open", Math.Round(8 * PictureBox1.Width / 100), StockGridList.TypeColumnSort.NumberSort)
                    ElseIf i = 7 Then
                        .AddColumn("High", (arrMinWidthColumn(i - 1) + 10), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.TextCenter)
                        .InitialEditColumn("High", Math.Round(8 * PictureBox1.Width / 100), StockGridList.TypeColumnSort.NumberSort)
                    ElseIf i = 8 Then
                        .AddColumn("Low", (arrMinWidthColumn(i - 1) + 10), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.TextCenter)
                        .InitialEditColumn("Low", Math.Round(8 * PictureBox1.Width / 100), StockGridList.TypeColumnSort.NumberSort)
                    ElseIf i = 9 Then
                        .AddColumn("Prev", (arrMinWidthColumn(i - 1) + 10), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.TextCenter)
                        .InitialEditColumn("Prev", Math.Round(8 * PictureBox1.Width / 100), StockGridList.TypeColumnSort.NumberSort)
                    ElseIf i = 10 Then
                        .AddColumn(QuoteField.AccVol.ToString, (arrMinWidthColumn(i - 1) + 10), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.TextCenter)
                        .InitialEditColumn(QuoteField.AccVol.ToString, Math.Round(10 * PictureBox1.Width / 100), StockGridList.TypeColumnSort.NumberSort)
                    ElseIf i = 11 Then
                        .AddColumn(GetNameColumnByEnum(QuoteField.AccVal.ToString), (arrMinWidthColumn(i - 1) + 10), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.TextCenter)
                        .InitialEditColumn(GetNameColumnByEnum(QuoteField.AccVal.ToString), Math.Round(10 * PictureBox1.Width / 100), StockGridList.TypeColumnSort.NumberSort)
                    ElseIf i = 12 Then
                        .AddColumn(GetNameColumnByEnum(QuoteField.AVGVal5.ToString), (arrMinWidthColumn(i - 1) + 10), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.TextCenter)
                        .InitialEditColumn(GetNameColumnByEnum(QuoteField.AVGVal5.ToString), Math.Round(10 * PictureBox1.Width / 100), StockGridList.TypeColumnSort.NumberSort)
                    End If
                    ' Row 0 is the header row; each header cell is drawn bold.
                    .FontBoldMatrix(0, i) = True
                Next
                .PolygonColor = m_FontHeaderColor
                ' ColumnBorder3D is assigned twice in this block; the later RaisedInner is the
                ' value that stays.
                .ColumnBorder3D = Border3DStyle.Adjust
                ' The grid starts 7 px below the height of ComboBox_Type.
                .TopPos = ComboBox_Type.Height + 7
                .PictureBox = PictureBox1
                .AutoScrollBar = True
                .ColumnHeaderVisible = True
                .CanSelectionRow = False
                .CanResizeColumn = True
                .ColumnBorder3D = Border3DStyle.RaisedInner
                .CanSwapColumn = False
                ' Row selection, column swapping and sorting by header are all off, so row order
                ' comes only from SetSortColumnByName after each reply.
                .CanSortByColumn = False
            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawHeadGrid ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Creates the byteRow (30) empty rows once. Later replies only overwrite their text and
    ''' colours. Symbols are left-aligned and every numeric column right-aligned.
    ''' </summary>
    Private Sub DrawRow()
        Dim i As Byte
        Try
            With oGridlist
                For i = 1 To byteRow
                    .AddItem("")
                    .TextAlignMatrix(i, QuoteField.Symbol) = StockGridList.TextAlign.TextLeft
                    .TextAlignMatrix(i, QuoteField.Last) = StockGridList.TextAlign.TextRight
                    .TextAlignMatrix(i, QuoteField.Chg) = StockGridList.TextAlign.TextRight
                    .TextAlignMatrix(i, QuoteField.PChg) = StockGridList.TextAlign.TextRight
                    .TextAlignMatrix(i, QuoteField.PMkt) = StockGridList.TextAlign.TextRight
                    .TextAlignMatrix(i, QuoteField.Open) = StockGridList.TextAlign.TextRight
                    .TextAlignMatrix(i, QuoteField.High) = StockGridList.TextAlign.TextRight
                    .TextAlignMatrix(i, QuoteField.Low) = StockGridList.TextAlign.TextRight
                    .TextAlignMatrix(i, QuoteField.Prev) = StockGridList.TextAlign.TextRight
                    .TextAlignMatrix(i, QuoteField.AccVol) = StockGridList.TextAlign.TextRight
                    .TextAlignMatrix(i, QuoteField.AccVal) = StockGridList.TextAlign.TextRight
                    .TextAlignMatrix(i, QuoteField.AVGVal5) = StockGridList.TextAlign.TextRight
                Next
            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawRow ", ex.Message)
        End Try
    End Sub
#End Region
#Region "Set control"
    Private Sub SetPositionControl()
        Dim sz As SizeF = New SizeF()
        Dim g As Graphics = Graphics.FromHwnd(PictureBox1.Handle)
        Dim oFont As Font = Nothing
        Dim oFont2 As Font = Nothing
        Try
            oFont = New Font(m_FontName, m_FontSize, FontStyle.Bold)
            oFont2 = New Font("Ms Sans Serif", 8, FontStyle.Bold)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetPositionCombo", ex.Message)
        Finally
            If oFont IsNot Nothing Then oFont.Dispose()
            If oFont2 IsNot Nothing Then oFont2.Dispose()
            g.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Skips a box with zero width or height; otherwise each column gets its measured minimum plus
    ''' 15, e.g. 50 becomes 65. Only the Load handler calls it.
    ''' </summary>
    Private Sub ResizePictureBox()
        Dim i As Integer
        Try
            If PictureBox1.Width > 0 AndAlso PictureBox1.Height > 0 Then
                For i = 1 To 12
                    oGridlist.ColumnWidth(i) = arrMinWidthColumn(i - 1) + 15
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Resizegrid", ex.Message)
        End Try
    End Sub
#End Region
    'Enable
    Private Sub SetEnableControl(ByVal bEnable As Boolean)
        ' The AvgVal5 box is toggled only when its mode is Useable, so a box that
        ' LoadPermissionSetting disabled stays disabled after each request.
        Me.ComboBox_Type.Enabled = bEnable
        If DisplayFilterAVGVAL5Mode = enumPermission.Useable Then
            Me.tbAVGVAl5.Enabled = bEnable
        End If
        Me.btnOK.Enabled = bEnable
    End Sub
    'Clear Text Grid
    Private Sub ClearGridlist()
        ' Blanks the text of every data cell but leaves header row 0 and all colours. It is
        ' skipped during the first request from LoadControl, because bLoaded is set only after
        ' that request starts.
        Dim i, j As Integer
        Try
            If bLoaded Then
                For i = 1 To byteRow
                    For j = 1 To 12
                        oGridlist.TextMatrix(i, j) = ""
                    Next
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ClearGridlist", ex.Message)
        End Try
    End Sub
    'Initial MostActiveType
    Private Sub InnitialParamSymbolType()
        ' Rebuilds MostActiveType from the two combos. The group name picks the family and
        ' cmb_group picks the board: 0 Mainboard, 1 NoDW, 3 Foreign, and any other index (2, or -1
        ' when nothing is selected) MAI. An unknown or empty group name leaves MostActiveType
        ' unchanged.
        Dim intRadioGroup As Integer
        Dim strRadioType As String
        Try
            strRadioType = Me.ComboBox_Type.SelectedItem
            intRadioGroup = Me.cmb_group.SelectedIndex
            If strRadioType = "Gainer" Then
                Select Case intRadioGroup
                    Case 0
                        MostActiveType = enumMostActiveType.MostActiveMainboardGainer
                    Case 1
                        MostActiveType = enumMostActiveType.MostActiveMainboardNoDWGainer
                    Case 3
                        MostActiveType = enumMostActiveType.MostActiveForeignGainer
                    Case Else
                        MostActiveType = enumMostActiveType.MostActiveMAIGainer
                End Select
            ElseIf strRadioType = "Loser" Then
                Select Case intRadioGroup
                    Case 0
                        MostActiveType = enumMostActiveType.MostActiveMainboardLoser
                    Case 1
                        MostActiveType = enumMostActiveType.MostActiveMainboardNoDWLoser
                    Case 3
                        MostActiveType = enumMostActiveType.MostActiveForeignLoser
                    Case Else
                        MostActiveType = enumMostActiveType.MostActiveMAILoser
                End Select
            ElseIf strRadioType = "Volume" Then
                Select Case intRadioGroup
                    Case 0
                        MostActiveType = enumMostActiveType.MostActiveMainboardVolume
                    Case 1
                        MostActiveType = enumMostActiveType.MostActiveMainboardNoDWVolume
                    Case 3
                        MostActiveType = enumMostActiveType.MostActiveForeignVolume
                    Case Else
                        MostActiveType = enumMostActiveType.MostActiveMAIVolume
                End Select
            ElseIf strRadioType = "Value" Then
                Select Case intRadioGroup
                    Case 0
                        MostActiveType = enumMostActiveType.MostActiveMainboardValue
                    Case 1
                        MostActiveType = enumMostActiveType.MostActiveMainboardNoDWValue
                    Case 3
                        MostActiveType = enumMostActiveType.MostActiveForeignValue
                    Case Else
                        MostActiveType = enumMostActiveType.MostActiveMAIValue
                End Select
            ElseIf strRadioType = "Swing" Then
                Select Case intRadioGroup
                    Case 0
                        MostActiveType = enumMostActiveType.MostActiveMainboardSwing
                    Case 1
                        MostActiveType = enumMostActiveType.MostActiveMainboardNoDWSwing
                    Case 3
                        MostActiveType = enumMostActiveType.MostActiveForeignSwing
                    Case Else
                        MostActiveType = enumMostActiveType.MostActiveMAISwing
                End Select
            End If
            ' Then derives strMostType. Swing types on any board send "11". MAI and NoDW gainer,
            ' loser, volume and value send "1", "3", "5" and "7". Mainboard and Foreign types send
            ' MostActiveType's own numeric value as text. Example: "Loser" with index 2 gives
            ' MAILoser and "3".
            If MostActiveType = enumMostActiveType.MostActiveMainboardSwing OrElse MostActiveType = enumMostActiveType.MostActiveForeignSwing OrElse MostActiveType = enumMostActiveType.MostActiveMAISwing OrElse MostActiveType = enumMostActiveType.MostActiveMainboardNoDWSwing Then
                strMostType = "11"
            ElseIf MostActiveType = enumMostActiveType.MostActiveMAIGainer OrElse MostActiveType = enumMostActiveType.MostActiveMainboardNoDWGainer Then
                strMostType = "1"
            ElseIf MostActiveType = enumMostActiveType.MostActiveMAILoser OrElse MostActiveType = enumMostActiveType.MostActiveMainboardNoDWLoser Then
                strMostType = "3"
            ElseIf MostActiveType = enumMostActiveType.MostActiveMAIVolume OrElse MostActiveType = enumMostActiveType.MostActiveMainboardNoDWVolume Then
                strMostType = "5"
            ElseIf MostActiveType = enumMostActiveType.MostActiveMAIValue OrElse MostActiveType = enumMostActiveType.MostActiveMainboardNoDWValue Then
                strMostType = "7"
            Else
                strMostType = MostActiveType
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InnitialParamSymbolType ", ex.Message)
        End Try
    End Sub
    'Initial BoardType
    Private Function InitialBoardType() As String
        ' Sets BoardType to "M", "N", "F" or "S" for Mainboard, NoDW, Foreign and MAI types, and
        ' to "M" for anything else. GetWebServices reads the property and ignores the return
        ' value.
        Try
            Select Case MostActiveType
                Case enumMostActiveType.MostActiveMainboardGainer, _
                    enumMostActiveType.MostActiveMainboardLoser, _
                    enumMostActiveType.MostActiveMainboardVolume, _
                    enumMostActiveType.MostActiveMainboardValue, _
                    enumMostActiveType.MostActiveMainboardSwing
                    Me.BoardType = "M"
                Case enumMostActiveType.MostActiveMainboardNoDWGainer, _
                    enumMostActiveType.MostActiveMainboardNoDWLoser, _
                     enumMostActiveType.MostActiveMainboardNoDWVolume, _
                     enumMostActiveType.MostActiveMainboardNoDWValue, _
                     enumMostActiveType.MostActiveMainboardNoDWSwing
                    Me.BoardType = "N"
                Case enumMostActiveType.MostActiveForeignGainer, _
                    enumMostActiveType.MostActiveForeignLoser, _
                    enumMostActiveType.MostActiveForeignVolume, _
                    enumMostActiveType.MostActiveForeignValue, _
                    enumMostActiveType.MostActiveForeignSwing
                    Me.BoardType = "F"
                Case enumMostActiveType.MostActiveMAIGainer, _
                    enumMostActiveType.MostActiveMAILoser, _
                    enumMostActiveType.MostActiveMAIVolume, _
                    enumMostActiveType.MostActiveMAIValue, _
                    enumMostActiveType.MostActiveMAISwing
                    Me.BoardType = "S"
                Case Else
                    Me.BoardType = "M"
            End Select
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialBoardType ", ex.Message)
        End Try
        Return Me.BoardType
    End Function

    ''' <summary>
    ''' Picks the ranking order: gainers by %Chg descending, losers by %Chg ascending, volume by
    ''' AccVol descending, and value or anything else by AccVal descending. Swing looks up "%Swing",
    ''' the text SetChgHeaderSwing wrote into the %Chg header before the request.
    ''' </summary>
    Private Sub SetSortColumnByName()
        Try
            Dim strSort As String
            Dim sortType As StockGridList.TypeSort
            Select Case m_MostActiveType
                Case enumMostActiveType.MostActiveMainboardGainer, enumMostActiveType.MostActiveForeignGainer, enumMostActiveType.MostActiveMAIGainer, enumMostActiveType.MostActiveMainboardNoDWGainer
                    strSort = GetNameColumnByEnum(QuoteField.PChg.ToString)
                    sortType = StockGridList.TypeSort.Descending
                Case enumMostActiveType.MostActiveMainboardLoser, enumMostActiveType.MostActiveForeignLoser, enumMostActiveType.MostActiveMAILoser, enumMostActiveType.MostActiveMainboardNoDWLoser
                    strSort = GetNameColumnByEnum(QuoteField.PChg.ToString)
                    sortType = StockGridList.TypeSort.Ascending
                Case enumMostActiveType.MostActiveMainboardSwing, enumMostActiveType.MostActiveForeignSwing, enumMostActiveType.MostActiveMAISwing, enumMostActiveType.MostActiveMainboardNoDWSwing
                    strSort = "%Swing"
                    sortType = StockGridList.TypeSort.Descending
                Case enumMostActiveType.MostActiveMainboardVolume, enumMostActiveType.MostActiveForeignVolume, enumMostActiveType.MostActiveMAIVolume, enumMostActiveType.MostActiveMainboardNoDWVolume
                    strSort = QuoteField.AccVol.ToString
                    sortType = StockGridList.TypeSort.Descending
                Case enumMostActiveType.MostActiveMainboardValue, enumMostActiveType.MostActiveForeignValue, enumMostActiveType.MostActiveMAIValue, enumMostActiveType.MostActiveMainboardNoDWValue
                    strSort = GetNameColumnByEnum(QuoteField.AccVal.ToString)
                    sortType = StockGridList.TypeSort.Descending
                Case Else
                    strSort = GetNameColumnByEnum(QuoteField.AccVal.ToString)
                    sortType = StockGridList.TypeSort.Descending
            End Select
            ' SortProcess turns the order of the column already current round (a second click on its
            ' header): the ranking's own order goes to a grid with no current column.
            oGridlist.CurrentColumnSort = Nothing
            oGridlist.TypeSorting = sortType
            oGridlist.SortProcess(oGridlist.GetColumnByName(strSort))
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetSortColumnByName ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Turns off sorting on every column once the ranking sort has been applied.
    ''' </summary>
    Private Sub SetNonSortColumn()
        Dim oColumn As clsColumn
        Try
            For Each oColumn In oGridlist.Columns
                oColumn.CanSort = False
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetNonSortColumn ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Swing types relabel the Chg and %Chg headers as "Swing" and "%Swing", and every other type
    ''' restores "Chg" and "%Chg". GetWebServices calls it from its Finally, so it runs even when no
    ''' request starts.
    ''' </summary>
    Private Sub SetChgHeaderSwing()
        Try
            Select Case m_MostActiveType
                Case enumMostActiveType.MostActiveMainboardSwing, enumMostActiveType.MostActiveForeignSwing, enumMostActiveType.MostActiveMAISwing, enumMostActiveType.MostActiveMainboardNoDWSwing
                    oGridlist.TextMatrix(0, QuoteField.Chg) = "Swing"
                    oGridlist.TextMatrix(0, QuoteField.PChg) = "%Swing"
                Case Else
                    oGridlist.TextMatrix(0, QuoteField.Chg) = "Chg"
                    oGridlist.TextMatrix(0, QuoteField.PChg) = "%Chg"
            End Select
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ChgHeaderSwing ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Turns empty or non-numeric text into 0 and passes numbers through unchanged, e.g. "abc"
    ''' gives "0" and "12.5" stays "12.5". The String result is converted by the numeric property it
    ''' is assigned to.
    ''' </summary>
    Private Function ChkVal(ByVal Value As String) As String
        If Value = "" OrElse IsNumeric(Value) = False Then
            Value = 0
        Else
            Value = Value
        End If
        Return Value
    End Function
    ''' <summary>
    ''' Returns 0 when dictIPO is Nothing, has no entry for the symbol, or the lookup fails; the
    ''' reply handler uses the result only when it is above 0.
    ''' </summary>
    Private Function GetIPO(ByVal strSymbol) As Single
        GetIPO = Nothing
        Try
            If dictIPO IsNot Nothing Then
                If dictIPO.ContainsKey(strSymbol) Then
                    GetIPO = dictIPO.Item(strSymbol)
                End If
            End If
        Catch ex As Exception

        End Try
    End Function
    Private Sub SetEnablePermission(ByVal bEnable As Boolean)
        Me.btnOK.Enabled = bEnable
    End Sub
    ''' <summary>
    ''' Under Useable, btnOK is always enabled. Under Disable, it is disabled only while a Mainboard
    ''' or Foreign swing type is stored. Under Unseen, the state SetEnableControl left stands.
    ''' </summary>
    Private Sub SetPermissionControl()
        Try
            If oDisplayAdvanceMode = enumPermission.Useable Then
                Me.btnOK.Enabled = True
            ElseIf oDisplayAdvanceMode = enumPermission.Disable Then
                If MostActiveType = enumMostActiveType.MostActiveMainboardSwing OrElse MostActiveType = enumMostActiveType.MostActiveForeignSwing Then
                    SetEnablePermission(False)
                Else
                    SetEnablePermission(True)
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetPermissionControl ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Up above the reference, down below it, no-change when equal; e.g. reference 10.00 and value
    ''' 9.80 give DownColor.
    ''' </summary>
    Private Function GetCompareColor(ByVal CompareValue As Double, ByVal InputValue As Double) As Drawing.Color
        Try
            If InputValue > CompareValue Then
                Return m_UpColor
            ElseIf InputValue < CompareValue Then
                Return m_DownColor
            Else
                Return m_NoChgColor
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("GetCompareColor ", ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Unseen hides a control group and Disable disables it. For the timer, Useable ties
    ''' ComboAutoRefresh's enabled state to the check box, as cbAutoRefresh_CheckedChanged does
    ''' later.
    ''' </summary>
    Private Sub LoadPermissionSetting()
        Try
            If Me.oDisplayFilterAVGVAL5Mode = enumPermission.Unseen Then
                tbAVGVAl5.Visible = False
            ElseIf Me.oDisplayFilterAVGVAL5Mode = enumPermission.Disable Then
                tbAVGVAl5.Enabled = False
            End If
            If Me.oDisplayTimerMode = enumPermission.Unseen Then
                Me.cbAutoRefresh.Visible = False
                Me.ComboAutoRefresh.Visible = False
                Me.Label3.Visible = False
            ElseIf Me.oDisplayTimerMode = enumPermission.Disable Then
                cbAutoRefresh.Enabled = False
                ComboAutoRefresh.Enabled = False
                Label3.Enabled = False
            Else
                ComboAutoRefresh.Enabled = cbAutoRefresh.Checked
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("LoadPermissionSetting ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Public setup entry. The bLoaded check makes later calls do nothing. Order matters:
    ''' permissions and type first so the combos show the effective type, then samples before
    ''' measuring, measuring before columns, columns before rows, then styling, and the first
    ''' request last. bLoaded is set only at the end.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If bLoaded = False Then
                Call RestorePermission()
                Call InitialComboSymbolType()
                Call SetRadioBoardType()
                Call LoadPermissionSetting()
                Call SetArrTextColumn()
                Call SetMinColumnWidth()
                Call DrawHeadGrid()
                Call DrawRow()
                Call SetPositionControl()
                Call SetFontSize()
                Call SetFontName()
                Call SetBgColor()
                Call SetBorderColor()
                Call SetSortHeaderBgColor()
                ' On this first request ClearGridlist does nothing, because bLoaded is still False
                ' here.
                Call GetWebServices()
                bLoaded = True
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("wcprjTop30_Load", ex.Message)
        End Try
    End Sub
    Private Sub GetWebServices()
        Try
            ' bGetWs is False while a request is in flight. The timer, the Go button and mouse
            ' handling all check it, so at most one ReturnValueAsync runs at a time. It is reset
            ' in ReturnValueCompleted, or in the Catch below if starting the call fails.
            If bGetWs Then
                ' On bad filter text CheckValue shows its own message and focuses the box; the
                ' request is dropped with bGetWs still True, so a later attempt can proceed.
                If Not CheckValue() Then
                    Exit Sub
                End If
                ' Controls are disabled and the grid blanked before the type and board are rebuilt
                ' from the combos.
                bGetWs = False
                Call SetEnableControl(False)
                Call ClearGridlist()
                oGridlist.SetDefaultScrollBar()
                Call InnitialParamSymbolType()
                Call InitialBoardType()
                ' The filter text is blanked when the filter is not Useable; otherwise numeric
                ' text is reformatted with two decimals and group separators, e.g. "1500" becomes
                ' "1,500.00", and that formatted text is what is sent.
                If DisplayFilterAVGVAL5Mode <> enumPermission.Useable Then
                    tbAVGVAl5.Text = ""
                Else
                    If IsNumeric(tbAVGVAl5.Text) Then
                        Me.tbAVGVAl5.Text = FormatNumber(tbAVGVAl5.Text, 2, TriState.True)
                    End If
                End If
                ' The payload is BoardType|strMostType|filter; e.g. MAIVolume with a blank filter
                ' sends "S|5|". KeyAuth and "0013" pass through unchanged.
                Me.WebServices.ReturnValueAsync(KeyAuth, "0013", Me.BoardType & "|" & strMostType & "|" & tbAVGVAl5.Text)
                RaiseEvent StartGetWs("", "SET")
            End If
        Catch ex As Exception
            bGetWs = True
            Call SetEnableControl(True)
            RaiseEvent SendErrorMsg("GetWebServices", ex.Message)
        Finally
            ' Runs whether or not a request started, so the headers always follow the stored type.
            Call SetChgHeaderSwing()
        End Try
    End Sub
    ''' <summary>
    ''' Validation runs only when advanced mode (not the filter mode) is Useable and the box is
    ''' non-empty. Non-numeric, negative, or above MaxAvgVal5 text is rejected, e.g. "20,000,000".
    ''' Any exception inside counts as valid.
    ''' </summary>
    Private Function CheckValue() As Boolean
        Try
            If Me.DisplayAdvanceMode = enumPermission.Useable AndAlso Me.tbAVGVAl5.Text <> "" Then
                ' OrElse stops at the first failing test, so the numeric comparisons are reached
                ' only for numeric text.
                If Not IsNumeric(Me.tbAVGVAl5.Text) OrElse Me.tbAVGVAl5.Text < 0 OrElse CDbl(Me.tbAVGVAl5.Text) > CDbl(MaxAvgVal5) Then
                    MsgBox("AvgVal5(M฿) is not valid. Please fill AvgVal5(K฿) again.(Only 0.00 - " & Format(CDbl(MaxAvgVal5), "#,##0.00") & " or Blank)", MsgBoxStyle.Exclamation, "Alert Warning")
                    tbAVGVAl5.Focus()
                    Return False
                End If
            End If
        Catch ex As Exception
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Parses the reply into records, paints and sorts them, and in Finally always releases bGetWs
    ''' and restores the controls.
    ''' </summary>
    Private Sub WebServices_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles WebServices.ReturnValueCompleted
        Dim bSwingFix As Boolean
        Dim strTmp() As String = Nothing
        Dim strTmp2() As String = Nothing
        Dim strResponse As String = ""
        Dim strTmp3() As String = Nothing
        Dim j As Integer
        Try
            strResponse = e.Result
            ' The list is cleared before parsing, so an empty or malformed reply leaves no records
            ' from the previous request.
            oListTop30Actives.ListTop30Active.Clear()
            If strResponse <> "" Then
                ' Only the part before the first "#" is read. Records in it are separated by "|"
                ' and fields by ";".
                strTmp3 = strResponse.Split("#")
                If strTmp3(0).Trim() <> "" Then
                    strTmp2 = Split(strTmp3(0), "|")
                    For j = 0 To strTmp2.Length - 1
                        strTmp = Split(strTmp2(j), ";")
                        ' A record is kept only with a non-empty symbol and a numeric field 2.
                        ' Field order: 0 symbol (encoded), 1 Last, 2 Chg, 3 %Chg, 4 %Mkt, 5 Open,
                        ' 6 High, 7 Low, 8 Prev, 9 Volume, 10 Value, 11 Ceiling, 12 Floor, 13
                        ' BoardLot, 14 AvgVal5.
                        If strTmp(0) <> "" AndAlso IsNumeric(strTmp(2)) Then
                            oTop30Active = New clsTop30Active
                            With oTop30Active
                                .Symbol = oEncryptDecrypt.Decode(strTmp(0))
                                .Last = ChkVal(strTmp(1))
                                .Chg = strTmp(2)
                                .PChg = strTmp(3)
                                .PMkt = ChkVal(strTmp(4))
                                .Open = ChkVal(strTmp(5))
                                .High = ChkVal(strTmp(6))
                                .Low = ChkVal(strTmp(7))
                                .Prev = ChkVal(strTmp(8))
                                ' For non-swing types, a zero Prev is replaced by the symbol's
                                ' price from dictIPO, and Chg and %Chg are recomputed from it.
                                ' Example: Last 5.50 and an IPO price of 5.00 give Chg 0.50 and
                                ' %Chg 10.
                                If Me.m_MostActiveType <> enumMostActiveType.MostActiveMainboardSwing AndAlso Me.m_MostActiveType <> enumMostActiveType.MostActiveMainboardNoDWSwing AndAlso Me.m_MostActiveType <> enumMostActiveType.MostActiveForeignSwing AndAlso Me.m_MostActiveType <> enumMostActiveType.MostActiveMAISwing Then
                                    If .Prev = 0 Then
                                        'Warrant 
                                        .Prev = GetIPO(.Symbol)
                                        If .Prev > 0 Then
                                            .Chg = .Last - .Prev
                                            .PChg = (.Chg * 100) / .Prev
                                            bSwingFix = True
                                        End If
                                    End If
                                End If
                                ' A record too short for fields 9 to 13 throws here; the outer
                                ' Catch reports it, the remaining records are skipped, and
                                ' RefreshTextMatrix is not reached for this reply.
                                .Volume = ChkVal(strTmp(9))
                                .Value = ChkVal(strTmp(10))
                                .Ceiling = ChkVal(strTmp(11))
                                .Floor = ChkVal(strTmp(12))
                                .BoardLot = ChkVal(strTmp(13))
                                Try
                                    ' Field 14 is optional; its own Try lets a 14-field record
                                    ' through without AvgVal5.
                                    .AvgVal5 = ChkVal(strTmp(14))
                                Catch ex As Exception

                                End Try
                                ' Zero limits are replaced with 999999 and 0.01, so SetFontColor's
                                ' exact-match tests compare prices against those values instead of
                                ' 0.
                                If .Ceiling = 0 Then
                                    .Ceiling = 999999
                                End If
                                If .Floor = 0 Then
                                    .Floor = 0.01
                                End If
                            End With
                            ' For gainer and loser types, a record is added only when Prev is
                            ' above 0 and Last differs from Chg, so Last 2.00 with Chg 2.00 is
                            ' dropped. Volume, value and swing types keep every parsed record.
                            If Me.m_MostActiveType = enumMostActiveType.MostActiveForeignGainer OrElse Me.m_MostActiveType = enumMostActiveType.MostActiveForeignLoser OrElse Me.m_MostActiveType = enumMostActiveType.MostActiveMainboardNoDWGainer OrElse Me.m_MostActiveType = enumMostActiveType.MostActiveMainboardNoDWLoser OrElse Me.m_MostActiveType = enumMostActiveType.MostActiveMainboardGainer OrElse Me.m_MostActiveType = enumMostActiveType.MostActiveMainboardLoser OrElse Me.m_MostActiveType = enumMostActiveType.MostActiveMAIGainer OrElse Me.m_MostActiveType = enumMostActiveType.MostActiveMAILoser Then
                                If oTop30Active.Prev > 0 AndAlso oTop30Active.Last <> oTop30Active.Chg Then
                                    oListTop30Actives.ListTop30Active.Add(oTop30Active)
                                End If
                            Else
                                oListTop30Actives.ListTop30Active.Add(oTop30Active)
                            End If
                        End If
                    Next
                    ' Text, sort and the sort lock are applied only when the first segment holds
                    ' text; otherwise the grid stays as ClearGridlist left it.
                    Call RefreshTextMatrix()
                    Call SetSortColumnByName()
                    Call SetNonSortColumn()
                End If
            End If
            PictureBox1.Refresh()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub WebServices_ReturnValueCompleted ", ex.Message)
        Finally
            ' Runs on success and on failure. The host events fire, bGetWs is released, controls
            ' are re-enabled, and SetPermissionControl runs last so its swing rule can disable
            ' btnOK again.
            RaiseEvent ItemChanged(m_MostActiveType)
            RaiseEvent LoadComplete("", "SET")
            bGetWs = True
            Call SetEnableControl(True)
            Call SetPermissionControl()
        End Try
    End Sub
    Private Sub wcTop30Active_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Sizes the columns from the measured widths when the control loads.
        Call ResizePictureBox()
    End Sub
    Private Sub wcTop30Active_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        Try
            ' Wheel scrolling on the control is passed to the grid.
            oGridlist.OnMouseWheel(sender, e)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub wcTop30Active_MouseWheel ", ex.Message)
        End Try
    End Sub
    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Dim nRow As Integer
        Dim nCol As Integer
        Dim strSymbol As String
        Try
            ' Acts only on points the grid's OnMouseDown accepts. Header row 0 and rows with an
            ' empty symbol raise nothing; otherwise the row's symbol and the clicked column index
            ' go to the host.
            If oGridlist.OnMouseDown(e.X, e.Y) Then
                strSymbol = ""
                nRow = 0
                nCol = 0
                nRow = oGridlist.RowSel
                nCol = oGridlist.ColSel
                If nRow = 0 Then
                    Exit Sub
                End If
                strSymbol = oGridlist.TextMatrix(nRow, QuoteField.Symbol)
                If strSymbol <> "" Then
                    RaiseEvent DoubleClickColumn(strSymbol, nCol)
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDoubleClick ", ex.Message)
        End Try
    End Sub
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseDown
        Dim Col As Byte
        Dim Row As Byte
        Try
            If oGridlist Is Nothing Then
                Exit Sub
            End If
            ' Ignored while a request is pending. The header row raises OpenWith(""). A right
            ' click raises it with the trimmed upper-case symbol, or "" on an empty row. A left
            ' click on a filled Symbol cell starts Drag with the symbol and its current text
            ' colour.
            If oGridlist.OnMouseDown(e.X, e.Y) Then
                If bGetWs Then
                    Row = oGridlist.RowSel
                    Col = oGridlist.ColSel
                    If Row = 0 Then
                        RaiseEvent OpenWith("")
                        Exit Sub
                    ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then
                        If oGridlist.TextMatrix(Row, QuoteField.Symbol) <> "" Then
                            RaiseEvent OpenWith(oGridlist.TextMatrix(Row, QuoteField.Symbol).Trim.ToUpper)
                        Else
                            RaiseEvent OpenWith("")
                        End If
                    ElseIf e.Button = System.Windows.Forms.MouseButtons.Left Then
                        If Col = QuoteField.Symbol AndAlso oGridlist.TextMatrix(Row, QuoteField.Symbol) <> "" Then
                            RaiseEvent Drag(oGridlist.TextMatrix(Row, QuoteField.Symbol), oGridlist.ForeColorMatrix(Row, QuoteField.Symbol))
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDown ", ex.Message)
        End Try
    End Sub
    Private Sub PictureBox1_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseClick
        ' After load, a click tells the host the control is active and gives PictureBox1 the
        ' focus.
        If bLoaded Then
            RaiseEvent Active()
            PictureBox.Focus()
        End If
    End Sub
    Private Sub lbSelect_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If bLoaded Then
            RaiseEvent Active()
        End If
    End Sub
    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.Resize
        Try
            ' Only repaints; column widths are not recomputed on resize.
            If bLoaded Then
                PictureBox1.Refresh()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_Resize ", ex.Message)
        End Try
    End Sub
    Private Sub oGridlist_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridlist.MouseLeave
        Try
            ' While a request is pending nothing changes. Otherwise the host tooltip is told to
            ' close (False), and the cursor becomes a hand over non-empty Last or Chg cells in
            ' data rows and the default arrow elsewhere.
            If bGetWs = False Then
                Return
            End If
            RaiseEvent MouseLeaveColumn(False)
            If Row >= 1 AndAlso Row <= byteRow Then
                If Col = QuoteField.Last OrElse Col = QuoteField.Chg Then
                    If oGridlist.TextMatrix(Row, Col) <> "" Then
                        PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
                        Exit Sub
                    End If
                End If
            End If
            PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridlist_MouseLeave ", ex.Message)
        End Try
    End Sub
    Private Sub oGridlist_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridlist.MouseOver
        Try
            If bGetWs = False Then
                Return
            End If
            ' Non-numeric cell text, such as a symbol or "N/A", goes to the host for a tooltip;
            ' numeric and empty cells send "". Formatted numbers like "1,234.00" count as numeric.
            If oGridlist.TextMatrix(Row, Col) <> "" AndAlso IsNumeric(oGridlist.TextMatrix(Row, Col)) = False Then
                RaiseEvent MouseOverColumn(oGridlist.TextMatrix(Row, Col).Trim)
            Else
                RaiseEvent MouseOverColumn("")
            End If
            ' Same cursor rule as oGridlist_MouseLeave.
            If Row >= 1 AndAlso Row <= byteRow Then
                If Col = QuoteField.Last OrElse Col = QuoteField.Chg Then
                    If oGridlist.TextMatrix(Row, Col) <> "" Then
                        PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
                        Exit Sub
                    End If
                End If
            End If
            PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridList_MouseOver ", ex.Message)
        End Try
    End Sub
    Private Sub cbAutoRefresh_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbAutoRefresh.CheckedChanged
        Try
            ' Keep-alive follows the check box, and the timer is restarted with ComboAutoRefresh's
            ' seconds even when the box is unchecked; Timer1_Tick checks the box itself.
            If bLoaded Then
                ComboAutoRefresh.Enabled = cbAutoRefresh.Checked
                WebServices.MyKeepAlive = cbAutoRefresh.Checked
                Call SetTimer(ComboAutoRefresh.Text)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub cbAutoRefresh_CheckedChanged ", ex.Message)
        End Try
    End Sub
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        Try
            ' Requests only while the box is checked and visible; GetWebServices drops the tick if
            ' a request is still pending.
            If cbAutoRefresh.Checked AndAlso cbAutoRefresh.Checked AndAlso cbAutoRefresh.Visible Then
                Call GetWebServices()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub Timer1_Tick ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The interval arrives in seconds, e.g. "30" becomes 30,000 ms. Text that does not convert to
    ''' Integer throws at the call site, inside the caller's Try. A value of 0 or less is rejected
    ''' by Timer.Interval and reported here after Enabled has been set.
    ''' </summary>
    Private Sub SetTimer(ByVal Interval As Integer)
        Try
            Timer1.Enabled = True
            Timer1.Interval = Interval * 1000
            Timer1.Start()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetTimer ", ex.Message)
        End Try
    End Sub
    Private Sub ComboAutoRefresh_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboAutoRefresh.SelectedIndexChanged
        Try
            Call SetTimer(ComboAutoRefresh.Text)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboAutoRefresh_SelectedIndexChanged ", ex.Message)
        End Try
    End Sub
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Try
            ' Active is raised even when the click is then ignored. It is ignored while a request
            ' is pending or no type is chosen.
            RaiseEvent Active()
            If bGetWs = False Or Me.ComboBox_Type.Text = "" Then
                Exit Sub
            End If
            Call GetWebServices()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("btnOK_Click ", ex.Message)
        End Try
    End Sub
    Private Sub ComboBox_Type_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox_Type.SelectedIndexChanged
        Try
            ' "Swing" under Disable disables btnOK and the four other groups enable it. Under
            ' Unseen, Swing never appears, since InitialComboSymbolType removed it; any other item
            ' leaves btnOK as it is.
            Select Case Me.ComboBox_Type.SelectedItem
                Case "Gainer", "Loser", "Volume", "Value"
                    SetEnablePermission(True)
                Case "Swing"
                    If DisplayAdvanceMode = enumPermission.Disable Then
                        SetEnablePermission(False)
                    Else
                        SetEnablePermission(True)
                    End If
            End Select
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboBox_Type_SelectedIndexChanged", ex.Message)
        End Try
    End Sub
End Class
