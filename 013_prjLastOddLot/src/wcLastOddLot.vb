' Displays trade records fetched from a SOAP web service in a paged grid that a StockGridList
' draws onto PictureBox1, and lets the host change colours, font and connection settings. The host
' sets URL, KeyAuth and any connection options, then calls LoadControl. LoadControl builds the
' header, measures the column titles and starts one asynchronous request. ws_ReturnValueCompleted
' parses the reply into oListOfSymbol, works out the page count and paints page 1. The paging
' buttons and the page box only repaint from that cached list, and btnRefresh fetches it again.
' Most failures are reported through the SendErrorMsg event instead of being thrown to the host.
Imports System.Net
Imports System.Web.Services
Imports System.Web.Services.Protocols

Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.EncryptCharacter


Public Class wcLastOddLot

#Region "Define Variables"
  ''' <summary>
  ''' Grid engine that draws onto PictureBox1. Row 1 is the header, so data rows start at 2. It is
  ''' declared WithEvents so that its MouseOver and MouseLeave events reach the handlers below.
  ''' </summary>
  Private WithEvents oGridlist As TorneRel.Libraries.StockGridView.StockGridList
  ''' <summary>
  ''' Generated service proxy. Its ReturnValueCompleted event carries the asynchronous reply that
  ''' ws_ReturnValueCompleted handles.
  ''' </summary>
  Private WithEvents ws As New TorneRel.Libraries.WebService.wsRef.Service()
  ''' <summary>
  ''' Column titles used only to measure the minimum column widths. Index 0 is left unused so that
  ''' indexes match grid column numbers 1 to 7.
  ''' </summary>
  Private arrTextColumn(7) As String
  ''' <summary>
  ''' Pixel widths measured from arrTextColumn with the current font. ReSizePictureBox never makes a
  ''' column narrower than this.
  ''' </summary>
  Private arrMinWidthColumn(7) As Double
  ''' <summary>
  ''' Column widths as percentages of the PictureBox width. Columns 1 to 7 add up to 100, and index
  ''' 0 is unused.
  ''' </summary>
  Private arrColWidth() As Double = {0, 13, 15, 13, 13, 13, 13, 20}
  Private arrColName() As String = {"", "Confirm No.", "Security", "Price", "Volume", "Value", "Ref No.", "Time"}
  ''' <summary>
  ''' Every record from the last reply. The grid shows only one page of it at a time.
  ''' </summary>
  Private oListOfSymbol As New List(Of clsSymbol)
  ''' <summary>
  ''' Becomes True at the end of LoadControl. Before that, property setters only store their values,
  ''' and LoadControl applies them.
  ''' </summary>
  Private bLoaded As Boolean
  ''' <summary>
  ''' Graphics for PictureBox1's window, created once in LoadControl. SetMinColumnWidth uses it to
  ''' measure text, and DrawCell uses it to repaint single cells.
  ''' </summary>
  Private gDC As Graphics
#End Region

#Region "WebService Variables"
  ''' <summary>
  ''' True while no request is outstanding. GetWebService clears it and the completion handler's
  ''' Finally sets it again, so refresh clicks cannot start overlapping requests.
  ''' </summary>
  Private bIsGetWs As Boolean = True
  Private intCurPage As Integer
  ''' <summary>
  ''' Records per page.
  ''' </summary>
  Private m_Rows As Integer = 30
  Private m_MaxPages As Integer = 1
  Private m_LastPage As Integer = 1
  Private strConnectError As String
#End Region

#Region "Property"
  Public Event EnableLoading()
  Public Event Disableloading()
  Public Event OpenWith(ByVal Symbol As String)
  Public Event MouseOverColumn(ByVal strColumn As String)
  Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
  Public Event Activated()
  Public Event Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
  Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
  Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
  Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
  Private m_URL As String = ""
  Private m_KeyAuth As String = "YOUR_KEY_AUTH"
  Private m_GridColor As Color = Color.DimGray
  Private m_FontSize As Integer = 10
  Private m_FontName As String = "Arial"
  Private m_BgColor As Color = Color.Black
  Private m_DateTimeColor As Color = Color.Gainsboro
  Private m_NormalColor As Color = Color.Yellow
  Private m_HeaderBgColor As Color = Color.RoyalBlue
  Private m_FontHeaderColor As Color = Color.White
  Private m_VolumeColor As Color = Color.Green
  Private m_ValueColor As Color = Color.Wheat
#End Region
  Private oEncryptDecrypt As New EncryptCharacter

#Region "Set/Get Properties"
  Public ReadOnly Property PictureBox() As PictureBox
    Get
      Return PictureBox1
    End Get
  End Property
  Public Property VolumeColor() As Color
    Get
      Return m_VolumeColor
    End Get
    Set(ByVal value As Color)
      If (m_VolumeColor <> value) Then
        m_VolumeColor = value
        If (bLoaded) Then
          SetFontColor()
          PictureBox1.Refresh()
        End If
      End If
    End Set
  End Property
  Public Property ValueColor() As Color
    Get
      Return m_ValueColor
    End Get
    Set(ByVal value As Color)
      If (m_ValueColor <> value) Then
        m_ValueColor = value
        If (bLoaded) Then
          SetFontColor()
          PictureBox1.Refresh()
        End If
      End If
    End Set
  End Property
  Public Property LastPage() As Integer
    Get
      Return (m_LastPage)
    End Get
    Set(ByVal value As Integer)
      m_LastPage = (value)
    End Set
  End Property

  Public Property MaxPages() As Integer
    Get
      ' A page count of 0 (an empty reply) is stored and returned as 1, so page text and bounds
      ' checks always see at least one page.
      If (m_MaxPages = 0) Then
        m_MaxPages = 1
      End If
      Return (m_MaxPages)
    End Get
    Set(ByVal value As Integer)
      m_MaxPages = value
    End Set
  End Property

  Public Property Rows() As Integer
    Get
      Return m_Rows
    End Get
    Set(ByVal value As Integer)
      m_Rows = value
    End Set
  End Property

  Public Property CurPage() As Integer
    Get
      Return (intCurPage)
    End Get
    Set(ByVal value As Integer)
      ' Values below zero are clamped to 0, and the value is stored as a whole number. PaintGrid
      ' treats 0 the same as page 1.
      If (intCurPage <> value) Then
        If (value <= 0) Then
          value = 0
        End If
        intCurPage = Format((value), "###0")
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
        If (bLoaded) Then
          SetFontHeaderColor()
        End If
      End If
    End Set
  End Property
  Public Property HeaderBgColor() As Color
    Get
      Return m_HeaderBgColor
    End Get
    Set(ByVal value As Color)
      If m_HeaderBgColor <> value Then
        m_HeaderBgColor = value
        If (bLoaded) Then
          SetHeaderBgColor()
        End If
      End If
    End Set
  End Property

  Public Property URL() As String
    Get
      Return m_URL
    End Get
    Set(ByVal value As String)
      m_URL = value
      ' Passed straight to the proxy, so the next request goes to the new address.
      ws.Url = m_URL
    End Set
  End Property
  Public WriteOnly Property SetIProxy() As WebProxy
    Set(value As WebProxy)
      ws.Proxy = value
    End Set
  End Property
  Public WriteOnly Property SetMyTimeOut() As Integer
    Set(value As Integer)
      If (ws IsNot Nothing) Then
        ws.Timeout = value
      End If
    End Set
  End Property
  Public WriteOnly Property SetMyKeepAlive() As Boolean
    Set(value As Boolean)
      If (ws IsNot Nothing) Then
        ws.MyKeepAlive = value
      End If
    End Set
  End Property
  Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
    Set(value As System.Web.Services.Protocols.SoapProtocolVersion)
      If (ws IsNot Nothing) Then
        ws.SoapVersion = value
      End If
    End Set
  End Property
  Public WriteOnly Property SetMyHttpVersion() As System.Version
    Set(value As System.Version)
      If (ws IsNot Nothing) Then
        ws.MyHttpVersion = value
      End If
    End Set
  End Property
  Public Property KeyAuth() As String
    Get
      Return m_KeyAuth
    End Get
    Set(ByVal value As String)
      m_KeyAuth = value
    End Set
  End Property

  Public Property GridColor() As Color
    Get
      Return m_GridColor
    End Get
    Set(ByVal value As Color)
      If (m_GridColor <> value) Then
        m_GridColor = value
        If (bLoaded) Then
          SetGridColor()
          PictureBox1.Refresh()
        End If
      End If
    End Set
  End Property

  Public Property NormalColor() As Color
    Get
      Return m_NormalColor
    End Get
    Set(ByVal value As Color)
      If (value <> m_NormalColor) Then
        m_NormalColor = value
        If (bLoaded) Then
          SetFontColor()
          PictureBox1.Refresh()
        End If
      End If
    End Set
  End Property

  Public Property Fontsize() As Integer
    Get
      Return (m_FontSize)
    End Get
    Set(ByVal value As Integer)
      ' A font change affects the measured title widths, so the minimums are measured again before
      ' the widths are reapplied.
      If (m_FontSize <> value) Then
        m_FontSize = value
        If (bLoaded) Then
          SetFont()
          SetMinColumnWidth()
          ReSizePictureBox()
          PictureBox1.Refresh()
        End If
      End If
    End Set
  End Property
  Public Property FontName() As String
    Get
      Return (m_FontName)
    End Get
    Set(ByVal value As String)
      If (value <> m_FontName) Then
        m_FontName = value
        If (bLoaded) Then
          SetFont()
          SetMinColumnWidth()
          ReSizePictureBox()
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
      If (m_BgColor <> value) Then
        m_BgColor = value
        If (bLoaded) Then
          SetBgColor()
          PictureBox1.Refresh()
        End If
      End If
    End Set
  End Property
  Public Property DateTimeColor() As Color
    Get
      Return m_DateTimeColor
    End Get
    Set(ByVal value As Color)
      If (m_DateTimeColor <> value) Then
        m_DateTimeColor = value
        If (bLoaded) Then
          SetFontColor()
          PictureBox1.Refresh()
        End If
      End If
    End Set
  End Property
#End Region
  ''' <summary>
  ''' Takes a date-time string made of a date and a time separated by a space. It reverses the order
  ''' of the three slash-separated date parts and, only if IsDate accepts the result, returns it as
  ''' dd/MM/yy followed by the original time part. An empty input or a date that fails IsDate gives
  ''' "". Input with no space or fewer than three date parts throws inside the Try, is reported
  ''' through SendErrorMsg, and also gives "".
  ''' </summary>
  Private Function NormalizationDate(ByVal strDateTime As String) As String
    Dim strDate, strTime As String
    Dim strDD, strMM, strYY As String
    Dim returnDate As String = ""
    Try
      If (strDateTime <> "") Then
        strDate = Split(strDateTime, " ")(0)
        strTime = Split(strDateTime, " ")(1)

        If (strDate <> "") Then
          strYY = (Split(strDate, "/")(2))
          strMM = (Split(strDate, "/")(0))
          strDD = (Split(strDate, "/")(1))
          strDate = strYY & "/" & strDD & "/" & strMM

          If (IsDate(strDate)) Then
            returnDate = CDate(strDate).ToString("dd/MM/yy") & " " & strTime
          End If
        End If
      End If
    Catch ex As Exception
      RaiseEvent SendErrorMsg("Function NormalizationDate ", ex.Message)
    End Try
    Return returnDate
  End Function

  ''' <summary>
  ''' Repaints only header cells whose colour actually changes, drawing each one through gDC without
  ''' a full refresh.
  ''' </summary>
  Private Sub SetHeaderBgColor()
    Try
      For i As Integer = 1 To arrColName.Length - 1
        RefreshBgColor(1, i, m_HeaderBgColor)
      Next
    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub SetHeaderBgColor ", ex.Message)
    End Try
  End Sub

  Private Sub SetFontHeaderColor()
    Try
      lblPage.ForeColor = m_FontHeaderColor
      lblPageNumber.ForeColor = m_FontHeaderColor
      For i As Integer = 1 To arrColName.Length - 1
        RefreshFontColor(1, i, m_FontHeaderColor)
      Next
    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub SetFontHeaderColor ", ex.Message)
    End Try
  End Sub

#Region "Set/Get Properties"

  Private Sub SetGridColor()
    Try
      ' Turns on the outer border and the column borders so that the chosen grid colour is visible
      ' on both.
      oGridlist.Border = True
      oGridlist.BorderColor = m_GridColor
      oGridlist.ColumnBorder = True
      oGridlist.ColumnBorderColor = m_GridColor
    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub SetGridColor ", ex.Message)
    End Try
  End Sub

  Private Sub SetFont()
    oGridlist.FontSize = (m_FontSize)
    oGridlist.FontName = m_FontName
  End Sub

  Private Sub SetBgColor()
    ' Button text is given the background colour, and the buttons keep the fixed back colour from
    ' SetControlColor.
    btnGo.ForeColor = m_BgColor
    btnLast.ForeColor = m_BgColor
    btnFirst.ForeColor = m_BgColor
    btnNext.ForeColor = m_BgColor
    btnPrev.ForeColor = m_BgColor
    btnRefresh.ForeColor = m_BgColor
    Me.BackColor = m_BgColor
    oGridlist.BackColor = m_BgColor
  End Sub
#End Region

  Public Sub New()
    MyBase.New()
    InitializeComponent()

    ' Created after InitializeComponent. Assigning to the WithEvents field attaches the grid's
    ' event handlers.
    Me.oGridlist = New TorneRel.Libraries.StockGridView.StockGridList()
  End Sub

  ''' <summary>
  ''' Must run before SetMinColumnWidth, which measures these titles.
  ''' </summary>
  Private Sub SetArrayTextColWidth()
    Try
      arrTextColumn(0) = ""
      arrTextColumn(1) = "Confirm No."
      arrTextColumn(2) = "Security"
      arrTextColumn(3) = "Price"
      arrTextColumn(4) = "Volume"
      arrTextColumn(5) = "Value"
      arrTextColumn(6) = "Ref No."
      arrTextColumn(7) = "Time"

    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub SetArrayTextColWidth", ex.Message)
    End Try
  End Sub
  Private Sub DrawHeadTable()
    Try
      For i As Integer = 1 To arrColName.Length - 1
        ' Each width is the column's percentage of the current PictureBox width. For example, at
        ' 600 px the Time column gets 20 * 600 / 100 = 120 px. ReSizePictureBox later raises it to
        ' the measured minimum if needed.
        oGridlist.AddColumn(arrColName(i), CInt(Math.Round((arrColWidth(i) * PictureBox1.Width) / 100)))
        ' Column 2 (Security) is non-sortable, the last column (Time) sorts as text, and the rest
        ' sort by value. Sorting is then turned off below through CanSortByColumn.
        If (i = 2) Then
          oGridlist.InitialEditColumn(arrColName(i), Math.Round((arrColWidth(i) * PictureBox1.Width) / 100), StockGridList.TypeColumnSort.NonSortColumn)
        ElseIf (i = arrColName.Length - 1) Then
          oGridlist.InitialEditColumn(arrColName(i), Math.Round((arrColWidth(i) * PictureBox1.Width) / 100), StockGridList.TypeColumnSort.StringColumnSort)
        Else
          oGridlist.InitialEditColumn(arrColName(i), Math.Round((arrColWidth(i) * PictureBox1.Width) / 100), StockGridList.TypeColumnSort.ValueColumnSort)
        End If
      Next
      oGridlist.CanSortByColumn = False
      oGridlist.ColumnBorder3D = System.Windows.Forms.Border3DStyle.Adjust
      oGridlist.CanSwapColumn = False
      oGridlist.CanResizeColumn = False
      oGridlist.CanSelectionRow = False
      oGridlist.ColumnHeaderVisible = True
      oGridlist.PictureBox = PictureBox1
      ' Data rows start at row 2, under the header row.
      oGridlist.StepFirstRow = 2
      oGridlist.AutoScrollBar = True
      SetHeaderTable()
    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub DrawHeadTable", ex.Message)
    End Try
  End Sub
  Private Sub SetHeaderTable()
    Try
      For i As Integer = 1 To arrColName.Length - 1
        oGridlist.FontBoldMatrix(1, i) = True
        oGridlist.TextAlignMatrix(1, i) = StockGridList.TextAlign.CenterTextAlign
        oGridlist.BackColorMatrix(1, i) = m_HeaderBgColor
        oGridlist.ForeColorMatrix(1, i) = m_FontHeaderColor
      Next
    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub SetHeaderTable", ex.Message)
    End Try
  End Sub

  Private Sub SetControlColor()
    Try
      lblPage.ForeColor = m_FontHeaderColor
      lblPageNumber.ForeColor = m_FontHeaderColor
      ' The paging buttons get one fixed back colour, given as an HTML colour code, whatever
      ' colour properties the host sets.
      btnFirst.BackColor = System.Drawing.ColorTranslator.FromHtml("#D4D0C8")
      btnPrev.BackColor = System.Drawing.ColorTranslator.FromHtml("#D4D0C8")
      btnNext.BackColor = System.Drawing.ColorTranslator.FromHtml("#D4D0C8")
      btnLast.BackColor = System.Drawing.ColorTranslator.FromHtml("#D4D0C8")
      btnGo.BackColor = System.Drawing.ColorTranslator.FromHtml("#D4D0C8")
      btnRefresh.BackColor = System.Drawing.ColorTranslator.FromHtml("#D4D0C8")

    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub SetControlColor", ex.Message)
    End Try
  End Sub
  ''' <summary>
  ''' Runs only once, and its order matters. gDC must exist before any measuring or cell drawing,
  ''' the grid columns must exist before colours and fonts are applied, and the titles must be
  ''' filled before SetMinColumnWidth measures them. bLoaded is set in Finally, so even after a
  ''' failure later property changes repaint directly.
  ''' </summary>
  Public Sub LoadControl()
    Try
      If (Not bLoaded) Then
        gDC = System.Drawing.Graphics.FromHwnd(PictureBox1.Handle)
        SetControlColor()
        DrawHeadTable()
        SetArrayTextColWidth()
        SetGridColor()
        SetFont()
        SetBgColor()
        SetMinColumnWidth()
        GetWebService()
      End If
    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub Page Load", ex.Message)
    Finally
      PictureBox1.Refresh()
      bLoaded = True
    End Try
  End Sub

  Private Sub SetMinColumnWidth()
    Try
      Dim size As New SizeF
      ' A new Font is built from the current name and size for each measurement and disposed
      ' afterwards. The widths stored are rounded pixels.
      Using m_Font As New Font(m_FontName, m_FontSize)

      For i As Integer = 1 To arrTextColumn.Length - 1
        size = gDC.MeasureString(arrTextColumn(i), m_Font)
        arrMinWidthColumn(i) = Math.Round(size.Width)
      Next
      End Using
    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub SetMinColumnWidth", ex.Message)
    End Try
  End Sub
  Private Sub SetPageNumber()
    Try
      ' A LastPage of 0 is shown as "/ 1", so an empty list reads, for example, "Page 1 / 1".
      If (LastPage <> 0) Then
        lblPageNumber.Text = "Page " & CStr(CurPage) & " / " & CStr(LastPage)
      Else
        lblPageNumber.Text = "Page " & CStr(CurPage) & " / 1"
      End If
    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub SetPageNumber", ex.Message)
    End Try
  End Sub

#Region "Paint/Refresh Data"

  ''' <summary>
  ''' Colours every data row from 2 to the grid's row count. Columns 1, 2, 3 and 6 use NormalColor,
  ''' 4 uses VolumeColor, 5 uses ValueColor and 7 uses DateTimeColor. It runs after each page is
  ''' painted and whenever one of those colours changes.
  ''' </summary>
  Private Sub SetFontColor()
    Try
      For i As Integer = 2 To (oGridlist.Rows)
        oGridlist.ForeColorMatrix(i, 1) = m_NormalColor
        oGridlist.ForeColorMatrix(i, 2) = m_NormalColor
        oGridlist.ForeColorMatrix(i, 3) = m_NormalColor
        oGridlist.ForeColorMatrix(i, 4) = m_VolumeColor
        oGridlist.ForeColorMatrix(i, 5) = m_ValueColor
        oGridlist.ForeColorMatrix(i, 6) = m_NormalColor
        oGridlist.ForeColorMatrix(i, 7) = m_DateTimeColor
      Next
    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub SetFontColor", ex.Message)
    End Try
  End Sub
  Private Sub RefreshFontColor(ByVal Row As Integer, ByVal Col As Integer, ByVal Color As System.Drawing.Color)
    Try
      ' Redraws a cell only when its colour really changes, which avoids needless drawing.
      If (oGridlist.ForeColorMatrix(Row, Col) <> Color) Then
        oGridlist.ForeColorMatrix(Row, Col) = Color
        oGridlist.DrawCell(Row, Col, gDC)
      End If
    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub RefreshFontColor", ex.Message)
    End Try
  End Sub
  Private Sub RefreshBgColor(ByVal Row As Integer, ByVal Col As Integer, ByVal Color As System.Drawing.Color)
    Try
      If (oGridlist.BackColorMatrix(Row, Col) <> Color) Then
        oGridlist.BackColorMatrix(Row, Col) = Color
        oGridlist.DrawCell(Row, Col, gDC)
      End If
    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub RefreshBgColor", ex.Message)
    End Try
  End Sub
  ''' <summary>
  ''' Starts at most one request at a time. While it is pending, the paging buttons, Go, the page
  ''' box and Refresh are disabled. The completion handler enables Go, the page box and Refresh
  ''' again, and CheckDisableButton decides the paging buttons.
  ''' </summary>
  Private Sub GetWebService()
    Try
      If (bIsGetWs) Then
        bIsGetWs = False
        RaiseEvent EnableLoading()
        RaiseEvent StartGetWs("", "SET")
        ws.ReturnValueAsync(m_KeyAuth, "026", "")
        btnFirst.Enabled = False
        btnPrev.Enabled = False
        btnNext.Enabled = False
        btnLast.Enabled = False
        btnGo.Enabled = False
        txtPage.Enabled = False
        btnRefresh.Enabled = False
      End If
    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub GetWebService", ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Fills the grid with one page of oListOfSymbol, starting at index Rows * (CurPage - 1). For
  ''' example, with 30 rows, page 2 shows indexes 30 to 59. A short last page simply stops at the
  ''' end of the list. Grid row k counts from 2 separately from the list index.
  ''' </summary>
  Private Sub PaintGrid()
    Try
      Dim k As Integer = 2 'Start row

      Dim intStart As Integer = 0
      Dim oSymbol As clsSymbol = Nothing
      If CurPage <> 0 Then
        intStart = Rows * (CurPage - 1)
      End If

      If (oListOfSymbol IsNot Nothing AndAlso oListOfSymbol.Count > 0) Then

        For i As Integer = intStart To intStart + Rows - 1
          If i < oListOfSymbol.Count Then
            oSymbol = oListOfSymbol(i)
            With oSymbol
              oGridlist.AddItem("")
              oGridlist.TextAlignMatrix(k, 1) = StockGridList.TextAlign.CenterTextAlign
              oGridlist.TextAlignMatrix(k, 2) = StockGridList.TextAlign.LeftTextAlign
              oGridlist.TextAlignMatrix(k, 3) = StockGridList.TextAlign.RightTextAlign
              oGridlist.TextAlignMatrix(k, 4) = StockGridList.TextAlign.RightTextAlign
              oGridlist.TextAlignMatrix(k, 5) = StockGridList.TextAlign.RightTextAlign
              oGridlist.TextAlignMatrix(k, 6) = StockGridList.TextAlign.RightTextAlign
              oGridlist.TextAlignMatrix(k, 7) = StockGridList.TextAlign.RightTextAlign

              ' Price is shown with two decimals and value with three, both with thousands
              ' separators. Volume is shown as a grouped whole number.
              oGridlist.FormatStringMatrix(k, 3) = "#,##0.00"
              oGridlist.FormatStringMatrix(k, 4) = "#,##0"
              oGridlist.FormatStringMatrix(k, 5) = "#,##0.000"

              oGridlist.TextMatrix(k, 1) = .ConfirmNo
              oGridlist.TextMatrix(k, 2) = .Security
              oGridlist.TextMatrix(k, 3) = .Price
              oGridlist.TextMatrix(k, 4) = .Volume
              oGridlist.TextMatrix(k, 5) = .Value
              oGridlist.TextMatrix(k, 6) = .RefNo
              oGridlist.TextMatrix(k, 7) = .Time
            End With
            k = k + 1
          End If
        Next

      Else

        ' An empty list still gets one data row, merged across the columns, reading "No
        ' Information".
        oGridlist.AddItem("")
        oGridlist.MergeColumnMatrix(2, 1) = 6
        oGridlist.TextMatrix(2, 1) = "No Information"
        oGridlist.FontBoldMatrix(2, 1) = True
      End If
      SetPageNumber()
      SetFontColor()
      CheckDisableButton()

    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub PaintGrid", ex.Message)
    End Try
  End Sub

#End Region

#Region "หน้าทั้งหมด"
  ''' <summary>
  ''' Accepts a whole number from 1 to MaxPages, and also a number whose fraction is zero, such as
  ''' "3." or "3.0", which is treated as 3. A number out of range names the page in the alert.
  ''' Non-numeric text or a non-zero fraction such as "2.5" gets the integer-only alert. Both alerts
  ''' return focus to the page box.
  ''' </summary>
  Private Sub CheckInputPageProcess()
    Try
      If (IsNumeric(txtPage.Text) AndAlso InStr(txtPage.Text, ".") < 1) Then
        ' The text is compared with numbers through late-bound conversion, so "12" is compared as
        ' 12, not as a string.
        If (txtPage.Text <= MaxPages AndAlso txtPage.Text > 0) Then
          CurPage = txtPage.Text
          ChangeCurrentPage()
          txtPage.Text = CStr(CurPage)
        Else
          MsgBox("Page number '" & CStr(CDbl(txtPage.Text)) & "' dose not exist. Please fill page number again.", MsgBoxStyle.Exclamation, "Alert Warning")
          txtPage.Focus()
        End If
      Else
        Dim bIsRightPage As Boolean = False
        If (IsNumeric(txtPage.Text)) Then
          Dim strCompare As String
          strCompare = Split(txtPage.Text, ".")(1)
          If (strCompare = "") Then strCompare = 0
          If (IsNumeric(strCompare)) Then
            If (CDbl(strCompare) = 0) Then
              bIsRightPage = True
              If (txtPage.Text <= MaxPages AndAlso txtPage.Text > 0) Then
                CurPage = txtPage.Text
                ChangeCurrentPage()
                txtPage.Text = CStr(CurPage)
              Else
                MsgBox("Page number '" & CStr(CDbl(Split(txtPage.Text, ".")(0))) & "' dose not exist. Please fill page number again.", MsgBoxStyle.Exclamation, "Alert Warning")
                txtPage.Focus()
              End If
            End If
          End If
        End If
        If (Not bIsRightPage) Then
          MsgBox("Page number is not valid (Integer only). Please fill page number again.", MsgBoxStyle.Exclamation, "Alert Warning")
          txtPage.Focus()
        End If
      End If
    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub CheckInputPageProcess", ex.Message)
    End Try
  End Sub
  Private Sub RemoveRows()
    Try
      ' Clears the data rows, undoes any sort and applies the header styling again, leaving only
      ' row 1 before PaintGrid adds a page.
      oGridlist.RemoveAllItem()
      oGridlist.UnSorted()
      SetHeaderTable()
      oGridlist.SetDefaultScrollBar()
    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub RemoveRows", ex.Message)
    End Try
  End Sub
  ''' <summary>
  ''' The page is redrawn by clearing and repainting from the cached list, so no new request is
  ''' sent. Errors from the scrollbar reset and the refresh are ignored.
  ''' </summary>
  Private Sub ChangeCurrentPage()
    RemoveRows()
    PaintGrid()
    Try
      oGridlist.SetDefaultScrollBar()
      PictureBox1.Refresh()
    Catch ex As Exception
    End Try
  End Sub
  ''' <summary>
  ''' Applies each column's percentage width, raised to that column's measured title width when the
  ''' percentage gives less. For example, at 600 px Confirm No. gets 78 px, but if its title
  ''' measures 85 px the column is set to 85.
  ''' </summary>
  Private Sub ReSizePictureBox()
    Try
      Dim dPercentWidth As Double = 0
      For i As Integer = 1 To arrColWidth.Length - 1
        dPercentWidth = Math.Round((arrColWidth(i) * PictureBox1.Width) / 100)
        ' Column i is compared with the minimum stored at i.
        If (dPercentWidth < arrMinWidthColumn(i)) Then
          dPercentWidth = arrMinWidthColumn(i)
        End If
        oGridlist.ColumnWidth(i) = (CInt(dPercentWidth))
      Next
    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub ReSizePictureBox", ex.Message)
    End Try
  End Sub
  Private Sub CheckDisableButton()
    Try
      ' With zero or one page, all four paging buttons are off. On the last page only First and
      ' Prev stay on, on page 1 only Next and Last, and on pages in between all four. Go, the page
      ' box and Refresh are left as they are.
      If (LastPage = 1 OrElse LastPage = 0) Then
        btnFirst.Enabled = False
        btnPrev.Enabled = False
        btnNext.Enabled = False
        btnLast.Enabled = False
      ElseIf (CurPage = LastPage) Then
        btnFirst.Enabled = True
        btnPrev.Enabled = True
        btnNext.Enabled = False
        btnLast.Enabled = False
      ElseIf (CurPage = 1) Then
        btnFirst.Enabled = False
        btnPrev.Enabled = False
        btnNext.Enabled = True
        btnLast.Enabled = True
      ElseIf (CurPage < LastPage AndAlso CurPage > 1) Then
        btnFirst.Enabled = True
        btnPrev.Enabled = True
        btnNext.Enabled = True
        btnLast.Enabled = True
      End If
    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub CheckDisableButton", ex.Message)
    End Try
  End Sub
  ''' <summary>
  ''' Resets to page 1 and rounds the page count up. For example, 65 records at 30 rows gives
  ''' Ceiling(2.17) = 3 pages. An empty list gives 0, which the MaxPages getter turns into 1 before
  ''' it is copied to LastPage.
  ''' </summary>
  Private Sub CalculatePageNumber()
    Try
      CurPage = 1
      MaxPages = Math.Ceiling(oListOfSymbol.Count / Rows)
      LastPage = MaxPages
    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub CalculatePageNumber", ex.Message)
    End Try
  End Sub
#End Region
  Private Sub wcLastOddLot_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
  End Sub
  ''' <summary>
  ''' Raises Activated on any press. A hit on a data row raises OpenWith with that row's Security
  ''' text trimmed and upper-cased, and a press that hits no data row raises OpenWith with "". Drag
  ''' is raised only when the Security cell itself is pressed, and it carries that cell's current
  ''' text colour.
  ''' </summary>
  Private Sub Handler_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown, lblPageNumber.MouseDown, btnPrev.MouseDown, btnNext.MouseDown, btnLast.MouseDown, btnFirst.MouseDown
    Dim row As Integer
    Dim col As Integer
    RaiseEvent Activated()
    Try
      If (oGridlist.OnMouseDown(e.X, e.Y)) Then
        row = oGridlist.RowSel
        col = oGridlist.ColSel
        If (row <> 0 AndAlso oGridlist.TextMatrix(row, 2) <> "") Then
          RaiseEvent OpenWith(oGridlist.TextMatrix(row, 2).Trim.ToUpper)
        Else
          RaiseEvent OpenWith("")
        End If
        If (row <> 0 AndAlso col = 2 AndAlso oGridlist.TextMatrix(row, col) <> "") Then
          RaiseEvent Drag(oGridlist.TextMatrix(row, col), oGridlist.ForeColorMatrix(row, col))
        End If
      End If
    Catch ex As Exception

    End Try
  End Sub

  Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
    Try
      Dim arrReturnData() As String = Nothing
      Dim strReturnData As String = ""
      ' If reading Result fails, the exception message is used as the reply text, so a failed call
      ' goes through the same text checks below.
      Try
        strReturnData = e.Result
      Catch ex As Exception
        strReturnData = ex.Message
      End Try
      oListOfSymbol.Clear()
      ' Any reply containing "error", in any case, is not parsed and leaves the list empty.
      If (InStr(strReturnData.ToLower, "error") <= 0) Then
        ' InStr is 1-based, so "> 1" needs both ";" and ":" to appear after the first character. A
        ' reply with no ";" at all leaves the list empty.
        If strReturnData <> "" AndAlso InStr(strReturnData, ";") > 1 AndAlso InStr(strReturnData, ":") > 1 AndAlso InStr(strReturnData.ToLower, "error") <= 0 Then
          ' Records are separated by "|" and their fields by ";". Each record must have at least
          ' seven fields in the order ConfirmNo, Security, Price, Volume, Value, RefNo and Time. A
          ' shorter record throws and is reported, and the records parsed before it stay in the
          ' list.
          arrReturnData = strReturnData.Split("|")
          Dim arrValue() As String = Nothing
          If arrReturnData.Length > 0 Then
            For i As Integer = 0 To arrReturnData.Length - 1
              Dim Symbol As clsSymbol = New clsSymbol
              arrValue = arrReturnData(i).Split(";")
              With Symbol
                .ConfirmNo = (arrValue(0))
                ' The security field arrives encoded and is decoded before it is stored and shown.
                .Security = (oEncryptDecrypt.Decode(arrValue(1)))
                .Price = (arrValue(2))
                .Volume = (arrValue(3))
                .Value = (arrValue(4))
                .RefNo = (arrValue(5))
                .Time = (NormalizationDate(arrValue(6)))
              End With
              oListOfSymbol.Add(Symbol)
            Next
            strConnectError = ""
          Else
            strConnectError = "No Information"
          End If
        End If
      Else
        strConnectError = "Connection fail try agian."
      End If
      ' Paging is recalculated and page 1 painted even when the list is empty, which shows the "No
      ' Information" row.
      CalculatePageNumber()
      PaintGrid()
    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub webservice_ReturnValueCompleted", ex.Message)
    Finally
      bIsGetWs = True
      RaiseEvent LoadComplete("", "SET")
      RaiseEvent Disableloading()
      ' Runs the resize handler directly so that the column widths are reapplied and the picture
      ' box repainted once the data is in place.
      PictureBox1_Resize(PictureBox1, Nothing)
      btnGo.Enabled = True
      txtPage.Enabled = True
      btnRefresh.Enabled = True
    End Try
  End Sub

  Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
    Try
      ' There is no bounds check here. CheckDisableButton turns Next off on the last page and Prev
      ' off on page 1, and the CurPage setter clamps negative values to 0.
      CurPage = CurPage + 1
      ChangeCurrentPage()
    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub btnNext_Click", ex.Message)
    End Try
  End Sub

  Private Sub btnFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFirst.Click
    Try
      CurPage = 1
      ChangeCurrentPage()
    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub btnFirst_Click", ex.Message)
    End Try
  End Sub

  Private Sub btnLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLast.Click
    Try
      ' Jumps to the page count, which is never below 1.
      CurPage = MaxPages
      ChangeCurrentPage()
    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub btnLast_Click", ex.Message)
    End Try
  End Sub

  Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrev.Click
    Try
      CurPage = CurPage - 1
      ChangeCurrentPage()
    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub btnPrev_Click", ex.Message)
    End Try
  End Sub

  Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.Resize
    Try
      If (bLoaded) Then
        ' Widths are applied, the titles measured again, and the widths applied once more using
        ' the new minimums.
        ReSizePictureBox()
        SetMinColumnWidth()
        ReSizePictureBox()
        PictureBox1.Refresh()
      End If
    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub PictureBox1_Resize", ex.Message)
    End Try
  End Sub

  Private Sub btnGo_Click(sender As System.Object, e As System.EventArgs) Handles btnGo.Click
    CheckInputPageProcess()
  End Sub

  Private Sub txtPage_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtPage.KeyDown
    If (e.KeyCode = Keys.Enter) Then
      CheckInputPageProcess()
    End If
  End Sub

  Private Sub txtPage_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles txtPage.MouseClick
    txtPage.Focus()
  End Sub

  Private Sub btnRefresh_Click(sender As System.Object, e As System.EventArgs) Handles btnRefresh.Click
    ' Only while idle and after LoadControl, so a refresh cannot start a second request or run
    ' before the grid exists.
    If (bIsGetWs AndAlso bLoaded) Then
      txtPage.Text = ""
      RemoveRows()
      GetWebService()
    End If
  End Sub

  Private Sub oGridlist_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridlist.MouseLeave
    Try
      RaiseEvent MouseLeaveColumn(False)
    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub oGridlist_MouseLeave", ex.Message)
    End Try
  End Sub

  Private Sub oGridlist_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridlist.MouseOver
    Try
      ' Only header cells with non-numeric text report their title, and every other cell reports
      ' "", so the host can hide a column tooltip.
      If (Row = 1 AndAlso oGridlist.TextMatrix(Row, Col) <> "" AndAlso (Not IsNumeric(oGridlist.TextMatrix(Row, Col)))) Then
        RaiseEvent MouseOverColumn(oGridlist.TextMatrix(Row, Col))
      Else
        RaiseEvent MouseOverColumn("")
      End If
    Catch ex As Exception
      RaiseEvent SendErrorMsg("Sub oGridlist_MouseOver", ex.Message)
    End Try
  End Sub

  Private Sub wcLastOddLot_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
    Try
      ' Wheel scrolling over the control is passed on to the grid's own scroll handling.
      oGridlist.OnMouseWheel(sender, e)
    Catch ex As Exception

    End Try
  End Sub

End Class
