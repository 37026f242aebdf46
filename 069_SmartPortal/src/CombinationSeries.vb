' Hosts a wcCombinationSeries control inside a module frame and connects it to application
' settings, permissions and other windows. NewControl builds the control and stores it in
' wcCombinationSeries1, which most other methods read. Assigning Controller afterwards, when
' Authorize is true, runs LoadTemplate, which restores the saved symbol list, applies permission
' parameters and the MPTIME value, then calls LoadControl. RefreshProperties, UpdateColor and
' BackGroundProcess push later settings and shared lists onto the control. The control's events
' are forwarded to the base frame, frmMainAppRef or mdiPortal.
Imports Microsoft.VisualBasic.CompilerServices
Imports TorneRel.Windows.Forms.CombinationSeries


Public Class CombinationSeries : Inherits frmMainModule
    ''' <summary>
    ''' Stays Nothing until NewControl runs, which is why several methods exit early when it is
    ''' Nothing.
    ''' </summary>
    Friend WithEvents wcCombinationSeries1 As wcCombinationSeries
    ''' <summary>
    ''' Parameter names are upper-cased and compared with the member's ToString text, so each member
    ''' must be written in upper case to ever match.
    ''' </summary>
    Public Enum ParameterString
        BBO_NUM
    End Enum

    ''' <summary>
    ''' Copies user, proxy, HTTP, SOAP, timeout and URL settings from MainConfig before the control
    ''' is added, docked to fill the module and registered as RefControl.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                .wcCombinationSeries1 = New wcCombinationSeries
                .wcCombinationSeries1.Name = "wcCombinationSeries1"
                .wcCombinationSeries1.KeyAuth = MainConfig.UserID
                .wcCombinationSeries1.SetIProxy() = MainConfig.Myproxy
                .wcCombinationSeries1.SetMyHttpVersion() = MainConfig.ProtocalVersion
                .wcCombinationSeries1.SetMyKeepAlive() = MainConfig.KeepAlive
                .wcCombinationSeries1.SetMySoapVersion() = MainConfig.SoapVersion
                .wcCombinationSeries1.SetMyTimeOut() = MainConfig.TimeoutWS
                .wcCombinationSeries1.Url() = MainConfig.WebService
                .wcCombinationSeries1.ContextMenuStrip = ContextMenuStrip1
                .wcCombinationSeries1.Dock() = DockStyle.Fill
                .AddControl(.wcCombinationSeries1)
                RefControl = .wcCombinationSeries1
                ' Runs after RefControl has been set within the same block.
                MyBase.AddContextMenu()
                .AllowDrop = True
            End With
            ' Runs after the With block, so wcCombinationSeries1 is already assigned when its
            ' ComboBox is read.
            AddSetColorControls()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    Private Sub AddSetColorControls()
        Try
            If Me.Authorize Then
                ' Replaces any earlier list, leaving this control's combo box as its only entry;
                ' nothing changes when Authorize is false.
                ControlComboBoxs = New List(Of ComboBox)
                ControlComboBoxs.Add(wcCombinationSeries1.ComboBox)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    <Xml.Serialization.XmlIgnore>
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(value As ModuleController)
            ' Each authorized assignment reloads the template. LoadTemplate uses
            ' wcCombinationSeries1 without a Nothing check, so NewControl must run first;
            ' otherwise the resulting exception is only logged.
            MyBase.Controller() = value
            If Me.Authorize Then
                Me.LoadTemplate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads this feature's parameter list from dictPermission; nothing happens when the feature
    ''' has no entry, the entry is Nothing or its list is empty.
    ''' </summary>
    Private Sub InitialParameter()
        Try
            If dictPermission.ContainsKey(FeatureType.CombinationSeries) Then
                Dim objPermission As clsPermission = dictPermission.Item(FeatureType.CombinationSeries)
                If objPermission IsNot Nothing Then
                    If objPermission.ParamList.Count > 0 Then
                        For Each param As clsParameters In objPermission.ParamList
                            Select Case param.Name.ToUpper
                                Case ParameterString.BBO_NUM.ToString
                                    If IsNumeric(param.Value) Then
                                        ' CDbl then CByte rounds, so "3.6" becomes 4. A value
                                        ' outside 0 to 255, such as "300", throws an overflow that
                                        ' the Catch logs, and any later parameters are skipped.
                                        ' When BBO_NUM appears twice, the last numeric value wins.
                                        Me.wcCombinationSeries1.DisplayNumber() = CByte(CDbl(param.Value))
                                    End If
                            End Select
                        Next

                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub RefreshProperties()
        Try
            ' Exits before the Try block's work when the control has not been created yet.
            If Me.wcCombinationSeries1 Is Nothing Then Exit Sub            'General
            ' Both of these overrides are empty in this class, so these two calls currently do
            ' nothing here.
            UpdateDisplayVolume()
            UpdateFlash()
            wcCombinationSeries1.BgColor() = ColorTranslator.FromHtml(Controller.BgColor)
            wcCombinationSeries1.GridColor() = ColorTranslator.FromHtml(Controller.GridColor)
            ' CInt rounds a fractional font size to the nearest whole number.
            wcCombinationSeries1.FontSize() = CInt(Controller.FontSize)
            wcCombinationSeries1.FontName() = Controller.FontName
            '''Link Menu
            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4
            ' Menu items are matched by their visible text against the resource strings. Each of
            ' the four flags is checked on its own, so several items can show ImageList1.Images(3)
            ' at the same time.
            For Each item As ToolStripItem In Me.LinkToolStripMenuItem.DropDownItems
                Select Case item.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink = True Then
                            item.Image() = ImageList1.Images(3)
                        Else
                            item.Image() = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 = True Then
                            item.Image() = ImageList1.Images(3)
                        Else
                            item.Image() = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 = True Then
                            item.Image() = ImageList1.Images(3)
                        Else
                            item.Image() = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 = True Then
                            item.Image() = ImageList1.Images(3)
                        Else
                            item.Image() = Nothing
                        End If
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    Public Overrides Sub UpdateColor()
        Try
            ' This Exit Sub also skips MyBase.UpdateColor at the end of the method.
            If Me.wcCombinationSeries1 Is Nothing Then Exit Sub
            With Me.wcCombinationSeries1
                .NoChgColor() = MainColor.NoChg
                .BgColor() = MainColor.Bg
                .GridColor() = MainColor.Grid
                .HeaderBgColor() = MainColor.HeaderBg
                .FontHeaderColor() = MainColor.FontHeader
                .VolumeColor() = MainColor.Volume
                .NormalColor = MainColor.Normal
            End With
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        ' Sits outside the Try block, so the base colors are still applied after a logged failure
        ' in the block above.
        MyBase.UpdateColor()
    End Sub

    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub

    Public Overrides Sub BackGroundProcess()
        Try
            ' The combo box items are cleared below on every call, so without the permission entry
            ' the list ends empty.
            If Me.wcCombinationSeries1 Is Nothing Then Exit Sub
            wcCombinationSeries1.ComboBox.Items.Clear()
            If dictPermission.ContainsKey(FeatureType.CombinationSeries) Then
                ' The autocomplete source is replaced only when the shared collection has at least
                ' one entry; otherwise the previous source stays.
                If AutoCPCustomSourceCombinationSeries IsNot Nothing AndAlso AutoCPCustomSourceCombinationSeries.Count >= 1 Then
                    wcCombinationSeries1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceCombinationSeries
                End If

            End If

            If dictPermission.ContainsKey(FeatureType.CombinationSeries) Then
                If arrListTFEXCombinationSeries.ToArray IsNot Nothing AndAlso arrListTFEXCombinationSeries.ToArray.Length >= 1 Then
                    wcCombinationSeries1.ComboBox.Items.AddRange(CType(arrListTFEXCombinationSeries.ToArray, Object()))
                End If

            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    Public Overrides Sub UpdateDisplayVolume()
    End Sub

    Public Overrides Sub UpdateFlash()
    End Sub

    Public Overrides Sub UpdateAutoComplete()
        If Me.wcCombinationSeries1 Is Nothing Then Exit Sub
        ' Converts MainGeneral.AutoComplete through ConvertFlagOption before assigning it to the
        ' control.
        wcCombinationSeries1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
    End Sub

    Private Sub GetParameterMpTime()
        Dim mptime As String = ""
        Try
            mptime = GetMPTIME()
            ' TimeOfServer is set only together with MPTime; an empty result leaves both
            ' untouched.
            If mptime <> "" Then
                wcCombinationSeries1.SetMPTime(Decode(mptime))
                wcCombinationSeries1.TimeOfServer() = MainConfig.DateTimeServer
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' LoadControl runs last, after SymbolList, DisplayNumber from InitialParameter and MPTime have
    ''' been assigned. The symbol list is read under the same key that
    ''' wcCombinationSeries1_ItemChange writes.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            wcCombinationSeries1.SymbolList = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Nothing)
            InitialParameter()
            GetParameterMpTime()
            wcCombinationSeries1.LoadControl()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Sets the Open With menu items for the chosen symbol. dictTFEXCombinationSeries is checked
    ''' first, so a symbol found in both dictionaries gets every item disabled. Fundamental is
    ''' disabled in all three cases.
    ''' </summary>
    Private Sub DisableToolStripOpenWithMenu(ByVal strSymbol As String)
        Try
            If dictTFEXCombinationSeries.ContainsKey(strSymbol) Then
                'Disable Context Menu
                GraphToolStripMenuItem.Enabled = False
                VolumeAnalysisToolStripMenuItem.Enabled = False
                FundamentalToolStripMenuItem.Enabled = False
                NewsToolStripMenuItem.Enabled = False
                Exit Sub
            Else
                If dicTFEXALL.ContainsKey(strSymbol) Then
                    ' Enable Context Menu
                    GraphToolStripMenuItem.Enabled = True
                    VolumeAnalysisToolStripMenuItem.Enabled = True
                    FundamentalToolStripMenuItem.Enabled = False
                    NewsToolStripMenuItem.Enabled = True
                Else
                    ' Disable
                    GraphToolStripMenuItem.Enabled = False
                    VolumeAnalysisToolStripMenuItem.Enabled = False
                    FundamentalToolStripMenuItem.Enabled = False
                    NewsToolStripMenuItem.Enabled = False
                End If

            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Forwards the control's activation to the base frame.
    ''' </summary>
    Private Sub wcCombinationSeries1_Activated() Handles wcCombinationSeries1.Activated
        MyBase.Active()
    End Sub

    ''' <summary>
    ''' Menu states are set before the base class handles the symbol.
    ''' </summary>
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcCombinationSeries1.OpenWith
        DisableToolStripOpenWithMenu(Symbol)
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    Private Sub wcCombinationSeries1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcCombinationSeries1.Drag
        ' Hands the dragged symbol and its color to the main application form.
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    Private Sub wcCombinationSeries1_ItemChange(ByVal strSymbol As String) Handles wcCombinationSeries1.ItemChange
        ' Stores the newly chosen symbol in the controller, so a later LoadTemplate restores it.
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, strSymbol)
    End Sub

    Private Sub wcCombinationSeries1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcCombinationSeries1.LoadComplete
        ' Delegates to the base LoadComplete with the loaded symbol and its type.
        LoadComplete(Symbol, TypeSymbol)
    End Sub

    Private Sub wcCombinationSeries1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcCombinationSeries1.MouseLeaveColumn
        ' Forwards the tooltip state to mdiPortal only while the control exists.
        If wcCombinationSeries1 IsNot Nothing Then My.Forms.mdiPortal.MouseLeaveColumn(bTooltimActive)
    End Sub

    Private Sub wcCombinationSeries1_MouseOverColumn(ByVal strColumn As String) Handles wcCombinationSeries1.MouseOverColumn
        If Me.wcCombinationSeries1 Is Nothing Then Exit Sub
        ' Passes the control's PictureBox so mdiPortal can place its column tooltip there.
        My.Forms.mdiPortal.MouseOverColumn(wcCombinationSeries1.PictureBox, strColumn)
    End Sub

    Private Sub wcCombinationSeries1_SendErrorMsg(ByVal strSubName As String, ByVal strErrorMsg As String) Handles wcCombinationSeries1.SendErrorMsg
        ' Relays errors raised inside the control to this module's SendErrorMsg.
        Me.SendErrorMsg(strSubName, strErrorMsg)
    End Sub

    Private Sub wcCombinationSeries1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcCombinationSeries1.StartGetWs
        ' Passes the start of a web-service request to the base StartGetWs.
        StartGetWs(Symbol, TypeSymbol)
    End Sub

    ''' <summary>
    ''' Reacts only to a non-empty symbol in row 2, column 2 or 4. Any other cell is ignored.
    ''' </summary>
    Private Sub wcCombinationSeries1_DoubleClickColumn(ByVal Symbol As String, ByVal Row As Byte, ByVal Col As Byte) Handles wcCombinationSeries1.DoubleClickColumn
        If Symbol <> "" AndAlso Row = 2 Then
            If Col = 2 OrElse Col = 4 Then

                ' The first true flag in order 1 to 4 wins. For example, with FormLink2 and
                ' FormLink3 both true, LinkModuleNumber becomes 2. With no flag set it becomes -1
                ' and nothing is sent.
                If FormLink = True Then
                    LinkModuleNumber = 1
                ElseIf FormLink2 = True Then
                    LinkModuleNumber = 2
                ElseIf FormLink3 = True Then
                    LinkModuleNumber = 3
                ElseIf FormLink4 = True Then
                    LinkModuleNumber = 4
                Else
                    LinkModuleNumber = -1
                End If

                ' When the worker is busy, the click is dropped rather than queued. The argument
                ' is the trimmed symbol after "TFEX;", so " ABC " is sent as "TFEX;ABC".
                If LinkModuleNumber <> -1 AndAlso Not My.Forms.mdiPortal.bgWorkerSendSymbolLink.IsBusy Then
                    My.Forms.mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("TFEX;" & Symbol.Trim)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the control's server time from MainConfig only when Authorize is true.
    ''' </summary>
    Private Sub wcCombinationSeries1_GetDateTimeServer() Handles wcCombinationSeries1.GetDateTimeServer
        If Me.Authorize Then
            wcCombinationSeries1.TimeOfServer() = MainConfig.DateTimeServer
        End If
    End Sub
End Class
