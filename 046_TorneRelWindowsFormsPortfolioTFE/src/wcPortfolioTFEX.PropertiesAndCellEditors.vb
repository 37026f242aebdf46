' Holds the portfolio control's public settings and the helpers that edit and redraw its grids,
' which are painted onto four picture boxes (PictureBox1 head, PictureBox2 main, PictureBox3
' offset, PictureBox4 average cost, as wired in GetDC). Most appearance setters do nothing when
' the value is unchanged, only store it before Loaded is set, and afterwards push it through a Set
' routine and repaint the affected boxes. Connection setters copy one value to the three web
' service clients LoadWebService, WebServices and WebServicesDefault. The editing helpers lay a
' combo box, date picker or text box over a cell of oGridMain, and each one opens only when the
' earlier cells in the order side, cLS, date time, price and contract are filled. Every Sub and
' Function in the Function region catches its own exceptions and reports the declaring type and
' method name to DetectErrorMsg.
Partial Class wcPortfolioTFEX
    Inherits System.Windows.Forms.UserControl

#Region "Property"

#Region "Spin_BuyImpact"
    ''' <summary>
    ''' Repaints only PictureBox2 and PictureBox3, the main and offset grids; the head and average
    ''' cost boxes are left as they are.
    ''' </summary>
    Public Property DateTimeColor() As Color
        Get
            Return m_DateTimeColor
        End Get
        Set(ByVal value As Color)
            ' Setting the same color again skips the Set routine and both repaints, so a caller
            ' can assign it on every update without redrawing.
            If m_DateTimeColor <> value Then
                m_DateTimeColor = value
                If Loaded Then
                    SetDateTimeColor()
                    Me.PictureBox2.Refresh()
                    Me.PictureBox3.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike DateTimeColor, a change here repaints all four picture boxes after SetValueColor has
    ''' run.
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
                    Me.PictureBox1.Refresh()
                    Me.PictureBox2.Refresh()
                    Me.PictureBox3.Refresh()
                    Me.PictureBox4.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Plain stored value; setting it triggers no redraw and no web service call.
    ''' </summary>
    Public Property User() As String
        Get
            Return m_User
        End Get
        Set(ByVal value As String)
            m_User = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Write-only fan-out: the same proxy object goes to all three clients, and no getter exists to
    ''' read it back, so callers must keep their own copy.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            LoadWebService.Proxy = value
            WebServices.Proxy = value
            WebServicesDefault.Proxy = value
        End Set
    End Property
    ''' <summary>
    ''' The integer is passed through unchanged to each client's Timeout; no range check is done
    ''' here, so its meaning and limits are those of the clients.
    ''' </summary>
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            LoadWebService.Timeout = value
            WebServices.Timeout = value
            WebServicesDefault.Timeout = value
        End Set
    End Property
    ''' <summary>
    ''' Like the other connection setters, this must be assigned after the three clients exist,
    ''' because each line dereferences one of them directly and there is no Try block.
    ''' </summary>
    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            LoadWebService.MyKeepAlive = value
            WebServices.MyKeepAlive = value
            WebServicesDefault.MyKeepAlive = value
        End Set
    End Property
    ''' <summary>
    ''' Sets the SOAP protocol version on all three clients together so they stay in step.
    ''' </summary>
    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            LoadWebService.SoapVersion = value
            WebServices.SoapVersion = value
            WebServicesDefault.SoapVersion = value
        End Set
    End Property
    ''' <summary>
    ''' The same Version instance is assigned to each client's MyHttpVersion.
    ''' </summary>
    Public WriteOnly Property SetMyHttpVersion() As Version
        Set(ByVal value As Version)
            LoadWebService.MyHttpVersion = value
            WebServices.MyHttpVersion = value
            WebServicesDefault.MyHttpVersion = value
        End Set
    End Property

#Region "Alert"
    ''' <summary>
    ''' Flash, MaxContract and FlashColor are only stored; none of them repaints, so they take
    ''' effect the next time other code reads them.
    ''' </summary>
    Public Property Flash() As Boolean
        Get
            Return m_Flash
        End Get
        Set(ByVal value As Boolean)
            m_Flash = value
        End Set
    End Property
    Public Property MaxContract() As Integer
        Get
            Return m_MaxContract
        End Get
        Set(ByVal value As Integer)
            m_MaxContract = value
        End Set
    End Property
    Public Property FlashColor() As Color
        Get
            Return m_FlashColor
        End Get
        Set(ByVal value As Color)
            m_FlashColor = value
        End Set
    End Property

#End Region

#Region "NetPL"
    ''' <summary>
    ''' The NetPL values are plain fields with no validation and no redraw.
    ''' </summary>
    Public Property NETPL() As Double
        Get
            Return m_NETPL
        End Get
        Set(ByVal value As Double)
            m_NETPL = value
        End Set
    End Property
    Public Property NETCash() As Double
        Get
            Return m_NETCash
        End Get
        Set(ByVal value As Double)
            m_NETCash = value
        End Set
    End Property
    Public Property NETCM() As Double
        Get
            Return m_NETCM
        End Get
        Set(ByVal value As Double)
            m_NETCM = value
        End Set
    End Property
#End Region

#Region "Color"
    ''' <summary>
    ''' Header font color change reruns SetFontHeaderColor and repaints all four boxes, but only
    ''' after Loaded.
    ''' </summary>
    Public Property FontHeaderColor() As Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal value As Color)
            If m_FontHeaderColor <> value Then
                m_FontHeaderColor = value
                If Loaded Then
                    SetFontHeaderColor()
                    Me.PictureBox1.Refresh()
                    Me.PictureBox2.Refresh()
                    Me.PictureBox3.Refresh()
                    Me.PictureBox4.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same pattern as FontHeaderColor: ignored when unchanged, stored before Loaded, applied and
    ''' repainted afterwards.
    ''' </summary>
    Public Property HeaderBgColor() As Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal value As Color)
            If m_HeaderBgColor <> value Then
                m_HeaderBgColor = value
                If Loaded Then
                    SetHeaderBgColor()
                    Me.PictureBox1.Refresh()
                    Me.PictureBox2.Refresh()
                    Me.PictureBox3.Refresh()
                    Me.PictureBox4.Refresh()
                End If
            End If
        End Set
    End Property
#End Region

#Region "Font"
    ''' <summary>
    ''' A font change alters text extents, so SetMinColumnWidth runs before the four
    ''' ResizePicturebox calls, and the refreshes come last. SetPositionControl also builds its
    ''' editor font from m_FontName, so overlay editors pick up the new name the next time they are
    ''' shown.
    ''' </summary>
    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            If m_FontName <> value Then
                m_FontName = value
                If Loaded Then
                    SetFontName()
                    SetMinColumnWidth()
                    ResizePicturebox1()
                    ResizePicturebox2()
                    ResizePicturebox3()
                    ResizePicturebox4()
                    Me.PictureBox1.Refresh()
                    Me.PictureBox2.Refresh()
                    Me.PictureBox3.Refresh()
                    Me.PictureBox4.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same sequence as FontName; SetPositionControl reads m_FontSize as well, so the editors
    ''' follow this value.
    ''' </summary>
    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            If m_FontSize <> value Then
                m_FontSize = value
                If Loaded Then
                    SetFontSize()
                    SetMinColumnWidth()
                    ResizePicturebox1()
                    ResizePicturebox2()
                    ResizePicturebox3()
                    ResizePicturebox4()
                    Me.PictureBox1.Refresh()
                    Me.PictureBox2.Refresh()
                    Me.PictureBox3.Refresh()
                    Me.PictureBox4.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Background changes repaint only PictureBox2, the main grid.
    ''' </summary>
    Public Property BgColor() As Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal value As Color)
            If m_BgColor <> value Then
                m_BgColor = value
                If Loaded Then
                    SetBgColor()
                    Me.PictureBox2.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Highlight changes also repaint only PictureBox2.
    ''' </summary>
    Public Property HighLightColor() As Color
        Get
            Return m_HighLightColor
        End Get
        Set(ByVal value As Color)
            If m_HighLightColor <> value Then
                m_HighLightColor = value
                If Loaded Then
                    SetHighLightColor()
                    Me.PictureBox2.Refresh()
                End If
            End If
        End Set
    End Property
#End Region

#Region "Comboxbox"
    ''' <summary>
    ''' String view of a Double field: the getter applies CStr and the setter CDbl, both using the
    ''' current culture. Setting "1500.50" stores 1500.5 and reads back as "1500.5". A non-numeric
    ''' string makes CDbl throw, and with no Try here the exception reaches the caller.
    ''' </summary>
    Public Property CashBalance() As String
        Get
            Return CStr(m_CashBalance)
        End Get
        Set(ByVal value As String)
            m_CashBalance = CDbl(value)
        End Set
    End Property
    ''' <summary>
    ''' CommVate, Vate, NETMM and NETIM are stored as given, with no redraw.
    ''' </summary>
    Public Property CommVate() As Double
        Get
            Return m_CommVate
        End Get
        Set(ByVal value As Double)
            m_CommVate = value
        End Set
    End Property
    Public Property Vate() As Double
        Get
            Return m_Vate
        End Get
        Set(ByVal value As Double)
            m_Vate = value
        End Set
    End Property
    Public Property NETMM() As Double
        Get
            Return m_NETMM
        End Get
        Set(ByVal value As Double)
            m_NETMM = value
        End Set
    End Property
    Public Property NETIM() As Double
        Get
            Return m_NETIM
        End Get
        Set(ByVal value As Double)
            m_NETIM = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Only SetGridColor waits for Loaded; the four Refresh calls run whenever the color changes,
    ''' even before Loaded is set.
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
                End If
                Me.PictureBox1.Refresh()
                Me.PictureBox2.Refresh()
                Me.PictureBox3.Refresh()
                Me.PictureBox4.Refresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' After Loaded, toggling reruns initialAutoComplete, which switches the combo's style and
    ''' suggestion mode together.
    ''' </summary>
    Public Property AutoComplete() As Boolean
        Get
            Return m_AutoComplete
        End Get
        Set(ByVal value As Boolean)
            If m_AutoComplete <> value Then
                m_AutoComplete = value
                If Loaded Then
                    initialAutoComplete()
                End If
            End If
        End Set
    End Property

#Region "Color"
    ''' <summary>
    ''' NoChgColor, DownColor and UpColor all go through SetFontColor, so changing any one of them
    ''' reapplies the font colors and repaints all four boxes.
    ''' </summary>
    Public Property NoChgColor() As Color
        Get
            Return m_NoChgColor
        End Get
        Set(ByVal value As Color)
            If m_NoChgColor <> value Then
                m_NoChgColor = value
                If Loaded Then
                    SetFontColor()
                    Me.PictureBox1.Refresh()
                    Me.PictureBox2.Refresh()
                    Me.PictureBox3.Refresh()
                    Me.PictureBox4.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property DownColor() As Color
        Get
            Return m_DownColor
        End Get
        Set(ByVal value As Color)
            If m_DownColor <> value Then
                m_DownColor = value
                If Loaded Then
                    SetFontColor()
                    Me.PictureBox1.Refresh()
                    Me.PictureBox2.Refresh()
                    Me.PictureBox3.Refresh()
                    Me.PictureBox4.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property UpColor() As Color
        Get
            Return m_UpColor
        End Get
        Set(ByVal value As Color)
            If m_UpColor <> value Then
                m_UpColor = value
                If Loaded Then
                    SetFontColor()
                    Me.PictureBox1.Refresh()
                    Me.PictureBox2.Refresh()
                    Me.PictureBox3.Refresh()
                    Me.PictureBox4.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' NormalColor has its own SetNormalColor routine but the same repaint of all four boxes.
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
                    Me.PictureBox1.Refresh()
                    Me.PictureBox2.Refresh()
                    Me.PictureBox3.Refresh()
                    Me.PictureBox4.Refresh()
                End If
            End If
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Typed as Object, so &lt;&gt; here is VB's late-bound comparison; the assignment is skipped
    ''' when that comparison finds the values equal.
    ''' </summary>
    Public Property KeyAuth() As Object
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal value As Object)
            If value <> m_KeyAuth Then
                m_KeyAuth = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' One address is written to all three clients, replacing whatever Url each one had, and it is
    ''' stored even when empty.
    ''' </summary>
    Public Property URL() As String
        Get
            Return m_URL
        End Get
        Set(ByVal value As String)
            m_URL = value
            WebServices.Url = m_URL
            WebServicesDefault.Url = m_URL
            LoadWebService.Url = m_URL
        End Set
    End Property
    ''' <summary>
    ''' Chooses a box by comparing the ActivePicturebox string with control names; any other value,
    ''' including an empty string, falls through to PictureBox4.
    ''' </summary>
    Public ReadOnly Property PictureBox() As System.Windows.Forms.PictureBox
        Get
            If ActivePicturebox = "PictureBox1" Then
                Return PictureBox1
            End If
            If ActivePicturebox = "PictureBox2" Then
                Return PictureBox2
            End If
            If ActivePicturebox = "PictureBox3" Then
                Return PictureBox3
            End If
            Return PictureBox4
        End Get
    End Property

#End Region


#Region "Function"
    ''' <summary>
    ''' Applies m_BgTextBoxColor to the four text boxes only; the combo boxes and dtpMain keep their
    ''' own back color.
    ''' </summary>
    Public Sub SetBgTextBoxColor()
        Try
            TextBox_CashBalance.BackColor = m_BgTextBoxColor
            TextBox_Contract.BackColor = m_BgTextBoxColor
            TextBox_OffSetPrice.BackColor = m_BgTextBoxColor
            TextBox_Price.BackColor = m_BgTextBoxColor
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same four text boxes as SetBgTextBoxColor, setting the foreground color.
    ''' </summary>
    Public Sub SetFontTextBoxColor()
        Try
            TextBox_CashBalance.ForeColor = m_FontTextBoxColor
            TextBox_Contract.ForeColor = m_FontTextBoxColor
            TextBox_OffSetPrice.ForeColor = m_FontTextBoxColor
            TextBox_Price.ForeColor = m_FontTextBoxColor
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Handles a symbol dropped onto grid row Row. The drop is ignored unless FlagGetWs is True.
    ''' Row 1 is rejected and the symbol cleared. Otherwise the symbol is checked against the
    ''' autocomplete list: unknown symbols go to CheckStepAgian and known ones to GetWebServices.
    ''' </summary>
    Private Sub GetWsFromDragSymbol(ByVal Row As Integer, ByVal Col As Integer)
        Try
            If FlagGetWs = True Then
                ' Mains are numbered from grid row 2 (see InnitialPages), so grid row 5 maps to
                ' Mains.Item(3). A row beyond the list throws, which is logged, and strDragSymbol
                ' then stays set.
                If Row > 1 Then
                    If strDragSymbol <> "" Then
                        oPages.ActivePage.ActiveMain = oPages.ActivePage.ListOfMains.Mains.Item(Row - 2)
                        oPages.ActivePage.ActiveMain.Row = Row
                    End If
                End If

                If Row = 1 Then
                    strDragSymbol = ""
                    Exit Sub
                End If
                If strDragSymbol <> "" Then
                    If CheckInAutoComplete(strDragSymbol) = False Then
                        CheckStepAgian()
                    Else
                        GetWebServices(strDragSymbol)
                    End If
                End If
            End If
            ' Clearing on every path that does not throw means a dropped symbol is handled at most
            ' once, and when FlagGetWs is False it is simply discarded.
            strDragSymbol = ""

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Switches to tabMain only when the active page's TypePages is not Main; a missing ActivePage
    ''' throws, and the exception is logged.
    ''' </summary>
    Public Sub SelectTabMain()
        Try
            If oPages.ActivePage.TypePages <> clsPages.TypePage.Main Then
                Me.tabPortfolio.SelectedTab = Me.tabMain
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Appends Page pages, each with Row main rows and Row offset rows numbered 2 to Row+1, because
    ''' grid row 1 is not a data row. For Page=2 and Row=3 this adds two pages whose rows are 2, 3
    ''' and 4. Earlier pages are not cleared. With Page=0 on an empty list, Item(0) throws and is
    ''' logged.
    ''' </summary>
    Public Sub InnitialPages(ByVal Page As Integer, ByVal Row As Integer)
        Try
            For i As Integer = 1 To Page
                Dim oPage As New clsPages
                Dim oListOfMains As New clsListOfMain
                Dim oListOfOffSets As New clsListOfOffSet
                For m As Integer = 1 To Row
                    Dim oMain As New clsMain
                    oMain.Row = m + 1
                    oListOfMains.Mains.Add(oMain)
                    Dim oOffSet As New clsOffSet
                    oOffSet.Row = m + 1
                    oListOfOffSets.OffSet.Add(oOffSet)

                Next m
                oPage.ListOfMains = oListOfMains
                oPage.ListOfOffSets = oListOfOffSets
                oPages.ListOfPages.Add(oPage)
            Next
            ' Item(0) is the first page in the whole list, not the first page added by this call.
            oPages.ActivePage = oPages.ListOfPages.Item(0)

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Draws straight onto the main grid's device context instead of invalidating the box, so only
    ''' this cell is repainted, and only when its text actually changed.
    ''' </summary>
    Public Sub RefreshTextMatrix(ByVal row As Integer, ByVal column As Integer, ByVal Value As String)
        Try
            If oGridMain.TextMatrix(row, column) <> Value Then
                ' GetDC recreates every Graphics before drawing, so gDCMain belongs to the current
                ' PictureBox2 handle.
                Call GetDC()
                oGridMain.TextMatrix(row, column) = Value
                oGridMain.DrawCell(row, column, gDCMain)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Offset counterpart of RefreshTextMatrix, writing to oGridOffSet and drawing with gDCOffSet
    ''' on PictureBox3.
    ''' </summary>
    Public Sub RefreshTextMatrixOffSet(ByVal row As Integer, ByVal column As Integer, ByVal Value As String)
        Try
            If oGridOffSet.TextMatrix(row, column) <> Value Then
                Call GetDC()
                oGridOffSet.TextMatrix(row, column) = Value
                oGridOffSet.DrawCell(row, column, gDCOffSet)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the text refreshes, this does not call GetDC, so it draws with whatever gDCMain the
    ''' last GetDC call left.
    ''' </summary>
    Public Sub RefreshFontColor(ByVal row As Integer, ByVal column As Integer, ByVal FontColor As System.Drawing.Color)
        Try
            If oGridMain.ForeColorMatrix(row, column) <> FontColor Then
                oGridMain.ForeColorMatrix(row, column) = FontColor
                oGridMain.DrawCell(row, column, gDCMain)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Each box has two Graphics: a field here (gDCHead, gDCMain, gDCOffSet, gDCAvgCost) and the
    ''' grid object's gDC. Both are disposed before being replaced, so repeated calls do not pile up
    ''' handles. Reading Handle creates the window handle if it does not exist yet. An exception
    ''' part way through leaves the later pairs unchanged.
    ''' </summary>
    Public Sub GetDC()
        Try
            If gDCHead IsNot Nothing Then gDCHead.Dispose()
            gDCHead = Graphics.FromHwnd(PictureBox1.Handle)
            If oGridHead.gDC IsNot Nothing Then oGridHead.gDC.Dispose()
            oGridHead.gDC = Graphics.FromHwnd(PictureBox1.Handle)

            If gDCMain IsNot Nothing Then gDCMain.Dispose()
            gDCMain = Graphics.FromHwnd(PictureBox2.Handle)
            If oGridMain.gDC IsNot Nothing Then oGridMain.gDC.Dispose()
            oGridMain.gDC = Graphics.FromHwnd(PictureBox2.Handle)

            If gDCOffSet IsNot Nothing Then gDCOffSet.Dispose()
            gDCOffSet = Graphics.FromHwnd(PictureBox3.Handle)
            If oGridOffSet.gDC IsNot Nothing Then oGridOffSet.gDC.Dispose()
            oGridOffSet.gDC = Graphics.FromHwnd(PictureBox3.Handle)
            If gDCAvgCost IsNot Nothing Then gDCAvgCost.Dispose()
            gDCAvgCost = Graphics.FromHwnd(PictureBox4.Handle)
            If oGridAvgCost.gDC IsNot Nothing Then oGridAvgCost.gDC.Dispose()
            oGridAvgCost.gDC = Graphics.FromHwnd(PictureBox4.Handle)
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Hides the cell editors; TextBox_OffSetPrice is not in this list and keeps its current
    ''' visibility.
    ''' </summary>
    Public Sub SetVisible()
        Try
            TextBox_CashBalance.Visible = False
            ComboBox_AutoComplete.Visible = False
            ComboBox_LS.Visible = False
            dtpMain.Visible = False
            TextBox_Price.Visible = False
            TextBox_Contract.Visible = False
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Enabled uses an editable drop-down with Suggest; disabled uses the Simple style with no
    ''' suggestions.
    ''' </summary>
    Private Sub initialAutoComplete()
        Try
            If m_AutoComplete = True Then
                ComboBox_AutoComplete.DropDownStyle = ComboBoxStyle.DropDown
                ComboBox_AutoComplete.AutoCompleteMode = AutoCompleteMode.Suggest
            Else
                ComboBox_AutoComplete.DropDownStyle = ComboBoxStyle.Simple
                ComboBox_AutoComplete.AutoCompleteMode = AutoCompleteMode.None
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' No L/S choice is offered until the side cell has text. An empty cLS cell preloads "L";
    ''' otherwise the current value is kept.
    ''' </summary>
    Private Sub ShowCombobox_LS(ByVal _row As Integer)
        Try
            If oGridMain.TextMatrix(_row, cSide) = "" Then Exit Sub
            Dim strValue As String = ""
            strValue = oGridMain.TextMatrix(_row, cLS)
            If strValue = "" Then
                ComboBox_LS.Text = "L"
            Else
                ComboBox_LS.Text = strValue
            End If
            SetPositionControl(ComboBox_LS, oGridMain, _row, cLS)
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Looks through the active page's mains for the first one whose Row equals _row and returns
    ''' its DateTime. Returns "" when nothing matches, when there is no active page, or after a
    ''' logged exception.
    ''' </summary>
    Private Function GetDateTimeMainByRow(ByVal _row As Integer) As String
        Dim strValue As String = ""
        Try
            If Not oPages.ActivePage Is Nothing Then
                For Each ActiveMain As clsMain In oPages.ActivePage.ListOfMains.Mains
                    If ActiveMain.Row = _row Then
                        strValue = ActiveMain.DateTime
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
        Return strValue
    End Function
    ''' <summary>
    ''' Same lookup over the active page's offset list, returning "" in the same cases.
    ''' </summary>
    Private Function GetDateTimeOffSetByRow(ByVal _row As Integer) As String
        Dim strValue As String = ""
        Try
            If Not oPages.ActivePage Is Nothing Then
                For Each ActiveOffSet As clsOffSet In oPages.ActivePage.ListOfOffSets.OffSet
                    If ActiveOffSet.Row = _row Then
                        strValue = ActiveOffSet.DateTime
                        Exit For
                    End If
                Next

            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
        Return strValue
    End Function
    ''' <summary>
    ''' _objGrid is Object, so GetCellLeft and GetCellTop are resolved at run time; the width,
    ''' however, always comes from oGridMain.ColumnWidth, whatever grid is passed.
    ''' </summary>
    Private Sub SetPositionControl(ByVal _objControl As System.Windows.Forms.Control, ByVal _objGrid As Object, ByVal _row As Integer, ByVal _col As Integer)
        Dim lngLeft As Long = 0
        Dim lngTop As Long = 0
        Dim oFont As Font
        Try
            ' A Font is built on every call from m_FontName and m_FontSize. It is disposed when it
            ' equals the control's current font and assigned otherwise, so the editor follows font
            ' property changes.
            oFont = New Font(m_FontName, m_FontSize)
            lngLeft = _objGrid.GetCellLeft(_row, _col)
            lngTop = _objGrid.GetCellTop(_row, _col)
            _objControl.Left = lngLeft
            _objControl.Top = lngTop
            ' The control is brought to the front, shown and focused before its width and font are
            ' set.
            _objControl.BringToFront()
            _objControl.Visible = True
            _objControl.Focus()
            _objControl.Width = oGridMain.ColumnWidth(_col)
            If _objControl.Font.Equals(oFont) Then
                oFont.Dispose()
            Else
                _objControl.Font = oFont
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' The picker opens only once both the side and cLS cells are filled, and it is placed over the
    ''' cDateTime cell before its value is loaded.
    ''' </summary>
    Private Sub ShowDateTimePicker(ByVal _row As Integer)
        Try
            If oGridMain.TextMatrix(_row, cSide) = "" Then Exit Sub
            If oGridMain.TextMatrix(_row, cLS) = "" Then Exit Sub

            SetPositionControl(dtpMain, oGridMain, _row, cDateTime)
            Dim strValue As String = ""
            strValue = oGridMain.TextMatrix(_row, cDateTime)
            ' An empty date cell resets the picker instead of leaving a date from an earlier row.
            If strValue = "" Then
                dtpMain.ResetText()
            Else
                Dim strDateTime As String = ""
                ' The picker value comes from the row's clsMain.DateTime, not the grid text; the
                ' grid cell is only checked for being empty. If no clsMain has this row, or its
                ' date does not parse, the picker is reset.
                strDateTime = GetDateTimeMainByRow(_row)
                If IsDate(strDateTime) Then
                    dtpMain.Value = CDate(strDateTime)
                Else
                    dtpMain.ResetText()
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' The price editor needs side, cLS and date time filled, so cells are entered in that order.
    ''' </summary>
    Private Sub ShowTextBox_Price(ByVal _row As Integer)
        Try
            If oGridMain.TextMatrix(_row, cSide) = "" OrElse oGridMain.TextMatrix(_row, cLS) = "" _
                 OrElse oGridMain.TextMatrix(_row, cDateTime) = "" Then Exit Sub
            SetPositionControl(TextBox_Price, oGridMain, _row, cPrice)
            Dim strValue As String = ""
            strValue = oGridMain.TextMatrix(_row, cPrice)
            If strValue = "" Then
                TextBox_Price.Text = ""
            Else
                TextBox_Price.Text = strValue
                ' Selecting the whole length of existing text means typing can replace the old
                ' price; an empty cell just clears the box.
                TextBox_Price.SelectionLength = Len(TextBox_Price.Text)
                TextBox_Price.Focus()
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' The price box is hidden first, before the guards, so it closes even when the contract editor
    ''' does not open.
    ''' </summary>
    Private Sub ShowTextBox_Contract(ByVal _row As Integer)
        Try

            TextBox_Price.Visible = False
            ' The contract editor needs all four earlier cells, up to and including price, to be
            ' filled.
            If oGridMain.TextMatrix(_row, cSide) = "" OrElse oGridMain.TextMatrix(_row, cLS) = "" _
                OrElse oGridMain.TextMatrix(_row, cDateTime) = "" OrElse oGridMain.TextMatrix(_row, cPrice) = "" Then Exit Sub
            SetPositionControl(TextBox_Contract, oGridMain, _row, cContract)
            Dim strValue As String = ""
            strValue = oGridMain.TextMatrix(_row, cContract)
            If strValue = "" Then
                TextBox_Contract.Text = ""
            Else
                TextBox_Contract.Text = strValue
                TextBox_Contract.SelectionLength = Len(TextBox_Contract.Text)
                TextBox_Contract.Focus()
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

#End Region



End Class
