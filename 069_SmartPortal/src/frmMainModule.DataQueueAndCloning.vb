' Drains queued incoming messages into RefControl.DataIn, and also handles theme colours, fonts,
' message lookup, module cloning and the context menu. UseQueue creates a fresh queue and a
' System.Timers.Timer. Its Elapsed handler runs on a pool thread, uses dataInLock and bIsDataIn so
' only one drain runs at a time, dequeues under a lock on the queue, and marshals each message to
' the UI thread with Invoke. Cloning starts on a BackgroundWorker, which at once Invokes back to
' the UI thread. There it serializes the controller to a temporary XML file and reloads it as a
' new ModuleController.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Threading
Imports System.Web
Imports System.Xml

Imports NsoftwareModule = nsoftware
Imports TorneRel.Libraries
Imports WebBrowserModule = efinTools.Utillities.WebBrowser
Imports CoreToolsModule = TorneRel.Libraries.CoreTools
Imports WebServiceModule = TorneRel.Libraries.WebService
Imports [Enum] = TorneRel.Libraries.Enum

Partial Public Class frmMainModule
    Inherits MasterForm
    Implements IFormModule
#Region "Variable"

    ''' <summary>
    ''' Excluded from XML serialization. CheckMsg looks up keys wrapped in single quotes, so entries
    ''' must be stored in that form.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public dictReceiveMsg As New Dictionary(Of String, String)

    ''' <summary>
    ''' Declared WithEvents so the Handles clause on bgClone_DoWork attaches once the worker is
    ''' assigned. It is created lazily on the first Clone menu click.
    ''' </summary>
    Private WithEvents bgClone As ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Guards only the test-and-set of bIsDataIn, so two Elapsed callbacks cannot both see the flag
    ''' clear and start draining together.
    ''' </summary>
    Private ReadOnly dataInLock As New Object()

#End Region

#Region "Function"
    ''' <summary>
    ''' Runs on the UI thread, so it calls DataIn directly without Invoke. When the queue is empty
    ''' it stops TimerDataIn, and draining resumes only after that timer is started again.
    ''' </summary>
    Public Overridable Sub TimerDataIn_Tick(sender As Object, e As EventArgs)
        Try
            If doGetWS Then Return
            If Q.Count = 0 Then
                TimerDataIn.Stop()
                Return
            End If
            ' The For bound is read once when the loop starts. If the queue holds 3 items then,
            ' exactly 3 are dequeued, and anything enqueued during the loop waits for the next
            ' tick.
            For x As Integer = 0 To Q.Count - 1
                RefControl.DataIn(Q.Dequeue())
            Next x
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Elapsed fires on a thread-pool thread and can overlap itself when a drain takes longer than
    ''' the interval. The flag check makes an overlapping call return at once instead of draining in
    ''' parallel.
    ''' </summary>
    Private Sub tmDataIn_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs)
        ' Returns before touching the flag, so this skip leaves the busy state unchanged.
        If doGetWS Then Return
        SyncLock dataInLock
            If bIsDataIn Then Return
            bIsDataIn = True
        End SyncLock
        Try
            Dim strRet As String = ""
            ' The Return below still runs the Finally block, so the flag is cleared even when the
            ' timer is stopped here.
            If Q.Count = 0 Then
                DirectCast(sender, System.Timers.Timer).Stop()
                Return
            End If
            ' Count is read once, as in TimerDataIn_Tick. Each message is dequeued and then handed
            ' to the UI thread before the next one is taken, which keeps the original order.
            For x As Integer = 0 To Q.Count - 1
                strRet = GetDequeueMsg(Q)
                DataInProcess(strRet)
            Next x
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' Cleared in Finally, so an exception in one drain does not block every later tick.
            bIsDataIn = False
        End Try
    End Sub

    ''' <summary>
    ''' Returns an empty string when the queue is Nothing, is empty, or the dequeue throws.
    ''' DataInProcess treats an empty string as nothing to do.
    ''' </summary>
    Private Function GetDequeueMsg(ByVal oQueue As clsQueueData) As Object
        Dim strRet As String = ""
        Try
            If Not oQueue Is Nothing AndAlso oQueue.Count > 0 Then
                ' The same lock that DataInText and DataInTicker take to enqueue on their thread.
                SyncLock oQueue
                    strRet = oQueue.Dequeue()
                End SyncLock
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return strRet

    End Function

    ''' <summary>
    ''' On a pool thread, InvokeRequired is True and the method re-enters itself on the UI thread,
    ''' where it is False and calls DataIn. Invoke is synchronous, so the caller waits until the
    ''' message has been handled.
    ''' </summary>
    Private Sub DataInProcess(ByVal strRet As String)
        If strRet = "" Then Return
        Try
            If InvokeRequired Then
                Invoke(New DataInProcessHandler(AddressOf DataInProcess), strRet)
            Else
                RefControl.DataIn(strRet)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Same drain as TimerDataIn_Tick on the UI thread. Its empty-queue branch stops TimerDataIn.
    ''' </summary>
    Private Sub TimerDataInGraph_Tick(sender As Object, e As EventArgs)
        Try
            If doGetWS Then Return

            If Q.Count = 0 Then
                TimerDataIn.Stop()
                Return
            End If
            For x As Integer = 0 To Q.Count - 1
                RefControl.DataIn(Q.Dequeue())
            Next x
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Attached instead of tmDataIn_Elapsed when UseQueue is called with isGraph True. It shares
    ''' dataInLock and bIsDataIn with that handler.
    ''' </summary>
    Private Sub tmDataInGraph_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs)
        If doGetWS Then Return
        SyncLock dataInLock
            If bIsDataIn Then Return
            bIsDataIn = True
        End SyncLock
        Try
            Dim strRet As String = ""
            If Q.Count = 0 Then
                DirectCast(sender, System.Timers.Timer).Stop()
                Return
            End If
            For x As Integer = 0 To Q.Count - 1
                strRet = GetDequeueMsg(Q)
                DataInProcess(strRet)
            Next x
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            bIsDataIn = False
        End Try
    End Sub

    ''' <summary>
    ''' Each call replaces Q and tmDataIn with new instances. IntevalTime is the timer interval in
    ''' milliseconds, so the default of 1 polls about every millisecond.
    ''' </summary>
    Protected Sub UseQueue(Optional ByVal IntevalTime As Integer = 1, Optional ByVal isGraph As Boolean = False)
        Try

            Q = New clsQueueData()
            tmDataIn = New System.Timers.Timer()
            If isGraph Then
                AddHandler tmDataIn.Elapsed, AddressOf tmDataInGraph_Elapsed
            Else
                AddHandler tmDataIn.Elapsed, AddressOf tmDataIn_Elapsed
            End If
            ' The interval is set before Start, so the first Elapsed already uses it.
            tmDataIn.Interval = IntevalTime
            tmDataIn.Start()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Sub DisposeQueue()
        Try
            ' The queue is disposed only when a timer exists, which holds whenever UseQueue has
            ' run.
            If Not tmDataIn Is Nothing Then
                tmDataIn.Dispose()
                Q.Dispose()
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Each control collection is optional, and a Nothing collection is skipped.
    ''' </summary>
    Public Overridable Sub UpdateColor()
        Try
            If Not ControlToolStrips Is Nothing Then
                For Each oToolstrip As ToolStrip In ControlToolStrips
                    oToolstrip.RenderMode = MainColor.RenderModeClient
                    oToolstrip.BackColor = MainColor.BgColorToolStrip
                    oToolstrip.ForeColor = MainColor.FontColorToolStrip
                    For Each oItem As ToolStripItem In oToolstrip.Items
                        ' Only buttons and labels inside a tool strip are recoloured. Other item
                        ' types keep their own colours, apart from what the strip itself supplies.
                        If TypeOf oItem Is ToolStripButton OrElse TypeOf oItem Is ToolStripLabel Then
                            oItem.BackColor = MainColor.BgColorToolStrip
                            oItem.ForeColor = MainColor.FontColorToolStrip
                        End If
                    Next
                Next
            End If

            If Not ControlPanels Is Nothing Then
                For Each oPanel As System.Windows.Forms.Panel In ControlPanels
                    oPanel.BackColor = MainColor.BgColorToolStrip
                    oPanel.ForeColor = MainColor.FontColorToolStrip
                Next
            End If
            ' Combo boxes and text boxes use their own colour pairs from MainColor, separate from
            ' the tool strip pair used for panels.
            If Not ControlComboBoxs Is Nothing Then
                For Each oComboBox As ComboBox In ControlComboBoxs
                    oComboBox.BackColor = MainColor.BgColorComboBox
                    oComboBox.ForeColor = MainColor.FontColorComboBox
                Next
            End If
            If Not ControlToolStripComboBoxs Is Nothing Then
                For Each oToolStripComboBox As ToolStripComboBox In ControlToolStripComboBoxs
                    oToolStripComboBox.BackColor = MainColor.BgColorComboBox
                    oToolStripComboBox.ForeColor = MainColor.FontColorComboBox
                Next
            End If
            If Not ControlTextBoxs Is Nothing Then
                For Each oTextBox As TextBox In ControlTextBoxs
                    oTextBox.BackColor = MainColor.BgColorTextBox
                    oTextBox.ForeColor = MainColor.FontColorTextBox
                Next
            End If
            If Not ControlToolStripTextBoxs Is Nothing Then
                For Each oToolStripTextBox As ToolStripTextBox In ControlToolStripTextBoxs
                    oToolStripTextBox.BackColor = MainColor.BgColorTextBox
                    oToolStripTextBox.ForeColor = MainColor.FontColorTextBox
                Next
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    Public Overridable Sub UpdateFlash()
    End Sub

    Public Overridable Sub UpdateAutoComplete()
    End Sub

    Public Overridable Sub UpdateDisplayVolume()
    End Sub
    ''' <summary>
    ''' Any exception here is swallowed without logging, so a failed font update is silent.
    ''' </summary>
    Public Overridable Sub UpdateFont()
        Try
            If Not RefControl Is Nothing Then
                RefControl.FontSize = MainFont.FontSize
                RefControl.FontName = MainFont.FontName
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Function CheckMsg(ByVal Cmd As String) As Boolean Implements IFormModule.CheckMsg
        Try
            ' Cmd is wrapped in single quotes before lookup. For example, Cmd "ABC" checks for the
            ' key "'ABC'". On an exception the function returns its default, False.
            CheckMsg = dictReceiveMsg.ContainsKey("'" & Cmd & "'")
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Function

    ''' <summary>
    ''' Invoke blocks this worker thread until CloneProcess finishes on the UI thread. IsBusy
    ''' therefore stays True for the whole clone, and repeated Clone clicks during that time are
    ''' ignored.
    ''' </summary>
    Private Sub bgClone_DoWork(sender As Object, e As ComponentModel.DoWorkEventArgs) Handles bgClone.DoWork
        Invoke(New CloneCallBack(AddressOf CloneProcess))
    End Sub
    Private Sub CloneProcess()
        Dim path As String = ""
        Try

            ' A save-then-load round trip through XML gives the clone its own copy of the
            ' controller's settings. The fixed file name means each clone overwrites the previous
            ' temporary file.
            path = MainConfig.LocalTemplatePath & "\Temporary.xml"
            ' Pushes the form's current state into the controller before saving, so the copy
            ' matches what is on screen.
            Controller.Form.UpdateController()
            Controller.Filename = path
            Controller.Save()

            NewModule = New ModuleController()
            NewModule = TorneRel.Libraries.Serialization.SerializeProvider.Load(path, GetType(ModuleController))
            ' Marked as not built in, with its graph name cleared, so it does not take those
            ' values from the source module.
            NewModule.Builtin = False
            NewModule.GraphName = ""

            If NewModule.FeatureTypeId = FeatureType.TradeLog OrElse NewModule.FeatureTypeId = FeatureType.TradLogTFEX Then
                NewModule.bIsClone = True
            End If

            ' Docked modules store position and size as a percentage of the main area. For
            ' example, with Left 300, LeftPos 100 and MaxWidth 1000, the result is (300 - 100) *
            ' 100 / 1000 = 20.
            If NewModule.FormInOut = False Then
                NewModule.Left = (Controller.Form.Left - MainVar.LeftPos) * 100 / MainVar.MaxWidth
                NewModule.Top = (Controller.Form.Top - MainVar.TopPos) * 100 / MainVar.MaxHeight
                NewModule.Width = Controller.Form.Width * 100 / MainVar.MaxWidth
                NewModule.Height = Controller.Form.Height * 100 / MainVar.MaxHeight
            Else
                ' Negative screen coordinates for a floating window are clamped to 0, so the clone
                ' opens at or after the screen origin.
                If Controller.Form.Left < 0 Then
                    NewModule.SetParameter("OUT_LEFT", 0)
                Else
                    NewModule.SetParameter("OUT_LEFT", Controller.Form.Left)
                End If

                If Controller.Form.Top < 0 Then
                    NewModule.SetParameter("OUT_TOP", 0)
                Else
                    NewModule.SetParameter("OUT_TOP", Controller.Form.Top)
                End If
                ' Width and height come from this form's size rather than Controller.Form.
                NewModule.SetParameter("OUT_WIDTH", Me.Width)
                NewModule.SetParameter("OUT_HEIGHT", Me.Height)


            End If

            ' The clone's form is created and refreshed, then made the template's current form,
            ' and only after that added to the template's windows.
            NewModule.doCompare = Controller.doCompare
            NewModule.CreateNewForm()
            NewModule.Form.RefreshProperties()
            TemplateList.ActiveTemplate.CurrentForm = NewModule
            DisableLinkProcess(NewModule, 0)
            TemplateList.ActiveTemplate.Windows.Add(NewModule)


            ' The temporary file is removed only when the steps above succeed. An exception
            ' earlier leaves it on disk until the next clone overwrites it.
            If Dir(path) <> "" Then
                FileIO.FileSystem.DeleteFile(path, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Menu items are matched by their localized resource text, except SendLink, which is matched
    ''' by Name. Changing a resource string therefore changes which branch a click takes.
    ''' </summary>
    Protected Overridable Sub ContextMenuStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ContextMenuStrip1.ItemClicked
        Try
            item = e.ClickedItem

            If item.Text = My.Resources.resContextMenu.TEXT_MENU_CLONE Then
                If bgClone Is Nothing Then bgClone = New ComponentModel.BackgroundWorker
                If Not bgClone.IsBusy Then
                    bgClone.RunWorkerAsync()
                End If


            ElseIf item.Text = My.Resources.resContextMenu.TEXT_OTMB_BG_COLOR Then
                ' The menu is closed before the modal colour dialog opens, so it does not stay
                ' visible behind the dialog.
                ContextMenuStrip1.Close()

                Using frmColorDialog As New ColorDialog With {.Color = RefControl.OTMBgColor}
                    If frmColorDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                        ' The colour is stored as an HTML string. Known colours keep their name,
                        ' so Color.Red becomes "Red", while an arbitrary RGB value of 255,0,1
                        ' becomes "#FF0001".
                        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_OTMB_BG_COLOR, ColorTranslator.ToHtml(frmColorDialog.Color))
                        RefreshProperties()
                        UpdateTemplate()
                    End If
                End Using
            ElseIf item.Text = My.Resources.resContextMenu.TEXT_REFRESH_WINDOWS Then
                ContextMenuStrip1.Close()
                Dim type As FeatureType = Controller.Form.FeatureTypeID

                Controller.Form.RefreshData()
                Controller.Form.RefreshProperties()


                ' The controller's FullName is cleared after the refresh, and then the form is
                ' shown and made current again.
                Controller.FullName = ""


                Controller.Form.Show()

                TemplateList.ActiveTemplate.CurrentForm = Controller

            ElseIf item.Text = My.Resources.resContextMenu.TEXT_HELP Then

                Dim id As Integer = 0

                Dim strType As String = ""
                Dim templateName As String = ""

                ' Standard built-in templates get help by template ID with Type "T". Everything
                ' else uses the feature type ID with Type "C".
                If IsStandardTemplate(Controller.ParentTemplate) AndAlso BuildIn Then
                    id = GetTemplateID(Controller.ParentTemplate)
                    strType = "T"
                    templateName = Controller.ParentTemplate
                Else
                    id = FeatureTypeID
                    strType = "C"
                    templateName = Controller.ParentTemplate

                End If

                ' A Nothing ParentTemplate is sent as an empty string, and the name is escaped for
                ' the query string, so "My Set" becomes "My%20Set".
                DetectOpenLinkUrl(MainConfig.MainWeb & "manual/manual_help/MainHelp.aspx?TypeID=" & id & "&TemplateName=" & Uri.EscapeDataString(If(Controller.ParentTemplate, "")) & "&Type=" & strType)

            ElseIf item.Text = My.Resources.resContextMenu.TEXT_EFIN_KNOWLEDGE Then
                DetectOpenLinkUrl(MainConfig.MainWeb & strPatheFinKnwoledge & "?TypeID=" & FeatureTypeID)

            ElseIf item.Name = "SendLink" Then
                ' The first set link flag wins; when none is set, LinkModuleNumber is -1.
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
                ' The SET list is checked first, so a symbol in both lists goes the SET way. A
                ' symbol in neither list is also sent to the SET link and the trade bar. Only
                ' TFEX-only symbols go to the TFEX link.
                If arrSymbolListSet.Contains(OpenWithSymbol) Then
                    TemplateList.ActiveTemplate.SendSymbolSETLink(OpenWithSymbol, False)
                    TemplateList.ActiveTemplate.SendSymbolToefinBarTrade(OpenWithSymbol)
                ElseIf arrSymbolListTfex.Contains(OpenWithSymbol) Then
                    TemplateList.ActiveTemplate.SendSymbolTFEXLink(OpenWithSymbol)
                Else
                    TemplateList.ActiveTemplate.SendSymbolSETLink(OpenWithSymbol, False)
                    TemplateList.ActiveTemplate.SendSymbolToefinBarTrade(OpenWithSymbol)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

#End Region

#Region "Module Controller"

    ''' <summary>
    ''' These are empty overridable hooks. Derived module forms supply the refresh and chart-period
    ''' behaviour.
    ''' </summary>
    Public Overridable Sub RefreshData()
    End Sub
    Public Overridable Sub ChangeChartPeriod(ByVal StartDate As DateTime, ByVal EndDate As DateTime)
    End Sub
    ''' <summary>
    ''' Public entry point that delegates menu construction to AddContextMenu.
    ''' </summary>
    Public Sub SetContextMenu()
        AddContextMenu()
    End Sub

#End Region
End Class
