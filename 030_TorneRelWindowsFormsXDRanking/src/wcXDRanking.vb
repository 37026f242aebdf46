' A user control that fetches a dividend ranking from a SOAP web service and draws it as a table
' on a PictureBox through a StockGridList. LoadControl runs once. It measures the fonts, builds
' the header columns, applies the colours and then starts an asynchronous request. The completion
' handler parses the reply into the shared mdlMains.oSymbols dictionary and calls AddDataToGrid to
' fill the rows. The bGetSmartWS flag is false while a request is pending and true once results
' are shown; the mouse handlers only act when it is true. Property setters only store values until
' bLoaded is true; after that they push the change into the grid and repaint.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebService.wsRef
Imports System.Web.Services.Protocols

Public Class wcXDRanking
    ' [+] PART WcXDRanking Property Variables
    Dim arrColName() As String = {"Blank", "Symbol", "Prev", _
                                    "Dividend(Baht/Share)", "%Dividend", _
                                    "XD-Date", "AvgVal5(M฿)"}
    ''' <summary>
    ''' Starting widths, parallel to arrColName. CalHeadTableColWidth overwrites entries 1 to 6 from
    ''' measured text before the columns are created, so these numbers only survive if that
    ''' measurement fails.
    ''' </summary>
    Dim arrColWidth() As Double = {0, 16, 15, _
                                    22, 17, _
                                    14, 16}

    ''' <summary>
    ''' The caption whose measured width, without padding, becomes the floor for every column width.
    ''' </summary>
    Dim strMinTextCol As String = "%Dividend"
    ''' <summary>
    ''' Stays 0 until SetMinColWidth runs, so that call has to come before DrawHeadTable or no floor
    ''' is applied.
    ''' </summary>
    Dim dblMinWidthCol As Double
    ''' <summary>
    ''' False from the moment a request is sent until its completion handler finishes. The mouse
    ''' handlers and the %Dividend header highlight check it so they stay inactive while the table
    ''' is empty or reloading.
    ''' </summary>
    Dim bGetSmartWS As Boolean
    ' [+] IPropWcXDRanking Property Variables
    Dim oBgColor As Color
    Dim oGridColor As Color
    Dim oHeaderBgColor As Color
    Dim oFontHeaderColor As Color
    Dim intFontSize As Integer
    Dim strFontName As String
    Dim strKeyAuth As String
    Dim strUrl As String
    ' [+] IPropPriceBoard Property Variables
    Dim oPrevColor As Color
    Dim oValueColor As Color
    Dim oDateTimeColor As Color
    Dim oAvgColor As Color
    Dim oHeaderSortColor As Color
    Dim oNormalColor As Color
    Dim strAvgVal5 As String
    Dim oTextBoxBgColor As Color
    Dim oToolStripBgColor As Color
    Dim oToolStripRenderMode As ToolStripRenderMode
    Dim oFontColorToolStrip As Color
    Dim oFontTextBoxColor As Color
    Dim oSortBgColor As Color
    ''' <summary>
    ''' WithEvents lets the MouseOver and MouseLeave handlers below bind to the grid. The
    ''' constructor creates it if it is still Nothing.
    ''' </summary>
    Dim WithEvents oGridList As StockGridList
    ''' <summary>
    ''' The SOAP proxy. Its ReturnValueCompleted event delivers the reply that fills the table.
    ''' </summary>
    Dim WithEvents ws As Service
    ''' <summary>
    ''' Set in LoadControl's Finally block even when a step failed. Until then, the property setters
    ''' only store values and do not touch the grid.
    ''' </summary>
    Public bLoaded As Boolean


    ''' <summary>
    ''' เมื่อเกิด Error ให้ Raise Event นี้ขึ้น
    ''' </summary>
    ''' <param name="strMethod">ชื่อ Method ที่ Error</param>
    ''' <param name="strErrorMsg">ข้อความที่บอกว่า Error อะไร</param>
    ''' <remarks></remarks>
    Public Event SendErrorMsg(ByVal strMethod As String, ByVal strErrorMsg As String)
    ''' <summary>
    ''' เมื่อ User คลิ๊กที่ Control ให้ Raise Event นี้ขึ้น
    ''' </summary>
    ''' <remarks></remarks>
    Public Event Activated()
    ''' <summary>
    ''' Raised on a left click on a Symbol cell in a data row, carrying the cell text and its
    ''' current fore colour.
    ''' </summary>
    Public Event Drag(ByVal Symbol As String, ByVal Color As Color)
    ''' <summary>
    ''' Raised on a right click. It carries the clicked row's symbol, or an empty string when the
    ''' click is not on a data row.
    ''' </summary>
    Public Event OpenWith(ByVal Symbol As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    ''' <summary>
    ''' Raised with empty arguments when a request starts. LoadComplete is raised the same way when
    ''' the reply has been handled, successful or not.
    ''' </summary>
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    ''' <summary>
    ''' Raised from the AvgVal5 setter after load, with the stored value rather than the formatted
    ''' text shown in the box.
    ''' </summary>
    Public Event ItemChange(ByVal strAvgVal5 As String)
    Public Event EnableLoading()
    Public Event DisableLoading()
    ' [+] PART WcXDRanking Property
    Public Property SortBgColor() As Color
        Get
            Return oSortBgColor
        End Get
        Set(ByVal value As Color)
            If Not Me.oSortBgColor = value Then
                oSortBgColor = value
                If bLoaded Then
                    If Not oGridList Is Nothing Then
                        ' Only the header cell of the %Dividend column is recoloured. That cell
                        ' marks the ranking column.
                        oGridList.BackColorMatrix(1, RankingColumn.PDividend) = Me.oSortBgColor
                    End If
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property FontTextBoxColor() As Color
        Get
            Return oFontTextBoxColor
        End Get
        Set(ByVal value As Color)
            If Not Me.oFontTextBoxColor = value Then
                Me.oFontTextBoxColor = value
                If bLoaded Then
                    ' One call reapplies every toolbar and text box colour together with the
                    ' render mode, so any of these properties can be changed alone.
                    Call SetThemesColor()
                End If
            End If
        End Set
    End Property
    Public Property FontColorToolStrip() As Color
        Get
            Return oFontColorToolStrip
        End Get
        Set(ByVal value As Color)
            If Not Me.oFontColorToolStrip = value Then
                Me.oFontColorToolStrip = value
                If bLoaded Then
                    Call SetThemesColor()
                End If
            End If
        End Set
    End Property
    Public Property ToolStripRenderMode() As ToolStripRenderMode
        Get
            Return oToolStripRenderMode
        End Get
        Set(ByVal value As ToolStripRenderMode)
            If Not Me.oToolStripRenderMode = value Then
                Me.oToolStripRenderMode = value
                If bLoaded Then
                    Call SetThemesColor()
                End If
            End If
        End Set
    End Property
    Public Property ToolStripBgColor() As Color
        Get
            Return oToolStripBgColor
        End Get
        Set(ByVal value As Color)
            If Not Me.oToolStripBgColor = value Then
                Me.oToolStripBgColor = value
                If bLoaded Then
                    Call SetThemesColor()
                End If
            End If
        End Set
    End Property
    Public Property TextBoxBgColor() As Color
        Get
            Return oTextBoxBgColor
        End Get
        Set(ByVal value As Color)
            If Not Me.oTextBoxBgColor = value Then
                Me.oTextBoxBgColor = value
                If bLoaded Then
                    Call SetThemesColor()
                End If
            End If
        End Set
    End Property
    Public Property ToolStrip() As ToolStrip
        Get
            Return Me.tsMain
        End Get
        Set(ByVal value As ToolStrip)
            ' Replacing a WithEvents control moves its Handles bindings (for example tsMain.Click)
            ' to the new object. The theme colours are not reapplied until SetThemesColor runs
            ' again.
            Me.tsMain = value
        End Set
    End Property
    Public Property ToolStripTextBox() As ToolStripTextBox
        Get
            Return Me.tstxtAvgVal5
        End Get
        Set(ByVal value As ToolStripTextBox)
            Me.tstxtAvgVal5 = value
        End Set
    End Property
    ''' <summary>
    ''' ใส่ PictureBox ของตัว Control Parent ที่จะเขียน Graph ลงไป
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return Me.PictureBox1
        End Get
    End Property
    ''' <summary>
    ''' ใส่ย่อลงไป แล้ว Raise Event ItemChange
    ''' </summary>
    ''' <remarks></remarks>
    Public Property AvgVal5() As String
        Get
            Return strAvgVal5
        End Get
        Set(ByVal value As String)
            If Not strAvgVal5 = value Then
                strAvgVal5 = value
                If Not Me.strAvgVal5 = "" Then
                    If IsNumeric(Me.strAvgVal5) Then
                        ' Numeric input is shown with thousands separators and two decimals, e.g.
                        ' "1500" displays as "1,500.00". The field keeps the raw text, which is
                        ' also what the next request sends.
                        tstxtAvgVal5.Text = Format(CDbl(Me.strAvgVal5), "#,##0.00")
                    Else
                        tstxtAvgVal5.Text = Me.strAvgVal5
                    End If
                Else
                    ' An empty value clears the box.
                    tstxtAvgVal5.Text = Me.strAvgVal5
                End If

                If bLoaded Then
                    ' The comparison above uses the raw text, so setting the same value again
                    ' raises nothing.
                    RaiseEvent ItemChange(Me.strAvgVal5)
                End If

            End If
        End Set
    End Property
    ''' <summary>
    '''ตั้งค่า Color ของ Symbol 
    ''' </summary>
    ''' <remarks></remarks>
    Public Property NormalColor() As Color
        Get
            Return oNormalColor
        End Get
        Set(ByVal value As Color)
            If Not oNormalColor = value Then
                oNormalColor = value
                If Me.bLoaded Then
                    Call SetNormalColor()
                    ' Before load, the colour is only stored. AddDataToGrid reads it when rows are
                    ' created.
                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    '''ตั้งค่า Color เครื่องหมาย Sort ใน Head ของ Table
    ''' </summary>
    ''' <remarks></remarks>
    Public Property HeaderSortColor() As Color
        Get
            Return oHeaderSortColor
        End Get
        Set(ByVal value As Color)
            If Not oHeaderSortColor = value Then
                oHeaderSortColor = value

                If Not oGridList Is Nothing Then
                    ' Unlike the other colour setters, this pushes to the grid even before load,
                    ' because the grid object exists from the constructor on.
                    oGridList.SortColor = Me.oHeaderSortColor
                End If

                If Me.bLoaded Then
                    Me.PictureBox1.Refresh()
                End If

            End If
        End Set
    End Property
    ''' <summary>
    '''ตั้งค่า Color ของ AvgVal5
    ''' </summary>
    ''' <remarks></remarks>
    Public Property AvgColor() As Color
        Get
            Return oAvgColor
        End Get
        Set(ByVal value As Color)
            If Not oAvgColor = value Then
                oAvgColor = value
                If Me.bLoaded Then
                    Call SetAvgColor()
                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    '''ตั้งค่า Color ของ XD-Date
    ''' </summary>
    ''' <remarks></remarks>
    Public Property DateTimeColor() As Color
        Get
            Return oDateTimeColor
        End Get
        Set(ByVal value As Color)
            If Not oDateTimeColor = value Then
                oDateTimeColor = value
                If Me.bLoaded Then
                    Call SetDateTimeColor()
                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    '''ตั้งค่า Color ของ Value
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ValueColor() As Color
        Get
            Return oValueColor
        End Get
        Set(ByVal value As Color)
            If Not oValueColor = value Then
                Me.oValueColor = value
                If Me.bLoaded Then
                    Call SetValueColor()
                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    '''ตั้งค่า Color ของ Prev
    ''' </summary>
    ''' <remarks></remarks>
    Public Property PrevColor() As Color
        Get
            Return oPrevColor
        End Get
        Set(ByVal value As Color)
            If Not oPrevColor = value Then
                oPrevColor = value

                If Me.bLoaded Then
                    Call SetPrevColor()
                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' ใส่ค่า Proxy ถ้ามี
    ''' </summary>
    ''' <remarks></remarks>
    Public WriteOnly Property SetIProxy() As Net.WebProxy
        Set(ByVal value As Net.WebProxy)
            ' The proxy is handed to the service object as is. It applies to requests sent after
            ' this point.
            Me.ws.Proxy = value
        End Set
    End Property
    ''' <summary>
    ''' รับค่า Timeout สำหรับ Web Service หรือ Web Application
    ''' </summary>
    ''' <remarks></remarks>
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            If Not ws Is Nothing Then ws.Timeout = value
        End Set
    End Property
    ''' <summary>
    ''' รับค่าเป็น True หรือ False เพื่อเรียกใช้ Web Service หรือ Web Application อีก
    ''' </summary>
    ''' <remarks></remarks>
    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            If Not ws Is Nothing Then ws.MyKeepAlive = value
        End Set
    End Property
    ''' <summary>
    ''' รับค่า Version ของ Soap ในการเรียกใช้ Web Application หรือ Web Application
    ''' </summary>
    ''' <remarks></remarks>
    Public WriteOnly Property SetMySoapVersion() As SoapProtocolVersion
        Set(ByVal value As SoapProtocolVersion)
            If Not ws Is Nothing Then ws.SoapVersion = value
        End Set
    End Property
    ''' <summary>
    ''' รับค่า Version ของ Http ในการเรียกใช้ Web Service หรือ Web Application
    ''' </summary>
    ''' <remarks></remarks>
    Public WriteOnly Property SetMyHttpVersion() As Version
        Set(ByVal value As Version)
            If Not ws Is Nothing Then ws.MyHttpVersion = value
        End Set
    End Property
    ''' <summary>
    '''ตั้งค่าที่อยู่ของ Web Service ที่ใช่ในการเรียก Smart WebService
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Url() As String
        Get
            Return strUrl
        End Get
        Set(ByVal value As String)
            If Not strUrl = value Then
                strUrl = value

                If Not ws Is Nothing Then
                    ' The service endpoint follows this property at once, so a new URL takes
                    ' effect on the next request.
                    ws.Url = Me.strUrl
                End If

            End If
        End Set
    End Property
    ''' <summary>
    ''' ตั้งค่า Key Authorize
    ''' </summary>
    ''' <remarks></remarks>
    Public Property KeyAuth() As String
        Get
            Return strKeyAuth
        End Get
        Set(ByVal value As String)
            If Not strKeyAuth = value Then
                ' The key is only read when GetWebService builds the next request.
                strKeyAuth = value
                If bLoaded Then
                End If
            End If
        End Set
    End Property
    ''' <summary>
    '''ตั้งค่าแบบอักษร
    ''' </summary>
    ''' <remarks></remarks>
    Public Property FontName() As String
        Get
            Return strFontName
        End Get
        Set(ByVal value As String)
            If Not strFontName = value Then
                strFontName = value

                If bLoaded Then
                    ' The font affects cell text here. Column widths are not measured again; they
                    ' come from the font in use at LoadControl.
                    Call SetFont()
                    Me.PictureBox1.Refresh()
                End If

            End If
        End Set
    End Property
    ''' <summary>
    '''ตั้งขนาดแบบอักษร
    ''' </summary>
    ''' <remarks></remarks>
    Public Property FontSize() As Integer
        Get
            Return intFontSize
        End Get
        Set(ByVal value As Integer)
            If Not intFontSize = value Then
                intFontSize = value
                If bLoaded Then
                    Call SetFont()
                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' ตั้งค่า Color ของ Font ของ Header
    ''' </summary>
    ''' <remarks></remarks>
    Public Property FontHeaderColor() As Color
        Get
            Return oFontHeaderColor
        End Get
        Set(ByVal value As Color)
            If Not oFontHeaderColor = value Then
                oFontHeaderColor = value

                If bLoaded Then
                    Call SetFontHeaderColor()
                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' ตั้งค่า Color พื้นหลัง Header
    ''' </summary>
    ''' <remarks></remarks>
    Public Property HeaderBgColor() As Color
        Get
            Return Me.oHeaderBgColor
        End Get
        Set(ByVal value As Color)
            If Not oHeaderBgColor = value Then
                oHeaderBgColor = value

                If bLoaded Then
                    Call SetHeaderBgColor()
                    Me.PictureBox1.Refresh()
                End If

            End If
        End Set
    End Property
    ''' <summary>
    ''' ตั้ง Color เส้นขอบ
    ''' </summary>
    ''' <remarks></remarks>
    Public Property GridColor() As Color
        Get
            Return oGridColor
        End Get
        Set(ByVal value As Color)
            If Not value = oGridColor Then
                oGridColor = value

                If bLoaded Then
                    Call SetGridColor()
                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' ตั้ง Color พื้นหลัง
    ''' </summary>
    ''' <remarks></remarks>
    Public Property BgColor() As Color
        Get
            Return oBgColor
        End Get
        Set(ByVal value As Color)
            If Not value = oBgColor Then
                oBgColor = value

                If bLoaded Then
                    Call SetBgColor()
                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ' [-] PART WcXDRanking Property

    ' [+] PART WcXDRanking Private Methods
    Private Sub SetThemesColor()
        Try
            Me.tsMain.BackColor = Me.oToolStripBgColor
            tstxtAvgVal5.BackColor() = Me.oTextBoxBgColor
            ' A Custom value is stored but never assigned to the ToolStrip, which keeps its
            ' current renderer.
            If Not Me.oToolStripRenderMode = System.Windows.Forms.ToolStripRenderMode.Custom Then
                Me.tsMain.RenderMode = Me.oToolStripRenderMode
            End If

            ' The check reads the ToolStrip's actual mode, not the stored one, so a stored Custom
            ' value gives the border of whatever mode is in effect.
            If tsMain.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional _
                OrElse tsMain.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode Then
                ' Professional and ManagerRenderMode toolbars are flat, so the text box gets a
                ' single-line border. Other modes get a 3D border.
                tstxtAvgVal5.BorderStyle = BorderStyle.FixedSingle
            Else
                tstxtAvgVal5.BorderStyle = BorderStyle.Fixed3D
            End If

            Me.tsMain.ForeColor = oFontColorToolStrip
            tstxtAvgVal5.ForeColor = oFontTextBoxColor

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetTextBoxBgColor", ex.Message)
        End Try
    End Sub
    ' [-] PART WcXDRanking Private Methods
    Private Sub SetFont()

        Try

            oGridList.FontName = strFontName
            oGridList.FontSize = intFontSize

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFont", ex.Message)
        End Try

    End Sub
    Private Sub SetHeaderBgColor()

        Try

            ' Every header cell gets the plain header colour first. The %Dividend cell is then
            ' recoloured only when a result is being shown.
            For i As Integer = 1 To oGridList.Cols
                Me.oGridList.BackColorMatrix(1, i) = Me.oHeaderBgColor
            Next
            If bGetSmartWS Then Me.oGridList.BackColorMatrix(1, RankingColumn.PDividend) = Me.oSortBgColor

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetHeaderBgColor", ex.Message)
        End Try

    End Sub
    Private Sub SetFontHeaderColor()

        Try

            ' The polygon, which marks the sort direction in the header, uses the header font
            ' colour so that it matches the captions.
            oGridList.PolygonColor = Me.oFontHeaderColor

            For i As Integer = 1 To oGridList.Cols
                oGridList.ForeColorMatrix(1, i) = Me.oFontHeaderColor
            Next

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontHeaderColor", ex.Message)
        End Try

    End Sub
    Private Sub SetNormalColor()

        Dim oSymbol As Symbol

        Try
            ' With no symbols loaded, the only data cell is the merged "No Data." message at row
            ' 2, column 1, so that cell takes the colour instead.
            If mdlMains.oSymbols.Count > 0 Then

                For Each oSymbol In mdlMains.oSymbols.Values
                    ' Each Symbol stores its own grid row, so recolouring needs no search through
                    ' the grid.
                    oGridList.ForeColorMatrix(oSymbol.Row, RankingColumn.Symbol) = Me.oNormalColor
                Next

            Else
                oGridList.ForeColorMatrix(2, 1) = Me.oNormalColor
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetNormalColor", ex.Message)
        End Try

    End Sub
    Private Sub SetGridColor()

        Try

            Me.oGridList.BorderColor = Me.oGridColor

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetGridColor", ex.Message)
        End Try
    End Sub
    Private Sub SetValueColor()

        Dim oSymbol As Symbol

        Try

            ' Dividend and %Dividend share this one colour. An empty dictionary leaves the grid
            ' untouched.
            For Each oSymbol In mdlMains.oSymbols.Values

                oGridList.ForeColorMatrix(oSymbol.Row, RankingColumn.Dividend) = Me.oValueColor
                oGridList.ForeColorMatrix(oSymbol.Row, RankingColumn.PDividend) = Me.oValueColor

            Next

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetValueColor", ex.Message)
        End Try

    End Sub
    Private Sub SetPrevColor()

        Dim oSymbol As Symbol

        Try

            For Each oSymbol In mdlMains.oSymbols.Values

                oGridList.ForeColorMatrix(oSymbol.Row, RankingColumn.Prev) = Me.oPrevColor

            Next

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetPrevColor", ex.Message)
        End Try

    End Sub
    Private Sub SetDateTimeColor()

        Dim oSymbol As Symbol

        Try

            For Each oSymbol In mdlMains.oSymbols.Values

                oGridList.ForeColorMatrix(oSymbol.Row, RankingColumn.XDDate) = Me.oDateTimeColor

            Next

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetDateTimeColor", ex.Message)
        End Try

    End Sub
    Private Sub SetMinColWidth()

        Dim g As Graphics = Nothing
        Dim f1 As Font = Nothing
        Dim strText As String
        Dim MySizeF As SizeF

        Try
            ' The measurement uses the PictureBox's own device context, so it matches what the
            ' grid draws there.
            g = Graphics.FromHwnd(Me.PictureBox1.Handle)
            f1 = New Font(Me.strFontName, Me.intFontSize)
            strText = Me.strMinTextCol

            MySizeF = g.MeasureString(strText, f1)
            ' Rounded to whole pixels, e.g. a measured width of 61.7 becomes 62.
            Me.dblMinWidthCol = Math.Round(MySizeF.Width)

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetMinColWidth", ex.Message)
        Finally
            If Not f1 Is Nothing Then f1.Dispose()
            If Not g Is Nothing Then g.Dispose()
        End Try

    End Sub
    Private Sub CalHeadTableColWidth()

        Dim g As Graphics = Nothing
        Dim f1 As Font = Nothing

        Try
            g = Graphics.FromHwnd(Me.PictureBox1.Handle)
            f1 = New Font(Me.strFontName, Me.intFontSize)

            Dim MySizeF As SizeF
            Dim j As Byte

            Dim dblWidth As Double

            For j = 1 To Me.arrColName.Length - 1

                MySizeF = g.MeasureString(arrColName(j), f1)
                ' 30 pixels of padding are added to each caption. A caption measuring 45.2 gives
                ' 75.2, which is kept unless the minimum from SetMinColWidth is larger.
                dblWidth = MySizeF.Width + 30

                If dblWidth < dblMinWidthCol Then
                    arrColWidth(j) = dblMinWidthCol
                Else
                    arrColWidth(j) = dblWidth
                End If

            Next

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub CalHeadTableColWidth", ex.Message)
        Finally
            If Not f1 Is Nothing Then f1.Dispose()
            If Not g Is Nothing Then g.Dispose()
        End Try

    End Sub
    Private Sub SetAvgColor()
        Dim oSymbol As Symbol

        Try

            For Each oSymbol In mdlMains.oSymbols.Values
                oGridList.ForeColorMatrix(oSymbol.Row, RankingColumn.AvgVal5) = Me.oAvgColor
            Next

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetAvgColor", ex.Message)
        End Try

    End Sub
    Private Sub ClearGridlist()

        Try
            If bLoaded Then
                ' The sort state is dropped together with the rows, so a new result is not shown
                ' in the old sort order.
                oGridList.CurrentColumnSort = Nothing
                oGridList.RemoveAllItem()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ClearGridlist", ex.Message)
        End Try

    End Sub
    Private Sub GetWebService()
        Try
            ' The grid and the shared symbol dictionary are emptied before sending, so the
            ' completion handler starts from row 2 again.
            Call ClearGridlist()
            mdlMains.oSymbols.Clear()
            ' The call is asynchronous. The reply arrives in ws_ReturnValueCompleted. The current
            ' key and the AvgVal5 value travel with the request.
            ws.ReturnValueAsync(Me.KeyAuth, "0037", Me.AvgVal5)

            ' The toolbar stays disabled until the completion handler re-enables it, so a second
            ' request cannot be started while one is pending.
            Me.tsMain.Enabled = False
            bGetSmartWS = False

            RaiseEvent StartGetWs("", "")
            RaiseEvent EnableLoading()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetWebService", ex.Message)
        Finally
            If bLoaded Then PictureBox1.Refresh()
        End Try
    End Sub
    Public Sub LoadControl()

        Try

            ' Repeated calls do nothing once loaded. Styling a second time would add the header
            ' columns again.
            If Not bLoaded Then

                Call SetFont()

                ' The minimum width has to exist before DrawHeadTable measures the headers, and
                ' the font has to be stored first.
                Call SetMinColWidth()

                Call SetBgColor()

                Call SetGridColor()

                Call DrawHeadTable()

                ' These header colours come after DrawHeadTable because they are written into
                ' header cells that only exist once the columns have been added.
                Call SetHeaderBgColor()

                Call SetFontHeaderColor()

                ' Change 28-12-2010 : Add Set Themes Color 
                Call Me.SetThemesColor()

                ' Change 28-12-2010 : Add Getws every Load Control 
                Call GetWebService()

            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub LoadControl", ex.Message)
        Finally
            bLoaded = True
            PictureBox1.Refresh()
        End Try

    End Sub
    Private Sub DrawHeadTable()

        Try

            Dim i As Integer
            ' Caculate ความกว้างของแต่ละคอลัมน์
            Call CalHeadTableColWidth()

            For i = 1 To Me.arrColName.Length - 1
                ' The width is passed unrounded to AddColumn and rounded to InitialEditColumn.
                Me.oGridList.AddColumn(arrColName(i), arrColWidth(i))
                Select Case i
                    ' Index 1 is "Symbol", which sorts as text; index 5 is "XD-Date", which sorts
                    ' as dates; all other columns sort as numbers.
                    Case 1
                        Me.oGridList.InitialEditColumn(arrColName(i), Math.Round(arrColWidth(i)), StockGridList.TypeColumnSort.Char)
                    Case 5
                        Me.oGridList.InitialEditColumn(arrColName(i), Math.Round(arrColWidth(i)), StockGridList.TypeColumnSort.DateTime)
                    Case Else
                        Me.oGridList.InitialEditColumn(arrColName(i), Math.Round(arrColWidth(i)), StockGridList.TypeColumnSort.Number)
                End Select

            Next

            oGridList.LeftPos = 0
            oGridList.TopPos = 0
            oGridList.PolygonColor = Me.oFontHeaderColor
            oGridList.PictureBox = Me.PictureBox1
            ' Row 1 holds the headers, so data starts at row 2. This matches the row numbers
            ' assigned while parsing.
            oGridList.StepFirstRow = 2
            oGridList.StepFirstCol = 1
            oGridList.CanSelectionRow = False
            oGridList.CanSwapColumn = False
            oGridList.ColumnBorder3D = Border3DStyle.RaisedOuter
            oGridList.AutoScrollBar = True

            For i = 1 To oGridList.Cols
                oGridList.FontBoldMatrix(1, i) = True
                oGridList.TextAlignMatrix(1, i) = StockGridList.TextAlign.Center
            Next

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawHeadTable", ex.Message)
        End Try

    End Sub
    Private Sub SetBgColor()

        Try

            oGridList.BackColor = oBgColor
            PictureBox1.BackColor = oBgColor

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetBgColor", ex.Message)
        End Try

    End Sub
    Private Sub AddDataToGrid()
        Dim osymbol As Symbol
        Try
            ' กำหนดค่าให้เรียงลำดับข้อมูลเฉพาะแถวที่ 1 ของตารางทีละคอลัมน์โดยคัดออกบางคอลัมน์ที่ไม่อนุญาตให้เรียงข้อมูล
            For i As Integer = 1 To Me.arrColName.Length - 1
                ' The ranking comes from the service in its own order, so user sorting is switched
                ' off for every column.
                oGridList.GetColumnByName(arrColName(i)).CanSort = False
            Next
            ' The %Dividend column shows a fixed ascending marker and the sort background colour
            ' to mark it as the ranking column.
            oGridList.GetColumnByName("%Dividend").DrawPolygon = True
            oGridList.GetColumnByName("%Dividend").TypeDrawPolygon = StockGridList.TypeSort.Ascending
            oGridList.BackColorMatrix(1, RankingColumn.PDividend) = Me.oSortBgColor

            If mdlMains.oSymbols.Count <= 0 Then
                ' With no results, a single row is added and its first cell is merged across all
                ' columns to hold the message.
                oGridList.AddItem("")
                oGridList.TextMatrix(2, 1) = "No Data."
                oGridList.ForeColorMatrix(2, 1) = Me.oNormalColor
                oGridList.TextAlignMatrix(2, 1) = StockGridList.TextAlign.Center
                oGridList.MergeColumnMatrix(2, 1) = oGridList.Cols
            Else
                For Each osymbol In mdlMains.oSymbols.Values
                    ' Each AddItem appends the next row, so row numbers run 2, 3, 4 and so on as
                    ' the symbols are listed. The cells are then addressed through each symbol's
                    ' stored Row.
                    oGridList.AddItem("")
                    oGridList.ForeColorMatrix(osymbol.Row, RankingColumn.Symbol) = Me.oNormalColor
                    oGridList.TextMatrix(osymbol.Row, RankingColumn.Symbol) = osymbol.Symbol
                    oGridList.ForeColorMatrix(osymbol.Row, RankingColumn.Prev) = Me.oPrevColor
                    oGridList.TextAlignMatrix(osymbol.Row, RankingColumn.Prev) = StockGridList.TextAlign.Right
                    oGridList.TextMatrix(osymbol.Row, RankingColumn.Prev) = osymbol.Prev
                    oGridList.ForeColorMatrix(osymbol.Row, RankingColumn.Dividend) = Me.oValueColor
                    oGridList.TextAlignMatrix(osymbol.Row, RankingColumn.Dividend) = StockGridList.TextAlign.Right
                    oGridList.TextMatrix(osymbol.Row, RankingColumn.Dividend) = osymbol.Dividend
                    oGridList.ForeColorMatrix(osymbol.Row, RankingColumn.PDividend) = Me.oValueColor
                    oGridList.TextAlignMatrix(osymbol.Row, RankingColumn.PDividend) = StockGridList.TextAlign.Right
                    Me.oGridList.TextMatrix(osymbol.Row, RankingColumn.PDividend) = osymbol.PDividend
                    oGridList.ForeColorMatrix(osymbol.Row, RankingColumn.XDDate) = Me.oDateTimeColor
                    oGridList.TextAlignMatrix(osymbol.Row, RankingColumn.XDDate) = StockGridList.TextAlign.Center
                    oGridList.TextMatrix(osymbol.Row, RankingColumn.XDDate) = osymbol.XDDate
                    oGridList.ForeColorMatrix(osymbol.Row, RankingColumn.AvgVal5) = Me.oAvgColor
                    oGridList.TextAlignMatrix(osymbol.Row, RankingColumn.AvgVal5) = StockGridList.TextAlign.Right
                    oGridList.TextMatrix(osymbol.Row, RankingColumn.AvgVal5) = osymbol.AvgVal5
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub AddDataToGrid", ex.Message)
        End Try
    End Sub
    Private Function IsValidCondition() As Boolean
        Dim bValid As Boolean = True
        Try
            ' Non-numeric text or a negative number shows the warning. For example "abc" and "-5"
            ' are rejected, "250" is accepted, and empty text also ends up valid and clears the
            ' filter.
            If Not tstxtAvgVal5.Text = "" AndAlso _
                Not IsNumeric(tstxtAvgVal5.Text) OrElse _
                CDbl(tstxtAvgVal5.Text) < 0 Then
                MessageBox.Show("Invalid AvgVal5(M฿) value!!!", "Alert Warning", _
                                 MessageBoxButtons.OK, MessageBoxIcon.Warning, _
                                 MessageBoxDefaultButton.Button1)
                bValid = False
                ' Focus returns to the box so the user can correct the value at once.
                tstxtAvgVal5.Focus()

            End If
        Catch ex As Exception
        End Try
        ' On success the text goes through the AvgVal5 setter, which reformats it and raises
        ' ItemChange.
        If bValid Then Me.AvgVal5 = tstxtAvgVal5.Text
        Return bValid
    End Function
    ' [-] PART WcXDRanking Private Methods
#Region " Component Procedures "
    Private Sub wcXDRanking_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    Public Sub New()

        Try
            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            If oGridList Is Nothing Then
                ' These objects are created here if they still don't exist, so the properties and
                ' handlers can use them even before LoadControl.
                oGridList = New StockGridList
            End If

            If ws Is Nothing Then
                ws = New Service
            End If

            If mdlMains.oSymbols Is Nothing Then
                ' The dictionary is held in mdlMains rather than in this control. It is only
                ' created when missing, so an existing one is reused.
                mdlMains.oSymbols = New Dictionary(Of String, Symbol)
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub New", ex.Message)
        End Try
    End Sub
    Private Sub tsbtnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnGo.Click
        ' Activated comes first so the host can react to the click even when validation fails.
        RaiseEvent Activated()
        If IsValidCondition() Then
            Call GetWebService()
        End If
    End Sub
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Dim osymbol As Symbol
        Dim strResult As String
        Dim arrTemp() As String
        Dim arr() As String
        Dim i As Integer
        Try
            Try
                ' Reading Result throws when the asynchronous call ended with an error. The inner
                ' catch then reports e.Error's message, which names the actual failure, rather
                ' than the wrapper exception.
                strResult = e.Result
            Catch ex As Exception
                If Not e.Error Is Nothing Then
                    RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted", e.Error.Message)
                Else
                    RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted", ex.Message)
                End If
                strResult = ""
            End Try

            If Not strResult = "" Then

                ' The reply is a list of records separated by "|". Each record holds fields
                ' separated by ";" in the order symbol, prev, dividend, %dividend, XD-date and
                ' AvgVal5.
                arrTemp = Split(strResult, "|")

                For i = 0 To arrTemp.Length - 1

                    ' Empty records, such as the one after a trailing "|", are skipped.
                    If Not arrTemp(i) = "" Then

                        arr = Split(arrTemp(i), ";")

                        If Not arr Is Nothing Then

                            ' A symbol that appears twice keeps its first record and row. Later
                            ' duplicates are ignored, so no row numbers are skipped.
                            If Not mdlMains.oSymbols.ContainsKey(arr(0)) Then
                                osymbol = New Symbol

                                osymbol.Symbol = arr(0)
                                ' A record with fewer than six fields throws here. The outer catch
                                ' reports it and stops parsing, but the records already stored are
                                ' still shown.
                                osymbol.Prev = arr(1)
                                osymbol.Dividend = arr(2)
                                osymbol.PDividend = arr(3)
                                osymbol.XDDate = arr(4)
                                osymbol.AvgVal5 = arr(5)
                                ' The row comes from the number of symbols kept so far: the first
                                ' kept record goes to row 2, the fourth to row 5.
                                osymbol.Row = mdlMains.oSymbols.Count + 2
                                mdlMains.oSymbols.Add(osymbol.Symbol, osymbol)
                            End If

                        End If
                    End If

                    arr = Nothing

                Next
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted", ex.Message)
        Finally

            ' Run in Finally so that the grid is filled (or shows "No Data."), the toolbar is
            ' re-enabled and the loading indicator is hidden even after a failed call or a parse
            ' error.
            Call AddDataToGrid()
            PictureBox1.Refresh()
            Me.tsMain.Enabled = True
            ' From here on the mouse handlers respond and the %Dividend header keeps its
            ' highlight.
            bGetSmartWS = True
            RaiseEvent LoadComplete("", "")
            RaiseEvent DisableLoading()
            PictureBox1.Focus()
        End Try
    End Sub
    Private Sub tstxtAvgVal5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tstxtAvgVal5.Click
        RaiseEvent Activated()
        tstxtAvgVal5.Focus()
    End Sub
    Private Sub tstxtAvgVal5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tstxtAvgVal5.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter in the text box behaves exactly like the Go button: validate, then request.
            tsbtnGo_Click(sender, e)
        End If
    End Sub
    Private Sub Mouse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
      Handles tslblAvgVal5.Click, tsMain.Click, tssAftertstxtAvgVal5.Click, _
              tssAftertslblFilter.Click, tslblFilter.Click, tssAftertsbtnGo.Click
        ' Clicks on the toolbar and its labels and separators only tell the host that this control
        ' is active.
        RaiseEvent Activated()
    End Sub
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Dim intRow As Integer
        Dim intCol As Integer
        Try
            RaiseEvent Activated()
            PictureBox1.Focus()
            If bGetSmartWS Then
                ' Any sort state is cleared on every click, so the rows stay in the service's
                ' ranking order.
                If Not oGridList.CurrentColumnSort Is Nothing Then oGridList.CurrentColumnSort = Nothing

                ' OnMouseDown hit-tests the point and updates RowSel and ColSel. Drag is only
                ' raised when real symbols are loaded, not for the "No Data." row.
                If e.Button = System.Windows.Forms.MouseButtons.Left AndAlso oGridList.OnMouseDown(e.X, e.Y) _
                    AndAlso mdlMains.oSymbols.Count > 0 Then
                    intRow = oGridList.RowSel
                    intCol = oGridList.ColSel
                    'ตรวจสอบ อยู่ที่ Col Symbol หรือไม่
                    If intRow > 1 AndAlso intCol = RankingColumn.Symbol Then
                        RaiseEvent Drag(oGridList.TextMatrix(intRow, intCol), oGridList.ForeColorMatrix(intRow, intCol))
                    End If

                ElseIf e.Button = System.Windows.Forms.MouseButtons.Right AndAlso oGridList.OnMouseDown(e.X, e.Y) Then
                    intRow = oGridList.RowSel
                    intCol = oGridList.ColSel
                    'ตรวจสอบ อยู่ที่ Col Symbol หรือไม่

                    If intRow > 1 AndAlso mdlMains.oSymbols.Count > 0 Then
                        RaiseEvent OpenWith(oGridList.TextMatrix(intRow, RankingColumn.Symbol))
                    Else
                        RaiseEvent OpenWith("")
                    End If

                ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then
                    ' A right click that misses the grid still raises OpenWith, with no symbol.
                    RaiseEvent OpenWith("")
                End If

            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDown", ex.Message)
        End Try
    End Sub
    Private Sub oGridList_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridList.MouseLeave

        Try

            If bGetSmartWS Then
                RaiseEvent MouseLeaveColumn(False)
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridList_MouseLeave", ex.Message)
        End Try

    End Sub
    Private Sub oGridList_MouseOver(ByVal Row As Long, ByVal Col As Long, _
                               ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver

        Try

            If bGetSmartWS Then
                ' Over the header, the host gets the trimmed caption, e.g. "%Dividend". Over data
                ' rows it gets an empty string and the cursor is reset.
                If Row <= 1 Then
                    RaiseEvent MouseOverColumn(oGridList.TextMatrix(Row, Col).Trim)
                Else
                    RaiseEvent MouseOverColumn("")
                    PictureBox1.Cursor = Cursors.Default
                End If

            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridList_MouseOver", ex.Message)

        End Try

    End Sub
    Private Sub wcXDRanking_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        '********************* Update Mouse Wheel picturebox1 15-12-2010 *******************************
        If Not oGridList Is Nothing Then
            ' The wheel event arrives at the control, so it is forwarded to the grid to scroll the
            ' drawn table.
            Call oGridList.OnMouseWheel(sender, e)
        End If
    End Sub
#End Region ' Component Procedures 

End Class
