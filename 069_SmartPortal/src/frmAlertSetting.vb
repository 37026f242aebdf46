' Hosts the alert-settings control inside a master form and turns its alerts into a sound, a popup
' alert window and small notifier popups. Feed text enters through DataIn and is queued, and a 1
' ms Windows Forms timer drains it in batches of up to 100 into the control, which raises OnAlert
' when a condition matches. The alert handlers read the control's condition list to decide whether
' to show the popup window, play a sound or show one of three notifiers, and each alert is added
' to the popup window's list. Background workers and Invoke move symbol loading and sound playback
' onto the UI thread. Shared flags such as bFirstAlert and bIsShowPopUp, and the shared
' frmAlertPopupWindow and frmAlert, tie this form to the rest of the application, so the
' constructor must create the queue before DataIn is called.
Imports TorneRel.Windows.Forms.AlertSettings
Public Class frmAlertSetting
    Inherits MasterForm
    ''' <summary>
    ''' Set only after a MasterForm_Load pass finishes, so the one-time setup there runs once even
    ''' if the load path runs again. If that pass throws, the flag stays False and the next load
    ''' tries again.
    ''' </summary>
    Private Loaded As Boolean
    ''' <summary>
    ''' The upper bound 2 gives three notifiers, slots 0 to 2, so up to three notifier popups can be
    ''' open at once. AlertMessage uses the first slot that is not busy.
    ''' </summary>
    Private objPopupAlert(2) As PopupNotifier
#Region "Delegate"
    Private Delegate Sub PlayAlertSoundHandler()
    Private Delegate Sub DoOnAlertHandler(ByVal oitem As OnAlertItem)
    Private Delegate Sub SetPopUpPositionHandler()
    ''' <summary>
    ''' The signature matches OnAlertProcess exactly, so Invoke can call that method again on the UI
    ''' thread with the same thirteen arguments packed into an object array.
    ''' </summary>
    Private Delegate Sub OnAlertProcessHandler(ByVal Symbol As String, ByVal Expression As String, ByVal Memo As String, ByVal strPrice As String, ByVal strPChang As String, ByVal strChang As String, ByVal strValue As String, ByVal strVolume As String, ByVal strTime As String, ByVal strBuySell As String, ByVal strTitleNews As String, ByVal strNewsID As String, ByVal strFrequency As String)
    Private Delegate Sub InitializeSymbolToComboBoxHandler()
    Private Delegate Sub DataInProcessHandler(ByVal strRet As String)
#End Region
    ''' <summary>
    ''' Carries one alert's fields through a timer's Tag from DoOnAlert to tmOnAlertProcess_Tick.
    ''' Every field starts as an empty string, so an unset field reaches OnAlertProcess as "" rather
    ''' than Nothing.
    ''' </summary>
    Public Class OnAlertItem
        Public symbol As String = ""
        Public expression As String = ""
        Public memo As String = ""
        Public price As String = ""
        Public chg As String = ""
        Public pchg As String = ""
        Public value As String = ""
        Public volume As String = ""
        Public time As String = ""
        Public buysell As String = ""
        Public title_news As String = ""
        Public news_id As String = ""
        Public frequency As String = ""
    End Class
    ''' <summary>
    ''' Holds the same alert fields as OnAlertItem except the frequency.
    ''' </summary>
    Public Structure AlertMsg
        Dim symbol As String
        Dim Expression As String
        Dim Memo As String
        Dim strPrice As String
        Dim strPChang As String
        Dim strChang As String
        Dim strValue As String
        Dim strVolume As String
        Dim strTime As String
        Dim strBuySell As String
        Dim strTitleNews As String
        Dim strNewsID As String
    End Structure
    ''' <summary>
    ''' The order matters here. The control must exist before its TFEX list is set, InitialPopup
    ''' builds the three notifiers AlertMessage depends on, and UseQueue creates the queue that
    ''' DataIn writes to.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        wcAlertSetting = New TorneRel.Windows.Forms.AlertSettings.AlertSettingsControl
        ' A failure while loading the TFEX interest-rate symbols is logged. The form is still
        ' built without them.
        Try
            GetTFEXInterestRateSymbol()
            wcAlertSetting.ListOfTFEXInterest = ListOfTFEXInterest
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        InitialPopup()
        UseQueue()

    End Sub

    ''' <summary>
    ''' A pass-through to the hosted control; there is no getter, so callers cannot read the current
    ''' value back from this form.
    ''' </summary>
    Public WriteOnly Property DisplayVolume() As Boolean
        Set(ByVal Value As Boolean)
            wcAlertSetting.DisplayVolume = Value
        End Set
    End Property

    ''' <summary>
    ''' Callers on a worker thread, such as the background worker below, are marshalled to the UI
    ''' thread with Invoke, because the combo box may only be changed on the thread that owns it.
    ''' </summary>
    Private Sub InitializeSymbolToComboBox()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New InitializeSymbolToComboBoxHandler(AddressOf InitializeSymbolToComboBoxProcess))
            Else
                InitializeSymbolToComboBoxProcess()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Fills the symbol combo box without blocking the caller. The worker's DoWork only marshals
    ''' back to the UI thread, and the worker disposes itself when it finishes.
    ''' </summary>
    Public Sub InitializeSymbolBgWorker()
        Try
            Dim objInitializeSymbol As New System.ComponentModel.BackgroundWorker
            AddHandler objInitializeSymbol.DoWork, AddressOf bgInitializeSymbol_DoWork
            AddHandler objInitializeSymbol.RunWorkerCompleted, AddressOf bgInitializeSymbol_RunWorkerCompleted
            objInitializeSymbol.RunWorkerAsync()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub bgInitializeSymbol_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            InitializeSymbolToComboBox()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Disposes the worker that raised the event once its work is done, so each call to
    ''' InitializeSymbolBgWorker leaves nothing behind.
    ''' </summary>
    Private Sub bgInitializeSymbol_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            DirectCast(sender, System.ComponentModel.BackgroundWorker).Dispose()
            sender = Nothing
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the list from scratch, so calling it again gives no duplicates. The order is "ALL
    ''' SYMBOL" first, then the stock symbols, then the TFEX futures.
    ''' </summary>
    Private Sub InitializeSymbolToComboBoxProcess()
        Try
            wcAlertSetting.ComboBox.Items.Clear()
            wcAlertSetting.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceAlert
            wcAlertSetting.ComboBox.Items.Add("ALL SYMBOL")
            ' Only the exact value "N" selects the full symbol list; any other value, including an
            ' empty one, selects the list held in arrSymbolListSetMaiExcludeDW.
            If MainGeneral.ExcludeDW = "N" Then
                wcAlertSetting.ComboBox.Items.AddRange(arrSymbolListSet.ToArray())
            Else
                wcAlertSetting.ComboBox.Items.AddRange(arrSymbolListSetMaiExcludeDW.ToArray())
            End If
            wcAlertSetting.ComboBox.Items.AddRange(arrListTfexFutureSymbol.ToArray())
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Pushes the connection settings from MainConfig into the control, docks it into Panel1 and
    ''' fills the combo box before the base load runs. The control therefore needs its file path,
    ''' user and web-service settings before it is shown.
    ''' </summary>
    Protected Overrides Sub MasterForm_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Not Loaded Then
                wcAlertSetting.FilePath = MainConfig.LocalConfigAlertFile
                wcAlertSetting.KeyAuth = MainConfig.UserID
                wcAlertSetting.SetIProxy = MainConfig.Myproxy
                wcAlertSetting.SetMyKeepAlive = MainConfig.KeepAlive
                wcAlertSetting.SetMySoapVersion = MainConfig.SoapVersion
                wcAlertSetting.SetMyTimeOut = MainConfig.TimeoutWS
                wcAlertSetting.SetMyHttpVersion = MainConfig.ProtocalVersion
                wcAlertSetting.URL = MainConfig.WebService
                wcAlertSetting.Dock = DockStyle.Fill
                Me.pnlClient = Me.Panel1
                Me.pnlClient.Controls.Add(wcAlertSetting)

                InitializeSymbolToComboBox()

                ' Reads the news permission's parameters and uses only the first EXCEPT_CATEGORY
                ' entry that has a value. The decoded text is split on semicolons, so a value that
                ' decodes to "A;B" adds the two categories "A" and "B".
                If dictPermission.ContainsKey(FeatureType.News) AndAlso dictPermission(FeatureType.News).ParamList.Count > 0 Then
                    For Each oParam As clsParameters In dictPermission(FeatureType.News).ParamList
                        If oParam.Name = "EXCEPT_CATEGORY" AndAlso oParam.Value <> "" Then
                            wcAlertSetting.ExceptCatgory.AddRange(Decode(oParam.Value).Split(";"c))
                            Exit For
                        End If
                    Next
                End If
                ' The base load runs only after the control has been added, and Loaded is set only
                ' after both succeed.
                MyBase.MasterForm_Load(sender, e)
                Loaded = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub wcAlert_HidePopup() Handles wcAlertSetting.HidePopup
        frmAlertPopupWindow.Hide()
    End Sub
    ''' <summary>
    ''' This handler only ever sets the shared flag to True. While it is True, the alert handlers
    ''' skip the notifier popups.
    ''' </summary>
    Private Sub frmAlertSetting_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        bIsShowPopUp = True
    End Sub
    Private Sub bgPlayAlertSound_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            PlayAlertSoundProcess()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub bgPlayAlertSound_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            DirectCast(sender, System.ComponentModel.BackgroundWorker).Dispose()
            sender = Nothing
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Calls from a worker thread are sent to the UI thread with Invoke before the sound is played.
    ''' If the Windows notify sound file is missing, two system beeps are played instead.
    ''' </summary>
    Private Sub PlayAlertSoundProcess()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New PlayAlertSoundHandler(AddressOf PlayAlertSoundProcess))
            Else
                If My.Computer.FileSystem.FileExists("C:\WINDOWS\Media\notify.wav") Then
                    ' My.Computer.Audio.Play with only a path plays in the background and returns
                    ' at once, so the UI thread is not held up for the length of the sound.
                    My.Computer.Audio.Play("C:\WINDOWS\Media\notify.wav")
                Else
                    Beep()
                    Beep()
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Starts playback on a throwaway background worker. The worker's DoWork hands the work back to
    ''' the UI thread, and its completed handler disposes the worker.
    ''' </summary>
    Private Sub PlayAlertSound()
        Try
            Dim objPlayAlertSound As New System.ComponentModel.BackgroundWorker
            AddHandler objPlayAlertSound.DoWork, AddressOf bgPlayAlertSound_DoWork
            AddHandler objPlayAlertSound.RunWorkerCompleted, AddressOf bgPlayAlertSound_RunWorkerCompleted
            objPlayAlertSound.RunWorkerAsync()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Runs once per alert. The timer is stopped first, so it cannot fire a second time, and the
    ''' OnAlertItem in its Tag supplies the thirteen values for OnAlertProcess.
    ''' </summary>
    Private Sub tmOnAlertProcess_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            DirectCast(sender, TaggedTimer).Stop()

            Dim oitem As OnAlertItem = DirectCast(DirectCast(sender, TaggedTimer).Tag, OnAlertItem)
            sender = Nothing
            OnAlertProcess(oitem.symbol, oitem.expression, oitem.memo, oitem.price, oitem.pchg, oitem.chg, oitem.value, oitem.volume, oitem.time, oitem.buysell, oitem.title_news, oitem.news_id, oitem.frequency)


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Does the same steps as wcAlert_OnAlert, but first marshals itself to the UI thread with
    ''' Invoke when it is called from a timer thread. The popup window and notifiers are therefore
    ''' only touched on the UI thread.
    ''' </summary>
    Private Sub OnAlertProcess(ByVal Symbol As String, ByVal Expression As String, ByVal Memo As String, ByVal strPrice As String, ByVal strPChang As String, ByVal strChang As String, ByVal strValue As String, ByVal strVolume As String, ByVal strTime As String, ByVal strBuySell As String, ByVal strTitleNews As String, ByVal strNewsID As String, ByVal strFrequency As String)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New OnAlertProcessHandler(AddressOf OnAlertProcess), New Object() {Symbol, Expression, Memo, strPrice, strPChang, strChang, strValue, strVolume, strTime, strBuySell, strTitleNews, strNewsID, strFrequency})
            Else
                ' On the first alert only, the user id is copied into the control, and the popup
                ' window is shown and hidden once so that it exists before later Visible and Show
                ' calls. The flag is then cleared.
                If bFirstAlert Then
                    wcAlertSetting.UserId = MainConfig.UserID
                    If frmAlertPopupWindow IsNot Nothing Then
                        frmAlertPopupWindow.Show()
                        frmAlertPopupWindow.Hide()
                    End If
                    bFirstAlert = False
                End If
                Dim TmpVisible As Boolean = False
                Dim TmpTopLevel As Boolean = False

                ' The popup window is used only when the user's conditions ask for a popup and the
                ' main window is not minimized. Its visibility and top-level state are read first
                ' so the steps below can depend on them.
                If wcAlertSetting._ConditionList.AlertPopup = True AndAlso frmMainAppRef.WindowState <> FormWindowState.Minimized Then
                    TmpVisible = frmAlertPopupWindow.Visible
                    TmpTopLevel = frmAlertPopupWindow.TopLevel
                    frmAlertPopupWindow.MinimizeBox = False

                    ' A floating, top-level window is shown and raised only if it was hidden, so
                    ' an open floating window is not pulled forward again. In every other case it
                    ' is always shown and raised.
                    If TmpTopLevel = True AndAlso wcAlertSetting._ConditionList.AlertPopUpStyle = TorneRel.Windows.Forms.AlertSettings.PopupStyle.Floating Then ' Floating Mode
                        If Not TmpVisible Then
                            frmAlertPopupWindow.Show()
                            frmAlertPopupWindow.BringToFront()
                        End If
                    Else
                        frmAlertPopupWindow.Show()
                        frmAlertPopupWindow.BringToFront()
                    End If

                    ' Only a window that was hidden before this alert is reset to page 0; an open
                    ' window keeps the page the user is viewing.
                    If Not TmpVisible Then
                        frmAlertPopupWindow.SwapPageIdx(0)
                    End If
                End If
                If wcAlertSetting._ConditionList.AlertSound = True Then
                    PlayAlertSoundProcess()
                End If
                ' Appends the frequency to the trimmed memo. For example, memo " near high " with
                ' frequency "1" gives "near high - (1)", and an empty memo gives "(1)".
                Memo = Memo.Trim()
                If Memo <> "" Then
                    Memo = Memo & " - (" & strFrequency & ")"
                Else
                    Memo = Memo & "(" & strFrequency & ")"
                End If
                Memo = Memo.Trim

                frmAlertPopupWindow.wcPopup.AddAlert(Symbol, Expression, strPrice, strChang, strVolume, strValue, strTime, Memo, strBuySell, strNewsID, strTitleNews)
                ' The notifier is a fallback, shown only when the form has not set bIsShowPopUp,
                ' the user asked for notifiers, and neither the popup window nor the news reader
                ' is visible.
                If Not bIsShowPopUp AndAlso wcAlertSetting._ConditionList.AlertPopupNotifier = True AndAlso Not frmAlertPopupWindow.Visible AndAlso Not frmMainAppRef.frmReadNews.Visible Then
                    AlertMessage(Symbol, Expression, Memo, strPrice, strPChang, strChang, strValue, strVolume, strTime, strBuySell, strTitleNews, strNewsID)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Hands the alert to a one-shot timer instead of handling it inline. Its Elapsed handler stops
    ''' the timer and calls OnAlertProcess, which marshals to the UI thread when needed.
    ''' </summary>
    Private Sub DoOnAlert(ByVal oitem As OnAlertItem)
        Try
            Dim t As New TaggedTimer(1)
            AddHandler t.Elapsed, AddressOf tmOnAlertProcess_Tick
            t.Tag = oitem
            t.Interval = 1
            t.Start()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Handles an alert raised by the control and runs directly on the thread that raised the
    ''' event. Its steps are the same as OnAlertProcess, but without the Invoke check.
    ''' </summary>
    Private Sub wcAlert_OnAlert(ByVal Symbol As String, ByVal Expression As String, ByVal Memo As String, ByVal strPrice As String, ByVal strPChang As String, ByVal strChang As String, ByVal strValue As String, ByVal strVolume As String, ByVal strTime As String, ByVal strBuySell As String, ByVal strTitleNews As String, ByVal strNewsID As String, ByVal strFrequency As String) Handles wcAlertSetting.OnAlert
        Try
            If bFirstAlert Then
                wcAlertSetting.UserId = MainConfig.UserID
                If frmAlertPopupWindow IsNot Nothing Then
                    frmAlertPopupWindow.Show()
                    frmAlertPopupWindow.Hide()
                End If
                bFirstAlert = False
            End If
            Dim TmpVisible As Boolean = False
            Dim TmpTopLevel As Boolean = False

            If wcAlertSetting._ConditionList.AlertPopup = True AndAlso frmMainAppRef.WindowState <> FormWindowState.Minimized Then
                TmpVisible = frmAlertPopupWindow.Visible
                TmpTopLevel = frmAlertPopupWindow.TopLevel
                frmAlertPopupWindow.MinimizeBox = False

                If TmpTopLevel = True AndAlso wcAlertSetting._ConditionList.AlertPopUpStyle = TorneRel.Windows.Forms.AlertSettings.PopupStyle.Floating Then ' Floating Mode
                    If Not TmpVisible Then
                        frmAlertPopupWindow.Show()
                        frmAlertPopupWindow.BringToFront()
                    End If
                Else
                    frmAlertPopupWindow.Show()
                    frmAlertPopupWindow.BringToFront()
                End If

                If Not TmpVisible Then
                    frmAlertPopupWindow.SwapPageIdx(0)
                End If
            End If
            If wcAlertSetting._ConditionList.AlertSound = True Then
                PlayAlertSoundProcess()
            End If
            Memo = Memo.Trim()
            If Memo <> "" Then
                Memo = Memo & " - (" & strFrequency & ")"
            Else
                Memo = Memo & "(" & strFrequency & ")"
            End If
            Memo = Memo.Trim

            frmAlertPopupWindow.wcPopup.AddAlert(Symbol, Expression, strPrice, strChang, strVolume, strValue, strTime, Memo, strBuySell, strNewsID, strTitleNews)
            If Not bIsShowPopUp AndAlso wcAlertSetting._ConditionList.AlertPopupNotifier = True AndAlso Not frmAlertPopupWindow.Visible AndAlso Not frmMainAppRef.frmReadNews.Visible Then
                AlertMessage(Symbol, Expression, Memo, strPrice, strPChang, strChang, strValue, strVolume, strTime, strBuySell, strTitleNews, strNewsID)
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' Does nothing without the SmartAlert permission. With it, the configured email-alert path is
    ''' opened in a browser client form with the user id added as a query parameter, and this form
    ''' then closes.
    ''' </summary>
    Private Sub wcAlert_OpenEmailAlert() Handles wcAlertSetting.OpenEmailAlert
        If dictPermission.ContainsKey(FeatureType.SmartAlert) Then
            Dim strPath As String = GetValuePermission(FeatureType.SmartAlert, "PATH_EMAILALERT")
            ChangePathURL(strPath)
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.SmartBrowser, 5, 5, 80, 92, False, strPath & "?userid=" & MainConfig.UserID, False)
            Me.Close()
        End If
    End Sub
    Private Sub wcAlert_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcAlertSetting.SendErrorMsg
        AddErrorToLog(SubName & " : " & ErrorMsg)
    End Sub
    ''' <summary>
    ''' In docking mode, keeps the popup window inside the main MDI panel. Top is clamped between
    ''' panel top + 102 and panel bottom - 150, and Left between panel left + 25 and panel right -
    ''' 150. The style is read from frmAlert's control, not from this instance's.
    ''' </summary>
    Public Sub SetPopUpPosition()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetPopUpPositionHandler(AddressOf SetPopUpPosition))
            Else
                If frmAlert.wcAlertSetting.PopUpStyle = PopupStyle.Docking Then ' docking mode
                    Dim TopL As Integer
                    Dim LeftL As Integer
                    Dim TopH As Integer
                    Dim LeftH As Integer
                    ' For example, a panel at Top 0 with Height 600 allows Top values from 102 to
                    ' 450. A window at Top 20 moves to 102, and one at 500 moves to 450.
                    TopL = frmMainAppRef.PanelMdi.Top + 102
                    LeftL = frmMainAppRef.PanelMdi.Left + 25
                    TopH = frmMainAppRef.PanelMdi.Top + frmMainAppRef.PanelMdi.Height - 150
                    LeftH = frmMainAppRef.PanelMdi.Left + frmMainAppRef.PanelMdi.Width - 150

                    If frmAlertPopupWindow IsNot Nothing Then
                        ' The lower bound is applied before the upper bound, so when the panel is
                        ' too short for TopL to be below TopH, the window ends up at TopH.
                        If frmAlertPopupWindow.Top < TopL Then
                            frmAlertPopupWindow.Top = TopL
                        End If
                        If frmAlertPopupWindow.Top > TopH Then
                            frmAlertPopupWindow.Top = TopH
                        End If
                        If frmAlertPopupWindow.Left < LeftL Then
                            frmAlertPopupWindow.Left = LeftL
                        End If
                        If frmAlertPopupWindow.Left > LeftH Then
                            frmAlertPopupWindow.Left = LeftH
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Clamps the window's position before showing it, so a docked window appears inside the MDI
    ''' panel.
    ''' </summary>
    Private Sub wcAlert_ShowPopup() Handles wcAlertSetting.ShowPopup
        Try

            SetPopUpPosition()
            frmAlertPopupWindow.Show()
            frmAlertPopupWindow.BringToFront()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Only the message types LE, NH, PD, 3S and 3G are queued; every other type is dropped. The
    ''' timer is started on each call, so a timer that stopped on an empty queue runs again when new
    ''' text arrives.
    ''' </summary>
    Public Sub DataIn(ByVal Text As String, ByVal MsgType As String)
        Try

            If MsgType = "LE" OrElse MsgType = "NH" OrElse MsgType = "PD" OrElse MsgType = "3S" OrElse MsgType = "3G" Then
                Q.Enqueue(Text)
                TimerDataIn.Start()
            End If


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public WithEvents TimerDataIn As System.Windows.Forms.Timer
    Public WithEvents tmDataIn As System.Timers.Timer = Nothing
    ''' <summary>
    ''' Filled by DataIn and drained by the timer handlers below. It is created in UseQueue, which
    ''' the constructor calls before any data can arrive.
    ''' </summary>
    Private WithEvents Q As clsQueueData
    ''' <summary>
    ''' True until the first alert has been handled. Both alert paths check it and clear it.
    ''' </summary>
    Private bFirstAlert As Boolean = True
    ''' <summary>
    ''' A guard against running tmDataIn_Elapsed twice at once. It is reset in the Finally block on
    ''' every exit path, including the early Exit Sub calls.
    ''' </summary>
    Private bIsDataIn As Boolean = False
    ''' <summary>
    ''' The Windows Forms timer ticks on the UI thread, so the control's DataIn is always called
    ''' there. A 1 ms interval lets queued text be handled almost at once.
    ''' </summary>
    Protected Sub UseQueue()
        TimerDataIn = New Timer
        TimerDataIn.Enabled = True
        TimerDataIn.Interval = 1
        Q = New clsQueueData
    End Sub
    ''' <summary>
    ''' Drains up to 100 messages each time it fires and hands them to DataInProcess. The timer
    ''' stops as soon as the queue is empty, so an idle queue does not keep it running.
    ''' </summary>
    Private Sub tmDataIn_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        ' If an earlier call is still processing, this one returns at once and leaves the messages
        ' for a later call.
        If bIsDataIn Then Exit Sub
        bIsDataIn = True
        Try


            If Q.Count = 0 Then
                DirectCast(sender, System.Timers.Timer).Stop()
                Exit Sub
            End If
            If Q.Count > 0 Then

                For i64 As Integer = 1 To 100
                    DataInProcess(GetDequeueMsg(Q))

                    If Q.Count = 0 Then
                        DirectCast(sender, System.Timers.Timer).Stop()
                        Exit Sub

                    End If
                Next
            End If

            Exit Sub
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            bIsDataIn = False
        End Try
    End Sub
    ''' <summary>
    ''' Returns an empty string when the queue is Nothing, is empty, or throws while dequeuing, so
    ''' the caller always gets a string.
    ''' </summary>
    Private Function GetDequeueMsg(ByVal oQueue As clsQueueData) As Object
        Dim oMsg As String = ""
        Try
            If oQueue IsNot Nothing AndAlso oQueue.Count > 0 Then
                oMsg = oQueue.Dequeue()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return oMsg
    End Function

    ''' <summary>
    ''' Moves up to 100 messages per tick from the queue into the control. For example, 250 queued
    ''' messages take three ticks of 100, 100 and 50, and the timer stops after the last one.
    ''' </summary>
    Private Sub TimerDataIn_Elapsed(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerDataIn.Tick
        Try

            ' Stopping on an empty queue keeps the 1 ms timer from ticking while idle. DataIn
            ' starts it again when new text arrives.
            If Q.Count = 0 Then
                TimerDataIn.Stop()
                Exit Sub
            End If
            If Q.Count > 0 Then
                For i As Integer = 1 To 100
                    wcAlertSetting.DataIn(Q.Dequeue())
                    ' Checking the count after each message ends the batch as soon as the queue is
                    ' empty, so Dequeue is never called on an empty queue inside the loop.
                    If Q.Count = 0 Then
                        TimerDataIn.Stop()
                        Exit Sub
                    End If
                Next
            End If



        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Sub ClickNew()
        wcAlertSetting.ClickButtonNew()
    End Sub
    ''' <summary>
    ''' Builds the three notifier slots with the same look and wires their click and close handlers.
    ''' AlertMessage only changes the text and colours for each alert.
    ''' </summary>
    Private Sub InitialPopup()
        Try
            For i64 As Integer = 0 To objPopupAlert.Length - 1
                objPopupAlert(i64) = New PopupNotifier
                With objPopupAlert(i64)
                    .BorderColor = Color.Gray
                    .ContentFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                    .HeaderHeight = 20
                    .HeaderColor = Color.Black
                    .BodyColor = Color.Black
                    .TitleColor = Color.White
                    .ContentColor = Color.White
                    .Image = mdiPortal.imglstPopup.Images(2)
                    .ImagePosition = New System.Drawing.Point(8, 30)
                    .ImageSize = New System.Drawing.Size(36, 36)
                    .ShowGrip = False
                    .GradientPower = 35
                    .LinkHoverColor = Color.Black
                    .Size = New System.Drawing.Size(300, 100)
                    .TextPadding = New System.Windows.Forms.Padding(5)
                    .TitleColor = Color.White
                    .TitleFont = New System.Drawing.Font("CordiaUPC", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                    .DisplayInTaskbar = False
                    .HilightFont = New System.Drawing.Font("Arial", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                    .NumberFont = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                    .HilightColor = Color.Blue
                End With
                AddHandler objPopupAlert(i64).Click, AddressOf ClickPopup
                AddHandler objPopupAlert(i64).Close, AddressOf ClosePopup
            Next


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' A notifier showing news opens that news item's detail; any other notifier brings up the
    ''' popup alert window instead.
    ''' </summary>
    Private Sub ClickPopup(ByVal sender As Object)
        Try
            If DirectCast(sender, PopupNotifier).PopupNewsID <> "" Then
                mdiPortal.OpenNewsDetail(DirectCast(sender, PopupNotifier).PopupNewsID, "", "", True, "", "", "", "")
            Else
                frmAlertPopupWindow.Show()
                frmAlertPopupWindow.BringToFront()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub ClosePopup(ByVal sender As Object)
        DirectCast(sender, PopupNotifier).Hide()
    End Sub
    ''' <summary>
    ''' Fills the first notifier slot that is not busy and shows it, then stops. If all three slots
    ''' are busy, no notifier is shown, although the alert has already been added to the popup
    ''' window.
    ''' </summary>
    Private Sub AlertMessage(ByVal Symbol As String, ByVal Expression As String, ByVal Memo As String, ByVal strPrice As String, ByVal strPChang As String, ByVal strChang As String, ByVal strValue As String, ByVal strVolume As String, ByVal strTime As String, ByVal strBuySell As String, ByVal strTitleNews As String, ByVal strNewsID As String)
        Try
            Dim strSign As String = ""
            For i64 As Integer = 0 To objPopupAlert.Length - 1
                If objPopupAlert(i64).Busy = False Then
                    With objPopupAlert(i64)
                        ' A memo longer than 26 characters is cut to its first 26 and followed by
                        ' "..." inside quotes. A blank memo leaves the title empty.
                        If Trim(Memo) <> "" Then
                            If Memo.Length > 26 Then
                                .TitleText = "' " & Memo.Substring(0, 26) & "...'"
                            Else
                                .TitleText = "' " & Memo & " '"
                            End If
                        Else
                            .TitleText = ""
                        End If

                        .HeaderText = " [ Alert : " & Expression & " ] "
                        .NumberColor = Color.DodgerBlue
                        .HilightColor = Color.DodgerBlue
                        ' Every text field is cleared first because the slots are reused, so no
                        ' leftover text from an earlier alert can appear.
                        .HiLightText = ""
                        .NumberText = ""
                        .BuySellText = ""
                        .ChgText = ""
                        .TitleNewsText = ""
                        .PopupNewsID = ""
                        .HiLightText = Symbol
                        If strBuySell <> "" Then
                            .BuySellText = "(" & strBuySell & ")"
                        End If
                        ' A numeric volume is formatted with thousands separators. An empty or
                        ' non-numeric value shows as blank.
                        .VolText = If(IsNumeric(strVolume), CDbl(strVolume).ToString("#,##0"), "")
                        .NumberText = strPrice
                        ' The sign and colour follow the change. A positive change is lime green
                        ' with "+", a negative one is red and shows its own minus sign, zero is
                        ' yellow with a space, and a non-numeric change stays blue with no sign.
                        If IsNumeric(strChang) Then
                            If CDbl(strChang) > 0 Then
                                .NumberColor = Color.LimeGreen
                                .HilightColor = Color.LimeGreen
                                strSign = "+"
                            ElseIf CDbl(strChang) < 0 Then
                                .NumberColor = Color.Red
                                .HilightColor = Color.Red
                            Else
                                .NumberColor = Color.Yellow
                                .HilightColor = Color.Yellow
                                strSign = " "
                            End If
                        Else
                            .NumberColor = Color.DodgerBlue
                            .HilightColor = Color.DodgerBlue
                        End If
                        ' Any expression containing "News", including "HotNews", shows the news
                        ' title and stores the news id for ClickPopup. Other expressions show the
                        ' change instead.
                        If InStr(Expression, "News") > 0 OrElse InStr(Expression, "HotNews") > 0 Then
                            If strTitleNews <> "" Then
                                ' The title is cut to 26 characters before it is decoded, and
                                ' "..." is added when it was longer.
                                If strTitleNews.Length > 26 Then
                                    .TitleNewsText = Decode(strTitleNews.Substring(0, 26)) & "..."
                                Else
                                    .TitleNewsText = Decode(strTitleNews)
                                End If
                            End If
                            .PopupNewsID = strNewsID
                        Else
                            ' For example, a change of "0.5" with percent "1.2" gives "+0.5
                            ' (1.2%)". A blank percent leaves just "+0.5".
                            .ChgText = strSign & strChang
                            If Trim(strPChang) <> "" Then
                                .ChgText &= " (" & strPChang & "%)"
                            End If
                        End If
                        ' The slot index is passed to Popup, so each of the three slots is shown
                        ' with its own index.
                        objPopupAlert(i64).Popup(i64)
                    End With
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Opens this form as a modal dialog preset to a price alert for the symbol, but only when the
    ''' symbol is in the alert autocomplete source. Otherwise nothing happens.
    ''' </summary>
    Public Sub SendToAlertSetting(ByVal Symbol As String)
        Try

            If AutoCPCustomSourceAlert.Contains(Symbol) Then
                wcAlertSetting.ClearData()
                wcAlertSetting.bCanSelectListView = False
                wcAlertSetting.ComboBox.Text = Symbol
                wcAlertSetting.cmbAlert.Text = "Price"

                wcAlertSetting.bOpenAlertSetting = True
                Me.ShowDialog()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private WithEvents wsSmartAlert As TorneRel.Libraries.WebService.wsRef.Service
    ''' <summary>
    ''' Saves the condition list of frmAlert's control, not this instance's, whenever this form's
    ''' control exists.
    ''' </summary>
    Private Sub frmAlertSetting_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try

            If wcAlertSetting IsNot Nothing Then
                frmAlert.wcAlertSetting._ConditionList.Save()
            End If


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' With the SmartAlert permission, requests the user's email-alert flag from the web service in
    ''' the background and sets the local alert checkbox from the general settings. Without it, the
    ''' channel and screen groups and the Apply button are disabled.
    ''' </summary>
    Private Sub frmAlertSetting_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If dictPermission.ContainsKey(FeatureType.SmartAlert) Then
                wsSmartAlert = New TorneRel.Libraries.WebService.wsRef.Service
                wsSmartAlert.Url = MainConfig.WebService
                wsSmartAlert.MyKeepAlive = MainConfig.KeepAlive
                wsSmartAlert.SoapVersion = MainConfig.SoapVersion
                wsSmartAlert.Timeout = MainConfig.TimeoutWS
                wsSmartAlert.MyHttpVersion = MainConfig.ProtocalVersion
                wsSmartAlert.Proxy = MainConfig.Myproxy

                AddLogsTaggingGetWS("0016", wsSmartAlert.Url)
                ' The reply arrives in wsSmartAlert_ReturnValueCompleted, which sets the email
                ' checkbox. Until then, the checkbox keeps whatever state it already had.
                wsSmartAlert.ReturnValueAsync(MainConfig.UserID, "0016", MainConfig.UserID & "|" & 2)


                If MainGeneral IsNot Nothing Then
                    wcAlertSetting.CheckBoxAlert1.Checked = ConvertFlagOption(MainGeneral.AlertWhenEmailHasBeenSend)
                End If

            Else
                wcAlertSetting.GroupBoxChannel.Enabled = False
                wcAlertSetting.GroupBoxScreen.Enabled = False
                wcAlertSetting.ButtonApply.Enabled = False
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub wsSmartAlert_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles wsSmartAlert.ReturnValueCompleted
        Try
            wcAlertSetting.CheckBoxEmail.Checked = ConvertFlagOption(e.Result)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private WithEvents wsSetSmartAlert As TorneRel.Libraries.WebService.wsRef.Service
    ''' <summary>
    ''' Creates a new service client on each apply and sends the email checkbox state. The local
    ''' option is saved to the general config file at once, without waiting for the server's reply.
    ''' </summary>
    Private Sub wcAlert_ApplyEmailAlert() Handles wcAlertSetting.ApplyEmailAlert
        Try
            wsSetSmartAlert = New TorneRel.Libraries.WebService.wsRef.Service
            wsSetSmartAlert.Url = MainConfig.WebService
            wsSetSmartAlert.MyKeepAlive = MainConfig.KeepAlive
            wsSetSmartAlert.SoapVersion = MainConfig.SoapVersion
            wsSetSmartAlert.Timeout = MainConfig.TimeoutWS
            wsSetSmartAlert.MyHttpVersion = MainConfig.ProtocalVersion
            wsSetSmartAlert.Proxy = MainConfig.Myproxy

            AddLogsTaggingGetWS("0017", wsSetSmartAlert.Url)
            wsSetSmartAlert.ReturnValueAsync(MainConfig.UserID, "0017", MainConfig.UserID & "|" & ConvertFlagOption2(wcAlertSetting.CheckBoxEmail.Checked))

            MainGeneral.AlertWhenEmailHasBeenSend = ConvertFlagOption2(wcAlertSetting.CheckBoxAlert1.Checked)
            MainGeneral.Save(MainConfig.LocalConfigGeneralFile)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub wsSetSmartAlert_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles wsSetSmartAlert.ReturnValueCompleted
        Try

            ' Only a "Y" result produces a message. Any other result is ignored without any
            ' message.
            If e.Result = "Y" Then
                MsgBox("Save successfully !", MsgBoxStyle.Information, "Information")
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Docking turns the popup window into a non-top-level child of the MDI panel, because Windows
    ''' Forms does not allow a top-level form to be added to a control collection. Floating removes
    ''' it from the panel and makes it top-level again. The position is clamped before the style
    ''' changes.
    ''' </summary>
    Private Sub wcAlert_SendSetPopUpStyle(ByVal oPopUpStyle As TorneRel.Windows.Forms.AlertSettings.PopupStyle) Handles wcAlertSetting.SendSetPopUpStyle
        Try
            SetPopUpPosition()
            If oPopUpStyle = PopupStyle.Docking Then
                frmAlertPopupWindow.TopLevel = False
                mdiPortal.PanelMdi.Controls.Add(frmAlertPopupWindow)
                frmAlertPopupWindow.pnlRef = frmMainAppRef.PanelMdi
            Else
                mdiPortal.PanelMdi.Controls.Remove(frmAlertPopupWindow)
                frmAlertPopupWindow.TopLevel = True
                frmAlertPopupWindow.pnlRef = Nothing
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

End Class
