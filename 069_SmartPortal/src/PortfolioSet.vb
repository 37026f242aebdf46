' Hosts the portfolio control and keeps its holdings and its Vat and CM settings in the module
' controller. NewControl builds the control with the MainConfig connection settings and the form's
' context menu, and it registers the tool strip and combo only for an authorized window. Assigning
' Controller then runs LoadTemplate, which seeds the default rows on first use, applies the saved
' Vat and CM, and passes everything to the control as one string from HoldingList before
' LoadControl. Edits come back through ItemChange, which writes each field into the page matrix
' and then saves the template. BackGroundProcess refills the symbol combo, and the control's alert
' events go to the alert form.
Imports prjPortfolioSet

''' <summary>
''' The SET portfolio window (FeatureType.PortfolioSET, and the F9 standard template): hosts 026
''' wcPortfolioSet. The holdings stay in the controller's page 1, one row each (the symbol, buy
''' price and quantity, the sold quantity and its price, the alert limits); VAT and commission are
''' window parameters. The control's alert limits become the program's price alerts.
''' </summary>
Partial Class PortfolioSet

    ''' <summary>
    ''' Window-level parameter names, kept apart from the per-row matrix parameters. LoadTemplate
    ''' seeds them, ItemChange overwrites them on every edit, and LoadTemplate reads them back.
    ''' </summary>
    Private Const PARAM_VAT As String = "Vat"
    Private Const PARAM_CM As String = "CM"
    ''' <summary>Template names of portfolio templates, as TemplateCollection reports them saved or removed.</summary>
    Private ReadOnly lstTemplateName As New List(Of String)

    ''' <summary>The row parameters, in the order of the control's holding fields after Row.</summary>
    Private Function ParamNames() As String()
        ' The order matters in three places: InitialPage creates the rows with these names,
        ' HoldingList writes the fields in this order, and ItemChange pairs each name with
        ' arrValues by position.
        Return {My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, My.Resources.resModuleProperty.TEXT_PRICE_LIST, "QTY_LIST", "SELLPRICE_LIST", "SELLQTY_LIST", "LOWER_LIST", "UPPER_LIST"}
    End Function

    Public WriteOnly Property RemoveTemplateName() As String
        Set(ByVal value As String)
            ' Removing a name that is not in the list does nothing.
            lstTemplateName.Remove(value)
        End Set
    End Property

    Public WriteOnly Property SaveTemplateName() As String
        Set(ByVal value As String)
            ' A name that is saved again is not added twice, so each name appears at most once.
            If Not lstTemplateName.Contains(value) Then lstTemplateName.Add(value)
        End Set
    End Property

    Public Overrides Sub NewControl()
        Try
            Call Me.InitializeComponent()
            Me.wcPortfolioSet1 = New prjPortfolioSet.wcPortfolioSet
            With Me.wcPortfolioSet1
                .Name = "wcPortfolioSet1"
                ' The control makes its own web service calls, so it gets the program's user key,
                ' proxy, protocol, keep-alive, SOAP version, timeout and URL.
                .KeyAuth = MainConfig.UserID
                .SetIProxy = MainConfig.Myproxy
                .SetMyHttpVersion = MainConfig.ProtocalVersion
                .SetMyKeepAlive = MainConfig.KeepAlive
                .SetMySoapVersion = MainConfig.SoapVersion
                .SetMyTimeOut = MainConfig.TimeoutWS
                .URL = MainConfig.WebService
                .AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
                .arrListOfSymbolDRx = arrListOfSymbolDRx
                .ContextMenuStrip = Me.ContextMenuStrip1
                .Dock = Windows.Forms.DockStyle.Fill
            End With
            Me.AddControl(Me.wcPortfolioSet1)
            ' In front of the z-order, the filled control is laid out last, below the tool strip.
            Me.wcPortfolioSet1.BringToFront()
            Me.RefControl = Me.wcPortfolioSet1
            AddContextMenu()
            UseQueue(1, False)
            ' An unauthorized window builds the control but registers no tool strips or combo
            ' boxes with the base form.
            If Authorize Then
                Me.ControlToolStrips = New List(Of ToolStrip) From {Me.ToolStripPortSET}
                Me.ControlComboBoxs = New List(Of ComboBox) From {Me.wcPortfolioSet1.ComboBox}
            End If
        Catch ex As Exception
            ' If construction fails before the control is assigned, wcPortfolioSet1 stays Nothing,
            ' which is why BackGroundProcess checks it.
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub BackGroundProcess()
        Try
            ' This can run before the control exists or before the SET symbol list is filled. In
            ' either case it does nothing.
            If wcPortfolioSet1 Is Nothing OrElse arrSymbolListSet Is Nothing Then Exit Sub
            ' The combo is cleared first so repeated calls do not add the symbols twice.
            wcPortfolioSet1.ComboBox.Items.Clear()
            wcPortfolioSet1.ComboBox.Items.AddRange(arrSymbolListSet.ToArray())
            wcPortfolioSet1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceSet
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Kept out of XML serialization of the window.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()>
    Public Overrides Property Controller() As ModuleController
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            ' The template loads only if Authorize is already True when the controller is
            ' assigned.
            If Authorize Then LoadTemplate()
        End Set
        Get
            Return MyBase.Controller
        End Get
    End Property

    ''' <summary>
    ''' A new window gets one page of the default rows; the saved holdings go to the control as
    ''' its SymbolList before it loads.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            ' No pages means a new window. An existing controller keeps its pages and parameters
            ' as they are.
            If Me.Controller.Pages.Count = 0 Then
                Me.SetMatrixCollection(My.Resources.resStrRowsColumn.TEXT_PORTFOLIO_SET, "PortfolioSet", CInt(My.Resources.resStrRowsColumn.TEXT_PORTFOLIO_SET_DEFAULT_ROW), CInt(My.Resources.resStrRowsColumn.TEXT_PORTFOLIO_SET_MIN_ROW), CInt(My.Resources.resStrRowsColumn.TEXT_PORTFOLIO_SET_MAX_ROW))
                Me.Controller.InitialPage(1, Me.SetRows, ParamNames())
                ' The first saved Vat and CM are the control's own current values.
                Me.Controller.SetParameter(PARAM_VAT, CStr(Me.wcPortfolioSet1.Vat))
                Me.Controller.SetParameter(PARAM_CM, CStr(Me.wcPortfolioSet1.CM))
            End If
            ' A missing or non-numeric parameter leaves the control's value in place instead of
            ' making CDbl throw.
            If IsNumeric(Me.Controller.GetParameter(PARAM_VAT)) Then Me.wcPortfolioSet1.Vat = CDbl(Me.Controller.GetParameter(PARAM_VAT))
            If IsNumeric(Me.Controller.GetParameter(PARAM_CM)) Then Me.wcPortfolioSet1.CM = CDbl(Me.Controller.GetParameter(PARAM_CM))
            ' HoldingList reads Vat and CM back from the control, so the two lines above must run
            ' first for the string to carry the saved values.
            Me.wcPortfolioSet1.SymbolList = HoldingList()
            Me.wcPortfolioSet1.LoadControl()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Page 1 as the control reads it: "symbols#Row;Symbol;Price;Qty;SellPrice;SellQty;Lower;Upper|...#Vat;CM",
    ''' grid rows counted from 2.
    ''' </summary>
    Private Function HoldingList() As String
        Dim oPage As PageViewCollection = Me.Controller.Pages(0)
        Dim lstRows As New List(Of String)
        For i As Integer = 0 To oPage.Matrixs.Count - 1
            ' The row number is the matrix index plus 2. For example, three rows start with "2",
            ' "3" and "4".
            Dim lstFields As New List(Of String) From {CStr(i + 2)}
            For Each strName As String In ParamNames()
                Dim oParam As Parameter = oPage.Matrixs(i).Parameters.Find(Function(p) p.Name = strName)
                ' A row without one of the parameters gets an empty field, so every row has eight
                ' fields and the positions do not shift.
                lstFields.Add(If(oParam Is Nothing, "", oParam.Value))
            Next
            lstRows.Add(String.Join(";", lstFields))
        Next
        ' For example, Vat 7 and CM 0.25 end the string with "#7;0.25", after the rows joined by
        ' "|".
        Return oPage.GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST) & "#" & String.Join("|", lstRows) & "#" & CStr(Me.wcPortfolioSet1.Vat) & ";" & CStr(Me.wcPortfolioSet1.CM)
    End Function

    ''' <summary>
    ''' CInt(index) is evaluated in the first call, so a non-numeric index throws and is logged
    ''' before anything is written. Vat and CM are rewritten on every edit.
    ''' </summary>
    Private Sub wcPortfolioSet1_ItemChange(ByVal Page As Byte, ByVal index As String, ByVal Symbol As String, ByVal Price As String, ByVal Qty As String, ByVal SellPrice As String, ByVal SellQty As String, ByVal Lower As String, ByVal Upper As String, ByVal Vat As String, ByVal CM As String) Handles wcPortfolioSet1.ItemChange
        Try
            Dim arrValues() As String = {Symbol, Price, Qty, SellPrice, SellQty, Lower, Upper}
            Dim arrNames() As String = ParamNames()
            For i As Integer = 0 To arrNames.Length - 1
                Me.Controller.SetPageMatrixParameter(Page, CInt(index), arrNames(i), arrValues(i))
            Next
            Me.Controller.SetParameter(PARAM_VAT, Vat)
            Me.Controller.SetParameter(PARAM_CM, CM)
            ' The template is saved once, after every field and both parameters are set.
            Me.UpdateTemplate()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>A holding's lower or upper limit becomes a price alert of the program, one per holding and operator.</summary>
    Private Sub wcPortfolioSet1_AlertSetting(ByVal Index As Byte, ByVal Row As Byte, ByVal Symbol As String, ByVal Price As String, ByVal UserOperator As String, ByVal strVal As String, ByVal Memo As String) Handles wcPortfolioSet1.AlertSetting
        Try
            ' Without the alert form or its settings control, the alert is dropped.
            If frmAlert Is Nothing OrElse frmAlert.wcAlertSetting Is Nothing Then Exit Sub
            ' The portfolio id is Memo followed by Index. For example, Memo "P" and Index 3 give
            ' "P3".
            frmAlert.wcAlertSetting.AddCondition(Symbol, TorneRel.Windows.Forms.AlertSettings.Condition.ConditionModes.Normal, TorneRel.Windows.Forms.AlertSettings.Condition.AlertTypes.Price, UserOperator, strVal, "", PortId:=Memo & Index)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' This handler and the next two pass the control's loading, completion and error events to the
    ''' base form's handlers.
    ''' </summary>
    Private Sub wcPortfolioSet1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcPortfolioSet1.StartGetWs
        SetShowLoading()
    End Sub

    Private Sub wcPortfolioSet1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcPortfolioSet1.LoadComplete
        LoadComplete(Symbol, TypeSymbol)
    End Sub

    Private Sub wcPortfolioSet1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcPortfolioSet1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub

    Private Sub ToolStripLast_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripLast.Click, ToolStripSell.Click
        ' The two buttons act as a pair: the clicked one is checked, the other is cleared, and the
        ' column type follows the Sell button.
        ToolStripLast.Checked = sender Is ToolStripLast
        ToolStripSell.Checked = sender Is ToolStripSell
        Me.wcPortfolioSet1.ColumnType = If(ToolStripSell.Checked, ColType.Sell, ColType.Last)
    End Sub

    Private Sub ToolStripClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripClear.Click
        If MsgBox("Do you want to clear the portfolio?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then
            Me.wcPortfolioSet1.ClearGridList()
        End If
    End Sub

End Class
