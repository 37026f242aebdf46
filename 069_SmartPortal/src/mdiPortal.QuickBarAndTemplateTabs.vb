' Drives the main portal form's quick bar and template tabs. A quick bar hit does one of three
' things: it opens the embedded standard-template form, it shows the alert dialog, or it slides a
' side panel in and out, fetching that panel's content once from the web service. Shared fields
' tie these paths together: ObjectPanel is the panel being animated, StatePanel says which way
' TimerPanelTemplate moves it, Panel.Tag = 1 marks a panel whose data has arrived, and
' bIsGetQuickBar allows only one quick bar request at a time. TimerClosePanelTemplate and the
' hover handler cooperate through doCloseQuickBar, while doPinQuickbar blocks toggling and
' auto-close. The remaining methods uncheck chart drawing tool buttons and add template tabs,
' marshalling onto the UI thread when called from another thread.
Option Explicit On

Imports SmartPortal.mdiPortal

Imports TorneRel.Libraries.WebService.wsRef
Imports TorneRel.Libraries.WebServiceAPI
Imports TorneRel.Windows.Forms

Imports System.Runtime.InteropServices

Partial Public Class mdiPortal
    Inherits System.Windows.Forms.Form

#Region " Quick bar setting "
    ''' <summary>
    ''' Routes a quick bar hit by its caption. Captions other than "Template", "Template." and
    ''' "Alert" are treated as dictQuickBar keys in the form "code;label;flag".
    ''' </summary>
    Private Sub QuickBarMenu_Hit(ByVal strCaption As String) Handles QuickBarMenu.Hit
        Dim oQuickBarPanel As System.Windows.Forms.Panel
        Dim strCode As String
        Dim arrTemp() As String

        Try

            Dim intCount As IntPtr
            ' FlagReadyLoadTemplate is tested only after this call, and while it is False every
            ' caption is ignored.
            CheckVisibleStandardTemplate(strCaption, intCount)
#Region "QUICK BAR - status open form"
            If FlagReadyLoadTemplate = False Then
                Exit Sub
            End If
#End Region
            'when hit feature setting and already have funtion template then redirect to template function.
            Select Case strCaption
                Case "Template"
                    Call CheckVisibleStandardTemplateOld()
                    If frmStandardTemplate Is Nothing Then
                        ' The form is created once and reused. TopLevel must be False before a
                        ' Form can be added to another control's Controls, and pnlRef gets
                        ' PanelMdi as its host.
                        frmStandardTemplate = New frmStandardTemplateNewF
                        'Add eventhandler 
                        AddHandler frmStandardTemplate.RequestBuyPackage, AddressOf frmStandardTemplate_RequestBuyPackage
                        AddHandler frmStandardTemplate.RequestRestartApplication, AddressOf frmStandardTemplate_RequestRestartApplication
                        frmStandardTemplate.HideForm()
                        frmStandardTemplate.TopLevel = False
                        frmStandardTemplate.pnlRef = Me.PanelMdi
                        frmStandardTemplate.KeyPreview = True
                        Me.PanelMdi.Controls.Add(frmStandardTemplate)
                    End If
                    ClickMenuTemplate()
                    Return
                Case "Template."
                    If doPinQuickbar Then Exit Sub
                    ' If a different panel is showing, it is snapped to its hidden position with
                    ' no animation and StatePanel is left alone. Because the slide timer keeps
                    ' ticking while the state is Show, the newly assigned panel then slides in.
                    ' Otherwise (same panel or none) the state flips and the timer starts.
                    If ObjectPanel Is Nothing = False AndAlso ObjectPanel Is PanelTemplate = False Then
                        ObjectPanel.Left = PanelLeft.Left - (ObjectPanel.Width - PanelLeft.Width)
                        ObjectPanel.visible = False
                    Else
                        If StatePanel = StatePanelEnumeration.Hide Then
                            StatePanel = StatePanelEnumeration.Show
                        Else
                            StatePanel = StatePanelEnumeration.Hide
                        End If
                        TimerPanelTemplate.Start()
                    End If
                    ObjectPanel = PanelTemplate

                    ' The standard template set is loaded into the panel only on the first open.
                    If doLoadDataQB = False Then
                        doLoadDataQB = True
                        LoadTemplateSetToPanel("standard")
                    End If
                    Return
                Case "Alert"
                    Call CheckVisibleStandardTemplateOld()
#Region "QUICK BAR - Alert setting"
                    ' Without the AlertNormal permission this caption does nothing. ShowDialog is
                    ' modal, so this handler does not return until the dialog closes.
                    If dictPermission.ContainsKey(FeatureType.AlertNormal) Then
                        If frmAlert Is Nothing Then
                            frmAlert = New frmAlertSetting
                        End If
                        If frmAlert.Visible Then
                            frmAlert.Visible = False
                        Else
                            frmAlert.ShowDialog()
                        End If
                    End If
                    Return
#End Region
                Case Else
                    ' While the quick bar is pinned, panel captions cannot toggle anything.
                    If doPinQuickbar Then Exit Sub
#Region "QUICK BAR - Toggle Open/Close"
                    If dictQuickBar.ContainsKey(strCaption) Then
                        oQuickBarPanel = Nothing
                        If dictQuickBar.Item(strCaption).GetType Is GetType(clsQuickBarMenu) Then
                            oQuickBarPanel = dictQuickBar.Item(strCaption).Panel
                        End If
                        ' Data is fetched only when the panel has none yet (Tag <> 1) and no other
                        ' quick bar request is pending; DisplayQuickBarMenu sets bIsGetQuickBar
                        ' back to True. Example: caption "Q7;Name;Y" sends "Q7|" followed by
                        ' Customer_UserID, while any third part other than Y sends just "Q7|".
                        If oQuickBarPanel.Tag <> 1 AndAlso bIsGetQuickBar = True Then 'QuickBar Isn't Get Data not close it
                            bIsGetQuickBar = False
                            Dim ws As TorneRel.Libraries.WebService.wsRef.Service
                            dictQuickBar.Item(strCaption).pnlLoading.Visible = True
                            dictQuickBar.Item(strCaption).pnlRefresh.Visible = False
                            ' The caption needs at least three ';'-separated parts, otherwise
                            ' arrTemp(2) throws and the catch logs it.
                            arrTemp = strCaption.Split(CChar(";"))
                            strCode = ""
                            If arrTemp(2).ToUpper.Trim = "Y" Then strCode = MainConfig.Customer_UserID
                            ws = New TorneRel.Libraries.WebService.wsRef.Service
                            ws.Url = MainConfig.WebService
                            ws.Proxy = MainConfig.Myproxy
                            ' A new proxy is built for each request, and its completion handler is
                            ' attached before the async call starts so the reply cannot be missed.
                            AddHandler ws.ReturnValueCompleted, AddressOf ws_quickbarRecieveData
                            ws.ReturnValueAsync(MainConfig.UserID, "108", arrTemp(0) & "|" & strCode)
                            AddLogsTaggingGetWS("108", ws.Url)
                        End If
                        'sure just once will get data
                        If ObjectPanel Is Nothing = False AndAlso oQuickBarPanel Is ObjectPanel = False Then
                            'not same so move in and out then hide
                            ObjectPanel.Left = PanelLeft.Left - (ObjectPanel.Width - PanelLeft.Width)
                            ObjectPanel.visible = False
                        Else
                            'might be same then toggle
                            If StatePanel = StatePanelEnumeration.Hide Then
                                StatePanel = StatePanelEnumeration.Show
                            Else
                                StatePanel = StatePanelEnumeration.Hide
                            End If
                            TimerPanelTemplate.Start()
                        End If
                        ' The panel becomes the animation target even when the previous panel was
                        ' only snapped shut, so the running timer picks it up.
                        ObjectPanel = oQuickBarPanel
                    End If
#End Region
            End Select
        Catch ex As Exception
            ' Every handler in this file logs the declaring type, method signature, message and
            ' line number, and swallows the exception so it does not escape a UI event.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Reading e.Result throws when the asynchronous call failed. The catch then passes the
    ''' exception text to DisplayQuickBarMenu, whose "exception" test decides the branch, so the
    ''' panel still leaves its loading state.
    ''' </summary>
    Private Sub ws_quickbarRecieveData(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs)
        Try
            Dim strRet As String = ""
            strRet = e.Result
            DisplayQuickBarMenu(strRet)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            DisplayQuickBarMenu(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Applies a web service reply to its quick bar panel. A reply containing "exception" anywhere,
    ''' in any letter case, counts as a failure, and an empty reply counts as no data. Example:
    ''' "Q7;Name;Y:payload" splits at ':' into key "Q7;Name;Y" and data "payload"; any text after a
    ''' second ':' is not passed on.
    ''' </summary>
    Private Sub DisplayQuickBarMenu(ByVal strRet As Object)
        Dim strKey() As String = Nothing
        Dim strData As String = ""
        Dim strCaption As String = ""
        Dim arrTemp() As String = Nothing
        Dim strLog As String = ""
        Try
            If Trim(strRet) <> "" AndAlso InStr(strRet.ToLower, "exception") <= 0 Then
                'get data success put to QuickBarPanelData
                'format is caption:datacontent
                strKey = CType(strRet.Split(":"), String())
                strData = strKey(1)
                strCaption = strKey(0)
                ' The key part of the reply must match a dictQuickBar caption exactly, or Item
                ' throws and the panel stays in its loading state.
                dictQuickBar.Item(strCaption).SetDataTopanel(strData)

                ' Tag = 1 stops QuickBarMenu_Hit from requesting this panel's data again.
                dictQuickBar.Item(strCaption).Panel.Tag = 1 'Up flag Power
                dictQuickBar.Item(strCaption).pnlRefresh.Visible = False
                dictQuickBar.Item(strCaption).pnlLoading.Visible = False
            ElseIf Trim(strRet) <> "" AndAlso InStr(strRet.ToLower, "exception") > 0 Then
                'get data fail show button refresh
                strCaption = CType(ObjectPanel, System.Windows.Forms.Panel).Name
                strData = strCaption & "#"
                strLog = " - Load fail."
                ' Tag is left unchanged here, so the next hit on this caption requests the data
                ' again. The caption comes from ObjectPanel.Name, so the panel's Name must equal
                ' its dictionary key.
                dictQuickBar.Item(strCaption).pnlRefresh.Visible = True
                dictQuickBar.Item(strCaption).pnlLoading.Visible = False
            Else
                'no data recieve show error
                strCaption = CType(ObjectPanel, System.Windows.Forms.Panel).Name
                strData = strCaption & "#"
                ' An empty reply still marks the panel as loaded, filling it with the caption
                ' followed by "#".
                dictQuickBar.Item(strCaption).SetDataTopanel(strData)
                dictQuickBar.Item(strCaption).Panel.Tag = 1 'Up flag Power
                dictQuickBar.Item(strCaption).pnlRefresh.Visible = False
                dictQuickBar.Item(strCaption).pnlLoading.Visible = False
            End If
            ' Only captions with exactly three parts relabel the panel's header. strLog appends "
            ' - Load fail." only in the failure branch.
            If strCaption.Trim <> "" AndAlso InStr(strCaption, ";") > 0 Then
                arrTemp = strCaption.Split(CChar(";"))
                If arrTemp.Length = 3 Then
                    dictQuickBar.Item(strCaption).ToolStripLabel.Text = " " & Decode(arrTemp(1)) & strLog
                End If
            End If
            ' Requests are re-enabled whatever the branch, but only once execution reaches this
            ' line.
            bIsGetQuickBar = True
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            arrTemp = Nothing
            strKey = Nothing
        End Try
    End Sub

#End Region

#Region " Intra Quickbar Close Function "
    'Basically the Panel lile that stuck at the end of the Tabcontrol that looks like a standard template QuickBar
    Private Sub TimerPanelTemplate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerPanelTemplate.Tick
        ' Moves ObjectPanel one step per tick, each step being a fifth of its width. Example with
        ' Width 250 and PanelLeft at Left 0, Width 40: the hidden Left is 0-(250-40) = -210.
        ' Showing goes -210, -160, -110, -60, -10 and then snaps to 40. Hiding steps back by 50
        ' until Left <= -210, then hides the panel.
        Try
            ' The interval is forced to 100 ms on every tick, whatever it was set to before.
            TimerPanelTemplate.Interval = 100
            ' While showing, the timer is never stopped, so it keeps aligning Top and Height with
            ' PanelLeft. It stays running so that TimerClosePanelTemplate or a later hit only has
            ' to flip StatePanel.
            If doPinQuickbar Or StatePanel = StatePanelEnumeration.Show Then
                ObjectPanel.Visible = True
                ObjectPanel.Top = PanelLeft.Top
                ObjectPanel.Height = PanelLeft.Height
                ' A Left already past PanelLeft.Left plus the quick bar menu's width jumps
                ' straight to the docked position.
                If ObjectPanel.Left < PanelLeft.Left + QuickBarMenu.Width Then
                    If ObjectPanel.Left + ObjectPanel.Width / 5 < PanelLeft.Left + PanelLeft.Width Then
                        ' Width / 5 is a Double and is converted implicitly when added to the
                        ' integer Left.
                        ObjectPanel.Left += ObjectPanel.Width / 5
                    Else
                        ObjectPanel.Left = PanelLeft.Left + PanelLeft.Width
                    End If
                Else
                    ObjectPanel.Left = PanelLeft.Left + PanelLeft.Width
                End If
            Else
                If ObjectPanel.Left > PanelLeft.Left - (ObjectPanel.Width - PanelLeft.Width) Then
                    ObjectPanel.Left -= ObjectPanel.Width / 5
                Else
                    ' Clearing ObjectPanel and stopping the timer go together, because a further
                    ' tick would dereference ObjectPanel.
                    ObjectPanel.Left = PanelLeft.Left - (ObjectPanel.Width - PanelLeft.Width)
                    ObjectPanel.Visible = False
                    ObjectPanel = Nothing
                    TimerPanelTemplate.Stop()
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub TabControl2_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelTemplate.MouseHover, ToolStripQBTOP.MouseHover, ToolStripLabelQBTOP.MouseHover

        Try
            ' Hovering over the template panel or the top strip cancels a pending auto-close by
            ' clearing doCloseQuickBar before TimerClosePanelTemplate ticks.
            doCloseQuickBar = False
#Region " this code have poblem in first 5 seconds popup "
            ' Only a Button sender has its height matched to oMasterButton.
            If TypeOf sender Is Button Then
                Dim intIndex As Int32 = -1
                Dim objBut As Button = CType(sender, Button)
                If objBut IsNot Nothing AndAlso oMasterButton IsNot Nothing Then
                    objBut.Height = oMasterButton.Height
                End If
            End If
#End Region
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    Private Sub TimerClosePanelTemplate_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerClosePanelTemplate.Tick
        ' This is a one-shot check, since the timer stops on every tick. It only sets StatePanel
        ' to Hide, and the still-running TimerPanelTemplate performs the slide. A pinned quick
        ' bar, or a hover that cleared doCloseQuickBar, leaves the panel open.
        If doCloseQuickBar AndAlso doPinQuickbar = False Then
            doCloseQuickBar = False
            StatePanel = StatePanelEnumeration.Hide
            TimerClosePanelTemplate.Stop()
        Else
            TimerClosePanelTemplate.Stop()
        End If
    End Sub

    Private Sub OnButtonTemplateMouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        MouseStatePanel = MouseStatePanelEnumeration.Over
    End Sub

    Private Sub OnButtonTemplateMouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        MouseStatePanel = MouseStatePanelEnumeration.Out
    End Sub

#End Region

    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonCloseTemplate.Click
        ' When pinned, closing goes through PinQuickBar_Click, passing the button's Tag as sender
        ' when it is set and PinQuickBar otherwise. When unpinned, setting Hide lets the slide
        ' timer retract the panel.
        If doPinQuickbar Then
            If CType(sender, ToolStripButton).Tag Is Nothing Then
                Call PinQuickBar_Click(PinQuickBar, New EventArgs())
            Else
                Call PinQuickBar_Click(CType(sender, ToolStripButton).Tag, New EventArgs())
            End If
        Else
            StatePanel = StatePanelEnumeration.Hide
        End If
    End Sub

#Region " Description Visible "

    Private Sub UpdateDescriptionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UpdateDescriptionToolStripMenuItem.Click
        ShowDescription(False)
    End Sub

#End Region

#Region " Intra Method Left Mouse Button "

    ''' <summary>
    ''' Unchecks every chart drawing tool button except ExceptButton, so at most that button stays
    ''' checked among these; passing Nothing unchecks them all.
    ''' </summary>
    Protected Friend Sub ResetToolButton(Optional ByVal ExceptButton As Object = Nothing)

        If ExceptButton IsNot tsbtnTradeLine Then
            tsbtnTradeLine.Checked = False
        End If
        If ExceptButton IsNot TrendLineButton Then
            TrendLineButton.Checked = False
        End If
        If ExceptButton IsNot ParellelButton Then
            ParellelButton.Checked = False
        End If
        If ExceptButton IsNot HorizontalButton Then
            HorizontalButton.Checked = False
        End If
        If ExceptButton IsNot VeticalBT Then
            VeticalBT.Checked = False
        End If
        If ExceptButton IsNot EllipseButton Then
            EllipseButton.Checked = False
        End If
        If ExceptButton IsNot RectangleButton Then
            RectangleButton.Checked = False
        End If
        If ExceptButton IsNot TextButton Then
            TextButton.Checked = False
        End If
        If ExceptButton IsNot ErrorChannelButton Then
            ErrorChannelButton.Checked = False
        End If
        If ExceptButton IsNot QuadrantButton Then
            QuadrantButton.Checked = False
        End If
        If ExceptButton IsNot TironLevelsButton Then
            TironLevelsButton.Checked = False
        End If
        If ExceptButton IsNot RaffRegressButton Then
            RaffRegressButton.Checked = False
        End If
        If ExceptButton IsNot SpeedLineButton Then
            SpeedLineButton.Checked = False
        End If
        If ExceptButton IsNot FiboArcButton Then
            FiboArcButton.Checked = False
        End If
        If ExceptButton IsNot FiboFanButton Then
            FiboFanButton.Checked = False
        End If
        If ExceptButton IsNot FiboRetButton Then
            FiboRetButton.Checked = False
        End If
        If ExceptButton IsNot FiboProButton Then
            FiboProButton.Checked = False
        End If
        If ExceptButton IsNot FiboTimeButton Then
            FiboTimeButton.Checked = False
        End If
        If ExceptButton IsNot GannFanButton Then
            GannFanButton.Checked = False
        End If
        If ExceptButton IsNot AndrewPitchForg Then
            AndrewPitchForg.Checked = False
        End If
        If ExceptButton IsNot toolWave15 Then
            toolWave15.Checked = False
        End If
        If ExceptButton IsNot toolWaveAB Then
            toolWaveAB.Checked = False
        End If
        If ExceptButton IsNot VeticalBT Then
            VeticalBT.Checked = False
        End If
        If ExceptButton IsNot btAnnoText Then
            btAnnoText.Checked = False
        End If
        If ExceptButton IsNot FiboTimeProButton Then
            FiboTimeProButton.Checked = False
        End If
        If ExceptButton IsNot FiboTimeRetButton Then
            FiboTimeRetButton.Checked = False
        End If
        If ExceptButton IsNot BuyHorLineMenuItem2 Then
            BuyHorLineMenuItem2.Checked = False
        End If
        ' frmToolsGraph gets the same reset. ExceptButton is cast to ToolStripButton, so any other
        ' non-Nothing type throws InvalidCastException, which the catch logs.
        Try
            If frmToolsGraph IsNot Nothing Then
                frmToolsGraph.ResetToolButton(CType(ExceptButton, ToolStripButton))
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try


    End Sub

#End Region

#Region " Open form tabcontrol and update"

    ' openwindow/updatewindowtab @ template that popup (back template form)
    Private Sub CreateTabControlProcess(ByVal str As String, ByVal T As Template)
        Try
            ' Adds one tab per template name, keyed by that name, so a repeated name does nothing,
            ' not even selecting the existing tab. A positive hotkey prefixes the text: name
            ' "Daily" with hotkey 3 shows "[" & GetHotKeysName(3) & "]-Daily".
            If TabControlTemplate Is Nothing = False AndAlso TabControlTemplate.TabPages.ContainsKey(str) = False Then
                Dim intHist As Integer = TemplateList.GetHotkeyByNameTemplate(str)
                Dim str1 As String = ""
                If intHist > 0 Then
                    str1 = "[" + GetHotKeysName(intHist) + "]-"
                End If
                TabControlTemplate.TabPages.Add(str, str1 + str)
                TabControlTemplate.Visible = True
                TabControlTemplate.SelectedIndex = TabControlTemplate.TabPages.IndexOfKey(str)
                TabControlTemplate.ContextMenuStrip = ContextMenutemplateBar
                ' SelectedTab is the new tab because of the line above, and its Tag carries the
                ' Template object.
                TabControlTemplate.SelectedTab.Tag = T
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Delegate Sub CreateTabControlHandler(ByVal str As String, ByVal T As Template)
    Public Sub CreateTabControl(ByVal str As String, ByVal T As Template)
        Try
            ' From another thread, Invoke runs the work synchronously on the form's UI thread,
            ' since tab pages may only be changed on the thread that created the control.
            If Me.InvokeRequired Then
                Dim d As New CreateTabControlHandler(AddressOf CreateTabControlProcess)
                Me.Invoke(d, New Object() {str, T})
            Else
                CreateTabControlProcess(str, T)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Delegate Sub CreateTabControlStartUpHandler(ByVal str As String)
    Public Sub CreateTabControlStartUp(ByVal str As String)
        Try
            ' Uses the same UI-thread marshalling for tabs added at startup.
            If Me.InvokeRequired Then
                Dim d As New CreateTabControlStartUpHandler(AddressOf CreateTabControlStatrtUpProcess)
                Me.Invoke(d, New Object() {str})
            Else
                CreateTabControlStatrtUpProcess(str)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Unlike CreateTabControlProcess, this neither selects the new tab nor stores a Template in
    ''' its Tag.
    ''' </summary>
    Private Sub CreateTabControlStatrtUpProcess(ByVal str As String)
        Try
            If TabControlTemplate Is Nothing = False AndAlso TabControlTemplate.TabPages.ContainsKey(str) = False Then
                Dim int1 As Integer = TemplateList.GetHotkeyByNameTemplate(str)
                Dim str1 As String = ""
                If int1 > 0 Then
                    str1 = "[" + GetHotKeysName(int1) + "]-"
                End If
                TabControlTemplate.TabPages.Add(str, str1 + str)
                TabControlTemplate.Visible = True
                TabControlTemplate.ContextMenuStrip = ContextMenutemplateBar
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

End Class
