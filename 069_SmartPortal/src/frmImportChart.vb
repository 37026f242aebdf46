' Lists the XML chart files found in a chosen folder, checks each one, and imports the rows the
' user checks by sending them to the server in batches. When the form is shown or a folder is
' browsed, a BackgroundWorker calls LoadTemplate, which runs on the UI thread, scans the folder
' and starts a System.Timers.Timer. Each timer tick validates one file at intCurIdx and adds a row
' to ListView1, using bDoAction so ticks never overlap. Import follows a similar path:
' ButtonImport starts a worker, ImportTemplateProcess builds oListImportTemplateFiles on the UI
' thread and asks before overwriting charts that already exist, and a separate thread then runs
' ImportTemplateToServer, which sends the batches and closes the form. The flags bCheckFromAll and
' bCheckFromClient stop the checkbox event handlers from re-triggering each other.
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Xml

Public Class frmImportChart

    ''' <summary>
    ''' One checked file queued for import: its full path, its name without extension (sent as the
    ''' chart name), and the ModuleController deserialized from it with Filename blanked.
    ''' </summary>
    Private Class ImportTemplateItem
        Public filename As String = ""
        Public template_name As String = ""
        Public data As ModuleController = Nothing
    End Class

    ''' <summary>
    ''' Auto mode. When loading ends, the form checks every eligible row and starts the import by
    ''' itself. It skips the success message and closes the form even when nothing was queued.
    ''' </summary>
    Public _bIsAutoImportTemplate As Boolean = False
    ''' <summary>
    ''' Path is the folder that list file names are joined to at import time and is shown as the
    ''' destination label. SelectedPath is the folder scanned for *.xml. The constructor sets both,
    ''' and browsing sets both to the chosen folder.
    ''' </summary>
    Private Path As String = ""
    Private SelectedPath As String = ""
    ''' <summary>
    ''' Counts of valid and broken files for the current scan. LoadTemplate resets both. The valid
    ''' count feeds the "Chart : x / y" label after each tick.
    ''' </summary>
    Private intCompleteNumber As Integer = 0
    Private intBrokenNumber As Integer = 0
    ''' <summary>
    ''' True while the select-all loop changes rows, so ItemCheck does not veto the changes and
    ''' ItemChecked does not recount after every row.
    ''' </summary>
    Private bCheckFromAll As Boolean = False
    ''' <summary>
    ''' Index into oAllFileName of the next file a timer tick will check. It must be reset to 0
    ''' before the timer starts.
    ''' </summary>
    Private intCurIdx As Integer = 0
    ''' <summary>
    ''' Re-entrancy guard. System.Timers.Timer raises Elapsed on pool threads even while an earlier
    ''' tick is still running, so a tick that finds this True returns at once.
    ''' </summary>
    Private bDoAction As Boolean = False
    ''' <summary>
    ''' Lock used only so that testing and setting bDoAction in a tick happen as one step.
    ''' </summary>
    Private ReadOnly oTimerLock As New Object()
    ''' <summary>
    ''' True while CheckSelectAll sets chkSelectTemplate from code, so its CheckedChanged handler
    ''' does not re-apply select-all to the rows.
    ''' </summary>
    Private bCheckFromClient As Boolean = False
    ''' <summary>
    ''' Full paths from the last scan, excluding any file whose trimmed, lower-cased name without
    ''' extension is "default".
    ''' </summary>
    Private oAllFileName As New List(Of String)()
    ''' <summary>
    ''' Created once by InitialTimer. Its Elapsed handler runs off the UI thread, which is why every
    ''' UI change made from it goes through the Invoke helpers below.
    ''' </summary>
    Private WithEvents tmTimer As System.Timers.Timer = Nothing
    ''' <summary>
    ''' Filled on the UI thread by ImportTemplateProcess and read afterwards by
    ''' ImportTemplateToServer on its own thread.
    ''' </summary>
    Private oListImportTemplateFiles As New List(Of ImportTemplateItem)
    ''' <summary>
    ''' Each delegate matches a helper that re-invokes itself, or its worker, through Me.Invoke when
    ''' called off the UI thread. Invoke is synchronous, so the caller waits until the UI thread has
    ''' finished.
    ''' </summary>
    Private Delegate Sub SetComponentPositionHandler()
    Private Delegate Sub SetCheckBoxChackedHandler(ByVal oitem As Object, ByVal bCheck As Boolean)
    Private Delegate Sub SetValueIntoListViewHandler(ByVal filename As String, ByVal bIsBroken As Boolean)
    Private Delegate Sub SetControlTextHandler(ByVal oitem As Object, ByVal strRet As String)
    Private Delegate Sub ImportTemplateHandler()
    Private Delegate Sub SetControlVisibleHandler(ByVal oitem As Object, ByVal bRet As Boolean)
    Private Delegate Sub LoadTemplateHandler()
    Private Delegate Sub CheckBoxAllCheckedChangedHandler(ByVal bRet As Boolean)
    Private Delegate Sub SetControlEnabledHandler(ByVal oitem As Object, ByVal bRet As Boolean)
    Private Delegate Sub CloseFormHandler()

#Region " Constructor "

    ''' <summary>
    ''' Stores the destination folder and the folder to scan. A failure during initialization is
    ''' logged and not rethrown.
    ''' </summary>
    Public Sub New(ByVal _path As String, ByVal _selectedpath As String)

        ' This call is required by the Windows Form Designer.
        Try
            InitializeComponent()
            Path = _path
            SelectedPath = _selectedpath
            Me.userResizable = False
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & _
                ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Centres both labels in the form. For example, a 600-wide form and a 200-wide label give X =
    ''' 200. CInt rounds halves to even, so 200.5 becomes 200.
    ''' </summary>
    Private Sub SetComponentPosition()
        Try
            If Me.InvokeRequired = True Then
                Dim oControlParam As New SetComponentPositionHandler(AddressOf SetComponentPosition)
                Me.Invoke(oControlParam, New Object() {})
            Else
                ' Uses the form's outer Width and Height, not its client area, as the space to
                ' centre in.
                lblImportProgress.Location = New System.Drawing.Point(CInt((Me.Width - lblImportProgress.Width) / 2), CInt((Me.Height - lblImportProgress.Height) / 2))
                lblLoading.Location = New System.Drawing.Point(CInt((Me.Width - lblLoading.Width) / 2), CInt((Me.Height - lblLoading.Height) / 2))
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#Region " SetCheckBoxChecked "

    ''' <summary>
    ''' Ignores anything that is not a CheckBox. Setting Checked raises CheckedChanged only when the
    ''' value actually changes.
    ''' </summary>
    Private Sub SetCheckBoxChecked(ByVal oitem As Object, ByVal bCheck As Boolean)
        Try
            If Me.InvokeRequired = True Then
                Dim oControlParam As New SetCheckBoxChackedHandler(AddressOf SetCheckBoxChecked)
                Me.Invoke(oControlParam, New Object() {oitem, bCheck})
            Else
                If TypeOf (oitem) Is CheckBox Then
                    DirectCast(oitem, CheckBox).Checked = bCheck
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Adds one row for a scanned file. Item.Tag holds whether the row may be checked, and
    ''' ItemCheck, select-all and CheckSelectAll all read that flag.
    ''' </summary>
    Public Sub SetValueIntoListView(ByVal filename As String, ByVal bIsValid As Boolean)
        Try
            If Me.InvokeRequired = True Then
                Dim AddListViewControl As New SetValueIntoListViewHandler(AddressOf SetValueIntoListView)
                Me.Invoke(AddListViewControl, New Object() {filename, bIsValid})
            Else
                Dim strFilePath As String = filename
                Dim Item As New ListViewItem

                Dim itemColor As Color = Color.DarkBlue
                ' A broken file shows in red, and the broken-count label updates at once. A valid
                ' file only raises intCompleteNumber, which the tick's Finally block displays.
                If bIsValid = False Then
                    itemColor = Color.Red
                    strFilePath = strFilePath
                    intBrokenNumber += 1
                    SetControlText(lblBrokenTemplate, "* Broken Chart : " + intBrokenNumber.ToString("#,##0"))
                Else
                    intCompleteNumber += 1
                End If
                Item.Tag = bIsValid

                ' Looks up the name without extension in dictTemplateInfoDetail. A standard
                ' template that is not customizable turns gray and gets Tag False, so it cannot be
                ' checked. It still reads "File complete" and has already been counted as valid.
                Dim strFileNameOnly As String = System.IO.Path.GetFileNameWithoutExtension(strFilePath)
                If dictTemplateInfoDetail.ContainsKey(strFileNameOnly) = True Then
                    With dictTemplateInfoDetail(strFileNameOnly)
                        If .type = enumTemplateTypeId.standard_template AndAlso .customizable = False Then
                            itemColor = Color.Gray
                            Item.Tag = False
                        End If
                    End With
                End If

                Item.ForeColor = itemColor
                ' Row number is one more than the current row count, so the fourth row shows "4".
                ' The "###0" format prints no thousands separator.
                Item.Text = (ListView1.Items.Count + 1).ToString("###0")
                ' Sub-item 1 holds only the file name. ImportTemplateProcess reads SubItems(1) and
                ' combines it with Path, so this column must stay at index 1.
                Item.SubItems.Add(strFilePath)
                If bIsValid = True Then
                    Item.SubItems.Add("File complete")
                Else
                    Item.SubItems.Add("File not complete")
                End If

                ListView1.Items.Add(Item)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Sets text by control type. A ComboBox gets the matching item selected instead of free text.
    ''' A DateTimePicker changes only when the string parses as a date, and it is re-read from its
    ''' yyyy-MM-dd form under oGlobalCulture, which drops any time part. Other types are ignored
    ''' silently.
    ''' </summary>
    Public Sub SetControlText(ByVal oitem As Object, ByVal strRet As String)
        Try
            If Me.InvokeRequired = True Then
                Dim oControlParam As New SetControlTextHandler(AddressOf SetControlText)
                Me.Invoke(oControlParam, New Object() {oitem, strRet})
            Else
                If TypeOf (oitem) Is Label Then
                    CType(oitem, Label).Text = strRet
                ElseIf TypeOf (oitem) Is ToolStripStatusLabel Then
                    CType(oitem, ToolStripStatusLabel).Text = strRet
                ElseIf TypeOf (oitem) Is ToolStripLabel Then
                    CType(oitem, ToolStripLabel).Text = strRet
                ElseIf TypeOf (oitem) Is TabPage Then
                    CType(oitem, TabPage).Text = strRet
                ElseIf TypeOf (oitem) Is Button Then
                    CType(oitem, Button).Text = strRet
                ElseIf TypeOf (oitem) Is TextBox Then
                    CType(oitem, TextBox).Text = strRet
                ElseIf TypeOf (oitem) Is ComboBox Then
                    CType(oitem, ComboBox).SelectedItem = strRet
                ElseIf TypeOf (oitem) Is DateTimePicker Then
                    If strRet <> "" AndAlso IsDate(strRet) = True Then
                        CType(oitem, DateTimePicker).Value = CDate(CType(strRet, Date).ToString("yyyy-MM-dd", oGlobalCulture))
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Re-enables the same six controls that loading and importing disable. The catch blocks call
    ''' it so the form is usable again after an error.
    ''' </summary>
    Private Sub EnableImportControls()
        SetControlEnabled(chkSelectTemplate, True)
        SetControlEnabled(ButtonClose, True)
        SetControlEnabled(ButtonImport, True)
        SetControlEnabled(btnBrowns, True)
        SetControlEnabled(chkIncludeSubFolder, True)
        SetControlEnabled(ListView1, True)
    End Sub

    ''' <summary>
    ''' Called from a BackgroundWorker thread, so it normally takes the Invoke branch.
    ''' ImportTemplateProcess shows modal dialogs and reads ListView1, so it has to run on the UI
    ''' thread, and the worker thread waits until it returns.
    ''' </summary>
    Private Sub ImportTemplate()
        Try
            If Me.InvokeRequired = True Then
                Dim oControlParam As New ImportTemplateHandler(AddressOf ImportTemplateProcess)
                Me.Invoke(oControlParam, New Object() {})
            Else
                ImportTemplateProcess()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Handles Label, TextBox and Button only. Other control types are left unchanged.
    ''' </summary>
    Private Sub SetControlVisible(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If Me.InvokeRequired = True Then
                Dim oControlParam As New SetControlVisibleHandler(AddressOf SetControlVisible)
                Me.Invoke(oControlParam, New Object() {oitem, bRet})
            Else
                If TypeOf (oitem) Is Label Then
                    CType(oitem, Label).Visible = bRet
                ElseIf TypeOf (oitem) Is TextBox Then
                    CType(oitem, TextBox).Visible = bRet
                ElseIf TypeOf (oitem) Is Button Then
                    CType(oitem, Button).Visible = bRet
                End If
            End If
        Catch ex As Exception

            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Turns the checked rows, in list order, into oListImportTemplateFiles. It then either starts
    ''' the server import or restores the controls.
    ''' </summary>
    Private Sub ImportTemplateProcess()
        Try
            Try
                Dim frm As frmDialogImportQuestion = Nothing
                Dim bIsDefaultOverwrite As Boolean = False
                Dim strFileName As String = ""

                ' Auto mode with nothing checked and the subfolder option off shows a warning and
                ' stops. With the option on, it carries on, finds an empty list and goes to the
                ' Else branch below, which closes the form.
                If _bIsAutoImportTemplate = True Then
                    If (ListView1.CheckedItems Is Nothing) OrElse (ListView1.CheckedItems.Count <= 0) Then
                        If chkIncludeSubFolder.Checked = False Then
                            MsgBox("Please select chart for import !", MsgBoxStyle.Exclamation, "Warning !")
                            SetControlEnabled(chkSelectTemplate, True)
                            SetControlEnabled(ButtonClose, True)
                            SetControlEnabled(ButtonImport, True)
                            SetControlEnabled(btnBrowns, True)
                            SetControlEnabled(chkIncludeSubFolder, True)
                            SetControlEnabled(ListView1, True)
                            Exit Sub
                        End If
                    End If
                End If

                Dim oTemplate As ModuleController = Nothing
                Dim strPath As String = ""

                ' Rebuilt on every import so that files from an earlier cancelled attempt are not
                ' sent.
                oListImportTemplateFiles.Clear()
                Dim result As DialogResult = System.Windows.Forms.DialogResult.No
                If ListView1.CheckedItems IsNot Nothing AndAlso ListView1.CheckedItems.Count > 0 Then
                    For i As Integer = 0 To ListView1.Items.Count - 1
                        If ListView1.Items(i).Checked = True Then
                            strFileName = ListView1.Items(i).SubItems(1).Text
                            strPath = System.IO.Path.Combine(Me.Path, strFileName)
                            ' The chart name already exists in dictChartTemplates, so the user is
                            ' asked. One dialog is reused for the whole loop. After an OK answer,
                            ' frm.DialogResult stays OK, so later duplicates skip the question and
                            ' are loaded by the shared code below. OK therefore acts as "yes to
                            ' all".
                            If dictChartTemplates.ContainsKey(System.IO.Path.GetFileNameWithoutExtension(strFileName)) = True Then
                                If frm Is Nothing OrElse (frm IsNot Nothing AndAlso frm.DialogResult <> System.Windows.Forms.DialogResult.OK) Then
                                    If frm Is Nothing Then
                                        frm = New frmDialogImportQuestion
                                    End If
                                    frm.SetTextDisplay("Chart", strFileName)
                                    result = frm.ShowDialog
                                    ' Yes imports only this file and the next duplicate asks
                                    ' again. Cancel ends the loop, and because result stays Cancel
                                    ' the check after the loop imports nothing, not even files
                                    ' already queued. Any other answer skips this file.
                                    Select Case result
                                        Case Windows.Forms.DialogResult.Cancel
                                            Exit For
                                        Case Windows.Forms.DialogResult.Yes
                                        Case Windows.Forms.DialogResult.OK
                                        Case Else
                                            Continue For
                                    End Select

                                    ' A deserialization failure here goes to the outer catch,
                                    ' which logs it and re-enables the controls, abandoning the
                                    ' whole import.
                                    oTemplate = DirectCast(TorneRel.Libraries.Serialization.SerializeProvider.Load(strPath, GetType(ModuleController)), ModuleController)
                                    oTemplate.Filename = ""
                                    Dim oImportTemplateItem As New ImportTemplateItem
                                    With oImportTemplateItem
                                        .filename = strPath
                                        .template_name = System.IO.Path.GetFileNameWithoutExtension(strFileName)
                                        .data = oTemplate
                                    End With
                                    oListImportTemplateFiles.Add(oImportTemplateItem)
                                    ' Skips the shared load below so an accepted duplicate is not
                                    ' queued twice.
                                    Continue For
                                End If
                            End If
                            ' Reached by non-duplicate files and by duplicates that come after an
                            ' OK answer.
                            oTemplate = DirectCast(TorneRel.Libraries.Serialization.SerializeProvider.Load(strPath, GetType(ModuleController)), ModuleController)
                            oTemplate.Filename = ""
                            Dim objItem_2 As New ImportTemplateItem
                            With objItem_2
                                .filename = strPath
                                .template_name = System.IO.Path.GetFileNameWithoutExtension(strFileName)
                                .data = oTemplate
                            End With
                            oListImportTemplateFiles.Add(objItem_2)
                        End If
                    Next
                End If

                ' The question dialog is disposed only after the loop, because its DialogResult is
                ' read across iterations.
                If frm IsNot Nothing Then
                    frm.Dispose()
                End If

                ' Starts the server import only when something is queued and the last answer was
                ' not Cancel. For example, answering No to every duplicate among three checked
                ' files still imports the non-duplicates.
                If (oListImportTemplateFiles.Count > 0) AndAlso (result <> Windows.Forms.DialogResult.Cancel) Then
                    '===============================================================================
                    '' Import to template server
                    '===============================================================================
                    bDoAction = False
                    intCurIdx = 0
                    ' Despite its name, this starts a dedicated background thread running
                    ' ImportTemplateToServer, not a timer.
                    InitialTimerImportTemplate()
                Else
                    SetControlEnabled(chkSelectTemplate, True)
                    SetControlEnabled(ButtonClose, True)
                    SetControlEnabled(ButtonImport, True)
                    SetControlEnabled(btnBrowns, True)
                    SetControlEnabled(ListView1, True)
                    SetControlEnabled(chkIncludeSubFolder, True)
                    ' In auto mode the form closes even though nothing was imported.
                    If _bIsAutoImportTemplate = True Then
                        CloseForm()
                    End If
                End If
            Catch ex As Exception

                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                              System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                EnableImportControls()
            End Try

        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Runs on its own thread. It sends the queued charts in batches whose size comes from a
    ''' permission value, updates the percentage label after each batch, and then closes the form.
    ''' </summary>
    Private Sub ImportTemplateToServer()
        Try
            Dim oTemplate As ModuleController = Nothing
            Dim nTotalFiles As Double = Me.oListImportTemplateFiles.Count
            Dim nPercentComplete As Double = 0
            Dim nNumberOfFile As Integer = 0

            Dim tmpValueServiceAsset As String = ""

            ' An empty or non-numeric decoded value leaves nSendToSave at -1. That disables
            ' mid-loop sends, so every chart goes in one call after the loop.
            tmpValueServiceAsset = Decode(GetValuePermission(FeatureType.KeepTemplateServer, "SEND_TO_SAVE_CHART_NUMBER"))
            Dim nSendToSave As Integer = -1

            If (tmpValueServiceAsset <> "") AndAlso (IsNumeric(tmpValueServiceAsset) = True) Then
                nSendToSave = CInt(tmpValueServiceAsset)
            Else
                nSendToSave = -1
            End If

            Dim oListSaveChartToServer As New List(Of SaveChartDataItem)

            For Each oItem As ImportTemplateItem In Me.oListImportTemplateFiles

                Dim oChartItem As New SaveChartDataItem

                oChartItem.name = oItem.template_name
                oChartItem.data = oItem.data

                nNumberOfFile += 1
                oListSaveChartToServer.Add(oChartItem)

                ' With 25 files and a batch size of 10, batches are sent at files 10 (40.00%) and
                ' 20 (80.00%), and the remaining 5 are sent after the loop at 100.00%. A size of
                ' 0, or any negative value other than -1, satisfies the count test on every file,
                ' so each chart is sent on its own.
                If (nSendToSave <> -1) AndAlso (oListSaveChartToServer.Count >= nSendToSave) Then
                    frmMainAppRef.SaveChartToServerNewLists(oListSaveChartToServer, False)

                    nPercentComplete = (nNumberOfFile * 100) / nTotalFiles
                    ' When the last file fills a batch exactly (20 files in batches of 10), the
                    ' label shows 100 here and the batch is cleared, so the send after the loop
                    ' does not run.
                    If nNumberOfFile >= Me.oListImportTemplateFiles.Count Then
                        nPercentComplete = 100
                    End If

                    SetControlText(lblImportProgress, "Import Chart: " & nPercentComplete.ToString("#,##0.00") & "%")
                    SetComponentPosition()
                    Application.DoEvents()
                    ' Pauses 100 ms after each batch before the next one is built.
                    Threading.Thread.Sleep(100)
                    oListSaveChartToServer.Clear()
                End If
            Next

            ' Sends whatever is left after the last full batch, or the whole list when batching is
            ' off.
            If oListSaveChartToServer.Count > 0 Then
                frmMainAppRef.SaveChartToServerNewLists(oListSaveChartToServer, False)

                nPercentComplete = 100
                SetControlText(lblImportProgress, "Import Chart: " & nPercentComplete.ToString("#,##0.00") & "%")
                SetComponentPosition()
                Application.DoEvents()
                Threading.Thread.Sleep(100)

                oListSaveChartToServer.Clear()
            End If
            ' The success message is shown only when the user started the import.
            If Me._bIsAutoImportTemplate = False Then
                frmMainAppRef.DisplayMsgBox("Import chart is successfully.", MsgBoxStyle.Information, CType(0, MsgBoxResult), "Information")
            End If

            ListView1 = Nothing
            SetControlEnabled(chkSelectTemplate, True)
            SetControlEnabled(ButtonClose, True)
            SetControlEnabled(ButtonImport, True)
            SetControlEnabled(btnBrowns, True)
            SetControlEnabled(chkIncludeSubFolder, True)
            SetControlEnabled(ListView1, True)

            ' The form closes after a completed import in both manual and auto mode.
            CloseForm()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            ' On failure the controls are re-enabled, a warning is shown and the form stays open.
            ' Batches sent before the exception are not undone here.
            EnableImportControls()
            frmMainAppRef.DisplayMsgBox("Import chart is not completed.", MsgBoxStyle.Exclamation, CType(0, MsgBoxResult), "Warning !")
        Finally
            ' Cleared whether the import succeeded or failed.
            bDoAction = False
        End Try
    End Sub


    ''' <summary>
    ''' Needed because ImportTemplateToServer and the timer path call this from non-UI threads.
    ''' </summary>
    Private Sub CloseForm()
        Try
            If Me.InvokeRequired = True Then
                Dim oControlParam As New CloseFormHandler(AddressOf CloseForm)
                Me.Invoke(oControlParam, New Object() {})
            Else
                Me.Close()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' A background thread does not keep the process alive, so closing the application during an
    ''' import ends the thread.
    ''' </summary>
    Private Sub InitialTimerImportTemplate()
        Try
            Dim thd As New System.Threading.Thread(AddressOf ImportTemplateToServer)
            thd.IsBackground = True
            thd.Start()
        Catch ex As Exception

            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#Region " BGWORKER IMPORT TEMPLATE "
    ''' <summary>
    ''' DoWork runs on a pool thread. Exceptions are logged here because the worker has no other
    ''' handler for them.
    ''' </summary>
    Private Sub bgImportTemplate_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            Me.ImportTemplate()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Disposes the worker once it finishes. Setting sender to Nothing only clears the local
    ''' parameter.
    ''' </summary>
    Private Sub bgImportTemplate_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            DirectCast(sender, BackgroundWorker).Dispose()
            sender = Nothing
        Catch ex As Exception

            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

    Private Sub ButtonImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonImport.Click
        Try
            Me.ClickImportTemplate()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Disables the six controls first so that no second import or browse can start. Each path that
    ''' ends the import re-enables them.
    ''' </summary>
    Private Sub ClickImportTemplate()
        Try
            SetControlEnabled(chkSelectTemplate, False)
            SetControlEnabled(ButtonClose, False)
            SetControlEnabled(ButtonImport, False)
            SetControlEnabled(btnBrowns, False)
            SetControlEnabled(chkIncludeSubFolder, False)
            SetControlEnabled(ListView1, False)

            Dim bg As New ComponentModel.BackgroundWorker()
            AddHandler bg.DoWork, AddressOf bgImportTemplate_DoWork
            AddHandler bg.RunWorkerCompleted, AddressOf bgImportTemplate_RunWorkerCompleted
            bg.RunWorkerAsync()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub frmImportFile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            SetControlText(lblImportProgress, "")
            ' Checkboxes must be on before any rows are added, because selection works entirely
            ' through item check states.
            ListView1.CheckBoxes = True
        Catch ex As Exception

            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        Try
            Me.Close()
        Catch ex As Exception

            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Select-all checks only rows whose Tag is True. Clear-all unchecks every row. While
    ''' bCheckFromAll is set, ItemChecked returns early, so the selected-count label is updated once
    ''' at the end, and Finally clears the flag even on error.
    ''' </summary>
    Private Sub CheckBoxAllCheckedChangedProcess(ByVal bRet As Boolean)
        Try
            bCheckFromAll = True
            If bRet = True Then
                For i As Integer = 0 To ListView1.Items.Count - 1
                    If ListView1.Items(i).Tag = True Then
                        ListView1.Items(i).Checked = True
                    End If
                Next
            Else
                For i As Integer = 0 To ListView1.Items.Count - 1
                    ListView1.Items(i).Checked = False
                Next
            End If
            SetSelectedNumber()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            bCheckFromAll = False
        End Try
    End Sub

    ''' <summary>
    ''' Marshals to the UI thread when called from a worker or timer thread.
    ''' </summary>
    Private Sub CheckBoxAllCheckedChanged(ByVal bRet As Boolean)
        Try
            If Me.InvokeRequired = True Then
                Dim oControlParam As New CheckBoxAllCheckedChangedHandler(AddressOf CheckBoxAllCheckedChangedProcess)
                Me.Invoke(oControlParam, New Object() {bRet})
            Else
                CheckBoxAllCheckedChangedProcess(bRet)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' CheckedChanged fires for user clicks and for changes made from code. bCheckFromClient
    ''' suppresses only the sync done by CheckSelectAll, so SetCheckBoxChecked in auto mode still
    ''' triggers select-all.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectTemplate.CheckedChanged
        Try
            If bCheckFromClient Then Exit Sub
            CheckBoxAllCheckedChanged(chkSelectTemplate.Checked)


        Catch ex As Exception

            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Outside a bulk change, resetting NewValue to CurrentValue blocks the user from toggling rows
    ''' whose Tag is False, which are broken or locked templates.
    ''' </summary>
    Private Sub ListView1_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ListView1.ItemCheck
        Try
            If bCheckFromAll = False Then
                If ListView1.Items(e.Index).Tag = False Then
                    e.NewValue = e.CurrentValue
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the select-all box in step with the rows. With 5 rows, 3 of them checkable, the box is
    ''' checked when all 3 are checked and unchecked when 2 are. With no checkable rows and none
    ''' checked, 0 equals 0 and the box becomes checked.
    ''' </summary>
    Private Sub CheckSelectAll()
        Try
            Dim intAllChecked As Integer = 0
            Dim intCheckedNumber As Integer = 0

            For i As Integer = 0 To ListView1.Items.Count - 1
                If ListView1.Items(i).Tag = True Then
                    intAllChecked += 1
                End If
            Next

            For i As Integer = 0 To ListView1.Items.Count - 1
                If ListView1.Items(i).Checked Then intCheckedNumber += 1
            Next

            bCheckFromClient = True
            If intAllChecked = intCheckedNumber Then
                chkSelectTemplate.Checked = True
            Else
                chkSelectTemplate.Checked = False
            End If
            bCheckFromClient = False

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Supports the listed control types only. Any other object, including Nothing, is left
    ''' unchanged without an error.
    ''' </summary>
    Private Sub SetControlEnabled(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If Me.InvokeRequired = True Then
                Dim oControlParam As New SetControlEnabledHandler(AddressOf SetControlEnabled)
                Me.Invoke(oControlParam, New Object() {oitem, bRet})
            Else
                If TypeOf (oitem) Is Button Then
                    CType(oitem, Button).Enabled = bRet
                ElseIf TypeOf (oitem) Is CheckBox Then
                    CType(oitem, CheckBox).Enabled = bRet
                ElseIf TypeOf (oitem) Is TextBox Then
                    CType(oitem, TextBox).Enabled = bRet
                ElseIf TypeOf (oitem) Is GroupBox Then
                    CType(oitem, GroupBox).Enabled = bRet
                ElseIf TypeOf (oitem) Is ComboBox Then
                    CType(oitem, ComboBox).Enabled = bRet
                ElseIf TypeOf (oitem) Is RadioButton Then
                    CType(oitem, RadioButton).Enabled = bRet
                ElseIf TypeOf (oitem) Is ListView Then
                    CType(oitem, ListView).Enabled = bRet
                ElseIf TypeOf (oitem) Is DateTimePicker Then
                    CType(oitem, DateTimePicker).Enabled = bRet
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Loading starts after the form is visible, so rows appear while the form is on screen. The
    ''' worker simply calls LoadTemplate, which marshals back to the UI thread.
    ''' </summary>
    Private Sub frmImportFile_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            SetControlText(lblImportProgress, "")
            SetComponentPosition()

            Dim bg As New ComponentModel.BackgroundWorker()
            AddHandler bg.DoWork, AddressOf bgLoadTemplate_DoWork
            AddHandler bg.RunWorkerCompleted, AddressOf bgLoadTemplate_RunWorkerCompleted
            bg.RunWorkerAsync()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#Region "Load all template files"

    ''' <summary>
    ''' Resets the counters, disables the controls, clears the list, collects the XML file paths and
    ''' starts the timer that checks them one per tick.
    ''' </summary>
    Public Sub LoadTemplate()
        Try
            If Me.InvokeRequired = True Then
                Dim oControlParam As New LoadTemplateHandler(AddressOf LoadTemplate)
                Me.Invoke(oControlParam, New Object() {})
            Else
                intCompleteNumber = 0
                intBrokenNumber = 0
                SetControlEnabled(chkSelectTemplate, False)
                SetControlEnabled(ButtonClose, False)
                SetControlEnabled(ButtonImport, False)
                SetControlEnabled(btnBrowns, False)
                SetControlEnabled(chkIncludeSubFolder, False)
                SetControlEnabled(ListView1, False)

                ' Shows Path in its normalized form. Browsing later uses this label text as the
                ' dialog's starting folder.
                SetControlText(lblDestinantionPath, InitialDestinationPath())

                SetControlText(lblSelectNumber, "")
                SetControlText(lblBrokenTemplate, "")
                SetControlVisible(lblLoading, False)
                ListView1.Items.Clear()

                bDoAction = False
                intCurIdx = 0
                ' Creates the timer only the first time, so browsing again reuses it and does not
                ' add another Elapsed handler.
                InitialTimer()
                oAllFileName.Clear()

                ' Scans only the top folder (SearchOption.TopDirectoryOnly). A missing or
                ' unreadable folder throws here, and the catch hides the loading label and
                ' re-enables the controls.
                Dim fileEntries As String() = Directory.GetFiles(SelectedPath, "*.xml", SearchOption.TopDirectoryOnly)
                If fileEntries IsNot Nothing Then
                    For i As Integer = 0 To fileEntries.Count - 1
                        If System.IO.Path.GetFileNameWithoutExtension(fileEntries(i)).Trim.ToLower <> "default" Then
                            oAllFileName.Add(fileEntries(i))
                        End If
                    Next
                End If
                ' With files found, the controls stay disabled until the last tick. With none
                ' found, they are re-enabled at once, and auto mode neither imports nor closes,
                ' because that step lives only in the tick.
                If oAllFileName.Count > 0 Then
                    SetControlVisible(lblLoading, True)
                    tmTimer.Start()
                Else
                    SetControlEnabled(chkSelectTemplate, True)
                    SetControlEnabled(ButtonClose, True)
                    SetControlEnabled(ButtonImport, True)
                    SetControlEnabled(btnBrowns, True)
                    SetControlEnabled(chkIncludeSubFolder, True)
                    SetControlEnabled(ListView1, True)
                End If
            End If
        Catch ex As Exception

            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            SetControlVisible(lblLoading, False)
            EnableImportControls()
        End Try
    End Sub

    ''' <summary>
    ''' Parses the whole string with XmlDocument. Any parse exception counts as invalid.
    ''' </summary>
    Private Function IsValidXml(xmlString As String) As Boolean
        Dim bret As Boolean = False
        Try
            Dim doc As New XmlDocument()
            doc.LoadXml(xmlString)
            bret = True
        Catch ex As Exception
            bret = False
        End Try
        Return bret
    End Function


    ''' <summary>
    ''' A file is valid only when the path is non-empty, Dir finds it, its trimmed text is
    ''' non-empty, contains "&lt;" and parses as XML, and, when bIsCheckLoadToController is set, it
    ''' deserializes into a ModuleController. A deserialization exception is swallowed and gives
    ''' False.
    ''' </summary>
    Private Function CheckChartFileNameIsOk(ByVal strPath As String, ByVal bIsCheckLoadToController As Boolean) As Boolean
        Dim bRet As Boolean = False
        Dim strTmpContent As String = ""
        Try
            If (strPath Is Nothing) Then strPath = ""
            strPath = strPath.Trim

            If strPath <> "" AndAlso (Dir(strPath, FileAttribute.Normal) <> "") Then
                strTmpContent = My.Computer.FileSystem.ReadAllText(strPath)
                If strTmpContent Is Nothing Then strTmpContent = ""
                strTmpContent = strTmpContent.Trim

                If (strTmpContent <> "") Then
                    If InStr(strTmpContent, "<", CompareMethod.Text) > 0 AndAlso InStr(strTmpContent, "<", CompareMethod.Text) > 0 AndAlso IsValidXml(strTmpContent) Then
                        If bIsCheckLoadToController = False Then
                            bRet = True
                        Else
                            Dim oTemplate As ModuleController = Nothing
                            Try
                                ' Deserialized only to test it. The object is discarded, and the
                                ' file is loaded again from disk at import time.
                                oTemplate = DirectCast(TorneRel.Libraries.Serialization.SerializeProvider.Load(strPath, GetType(ModuleController)), ModuleController)
                                oTemplate.Filename = strPath
                            Catch ex As Exception
                            End Try
                            If oTemplate IsNot Nothing Then
                                bRet = True
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Checks one file per tick, at intCurIdx. Only the first caller gets past the guard. Finally
    ''' clears the guard, so the next 10 ms tick can move on.
    ''' </summary>
    Private Sub tmTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs)
        SyncLock oTimerLock
            If bDoAction = True Then Exit Sub
            bDoAction = True
        End SyncLock

        Dim strFullPath As String = ""
        Dim arrPath() As String = Nothing
        Dim bResult As Boolean = False

        Try
            strFullPath = oAllFileName(intCurIdx)

            arrPath = Split(strFullPath, "\")
            ' A path whose last segment lacks ".xml" in any case is skipped. It still advances
            ' intCurIdx and still counts in the total shown in the label.
            If InStr(arrPath(UBound(arrPath)), ".xml", CompareMethod.Text) > 0 Then
                bResult = CheckChartFileNameIsOk(strFullPath, True)
                ' Only the last path segment goes into the list. At import time it is joined to
                ' Path, so the file is then looked for in Path rather than SelectedPath.
                SetValueIntoListView(arrPath(UBound(arrPath)), bResult)
            End If

            intCurIdx += 1
            ' After the last file: stop the timer, restore the controls and release memory. In
            ' auto mode it then selects everything and starts the import.
            If intCurIdx > oAllFileName.Count - 1 Then
                tmTimer.Stop()
                SetControlVisible(lblLoading, False)

                SetControlEnabled(chkSelectTemplate, True)
                SetControlEnabled(ButtonClose, True)
                SetControlEnabled(ButtonImport, True)
                SetControlEnabled(btnBrowns, True)
                SetControlEnabled(chkIncludeSubFolder, True)
                SetControlEnabled(ListView1, True)

                ReleaseMemory()


                If _bIsAutoImportTemplate = True Then
                    ' From unchecked, this raises CheckedChanged through a synchronous Invoke, so
                    ' eligible rows are checked before ClickImportTemplate starts reading them.
                    SetCheckBoxChecked(chkSelectTemplate, True)
                    Me.ClickImportTemplate()
                End If
            End If
        Catch ex As Exception

            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' Runs after every tick, including skipped or failed files. For example, 12 scanned
            ' paths with 9 valid so far shows "Chart : 9 / 12"; skipped and broken files still
            ' count in the total.
            SetControlText(lblCanImportTemplateNumber, "Chart : " & intCompleteNumber.ToString("#,##0") & " / " & oAllFileName.Count.ToString("#,##0"))
            bDoAction = False
        End Try
    End Sub

    ''' <summary>
    ''' The 10 ms interval sets the pace of the scan. The timer keeps firing until the last tick
    ''' stops it, and bDoAction absorbs any overlapping ticks.
    ''' </summary>
    Private Sub InitialTimer()
        Try
            If tmTimer Is Nothing Then
                tmTimer = New System.Timers.Timer
                tmTimer.Interval = 10
                AddHandler tmTimer.Elapsed, AddressOf tmTimer_Elapsed
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Changes "/" to "\" and rebuilds the path with a trailing backslash. For example,
    ''' "C:/Charts/New" becomes "C:\Charts\New\". A path that already ends in "\" splits into a
    ''' trailing empty segment, so "C:\Charts\" becomes "C:\Charts\\".
    ''' </summary>
    Private Function InitialDestinationPath() As String
        Dim strPth As String = ""
        Dim newPth As String = Path
        Dim arrOldPath() As String = Nothing
        Dim strTmpBuilder As New StringBuilder

        Try
            newPth = newPth.Replace("/", "\")
            arrOldPath = Split(newPth, "\")

            strTmpBuilder.Length = 0
            For i As Integer = 0 To UBound(arrOldPath)
                strTmpBuilder.Append(arrOldPath(i)).Append("\")
            Next
            newPth = strTmpBuilder.ToString()
            strPth = newPth
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

        InitialDestinationPath = strPth
    End Function

#Region " BGWORKER LOAD TEMPLATE "
    ''' <summary>
    ''' DoWork for both the initial load and re-browsing. LoadTemplate itself switches to the UI
    ''' thread.
    ''' </summary>
    Private Sub bgLoadTemplate_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            LoadTemplate()
        Catch ex As Exception

            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Disposes the load worker. The timer it started keeps running on its own after the worker
    ''' finishes.
    ''' </summary>
    Private Sub bgLoadTemplate_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            DirectCast(sender, BackgroundWorker).Dispose()
            sender = Nothing
        Catch ex As Exception

            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

#End Region

#Region " Set selected nummber "
    ''' <summary>
    ''' Shows the checked count in parentheses with thousands separators, such as "(1,024)", or
    ''' clears the label when nothing is checked.
    ''' </summary>
    Private Sub SetSelectedNumber()
        Try
            If ListView1.CheckedItems IsNot Nothing AndAlso ListView1.CheckedItems.Count > 0 Then
                SetControlText(lblSelectNumber, "(" & ListView1.CheckedItems.Count.ToString("#,##0") & ")")
            Else
                SetControlText(lblSelectNumber, "")
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                         System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' After each single check change, updates the count and syncs the select-all box. It is
    ''' skipped during bulk changes, because CheckBoxAllCheckedChangedProcess updates the count once
    ''' itself.
    ''' </summary>
    Private Sub ListView1_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles ListView1.ItemChecked
        If bCheckFromAll Then Exit Sub
        Try
            SetSelectedNumber()
            CheckSelectAll()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub btnBrowns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowns.Click
        Try
            ' Resets the count label to "Chart : 0 / 0" before the dialog opens. If the user
            ' cancels, the existing rows remain but the label still shows zero.
            intCompleteNumber = 0
            oAllFileName.Clear()
            SetControlText(lblCanImportTemplateNumber, "Chart : " & intCompleteNumber.ToString("#,##0") & " / " & oAllFileName.Count.ToString("#,##0"))

            Dim defaultPath As String = ""
            Dim dlg As New FolderBrowserDialog
            defaultPath = lblDestinantionPath.Text
            ' The dialog starts at the normalized destination label text.
            dlg.SelectedPath = defaultPath

            ' On OK, Path and SelectedPath both become the chosen folder, and the list is reloaded
            ' through the same worker path used when the form is first shown.
            If dlg.ShowDialog() = DialogResult.OK Then
                Path = dlg.SelectedPath
                SelectedPath = dlg.SelectedPath
                SetControlText(lblImportProgress, "")

                Dim bg As New ComponentModel.BackgroundWorker()
                AddHandler bg.DoWork, AddressOf bgLoadTemplate_DoWork
                AddHandler bg.RunWorkerCompleted, AddressOf bgLoadTemplate_RunWorkerCompleted
                bg.RunWorkerAsync()
            End If
        Catch ex As Exception

            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub lblDestinantionPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDestinantionPath.Click
        Try
            ' Clicking the label acts as Browse only while the Browse button is enabled, so it
            ' does nothing during a load or an import.
            If (btnBrowns.Enabled = False) Then Exit Sub
            btnBrowns_Click(Me.btnBrowns, New EventArgs)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
End Class
