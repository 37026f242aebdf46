' Drives the historical-day navigation and filter buttons of the Ranking form's toolbar. A Prev
' click asks wcRanking1 to step to another historical day, shows that day's label on a text
' button, records the new index for built-in most-active templates and then disables Next and
' Prev. CheckButtonHistoricalRanking sets each button's enabled state, color and icon from the
' current index, the permission mode and the filter flags. The average-value-5 filter is applied
' through a BackgroundWorker whose DoWork hands the work back to the UI thread. A timer re-enables
' the main window's most-active buttons once and then stops itself.
Imports prjRanking.wcRanking
Imports System.ComponentModel

Partial Public Class Ranking
    Inherits frmMainModule

    ''' <summary>
    ''' ToolButton toggles wcRanking1.FilterAvgValue5. Its icon is green when the filter is on and
    ''' red when it is off, with gray variants while the button is disabled.
    ''' </summary>
    Private ToolButton As New ButtonItem
    Private ToolButtonNext As New ButtonItem
    Private ToolButtonPrev As New ButtonItem
    ''' <summary>
    ''' Shows the label of the current historical day. The first Prev click adds it to ListButtons
    ''' if it is not already there.
    ''' </summary>
    Private ToolButtonTextDay As New ButtonItem

    ''' <summary>
    ''' The DW and W toggles mirror wcRanking1.ExcludeDW and ExcludeW in
    ''' CheckButtonHistoricalRanking.
    ''' </summary>
    Private ToolButtonExcludeDW As New ButtonItem
    Private ToolButtonExcludeW As New ButtonItem
    Private ToolButtonExcludeETF As New ButtonItem
    Private ToolButtonExclude1R_ETF As New ButtonItem
    Private ToolButtonExclude2R_ETF As New ButtonItem
    Private ToolButtonExclude2L_ETF As New ButtonItem

    ''' <summary>
    ''' Delegate signatures used with Invoke: GetWebServiceHandelr matches GetAvgVal5Process, and
    ''' EnableToolStripButtonHandler matches EnableToolStripButtonProcess.
    ''' </summary>
    Delegate Sub GetWebServiceHandelr(ByVal bAvgVal5 As Boolean)
    Delegate Sub EnableToolStripButtonHandler()
    Delegate Sub DisableButtonHandler()

    Public Sub tsmenuPrev_Click(sender As Object, e As EventArgs)
        Try
            ' With a null or empty day list there is nothing to step to, so the click does
            ' nothing.
            If wcRanking1.ListOfHistoricalDay IsNot Nothing AndAlso wcRanking1.ListOfHistoricalDay.Count > 0 Then
                wcRanking1.GetPrevProcess()
                Try
                    ' The list and AllowGetHistorical are read again after GetPrevProcess, so the
                    ' label and the saved index reflect the state after the step.
                    If wcRanking1 IsNot Nothing AndAlso wcRanking1.AllowGetHistorical = True AndAlso wcRanking1.ListOfHistoricalDay.Count > 0 Then
                        Dim strDay As String = wcRanking1.ListOfHistoricalDay.Item(wcRanking1.IndexListOfHistoricalDay)
                        ' An empty entry in the list is shown as "Trading Day".
                        If strDay = "" Then
                            strDay = "Trading Day"
                        End If
                        If ToolButtonTextDay IsNot Nothing Then
                            ' IndexOf returns -1 only when the button is missing, so the text
                            ' button is never added to ListButtons twice.
                            If ListButtons.IndexOf(ToolButtonTextDay) = -1 Then
                                ListButtons.Add(ToolButtonTextDay)
                            End If
                            ToolButtonTextDay.Text = strDay
                        End If

                        ' The index is stored per FeatureTypeId only for keys that already exist
                        ' in the dictionary. A feature without an entry is never added here.
                        If Controller.ParentTemplate = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE AndAlso Controller.Builtin Then
                            If dictMostActiveSetCurIdx.ContainsKey(Controller.FeatureTypeId) Then
                                dictMostActiveSetCurIdx(Controller.FeatureTypeId) = wcRanking1.IndexListOfHistoricalDay
                            End If

                        ElseIf Controller.ParentTemplate = My.Resources.resStandardTemplate.TFEXMOSTACTIVE_TEMPLATE AndAlso Controller.Builtin Then
                            If dictMostActiveTfexCurIdx.ContainsKey(Controller.FeatureTypeId) Then
                                dictMostActiveTfexCurIdx(Controller.FeatureTypeId) = wcRanking1.IndexListOfHistoricalDay
                            End If

                        End If

                    End If

                    ' Both navigation buttons are disabled after every step, whichever template
                    ' branch ran. CheckButtonHistoricalRanking is what sets them again from the
                    ' new index.
                    DisableButtonHistoricalRanking()

                Catch ex As Exception
                    ' The log prefix has the form "DeclaringType, Method : ", followed by the
                    ' message and the value from GetErrorLineNumber.
                    Dim tag As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : "
                    AddErrorToLog(tag & ex.Message & ", " & GetErrorLineNumber(ex))
                End Try
            End If
        Catch ex As Exception
            ' The outer handler catches failures in the guard or in GetPrevProcess itself.
            Dim tag As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : "
            AddErrorToLog(tag & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub DisableButtonHistoricalRanking()
        Try
            If ListButtons.IndexOf(ToolButtonNext) <> -1 Then
                ToolButtonNext.Enable = False
            End If
            If ListButtons.IndexOf(ToolButtonPrev) <> -1 Then
                ToolButtonPrev.Enable = False
            End If
        Catch ex As Exception
            Dim tag As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : "
            AddErrorToLog(tag & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Index 0 is the end where Next stops and Count-1 is the end where Prev stops. For example,
    ''' with 5 days, index 0 disables Next and enables Prev, and index 4 does the reverse. With a
    ''' single day, both buttons are disabled.
    ''' </summary>
    Private Sub CheckButtonHistoricalRanking()
        Try
            ' Next is disabled only when historical mode is allowed and the index is 0. Every
            ' other case enables it, including a null wcRanking1.
            If wcRanking1 IsNot Nothing AndAlso wcRanking1.AllowGetHistorical = True AndAlso wcRanking1.IndexListOfHistoricalDay = 0 Then
                If ListButtons.IndexOf(ToolButtonNext) <> -1 Then
                    ToolButtonNext.Enable = False
                End If
            Else
                If ListButtons.IndexOf(ToolButtonNext) <> -1 Then
                    ToolButtonNext.Enable = True
                End If
            End If
            If wcRanking1 IsNot Nothing AndAlso wcRanking1.AllowGetHistorical = True Then
                ' Prev is updated only in historical mode and is disabled at the last index,
                ' Count-1.
                If wcRanking1.IndexListOfHistoricalDay = wcRanking1.ListOfHistoricalDay.Count - 1 Then
                    If ListButtons.IndexOf(ToolButtonPrev) <> -1 Then
                        ToolButtonPrev.Enable = False
                    End If
                Else
                    If ListButtons.IndexOf(ToolButtonPrev) <> -1 Then
                        ToolButtonPrev.Enable = True
                    End If
                End If
            End If
            If ListButtons.IndexOf(ToolButton) <> -1 Then
                ' The filter button is usable only at index 0. In Disabled mode it is grayed out
                ' but its icon still shows the filter state, and in NoPermission mode it is
                ' hidden.
                If wcRanking1.IndexListOfHistoricalDay = 0 Then
                    ToolButton.Enable = True
                    If Me.wcRanking1.PermisionMode = enumPermissionMode.Disabled Then
                        ToolButton.Enable = False
                        ToolButton.BackColor = Color.Gray
                        If (wcRanking1.FilterAvgValue5 = True) Then
                            ToolButton.myIconImage = My.Resources.check_green_gray_14x14
                        Else
                            ToolButton.myIconImage = My.Resources.check_red_gray_14x14
                        End If
                    ElseIf Me.wcRanking1.PermisionMode = enumPermissionMode.NoPermission Then
                        ToolButton.Visible = False
                    End If
                Else
                    ' At any index other than 0, the filter button is always grayed out and
                    ' disabled.
                    ToolButton.Enable = False
                    ToolButton.BackColor = Color.Gray
                    If (wcRanking1.FilterAvgValue5 = True) Then
                        ToolButton.myIconImage = My.Resources.check_green_gray_14x14
                    Else
                        ToolButton.myIconImage = My.Resources.check_red_gray_14x14
                    End If
                End If
            End If
            ' The exclude toggles are updated only when the feature has the permission, and they
            ' are not checked against ListButtons. At index 0 they are MidnightBlue and enabled;
            ' otherwise they are gray and disabled. In both cases the icon color follows the flag.
            If IsPermissionOfExcludeDW(Controller.FeatureTypeId) Then
                If ToolButtonExcludeDW IsNot Nothing Then
                    If wcRanking1.IndexListOfHistoricalDay = 0 Then
                        ToolButtonExcludeDW.BackColor = Color.MidnightBlue
                        ToolButtonExcludeDW.Enable = True
                        If wcRanking1.ExcludeDW Then
                            ToolButtonExcludeDW.myIconImage = My.Resources.check_green_14x14
                        Else
                            ToolButtonExcludeDW.myIconImage = My.Resources.check_red_14x14
                        End If
                    Else
                        ToolButtonExcludeDW.BackColor = Color.Gray
                        If wcRanking1.ExcludeDW Then
                            ToolButtonExcludeDW.myIconImage = My.Resources.check_green_gray_14x14
                        Else
                            ToolButtonExcludeDW.myIconImage = My.Resources.check_red_gray_14x14
                        End If
                        ToolButtonExcludeDW.Enable = False
                    End If
                End If
            End If


            ' Same rule as the DW toggle, driven by ExcludeW.
            If IsPermissionOfExcludeW(Controller.FeatureTypeId) Then
                If ToolButtonExcludeW IsNot Nothing Then
                    If wcRanking1.IndexListOfHistoricalDay = 0 Then
                        ToolButtonExcludeW.BackColor = Color.MidnightBlue
                        ToolButtonExcludeW.Enable = True
                        If wcRanking1.ExcludeW Then
                            ToolButtonExcludeW.myIconImage = My.Resources.check_green_14x14
                        Else
                            ToolButtonExcludeW.myIconImage = My.Resources.check_red_14x14
                        End If
                    Else
                        ToolButtonExcludeW.BackColor = Color.Gray
                        If wcRanking1.ExcludeW Then
                            ToolButtonExcludeW.myIconImage = My.Resources.check_green_gray_14x14
                        Else
                            ToolButtonExcludeW.myIconImage = My.Resources.check_red_gray_14x14
                        End If
                        ToolButtonExcludeW.Enable = False
                    End If
                End If
            End If
        Catch ex As Exception
            Dim tag As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : "
            AddErrorToLog(tag & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Sub New()
        Try
            ' The worker is created and wired once here, so any later RunWorkerAsync call reaches
            ' bgWroker_DoWork.
            bgWorker = New BackgroundWorker()
            AddHandler bgWorker.DoWork, AddressOf bgWroker_DoWork
        Catch ex As Exception
            Dim tag As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : "
            AddErrorToLog(tag & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub bgWroker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Try
            ' DoWork normally runs on a pool thread, so it blocks on Invoke while
            ' GetAvgVal5Process runs on the UI thread. e.Argument is passed through as the
            ' Boolean.
            If InvokeRequired Then
                Invoke(New GetWebServiceHandelr(AddressOf GetAvgVal5Process), e.Argument)
                Exit Sub
            End If
            ' This branch runs only when the call is already on the UI thread. CBool fails for an
            ' argument that cannot be converted, and that error is logged by the catch below.
            GetAvgVal5Process(CBool(e.Argument))
        Catch ex As Exception
            Dim tag As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : "
            AddErrorToLog(tag & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub GetAvgVal5Process(ByVal bAvgVal5 As Boolean)
        ' The flag is set outside the Try, so an exception from the setter goes to the caller's
        ' handler instead of being logged here.
        wcRanking1.FilterAvgValue5 = bAvgVal5
        Try
            ' Uses the non-gray icons, because the button is active when the filter changes.
            If wcRanking1.FilterAvgValue5 = True Then
                ToolButton.myIconImage = My.Resources.check_green_14x14
            Else
                ToolButton.myIconImage = My.Resources.check_red_14x14
            End If
        Catch ex As Exception
            Dim tag As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : "
            AddErrorToLog(tag & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub EnableToolStripButtonProcess()
        Try

            ' Only built-in TFEX most-active and most-active templates re-enable their main-window
            ' buttons. Any other template leaves them as they are.
            If Controller.ParentTemplate = My.Resources.resStandardTemplate.TFEXMOSTACTIVE_TEMPLATE AndAlso Controller.Builtin Then
                mdiPortal.ToolStripButtonSingleStk.Enabled = True
                mdiPortal.ToolStripButtonOption.Enabled = True
                mdiPortal.ToolStripButtonFuture.Enabled = True

            ElseIf Controller.ParentTemplate = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE AndAlso Controller.Builtin Then
                mdiPortal.MostActiveButton1.Enabled = True
                mdiPortal.MostActiveButton2.Enabled = True
                mdiPortal.MostActiveButton3.Enabled = True
                mdiPortal.MostActiveButton4.Enabled = True
                mdiPortal.MostActiveButtonDR.Enabled = True
                ' The ETF button is on frmMainAppRef, not on mdiPortal.
                frmMainAppRef.MostActiveButtonETF.Enabled = True

            End If
        Catch ex As Exception
            Dim tag As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : "
            AddErrorToLog(tag & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub TmTimer_Elapsed(ByVal sender As System.Object,
                                ByVal e As System.Timers.ElapsedEventArgs) _
            Handles TmTimer.Elapsed
        Try
            ' Elapsed is raised off the UI thread, so the enabling is marshalled with Invoke
            ' before any controls are touched.
            If InvokeRequired Then
                Invoke(New EnableToolStripButtonHandler(AddressOf EnableToolStripButtonProcess))
            Else
                EnableToolStripButtonProcess()
            End If
            ' Stopping after the first run makes the timer one-shot each time it is started.
            TmTimer.Stop()

        Catch ex As Exception
            Dim tag As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : "
            AddErrorToLog(tag & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Passes the control's EnableLoading event on to the form's SetShowLoading.
    ''' </summary>
    Private Sub wcRanking1_EnableLoading() Handles wcRanking1.EnableLoading
        SetShowLoading()
    End Sub
End Class
