' Shows a notice about one template file, with its full path and name, and lets the user open the
' folder that holds it, delete the template, or close the notice. The caller sets TemplatePath and
' TemplateName before the form is shown, because the Shown handler reads them once to fill the
' labels and make the delete controls visible. Each control update goes through a SetControl…
' wrapper that runs its …Process partner on the UI thread, calling Invoke when needed. Every
' method catches its own exceptions and writes the type, method, message and line number to the
' error log instead of rethrowing.
Imports System.Reflection

Public Class frmDisplayLoadTemplateInfoF
    ''' <summary>
    ''' Full path of the template file; the folder part of it is what the path label opens.
    ''' </summary>
    Public TemplatePath As String = ""
    Public TemplateName As String = ""
    Public Sub New()
        Try
            ' This call is required by the designer.
            InitializeComponent()
            ' Add any initialization after the InitializeComponent() call.
            userResizable = False
        Catch ex As Exception
            ' A failure here is only logged, so the form can still be created with its designer
            ' setup incomplete.
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    Private Delegate Sub SetControlTextHandler(ByVal oitem As Object, ByVal strRet As String)
    ''' <summary>
    ''' Safe to call from any thread: Nothing becomes an empty string and the text is trimmed before
    ''' it is handed to the UI thread.
    ''' </summary>
    Public Sub SetControlText(ByVal oitem As Object, ByVal strRet As String)
        Try
            If oitem Is Nothing Then Exit Sub
            If strRet Is Nothing Then strRet = ""
            strRet = strRet.Trim
            If Me.InvokeRequired Then
                Dim d As New SetControlTextHandler(AddressOf SetControlTextProcess)
                ' Invoke is synchronous, so the caller waits until the control has been updated on
                ' the UI thread.
                Me.Invoke(d, New Object() {oitem, strRet})
            Else
                SetControlTextProcess(oitem, strRet)
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Only the control types listed below are handled; any other object is silently ignored.
    ''' </summary>
    Private Sub SetControlTextProcess(ByVal oitem As Object, ByVal strRet As String)
        Try
            If TypeOf oitem Is Label Then
                CType(oitem, Label).Text = strRet
            ElseIf TypeOf oitem Is ToolStripStatusLabel Then
                CType(oitem, ToolStripStatusLabel).Text = strRet
            ElseIf TypeOf oitem Is ToolStripLabel Then
                CType(oitem, ToolStripLabel).Text = strRet
            ElseIf TypeOf oitem Is TabPage Then
                CType(oitem, TabPage).Text = strRet
            ElseIf TypeOf oitem Is Button Then
                CType(oitem, Button).Text = strRet
            ElseIf TypeOf oitem Is TextBox Then
                CType(oitem, TextBox).Text = strRet
            ElseIf TypeOf oitem Is ComboBox Then
                ' A ComboBox gets its selection, not its text, so the string must match one of its
                ' items to pick it.
                CType(oitem, ComboBox).SelectedItem = strRet
            ElseIf TypeOf oitem Is DateTimePicker Then
                ' Empty or unparseable strings leave the picker unchanged rather than throwing.
                If strRet <> "" AndAlso IsDate(strRet) Then
                    ' Formatting to yyyy-MM-dd and parsing again drops the time of day, so the
                    ' picker is set to midnight of that date.
                    CType(oitem, DateTimePicker).Value = CDate(CDate(strRet).ToString("yyyy-MM-dd", oGlobalCulture))
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub SetControlVisibleHandler(ByVal oitem As Object, ByVal bRet As Boolean)
    ''' <summary>
    ''' Same UI-thread marshalling as SetControlText, but without any null check on the control.
    ''' </summary>
    Private Sub SetControlVisible(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If Me.InvokeRequired Then
                Dim d As New SetControlVisibleHandler(AddressOf SetControlVisibleProcess)
                Me.Invoke(d, New Object() {oitem, bRet})
            Else
                SetControlVisibleProcess(oitem, bRet)
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Only Label, TextBox and Button can be shown or hidden through this path.
    ''' </summary>
    Private Sub SetControlVisibleProcess(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If TypeOf oitem Is Label Then
                CType(oitem, Label).Visible = bRet
            ElseIf TypeOf oitem Is TextBox Then
                CType(oitem, TextBox).Visible = bRet
            ElseIf TypeOf oitem Is Button Then
                CType(oitem, Button).Visible = bRet
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub frmDisplayLoadTemplateInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub SetControlEnabledHandler(ByVal oitem As Object, ByVal bRet As Boolean)
    Private Delegate Sub SetValueIntoListViewHandler(ByVal filename As String, ByVal bIsBroken As Boolean, ByVal strFullPath As String)
    ''' <summary>
    ''' Marshals an enable or disable request to the UI thread, the same way the other setters do.
    ''' </summary>
    Private Sub SetControlEnabled(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If Me.InvokeRequired Then
                Dim d As New SetControlEnabledHandler(AddressOf SetControlEnabledProcess)
                Me.Invoke(d, New Object() {oitem, bRet})
            Else
                SetControlEnabledProcess(oitem, bRet)
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Controls of any type not listed below are left unchanged.
    ''' </summary>
    Private Sub SetControlEnabledProcess(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If TypeOf oitem Is Button Then
                CType(oitem, Button).Enabled = bRet
            ElseIf TypeOf oitem Is CheckBox Then
                CType(oitem, CheckBox).Enabled = bRet
            ElseIf TypeOf oitem Is TextBox Then
                CType(oitem, TextBox).Enabled = bRet
            ElseIf TypeOf oitem Is GroupBox Then
                CType(oitem, GroupBox).Enabled = bRet
            ElseIf TypeOf oitem Is ComboBox Then
                CType(oitem, ComboBox).Enabled = bRet
            ElseIf TypeOf oitem Is RadioButton Then
                CType(oitem, RadioButton).Enabled = bRet
            ElseIf TypeOf oitem Is DateTimePicker Then
                CType(oitem, DateTimePicker).Enabled = bRet
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Builds the folder part of TemplatePath by dropping the last path segment and keeping a
    ''' trailing backslash.
    ''' </summary>
    Private Function InitialDestinationPath() As String

        Dim strDestination As String = ""
        Dim strTemp As String = Me.TemplatePath
        Dim arr() As String = Nothing
        Dim strPath As New Text.StringBuilder
        Try
            ' Forward slashes are normalised first so both separator styles split the same way.
            strTemp = strTemp.Replace("/", "\")
            arr = Split(strTemp, "\")
            strPath.Length = 0
            ' Stops one short of the last element, so "C:\T\a.xml" splits into {"C:","T","a.xml"}
            ' and gives "C:\T\". An empty path gives a single element, the loop never runs, and
            ' the result is "".
            For i As Integer = 0 To UBound(arr) - 1
                strPath.Append(arr(i)).Append("\")
            Next
            strTemp = strPath.ToString
            strDestination = strTemp
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        ' If TemplatePath is Nothing, Replace throws, the error is logged and "" is returned.
        Return strDestination
    End Function

    ''' <summary>
    ''' Clicking the path label opens the template's folder through the shell.
    ''' </summary>
    Private Sub lblDestinantionPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDestinantionPath.Click
        Dim strFilePath As String = ""
        Dim arr() As String = Nothing
        Try
            strFilePath = InitialDestinationPath()
            ' An empty result from InitialDestinationPath means there is no folder to open, so
            ' nothing is started.
            If strFilePath <> "" Then
                System.Diagnostics.Process.Start(strFilePath)
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Runs once, when the form is first shown, so TemplatePath and TemplateName must already be
    ''' set by then.
    ''' </summary>
    Private Sub frmDisplayLoadTemplateInfoF_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            SetControlVisible(Me.btnDelete, True)
            SetControlVisible(Me.lblAskForDelete, True)
            SetControlText(Me.lblDestinantionPath, Me.TemplatePath)
            ' The label gets a fixed message with the template name appended; SetControlText trims
            ' the combined text.
            SetControlText(Me.lblInfoName, ("File template is not complete : " & Me.TemplateName))
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            ' When the form was opened with ShowDialog, setting DialogResult closes it and returns
            ' Cancel to the caller.
            Me.DialogResult = DialogResult.Cancel
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            ' The form passes itself along with the name, so the portal receives both the template
            ' to delete and this dialog.
            mdiPortal.DeleteTemplate(Me.TemplateName, Me)
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
End Class
