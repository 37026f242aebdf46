''' <summary>
''' Shows a trade line order terms-and-conditions page in an embedded browser as a modal dialog, and
''' returns the user's choice as its DialogResult. When the form is shown, it builds an absolute URL
''' from the configured terms address and the main web root, picks which buttons to show from
''' bDisplayAcceptTermsOnly, and navigates to the page. OK records acceptance through
''' SaveAcceptTradeLineOrderTermsAndConditions, and also through frmTradeLineOrderTransection when
''' that form exists, then returns OK. Cancel and Close both return Cancel. The browser handlers
''' swallow script errors, cancel new-window requests and copy the page title into the caption.
''' </summary>
Public Class frmAcceptTradeLineOrderTermsAndConditionsF

#Region "Global"
    ''' <summary>
    ''' True gives a read-only view with only Close. Set it to False before showing the form to ask
    ''' for acceptance with OK and Cancel, because it is read only in the Shown handler.
    ''' </summary>
    Public bDisplayAcceptTermsOnly As Boolean = True
#End Region

#Region "Control Events"
    Private Sub frmAcceptTradeLineOrderTermsAndConditionsF_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType().ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Runs after the form is first displayed, so the buttons and navigation are set up once per
    ''' showing. Any exception, including one from fetching the URL, is logged and leaves the
    ''' browser blank.
    ''' </summary>
    Private Sub frmAcceptTradeLineOrderTermsAndConditionsF_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim sUrl As String = ""
        Dim sCharone As String = ""
        Dim sChartwo As String = ""
        Try
            sUrl = GetTradeLineOrderTermsAndConditionsUrl()
            If bDisplayAcceptTermsOnly = True Then
                btnClose.Visible = True
                btnOK.Visible = False
                btnCancel.Visible = False
            Else
                btnClose.Visible = False
                btnOK.Visible = True
                btnCancel.Visible = True
            End If
            If InStr(sUrl.ToLower, "http://", CompareMethod.Text) <= 0 AndAlso InStr(sUrl.ToLower, "https://", CompareMethod.Text) <= 0 Then
                sCharone = Trim(sUrl.Substring(0, 1))
                sChartwo = Trim(MainConfig.MainWeb.Substring((MainConfig.MainWeb.Length - 1), 1))
                ' Joins base and path with exactly one slash. For example, base "root" and "terms"
                ' gives "root/terms", while "root/" and "/terms" drops the base's trailing slash
                ' to give "root/terms". A single slash on either side is kept as it is.
                If sCharone <> "/" AndAlso sChartwo <> "/" Then
                    sUrl = MainConfig.MainWeb & "/" & sUrl
                ElseIf sCharone <> "/" AndAlso sChartwo = "/" Then
                    sUrl = MainConfig.MainWeb & sUrl
                ElseIf sCharone = "/" AndAlso sChartwo <> "/" Then
                    sUrl = MainConfig.MainWeb & sUrl
                ElseIf sChartwo = "/" AndAlso sCharone = "/" Then
                    sUrl = Trim(MainConfig.MainWeb.Substring(0, (MainConfig.MainWeb.Length - 1))) & sUrl
                Else
                    sUrl = MainConfig.MainWeb & "/" & sUrl
                End If
            End If
            ' Navigates with no target frame and no post data, sending strWebBrowserHeader as
            ' extra headers.
            oWebBrowser.Navigate(CheckMergeDomainBackslash(sUrl), Nothing, Nothing, strWebBrowserHeader)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType().ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

#Region "Function and Subroutine"

    Public Sub New()
        InitializeComponent()
    End Sub
#End Region

#Region "Button Event"
    ''' <summary>
    ''' Acceptance is saved before DialogResult is set, so if either save throws, the error is
    ''' logged and the dialog stays open instead of returning OK. SaveUserAcceptTermsAndConditions
    ''' receives Nothing as its argument.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            'User did accept terms and condition
            Call SaveAcceptTradeLineOrderTermsAndConditions()

            'Save user terms and condition in gobal parameter
            If frmTradeLineOrderTransection IsNot Nothing Then
                Call frmTradeLineOrderTransection.SaveUserAcceptTermsAndConditions(Nothing)
            End If

            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType().ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType().ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

#Region "Browser Event"
    ''' <summary>
    ''' Cancelling stops the page from opening a separate browser window. The requested URL is
    ''' handed to DetectOpenLinkUrl instead.
    ''' </summary>
    Private Sub WebBrowserBanner_NewWindowExtended(ByVal sender As Object, ByVal e As clsWebBrowserNewWindow) Handles oWebBrowser.NewWindowExtended
        Try
            e.Cancel = True
            DetectOpenLinkUrl(e.Url)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType().ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub WebBrowserNews_ProgressChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserProgressChangedEventArgs) Handles oWebBrowser.ProgressChanged
        Try
            If sender IsNot Nothing AndAlso DirectCast(sender, clsExtendedWebBrowser).Document IsNot Nothing AndAlso DirectCast(sender, clsExtendedWebBrowser).Document.Window IsNot Nothing Then
                ' This runs on every progress step, so the handler is detached before it is
                ' attached again; each call only sets Handled again.
                RemoveHandler DirectCast(sender, clsExtendedWebBrowser).Document.Window.Error, AddressOf Script_Error
                AddHandler DirectCast(sender, clsExtendedWebBrowser).Document.Window.Error, AddressOf Script_Error
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType().ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Marking the error as handled stops the browser from reporting the script error to the user.
    ''' </summary>
    Private Sub Script_Error(ByVal sender As Object, ByVal e As System.Windows.Forms.HtmlElementErrorEventArgs)
        Try
            e.Handled = True
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType().ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Attaches the same script-error handler after each navigation, alongside the ProgressChanged
    ''' and NavigatingExtended handlers, so errors are swallowed at every stage of a load.
    ''' </summary>
    Private Sub WebBrowserNews_Navigated(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles oWebBrowser.Navigated
        Try
            If sender IsNot Nothing AndAlso DirectCast(sender, clsExtendedWebBrowser).Document IsNot Nothing AndAlso DirectCast(sender, clsExtendedWebBrowser).Document.Window IsNot Nothing Then
                AddHandler DirectCast(sender, clsExtendedWebBrowser).Document.Window.Error, AddressOf Script_Error
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType().ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Runs before the new page loads, so the window it attaches to belongs to the document that is
    ''' still current.
    ''' </summary>
    Private Sub WebBrowserNews_NavigatingExtended(ByVal sender As Object, ByVal e As clsWebBrowserNavigator) Handles oWebBrowser.NavigatingExtended
        Try
            If sender IsNot Nothing AndAlso DirectCast(sender, clsExtendedWebBrowser).Document IsNot Nothing AndAlso DirectCast(sender, clsExtendedWebBrowser).Document.Window IsNot Nothing Then
                AddHandler DirectCast(sender, clsExtendedWebBrowser).Document.Window.Error, AddressOf Script_Error
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType().ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub WebBrowserNews_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles oWebBrowser.DocumentCompleted
        Try
            ' Also turns off the browser's own script error dialogs once a document finishes
            ' loading. If the page has a title, it then becomes the form caption.
            oWebBrowser.ScriptErrorsSuppressed = True
            If oWebBrowser.Document IsNot Nothing AndAlso oWebBrowser.Document.Title IsNot Nothing Then
                Me.Text = oWebBrowser.Document.Title
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType().ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Returns Cancel, the same result as btnCancel, so a caller in display-only mode never sees
    ''' OK. Unlike the other handlers, it has no logging wrapper.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
End Class
