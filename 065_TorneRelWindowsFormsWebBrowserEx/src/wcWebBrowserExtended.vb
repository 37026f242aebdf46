Imports System.ComponentModel
Imports System.Runtime
Imports System.Security
Imports System.Security.Permissions
Imports System.Windows.Forms

''' <summary>
''' Under code access security, the FullTrust demand makes every caller in the stack hold full trust
''' before the control's members can run.
''' </summary>
<PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
Public Class wcWebBrowserExtended
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Exposes the top tool strip so a host can add items or hide it; Navigate also hides it
    ''' through this property when given a drive path.
    ''' </summary>
    Public ReadOnly Property ToolStripBrowser() As ToolStrip
        Get
            Return Me.tsTopMenu
        End Get
    End Property
    Public ReadOnly Property StatusStripBrowser() As StatusStrip
        Get
            Return Me.statusStrip1
        End Get
    End Property

    Private Sub saveAsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles saveAsToolStripMenuItem.Click

        Me.WebBrowser1.ShowSaveAsDialog()

    End Sub
    Private Sub pageSetupToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pageSetupToolStripMenuItem.Click
        Me.WebBrowser1.ShowPageSetupDialog()
    End Sub
    Private Sub printToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles printToolStripMenuItem.Click
        Me.WebBrowser1.ShowPrintDialog()
    End Sub
    Private Sub printPreviewToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles printPreviewToolStripMenuItem.Click
        Me.WebBrowser1.ShowPrintPreviewDialog()
    End Sub
    Private Sub propertiesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles propertiesToolStripMenuItem.Click
        Me.WebBrowser1.ShowPropertiesDialog()
    End Sub
    ''' <summary>
    ''' Only Enter triggers navigation, so typing in the address box does nothing until the user
    ''' confirms.
    ''' </summary>
    Private Sub ToolStripComboBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripComboBox1.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            Call Navigate(Me.ToolStripComboBox1.Text)

        End If
    End Sub
    ''' <summary>
    ''' goButton.Click is also handled by statusStrip1_ItemClicked, so one click both navigates and
    ''' raises ObjClick.
    ''' </summary>
    Private Sub goButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles goButton.Click
        Call Navigate(Me.ToolStripComboBox1.Text)
    End Sub
    ''' <summary>
    ''' Runs the text through the page's own eval, but only once the document has fully loaded;
    ''' otherwise the call does nothing. A null script becomes an empty string, and every exception
    ''' is swallowed, so the caller never learns whether the script ran.
    ''' </summary>
    Public Sub ExcuteJavaScript(ByVal strScript As String)
        Try
            If strScript Is Nothing Then strScript = ""
            strScript = strScript.Trim

            If WebBrowser1.ReadyState = WebBrowserReadyState.Complete Then
                If Not WebBrowser1.Document Is Nothing Then
                    WebBrowser1.Document.InvokeScript("eval", New Object() {strScript})
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    Public Sub Navigate(ByVal address As String)
        Try
            If String.IsNullOrEmpty(address) Then Return
            If address.Equals("about:blank") Then Return
            ' Substring(1, 2) needs at least three characters. A shorter address throws here, is
            ' reported as "Navigate 1", and still reaches the second block unprefixed.
            If address.Substring(1, 2) = ":\" Then
                Me.ToolStripBrowser.Visible = False
            End If


            If address.Substring(1, 2) <> ":\" Then
                If Not address.StartsWith("http://") AndAlso _
                   Not address.StartsWith("https://") Then
                    address = "http://" & address
                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Navigate 1 ", ex.Message)
        End Try

        ' Passing Nothing for the target frame and post data makes this a GET request in the
        ' current window, carrying strWebBrowserHeader as extra headers. Only UriFormatException
        ' is reported; any other exception propagates to the caller.
        Try
            WebBrowser1.ScriptErrorsSuppressed = True
            WebBrowser1.Navigate(address, Nothing, Nothing, strWebBrowserHeader)
            Me.ToolStripComboBox1.Text = address
            ' Url keeps the address as normalized here. Back, forward, home and redirects never
            ' update it, so it can differ from the browser's actual location.
            Me.Url = address
            ' The Contains checks keep the history list and the autocomplete source free of
            ' duplicates.
            If Not Me.ToolStripComboBox1.Items.Contains(address) Then
                Me.ToolStripComboBox1.Items.Add(address)
            End If

            If Not Me.ToolStripComboBox1.AutoCompleteCustomSource.Contains(address) Then
                Me.ToolStripComboBox1.AutoCompleteCustomSource.Add(address)
            End If
        Catch ex As System.UriFormatException
            RaiseEvent SendErrorMsg("Navigate 2 Browser ", ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' ItemChanged reports the stored Url property, not the loaded document's address, together
    ''' with the document title.
    ''' </summary>
    Private Sub webBrowser1_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        Try
            RaiseEvent ItemChanged(Me.Url, WebBrowser1.Document.Title)

            WebBrowser1.ScriptErrorsSuppressed = True

        Catch ex As System.UriFormatException

            RaiseEvent SendErrorMsg("webBrowser1_DocumentCompleted 2 Browser ", ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Routes page-level click, mouse, focus and context-menu events to DocumentClicked, which
    ''' raises Activated. Each call adds another subscription, so calling it twice on the same
    ''' document raises Activated twice per event. If Body is Nothing, the handlers added before the
    ''' failure stay attached and the error goes out through SendErrorMsg.
    ''' </summary>
    Public Sub AddEventClick()
        Try
            If WebBrowser1 IsNot Nothing Then
                If Not WebBrowser1.Document Is Nothing Then
                    AddHandler WebBrowser1.Document.Click, AddressOf DocumentClicked
                    AddHandler WebBrowser1.Document.Body.Click, AddressOf DocumentClicked
                    AddHandler WebBrowser1.Document.Body.MouseUp, AddressOf DocumentClicked
                    AddHandler WebBrowser1.Document.Body.MouseDown, AddressOf DocumentClicked
                    AddHandler WebBrowser1.Document.Body.GotFocus, AddressOf DocumentClicked
                    AddHandler WebBrowser1.Document.Body.Focusing, AddressOf DocumentClicked
                    AddHandler WebBrowser1.Document.ContextMenuShowing, AddressOf DocumentClicked
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("AddEventClick ", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Replaces whatever text Navigate typed into the combo with the browser's real absolute URI,
    ''' so redirects and back/forward moves show the actual location. Script_Error is attached to
    ''' the new window here without first being removed.
    ''' </summary>
    Private Sub webBrowser1_Navigated(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles WebBrowser1.Navigated
        Try
            Me.ToolStripComboBox1.Text = WebBrowser1.Url.AbsoluteUri

            If Not sender Is Nothing Then
                If Not CType(sender, WebBrowser).Document Is Nothing Then
                    If Not CType(sender, WebBrowser).Document.Window Is Nothing Then
                        AddHandler CType(sender, WebBrowser).Document.Window.Error, AddressOf Script_Error
                    End If

                End If
            End If
        Catch ex As System.UriFormatException
            RaiseEvent SendErrorMsg("webBrowser1_Navigated 1 Smart Browser ", ex.Message)
        End Try

    End Sub

    Private Sub backButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles backButton.Click
        WebBrowser1.ScriptErrorsSuppressed = True
        Me.WebBrowser1.GoBack()
    End Sub

    ''' <summary>
    ''' Keeps the back button's enabled state in step with the browser history; forward is handled
    ''' the same way below.
    ''' </summary>
    Private Sub webBrowser1_CanGoBackChanged(ByVal sender As Object, ByVal e As EventArgs) Handles WebBrowser1.CanGoBackChanged
        Me.backButton.Enabled = Me.WebBrowser1.CanGoBack
    End Sub

    Private Sub forwardButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles forwardButton.Click
        Try
            WebBrowser1.ScriptErrorsSuppressed = True
            Me.WebBrowser1.GoForward()
        Catch ex As System.UriFormatException
            RaiseEvent SendErrorMsg("forwardButton_Click  Smart Browser ", ex.Message)
        End Try

    End Sub

    Private Sub webBrowser1_CanGoForwardChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebBrowser1.CanGoForwardChanged
        Try
            Me.forwardButton.Enabled = Me.WebBrowser1.CanGoForward
        Catch ex As System.UriFormatException

            RaiseEvent SendErrorMsg("webBrowser1_CanGoForwardChanged  Smart Browser ", ex.Message)

        End Try

    End Sub

    Private Sub stopButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles stopButton.Click
        Try
            Me.WebBrowser1.Stop()
        Catch ex As System.UriFormatException

            RaiseEvent SendErrorMsg("stopButton_Click  Smart Browser ", ex.Message)

        End Try


    End Sub

    Private Sub refreshButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles refreshButton.Click
        Try
            ' When Url is Nothing, the comparison throws; the exception is caught and reported
            ' rather than refreshing.
            If Not WebBrowser1.Url.Equals("about:blank") Then
                WebBrowser1.ScriptErrorsSuppressed = True
                Me.WebBrowser1.Refresh()
            End If
        Catch ex As System.Exception
            RaiseEvent SendErrorMsg("refreshButton_Click", ex.Message)
        End Try

    End Sub

    Private Sub homeButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles homeButton.Click
        WebBrowser1.ScriptErrorsSuppressed = True
        Me.WebBrowser1.GoHome()
    End Sub

    Private Sub printButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles printButton.Click
        Me.WebBrowser1.Print()
    End Sub

    Private Sub webBrowser1_StatusTextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles WebBrowser1.StatusTextChanged
        Me.toolStripStatusLabel1.Text = Me.WebBrowser1.StatusText
    End Sub


    Private Sub webBrowser1_DocumentTitleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles WebBrowser1.DocumentTitleChanged
        RaiseEvent TitleDocChanged(Me.WebBrowser1.DocumentTitle)
    End Sub

    ''' <summary>
    ''' Raised from DocumentClicked for any page event wired by AddEventClick.
    ''' </summary>
    Public Event Activated()

    Public Event ItemChanged(ByVal Url As String, ByVal Title As String)
    Public Event TitleDocChanged(ByVal Str As String)
    Public Event NewWindow(ByVal Url As String, ByVal UrlContext As String)

    ''' <summary>
    ''' Raised for clicks on the toolbar buttons, the address box, the status strip and some menu
    ''' items, all routed through statusStrip1_ItemClicked.
    ''' </summary>
    Public Event ObjClick()
    Public Event WantToClose()
    ''' <summary>
    ''' SubName labels the routine that failed and ErrorMsg carries the exception message. Handlers
    ''' report through this event instead of letting those exceptions escape.
    ''' </summary>
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)


    Private m_Url As String
    Public Property Url() As String
        Get
            Return m_Url
        End Get
        Set(ByVal value As String)
            ' Assigns only when the value differs; the setter raises no event in either case.
            If m_Url <> value Then
                m_Url = value

            End If

        End Set
    End Property

    Private CurrentSize As Double
    Private CurrentSizing As Double

    ''' <summary>
    ''' Marks the new-window request cancelled, then hands its Url and UrlContext to the host
    ''' through NewWindow.
    ''' </summary>
    Private Sub webBrowser1_NewWindowExtended(ByVal sender As Object, ByVal e As clsWebBrowserNewWindow) Handles WebBrowser1.NewWindowExtended
        e.Cancel = True
        RaiseEvent NewWindow(e.Url, e.UrlContext)

    End Sub

    Private Sub statusStrip1_ItemClicked(ByVal sender As Object, ByVal e As EventArgs) Handles _
                                        statusStrip1.Click,
                                        propertiesToolStripMenuItem.Click,
                                        ToolStripComboBox1.Click,
                                        goButton.Click,
                                        tsTopMenu.Click,
                                        stopButton.Click,
                                        refreshButton.Click,
                                        forwardButton.Click,
                                        homeButton.Click,
                                        printButton.Click,
                                        exitToolStripMenuItem.Click,
                                        backButton.Click

        RaiseEvent ObjClick()
    End Sub

    Private Sub DocumentClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.HtmlElementEventArgs)
        RaiseEvent Activated()
    End Sub

    ''' <summary>
    ''' Moving focus to the address box also triggers its GotFocus handler, which raises
    ''' UnRegisSpacebar.
    ''' </summary>
    Public Sub OnspaceBar()
        Try
            Me.ToolStripComboBox1.Focus()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Gives the address box the tool strip width left after the seven buttons and an 80-pixel
    ''' margin, never less than 300. For example, a 900-wide strip with seven 40-wide buttons gives
    ''' 900 - 280 - 80 = 540, while a 500-wide strip gives 140, which is raised to 300.
    ''' </summary>
    Private Sub ResizeComboBoxUrl()
        Try
            Dim MinWidth As Double = 300
            Dim WidthGap As Double = Me.tsTopMenu.Width - _
                                     Me.goButton.Width - _
                                     Me.backButton.Width - _
                                     Me.forwardButton.Width - _
                                     Me.stopButton.Width - _
                                     Me.refreshButton.Width - _
                                     Me.homeButton.Width - _
                                     Me.printButton.Width - 80

            If WidthGap < MinWidth Then
                WidthGap = MinWidth
            End If

            Me.ToolStripComboBox1.Width = CInt(WidthGap)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ResizeComboBoxUrl", ex.Message)
        End Try

    End Sub
    Private Sub webBrowser1_WBWantsToClose() Handles WebBrowser1.WBWantsToClose
        RaiseEvent WantToClose()
    End Sub

    ''' <summary>
    ''' Setting Handled stops the browser from showing its own script error prompt for the page.
    ''' </summary>
    Private Sub Script_Error(ByVal sender As Object, ByVal e As HtmlElementErrorEventArgs)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Attaches Script_Error to the window present when navigation starts, so errors raised before
    ''' Navigated fires are also caught.
    ''' </summary>
    Private Sub webBrowser1_NavigatingExtended(ByVal sender As System.Object, ByVal e As clsWebBrowserNavigator) Handles WebBrowser1.NavigatingExtended
        If Not sender Is Nothing Then
            If Not CType(sender, WebBrowser).Document Is Nothing Then
                If Not CType(sender, WebBrowser).Document.Window Is Nothing Then
                    AddHandler CType(sender, WebBrowser).Document.Window.Error, AddressOf Script_Error
                End If

            End If
        End If
    End Sub

    Private Sub webBrowser1_ProgressChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserProgressChangedEventArgs) Handles WebBrowser1.ProgressChanged
        If Not sender Is Nothing Then
            If Not CType(sender, WebBrowser).Document Is Nothing Then
                If Not CType(sender, WebBrowser).Document.Window Is Nothing Then
                    ' ProgressChanged fires many times per load, so the Script_Error handler is
                    ' detached before it is attached again to the current window.
                    RemoveHandler CType(sender, WebBrowser).Document.Window.Error, AddressOf Script_Error
                    AddHandler CType(sender, WebBrowser).Document.Window.Error, AddressOf Script_Error
                End If

            End If
        End If
    End Sub

    Public Event UnRegisSpacebar()

    Public Event RegisSpacebar()

    ''' <summary>
    ''' The four focus handlers pair up: the address box gaining focus and the browser losing it
    ''' raise UnRegisSpacebar, while the reverse moves raise RegisSpacebar.
    ''' </summary>
    Private Sub ToolStripComboBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripComboBox1.GotFocus
        RaiseEvent UnRegisSpacebar()
    End Sub

    Private Sub ToolStripComboBox1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripComboBox1.LostFocus
        RaiseEvent RegisSpacebar()

    End Sub

    Private Sub webBrowser1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebBrowser1.LostFocus
        RaiseEvent UnRegisSpacebar()
    End Sub

    Private Sub webBrowser1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebBrowser1.GotFocus
        RaiseEvent RegisSpacebar()
    End Sub

    Private Sub wcWebBrowserExtended_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' Recomputes the address box width on every resize of the control.
    ''' </summary>
    Private Sub wcWebBrowserExtended_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Call ResizeComboBoxUrl()
    End Sub
End Class
