' More members of the main window that its parts and dialogs call and that no part declared:
' the template tabs and their menu, the web views of the start, restarting, buying a package.

Partial Public Class mdiPortal

#Region "Template tabs"

    ''' <summary>The template tabs' menu: close this template, close all, close all but this, reset.</summary>
    Private Sub CreateContextMenuTemplateBar()
        ContextMenutemplateBar.Items.Clear()
        ContextMenutemplateBar.Items.Add(My.Resources.resContextMenu.TEXT_MENU_CLOSE_TEMPLATE, Nothing, Sub() TemplateList.DeleteTemplateByName(TemplateList.ActiveTemplate.Name))
        ContextMenutemplateBar.Items.Add(My.Resources.resContextMenu.TEXT_MENU_CLOSE_ALL_BUT_THIS_TEMPLATE, Nothing, Sub() CloseTemplates(TemplateList.ActiveTemplate.Name))
        ContextMenutemplateBar.Items.Add(My.Resources.resContextMenu.TEXT_MENU_CLOSE_ALL_TEMPLATE, Nothing, Sub() CloseTemplates(Nothing))
        ContextMenutemplateBar.Items.Add(My.Resources.resContextMenu.TEXT_MENU_RESET_TEMPLATE, Nothing, Sub() TemplateList.ResetTemplateNew()).Name = "Reset"
    End Sub

    ''' <summary>Closes the open templates but the one named (Nothing: all).</summary>
    Private Sub CloseTemplates(ByVal strKeep As String)
        For Each oTemplate As Template In TemplateList.Templates.ToArray()
            If oTemplate.Name <> strKeep Then TemplateList.DeleteTemplateByName(oTemplate.Name)
        Next
    End Sub

    ''' <summary>Only a standard template can be reset to the portal's layout.</summary>
    Public Sub CheckForDisableContextMenuDelete(ByVal strTemplateName As String)
        If ContextMenutemplateBar.Items.ContainsKey("Reset") Then ContextMenutemplateBar.Items("Reset").Enabled = IsStandardTemplate(strTemplateName)
    End Sub

    ''' <summary>
    ''' A new, empty template in its own tab (the quick bar's New, or the last tab closed): "_Blank",
    ''' the name whose save asks for a real one (SaveTemplateProcess, QuickSaveAs_Click); one more
    ''' while it is open is numbered. The windows of the template before are hidden, as a tab switch
    ''' hides them (TemplateList.LoadTemplate).
    ''' </summary>
    Public Sub CreateBlankTemplate()
        Dim strName As String = "_Blank"
        Dim intNumber As Integer = 1
        While TemplateList.ContainName(strName)
            intNumber += 1
            strName = "Template" & intNumber
        End While
        TemplateList.CloseAllForms()
        Dim oTemplate As New Template
        oTemplate.Name = strName
        TemplateList.Templates.Add(oTemplate)
        TemplateList.ActiveTemplate = oTemplate
        CreateTabControl(oTemplate.Name, oTemplate)
    End Sub

#End Region

#Region "Web views of the start"

    ''' <summary>Adds a parameter to a configuration page's URL.</summary>
    Private Function AppendConfigUrl(ByVal strUrl As String, ByVal strParam As String) As String
        Return strUrl & If(strUrl.Contains("?"), "&", "?") & strParam
    End Function

    Private Sub NavigateWebBrowserMainConfigNew(ByVal strUrl As String, ByVal bIsConfig As Boolean)
        bIsNavigateWebBrowserMainConfigNew = True
        oWebBrowserMainConfigNew.Navigate(strUrl)
    End Sub

    ''' <summary>The stamp page (session of a user without a web session id) in its own web view.</summary>
    Private Sub NavigateWebBrowserMain2New(ByVal strUrl As String, ByVal bIsConfig As Boolean)
        If oWebBrowserMainNew2 Is Nothing Then oWebBrowserMainNew2 = New efinTools.Utillities.WebBrowser.ucWebBrowserWebView2
        bIsNavigateWebBrowserMainNew2 = True
        AddHandler oWebBrowserMainNew2.NavigationCompleted, AddressOf oWebBrowserMainNew2_NavigationCompleted
        oWebBrowserMainNew2.Navigate(strUrl)
    End Sub

    ''' <summary>The theme's background behind the web views.</summary>
    Private Sub SetPanelBackColorWebBrowser()
        pnlWebBrowserMainConfig.BackColor = MainColor.MdiBackgroundColor
        pnlWebBrowserMain2.BackColor = MainColor.MdiBackgroundColor
        pnlWebBrowserStampSession.BackColor = MainColor.MdiBackgroundColor
    End Sub

#End Region

#Region "Restart and packages"

    ''' <summary>Applies the general settings (bars, full screen ...) on the UI thread.</summary>
    Public Sub SetGeneralConfig()
        If Me.InvokeRequired Then
            Me.Invoke(New SetGeneralConfigHandler(AddressOf SetGeneralConfigProcess))
        Else
            SetGeneralConfigProcess()
        End If
    End Sub


    ''' <summary>Work offline: real-time data is dropped while set (File > Work Offline, restarting), and the status button says so.</summary>
    Public Sub SetWorkStatus(ByVal bOffline As Boolean)
        MainVar.WorkOfflineStatus = bOffline
        UpdateRealtimeColor(If(bOffline OrElse IpportsMain Is Nothing OrElse Not IpportsMain.Ipports.Connected, Color.Red, ColorTranslator.FromHtml(My.Resources.resConnection.COLOR_CONNECTED)))
    End Sub

    ''' <summary>The countdown of frmRestartApplicationF asks to restart the program.</summary>
    Public Sub RequestRestartApplication()
        Using frm As New frmRestartApplicationF
            frm.ShowDialog()
        End Using
    End Sub

    Public Sub RequestRestartApplicationFromWebBrowser()
        RequestRestartApplication()
    End Sub

    Public Sub RestartApplicationProcess()
        bIsRestartApplication = True
        Application.Restart()
    End Sub

    ''' <summary>The package page (frmBuyPackageF) at the given address, once at a time.</summary>
    Private Sub RequestBuyPackage(ByVal strUrl As String)
        If bIsDisplayFormBuyPackage Then Exit Sub
        bIsDisplayFormBuyPackage = True
        Try
            Using frm As New frmBuyPackageF
                If strUrl <> "" Then frm.strDefaultUrl = strUrl
                frm.ShowDialog()
            End Using
        Finally
            bIsDisplayFormBuyPackage = False
        End Try
    End Sub

    ''' <summary>The "click here" of the expiry reminder and the Buy Package menu open the package page.</summary>
    Public Sub ClickedUrlRemindUserExpired(ByVal strUrl As String)
        RequestBuyPackage(strUrl)
    End Sub

#End Region

End Class
