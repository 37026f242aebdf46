' Shows a summary grid of trades per symbol for one trade type and one period. The grid is filled
' from a web-service reply and then kept current by live PD (add) and DC (remove) messages.
' LoadControl builds the period and trade-type combos and the grid, then GetWebservice starts an
' asynchronous request; ws_ReturnValueCompleted parses the reply into dictListTrade and paints
' rows into oGridlist, which draws on PictureBox1. DataIn updates the same dictionary and grid one
' message at a time, re-sorts by the user's column and forwards changes for the symbol shown in
' the frmTransactionSymbol detail window. bGetWs holds back live messages and new requests while a
' request is pending, and bLoaded holds back the style setters until the first load has run. Most
' methods report failures through the SendErrorMsg event instead of throwing.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.BroadcastMsg
Imports System.Net
''' <summary>
''' Nothing is fetched or drawn until the host calls LoadControl. Set TradeType, Periods,
''' SavePeriod, URL and KeyAuth before that call, because LoadControl and GetWebservice read them.
''' </summary>
Public Class wcTradeReportSummary

#Region "Init Constructor Class Level variable for control"
    ''' <summary>
    ''' False until LoadControl or the first web-service reply has finished. While it is False, most
    ''' style setters only store their value and the mouse-down and double-click handlers ignore
    ''' clicks.
    ''' </summary>
    Private bLoaded As Boolean = False
    ''' <summary>
    ''' True when no request is pending. GetWebservice sets it to False, and until the reply arrives
    ''' DataIn drops live messages and the mouse-over handler returns at once.
    ''' </summary>
    Private bGetWs As Boolean = True
    ''' <summary>
    ''' The main grid. It draws onto PictureBox1 (assigned in DrawGridTrade) and raises the
    ''' MouseOver and MouseLeave events handled below. Row 0 is the header, and data rows and
    ''' columns are numbered from 1.
    ''' </summary>
    Private WithEvents oGridlist As StockGridList = Nothing
    Private WithEvents ws As TorneRel.Libraries.WebService.wsRef.Service = Nothing

    ''' <summary>
    ''' The detail window for one symbol. It is created on the first double-click and reused
    ''' afterwards, and the Set methods push styles to it only while it reports Actived and has
    ''' rows.
    ''' </summary>
    Private WithEvents frmTransactionSymbol As frmTransactionSymbol = Nothing
    Private oMyComboBoxs As List(Of ToolStripComboBox) = Nothing
    ''' <summary>
    ''' The last date-range remark built from the reply's third section. It is handed to the detail
    ''' window each time that window opens.
    ''' </summary>
    Private strRemarkDescription As String = ""
    ''' <summary>
    ''' True while the grid holds only the "No Information." placeholder row. DataIn clears the grid
    ''' before adding the first real symbol, so that symbol takes row 1 instead of sitting below the
    ''' placeholder.
    ''' </summary>
    Private bIsNoInformation As Boolean = False

#End Region

#Region "Raise Event User Control"
    Event Activated()
    Event OpenWith(ByVal Symbol As String)
    Event Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
    Event MouseOverColumn(ByVal strColumn As String)
    Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    ''' <summary>
    ''' Carries the failing method's signature text and the exception message. Because most handlers
    ''' report here instead of throwing, a host that ignores this event sees failures only as
    ''' missing updates.
    ''' </summary>
    Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Event StartGetWS(ByVal Symbol As String, ByVal TypeSymbol As String)
    Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Event ItemChanged(ByVal strTradetype As String)
    Event SetRemarkDescription(ByVal strRet As String)
#End Region

#Region "SaverPeriod on Change"
    Private m_FontName As String = ""
    Private m_FontSize As Integer = 0
    Private m_FontHeaderColor As Color
    Private m_HeaderBgColor As Color
    Private m_GridColor As Color
    Private m_KeyAuth As String = ""
    Private m_URL As String = ""
    Private m_TradeType As String = ""
    Private m_NormalColor As Color
    Private m_DisplayVolume As Boolean = False
    Private m_BgColor As Color
    Private m_ValueColor As Color
    Private m_VolumeColor As Color
    Private m_PictureBox As PictureBox = Nothing
    Private m_DateTimeColor As Color
    Private m_SortHeaderBgColor As Color
    Private m_AvgColor As Color
    ''' <summary>
    ''' The period list, in the form "name;value|name;value", parsed by InitialPeriod; every value
    ''' must convert to a number.
    ''' </summary>
    Private strPeriods As String = ""
    ''' <summary>
    ''' The period value to preselect in cmbPeriod, matched case-insensitively. It is overwritten
    ''' with the chosen value on each refresh click.
    ''' </summary>
    Private strSavePeriod As String = ""
    ''' <summary>
    ''' The largest period value found by InitialPeriod. It is sent as the third parameter of every
    ''' request.
    ''' </summary>
    Private intMaxDayNumber As Integer = 0

#End Region
#Region "Property Setup Public"

    Public Property SavePeriod() As String
        Get
            Return strSavePeriod
        End Get
        Set(ByVal value As String)
            strSavePeriod = value
        End Set
    End Property

    Public Property Periods() As String
        Get
            Return strPeriods
        End Get
        Set(ByVal value As String)
            strPeriods = value
        End Set
    End Property


    ''' <summary>
    ''' Set Coutom Property Combobox Period
    ''' </summary>
    Public Property MyComboBoxs() As List(Of ToolStripComboBox)
        Get
            ' Holds the list that SetControlItems built in the constructor, containing cmbPeriod
            ' and cmbReportType.
            Return oMyComboBoxs
        End Get
        Set(ByVal value As List(Of ToolStripComboBox))
            oMyComboBoxs = value
        End Set
    End Property

    ''' <summary>
    ''' Set My ToolStrip
    ''' </summary>
    Public Property MyToolStrip() As ToolStrip
        Get
            ' Replacing tsTopMenu here also changes which tool strip GetWebservice disables during
            ' a request and the reply handler re-enables.
            Return tsTopMenu
        End Get
        Set(ByVal value As ToolStrip)
            tsTopMenu = value
        End Set
    End Property

#End Region

#Region "Sort Header Background Color"
    Public Property SortHeaderBgColor() As Color
        Get
            Return m_SortHeaderBgColor
        End Get
        Set(ByVal value As Color)
            ' The colour and font setters share this pattern: return if the value is unchanged,
            ' store it, and push it to the grids only once bLoaded is True. Before that, the
            ' stored value is applied later by LoadControl or by the reply handler's
            ' SetFontAllColor and SetDisplayVolume.
            If m_SortHeaderBgColor <> value Then
                m_SortHeaderBgColor = value
                If bLoaded Then
                    SetSortHeaderBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

#End Region

#Region "Set Datetime Color"
    Public Property DateTimeColor() As Color
        Get
            Return m_DateTimeColor
        End Get
        Set(ByVal value As Color)
            If m_DateTimeColor <> value Then
                m_DateTimeColor = value
                ' PictureBox1 is not refreshed here because SetDateTimeColor changes only the
                ' detail window's grid, and it refreshes that window itself.
                If bLoaded Then
                    SetDateTimeColor()
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property PictureBox() As System.Windows.Forms.PictureBox
        Get
            ' Exposes the surface that oGridlist draws on, so the host can focus or size it.
            Return PictureBox1
        End Get
    End Property

#End Region

#Region "Set Avg Color"
    Public Property AvgColor() As Color
        Get
            Return m_AvgColor
        End Get
        Set(ByVal value As Color)

            If m_AvgColor <> value Then
                m_AvgColor = value
                If bLoaded Then
                    SetAvgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

#End Region

#Region "Set Volume Color"
    Public Property VolumeColor() As Color
        Get
            Return m_VolumeColor
        End Get
        Set(ByVal value As Color)

            If m_VolumeColor <> value Then
                m_VolumeColor = value
                If bLoaded Then
                    SetVolumeColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

#End Region

#Region "Set Value Color"
    Public Property ValueColor() As Color
        Get
            Return m_ValueColor
        End Get
        Set(ByVal value As Color)
            If m_ValueColor <> value Then
                m_ValueColor = value
                If bLoaded Then
                    SetValueColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

#End Region

#Region "Set Background Color"
    Public Property BgColor() As Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal value As Color)
            If m_BgColor <> value Then
                m_BgColor = value
                If bLoaded Then
                    SetBgColor()
                    PictureBox1.Refresh()
                End If

            End If
        End Set
    End Property

#End Region

#Region "Set Display Volume"
    Public Property DisplayVolume() As Boolean
        Get
            Return m_DisplayVolume
        End Get
        Set(ByVal value As Boolean)
            ' Switches the volume column between the raw volume and the volume divided by BordLot.
            ' SetDisplayVolume rewrites that text for every symbol.
            If m_DisplayVolume <> value Then
                m_DisplayVolume = value
                If bLoaded Then
                    SetDisplayVolume()
                    PictureBox1.Refresh()
                End If

            End If
        End Set
    End Property

#End Region

#Region "Set Webservice Proxy"
    Public WriteOnly Property SetIProxy() As WebProxy
        Set(ByVal value As WebProxy)
            ' Applied to the single proxy instance that every request in this control uses.
            ws.Proxy = value
        End Set
    End Property
#End Region

#Region "Set WebService Time OutInterval"
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            If ws IsNot Nothing Then ws.Timeout = value
        End Set
    End Property
#End Region

#Region "Set WebService KeepAlive"
    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            If ws IsNot Nothing Then ws.MyKeepAlive = value
        End Set
    End Property
#End Region

#Region "Set WebService SoapVersion"
    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            If ws IsNot Nothing Then ws.SoapVersion = value
        End Set
    End Property
#End Region

#Region "Set WebService HttpVersion"
    Public WriteOnly Property SetMyHttpVersion() As Version
        Set(ByVal value As Version)
            If ws IsNot Nothing Then ws.MyHttpVersion = value
        End Set
    End Property
#End Region

#Region "Handle Delegate Set Focus"
    Private Delegate Sub SetControlEnabledHandler(ByVal oitem As Object, ByVal bRet As Boolean)

    ''' <summary>
    ''' Only Panel, Button and ToolStrip are handled; any other object is left unchanged and no
    ''' error is raised.
    ''' </summary>
    Private Sub SetControlEnabledProcess(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If (TypeOf (oitem) Is Panel) Then
                CType(oitem, Panel).Enabled = bRet
            ElseIf (TypeOf (oitem) Is Button) Then
                CType(oitem, Button).Enabled = bRet
            ElseIf (TypeOf (oitem) Is ToolStrip) Then
                CType(oitem, ToolStrip).Enabled = bRet
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

    Private Sub SetControlEnabled(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            ' A call from a thread other than the control's own is marshalled with Invoke. Invoke
            ' blocks until the change has been made on the UI thread.
            If Me.InvokeRequired Then
                Dim d As New SetControlEnabledHandler(AddressOf SetControlEnabledProcess)
                Me.Invoke(d, New Object() {oitem, bRet})
            Else
                SetControlEnabledProcess(oitem, bRet)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

#End Region

#Region "Handle Seting Properties Outside Class"
    Public Property NormalColor() As Color
        Get
            Return m_NormalColor
        End Get
        Set(ByVal value As Color)

            ' Unlike the other colour setters, this one applies the colour at once whatever
            ' bLoaded is. SetNormalColor's own checks make it do nothing until the dictionary
            ' holds trades.
            If m_NormalColor <> value Then
                m_NormalColor = value
                SetNormalColor()
                PictureBox1.Refresh()
            End If
        End Set
    End Property

    Public Property TradeType() As String
        Get
            Return m_TradeType
        End Get
        Set(ByVal value As String)
            ' The value is only stored here. It takes effect on the next LoadControl or
            ' GetWebservice, and the refresh button overwrites it from the report-type combo.
            m_TradeType = value
        End Set
    End Property

    Public Property URL() As String
        Get
            Return m_URL
        End Get
        Set(ByVal value As String)
            m_URL = value
            ' The proxy is repointed immediately, so the next request goes to the new address.
            ws.Url = m_URL
        End Set
    End Property

    Public Property KeyAuth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal value As String)
            ' Sent as the first argument of every request.
            m_KeyAuth = value
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)

            If m_FontSize <> value Then
                m_FontSize = value

                If bLoaded Then
                    SetFont()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            If m_FontName <> value Then
                m_FontName = value
                If bLoaded Then
                    SetFont()
                    PictureBox1.Refresh()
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
                If bLoaded Then
                    SetFontHeaderColor()
                    PictureBox1.Refresh()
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
                If bLoaded Then
                    SetHeaderBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property GridColor() As Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal value As Color)
            If m_GridColor <> value Then
                m_GridColor = value
                If bLoaded Then
                    SetGridColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Sub SetFont()
        Try
            ' Callers such as the FontName and FontSize setters refresh PictureBox1 afterwards;
            ' this method does not refresh the main grid.
            oGridlist.FontName = m_FontName
            oGridlist.FontSize = m_FontSize

            ' This guard is repeated in every Set method. It touches the detail window only when
            ' the window exists, reports Actived and has rows, so styles are never pushed into an
            ' empty or closed window.
            If frmTransactionSymbol IsNot Nothing AndAlso frmTransactionSymbol.Actived AndAlso frmTransactionSymbol.oGridlist.Rows > 0 Then
                frmTransactionSymbol.oGridlist.FontName = m_FontName
                frmTransactionSymbol.oGridlist.FontSize = m_FontSize

            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

    Public Sub SetSortHeaderBgColor()
        Try
            ' The sort colour is pushed to both grids, so a header sorted in the detail window
            ' matches the main one.
            oGridlist.SortColor() = m_SortHeaderBgColor
            If frmTransactionSymbol IsNot Nothing AndAlso frmTransactionSymbol.Actived AndAlso frmTransactionSymbol.oGridlist.Rows > 0 Then
                frmTransactionSymbol.oGridlist.SortColor() = m_SortHeaderBgColor
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

    Public Sub SetGridColor()
        Try
            oGridlist.BorderColor() = m_GridColor
            If frmTransactionSymbol IsNot Nothing AndAlso frmTransactionSymbol.Actived AndAlso frmTransactionSymbol.oGridlist.Rows > 0 Then
                frmTransactionSymbol.oGridlist.BorderColor() = m_GridColor
                frmTransactionSymbol.PictureBoxItem.Refresh()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

    Public Sub SetHeaderBgColor()
        Try
            Dim i As Integer = 1
            ' The header is row 0, and the grid's columns are 1-based while the name array is
            ' 0-based, so the loop runs from 1 to Length; for example, 5 names give columns 1 to
            ' 5.
            For i = 1 To arrColNamesMain.Length
                oGridlist.BackColorMatrix(0, i) = m_HeaderBgColor
            Next
            If frmTransactionSymbol IsNot Nothing AndAlso frmTransactionSymbol.Actived AndAlso frmTransactionSymbol.oGridlist.Rows > 0 Then
                ' The detail grid has its own column set, so its header loop is bounded by
                ' arrColNamesItem instead.
                For i = 1 To arrColNamesItem.Length
                    frmTransactionSymbol.oGridlist.BackColorMatrix(0, i) = m_HeaderBgColor
                Next
                frmTransactionSymbol.PictureBoxItem.Refresh()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

    Public Sub SetFontHeaderColor()
        Try
            Dim i As Integer = 1
            ' PolygonColor follows the header text colour, so both change together.
            oGridlist.PolygonColor() = m_FontHeaderColor
            For i = 1 To arrColNamesMain.Length
                oGridlist.ForeColorMatrix(0, i) = m_FontHeaderColor
            Next

            If frmTransactionSymbol IsNot Nothing AndAlso frmTransactionSymbol.Actived AndAlso frmTransactionSymbol.oGridlist.Rows > 0 Then
                For i = 1 To arrColNamesItem.Length
                    frmTransactionSymbol.oGridlist.ForeColorMatrix(0, i) = m_FontHeaderColor
                Next
                frmTransactionSymbol.PictureBoxItem.Refresh()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

    Public Sub SetBgColor()
        Try
            ' The grid, PictureBox1 and Panel1 all take the same colour, so no uncovered area
            ' shows a different background.
            oGridlist.BackColor = m_BgColor
            PictureBox1.BackColor = m_BgColor
            Panel1.BackColor = m_BgColor
            If frmTransactionSymbol IsNot Nothing AndAlso frmTransactionSymbol.Actived AndAlso frmTransactionSymbol.oGridlist.Rows > 0 Then
                frmTransactionSymbol.oGridlist.BackColor = m_BgColor
                frmTransactionSymbol.PictureBoxItem.BackColor = m_BgColor
                frmTransactionSymbol.PictureBoxItem.Refresh()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

    Public Sub SetDateTimeColor()
        Try
            ' Only the detail grid is recoloured here, on every data row from 1 to Rows in its
            ' TimeStamp column.
            If frmTransactionSymbol IsNot Nothing AndAlso frmTransactionSymbol.Actived AndAlso frmTransactionSymbol.oGridlist.Rows > 0 Then
                For i As Integer = 1 To frmTransactionSymbol.oGridlist.Rows
                    frmTransactionSymbol.oGridlist.ForeColorMatrix(i, idx.TimeStamp) = m_DateTimeColor
                Next
                frmTransactionSymbol.PictureBoxItem.Refresh()
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

    Public Sub SetNormalColor()
        Try
            ' The loop bound is the number of symbols, matching one main-grid data row per symbol.
            ' For example, 3 symbols recolour rows 1 to 3 in the Symbol and Transaction columns.
            If dictListTrade.Count > 0 AndAlso dictListTrade.Item(m_TradeType).Count > 0 AndAlso oGridlist.Rows > 0 Then
                For i As Integer = 1 To dictListTrade.Item(m_TradeType).Count
                    oGridlist.ForeColorMatrix(i, idx.Symbol) = m_NormalColor
                    oGridlist.ForeColorMatrix(i, idx.Transaction) = m_NormalColor
                Next
                If frmTransactionSymbol IsNot Nothing AndAlso frmTransactionSymbol.Actived AndAlso frmTransactionSymbol.oGridlist.Rows > 0 Then
                    For i As Integer = 1 To frmTransactionSymbol.oGridlist.Rows
                        frmTransactionSymbol.oGridlist.ForeColorMatrix(i, idx.Symbol) = m_NormalColor
                        frmTransactionSymbol.oGridlist.ForeColorMatrix(i, idx.Transaction) = m_NormalColor
                    Next
                    frmTransactionSymbol.PictureBoxItem.Refresh()
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try

    End Sub

    Public Sub SetValueColor()
        Try
            ' Same bounds as SetNormalColor, but only the Value column of each row is recoloured.
            If dictListTrade.Count > 0 AndAlso dictListTrade.Item(m_TradeType).Count > 0 AndAlso oGridlist.Rows > 0 Then
                For i As Integer = 1 To dictListTrade.Item(m_TradeType).Count
                    oGridlist.ForeColorMatrix(i, idx.Value) = m_ValueColor
                Next
                If frmTransactionSymbol IsNot Nothing AndAlso frmTransactionSymbol.Actived AndAlso frmTransactionSymbol.oGridlist.Rows > 0 Then
                    For i As Integer = 1 To frmTransactionSymbol.oGridlist.Rows
                        frmTransactionSymbol.oGridlist.ForeColorMatrix(i, idx.Value) = m_ValueColor
                    Next
                    frmTransactionSymbol.PictureBoxItem.Refresh()
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
    Public Sub SetAvgColor()

        Try
            ' Recolours the Avg Price column of the main-grid rows, then of the detail rows when
            ' the window is showing data.
            If dictListTrade.Item(m_TradeType).Count > 0 AndAlso oGridlist.Rows > 0 Then
                For i As Integer = 1 To dictListTrade.Item(m_TradeType).Count
                    oGridlist.ForeColorMatrix(i, idx.AvgPrice) = m_AvgColor
                Next
                If frmTransactionSymbol IsNot Nothing AndAlso frmTransactionSymbol.Actived AndAlso frmTransactionSymbol.oGridlist.Rows > 0 Then
                    For i As Integer = 1 To frmTransactionSymbol.oGridlist.Rows
                        frmTransactionSymbol.oGridlist.ForeColorMatrix(i, idx.AvgPrice) = m_AvgColor
                    Next
                    frmTransactionSymbol.PictureBoxItem.Refresh()
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
    Public Sub SetVolumeColor()
        Try
            ' Recolours the Volume column in the same way as SetAvgColor.
            If dictListTrade.Item(m_TradeType).Count > 0 AndAlso oGridlist.Rows > 0 Then

                For i As Integer = 1 To dictListTrade.Item(m_TradeType).Count
                    oGridlist.ForeColorMatrix(i, idx.Volume) = m_VolumeColor
                Next
                If frmTransactionSymbol IsNot Nothing AndAlso frmTransactionSymbol.Actived AndAlso frmTransactionSymbol.oGridlist.Rows > 0 Then
                    For i As Integer = 1 To frmTransactionSymbol.oGridlist.Rows
                        frmTransactionSymbol.oGridlist.ForeColorMatrix(i, idx.Volume) = m_VolumeColor
                    Next
                    frmTransactionSymbol.PictureBoxItem.Refresh()
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Rewrites column 3 of each symbol's row as its Volume divided by a divisor, with thousands
    ''' separators and no decimals. The divisor is 1 unless DisplayVolume is on and BordLot is
    ''' numeric. For example, Volume 2500 with BordLot 100 shows "25" when DisplayVolume is on and
    ''' "2,500" when it is off.
    ''' </summary>
    Private Sub SetDisplayVolume()
        Dim decVolume As Decimal = 0
        Try
            Dim strSymbol As String
            Dim oitem As clsItem
            Dim i As Integer

            If dictListTrade.Count > 0 AndAlso dictListTrade.Item(m_TradeType).Count > 0 Then
                For Each strSymbol In dictListTrade.Item(m_TradeType).Keys
                    ' Reset for each symbol, so one symbol's board lot never carries over to the
                    ' next one.
                    decVolume = 1
                    If IsNumeric(dictListTrade.Item(m_TradeType).Item(strSymbol).BordLot) AndAlso m_DisplayVolume Then
                        decVolume = CInt(dictListTrade.Item(m_TradeType).Item(strSymbol).BordLot)
                    End If
                    ' The target row comes from the symbol's stored Row field, not from its
                    ' position in the loop.
                    oGridlist.TextMatrix((dictListTrade.Item(m_TradeType).Item(strSymbol).Row), 3) = FormatNumber((dictListTrade.Item(m_TradeType).Item(strSymbol).Volume / decVolume), 0, True)
                Next

                ' Detail rows follow ListOfTrade order, with trade i at row i + 1, and are divided
                ' by the detail symbol's own board lot.
                If frmTransactionSymbol IsNot Nothing AndAlso frmTransactionSymbol.Actived AndAlso frmTransactionSymbol.oGridlist.Rows > 0 AndAlso dictListTrade.Item(m_TradeType).ContainsKey(SymbolKeyDetail) Then
                    decVolume = 1
                    If IsNumeric(dictListTrade.Item(m_TradeType).Item(SymbolKeyDetail).BordLot) AndAlso m_DisplayVolume Then
                        decVolume = CInt(dictListTrade.Item(m_TradeType).Item(SymbolKeyDetail).BordLot)
                    End If
                    For i = 0 To dictListTrade.Item(m_TradeType).Item(SymbolKeyDetail).ListOfTrade.Count - 1
                        oitem = dictListTrade.Item(m_TradeType).Item(SymbolKeyDetail).ListOfTrade.Item(i)
                        frmTransactionSymbol.oGridlist.TextMatrix((i + 1), 3) = FormatNumber((oitem.Volume / CInt(decVolume)), 0, True)
                    Next

                    frmTransactionSymbol.PictureBoxItem.Refresh()
                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Called after every data change, so rows that were added or rebuilt get the configured
    ''' colours for every data column.
    ''' </summary>
    Public Sub SetFontAllColor()
        SetNormalColor()
        SetVolumeColor()
        SetValueColor()
        SetDateTimeColor()
        SetAvgColor()
    End Sub


#End Region

#Region "Data In"
    ''' <summary>
    ''' Applies one live message. Only the PD type, which adds a trade, and the DC type, which
    ''' removes one by its confirm number, are handled; any other type is ignored.
    ''' </summary>
    Public Sub DataIn(ByVal strDataIn As String)

        Dim objMessage As New Message
        Dim intVolume As Integer = 0
        Dim itemDataIn As clsItem = Nothing
        Dim intRow As Integer = 0
        Dim intMode As Integer = 0
        Dim bIsAdded As Boolean = False
        Dim dblVolume As Double = 0.0
        Dim dblValue As Double = 0.0
        Dim decAvgPrice As Double = 0.0

        Dim strSymbolKey As String = ""
        Dim oForeignItem As clsItem = Nothing
        Dim intTransaction As Integer


        Try
            ' Live messages are dropped while a request is pending, because GetWebservice has just
            ' cleared the dictionary and the reply will rebuild it.
            If Not bGetWs Then Exit Try

            ' Parses the raw text into typed fields; MsgType and the SET_PD field positions are
            ' read from the parsed message below.
            objMessage.DataInMsg(strDataIn)

            Select Case objMessage.MsgType
                Case "PD"
                    strSymbolKey = objMessage.GetValue(Message.SET_PD.SymbolKey)
                    ' The outer dictionary holds only the key that GetWebservice added, so a
                    ' message is accepted when the report is ALL or when its SymbolKey field
                    ' equals the current trade-type code.
                    If m_TradeType = "ALL" OrElse dictListTrade.ContainsKey(strSymbolKey) Then
                        itemDataIn = New clsItem
                        With itemDataIn
                            .ConfirmNo = objMessage.GetValue(Message.SET_PD.ConfirmNo)
                            .AvgPrice = FormatNumber(ChkValue(objMessage.GetValue(Message.SET_PD.Price)), 2, True)
                            .Volume = FormatNumber(ChkValue(objMessage.GetValue(Message.SET_PD.Volume)), 0, True)
                            .TimeStamp = objMessage.GetValue(Message.SET_PD.TimeStamp)
                            ' The symbol is read from the last field and the board lot from the
                            ' second-to-last, by position rather than by a SET_PD name.
                            .Symbol = objMessage.GetValue(objMessage.GetFieldCount - 1)
                            intVolume = CInt(objMessage.GetValue(objMessage.GetFieldCount - 2))
                            .Transaction = 1 'set value 1 for increase 1 with Transaction save
                            .Value = CalValueRealtime(.Volume, ChkValue(objMessage.GetValue(Message.SET_PD.Price)))
                        End With

                        ' For a new symbol, its row is the symbol count after adding it, so it is
                        ' appended below the existing rows. For example, with 4 symbols already
                        ' present the new one gets row 5 and Transaction 1.
                        If dictListTrade.Item(m_TradeType).ContainsKey(itemDataIn.Symbol) = False Then

                            dictListTrade.Item(m_TradeType).Add(itemDataIn.Symbol, New clsListOfItem)
                            intTransaction = 1
                            intRow = dictListTrade.Item(m_TradeType).Count
                            intMode = 1
                            dblVolume = itemDataIn.Volume
                            dblValue = itemDataIn.Value
                            decAvgPrice = CDbl(((dblValue * 1000000) / dblVolume).ToString("#,###.00"))
                            ' The placeholder row must be removed first, or the new symbol would
                            ' be painted below "No Information." instead of on row 1.
                            If bIsNoInformation Then
                                ClearGridlist()
                            End If
                            bIsAdded = True
                        Else
                            ' For a known symbol the totals accumulate. For example, stored Volume
                            ' 500, Value 2.0 and Transaction 3, plus a trade of 200 with Value
                            ' 0.8, give 700, 2.8 and 4.
                            intTransaction = dictListTrade.Item(m_TradeType).Item(itemDataIn.Symbol).ListOfTrade.Count + 1
                            intRow = dictListTrade.Item(m_TradeType).Item(itemDataIn.Symbol).Row
                            intMode = dictListTrade.Item(m_TradeType).Item(itemDataIn.Symbol).Transaction + 1
                            dblVolume = dictListTrade.Item(m_TradeType).Item(itemDataIn.Symbol).Volume + itemDataIn.Volume
                            dblValue = dictListTrade.Item(m_TradeType).Item(itemDataIn.Symbol).Value + itemDataIn.Value
                            decAvgPrice = CDbl(((dblValue * 1000000) / dblVolume).ToString("#,##0.00"))
                        End If
                        ' The trade is appended and every total is written back before
                        ' CalculateAvgPrice and the grid calls run, so they work on the updated
                        ' object.
                        dictListTrade.Item(m_TradeType).Item(itemDataIn.Symbol).ListOfTrade.Add(itemDataIn)
                        dictListTrade.Item(m_TradeType).Item(itemDataIn.Symbol).Row = intRow
                        dictListTrade.Item(m_TradeType).Item(itemDataIn.Symbol).SymbolKey = itemDataIn.Symbol
                        dictListTrade.Item(m_TradeType).Item(itemDataIn.Symbol).Transaction = intMode
                        dictListTrade.Item(m_TradeType).Item(itemDataIn.Symbol).Volume = dblVolume
                        dictListTrade.Item(m_TradeType).Item(itemDataIn.Symbol).Value = dblValue
                        dictListTrade.Item(m_TradeType).Item(itemDataIn.Symbol).BordLot = intVolume
                        dictListTrade.Item(m_TradeType).Item(itemDataIn.Symbol).CalculateAvgPrice()
                        ' A new symbol gets a new grid row through AddDataMaster; a known one has
                        ' its existing row repainted in place.
                        If bIsAdded Then
                            dictListTrade.Item(m_TradeType).Item(itemDataIn.Symbol).AddDataMaster(oGridlist)
                        Else
                            dictListTrade.Item(m_TradeType).Item(itemDataIn.Symbol).RefreshDataMaster(oGridlist)
                        End If
                        ' Only the symbol currently open in the detail window is forwarded to it,
                        ' and only while that window is active.
                        If itemDataIn.Symbol = SymbolKeyDetail Then
                            If frmTransactionSymbol IsNot Nothing AndAlso frmTransactionSymbol.Actived Then
                                frmTransactionSymbol.DataInItem(dictListTrade.Item(m_TradeType).Item(itemDataIn.Symbol))
                            End If
                        End If
                        ' Volume text, colours and sort order are reapplied after every message;
                        ' SortColumeDataIn keeps the user's chosen sort column and direction.
                        SetDisplayVolume()
                        SetFontAllColor()
                        SortColumeDataIn()
                        PictureBox1.Refresh()
                    End If
                Case "DC"

                    Dim decVolumeDC As Double
                    Dim decValueDC As Double
                    Dim strConfirmNoDC As String = ""
                    Dim strSymbolKeyDC As String = ""
                    strSymbolKey = objMessage.GetValue(Message.SET_PD.SymbolKey)
                    ' Uses the same trade-type filter as PD messages.
                    If m_TradeType = "ALL" OrElse dictListTrade.ContainsKey(strSymbolKey) Then
                        strConfirmNoDC = objMessage.GetValue(Message.SET_PD.ConfirmNo)
                        decVolumeDC = FormatNumber(ChkValue(objMessage.GetValue(Message.SET_PD.Volume)), 0, True)
                        strSymbolKeyDC = objMessage.GetValue(objMessage.GetFieldCount - 1)
                        decValueDC = CalValueRealtime(CInt(decVolumeDC), ChkValue(objMessage.GetValue(Message.SET_PD.Price)))
                        If dictListTrade.Item(m_TradeType).ContainsKey(strSymbolKeyDC) Then

                            ' The new totals are computed here but written back only if a trade
                            ' with a matching confirm number is found; otherwise the symbol keeps
                            ' its current figures.
                            intMode = dictListTrade.Item(m_TradeType).Item(strSymbolKeyDC).Transaction - 1
                            dblVolume = dictListTrade.Item(m_TradeType).Item(strSymbolKeyDC).Volume - decVolumeDC
                            dblValue = dictListTrade.Item(m_TradeType).Item(strSymbolKeyDC).Value - decValueDC

                            oForeignItem = Nothing
                            For Each oTradeItem As clsItem In dictListTrade.Item(m_TradeType).Item(strSymbolKeyDC).ListOfTrade
                                ' Confirm numbers are compared case-insensitively, and only the
                                ' first match is removed.
                                If oTradeItem.ConfirmNo.ToUpper = strConfirmNoDC.ToUpper Then
                                    oForeignItem = oTradeItem
                                    Exit For
                                End If
                            Next
                            If oForeignItem IsNot Nothing Then
                                dictListTrade.Item(m_TradeType).Item(strSymbolKeyDC).ListOfTrade.Remove(oForeignItem)
                                dictListTrade.Item(m_TradeType).Item(strSymbolKeyDC).Transaction = intMode
                                dictListTrade.Item(m_TradeType).Item(strSymbolKeyDC).Volume = dblVolume
                                dictListTrade.Item(m_TradeType).Item(strSymbolKeyDC).Value = dblValue
                                dictListTrade.Item(m_TradeType).Item(strSymbolKeyDC).CalculateAvgPrice()
                            End If
                        End If
                        If frmTransactionSymbol IsNot Nothing AndAlso frmTransactionSymbol.Actived AndAlso (strSymbolKeyDC = SymbolKeyDetail) Then
                            If dictListTrade.Item(m_TradeType).ContainsKey(strSymbolKeyDC) Then
                                frmTransactionSymbol.DataInItem(dictListTrade.Item(m_TradeType).Item(strSymbolKeyDC))
                            End If
                        End If

                        ' If trades remain, the symbol's row is repainted in place. Otherwise the
                        ' symbol is dropped and the whole main grid is rebuilt, with rows numbered
                        ' 1 to n in the order the dictionary enumerates the remaining symbols; for
                        ' example, removing one of three symbols leaves the other two on rows 1
                        ' and 2.
                        If dictListTrade.Item(m_TradeType).ContainsKey(strSymbolKeyDC) AndAlso dictListTrade.Item(m_TradeType).Item(strSymbolKeyDC).ListOfTrade.Count > 0 Then
                            dictListTrade.Item(m_TradeType).Item(strSymbolKeyDC).RefreshDataMaster(oGridlist)
                        Else
                            If dictListTrade.Item(m_TradeType).ContainsKey(strSymbolKeyDC) Then
                                dictListTrade.Item(m_TradeType).Remove(strSymbolKeyDC)
                            End If
                            oGridlist.RemoveAllItem()
                            Dim i As Integer = 0
                            For Each strKey As String In dictListTrade.Item(m_TradeType).Keys
                                i = i + 1
                                dictListTrade.Item(m_TradeType).Item(strKey).AddDataMasterForDataIn(oGridlist, i)
                            Next

                        End If

                        ' When the detail window's own symbol has no trades left, that window
                        ' shows its own placeholder row.
                        If dictListTrade.Item(m_TradeType).ContainsKey(strSymbolKeyDC) = False OrElse dictListTrade.Item(m_TradeType).Item(strSymbolKeyDC).ListOfTrade.Count <= 0 Then
                            If frmTransactionSymbol IsNot Nothing AndAlso frmTransactionSymbol.Actived AndAlso (strSymbolKeyDC = SymbolKeyDetail) Then
                                frmTransactionSymbol.AddNoInformation()
                            End If

                        End If
                        SetDisplayVolume()
                        SetFontAllColor()
                        SortColumeDataIn()
                        ' When the last symbol has gone, the main grid shows the "No Information."
                        ' row; a later PD message then clears it through bIsNoInformation.
                        If dictListTrade.Item(m_TradeType).Count <= 0 Then
                            AddNoInformation()
                        End If
                        PictureBox1.Refresh()
                    End If
            End Select

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try

    End Sub
#End Region

#Region "Sort Column Value"
    Private Sub SortColumeValue()
        Try
            ' After a full load the grid defaults to Value(M฿), largest first: SortProcess
            ' flips the direction of the current column, so Asc here sorts Desc.
            If oGridlist.Rows > 1 Then
                oGridlist.CurrentColumnSort = oGridlist.GetColumnByName("Value(M฿)")
                oGridlist.TypeSorting = StockGridList.TypeSort.Asc
                oGridlist.SortProcess(oGridlist.GetColumnByName("Value(M฿)"))
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

    Private Sub SortColumeDataIn()
        Try
            ' Sorting is skipped when the grid has one row or none.
            If oGridlist.Rows > 1 Then
                ' Nothing sorted yet (the load had one row or none): ordered as after a full load.
                If oGridlist.CurrentColumnSort Is Nothing Then SortColumeValue() : Exit Sub
                Dim strname As String = oGridlist.CurrentColumnSort.Name
                Dim type As StockGridList.TypeSort = oGridlist.TypeSorting
                oGridlist.CurrentColumnSort = oGridlist.GetColumnByName(strname)
                ' The stored direction is inverted first because SortProcess inverts it again. For
                ' example, Desc is set to Asc and comes back as Desc, so the user's visible order
                ' is kept.
                If type = StockGridList.TypeSort.Desc Then
                    oGridlist.TypeSorting = StockGridList.TypeSort.Asc
                Else
                    oGridlist.TypeSorting = StockGridList.TypeSort.Desc
                End If
                oGridlist.SortProcess(oGridlist.GetColumnByName(strname))
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
#End Region

#Region "Draw Main Table Grid"
    ''' <summary>
    ''' Adds one column per name in arrColNamesMain, with its width given as a percentage of
    ''' PictureBox1's width. For example, a width entry of 20 on a 500-pixel box gives a 100-pixel
    ''' column.
    ''' </summary>
    Private Sub DrawGridTrade()

        Try
            With oGridlist
                For i As Single = 0 To UBound(arrColNamesMain)
                    .AddColumn(arrColNamesMain(i), arrColWidthMain(i) * PictureBox1.Width / 100, m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.RightCenter)
                    .InitialEditColumn(arrColNamesMain(i), arrColWidthMain(i) * PictureBox1.Width / 100, StockGridList.TypeColumnSort.TypeInvisible)
                    ' Header cells are row 0, and the grid's column index is i + 1 because its
                    ' columns start at 1.
                    .FontBoldMatrix(0, i + 1) = True 'Bold Header
                    .ColumnBorderColor = m_GridColor
                Next
                .PictureBox = PictureBox1
                .ColumnHeaderVisible = True
                .CanSwapColumn = False
                .CanResizeColumn = True
                .CanSortByColumn = True
                .ColumnBorder3D = Border3DStyle.RaisedOuter
                .CanSelectionRow = False
                .AutoScrollBar = True
                ' Sorting uses these types, so Symbol sorts alphabetically and the figure columns
                ' sort numerically. The lookups by name depend on these names matching the header
                ' texts in arrColNamesMain.
                .GetColumnByName("Symbol").TypeColumn = StockGridList.TypeColumnSort.TypeAlphabet
                .GetColumnByName("Transaction").TypeColumn = StockGridList.TypeColumnSort.TypeNumeric
                .GetColumnByName("Volume").TypeColumn = StockGridList.TypeColumnSort.TypeNumeric
                .GetColumnByName("Value(M฿)").TypeColumn = StockGridList.TypeColumnSort.TypeNumeric
                .GetColumnByName("Avg Price").TypeColumn = StockGridList.TypeColumnSort.TypeNumeric

            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Empties the grid and then reapplies the header colours and bold text to row 0. A grid with
    ''' no rows is left alone. Also resets bIsNoInformation, since any placeholder row has been
    ''' removed.
    ''' </summary>
    Private Sub ClearGridlist()
        Try
            bIsNoInformation = False
            If oGridlist.Rows > 0 Then
                oGridlist.RemoveAllItem()

                For i As Single = 0 To UBound(arrColNamesMain)

                    With oGridlist
                        .ColumnBorderColor = m_GridColor
                        .BackColorMatrix(0, i + 1) = m_HeaderBgColor
                        .ForeColorMatrix(0, i + 1) = m_FontHeaderColor
                        .FontBoldMatrix(0, i + 1) = True
                    End With

                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
#End Region

#Region "Initial Combobox TradeType"
    ''' <summary>
    ''' The combo labels. Their order must match the code mapping in InitialComboTradeType and
    ''' ToolStripButton1_Click: 0 is ALL, 1 is B, 2 is F, 3 is Y and 4 is M.
    ''' </summary>
    Private arrTradeType() As String = New String() {"All", "Big Lot", "Foreign", "Buy-in", "Off-Hour"}
    Private Sub InitialComboTradeType()
        Try
            cmbReportType.Items.Clear()
            cmbReportType.Items.AddRange(arrTradeType)
            ' Only "ALL" is compared without regard to case or surrounding spaces. Any code other
            ' than these five leaves the combo with no selection.
            If m_TradeType.Trim.ToUpper = "ALL" Then
                cmbReportType.SelectedIndex = 0
            ElseIf m_TradeType = "B" Then
                cmbReportType.SelectedIndex = 1
            ElseIf m_TradeType = "F" Then
                cmbReportType.SelectedIndex = 2
            ElseIf m_TradeType = "Y" Then
                cmbReportType.SelectedIndex = 3
            ElseIf m_TradeType = "M" Then
                cmbReportType.SelectedIndex = 4
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
#End Region

#Region "Handle Call WebService"
    ''' <summary>
    ''' The outer key is the trade-type code, and only the one GetWebservice adds is present. The
    ''' inner key is the decoded symbol, and each value holds that symbol's totals, its row and its
    ''' ListOfTrade.
    ''' </summary>
    Private dictListTrade As Dictionary(Of String, Dictionary(Of String, clsListOfItem)) = Nothing
    Private Sub GetWebservice()
        Try
            ' bGetWs doubles as the "no request pending" flag; it is set back to True in the
            ' Finally of ws_ReturnValueCompleted (or below when sending fails), so a second click
            ' while loading does nothing.
            If bGetWs Then
                bGetWs = False
                SetControlEnabled(tsTopMenu, False)
                ' Old data is discarded before the request is sent, which is why DataIn ignores
                ' messages until the reply has rebuilt the dictionary.
                dictListTrade.Clear()

                dictListTrade.Add(m_TradeType, New Dictionary(Of String, clsListOfItem))
                RaiseEvent StartGetWS("", "")
                Dim strXMLParam As String = ""
                Dim strDayType As String = ""
                Dim oPeriod As clsPeriod = Nothing
                ' If cmbPeriod has no selected item, reading PeriodValue throws, and the Catch
                ' below restores bGetWs and the tool strip.
                oPeriod = CType(cmbPeriod.SelectedItem, clsPeriod)
                strDayType = oPeriod.PeriodValue
                ' Joined as "type|period|max"; for example, trade type F, selected period 5 and a
                ' largest period of 20 give "F|5|20".
                Dim astrParam() As String = {m_TradeType, "|", strDayType, "|", intMaxDayNumber}
                strXMLParam = String.Concat(astrParam)
                ' The call is asynchronous. The reply arrives in ws_ReturnValueCompleted, which
                ' re-enables the tool strip and bGetWs in its Finally.
                ws.ReturnValueAsync(m_KeyAuth, "0058", strXMLParam)

                ' The reply handler replaces this text with an empty remark as soon as the reply
                ' arrives.
                RaiseEvent SetRemarkDescription("Loading...")
            End If

        Catch ex As Exception
            bGetWs = True
            SetControlEnabled(tsTopMenu, True)
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Decodes the symbol fields of the reply; it is created in the constructor.
    ''' </summary>
    Private oEncryptDecrypt As TorneRel.Libraries.EncryptCharacter.EncryptCharacter = Nothing
    ''' <summary>
    ''' The reply is split on '#' into up to three sections. The first holds '|'-separated symbol
    ''' records, the second holds '|'-separated trade records for those symbols, and the third holds
    ''' a comma-separated date range. Each record's fields are separated by ';'.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Dim strSplit() As String = Nothing
        Dim GetDataByWS() As String = Nothing
        Dim strValue() As String = Nothing
        Dim strSymbol As String = ""
        Dim oTrade As clsItem = Nothing
        Dim strDate1 As String = ""
        Dim strDate2 As String = ""
        Dim strDatas As String = ""
        Dim bIsItemAdded As Boolean = False

        Try
            ' The grid is emptied first, so each reply fully replaces whatever was shown before.
            ClearGridlist()
            Try
                ' If reading Result throws, the error is swallowed and strDatas stays empty, so
                ' this call ends by showing the "No Information." row.
                strDatas = e.Result
            Catch ex As Exception
            End Try


            RaiseEvent SetRemarkDescription("")
            If strDatas <> "" Then
                GetDataByWS = strDatas.Split("#"c)
                Dim i As Integer

                If GetDataByWS(0) <> "" Then


                    strValue = GetDataByWS(0).Split("|"c)
                    For i = 0 To UBound(strValue)
                        ' Blank records and records without ';' are skipped.
                        If strValue(i).Trim <> "" AndAlso InStr(strValue(i), ";", CompareMethod.Text) > 0 Then
                            strSplit = strValue(i).Split(";"c)
                            Dim j As Integer = 0
                            ' The body does not use j, and the ContainsKey check means only the
                            ' first pass over a record adds the symbol.
                            For j = 0 To UBound(strSplit)
                                Try
                                    strSymbol = oEncryptDecrypt.Decode(strSplit(1))
                                    ' The dictionary key is the decoded symbol, as stored in
                                    ' SymbolKey and as PD lines give it (DataIn); trades in
                                    ' section 1 are matched by their symbol decoded the same way.
                                    If Not dictListTrade.Item(m_TradeType).ContainsKey(strSymbol) Then
                                        dictListTrade.Item(m_TradeType).Add(strSymbol, New clsListOfItem)
                                        With dictListTrade.Item(m_TradeType).Item(strSymbol)
                                            ' Symbol record fields are row, encoded symbol,
                                            ' transaction count, volume, value and board lot,
                                            ' assigned with implicit conversions.
                                            .Row = strSplit(0)
                                            .SymbolKey = strSymbol
                                            .Transaction = strSplit(2)
                                            .Volume = strSplit(3)
                                            .Value = strSplit(4)
                                            .BordLot = strSplit(5)
                                            'Add Reading Grid
                                            .AddDataMaster(oGridlist)
                                            bIsItemAdded = True
                                        End With
                                    End If

                                Catch ex As Exception
                                    ' A bad record is reported with this prefix, and the loop
                                    ' continues with the next one.
                                    RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, "Loop For : 1 : " & ex.Message)
                                End Try

                            Next
                        End If
                    Next
                    ' Runs once after all symbol rows exist, applying the volume text, colours and
                    ' the default Value sort.
                    SetDisplayVolume()
                    SetFontAllColor()
                    SortColumeValue()
                End If

                ' Trade record fields are encoded symbol, transaction, volume, value, confirm
                ' number, timestamp and average price.
                If GetDataByWS.Length >= 2 AndAlso GetDataByWS(1).Trim <> "" Then
                    strValue = Nothing
                    strSplit = Nothing
                    strSymbol = ""
                    strValue = GetDataByWS(1).Split("|"c)

                    For i = 0 To UBound(strValue)
                        If strValue(i).Trim <> "" Then

                            strSplit = strValue(i).Split(";"c)
                            strSymbol = oEncryptDecrypt.Decode(strSplit(0).Trim)

                            ' Trades are kept only for symbols that the first section already
                            ' added, so trades for any other symbol are dropped.
                            If dictListTrade.Item(m_TradeType).ContainsKey(strSymbol) Then
                                oTrade = New clsItem
                                With oTrade
                                    .Symbol = strSymbol
                                    .Transaction = strSplit(1)
                                    .Volume = strSplit(2)
                                    .Value = strSplit(3)
                                    .ConfirmNo = strSplit(4)
                                    .TimeStamp = strSplit(5)
                                    ' A non-numeric average price makes CDec throw to the outer
                                    ' Catch, which abandons the remaining trades and the date
                                    ' section, though the Finally still runs.
                                    .AvgPrice = CDec(strSplit(6))

                                    dictListTrade.Item(m_TradeType).Item(strSymbol).ListOfTrade.Add(oTrade)
                                    dictListTrade.Item(m_TradeType).Item(strSymbol).CalculateAvgPrice()
                                    ' The average price is recomputed and repainted after each
                                    ' trade is added, so the row is up to date once the loop ends.
                                    dictListTrade.Item(m_TradeType).Item(strSymbol).RefreshDataMasterAvgPrice(oGridlist)
                                End With

                            End If
                        End If
                    Next
                End If

                If GetDataByWS.Length >= 3 AndAlso GetDataByWS(2).Trim <> "" Then

                    Dim strDate() As String = Split(GetDataByWS(2).Trim, ",", -1, CompareMethod.Text)
                    If strDate IsNot Nothing Then

                        ' Both dates are needed. Each one that parses is reformatted as
                        ' day/month/year, and an unparsable one is shown as received.
                        If strDate.Length >= 2 Then
                            strDate1 = strDate(0).Trim
                            strDate2 = strDate(1).Trim
                            If strDate1 <> "" AndAlso IsDate(strDate1) Then
                                strDate1 = CDate(strDate1).ToString("dd/MM/yyyy")
                            End If
                            If strDate2 <> "" AndAlso IsDate(strDate2) Then
                                strDate2 = CDate(strDate2).ToString("dd/MM/yyyy")
                            End If

                            strRemarkDescription = "*Remark : Data between " & strDate1 & " - " & strDate2
                            ' The host receives the remark text, and the detail window is given
                            ' the stored copy when it opens.
                            RaiseEvent SetRemarkDescription(strRemarkDescription)
                        End If
                    End If
                End If

            End If


            ' Only the first section sets bIsItemAdded, so a reply with no symbol records shows
            ' the placeholder row.
            If bIsItemAdded = False Then AddNoInformation()
            PictureBox1.Refresh()

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)

        Finally
            ' Runs even after a failure, so the control always leaves the loading state: live
            ' messages and clicks are accepted again and the tool strip is re-enabled.
            bGetWs = True
            bLoaded = True
            RaiseEvent ItemChanged(m_TradeType)
            RaiseEvent LoadComplete("", "")
            SetControlEnabled(tsTopMenu, True)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one empty row whose first cell is merged across all columns and shows "No Information."
    ''' in red. bIsNoInformation is set first so the next added symbol clears this row.
    ''' </summary>
    Private Sub AddNoInformation()
        Try
            bIsNoInformation = True
            oGridlist.AddItem("")
            oGridlist.MergeColumnMatrix(1, 1) = oGridlist.Cols
            oGridlist.TextMatrix(1, 1) = "No Information."
            oGridlist.TextAlignMatrix(1, 1) = StockGridList.TextAlign.RightCenter
            oGridlist.ForeColorMatrix(1, 1) = Color.Red
        Catch ex As Exception
            ' Unlike the other methods, this one rethrows, so the caller's Catch reports the
            ' failure with this method's name prefixed.
            Throw New Exception(System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message)
        End Try
    End Sub
#End Region

#Region "Handle combo list"
    ''' <summary>
    ''' Fills cmbPeriod from Periods and selects the saved period, or the first one if none matches.
    ''' For example, "1 Day;1|5 Days;5" adds two items and sets intMaxDayNumber to 5.
    ''' </summary>
    Private Sub InitialPeriod()
        Dim oPeriod As clsPeriod

        Dim sTradeInfo() As String
        Dim strPeriod As String
        Dim strTradeInfos() As String
        Dim nIdx As Integer
        Dim oCurPeriod As clsPeriod

        Try

            oPeriod = Nothing
            cmbPeriod.Items.Clear()

            If Periods.Trim <> "" Then
                strPeriod = ""
                strTradeInfos = Split(Periods, "|", -1, CompareMethod.Text)
                sTradeInfo = Nothing
                For nIdx = 0 To UBound(strTradeInfos)
                    strPeriod = strTradeInfos(nIdx).Trim
                    If strPeriod <> "" Then
                        sTradeInfo = Split(strPeriod, ";", -1, CompareMethod.Text)
                        oCurPeriod = New clsPeriod
                        With oCurPeriod
                            .PeriodName = sTradeInfo(0).Trim
                            .PeriodValue = sTradeInfo(1).Trim
                            ' Matching ignores case and surrounding spaces; if several values
                            ' match, the last one is selected.
                            If SavePeriod IsNot Nothing AndAlso .PeriodValue.Trim.ToLower = SavePeriod.Trim.ToLower Then
                                oPeriod = oCurPeriod
                            End If
                        End With
                        cmbPeriod.Items.Add(oCurPeriod)
                        ' Raises intMaxDayNumber to each larger value. A non-numeric value throws
                        ' here, which stops the loop and skips the selection below.
                        If CDbl(oCurPeriod.PeriodValue) >= intMaxDayNumber Then intMaxDayNumber = CInt(oCurPeriod.PeriodValue)
                    End If
                Next

            Else
                ' With no periods configured, the period label, combo and separator are hidden.
                ToolStripSeparatorPeriod.Visible = False
                lblPeriod.Visible = False
                cmbPeriod.Visible = False

            End If

            If SavePeriod <> "" AndAlso oPeriod IsNot Nothing Then
                cmbPeriod.SelectedItem = oPeriod
            Else
                cmbPeriod.SelectedIndex = 0
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try

    End Sub

#End Region

#Region "Webservice Call"
    ''' <summary>
    ''' Runs only once, because bLoaded is set in the Finally even if a step fails. The order
    ''' matters: the trade type needs a default before the combo is selected, the periods must exist
    ''' before GetWebservice reads cmbPeriod, and the grid columns must exist before the header
    ''' styles are applied.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If bLoaded = False Then


                If m_TradeType = "" Then m_TradeType = "ALL"
                InitialPeriod()
                InitialComboTradeType()
                DrawGridTrade()
                GetWebservice()
                ' These are applied here because the property setters skipped them while bLoaded
                ' was False.
                SetHeaderBgColor()
                SetFontHeaderColor()
                SetSortHeaderBgColor()
                SetGridColor()
                SetBgColor()
                SetFont()
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        Finally
            bLoaded = True
            PictureBox1.Focus()
        End Try
    End Sub
#End Region

#Region "Initial Usercontrol"
    ''' <summary>
    ''' The symbol last opened in the detail window. DataIn forwards PD and DC updates for this
    ''' symbol only.
    ''' </summary>
    Public SymbolKeyDetail As String
    Private i As Integer = 0

    ''' <summary>
    ''' Creates the grid, proxy, dictionary and decoder before any property can use them; setters
    ''' such as URL and SetIProxy write to ws directly.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        oGridlist = New StockGridList
        ws = New TorneRel.Libraries.WebService.wsRef.Service
        dictListTrade = New Dictionary(Of String, Dictionary(Of String, clsListOfItem))
        oEncryptDecrypt = New TorneRel.Libraries.EncryptCharacter.EncryptCharacter
        SetControlItems()
    End Sub

    Private Sub wcTradeReportSummary_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try


        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

    Private Sub wcTradeReportSummary_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        Try
            ' Wheel events on the control are forwarded so the grid can scroll.
            oGridlist.OnMouseWheel(sender, e)
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
    Private Sub PictureBox1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseClick
        ' Tells the host this control was clicked, and takes focus so that later wheel events
        ' reach the grid.
        RaiseEvent Activated()
        PictureBox1.Focus()
    End Sub

    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Try
            If bLoaded Then
                ' The grid's OnMouseDown must return True before RowSel is read.
                If oGridlist.OnMouseDown(e.X, e.Y) = False Then Exit Sub
                If e.Button = System.Windows.Forms.MouseButtons.Left Then

                    Dim nRow As Integer = 0
                    nRow = oGridlist.RowSel

                    ' Row 0 is the header and an empty Symbol cell is not a symbol, so neither
                    ' opens a window; the symbol must also still be in the dictionary.
                    If oGridlist IsNot Nothing AndAlso dictListTrade.Item(m_TradeType).Count > 0 AndAlso nRow > 0 AndAlso oGridlist.TextMatrix(nRow, idx.Symbol) <> "" AndAlso e.Button = System.Windows.Forms.MouseButtons.Left Then
                        SymbolKeyDetail = oGridlist.TextMatrix(nRow, idx.Symbol)
                        If dictListTrade.Item(m_TradeType).ContainsKey(SymbolKeyDetail) Then

                            If frmTransactionSymbol Is Nothing Then
                                ' The window is created once and reused, with its contents
                                ' repainted for the chosen symbol each time.
                                frmTransactionSymbol = New TorneRel.Windows.Forms.TradeReportSummary.frmTransactionSymbol(Me)
                            End If
                            frmTransactionSymbol.RemarkDescription = strRemarkDescription
                            frmTransactionSymbol.SymbolList = SymbolKeyDetail
                            frmTransactionSymbol.PainDataDetail(dictListTrade.Item(m_TradeType).Item(SymbolKeyDetail))
                            frmTransactionSymbol.SortColume()
                            ' ShowDialog is modal, so this handler returns only after the detail
                            ' window closes. Meanwhile DataIn and the Set methods update the
                            ' window through SymbolKeyDetail and Actived.
                            frmTransactionSymbol.ShowDialog()

                        End If
                    End If

                End If

            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub


    Private Sub SetControlItems()
        Try

            ' Exposed through MyComboBoxs so the host can reach both tool-strip combos.
            oMyComboBoxs = New List(Of ToolStripComboBox)
            oMyComboBoxs.Add(cmbPeriod)
            oMyComboBoxs.Add(cmbReportType)
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try

    End Sub


    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Try
            If bLoaded Then

                ' As in the double-click handler, the grid's OnMouseDown must return True before
                ' RowSel is read.
                If oGridlist.OnMouseDown(e.X, e.Y) = False Then Exit Sub

                Dim nRow As Integer = 0
                nRow = oGridlist.RowSel

                If oGridlist IsNot Nothing AndAlso dictListTrade.Item(m_TradeType).Count > 0 AndAlso nRow > 0 AndAlso oGridlist.TextMatrix(nRow, idx.Symbol) <> "" Then

                    ' Right-click raises OpenWith with the symbol, left-click raises Drag with the
                    ' symbol and NormalColor, and any other button raises OpenWith with an empty
                    ' string.
                    If e.Button = System.Windows.Forms.MouseButtons.Right Then
                        RaiseEvent OpenWith(oGridlist.TextMatrix(nRow, idx.Symbol))
                    ElseIf e.Button = System.Windows.Forms.MouseButtons.Left Then
                        RaiseEvent Drag(oGridlist.TextMatrix(nRow, idx.Symbol), m_NormalColor)
                    Else
                        RaiseEvent OpenWith("")
                    End If
                End If

            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
    Private Sub oGridlist_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridlist.MouseLeave
        Dim bToolTipActive As Boolean = False
        Try
            ' Raised with False on every leave, even while a request is pending; only the cursor
            ' update below is skipped then.
            RaiseEvent MouseLeaveColumn(bToolTipActive)

            If bGetWs = False Then Exit Sub
            ' Shows the hand cursor over non-empty first-column cells of data rows and the default
            ' cursor everywhere else.
            If Row > 0 AndAlso Col = 1 AndAlso Row <= oGridlist.Rows AndAlso Trim(oGridlist.TextMatrix(Row, Col)) <> "" Then

                PictureBox1.Cursor = Cursors.Hand
            Else
                PictureBox1.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub

    Private Sub oGridlist_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridlist.MouseOver
        If bGetWs = False Then Exit Sub

        Try
            ' Only header cells with non-numeric text report a column name to the host; every
            ' other cell reports an empty string.
            If Row = 0 AndAlso Row <= oGridlist.Rows AndAlso Trim(oGridlist.TextMatrix(Row, Col)) <> "" AndAlso Not IsNumeric(oGridlist.TextMatrix(Row, Col)) Then
                RaiseEvent MouseOverColumn(oGridlist.TextMatrix(Row, Col).Trim)
            Else
                RaiseEvent MouseOverColumn("")
            End If
            If Row > 0 AndAlso Col = 1 AndAlso Row <= oGridlist.Rows AndAlso Trim(oGridlist.TextMatrix(Row, Col)) <> "" Then

                PictureBox1.Cursor = Cursors.Hand
            Else
                PictureBox1.Cursor = Cursors.Default
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
    Public Sub btnMsgPD_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Sends a fixed PD message through DataIn, stamped with the current time.
        DataIn("PD,DN-1-1361848191504-1;1215;700;235;F;" & Now.ToString("yyyy-MM-dd HH:mm:ss") & ";3.8;3.7;100;BBL-F")
    End Sub

    Public Sub btnMsgDC_Click(sender As Object, e As EventArgs) Handles Button2.Click

        ' Sends the same payload as the PD button with the DC type, so it targets the trade that
        ' the PD button adds.
        DataIn("DC,DN-1-1361848191504-1;1215;700;235;F;" & Now.ToString("yyyy-MM-dd HH:mm:ss") & ";3.8;3.7;100;BBL-F")
    End Sub
    Private Overloads Sub ToolStripButton1_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton1.Click
        Try


            ' Maps the combo index back to the codes used by InitialComboTradeType: 1 is B, 2 is
            ' F, 3 is Y, 4 is M and any other index is ALL.
            If cmbReportType.SelectedIndex >= 0 Then

                If cmbReportType.SelectedIndex = 1 Then
                    m_TradeType = "B"
                ElseIf cmbReportType.SelectedIndex = 2 Then
                    m_TradeType = "F"
                ElseIf cmbReportType.SelectedIndex = 3 Then
                    m_TradeType = "Y"
                ElseIf cmbReportType.SelectedIndex = 4 Then
                    m_TradeType = "M"
                Else
                    m_TradeType = "ALL"
                End If

                ' SavePeriod is updated so the host can read back the chosen period. GetWebservice
                ' does nothing if a request is still pending.
                SavePeriod = CType(cmbPeriod.SelectedItem, clsPeriod).PeriodValue
                GetWebservice()
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().ToString, ex.Message)
        End Try
    End Sub
#End Region

End Class
