' Lists the templates named in dictTemplateInfoDetail, downloads their data from a web service in
' batches, and lets the user tick rows and write the ticked templates as XML files into a
' destination folder, optionally copying the local template subfolders too. When the form is
' shown, a background worker hands LoadTemplateProcess to the UI thread, which fills oAllFileName
' and starts tmTimer. Each tmTimer tick sends one batch request, adds a list row per returned
' template and caches its data in dictExportTempateData. Export follows the same shape:
' ButtonExport starts a worker that reaches ExportTemplateProcess, which starts tmDoExportTemplate
' to save one list row per tick, then closes the form and opens the folder. Both timers share
' intCurIdx as their cursor and bDoAction, under oDoActionLock, to keep ticks from overlapping,
' which is why the buttons stay disabled while either timer runs.
Imports System.IO
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.Serialization
Imports Newtonsoft.Json

''' <summary>
''' Every control change in this form goes through a pair of methods: a wrapper that calls Me.Invoke
''' when InvokeRequired, and a matching Process method that does the work on the UI thread. Code
''' running on timer or worker threads must use the wrappers, never the Process methods.
''' </summary>
Public Class frmExportFileF
    Inherits MasterForm

    Private Class TemplateItem

        ''' <summary>
        ''' File is broker or not
        ''' </summary>
        ''' <remarks></remarks>
        Public is_broker As Boolean = False

        ''' <summary>
        ''' FileName
        ''' </summary>
        ''' <remarks></remarks>
        Public filename As String = ""

        ''' <summary>
        ''' File path
        ''' </summary>
        ''' <remarks></remarks>
        Public path As String = ""

    End Class

#Region "Webservice get template parameter communicate"

    ''' <summary>
    ''' Webservice get template param
    ''' </summary>
    ''' <remarks></remarks>
    Public Class GetMultipleTemplateParam

        ''' <summary>
        ''' User ID
        ''' </summary>
        ''' <remarks></remarks>
        Public user_id As String = ""

        ''' <summary>
        ''' Package user using
        ''' </summary>
        ''' <remarks></remarks>
        Public package As String = ""

        ''' <summary>
        ''' List template
        ''' </summary>
        ''' <remarks></remarks>
        Public template_list As List(Of GetMultipleTemplateParam_item) = New List(Of GetMultipleTemplateParam_item)

    End Class

    ''' <summary>
    ''' Webservice get template param item
    ''' </summary>
    ''' <remarks></remarks>
    Public Class GetMultipleTemplateParam_item

        ''' <summary>
        ''' Template name to get data
        ''' </summary>
        ''' <remarks></remarks>
        Public template_name As String = ""

        ''' <summary>
        ''' Template type
        ''' </summary>
        ''' <remarks></remarks>
        Public type As Integer = 0

    End Class

    ''' <summary>
    ''' Webserivce get template result
    ''' </summary>
    ''' <remarks></remarks>
    Public Class GetMultipleTemplateResult

        ''' <summary>
        ''' Extend message
        ''' </summary>
        ''' <remarks></remarks>
        Public msg As String = ""

        ''' <summary>
        ''' Template list
        ''' </summary>
        ''' <remarks></remarks>
        Public data As List(Of GetMultipleTemplateResult_Item)

        ''' <summary>
        ''' Status of this command
        ''' </summary>
        ''' <remarks></remarks>
        Public status As Boolean = False

        ''' <summary>
        ''' Get time
        ''' </summary>
        ''' <remarks></remarks>
        Public timestamp As String = Now.ToString("yyyy-MM-dd HH:mm:ss")

    End Class

    ''' <summary>
    ''' Webserivce get template result item
    ''' </summary>
    ''' <remarks></remarks>
    Public Class GetMultipleTemplateResult_Item

        ''' <summary>
        ''' Template name
        ''' </summary>
        ''' <remarks></remarks>
        Public template_name As String = ""

        ''' <summary>
        ''' Template data
        ''' </summary>
        ''' <remarks></remarks>
        Public dTemplate As String = ""

        ''' <summary>
        ''' Enable when template is standard template and is default customizable
        ''' </summary>
        ''' <remarks></remarks>
        Public bCustomizable As Boolean = True

        ''' <summary>
        ''' Template type
        ''' </summary>
        ''' <remarks></remarks>
        Public Type As Integer = 0

    End Class

#End Region

#Region "Instance variables"

    ''' <summary>
    ''' Folder export template 
    ''' </summary>
    ''' <remarks></remarks>
    Private Path As String = ""
    ''' <summary>
    ''' Second constructor argument, kept here; export and folder opening use Path.
    ''' </summary>
    Private SelectedPath As String = ""

    ''' <summary>
    ''' Number of list rows whose Tag is True, counted as rows are added; shown against the total
    ''' row count by SetEnabledTemplateNumber and reset to zero by LoadTemplateProcess.
    ''' </summary>
    Private intCanExportNumber As Integer = 0
    Private intBrokenNumber As Integer = 0

    ''' <summary>
    ''' Cursor shared by both phases: during loading it indexes oAllFileName, during export it
    ''' indexes ListView1 rows. Each phase resets it to zero before starting its timer.
    ''' </summary>
    Private intCurIdx As Integer = 0
    ''' <summary>
    ''' Set while a timer tick is working so later ticks return at once; System.Timers.Timer raises
    ''' Elapsed on pool threads even while the previous tick is still running. Only the running tick
    ''' clears it, in its Finally.
    ''' </summary>
    Private bDoAction As Boolean = False
    ''' <summary>
    ''' Makes the test-and-set of bDoAction atomic, so two ticks arriving together cannot both see
    ''' False and both start work.
    ''' </summary>
    Private ReadOnly oDoActionLock As New Object

    ''' <summary>
    ''' Snapshot of the dictTemplateInfoDetail keys taken at load time; tmTimer walks it batch by
    ''' batch.
    ''' </summary>
    Private oAllFileName As New List(Of String)

    Private Delegate Sub SetControlEnabledHandler(ByVal oitem As Object, ByVal bRet As Boolean)

    ''' <summary>
    ''' Timer to load template
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents tmTimer As Timers.Timer = Nothing

    ''' <summary>
    ''' Timer to process data into export file
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents tmDoExportTemplate As Timers.Timer = Nothing

    ''' <summary>
    ''' True while select-all ticks or unticks rows in bulk; ItemCheck and ItemChecked then return
    ''' early, so code can change locked rows and the selection count is computed once afterwards.
    ''' </summary>
    Private bCheckFromAll As Boolean = False
    ''' <summary>
    ''' True while CheckSelectAll sets chkSelectAll itself, so the box's CheckedChanged handler does
    ''' not turn that into a bulk check of every row.
    ''' </summary>
    Private bCheckFromClient As Boolean = False

    ''' <summary>
    ''' Template data text returned by the web service, keyed by template name; filled during
    ''' loading and read when each ticked row is saved. When a name comes back twice, the first data
    ''' stays.
    ''' </summary>
    Private dictExportTempateData As New Dictionary(Of String, String)

#End Region

    Private Delegate Sub SetComponentPositionHandler()

    ''' <summary>
    ''' Centres both progress labels in the form. CInt rounds halves to even, so a form 801 wide
    ''' with a 200 wide label gives (801-200)/2 = 300.5 and the label lands at x 300. Called after
    ''' each progress text change so the label is recentred for its current size.
    ''' </summary>
    Private Sub SetComponentPosition()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetComponentPositionHandler(AddressOf SetComponentPosition), New Object() {})
            Else
                lblExportProgress.Location = New Point(CInt((Me.Width - lblExportProgress.Width) / 2), CInt((Me.Height - lblExportProgress.Height) / 2))
                lblLoading.Location = New Point(CInt((Me.Width - lblLoading.Width) / 2), CInt((Me.Height - lblLoading.Height) / 2))
            End If
        Catch ex As Exception
            ' Log entry joins the declaring type, the method signature, the exception message and
            ' GetErrorLineNumber's result; the exception is not rethrown.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' _path is the destination folder for exported files and also the base of the destination
    ''' label.
    ''' </summary>
    Public Sub New(ByVal _path As String, ByVal _selectedpath As String)

        ' This call is required by the Windows Form Designer.
        Try
            InitializeComponent()
            ' Add any initialization after the InitializeComponent() call.
            Path = _path
            SelectedPath = _selectedpath
            userResizable = False
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub SetValueIntoListViewHandler(ByVal filename As String)

    ''' <summary>
    ''' Entry point for threads other than the UI thread: GetWebServiceTemplateData calls it from a
    ''' timer tick, and Invoke blocks that thread until the row has been added.
    ''' </summary>
    Public Sub SetValueIntoListView(ByVal filename As String)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetValueIntoListViewHandler(AddressOf SetValueIntoListViewProcess), New Object() {filename})
            Else
                SetValueIntoListViewProcess(filename)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Adds one row: column 0 is a running number, column 1 the template name, column 2 a status.
    ''' Tag True marks a row that may be ticked and exported; rows with Tag False are drawn grey and
    ''' ItemCheck refuses to let the user change them.
    ''' </summary>
    Private Sub SetValueIntoListViewProcess(ByVal strName As String)
        Try
            Dim bCanDo As Boolean = True
            Dim str_status As String = "File complete"
            Dim filepath As String = strName
            Dim Lv As New ListViewItem
            Dim tempColor As Color = Drawing.Color.DarkBlue

            Lv.Tag = True
            If bCanDo Then
                ' Standard templates get the status "Standard Template" and are locked; names
                ' missing from dictTemplateInfoDetail keep the default exportable state.
                If dictTemplateInfoDetail.ContainsKey(strName) Then
                    Dim _itemTypeTemp As TemplateInfoDetailItem = dictTemplateInfoDetail.Item(strName)
                    If _itemTypeTemp.type = enumTemplateTypeId.standard_template Then
                        bCanDo = False
                        tempColor = Drawing.Color.Gray
                        Lv.Tag = False
                        str_status = "Standard Template"
                    End If
                    _itemTypeTemp = Nothing
                End If
            End If
            If bCanDo Then
                ' Checked only while the row is still exportable, so a standard template that is
                ' also in dictTempRemoveOldTemplates keeps the Standard Template status.
                If dictTempRemoveOldTemplates IsNot Nothing AndAlso dictTempRemoveOldTemplates.ContainsKey(strName) Then
                    Lv.Tag = False
                    bCanDo = False
                    tempColor = Drawing.Color.Gray
                    str_status = "Cancelled Template"
                End If
            End If
            Lv.ForeColor = tempColor
            ' Row numbers count from 1: with two rows already present the new row shows "3".
            Lv.Text = (ListView1.Items.Count + 1).ToString("###0")
            Lv.SubItems.Add(filepath)
            Lv.SubItems.Add(str_status)
            ListView1.Items.Add(Lv)
            ' Only exportable rows raise the count shown as the numerator in
            ' lblCanExportTemplateNumber.
            If Not Lv.Tag Is Nothing Then
                If Lv.Tag = True Then
                    intCanExportNumber = intCanExportNumber + 1
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub SetControlCheckedHandler(ByVal oitem As Object, ByVal bRet As Boolean)

    ''' <summary>
    ''' Ignores Nothing; the Process method changes CheckBox targets only and leaves other types
    ''' unchanged.
    ''' </summary>
    Private Sub SetControlChecked(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If oitem Is Nothing Then
                Return
            End If
            If Me.InvokeRequired Then
                Me.Invoke(New SetControlCheckedHandler(AddressOf SetControlCheckedProcess), New Object() {oitem, bRet})
            Else
                SetControlCheckedProcess(oitem, bRet)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub SetControlCheckedProcess(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If TypeOf oitem Is System.Windows.Forms.CheckBox Then
                CType(oitem, System.Windows.Forms.CheckBox).Checked = bRet
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub SetControlTextHandler(ByVal oitem As Object, ByVal strRet As String)

    ''' <summary>
    ''' Normalises the text before marshalling: Nothing becomes an empty string and surrounding
    ''' spaces are trimmed, so "  Done " is shown as "Done".
    ''' </summary>
    Public Sub SetControlText(ByVal oitem As Object, ByVal strRet As String)
        Try
            If oitem Is Nothing Then
                Return
            End If
            If strRet Is Nothing Then
                strRet = ""
            End If
            strRet = strRet.Trim
            If Me.InvokeRequired Then
                Me.Invoke(New SetControlTextHandler(AddressOf SetControlTextProcess), New Object() {oitem, strRet})
            Else
                SetControlTextProcess(oitem, strRet)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Each supported control type receives the text in its own way; an object of any other type is
    ''' ignored.
    ''' </summary>
    Private Sub SetControlTextProcess(ByVal oitem As Object, ByVal strRet As String)
        Try
            If TypeOf oitem Is System.Windows.Forms.Label Then
                CType(oitem, System.Windows.Forms.Label).Text = strRet
            ElseIf TypeOf oitem Is System.Windows.Forms.ToolStripStatusLabel Then
                CType(oitem, System.Windows.Forms.ToolStripStatusLabel).Text = strRet
            ElseIf TypeOf oitem Is System.Windows.Forms.ToolStripLabel Then
                CType(oitem, System.Windows.Forms.ToolStripLabel).Text = strRet
            ElseIf TypeOf oitem Is TabPage Then
                CType(oitem, TabPage).Text = strRet
            ElseIf TypeOf oitem Is Button Then
                CType(oitem, Button).Text = strRet
            ElseIf TypeOf oitem Is TextBox Then
                CType(oitem, TextBox).Text = strRet
            ElseIf TypeOf oitem Is ComboBox Then
                ' For a ComboBox the text selects a matching item rather than being typed in as
                ' free text.
                CType(oitem, ComboBox).SelectedItem = strRet
            ElseIf TypeOf oitem Is System.Windows.Forms.DateTimePicker Then
                ' Empty or non-date text leaves the picker unchanged. A valid date is formatted as
                ' yyyy-MM-dd with oGlobalCulture and parsed again, so only the date part reaches
                ' Value and a value with a time of day ends up at midnight of the same day.
                If strRet <> "" AndAlso IsDate(strRet) Then
                    CType(oitem, DateTimePicker).Value = CDate(CDate(strRet).ToString("yyyy-MM-dd", oGlobalCulture))
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub ExportTemplateHandler()

#Region "Export Template"

    ''' <summary>
    ''' Called from the export BackgroundWorker; it only marshals to the UI thread, so
    ''' ExportTemplateProcess, including its message boxes and folder copy, runs on the UI thread.
    ''' </summary>
    Private Sub ExportTemplate()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New ExportTemplateHandler(AddressOf ExportTemplateProcess), New Object() {})
            Else
                ExportTemplateProcess()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Handles Label, TextBox and Button targets only; other objects are left as they are.
    ''' </summary>
    Private Sub SetControlVisible(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetControlVisibleHandler(AddressOf SetControlVisibleProcess), New Object() {oitem, bRet})
            Else
                SetControlVisibleProcess(oitem, bRet)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub SetControlVisibleProcess(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If TypeOf oitem Is System.Windows.Forms.Label Then
                CType(oitem, System.Windows.Forms.Label).Visible = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.TextBox Then
                CType(oitem, System.Windows.Forms.TextBox).Visible = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.Button Then
                CType(oitem, System.Windows.Forms.Button).Visible = bRet
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub SetControlVisibleHandler(ByVal oitem As Object, ByVal bRet As Boolean)

    Private Sub ExportTemplateProcess()
        Try
            Try
                Dim _importf As frmDialogImportQuestion = Nothing
                Dim system_path As String = ""
                Dim selected_path As String = ""
                Dim split_str() As String = Nothing
                Dim currentPath As String = ""

                If ListView1.CheckedItems Is Nothing OrElse ListView1.CheckedItems.Count <= 0 Then
                    If Not chkIncludeSubFolder.Checked Then
                        MsgBox("Please select template or export options before export template !", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Warning !")
                        Exit Sub
                    End If
                End If

                selected_path = Path
                ' Dir returns an empty string when the folder is missing, so the destination is
                ' created before any copy or save.
                If Dir(selected_path, FileAttribute.Directory) = "" Then
                    My.Computer.FileSystem.CreateDirectory(selected_path)
                End If

                ' With the option ticked, each direct subfolder of MainConfig.LocalTemplatePath is
                ' copied under the destination with the same name, e.g. LocalTemplatePath\A to
                ' Path\A, passing True as DirectoryCopy's third argument. Files lying directly in
                ' LocalTemplatePath are not part of this loop.
                If chkIncludeSubFolder.Checked Then
                    Dim foldersInMyDirection As New DirectoryInfo(MainConfig.LocalTemplatePath)
                    Dim subfolders() As DirectoryInfo = foldersInMyDirection.GetDirectories

                    For Each _folder As DirectoryInfo In subfolders
                        currentPath = Path
                        Dim strSubPath As String = System.IO.Path.Combine(currentPath, _folder.Name)

                        DirectoryCopy(_folder.FullName, strSubPath, True)
                    Next
                End If

                ' Ticked rows are saved one per tmDoExportTemplate tick; resetting bDoAction and
                ' intCurIdx first makes the first tick start at row 0 instead of where loading
                ' stopped.
                If ListView1.CheckedItems IsNot Nothing AndAlso ListView1.CheckedItems.Count > 0 Then
                    SetControlText(lblExportProgress, "Export Template: 0.00%")
                    SetComponentPosition()

                    bDoAction = False
                    intCurIdx = 0
                    tmDoExportTemplate.Start()
                Else
                    ' Nothing ticked but the subfolder copy is already done, so the run is
                    ' complete here: controls come back, the user is told, the form closes and the
                    ' destination folder is opened in the shell.
                    SetControlText(lblExportProgress, "Export Template: 100.00%")
                    SetComponentPosition()

                    SetControlEnabled(ButtonClose, True)
                    SetControlEnabled(ButtonExport, True)
                    SetControlEnabled(chkSelectAll, True)
                    SetControlEnabled(chkIncludeSubFolder, True)
                    SetControlEnabled(ListView1, True)

                    MsgBox("Template export process has completed", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Information")

                    Close()
                    ' Close does not end this method; the folder is still created if missing and
                    ' opened afterwards.
                    If Dir(selected_path, FileAttribute.Directory) = "" Then
                        My.Computer.FileSystem.CreateDirectory(selected_path)
                    End If

                    If selected_path <> "" Then
                        Process.Start(selected_path)
                    End If
                End If
            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            End Try
        Finally
        End Try
    End Sub

    Private Sub ButtonExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExport.Click
        Try

            ' Export is refused only when no row is ticked and the subfolder option is off; either
            ' one alone lets it proceed.
            If ListView1.CheckedItems Is Nothing OrElse ListView1.CheckedItems.Count <= 0 Then
                If Not chkIncludeSubFolder.Checked Then
                    MsgBox("Please select template or export options before export template !", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Warning !")
                    Exit Sub
                End If
            End If

            ' Controls are disabled before the worker starts and enabled again when the export
            ' finishes, in ExportTemplateProcess or DoExportTemplateProcess.
            SetControlEnabled(chkSelectAll, False)
            SetControlEnabled(ButtonClose, False)
            SetControlEnabled(ButtonExport, False)
            SetControlEnabled(chkIncludeSubFolder, False)
            SetControlEnabled(ListView1, False)

            ' A new worker is made per click; its completion handler disposes it.
            Dim oThread As New ComponentModel.BackgroundWorker
            AddHandler oThread.DoWork, AddressOf bgExportTemplate_DoWork
            AddHandler oThread.RunWorkerCompleted, AddressOf bgExportTemplate_RunWorkerCompleted
            oThread.RunWorkerAsync()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub frmExportFile_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            SetControlText(lblExportProgress, "")
            ' Turns on the row checkboxes that ItemCheck, ItemChecked and the export all depend
            ' on.
            ListView1.CheckBoxes = True
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#Region "GridView Checked - Template selected"

    Private Delegate Sub CheckBoxAllCheckedChangedHandler(ByVal bRet As Boolean)

    ''' <summary>
    ''' Ticking select-all checks only rows whose Tag is True; unticking clears every row.
    ''' bCheckFromAll is reset in Finally so an exception cannot leave ItemCheck and ItemChecked
    ''' switched off.
    ''' </summary>
    Private Sub CheckBoxAllCheckedChangedProcess(ByVal bRet As Boolean)
        Try
            bCheckFromAll = True
            If bRet Then
                For ridx As Integer = 0 To ListView1.Items.Count - 1
                    If ListView1.Items.Item(ridx).Tag = True Then
                        ListView1.Items.Item(ridx).Checked = True
                    End If
                Next
            Else
                For ridx As Integer = 0 To ListView1.Items.Count - 1
                    ListView1.Items.Item(ridx).Checked = False
                Next
            End If
            SetSelectedNumber()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            bCheckFromAll = False
        End Try
    End Sub

    Private Sub CheckBoxAllCheckedChanged(ByVal bRet As Boolean)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New CheckBoxAllCheckedChangedHandler(AddressOf CheckBoxAllCheckedChangedProcess), New Object() {bRet})
            Else
                CheckBoxAllCheckedChangedProcess(bRet)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        Try
            ' Ignored while CheckSelectAll is syncing the box to the rows.
            If bCheckFromClient Then
                Return
            End If
            CheckBoxAllCheckedChanged(chkSelectAll.Checked)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Fires before the check state changes; setting NewValue back to CurrentValue cancels the
    ''' user's click on a locked row. Bulk changes from select-all skip this test.
    ''' </summary>
    Private Sub ListView1_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ListView1.ItemCheck
        Try
            If bCheckFromAll Then
                Return
            End If
            If ListView1.Items.Item(e.Index).Tag = False Then
                e.NewValue = e.CurrentValue
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Keeps chkSelectAll in step with the rows: it ends up ticked only when the number of checked
    ''' rows equals the number of exportable rows. With 5 exportable rows, 5 checked ticks it and 4
    ''' checked clears it; with no rows both counts are 0, so it is ticked.
    ''' </summary>
    Private Sub CheckSelectAll()
        Try
            Dim iEnableNumber As Integer = 0
            Dim iSelectNumber As Integer = 0

            For i As Integer = 0 To ListView1.Items.Count - 1
                If ListView1.Items.Item(i).Tag = True Then
                    iEnableNumber = iEnableNumber + 1
                End If
            Next

            For _retIdx As Integer = 0 To ListView1.Items.Count - 1
                If ListView1.Items.Item(_retIdx).Checked Then
                    iSelectNumber = iSelectNumber + 1
                End If
            Next

            bCheckFromClient = True
            If iEnableNumber = iSelectNumber Then
                chkSelectAll.Checked = True
            Else
                chkSelectAll.Checked = False
            End If
            bCheckFromClient = False
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

    Private Sub SetControlEnabled(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetControlEnabledHandler(AddressOf SetControlEnabledProcess), New Object() {oitem, bRet})
            Else
                SetControlEnabledProcess(oitem, bRet)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Only the listed control types change; any other object passed in is ignored.
    ''' </summary>
    Private Sub SetControlEnabledProcess(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If TypeOf oitem Is System.Windows.Forms.Button Then
                CType(oitem, System.Windows.Forms.Button).Enabled = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.CheckBox Then
                CType(oitem, System.Windows.Forms.CheckBox).Enabled = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.ListView Then
                CType(oitem, System.Windows.Forms.ListView).Enabled = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.TextBox Then
                CType(oitem, System.Windows.Forms.TextBox).Enabled = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.GroupBox Then
                CType(oitem, System.Windows.Forms.GroupBox).Enabled = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.ComboBox Then
                CType(oitem, System.Windows.Forms.ComboBox).Enabled = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.RadioButton Then
                CType(oitem, System.Windows.Forms.RadioButton).Enabled = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.DateTimePicker Then
                CType(oitem, System.Windows.Forms.DateTimePicker).Enabled = bRet
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#Region "Load Template"

    ''' <summary>
    ''' Shown fires after the form is first displayed, so the list fills in a visible window. The
    ''' worker thread marshals straight back through LoadTemplate, leaving the timer ticks to make
    ''' the web calls off the UI thread.
    ''' </summary>
    Private Sub frmExportFile_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            SetControlChecked(chkSelectAll, False)
            SetControlText(lblExportProgress, "")
            SetComponentPosition()

            Dim oThread As New ComponentModel.BackgroundWorker
            AddHandler oThread.DoWork, AddressOf bgLoadTemplate_DoWork
            AddHandler oThread.RunWorkerCompleted, AddressOf bgLoadTemplate_RunWorkerCompleted
            oThread.RunWorkerAsync()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Public entry for reloading the list; it marshals LoadTemplateProcess onto the UI thread.
    ''' </summary>
    Public Sub LoadTemplate()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New LoadTemplateHandler(AddressOf LoadTemplateProcess), New Object() {})
            Else
                LoadTemplateProcess()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub LoadTemplateHandler()

    Private Delegate Sub DoExportTemplateHandler()

    ''' <summary>
    ''' Called from tmDoExportTemplate on a pool thread; Invoke blocks that thread until the row is
    ''' processed on the UI thread, so bDoAction stays True for the whole row.
    ''' </summary>
    Private Sub DoExportTemplate()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New DoExportTemplateHandler(AddressOf DoExportTemplateProcess), New Object() {})
            Else
                DoExportTemplateProcess()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#Region "Templates path"

    ''' <summary>
    ''' Export the current template of the list into the destination folder
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DoExportTemplateProcess()
        Dim strTemplateName As String = ""
        Dim splString() As String = Nothing
        ' The percentage is based on all rows, ticked or not: with 8 rows, the tick at intCurIdx 1
        ' shows 2 * 100 / 8 = 25.00%.
        Dim dTotalLen As Double = ListView1.Items.Count
        Dim dPercent As Double = 0
        Dim currentPath As String = ""
        Dim selected_path As String = Path
        Try

            ' Unticked rows do nothing but advance the cursor in Finally, so the run takes one
            ' executed tick per row.
            If ListView1.Items.Item(intCurIdx).Checked = True Then

                Dim oTemplateDataItem As New TemplateDataItem
                Dim oCurrentTemplate As Template = Nothing

                Dim strTemplateURLName As String = ListView1.Items.Item(intCurIdx).SubItems(1).Text
                oTemplateDataItem.data.template = strTemplateURLName

                ' The saved data is the text cached during loading; a row whose name has no cached
                ' entry produces no file.
                If dictExportTempateData.ContainsKey(strTemplateURLName) Then
                    oCurrentTemplate = ConvertTemplateDataTypeToObject(dictExportTempateData(strTemplateURLName), GetType(Template), "")
                End If

                dPercent = (intCurIdx + 1) * 100 / dTotalLen

                ' strTemplateName is still empty here, so the split yields one empty part and
                ' currentPath becomes the destination followed by a backslash; a Path of C:/Out
                ' gives C:\Out\ and the file C:\Out\name.xml.
                splString = Split(strTemplateName, "\")
                currentPath = selected_path & "\" & splString(UBound(splString))
                currentPath = currentPath.Replace("/", "\")
                SetControlText(lblExportProgress, "Export Template: " & dPercent.ToString("#,##0.00") & "%")
                SetComponentPosition()

                If oCurrentTemplate IsNot Nothing Then
                    ' The file name is the template name from the list plus .xml, set on the
                    ' Template before Save is called.
                    oCurrentTemplate.Filename = System.IO.Path.Combine(currentPath, strTemplateURLName & ".xml")
                    oCurrentTemplate.Save()
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' Runs whether the row was ticked, skipped or failed, so one bad template cannot hold
            ' the timer on the same row.
            intCurIdx = intCurIdx + 1
            ' After the last row the timer is stopped before the message box, so it stops firing
            ' while the modal box is open.
            If intCurIdx > ListView1.Items.Count - 1 Then
                tmDoExportTemplate.Stop()

                SetControlText(lblExportProgress, "Export Template: 100.00%")
                SetComponentPosition()

                SetControlEnabled(ButtonClose, True)
                SetControlEnabled(ButtonExport, True)
                SetControlEnabled(chkSelectAll, True)
                SetControlEnabled(chkIncludeSubFolder, True)
                SetControlEnabled(ListView1, True)

                MsgBox("Template export process has completed", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Information")
                Close()
                If Dir(selected_path, FileAttribute.Directory) = "" Then
                    My.Computer.FileSystem.CreateDirectory(selected_path)
                End If

                ' A folder that can't be opened (no program here to show it) is logged as the other
                ' openings of the destination log it, not thrown out of this Finally.
                If selected_path <> "" Then
                    Try
                        Process.Start(selected_path)
                    Catch ex As Exception
                        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                    End Try
                End If
            End If

            ' Cleared last, after the Finally work, so the next tick can process the next row.
            bDoAction = False
        End Try
    End Sub

    ''' <summary>
    ''' The lock guards only the test-and-set; the row work runs outside it, and a tick that finds
    ''' bDoAction True simply returns, so rows are never processed in parallel.
    ''' </summary>
    Private Sub tmDoExportTemplate_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        SyncLock oDoActionLock
            If bDoAction Then Return

            bDoAction = True
        End SyncLock
        Try
            DoExportTemplate()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' One loading step: takes up to templatecount names from oAllFileName starting at intCurIdx,
    ''' asks the web service for all of them in one request, and once the list is exhausted stops
    ''' the timer and re-enables the form. This tick's own work runs on the pool thread, so its
    ''' control changes go through the Invoke wrappers.
    ''' </summary>
    Private Sub tmTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        SyncLock oDoActionLock
            If bDoAction Then Return

            bDoAction = True
        End SyncLock
        Dim strTemplateName As String = ""
        Dim splString() As String = Nothing
        Dim bReturn As Boolean = False
        Dim oTempParam As GetMultipleTemplateParam
        Try
            ' Batch size defaults to 25; a numeric permission value replaces it.
            Dim expcount As String = "25"
            Dim templatecount As Integer = CType(expcount, Integer)
            expcount = Decode(GetValuePermission(FeatureType.KeepTemplateServer, "EXPORT_TEMPLATE_NUMBER"))
            If expcount <> "" AndAlso IsNumeric(expcount) Then
                templatecount = CType(expcount, Integer)
            End If

            ' A value of -1 means no limit: the whole list goes in a single request, so 300 names
            ' give a templatecount of 300.
            If templatecount = -1 AndAlso oAllFileName IsNot Nothing AndAlso oAllFileName.Count > 0 Then
                templatecount = oAllFileName.Count
            End If

            oTempParam = New GetMultipleTemplateParam
            oTempParam.user_id = MainConfig.UserID
            oTempParam.package = strPackageCode
            Dim bCanSet As Boolean = False
            Dim templateType As enumTemplateTypeId = enumTemplateTypeId.customize_template

            ' With 60 names and a batch of 25, the ticks take indexes 0-24, 25-49 and 50-59; after
            ' the third, intCurIdx is 60, past the last index 59, so loading ends.
            For idx As Integer = 1 To templatecount
                If intCurIdx > oAllFileName.Count - 1 Then
                    Exit For
                End If
                strTemplateName = oAllFileName(intCurIdx)

                bCanSet = False
                ' Only names present in dictTemplateInfoDetail are requested, each with its stored
                ' type; other names are skipped but still advance the cursor.
                If dictTemplateInfoDetail.ContainsKey(strTemplateName) Then
                    templateType = dictTemplateInfoDetail.Item(strTemplateName).type
                    bCanSet = True
                End If
                If bCanSet Then
                    Dim item_para As New GetMultipleTemplateParam_item
                    item_para.type = templateType
                    item_para.template_name = strTemplateName

                    oTempParam.template_list.Add(item_para)
                End If
                intCurIdx = intCurIdx + 1
                If intCurIdx > oAllFileName.Count - 1 Then
                    Exit For
                End If
            Next
            ' bCanSet reflects the last name examined in this batch, so the request is sent when
            ' that name had an entry.
            If bCanSet Then
                GetWebServiceTemplateData(oTempParam)
            End If
            ' intCurIdx past the last name means every batch has been sent.
            If intCurIdx > oAllFileName.Count - 1 Then
                tmTimer.Stop()
                SetControlVisible(lblLoading, False)
                SetControlEnabled(chkSelectAll, True)
                SetControlEnabled(ButtonClose, True)
                SetControlEnabled(ButtonExport, True)
                SetControlEnabled(chkIncludeSubFolder, True)
                SetControlEnabled(ListView1, True)
                ' Ticking select-all also fires its CheckedChanged handler, which checks every
                ' exportable row; this happens only when at least one row was added.
                If ListView1.Items.Count > 0 Then
                    SetControlChecked(chkSelectAll, True)
                End If
                ReleaseMemory()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' The count label is refreshed after every tick, successful or not, so it grows as
            ' batches arrive.
            SetEnabledTemplateNumber()
            bDoAction = False
        End Try
    End Sub

    Private Delegate Sub SetEnabledTemplateNumberHanfler()

    ''' <summary>
    ''' Shows exportable rows over all rows with thousands separators, e.g. "Template :
    ''' 1,200/1,350". It invokes itself, and the second call runs on the UI thread where
    ''' InvokeRequired is False.
    ''' </summary>
    Private Sub SetEnabledTemplateNumber()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetEnabledTemplateNumberHanfler(AddressOf SetEnabledTemplateNumber), New Object() {})
            Else
                SetControlText(lblCanExportTemplateNumber, "Template : " & intCanExportNumber.ToString("#,##0") & "/" & ListView1.Items.Count.ToString("#,##0"))
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Sends one batch request and turns the answer into list rows and cached data. Returns the raw
    ''' response text, or an empty string when the call failed or returned nothing; the caller in
    ''' this form ignores the return value.
    ''' </summary>
    Private Function GetWebServiceTemplateData(ByVal oTempParam As GetMultipleTemplateParam) As String
        Dim strResult As String = ""
        Dim strParams As String = ""
        Dim oTempResult As GetMultipleTemplateResult = Nothing
        Dim bSuccess As Boolean = False
        Try
            ' Client settings all come from MainConfig; the user agent is set through both of the
            ' client's properties.
            Dim ws As New TorneRel.Libraries.WebService.wsRef.Service
            Dim maxRetry As Integer = 1
            Dim retryCount As Integer = 0
            With ws
                .Url = MainConfig.WebServiceTemplate
                .MyKeepAlive = MainConfig.KeepAlive
                .SoapVersion = MainConfig.SoapVersion
                .Timeout = MainConfig.TimeoutWS
                .MyHttpVersion = MainConfig.ProtocalVersion
                .Proxy = MainConfig.Myproxy
                .set_userAgent = GetKeyUserAgentTemplateWS()
                .UserAgent = GetKeyUserAgentTemplateWS()
            End With

            ' Newtonsoft serialises the public fields by name, so the request body uses the keys
            ' user_id, package and template_list, with template_name and type in each item.
            strParams = JsonConvert.SerializeObject(oTempParam)

Retry:

            ' The first attempt and any retry are logged separately, each with the number of
            ' templates in the batch.
            If retryCount = 0 Then
                AddLogsTaggingGetWS("NEW_TEMPLATE_0046(Sync, " & oTempParam.template_list.Count & ")", ws.Url)
            Else
                AddLogsTaggingGetWS("NEW_TEMPLATE_0046(Sync-Retry[" & retryCount & "]" & ", " & oTempParam.template_list.Count & ")", ws.Url)
            End If

            Try
                ' retryCount is raised before the call, so with maxRetry at 1 the first empty
                ' answer gives 1 < 1, which is False, and no second call is made; a maxRetry of 3
                ' would allow up to three calls.
                retryCount += 1
                strResult = ws.ReturnValue(MainConfig.UserID, "NEW_TEMPLATE_0046", strParams)
            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            End Try
            If strResult = "" AndAlso retryCount < maxRetry Then GoTo Retry

            ' The answer is used only when status is True and data is present; a false status or
            ' missing list adds no rows.
            If strResult <> "" Then
                oTempResult = JsonConvert.DeserializeObject(Of GetMultipleTemplateResult)(strResult)
                If oTempResult IsNot Nothing AndAlso oTempResult.status AndAlso oTempResult.data IsNot Nothing Then
                    For Each item As GetMultipleTemplateResult_Item In oTempResult.data
                        bSuccess = False
                        bSuccess = CheckTemplateFileNameIsOk("", True, item.dTemplate)
                        ' Each returned item gets a row, in the order the service lists them; its
                        ' status comes from dictTemplateInfoDetail and dictTempRemoveOldTemplates.
                        SetValueIntoListView(item.template_name)


                        ' A name returned twice gets two rows but only its first data is cached,
                        ' and that data is what export saves.
                        If Not dictExportTempateData.ContainsKey(item.template_name) Then
                            dictExportTempateData.Add(item.template_name, item.dTemplate)
                        End If

                    Next
                End If
            End If

            ' Pauses 100 ms before the tick finishes and releases bDoAction.
            Threading.Thread.Sleep(100)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return strResult
    End Function

    ''' <summary>
    ''' Creates each timer only once, so running LoadTemplateProcess again does not attach a second
    ''' Elapsed handler and double the ticks. The load timer ticks every 10 ms and the export timer
    ''' every 50 ms; bDoAction keeps either from overlapping itself.
    ''' </summary>
    Private Sub InitialTimer()
        Try
            If tmTimer Is Nothing Then
                tmTimer = New Timers.Timer
                tmTimer.Interval = 10
                AddHandler tmTimer.Elapsed, AddressOf tmTimer_Elapsed
            End If
            If tmDoExportTemplate Is Nothing Then
                tmDoExportTemplate = New Timers.Timer
                tmDoExportTemplate.Interval = 50
                AddHandler tmDoExportTemplate.Elapsed, AddressOf tmDoExportTemplate_Elapsed
            End If
            ' Leaves the export timer stopped; only ExportTemplateProcess starts it.
            tmDoExportTemplate.Stop()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Resets all per-run state (counters, rows, cache, cursor) before filling oAllFileName, so the
    ''' list can be loaded again on the same form.
    ''' </summary>
    Private Sub LoadTemplateProcess()
        Try
            intBrokenNumber = 0
            intCanExportNumber = 0
            SetControlEnabled(chkSelectAll, False)
            SetControlEnabled(ButtonClose, False)
            SetControlEnabled(ButtonExport, False)
            SetControlEnabled(chkIncludeSubFolder, False)
            ' The destination label shows Path with a trailing backslash; clicking it opens that
            ' folder.
            SetControlText(lblDestinantionPath, InitialDestinationPath())
            SetControlText(lblSelectNumber, "")
            SetControlText(lblBrokenTemplate, "")
            SetControlVisible(lblLoading, False)
            ListView1.Items.Clear()

            bDoAction = False
            intCurIdx = 0

            dictExportTempateData.Clear()
            InitialTimer()
            oAllFileName.Clear()
            ' The load list is the keys of dictTemplateInfoDetail; with none, there is nothing to
            ' request and the form is enabled at once without starting tmTimer.
            If dictTemplateInfoDetail IsNot Nothing Then
                oAllFileName.AddRange(dictTemplateInfoDetail.Keys)
            End If

            If oAllFileName.Count > 0 Then
                SetControlVisible(lblLoading, True)
                ' ListView1 stays disabled until the last batch arrives; tmTimer_Elapsed enables
                ' it.
                SetControlEnabled(ListView1, False)
                tmTimer.Start()
            Else
                SetControlEnabled(chkSelectAll, True)
                SetControlEnabled(ButtonClose, True)
                SetControlEnabled(ButtonExport, True)
                SetControlEnabled(chkIncludeSubFolder, True)
                SetControlEnabled(ListView1, True)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

    Private Sub bgExportTemplate_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            ExportTemplate()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Each worker is disposed once it completes, since a new one is made per run.
    ''' </summary>
    Private Sub bgExportTemplate_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            DirectCast(sender, System.ComponentModel.BackgroundWorker).Dispose()
            sender = Nothing
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub bgLoadTemplate_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            LoadTemplate()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub bgLoadTemplate_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            DirectCast(sender, System.ComponentModel.BackgroundWorker).Dispose()
            sender = Nothing
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Shows the checked-row count in brackets with thousands separators, e.g. "(1,024)", or
    ''' nothing when no row is checked.
    ''' </summary>
    Private Sub SetSelectedNumber()
        Try
            If ListView1.CheckedItems IsNot Nothing AndAlso ListView1.CheckedItems.Count > 0 Then
                SetControlText(lblSelectNumber, "(" & ListView1.CheckedItems.Count.ToString("#,##0") & ")")
            Else
                SetControlText(lblSelectNumber, "")
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub ListView1_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles ListView1.ItemChecked
        ' Fires after a state change; skipped during bulk select-all, which calls
        ' SetSelectedNumber itself once at the end.
        If bCheckFromAll Then
            Return
        End If
        Try
            SetSelectedNumber()
            CheckSelectAll()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Turns forward slashes into backslashes and rebuilds the path with a backslash after every
    ''' part, so C:/Data/Out becomes C:\Data\Out\. Returns an empty string if the work throws.
    ''' </summary>
    Private Function InitialDestinationPath() As String
        Dim strRet As String = ""
        Dim smallPath As String = Path
        Dim splString() As String = Nothing
        Dim sb As New System.Text.StringBuilder
        Try
            smallPath = smallPath.Replace("/", "\")
            splString = Split(smallPath, "\")
            sb.Length = 0
            For idx As Integer = 0 To UBound(splString)
                sb.Append(splString(idx)).Append("\")
            Next
            smallPath = sb.ToString
            strRet = smallPath
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return strRet
    End Function

    ''' <summary>
    ''' Creates the displayed folder if it is missing and then opens it through the shell.
    ''' </summary>
    Private Sub lblDestinantionPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDestinantionPath.Click
        Dim strPath As String = ""
        Try
            strPath = lblDestinantionPath.Text
            If Dir(strPath, FileAttribute.Directory) = "" Then
                My.Computer.FileSystem.CreateDirectory(strPath)
            End If

            If strPath <> "" Then
                Process.Start(strPath)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
