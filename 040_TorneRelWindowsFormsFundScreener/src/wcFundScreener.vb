' The fund screener control that 069's wcFundScreener window hosts (written from that window's
' calls and frmConditionSetting's use of frmMainApp): keeps the conditions, special conditions and
' saved criteria, opens the condition dialog, and sends the screen to the fund API (036 RefAPI,
' route /GetFundScreener); the reply's funds fill the grid.
Imports TorneRel.Libraries.WebServiceAPI
Imports Newtonsoft.Json
Imports RestSharp

Public Class wcFundScreener
    Inherits System.Windows.Forms.UserControl

    Public Event Activated()
    Public Event AddCriteria(ByVal oCriteria As Criteria)
    Public Event RemoveCriteria(ByVal oCriteria As Criteria)
    Public Event SelectProfileChanged(ByVal oCriteria As Criteria)
    Public Event Disableloading()
    Public Event EnableLoading()
    Public Event DoubleClickColumn(ByVal strSymbol As String, ByVal Row As Integer, ByVal Col As Integer, ByVal strColName As String)
    Public Event Drag(ByVal strSymbol As String, ByVal oColor As System.Drawing.Color)
    Public Event GetCriteriaCompleted()
    Public Event ItemChange()
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event OpenWith(ByVal strSymbol As String)
    Public Event ReCheckBeforeGetWebService(ByVal strCurFavorite As String)
    Public Event SendErrorMsg(ByVal strMethodName As String, ByVal strErrorMsg As String)
    Public Event SetDisplayCriteria(ByVal strRet As String)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event StartInitialForDisplayConditionSetting()

    ''' <summary>
    ''' One client serves two requests, the parameter definitions and the screen. Both replies
    ''' arrive in ws_GetDataValueAsyncCompleted, and bGettingParams tells them apart.
    ''' </summary>
    Private WithEvents ws As RefAPI = New RefAPI
    Friend WithEvents dgvFunds As New DataGridView
    Public ToolStripTopMenu As New ToolStrip
    Public ComboBoxProfile As New ToolStripComboBox
    Private WithEvents btnCondition As New ToolStripButton("Condition")
    Public PictureBox As New PictureBox

    Public Conditions As List(Of Condition) = New List(Of Condition)
    Public SpecialConditions As List(Of Condition) = New List(Of Condition)
    ''' <summary>
    ''' This is the same dictionary object as dictCriterias in mdlMain, not a copy. Criteria saved
    ''' through the module are listed here too.
    ''' </summary>
    Public Criterias As Dictionary(Of String, Criteria) = dictCriterias
    Public dictFundBroker As Dictionary(Of String, clsFundBrokerItem) = New Dictionary(Of String, clsFundBrokerItem)
    Public dictFundCategoryByAsset As Dictionary(Of String, Dictionary(Of String, clsFundCategoryItem)) = New Dictionary(Of String, Dictionary(Of String, clsFundCategoryItem))
    Public dictFundTaxAllowance As Dictionary(Of String, clsFundTaxAllowanceItem) = New Dictionary(Of String, clsFundTaxAllowanceItem)
    Public SaveCriteriaName As String = ""
    Public DefaultCriteriaName As String = ""
    Public FundTypeId As String = ""
    Public BrokerId As String = ""
    Public bLoaded As Boolean = False
    Public KeyAuth As String = ""
    Public UrlOld As String = ""
    Public SetMyHttpVersion As Version
    Public SetMySoapVersion As String = ""
    Public FontName As String = "Tahoma"
    Public FontSize As Integer = 8
    Public BgColor As Color = Color.Black
    Public GridColor As Color = Color.DimGray
    ' The colours 069's window sets from the program's colour settings (UpdateColor).
    Public ValueColor As Color = Color.White
    Public HeaderBgColor As Color = Color.DimGray
    Public SortHeaderBgColor As Color = Color.Gray
    Public FontHeaderColor As Color = Color.White
    Public UpColor As Color = Color.Lime
    Public DownColor As Color = Color.Red
    Public NoChgColor As Color = Color.Yellow
    Public NormalColor As Color = Color.White
    Private ofrmCondition As frmConditionSetting
    ''' <summary>
    ''' True only while the parameter-definition request from LoadControl is outstanding. The
    ''' completed handler clears it when that reply arrives.
    ''' </summary>
    Private bGettingParams As Boolean = False

    Public Sub New()
        ' Registers this control in the module so that DetectErrorMsg can raise SendErrorMsg
        ' through it. If several controls are built, the last one constructed receives the errors.
        frmMainApp = Me
        ToolStripTopMenu.Items.Add(ComboBoxProfile)
        ToolStripTopMenu.Items.Add(btnCondition)
        dgvFunds.Dock = DockStyle.Fill
        dgvFunds.ReadOnly = True
        dgvFunds.AllowUserToAddRows = False
        dgvFunds.RowHeadersVisible = False
        ' The column names matter: the reply handler finds the change cell by the name "chg".
        ' Rows.Add fills the cells in this column order.
        dgvFunds.Columns.Add("symbol", "Symbol")
        dgvFunds.Columns.Add("fund_type", "Fund Type")
        dgvFunds.Columns.Add("nav", "NAV")
        dgvFunds.Columns.Add("chg", "Chg")
        dgvFunds.Columns.Add("return_percent", "Return %")
        Controls.Add(dgvFunds)
        Controls.Add(ToolStripTopMenu)
        ' ComboBoxProfile is not declared WithEvents, so its handler is attached here by hand.
        AddHandler ComboBoxProfile.SelectedIndexChanged, AddressOf ComboBoxProfile_SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Url and the write-only settings below pass straight through to the API client. They have to
    ''' be set before LoadControl or a scan sends a request.
    ''' </summary>
    Public Property Url As String
        Get
            Return ws.Url
        End Get
        Set(value As String)
            ws.Url = value
        End Set
    End Property

    Public WriteOnly Property SetIProxy As System.Net.IWebProxy
        Set(value As System.Net.IWebProxy)
            ws.Proxy = value
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive As Boolean
        Set(value As Boolean)
            ws.KeepAlive = value
        End Set
    End Property

    Public WriteOnly Property SetMyTimeOut As Integer
        Set(value As Integer)
            ws.Timeout = value
        End Set
    End Property

    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal strErrorMsg As String)
        RaiseEvent SendErrorMsg(strMethodName, strErrorMsg)
    End Sub

    ''' <summary>Loads the named criteria into Conditions, SpecialConditions, BrokerId and FundTypeId.</summary>
    Public Sub LoadConditions(ByVal strCriteriaName As String)
        ' The lists are cleared before the name is checked. An unknown name therefore leaves both
        ' lists empty while BrokerId, FundTypeId and SaveCriteriaName keep their old values.
        Conditions.Clear()
        SpecialConditions.Clear()
        If Not Criterias.ContainsKey(strCriteriaName) Then Exit Sub
        Dim oCriteria As Criteria = Criterias(strCriteriaName)
        For Each oCondition As Condition In oCriteria.conditions
            ' The working lists hold what clone returns, not the Condition objects stored in the
            ' saved criteria.
            Conditions.Add(oCondition.clone)
        Next
        For Each oCondition As Condition In oCriteria.special_conditions
            SpecialConditions.Add(oCondition.clone)
        Next
        BrokerId = oCriteria.broker_id
        FundTypeId = oCriteria.fund_type_id
        SaveCriteriaName = strCriteriaName
    End Sub

    ''' <summary>Lists each active condition whose parameter the loaded definitions lack.</summary>
    Public Sub InitializeProblemsCondition(ByVal bClearOnly As Boolean)
        ' Entries are keyed by condition id, so two active conditions with the same unknown id
        ' give one entry, the later condition. Only Conditions are checked here; SpecialConditions
        ' and inactive conditions are never listed.
        dictProblemsCondition.Clear()
        If bClearOnly Then Exit Sub
        For Each oCondition As Condition In Conditions
            If oCondition.active AndAlso GetParamById(oCondition.id, oCondition.param_type) Is Nothing Then
                dictProblemsCondition(oCondition.id) = oCondition
            End If
        Next
    End Sub

    Public Function GetProblemsParams() As String
        ' With problem ids "pe" and "pb" this returns "Unknown parameters: pe, pb". With none it
        ' returns "Unknown parameters: " followed by nothing.
        Return "Unknown parameters: " & String.Join(", ", dictProblemsCondition.Keys)
    End Function

    ''' <summary>Shows the saved criteria in the profile box, the current one selected.</summary>
    Public Sub InitialCriteria()
        ComboBoxProfile.Items.Clear()
        ' Names are sorted case-insensitively, the same order as SortCriteriaNameAsc. The box
        ' holds the Criteria objects themselves, so the selection handler can cast SelectedItem
        ' back to Criteria.
        Dim listNames As New List(Of String)(Criterias.Keys)
        listNames.Sort(StringComparer.OrdinalIgnoreCase)
        For Each strName As String In listNames
            ComboBoxProfile.Items.Add(Criterias(strName))
        Next
        If SaveCriteriaName <> "" AndAlso Criterias.ContainsKey(SaveCriteriaName) Then
            ' Setting SelectedItem raises SelectedIndexChanged. That handler only reloads and
            ' rescans once bLoaded is True.
            ComboBoxProfile.SelectedItem = Criterias(SaveCriteriaName)
        End If
        ' Raised even when no criteria is selected, in which case the host receives an empty name.
        RaiseEvent SetDisplayCriteria(SaveCriteriaName)
    End Sub

    ''' <summary>Loads the parameter definitions once, then asks the host to scan.</summary>
    Public Sub LoadControl()
        ' The definitions count as missing only when both valuations and performances are empty.
        ' On the first call the reply handler raises ReCheckBeforeGetWebService, so the host gets
        ' that event on either path, after the definitions have been requested.
        If oParams.valuations.Count = 0 AndAlso oParams.performances.Count = 0 Then
            bGettingParams = True
            ' Clears parameters left from an earlier request before the GET for the definitions is
            ' sent.
            ws.ClearParameters()
            ws.GetDataValueAsync("", "/GetFundScreenerParams", Method.Get)
        Else
            RaiseEvent ReCheckBeforeGetWebService(SaveCriteriaName)
        End If
    End Sub

    Private Sub btnCondition_Click(sender As Object, e As EventArgs) Handles btnCondition.Click
        RaiseEvent StartInitialForDisplayConditionSetting()
    End Sub

    Public Sub DisplayConditionSettingProcess()
        ' The dialog is created once and reused until it is disposed. frmMainApp is reassigned on
        ' every show.
        If ofrmCondition Is Nothing OrElse ofrmCondition.IsDisposed Then ofrmCondition = New frmConditionSetting
        ofrmCondition.frmMainApp = Me
        ofrmCondition.ShowDialog()
    End Sub

    Private Sub ComboBoxProfile_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim oCriteria As Criteria = TryCast(ComboBoxProfile.SelectedItem, Criteria)
        ' Selections made before the host sets bLoaded, such as the one InitialCriteria makes, are
        ' ignored. This avoids loading and scanning before the control is ready.
        If oCriteria Is Nothing OrElse Not bLoaded Then Exit Sub
        LoadConditions(oCriteria.name)
        RaiseEvent SelectProfileChanged(oCriteria)
        GetWebServiceProcess("")
    End Sub

    ''' <summary>Scan from the condition dialog: the chosen broker and fund type, then the request.</summary>
    Public Sub Scan(ByVal strBrokerKey As String, ByVal strFundCategoryKey As String)
        ' The dialog's choices replace the broker and fund type that LoadConditions took from the
        ' saved criteria. The conditions currently held are kept.
        BrokerId = strBrokerKey
        FundTypeId = strFundCategoryKey
        RaiseEvent ItemChange()
        GetWebServiceProcess("")
    End Sub

    ''' <summary>Sends the active conditions to the fund API.</summary>
    Public Sub GetWebServiceProcess(ByVal Symbol As String)
        Dim oParam As New WebServiceParam
        oParam.broker_id = BrokerId
        oParam.fund_type_id = FundTypeId
        ' Only active conditions are sent. Inactive ones stay in the lists but are left out of the
        ' request body.
        oParam.conditions.AddRange(Conditions.Where(Function(c) c.active))
        oParam.special_conditions.AddRange(SpecialConditions.Where(Function(c) c.active))
        ' The loading events fire before the request is sent. The matching Disableloading comes
        ' from the Finally block of the reply handler.
        RaiseEvent EnableLoading()
        RaiseEvent StartGetWs(Symbol, "FUND")
        ws.ClearParameters()
        ' ReferenceLoopHandling.Ignore makes Json.NET skip a property that would point back to an
        ' object already being written, instead of failing. Clearing the parameters first keeps
        ' anything from the previous request out of this body.
        ws.SetRawBody(JsonConvert.SerializeObject(oParam, New JsonSerializerSettings With {.ReferenceLoopHandling = ReferenceLoopHandling.Ignore}), "application/json")
        ws.GetDataValueAsync("", "/GetFundScreener", Method.Post)
    End Sub

    Private Sub ws_GetDataValueAsyncCompleted(sender As Object, e As ApiCallEventArgs) Handles ws.GetDataValueAsyncCompleted
        ' The reply can arrive on another thread, and WinForms controls must be touched on the
        ' thread that created them. BeginInvoke queues this same handler on the UI thread, and
        ' this call returns at once.
        If InvokeRequired Then
            BeginInvoke(New Action(Of Object, ApiCallEventArgs)(AddressOf ws_GetDataValueAsyncCompleted), sender, e)
            Exit Sub
        End If
        ' On failure oParams is left as it was. If it was still empty, the next LoadControl
        ' requests the definitions again. The host is told to continue either way.
        If bGettingParams Then
            bGettingParams = False
            If e.IsSuccess Then oParams = JsonConvert.DeserializeObject(Of Params)(e.Content)
            RaiseEvent ReCheckBeforeGetWebService(SaveCriteriaName)
            Exit Sub
        End If
        Try
            ' The grid is cleared before success is checked, so a failed scan leaves an empty
            ' grid. On that early exit LoadComplete is not raised, but Finally still raises
            ' Disableloading.
            dgvFunds.Rows.Clear()
            If Not e.IsSuccess Then
                RaiseEvent SendErrorMsg("GetFundScreener", e.ErrorMessage)
                Exit Sub
            End If
            Dim oRet As ReturnData = JsonConvert.DeserializeObject(Of ReturnData)(e.Content)
            ' A missing reply, or one whose status is false, is reported with its msg.
            ' LoadComplete is still raised afterwards, as it is when data or symbols is absent.
            If oRet Is Nothing OrElse Not oRet.status Then
                RaiseEvent SendErrorMsg("GetFundScreener", If(oRet Is Nothing, "", oRet.msg))
            ElseIf oRet.data IsNot Nothing AndAlso oRet.data.symbols IsNot Nothing Then
                ' The colour fields are applied on each successful reply, so colours changed by
                ' the host take effect from the next scan.
                dgvFunds.BackgroundColor = BgColor
                dgvFunds.GridColor = GridColor
                dgvFunds.DefaultCellStyle.BackColor = BgColor
                dgvFunds.DefaultCellStyle.ForeColor = ValueColor
                dgvFunds.EnableHeadersVisualStyles = False
                dgvFunds.ColumnHeadersDefaultCellStyle.BackColor = HeaderBgColor
                dgvFunds.ColumnHeadersDefaultCellStyle.ForeColor = FontHeaderColor
                For Each oSymbol As Symbol In oRet.data.symbols.Values
                    Dim intRow As Integer = dgvFunds.Rows.Add(oSymbol.symbol, oSymbol.fund_type, oSymbol.nav, oSymbol.chg, oSymbol.return_percent)
                    ' Val reads the leading number of the text. A chg of "1.25" gives UpColor and
                    ' "-0.3" gives DownColor. "0", or text with no leading number such as "n/a",
                    ' gives 0 and NoChgColor.
                    Dim dblChg As Double = Val(oSymbol.chg)
                    dgvFunds.Rows(intRow).Cells("chg").Style.ForeColor = If(dblChg > 0, UpColor, If(dblChg < 0, DownColor, NoChgColor))
                Next
            End If
            RaiseEvent LoadComplete("", "FUND")
        Catch ex As Exception
            ' Any exception in handling the reply, such as JSON that cannot be read, goes to the
            ' host through DetectErrorMsg instead of escaping the handler.
            DetectErrorMsg("wcFundScreener.ws_GetDataValueAsyncCompleted", ex)
        Finally
            RaiseEvent Disableloading()
        End Try
    End Sub

    Private Sub dgvFunds_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvFunds.CellDoubleClick
        ' A header cell has index -1, so double-clicks on a header are ignored. The symbol always
        ' comes from the first column.
        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Exit Sub
        RaiseEvent DoubleClickColumn(CStr(dgvFunds.Rows(e.RowIndex).Cells(0).Value), e.RowIndex, e.ColumnIndex, dgvFunds.Columns(e.ColumnIndex).Name)
    End Sub

    Private Sub dgvFunds_CellMouseEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvFunds.CellMouseEnter
        ' Sends the column's HeaderText, for example "Return %", while DoubleClickColumn sends the
        ' column's Name, for example "return_percent".
        If e.ColumnIndex >= 0 Then RaiseEvent MouseOverColumn(dgvFunds.Columns(e.ColumnIndex).HeaderText)
    End Sub

    Private Sub dgvFunds_MouseLeave(sender As Object, e As EventArgs) Handles dgvFunds.MouseLeave
        RaiseEvent MouseLeaveColumn(False)
    End Sub

    Private Sub dgvFunds_Enter(sender As Object, e As EventArgs) Handles dgvFunds.Enter
        RaiseEvent Activated()
    End Sub

    Private Sub dgvFunds_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvFunds.CellMouseDown
        ' Header rows are ignored. A right press raises OpenWith, and a single press of any other
        ' button raises Drag. The second press of a double click (Clicks = 2) raises neither.
        If e.RowIndex < 0 Then Exit Sub
        Dim strSymbol As String = CStr(dgvFunds.Rows(e.RowIndex).Cells(0).Value)
        If e.Button = MouseButtons.Right Then
            RaiseEvent OpenWith(strSymbol)
        ElseIf e.Clicks = 1 Then
            RaiseEvent Drag(strSymbol, BgColor)
        End If
    End Sub
End Class
