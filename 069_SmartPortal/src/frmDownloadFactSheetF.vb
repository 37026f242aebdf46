' Shows a download dialog that fetches one remote file into the user's Downloads folder and
' reports progress. When the form is shown, a short one-shot timer runs SetDescription, which
' names the file after strSymbol, and then StartDownloadFile, which starts an asynchronous
' WebClient download or reuses a file already on disk. The timer and the WebClient events can run
' off the UI thread, so every control update goes through the Set* wrappers, which marshal with
' Invoke. The dialog closes through DialogResult, leaving OpenType, strFilePath and
' bDownloadSuccess set in public fields. A "don't ask me again" flag stored in a text file can
' make the dialog close by itself after a successful download.
Imports System.ComponentModel
Imports System.IO

Public Class frmDownloadFactSheetF


    ''' <summary>
    ''' Backing field for Url; it holds the trimmed value exactly as it was assigned.
    ''' </summary>
    Private strUrl As String = ""

    Public Property Url() As String
        Get
            ' Backslashes are turned into forward slashes on every read, so a path such as
            ' "a\b\abc.pdf" still splits into segments on "/" in SetDescription.
            Return strUrl.Replace("\", "/")
        End Get
        Set(ByVal value As String)
            ' The value must not be Nothing, because Trim is called on it directly.
            strUrl = value.Trim()
        End Set
    End Property

    Private strFileName As String = ""
    ''' <summary>
    ''' Set by SetDescription to the built name, and read back through strFileName when
    ''' StartDownloadFile builds the target path.
    ''' </summary>
    Public Property FileName() As String
        Get
            Return strFileName
        End Get
        Set(ByVal value As String)
            strFileName = value
        End Set
    End Property


    ''' <summary>
    ''' Fills the Name, Type and From labels and sets FileName. It must run before
    ''' StartDownloadFile, which depends on strFileName.
    ''' </summary>
    Private Sub SetDescription()
        Dim arrSp() As String = Nothing

        Dim strPathFile As String = ""
        Dim strFile As String = ""
        Dim strExt As String = ""
        Try
            If Url = "" Then
                Exit Sub
            Else
                ' Anything from the first "?" or "#" is dropped first, so the query and fragment
                ' never reach the file segment. Example: "a/b/abc.pdf?v=2" becomes "a/b/abc.pdf",
                ' which splits into {"a","b","abc.pdf"}.
                arrSp = Split(Url.Split("?"c, "#"c)(0), "/", , CompareMethod.Text)

                If arrSp Is Nothing = False Then

                    ' The full Url, query included, is what lblFrom shows and what lblFrom_Click
                    ' copies.
                    strPathFile = Url

                    ' Cleared on every call so that a URL without a dot does not keep an extension
                    ' from an earlier call.
                    strExtension = ""

                    ' The last segment is the candidate file name. A URL ending in "/" gives an
                    ' empty string here.
                    strFile = Trim(arrSp(arrSp.Length - 1))

                    ' For "abc.pdf" this yields "pdf". Only the text after the last dot is taken.
                    arrSp = Split(strFile, ".", , CompareMethod.Text)
                    ' Two or more parts means the segment held at least one dot. "a.b.pdf" splits
                    ' into three parts and gives "pdf".
                    If arrSp.Length >= 2 Then
                        strExt = arrSp(arrSp.Length - 1).Trim()
                        strExtension = strExt
                    End If


                    ' The saved name comes from strSymbol, not from the URL's own file name.
                    ' Example: strSymbol "ABC fund" with extension "pdf" gives "ABC%20FUND.pdf".
                    ' With no extension it gives "ABC%20FUND." with a trailing dot.
                    strFile = ReplaceSpecialChar(strSymbol) & "." & strExtension

                    SetControlText(lblName, strFile)
                    SetControlText(lblType, strExt)
                    SetControlText(lblFrom, strPathFile)

                    ' Also stores the name in strFileName, which StartDownloadFile uses.
                    Me.FileName = strFile

                End If

            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Trims the text, percent-escapes characters that are reserved in paths or URLs (a double
    ''' quote becomes "_"), then upper-cases the result. Nothing becomes "". If an exception occurs,
    ''' the value reached so far is returned.
    ''' </summary>
    Private Function ReplaceSpecialChar(ByVal strRet As String) As String

        Try
            If strRet Is Nothing Then
                strRet = ""
            End If
            strRet = strRet.Trim()

            If strRet <> "" Then
                strRet = strRet.Replace("&", "%26").Replace(" ", "%20").Replace("/", "%2F").Replace("\", "%5C").Replace(":", "%3A") _
                    .Replace("*", "%2A").Replace("?", "%3F").Replace(Chr(34), "_").Replace(">", "%3E").Replace("<", "%3C") _
                    .Replace("|", "%7C").Replace("=", "%3D").Replace("+", "%2B")
            End If

            ' Upper-casing comes after escaping. The escapes are already upper-case hex, so only
            ' the original letters change.
            strRet = strRet.Trim().ToUpper()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message & ", " & GetErrorLineNumber(ex))

        End Try
        Return strRet

    End Function

    Private Function CheckFileExists(ByVal strPath As String) As Boolean

        Dim bRet As Boolean = False

        Try

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message & ", " & GetErrorLineNumber(ex))

        End Try

        Return bRet


    End Function

    ''' <summary>
    ''' Works out the target path and either starts the asynchronous download or, if the file
    ''' already exists, puts the dialog straight into its completed state.
    ''' </summary>
    Private Sub StartDownloadFile()
        ' The user profile folder is the root; the Downloads subfolder under it is created if
        ' missing.
        Dim strRootFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)

        Try

            ' Dir with the Directory attribute returns "" when the folder does not exist.
            If Dir(strRootFolder, FileAttribute.Directory) = "" Then
                My.Computer.FileSystem.CreateDirectory(strRootFolder)
            End If

            strRootFolder = System.IO.Path.Combine(strRootFolder, "Downloads")
            If Dir(strRootFolder, FileAttribute.Directory) = "" Then
                My.Computer.FileSystem.CreateDirectory(strRootFolder)
            End If

            ' Kept for btnOpenFolder_Click.
            strFolderPath = strRootFolder

            strRootFolder = System.IO.Path.Combine(strRootFolder, strFileName)

            ' Kept so that the completion handler can delete a partial file after an error or a
            ' cancel.
            strFilePath = strRootFolder

            ' An existing file with the same name is reused as is, with no download. Its contents
            ' are not checked.
            If Dir(strRootFolder, FileAttribute.Normal) = "" Then


                ' One WebClient is created lazily and reused. Because it is declared WithEvents,
                ' the completed and progress handlers are attached to it.
                If oWebClient Is Nothing Then
                    oWebClient = New System.Net.WebClient()
                End If
                ' The proxy is taken from MainConfig again on every start.
                oWebClient.Proxy = MainConfig.Myproxy

                If oWebClient.IsBusy Then
                    oWebClient.CancelAsync()
                End If

                ' Cleared before the download starts. Only DownloadFileCompleted sets it again.
                bDownloadSuccess = False
                ' New Uri throws for a value it cannot parse. That exception is caught below and
                ' logged, and no download starts.
                oWebClient.DownloadFileAsync(New System.Uri(Url), strRootFolder)

            Else


                bDownloadSuccess = True

                SetProgressBar(100)
                SetControlText(lblPercent, "Download Completed 100.00%")

                SetControlEnabled(btnOpenFolder, True)
                SetControlEnabled(btnOpen, True)
                SetControlEnabled(btnCancel, False)

                ' The shorter 500 ms delay applies when no download was needed.
                AutoOpenFile(True)

            End If


        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message & ", " & GetErrorLineNumber(ex))

        End Try

    End Sub

    ''' <summary>
    ''' Shared by StartDownloadFile, btnCancel_Click and the two event handlers.
    ''' </summary>
    Private WithEvents oWebClient As System.Net.WebClient = Nothing

    ''' <summary>
    ''' Runs SetControlFocusProcess on the UI thread. Invoke blocks the calling thread until the
    ''' focus call has finished.
    ''' </summary>
    Private Sub SetControlFocus(ByVal oitem As Object)
        Try
            If Me.InvokeRequired Then
                Dim d As New SetControlFocusHandler(AddressOf SetControlFocusProcess)
                Me.Invoke(d, New Object() {oitem})
            Else

                SetControlFocusProcess(oitem)

            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message & ", " & GetErrorLineNumber(ex))

        End Try

    End Sub

    Private Delegate Sub SetControlFocusHandler(ByVal oitem As Object)

    Private Sub SetControlFocusProcess(ByVal oitem As Object)
        Try

            If TypeOf oitem Is Button Then
                CType(oitem, Button).Focus()
            End If


        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message & ", " & GetErrorLineNumber(ex))

        End Try

    End Sub

    ''' <summary>
    ''' Delegate used to marshal SetControlEnabledProcess to the UI thread. It handles only Button
    ''' and CheckBox; other control types are ignored.
    ''' </summary>
    Private Delegate Sub SetControlEnebledHandler(ByVal oitem As Object, ByVal bRet As Boolean)

    Private Sub SetControlEnabledProcess(ByVal oitem As Object, ByVal bRet As Boolean)
        Try

            If TypeOf oitem Is Button Then
                CType(oitem, Button).Enabled = bRet
            ElseIf TypeOf oitem Is CheckBox Then
                CType(oitem, CheckBox).Enabled = bRet
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message & ", " & GetErrorLineNumber(ex))

        End Try

    End Sub


    ''' <summary>
    ''' Same marshalling pattern as SetControlFocus, for the Enabled state.
    ''' </summary>
    Private Sub SetControlEnabled(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If Me.InvokeRequired Then
                Dim d As New SetControlEnebledHandler(AddressOf SetControlEnabledProcess)
                Me.Invoke(d, New Object() {oitem, bRet})
            Else

                SetControlEnabledProcess(oitem, bRet)

            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message & ", " & GetErrorLineNumber(ex))

        End Try

    End Sub

    Private Delegate Sub SetControlTextHandler(ByVal oitem As Object, ByVal strRet As String)

    ''' <summary>
    ''' Only Label controls get their text set; any other object is ignored.
    ''' </summary>
    Private Sub SetControlTextProcess(ByVal oitem As Object, ByVal strRet As String)
        Try

            If TypeOf oitem Is Label Then
                CType(oitem, Label).Text = strRet
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message & ", " & GetErrorLineNumber(ex))

        End Try

    End Sub

    ''' <summary>
    ''' Timer and WebClient callbacks may arrive on pool threads, so label text is always routed
    ''' through this method.
    ''' </summary>
    Private Sub SetControlText(ByVal oitem As Object, ByVal strRet As String)
        Try
            If Me.InvokeRequired Then
                Dim d As New SetControlTextHandler(AddressOf SetControlTextProcess)
                Me.Invoke(d, New Object() {oitem, strRet})
            Else

                SetControlTextProcess(oitem, strRet)

            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message & ", " & GetErrorLineNumber(ex))

        End Try

    End Sub

    Private Delegate Sub SetProgressBarHandler(ByVal dblValue As Double)

    Private Sub SetProgressBar(ByVal dblValue As Double)
        Try
            If Me.InvokeRequired Then
                Dim d As New SetProgressBarHandler(AddressOf SetProgressBarProcess)
                Me.Invoke(d, New Object() {dblValue})
            Else
                SetProgressBarProcess(dblValue)
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message & ", " & GetErrorLineNumber(ex))

        End Try

    End Sub

    ''' <summary>
    ''' CInt rounds the Double. A value outside the bar's range throws, and the exception is logged.
    ''' </summary>
    Private Sub SetProgressBarProcess(ByVal dblValue As Double)
        Try
            ProgressBar1.Value = CInt(dblValue)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message & ", " & GetErrorLineNumber(ex))

        End Try

    End Sub

    ''' <summary>
    ''' Cancelling makes DownloadFileCompleted run with Cancelled set, and that path deletes the
    ''' partial file. Setting DialogResult then closes the modal dialog.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            If oWebClient Is Nothing = False Then
                If oWebClient.IsBusy Then
                    oWebClient.CancelAsync()
                End If
            End If

            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message & ", " & GetErrorLineNumber(ex))

        End Try

    End Sub

    ''' <summary>
    ''' Resets the labels to placeholders and the progress bar to 0. Open and Open Folder are
    ''' disabled and Cancel is enabled until a download completes.
    ''' </summary>
    Public Sub SetDefaultValue()
        Try

            SetControlText(lblName, "Initializing Name...")
            SetControlText(lblType, "Initializing Type...")
            SetControlText(lblFrom, "Initializing Source...")
            SetControlText(lblPercent, "Downloading 0.00%")
            SetProgressBar(0)


            SetControlEnabled(btnOpenFolder, False)
            SetControlEnabled(btnOpen, False)
            SetControlEnabled(btnCancel, True)

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message & ", " & GetErrorLineNumber(ex))

        End Try

    End Sub

    ''' <summary>
    ''' Runs once the form is visible. The description and the download are deferred to a timer so
    ''' the form can paint first.
    ''' </summary>
    Private Sub frmDownloadFactSheetF_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try

            ' Cleared so that a reused form instance does not report an earlier choice.
            OpenType = enumOpenType.none


            ' A System.Timers.Timer raises Elapsed on a pool thread, which is why the work it
            ' starts uses the Invoke wrappers.
            Dim tmSetDescription As New System.Timers.Timer()
            tmSetDescription.Interval = 150
            AddHandler tmSetDescription.Elapsed, AddressOf tmSetDescription_Elapsed
            tmSetDescription.Start()

            ' The flag is loaded on the UI thread right away. The timer delay plus the auto-open
            ' delay of at least 500 ms come before the flag is read.
            InitialDontAskMeAgian()

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message & ", " & GetErrorLineNumber(ex))

        End Try

    End Sub

    Private Sub tmSetDescription_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs)
        Try

            ' Stopping the timer on its first tick makes it one-shot.
            CType(sender, System.Timers.Timer).Stop()
            sender = Nothing

            ' The order matters: SetDescription sets strFileName, which StartDownloadFile combines
            ' into the target path.
            SetDescription()
            StartDownloadFile()

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message & ", " & GetErrorLineNumber(ex))

        End Try
    End Sub

    ''' <summary>
    ''' Success enables the open buttons and schedules auto-open. Failure or cancel only clears the
    ''' success flag and deletes the file at strFilePath.
    ''' </summary>
    Private Sub oWebClient_DownloadFileCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs) Handles oWebClient.DownloadFileCompleted
        Try

            If e.Cancelled OrElse e.Error IsNot Nothing Then

                bDownloadSuccess = False

                If strFilePath <> "" Then
                    ' Any exception from the delete, such as a missing file, is caught and logged.
                    FileIO.FileSystem.DeleteFile(strFilePath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                End If

            Else

                bDownloadSuccess = True

                SetProgressBar(100)
                SetControlText(lblPercent, "Download Completed 100.00%")

                SetControlEnabled(btnOpenFolder, True)
                SetControlEnabled(btnOpen, True)
                SetControlEnabled(btnCancel, False)
                ' Focus moves to Open so that Enter opens the file.
                SetControlFocus(btnOpen)

                ' A freshly downloaded file waits the longer 1300 ms delay before auto-open.
                AutoOpenFile(False)

            End If


        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message & ", " & GetErrorLineNumber(ex))

        End Try
    End Sub

    ''' <summary>
    ''' One-shot tick that hands off to AutoOpenFileProcess.
    ''' </summary>
    Private Sub tmAutoOpenFile_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs)
        Try
            CType(sender, System.Timers.Timer).Stop()
            sender = Nothing

            AutoOpenFileProcess()

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message & ", " & GetErrorLineNumber(ex))

        End Try
    End Sub

    ''' <summary>
    ''' Creates a new one-shot timer on each call. The delay is 500 ms when urgent and 1300 ms
    ''' otherwise, leaving the completed state visible before any automatic close.
    ''' </summary>
    Private Sub AutoOpenFile(Optional ByVal bUrgencyOpen As Boolean = False)
        Try
            Dim tmAutoOpenFile As New System.Timers.Timer()
            If bUrgencyOpen Then
                tmAutoOpenFile.Interval = 500
            Else
                tmAutoOpenFile.Interval = 1300
            End If

            AddHandler tmAutoOpenFile.Elapsed, AddressOf tmAutoOpenFile_Elapsed
            tmAutoOpenFile.Start()

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message & ", " & GetErrorLineNumber(ex))

        End Try
    End Sub

    ''' <summary>
    ''' If the don't-ask flag is set, closes the dialog as if Open had been clicked. Otherwise the
    ''' dialog stays open for the user.
    ''' </summary>
    Private Sub AutoOpenFileProcess()
        Try
            If Me.InvokeRequired Then
                ' Calls itself again on the UI thread and then exits, so the body runs only once
                ' and only on the UI thread.
                Me.Invoke(New MethodInvoker(AddressOf AutoOpenFileProcess))
                Exit Sub
            End If

            If bDontAskMeAgian Then

                OpenType = enumOpenType.open_file
                Me.DialogResult = Windows.Forms.DialogResult.OK

            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message & ", " & GetErrorLineNumber(ex))

        End Try
    End Sub

    ''' <summary>
    ''' Updates the bar and the label on each progress report.
    ''' </summary>
    Private Sub oWebClient_DownloadProgressChanged(sender As Object, e As System.Net.DownloadProgressChangedEventArgs) Handles oWebClient.DownloadProgressChanged
        Try
            SetProgressBar(e.ProgressPercentage)
            ' An integer percentage of 42 is shown as "Downloading 42.00%".
            SetControlText(lblPercent, "Downloading " & CDbl(e.ProgressPercentage).ToString("#,##0.00") & "%")

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message & ", " & GetErrorLineNumber(ex))

        End Try
    End Sub

    ''' <summary>
    ''' Records the open-file choice and closes the dialog with OK.
    ''' </summary>
    Private Sub btnOpen_Click(sender As Object, e As EventArgs) Handles btnOpen.Click
        Try


            OpenType = enumOpenType.open_file
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message & ", " & GetErrorLineNumber(ex))

        End Try
    End Sub

    Private Sub btnOpenFolder_Click(sender As Object, e As EventArgs) Handles btnOpenFolder.Click
        Try
            ' Passing a folder path to Process.Start opens it in the Windows shell.
            System.Diagnostics.Process.Start(strFolderPath)

            OpenType = enumOpenType.open_folder

            Me.DialogResult = Windows.Forms.DialogResult.OK

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message & ", " & GetErrorLineNumber(ex))

        End Try
    End Sub

    ''' <summary>
    ''' Set by StartDownloadFile and opened by btnOpenFolder_Click.
    ''' </summary>
    Private strFolderPath As String = ""

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Public results that can be read after the dialog returns: the target path, whether the file
    ''' is present, and which open action was chosen.
    ''' </summary>
    Public strFilePath As String = ""
    Public bDownloadSuccess As Boolean = False
    Public OpenType As enumOpenType = enumOpenType.none
    ''' <summary>
    ''' none means no open action was taken; the other two values match the Open and Open Folder
    ''' buttons.
    ''' </summary>
    Public Enum enumOpenType As Integer
        none = 0
        open_file = 1
        open_folder = 2
    End Enum

    ''' <summary>
    ''' Copies whatever lblFrom shows to the clipboard, including the placeholder text from
    ''' SetDefaultValue if SetDescription has not run yet. Empty text does nothing.
    ''' </summary>
    Private Sub lblFrom_Click(sender As Object, e As EventArgs) Handles lblFrom.Click
        Dim strPath As String = ""
        Try
            strPath = DirectCast(sender, Label).Text
            strPath = strPath.Trim()
            If strPath <> "" Then
                My.Computer.Clipboard.SetText(strPath)

                MsgBox("Copy link successfuly : " & vbNewLine & vbNewLine & strPath, MsgBoxStyle.Information, "Information")
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Public input assigned from outside the form. After ReplaceSpecialChar it becomes the base of
    ''' the saved file name.
    ''' </summary>
    Public strSymbol As String = ""
    ''' <summary>
    ''' Extension found by SetDescription; "" when the last segment has no dot.
    ''' </summary>
    Private strExtension As String = ""

    ''' <summary>
    ''' When True, a successful download closes the dialog automatically through
    ''' AutoOpenFileProcess.
    ''' </summary>
    Private bDontAskMeAgian As Boolean = False
    ''' <summary>
    ''' Reads the flag from DontAskMeAgian.txt in a FundFactSheet folder under
    ''' MainConfig.LocalSecurityProtocolPath, creating the folders if they are missing. An empty
    ''' path or a missing file leaves the flag False.
    ''' </summary>
    Private Sub InitialDontAskMeAgian()

        Dim strPath As String = MainConfig.LocalSecurityProtocolPath

        Try
            bDontAskMeAgian = False

            If strPath Is Nothing Then
                strPath = ""
            End If
            strPath = strPath.Trim()

            If strPath <> "" Then


                If Dir(strPath, FileAttribute.Directory) = "" Then
                    My.Computer.FileSystem.CreateDirectory(strPath)
                End If

                strPath = System.IO.Path.Combine(strPath, "FundFactSheet")
                If Dir(strPath, FileAttribute.Directory) = "" Then
                    My.Computer.FileSystem.CreateDirectory(strPath)
                End If

                strPath = System.IO.Path.Combine(strPath, "DontAskMeAgian.txt")

                If Dir(strPath, FileAttribute.Normal) <> "" Then
                    Dim strValue As String = ""
                    strValue = My.Computer.FileSystem.ReadAllText(strPath)

                    If strValue Is Nothing Then
                        strValue = ""
                    End If

                    strValue = strValue.Trim()

                    If strValue <> "" Then
                        ' After trimming, the comparison ignores case, so "TRUE" and "True" both
                        ' count. Any other content counts as false.
                        If strValue.ToLower() = "true" Then
                            bDontAskMeAgian = True
                        End If
                    End If

                End If

            End If

            ' If this changes the box, chkDontAsk_CheckedChanged runs and writes the same value
            ' back to the file.
            chkDontAsk.Checked = bDontAskMeAgian


        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message & ", " & GetErrorLineNumber(ex))

        End Try
    End Sub

    ''' <summary>
    ''' Saves the box state to the same file that InitialDontAskMeAgian reads. When the configured
    ''' path is empty, neither the file nor the in-memory flag changes.
    ''' </summary>
    Private Sub chkDontAsk_CheckedChanged(sender As Object, e As EventArgs) Handles chkDontAsk.CheckedChanged

        Dim strPath As String = MainConfig.LocalSecurityProtocolPath
        Dim strValue As String = "false"

        Try
            If strPath Is Nothing Then
                strPath = ""
            End If
            strPath = strPath.Trim()

            If strPath <> "" Then


                If Dir(strPath, FileAttribute.Directory) = "" Then
                    My.Computer.FileSystem.CreateDirectory(strPath)
                End If

                strPath = System.IO.Path.Combine(strPath, "FundFactSheet")
                If Dir(strPath, FileAttribute.Directory) = "" Then
                    My.Computer.FileSystem.CreateDirectory(strPath)
                End If

                strPath = System.IO.Path.Combine(strPath, "DontAskMeAgian.txt")

                bDontAskMeAgian = False

                If chkDontAsk.Checked Then
                    strValue = "true"
                    bDontAskMeAgian = True
                End If

                ' The append argument is False, so the file is overwritten with exactly "true" or
                ' "false".
                My.Computer.FileSystem.WriteAllText(strPath, strValue, False)

            End If


        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message & ", " & GetErrorLineNumber(ex))


        End Try

    End Sub

End Class
