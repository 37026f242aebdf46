' Shows a restart notice that prepares the application and then restarts it. When the form is
' shown, it centres the progress bar and runs InitialTimer, which sets the shared
' bIsRestartApplication flag, saves state and starts a one-second timer. Each timer tick moves the
' label through arrProcesMsg, and the tick that reaches the last message calls
' RestartApplicationProcess. Timer ticks run off the UI thread, so every control change goes
' through the Invoke-based helpers. Every method catches and logs its own exceptions and never
' rethrows them.
Imports nsoftware.IPWorksSSL
Imports TorneRel.Libraries
Imports System.Threading
Imports System.Timers


Public Class frmRestartApplicationF
    Inherits frmMainModule

    ''' <summary>
    ''' Not read by any code in this form.
    ''' </summary>
    Private bLoaded As Boolean = False
    ''' <summary>
    ''' Created once per form instance in InitialTimer; its Elapsed event runs on a thread-pool
    ''' thread, not on the UI thread.
    ''' </summary>
    Private tmTimer As System.Timers.Timer = Nothing
    ''' <summary>
    ''' Index 0 is shown on Load, and each timer tick moves one index further, so the array length
    ''' sets how many ticks pass before the restart.
    ''' </summary>
    Private arrProcesMsg As String() = {"Restarting program...", "Restarting program...", "Restarting program..."}
    ''' <summary>
    ''' Starts at 0 and is never reset, so the countdown runs only once for each form instance.
    ''' </summary>
    Private intCurIdx As Integer = 0

    Public Sub New()
        Try
            InitializeComponent()
            Me.BuildIn = True
            ' Hides pnlAuthorize through the same type dispatch used at runtime; the form itself
            ' is not resizable by the user.
            SetControlVisibled(pnlAuthorize, False)
            Me.userResizable = False
            Me.FormColor = MainColor.ActiveFormColor
            Me.BorderColor = MainColor.BorderFormColor
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub Active()

    End Sub

    Private Delegate Sub SetControlVisibledHandler(ByVal oitem As Object, ByVal bRet As Boolean)
    Private Sub SetControlVisibled(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            ' Marshals to the UI thread when called from a timer thread, and Invoke blocks the
            ' caller until the change has run.
            If Me.InvokeRequired Then
                Me.Invoke(New SetControlVisibledHandler(AddressOf SetControlVisibledProcess), New Object() {oitem, bRet})
            Else
                SetControlVisibledProcess(oitem, bRet)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub SetControlVisibledProcess(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            ' An object of a type not listed here is ignored without error. ToolStripStatusLabel
            ' is tested before ToolStripLabel, but both branches set Visible the same way.
            If TypeOf oitem Is Label Then
                CType(oitem, Label).Visible = bRet
            ElseIf TypeOf oitem Is ToolStripStatusLabel Then
                CType(oitem, ToolStripStatusLabel).Visible = bRet
            ElseIf TypeOf oitem Is Form Then
                CType(oitem, Form).Visible = bRet
            ElseIf TypeOf oitem Is ToolStripLabel Then
                CType(oitem, ToolStripLabel).Visible = bRet
            ElseIf TypeOf oitem Is TabPage Then
                CType(oitem, TabPage).Visible = bRet
            ElseIf TypeOf oitem Is Button Then
                CType(oitem, Button).Visible = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.Panel Then
                CType(oitem, System.Windows.Forms.Panel).Visible = bRet
            ElseIf TypeOf oitem Is TextBox Then
                CType(oitem, TextBox).Visible = bRet
            ElseIf TypeOf oitem Is ComboBox Then
                CType(oitem, ComboBox).Visible = bRet
            ElseIf TypeOf oitem Is DateTimePicker Then
                CType(oitem, DateTimePicker).Visible = bRet
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub SetControlTextHandler(ByVal oitem As Object, ByVal strRet As String)
    Private Sub SetControlText(ByVal oitem As Object, ByVal strRet As String)
        Try

            ' A null target is ignored; a null text becomes an empty string, and all text is
            ' trimmed before use.
            If oitem Is Nothing Then Exit Sub
            If strRet Is Nothing Then strRet = ""
            strRet = strRet.Trim()
            ' Called from timer ticks, so this Invoke makes the tick thread wait until the UI
            ' thread is free.
            If Me.InvokeRequired Then
                Me.Invoke(New SetControlTextHandler(AddressOf SetControlTextProcess), New Object() {oitem, strRet})
            Else
                SetControlTextProcess(oitem, strRet)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub SetControlTextProcess(ByVal oitem As Object, ByVal strRet As String)
        Try
            If TypeOf oitem Is Label Then
                CType(oitem, Label).Text = strRet
            ElseIf TypeOf oitem Is ToolStripStatusLabel Then
                CType(oitem, ToolStripStatusLabel).Text = strRet
            ElseIf TypeOf oitem Is Form Then
                CType(oitem, Form).Text = strRet
            ElseIf TypeOf oitem Is ToolStripLabel Then
                CType(oitem, ToolStripLabel).Text = strRet
            ElseIf TypeOf oitem Is TabPage Then
                CType(oitem, TabPage).Text = strRet
            ElseIf TypeOf oitem Is Button Then
                CType(oitem, Button).Text = strRet
            ElseIf TypeOf oitem Is TextBox Then
                CType(oitem, TextBox).Text = strRet
            ElseIf TypeOf oitem Is ComboBox Then
                ' Sets SelectedItem rather than Text, so this only selects an item that already
                ' exists in the list.
                CType(oitem, ComboBox).SelectedItem = strRet
            ElseIf TypeOf oitem Is DateTimePicker Then
                ' Invalid or empty date strings leave the picker unchanged. Valid ones are
                ' formatted to year-month-day and parsed again, which drops the time of day.
                If strRet <> "" AndAlso IsDate(strRet) Then
                    CType(oitem, DateTimePicker).Value = CDate(CDate(strRet).ToString("yyyy-MM-dd", oGlobalCulture))
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub frmStandardTemplateF_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Until a restart has begun, closing only hides the form so it can be reused. After
            ' InitialTimer sets the flag, the close goes ahead.
            If Not bIsRestartApplication Then
                Me.HideForm()
                e.Cancel = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Sub HideForm()
        Try
            Me.Hide()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub frmRestartApplicationF_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Puts the first message on the label before the timer starts advancing intCurIdx.
            SetControlText(lblCountDown, arrProcesMsg(intCurIdx))
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub InitialTimer()
        Try

            ' Set first so that, once the restart starts, FormClosing no longer cancels closes.
            bIsRestartApplication = True
            Dim pTemp As IntPtr
            ' pTemp is passed in uninitialised and is not used afterwards.
            CheckVisibleStandardTemplate("", pTemp)
            If Not frmStandardTemplate Is Nothing AndAlso frmStandardTemplate._bSendSaveFavorite Then
                SaveUpdateToServer(True)
            End If
            ' The timer starts before the saving steps below. The tick that reaches the last index
            ' first calls SetControlText, which waits for the UI thread, so the restart cannot run
            ' until this method returns. All steps share one Try, so an exception skips the rest,
            ' but a timer that has already started still fires.
            If tmTimer Is Nothing Then
                tmTimer = New System.Timers.Timer
                AddHandler tmTimer.Elapsed, AddressOf tmTimer_Elapsed
                tmTimer.Interval = 1000
                tmTimer.Start()
            End If

            If Not BarTradeMain Is Nothing Then
                BarTradeMain.UnInit(True)
            End If
            frmMainAppRef.SetWorkStatus(True)
            TemplateList.Save(MainConfig.LocalConfigTemplateFile)
            SaveDataBeforeClosingApplication()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub tmTimer_Elapsed(sender As Object, e As ElapsedEventArgs)
        Try

            ' Interlocked gives each tick its own index even if ticks overlap. Trace: 0 on Load, 1
            ' after the first tick, 2 after the second tick, which triggers the restart about two
            ' seconds after the start.
            Dim intIdx As Integer = Interlocked.Increment(intCurIdx)
            If intIdx > arrProcesMsg.Length - 1 Then Exit Sub
            SetControlText(lblCountDown, arrProcesMsg(intIdx))
            ' With three messages this stops at index 2; only the tick that takes the last index
            ' stops the timer and restarts, and later ticks exit above.
            If intIdx = arrProcesMsg.Length - 1 Then
                tmTimer.Stop()
                frmMainAppRef.RestartApplicationProcess()
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub SetControlPositionHandler()
    Private Sub SetControlPosition()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetControlPositionHandler(AddressOf SetControlPosition), New Object() {})
            Else
                ' Integer division is not used, so the Double result is rounded when it is
                ' assigned: a panel width of 401 and a bar width of 200 give 200.5 − 100 = 100.5,
                ' which rounds to 100.
                ProgressBar1.Left = (pnlControls.Width / 2) - (ProgressBar1.Width / 2)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub frmRestartApplicationF_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            ' Runs on the UI thread from Shown, so no Invoke is needed here.
            SetControlPosition()
            ' Runs the blocking save work inside the Shown handler, after the form is visible.
            InitialTimer()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
