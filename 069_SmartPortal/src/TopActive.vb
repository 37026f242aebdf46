' Hosts a symbol-list control inside the portal's module form, configures it from MainConfig's
' web-service settings and passes its events on to the main portal. When a Controller is assigned
' and the user is authorized, LoadTemplate first applies this feature's permission parameters from
' dictPermission. It then either restores the saved type, filter text, refresh interval and
' auto-refresh flag, or picks a type from the controller's initial value and clears that value.
' UpdateController writes those four settings back, and the control's ItemChanged event calls it
' so every change is saved. RefreshProperties, UpdateColor and UpdateDisplayVolume push colors,
' fonts, the volume flag and link flags into the control.
Imports TorneRel.Windows.Forms.Top30Active
Public Class TopActive
    Inherits frmMainModule

#Region "Constructor, Controller, Permission"
    Friend WithEvents wcTopActive1 As TorneRel.Windows.Forms.Top30Active.wcTop30Active
    ''' <summary>
    ''' SetParamPermission matches each permission parameter name against these member names after
    ''' upper-casing both, so a parameter named "list_timer" still hits LIST_TIMER. The trailing
    ''' comments give the expected value type.
    ''' </summary>
    Public Enum ParameterString
        DISPLAY_ADVANCE_MODE                        'enumPermission
        LIST_OF_COMBO_SYMBOLTYPE                    'string
        DISPLAY_TIMER_MODE                          'enumPermission 
        DISPLAY_FILTER_AVGVAL5_MODE                 'enumPermission
        LIST_TIMER                                  'string
        MAX_AVGVAL5                                 'Integer
    End Enum

    ''' <summary>
    ''' Builds the control and connects it to the web service using values from MainConfig. The
    ''' steps run in this order: add it to the form, register it as the base reference control,
    ''' build the context menu, then register its input boxes. Any exception is logged, and the
    ''' steps after the failing one are skipped.
    ''' </summary>
    Public Overloads Overrides Sub NewControl()
        Try
            With Me
                .wcTopActive1 = New TorneRel.Windows.Forms.Top30Active.wcTop30Active
                .wcTopActive1.Name = "wcTopActive1"
                .wcTopActive1.KeyAuth = MainConfig.UserID
                .wcTopActive1.SetIProxy = MainConfig.Myproxy
                .wcTopActive1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcTopActive1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcTopActive1.SetMySoapVersion = MainConfig.SoapVersion
                .wcTopActive1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcTopActive1.Url = MainConfig.WebService
                ' The menu is attached here, before MyBase.AddContextMenu runs below.
                .wcTopActive1.ContextMenuStrip = Me.ContextMenuStrip1
                .wcTopActive1.Dock = System.Windows.Forms.DockStyle.Fill

                .AddControl(.wcTopActive1)
                MyBase.RefControl = .wcTopActive1

                MyBase.AddContextMenu()

                .AllowDrop = False

                'Add control Combobox & ToolTripBox to Change Color
                AddSetColorControls()
            End With
        Catch ex As Exception
            ' Every log entry in this class has the form "DeclaringType, Method : message, line",
            ' with the line taken from GetErrorLineNumber.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Fills the base form's ControlComboBoxs, ControlToolStripComboBoxs and
    ''' ControlToolStripTextBoxs lists with one box each from the control. This happens only when
    ''' Authorize is true; otherwise the lists are left untouched.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Authorize Then
                ControlComboBoxs = New System.Collections.Generic.List(Of System.Windows.Forms.ComboBox)
                ControlComboBoxs.Add(wcTopActive1.ComboBox2)

                ControlToolStripComboBoxs = New System.Collections.Generic.List(Of System.Windows.Forms.ToolStripComboBox)
                ControlToolStripComboBoxs.Add(wcTopActive1.ComboBox)

                ControlToolStripTextBoxs = New System.Collections.Generic.List(Of System.Windows.Forms.ToolStripTextBox)
                ControlToolStripTextBoxs.Add(wcTopActive1.cTextBox)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Excludes the controller from XML serialization of this form.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
   Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            ' The base value is stored before LoadTemplate runs, because LoadTemplate reads its
            ' parameters and InitialValue through Controller. Each assignment while authorized
            ' reloads the template.
            MyBase.Controller = value
            If Authorize Then
                LoadTemplate()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Applies the parameters that dictPermission holds for this FeatureTypeID to the control's
    ''' modes and lists. If there is no entry for the ID, nothing is set. A parameter that does not
    ''' appear leaves its control property unchanged.
    ''' </summary>
    Private Sub SetParamPermission()
        Try
            If dictPermission.ContainsKey(FeatureTypeID) Then
                Dim clsParam As clsParameters = Nothing
                For iParamCount As Integer = 0 To dictPermission(FeatureTypeID).ParamList.Count - 1
                    ' Each parameter gets its own Try, so one bad entry does not stop the rest of
                    ' the list from being applied.
                    Try
                    clsParam = dictPermission(FeatureTypeID).ParamList(iParamCount)
                    Select Case clsParam.Name.ToUpper
                        Case ParameterString.DISPLAY_ADVANCE_MODE.ToString.ToUpper
                            ' A value of 0 disables the feature, 1 enables it, and any other
                            ' number shows it read-only. A non-numeric value throws in CDbl, and
                            ' that parameter alone is logged and skipped.
                            If CDbl(clsParam.Value) = CDbl(0) Then
                                wcTopActive1.DisplayAdvanceMode = TorneRel.Windows.Forms.Top30Active.enumPermission.Disable
                            ElseIf CDbl(clsParam.Value) = CDbl(1) Then
                                wcTopActive1.DisplayAdvanceMode = TorneRel.Windows.Forms.Top30Active.enumPermission.Enable
                            Else
                                wcTopActive1.DisplayAdvanceMode = TorneRel.Windows.Forms.Top30Active.enumPermission.DisplayButNotAllowChange
                            End If
                        ' "&59" in the value stands for a semicolon, so "Gainer&59Loser" becomes
                        ' "Gainer;Loser". The four-item default is used only when the parameter is
                        ' present but empty.
                        Case ParameterString.LIST_OF_COMBO_SYMBOLTYPE.ToString.ToUpper
                            If clsParam.Value <> "" Then
                                wcTopActive1.ParamSymbolType = clsParam.Value.Replace("&59", ";")
                            Else
                                wcTopActive1.ParamSymbolType = "Gainer;Loser;Volume;Value"
                            End If
                        ' Same 0 / 1 / other mapping as DISPLAY_ADVANCE_MODE, applied to the
                        ' average-value filter mode.
                        Case ParameterString.DISPLAY_FILTER_AVGVAL5_MODE.ToString.ToUpper
                            If CDbl(clsParam.Value) = CDbl(0) Then
                                wcTopActive1.DisplayFilterAVGVAL5Mode = TorneRel.Windows.Forms.Top30Active.enumPermission.Disable
                            ElseIf CDbl(clsParam.Value) = CDbl(1) Then
                                wcTopActive1.DisplayFilterAVGVAL5Mode = TorneRel.Windows.Forms.Top30Active.enumPermission.Enable
                            Else
                                wcTopActive1.DisplayFilterAVGVAL5Mode = TorneRel.Windows.Forms.Top30Active.enumPermission.DisplayButNotAllowChange
                            End If
                        Case ParameterString.DISPLAY_TIMER_MODE.ToString.ToUpper
                            If CDbl(clsParam.Value) = CDbl(0) Then
                                wcTopActive1.DisplayTimerMode = TorneRel.Windows.Forms.Top30Active.enumPermission.Disable
                            ElseIf CDbl(clsParam.Value) = CDbl(1) Then
                                wcTopActive1.DisplayTimerMode = TorneRel.Windows.Forms.Top30Active.enumPermission.Enable
                            Else
                                wcTopActive1.DisplayTimerMode = TorneRel.Windows.Forms.Top30Active.enumPermission.DisplayButNotAllowChange
                            End If
                        Case ParameterString.LIST_TIMER.ToString.ToUpper
                            ' The items are appended, not replaced, so each LoadTemplate run adds
                            ' the decoded list to whatever the combo already holds.
                            wcTopActive1.ComboAutoRefresh.Items.AddRange(Decode(clsParam.Value).Split(";"))
                        Case ParameterString.MAX_AVGVAL5.ToString.ToUpper
                            wcTopActive1.MaxAvgVal5 = clsParam.Value
                    End Select
                    Catch exParam As Exception
                        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & exParam.Message & ", " & GetErrorLineNumber(exParam))
                    End Try
                Next iParamCount
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' SetParamPermission runs first, so the modes and the refresh-interval items are in place
    ''' before saved values are applied and before LoadControl. An exception anywhere, for example
    ''' CInt on a non-numeric saved type, is logged and skips LoadControl.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Dim StrMostActiveType As String = ""
        Dim StrInitialVal As String = ""
        Try
            SetParamPermission()
            StrMostActiveType = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_MOSTACTIVE_TYPE, Nothing)
            ' The value is upper-cased, so "mai" and "MAI" both select the same branch below.
            StrInitialVal = Controller.InitialValue.ToUpper()

            'Check InitialValue type first
            If StrInitialVal = "" Then
                'normal
                If StrMostActiveType <> "" Then
                    ' An empty saved type leaves the control's current MostActiveType unchanged.
                    wcTopActive1.MostActiveType = CInt(StrMostActiveType)
                End If
                If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_MOSTACITVE_FILTER_AVGVAL5, Nothing) <> "" Then
                    wcTopActive1.cTextBox.Text = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_MOSTACITVE_FILTER_AVGVAL5, Nothing)
                End If
                If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_MOSTACTIVE_VALUE_REFRESH, Nothing) <> "" Then
                    wcTopActive1.ComboAutoRefresh.Text = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_MOSTACTIVE_VALUE_REFRESH, Nothing)
                Else
                    ' With no saved interval, the first item in the combo list is selected.
                    wcTopActive1.ComboAutoRefresh.SelectedIndex = 0
                End If
                If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_MOSTACTIVE_CHECKBOX, Nothing) <> "" Then
                    ' The value is read with CBool, which matches the "True"/"False" text that
                    ' UpdateController stores.
                    wcTopActive1.cbAutoRefresh.Checked = CBool(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_MOSTACTIVE_CHECKBOX, Nothing))
                End If
            Else
                'MostAcitveInit
                Select Case StrInitialVal
                    ' For example, an initial value of "mai" becomes "MAI" and gives type 13. Any
                    ' other non-empty value gives type 5.
                    Case "MAI"
                        StrMostActiveType = 13
                    Case Else
                        StrMostActiveType = 5
                End Select
                wcTopActive1.MostActiveType = StrMostActiveType
                'Start init symbol from that old request by module
                Controller.InitialValue = ""
                'Reset value 
                wcTopActive1.ComboAutoRefresh.SelectedIndex = 0
            End If
            ' The control receives dictIPO before LoadControl, so the data is available when
            ' loading starts.
            wcTopActive1.dictIPO = dictIPO
            Me.wcTopActive1.LoadControl()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Saves the same four keys that LoadTemplate reads, as text, then lets the base class save its
    ''' own settings. This round trip is what restores the view on the next load.
    ''' </summary>
    Public Overrides Sub UpdateController()
        Try
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MOSTACTIVE_TYPE, CType(Me.wcTopActive1.MostActiveType, String))
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MOSTACITVE_FILTER_AVGVAL5, wcTopActive1.cTextBox.Text)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MOSTACTIVE_VALUE_REFRESH, wcTopActive1.ComboAutoRefresh.Text)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MOSTACTIVE_CHECKBOX, CType(Me.wcTopActive1.cbAutoRefresh.Checked, String))
            MyBase.UpdateController()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

#Region "Context Menu"
    'Context Menu
    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub
    Public Overrides Sub UpdateAutoComplete()
    End Sub
    Public Overrides Sub UpdateFlash()
    End Sub
    ''' <summary>
    ''' Does nothing until the control exists. Background and grid colors come from the controller's
    ''' HTML color strings; an invalid string throws, and the rest of this method is skipped.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Dim clsLangItem As System.Windows.Forms.ToolStripItem
        Try
            If wcTopActive1 Is Nothing Then Exit Sub
            UpdateDisplayVolume()
            wcTopActive1.BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
            wcTopActive1.GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)
            wcTopActive1.FontSize = Controller.FontSize
            wcTopActive1.FontName = Controller.FontName
            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4

            ' Menu items are matched by their displayed text against the resource strings. Each
            ' linked item gets image 3 from ImageList1, and each unlinked item gets no image.
            For Each clsLangItem In LinkToolStripMenuItem.DropDownItems
                Select Case clsLangItem.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink Then
                            clsLangItem.Image = ImageList1.Images.Item(3)
                        Else
                            clsLangItem.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 Then
                            clsLangItem.Image = ImageList1.Images.Item(3)
                        Else
                            clsLangItem.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 Then
                            clsLangItem.Image = ImageList1.Images.Item(3)
                        Else
                            clsLangItem.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 Then
                            clsLangItem.Image = ImageList1.Images.Item(3)
                        Else
                            clsLangItem.Image = Nothing
                        End If
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Overrides Sub UpdateDisplayVolume()
        If Not wcTopActive1 Is Nothing Then
            ' The global DisplayVolume setting is converted through ConvertFlagOption before it
            ' reaches the control.
            wcTopActive1.DisplayVolume = ConvertFlagOption(MainGeneral.DisplayVolume)
        End If
    End Sub
    ''' <summary>
    ''' Copies the global MainColor palette into the control. BgColor and GridColor are also set by
    ''' RefreshProperties from the controller, so whichever method runs last decides those two.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcTopActive1 Is Nothing Then Exit Sub
            With wcTopActive1
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .DownColor = MainColor.Down
                .VolumeColor = MainColor.Volume
                .ValueColor = MainColor.Value
                .CeilingColor = MainColor.Ceiling
                .FloorColor = MainColor.Floor
                .PrevColor = MainColor.Prev
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .HeaderBgColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .SortHeaderBgColor = MainColor.SortHeaderBg
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

        ' This call sits outside the Try, so the base colors are updated even if the assignments
        ' above failed.
        MyBase.UpdateColor()
    End Sub
#End Region

#Region "Attach"
    Private Sub wcTopActive1_Active() Handles wcTopActive1.Active
        MyBase.Active()
    End Sub
    ''' <summary>
    ''' An empty symbol is ignored. Column 2 opens a graph for the symbol. Column 3 sends the symbol
    ''' to the first enabled link, checked in order 1 to 4. For example, with only FormLink2 set and
    ''' the symbol " ABC ", LinkModuleNumber becomes 2 and the worker receives "SET;ABC".
    ''' </summary>
    Private Sub wcTopActive1_DoubleClickColumn(ByVal Symbol As String, ByVal Column As String) Handles wcTopActive1.DoubleClickColumn
        If Symbol = "" Then Exit Sub

        If Column = 2 Then
            mdiPortal.OpenGraph(Symbol)
        ElseIf Column = 3 Then
            If FormLink Then
                LinkModuleNumber = 1
            ElseIf FormLink2 Then
                LinkModuleNumber = 2
            ElseIf FormLink3 Then
                LinkModuleNumber = 3
            ElseIf FormLink4 Then
                LinkModuleNumber = 4
            Else
                LinkModuleNumber = -1
            End If

            ' When no link is enabled, or the worker is already busy, nothing is sent and the
            ' click has no effect.
            If LinkModuleNumber <> -1 AndAlso mdiPortal.bgWorkerSendSymbolLink.IsBusy = False Then
                mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET;" & Symbol.Trim())
            End If
        End If
    End Sub
    ''' <summary>
    ''' Every item change in the control saves its settings straight to the controller. Errors from
    ''' the save are discarded here.
    ''' </summary>
    Private Sub wcTopActive1_ItemChanged(ByVal StrMostActiveType As String) Handles wcTopActive1.ItemChanged
        Try
            UpdateController()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub wcTopActive1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcTopActive1.LoadComplete
        LoadComplete(Symbol, TypeSymbol)
    End Sub
    ''' <summary>
    ''' Forwards tooltip state to the portal only while the control exists.
    ''' </summary>
    Private Sub wcTopActive1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcTopActive1.MouseLeaveColumn
        If Not wcTopActive1 Is Nothing Then
            mdiPortal.MouseLeaveColumn(bTooltimActive)
        End If
    End Sub
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcTopActive1.OpenWith
        MyBase.SetValue_OpenWith(Symbol)
    End Sub
    ''' <summary>
    ''' Passes the control's PictureBox along, so the portal can place its column tooltip against
    ''' it.
    ''' </summary>
    Private Sub wcTopActive1_MouseOverColumn(ByVal strColumn As String) Handles wcTopActive1.MouseOverColumn
        If wcTopActive1 Is Nothing = False Then
            mdiPortal.MouseOverColumn(wcTopActive1.PictureBox, strColumn)
        End If
    End Sub
    Private Sub wcTopActive1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcTopActive1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub
    Private Sub wcTopActive1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcTopActive1.StartGetWs
        StartGetWs(Symbol, TypeSymbol)
    End Sub
    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub

    'Drag drop Symbol other control
    Private Sub wcTopActive1_Drag(ByVal strSymbol As String, ByVal Color As System.Drawing.Color) Handles wcTopActive1.Drag
        ' Hands the dragged symbol and its color to the main application form.
        frmMainAppRef.Drag(strSymbol, Color)
    End Sub
#End Region

End Class
