' Fetches one news article page over HTTPS, rewrites its markup and relative links against the
' site root, saves it as two local HTML files and shows one of them in an embedded web view.
' LoadNewsID marshals to the UI thread, builds the URL in InitialNewsBcsUrl, shows or hides the
' style controls, and starts Https1.Get; the OnEndTransfer handler then rewrites, saves and
' navigates. mainWeb and mainWeb2 are filled by the Load handler and used by both steps, so URLs
' built before Load has run lack the site root. m_PathFile carries the current URL from request to
' completion and is cleared afterwards. Because closing only hides the form, one instance and its
' cached settings serve many articles.
Imports nsoftware.IPWorksSSL
Imports System.IO

Imports System.Threading
Imports System.Drawing.Printing

Imports System.Runtime.InteropServices
Imports efinTools.Utillities.WebBrowser
Public Class frmReadNewsDetailBCS
    Public LinkNewsBanner As String = "N"

    ''' <summary>
    ''' Latest rewritten page text. It is also shown raw as document text when the save-and-navigate
    ''' step fails.
    ''' </summary>
    Dim strNews As String = ""
    ''' <summary>
    ''' Site root taken from MainConfig.MainWeb with its last character dropped, so a root ending in
    ''' "/" can be joined as mainWeb &amp; "/news/".
    ''' </summary>
    Dim mainWeb As String = ""
    ''' <summary>
    ''' Same root with every "/" turned into "\", used to rebase backslash-style "\news\" paths
    ''' found in the page.
    ''' </summary>
    Dim mainWeb2 As String = ""
    ''' <summary>
    ''' Together with _bCanRead, read only by the Shown handler, which rebuilds the URL from them
    ''' for the debug label.
    ''' </summary>
    Public _strNewsId As String = ""
    Public _bCanRead As Boolean = False

    ''' <summary>
    ''' Created lazily by InitialWebBrowser; it stays Nothing until the Load handler runs.
    ''' </summary>
    Friend WithEvents webBrowserNewsDetail As ucWebBrowserWebView2
    ''' <summary>
    ''' Guards SettingOption so the font list and colour buttons are filled once per instance; the
    ''' hidden form keeps it across articles.
    ''' </summary>
    Dim doSetOptioned As Boolean = False

    ''' <summary>
    ''' Set by InitialNewsBcsUrl when the article id contains "B". When it is True,
    ''' setControlPpoperties hides every style, zoom and print control.
    ''' </summary>
    Public isBCS As Boolean = False

    ''' <summary>
    ''' URL of the current request, kept from LoadNewsIDProcess until OnEndTransfer clears it.
    ''' </summary>
    Private m_PathFile As String = ""
    ''' <summary>
    ''' Cache for the URL shown when reading is not allowed. It is looked up from permissions only
    ''' while this is still empty.
    ''' </summary>
    Private strNotAllowReadNewsUrl As String = ""
    ''' <summary>
    ''' strReplace and strReplace2 are removed from the page outright, dropping an inline close
    ''' button and an onload handler that the embedded view does not need.
    ''' </summary>
    Dim strReplace As String = "<input type='submit' name='bclose' tabindex='1' value=' Close ' onclick='javascript: parent.window.close();'>"
    Dim strReplace2 As String = "onload='setf();'"
    ''' <summary>
    ''' strReplace3 to strReplace8 are relative paths that OnEndTransfer rebases onto mainWeb or
    ''' mainWeb2 ("..\.." is simply removed).
    ''' </summary>
    Dim strReplace3 As String = "\news\"
    Dim strReplace4 As String = "/news/"
    Dim strReplace5 As String = "..\.."
    Dim strReplace6 As String = "/LiveEfin/live_live.aspx"
    Dim strReplace7 As String = "/radio_efin/radio_howto.aspx"
    Dim strReplace8 As String = "/LiveEfin/re_live.aspx"

    ''' <summary>
    ''' Image file name from the News permission. When non-empty, the image is placed at the top of
    ''' the print copy and downloaded if it is missing locally.
    ''' </summary>
    Dim NameHeaderPicture As String = ""

    Private Sub frmReadNews_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' A user's close is cancelled and the form only hides. ButtonClose and the browser key
            ' handler therefore never dispose it, and the next LoadNewsID reuses this instance
            ' with its browser and cached settings.
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                Me.Visible = False
                Me.ProgressBar1.Visible = False
                Me.LabelLoading.Visible = False
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Creates the view only once and docks it into Panel1, so repeated calls are harmless.
    ''' </summary>
    Private Sub InitialWebBrowser()
        Try
            If webBrowserNewsDetail Is Nothing Then
                webBrowserNewsDetail = New ucWebBrowserWebView2
                With webBrowserNewsDetail
                    .Dock = DockStyle.Fill
                    .ShowToolStrip = False
                    .AllowPreviewKeyDown = True
                    Panel1.Controls.Add(webBrowserNewsDetail)
                End With
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#Region "Common control methodsd"

    Private Delegate Sub SetControlTextHandler(ByVal oitem As Object, ByVal strRet As String)
    ''' <summary>
    ''' Sets a control's text from any thread. A Nothing control is ignored and Nothing text becomes
    ''' "". Invoke is synchronous, so the text is set before this returns.
    ''' </summary>
    Public Sub SetControlText(ByVal oitem As Object, ByVal strRet As String)
        Try
            If oitem Is Nothing Then
                Exit Sub
            End If
            If strRet Is Nothing Then
                strRet = ""
            End If
            If Me.InvokeRequired Then
                Dim d As New SetControlTextHandler(AddressOf SetControlTextProcess)
                Me.Invoke(d, New Object() {oitem, strRet})
            Else
                SetControlTextProcess(oitem, strRet)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' Only the listed control types are handled; any other type is ignored without an error.
    ''' </summary>
    Private Sub SetControlTextProcess(ByVal oitem As Object, ByVal strRet As String)
        Try
            If TypeOf oitem Is System.Windows.Forms.Label Then
                CType(oitem, System.Windows.Forms.Label).Text = strRet
            ElseIf TypeOf oitem Is System.Windows.Forms.ToolStripStatusLabel Then
                CType(oitem, System.Windows.Forms.ToolStripStatusLabel).Text = strRet
            ElseIf TypeOf oitem Is System.Windows.Forms.Form Then
                CType(oitem, System.Windows.Forms.Form).Text = strRet
            ElseIf TypeOf oitem Is System.Windows.Forms.ToolStripLabel Then
                CType(oitem, System.Windows.Forms.ToolStripLabel).Text = strRet
            ElseIf TypeOf oitem Is System.Windows.Forms.TabPage Then
                CType(oitem, System.Windows.Forms.TabPage).Text = strRet
            ElseIf TypeOf oitem Is System.Windows.Forms.Button Then
                CType(oitem, System.Windows.Forms.Button).Text = strRet
            ElseIf TypeOf oitem Is System.Windows.Forms.TextBox Then
                CType(oitem, System.Windows.Forms.TextBox).Text = strRet
            ElseIf TypeOf oitem Is System.Windows.Forms.ComboBox Then
                ' For a ComboBox the value selects a matching list item rather than typing free
                ' text.
                CType(oitem, System.Windows.Forms.ComboBox).SelectedItem = strRet
            ElseIf TypeOf oitem Is System.Windows.Forms.DateTimePicker Then
                ' The date is reformatted as yyyy-MM-dd in the global culture and parsed again,
                ' which drops any time part. Empty or unparseable text leaves the picker
                ' unchanged.
                If strRet <> "" AndAlso IsDate(strRet) Then
                    CType(oitem, System.Windows.Forms.DateTimePicker).Value = CDate(CDate(strRet).ToString("yyyy-MM-dd", mdlMain.oGlobalCulture))
                End If

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region
    Private Sub frmReadNewsDetailF_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            InitialWebBrowser()
            ' A shared proxy connection takes priority: its address, port and credentials are
            ' copied onto the HTTPS component.
            If Not mdlMain.MainProxyConnection Is Nothing Then
                With Me.Https1
                    .ProxyAuthorization = "Basic [encoded-" & mdlMain.MainProxyConnection.ProxyUsername & "-" & mdlMain.MainProxyConnection.ProxyPassword & "]"
                    .ProxyServer = mdlMain.MainProxyConnection.ProxyAddress
                    .ProxyPort = mdlMain.MainProxyConnection.ProxyPort

                    .ProxyUser = mdlMain.MainProxyConnection.ProxyUsername
                    .ProxyPassword = mdlMain.MainProxyConnection.ProxyPassword
                    .InvokeThrough = Me
                End With

            Else
                ' Otherwise a "host:port" string is split on ":", e.g. "proxyhost:8080" gives
                ' server "proxyhost" and port "8080". A value without ":" throws at arr(1), and
                ' the catch then skips the setup below, leaving mainWeb empty.
                Dim arrProxy() As String = Nothing
                If GetIPProxyServer() <> "" Then
                    arrProxy = GetIPProxyServer().Split(CChar(":"))
                    With Me.Https1
                        .FirewallType = HttpsFirewallTypes.fwNone
                        .ProxyServer = arrProxy(0)
                        .ProxyPort = arrProxy(1)
                    End With
                End If
            End If
            NameHeaderPicture = GetValuePermission(FeatureType.News, "NAME_HEADER_PRINT")
            ' Mid keeps characters 1 to Length-1. An empty MainWeb gives a negative length, which
            ' throws.
            mainWeb = Mid(MainConfig.MainWeb, 1, MainConfig.MainWeb.Length - 1)
            mainWeb2 = Replace(mainWeb, "/", "\")
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Public entry point. str is "id;date;segment" when bCanReadNews is True; all work and error
    ''' logging happen in LoadNewsIDProcess.
    ''' </summary>
    Public Sub LoadNewsID(ByVal str As String, ByVal bCanReadNews As Boolean)
        Try
            LoadNewsIDProcess(str, bCanReadNews)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Builds the URL and also stores it in m_PathFile and sets isBCS. If str has fewer than three
    ''' fields the exception is logged and m_PathFile is returned unchanged.
    ''' </summary>
    Private Function InitialNewsBcsUrl(ByVal str As String, ByVal bCanReadNews As Boolean) As String
        Dim strUrl As String = ""
        Try
            If bCanReadNews Then
                Dim arr() As String = Split(str, ";")
                If InStr(arr(0), "B") > 0 Then
                    isBCS = True
                Else
                    isBCS = False
                End If

                ' Gives mainWeb/news/<year>/<month>/<segment>/<id>.html, where SetValueDate
                ' supplies "<year>/<month>/" with its trailing slash.
                m_PathFile = (mainWeb & "/news/" & SetValueDate(arr(1))) & arr(2) & "/" & arr(0) & ".html"


            Else
                ' First not-allowed request: the TEXT_NOT_ALLOW_CATEGORY_URL parameter is decoded
                ' and joined to mainWeb. Whatever m_PathFile then holds is cached, and an empty
                ' cache is looked up again next time.
                If strNotAllowReadNewsUrl = "" Then
                    If dictPermission.ContainsKey(FeatureType.News) Then
                        Dim objPermission As clsPermission = dictPermission(FeatureType.News)
                        For Each item As clsParameters In objPermission.ParamList
                            If item.Name = "TEXT_NOT_ALLOW_CATEGORY_URL" Then
                                m_PathFile = mainWeb & "/" & Decode(item.Value)
                                Exit For
                            End If
                        Next
                    End If
                    strNotAllowReadNewsUrl = m_PathFile
                Else
                    m_PathFile = strNotAllowReadNewsUrl
                End If

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

        Return m_PathFile
    End Function
    Private Delegate Sub LoadNewsIDProcessHandler(ByVal str As String, bCanReadNews As Boolean)
    ''' <summary>
    ''' Runs on the UI thread, re-invoking itself when needed. setControlPpoperties must follow
    ''' InitialNewsBcsUrl because it reads the isBCS value that call has just set.
    ''' </summary>
    Private Sub LoadNewsIDProcess(ByVal str As String, bCanReadNews As Boolean)
        Try
            If Me.InvokeRequired Then
                Dim d As New LoadNewsIDProcessHandler(AddressOf LoadNewsIDProcess)
                Me.Invoke(d, New Object() {str, bCanReadNews})
            Else
                SettingOption()
                SetControlVisible(Me.ProgressBar1, True)
                SetControlVisible(Me.LabelLoading, True)

                m_PathFile = InitialNewsBcsUrl(str, bCanReadNews)
                SetControlText(Me.lblNewsUrl, "")
                ' The URL label is filled only for user IDs that contain "98-", and cleared for
                ' all others.
                If InStr(MainConfig.UserID, "98-", CompareMethod.Text) > 0 Then
                    SetControlText(Me.lblNewsUrl, m_PathFile)
                End If

                setControlPpoperties()

                ' Only starts the request; the page is processed in Https1_OnEndTransfer.
                Me.Https1.Get(m_PathFile)
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            ' Shows the error text in the page area. If the browser was never created, this
            ' throws, and LoadNewsID's handler logs it.
            Me.webBrowserNewsDetail.SetDocumentText(ex.Message)
        End Try
    End Sub

    'Set Value Date 
    Private Function SetValueDate(ByVal DateTime As String)
        ' Returns "<four-digit year>/<month>/", taking the month from the second "/"-separated
        ' field with leading zeros dropped ("03" becomes "3"). Day/month/year text is therefore
        ' assumed.
        Dim strReturn As String = ""
        Dim str() As String = Nothing
        Try
            str = DateTime.Split(CChar("/"))

            If IsDate(DateTime) Then
                Dim _date As Date = CDate(DateTime)
                ' A parsed year before 2000 only warns. The MsgBox blocks this thread, and the
                ' path is still built afterwards.
                If _date.ToString("yyyy") < 2000 Then
                    MsgBox("Please set regional date format !", vbExclamation, "Warning !")
                End If

                _date = CDate(DateTime)
                strReturn = _date.ToString("yyyy") & "/" & CInt(str(1)) & "/"


            Else
                ' Text that does not parse is read as a two-digit year in the third field, before
                ' any space, with "20" put in front. The catch retries this and returns "" if it
                ' also fails.
                strReturn = "20" & str(2).Split(CChar(" "))(0) & "/" & CInt(str(1)) & "/"
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            Try
                strReturn = "20" & str(2).Split(CChar(" "))(0) & "/" & CInt(str(1)) & "/"
            Catch ex2 As Exception
                strReturn = ""
            End Try
        End Try
        Return strReturn
    End Function

#Region "Common control methodsd"
    Private Delegate Sub SetControlVisibleHandler(ByVal oitem As Object, ByVal bRet As Boolean)
    ''' <summary>
    ''' Thread-safe visibility setter. A Nothing control fails every type test below and is ignored.
    ''' </summary>
    Public Sub SetControlVisible(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If Me.InvokeRequired Then
                Dim d As New SetControlVisibleHandler(AddressOf SetControlVisibleProcess)
                Me.Invoke(d, New Object() {oitem, bRet})
            Else
                SetControlVisibleProcess(oitem, bRet)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Only the listed control types change; any other type is left unchanged without an error.
    ''' </summary>
    Private Sub SetControlVisibleProcess(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If TypeOf oitem Is System.Windows.Forms.Label Then
                CType(oitem, System.Windows.Forms.Label).Visible = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.ToolStripStatusLabel Then
                CType(oitem, System.Windows.Forms.ToolStripStatusLabel).Visible = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.Panel Then
                CType(oitem, System.Windows.Forms.Panel).Visible = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.ToolStripLabel Then
                CType(oitem, System.Windows.Forms.ToolStripLabel).Visible = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.ToolStripMenuItem Then
                CType(oitem, System.Windows.Forms.ToolStripMenuItem).Visible = bRet ' Button
            ElseIf TypeOf oitem Is System.Windows.Forms.ToolStripButton Then
                CType(oitem, System.Windows.Forms.ToolStripButton).Visible = bRet ' Button
            ElseIf TypeOf oitem Is System.Windows.Forms.TabPage Then
                CType(oitem, System.Windows.Forms.TabPage).Visible = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.Button Then
                CType(oitem, System.Windows.Forms.Button).Visible = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.TextBox Then
                CType(oitem, System.Windows.Forms.TextBox).Visible = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.ComboBox Then
                CType(oitem, System.Windows.Forms.ComboBox).Visible = bRet
            ElseIf TypeOf oitem Is System.Windows.Forms.ProgressBar Then
                CType(oitem, System.Windows.Forms.ProgressBar).Visible = bRet

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Completes a request: cleans and rebases the page, applies styles, writes the print and
    ''' display files, then navigates the view to the display file.
    ''' </summary>
    Private Sub Https1_OnEndTransfer(ByVal sender As Object, ByVal e As nsoftware.IPWorksSSL.HttpsEndTransferEventArgs) Handles Https1.OnEndTransfer
        Try

            Try

                ' The whole response body as one string; every following Replace works on it in
                ' order.
                strNews = Https1.TransferredData
                strNews = Replace(strNews, strReplace, "")
                strNews = Replace(strNews, strReplace2, "")

                ' Forward-slash paths are rebased before backslash paths, and "..\.." is removed
                ' afterwards. For example, src="/news/x.jpg" becomes mainWeb & "/news/x.jpg".
                strNews = Replace(Me.strNews, strReplace4, Me.mainWeb & "/news/")
                strNews = Replace(Me.strNews, strReplace3, Me.mainWeb2 & "\news\")
                strNews = Replace(strNews, strReplace5, "")

                strNews = Replace(strNews, strReplace6, Me.mainWeb & strReplace6)
                strNews = Replace(strNews, strReplace7, Me.mainWeb & strReplace7)

                strNews = Replace(strNews, strReplace8, Me.mainWeb & strReplace8)
                ' Inserts a TIS-620 charset meta tag after every "<head>". Replace compares
                ' case-sensitively by default, so "<HEAD>" is not matched.
                strNews = Replace(strNews, "<head>", "<head><meta http-equiv=""content-type"" content=""text/html; charset=TIS-620"">")

                ' With the PropertiesNewsDetail permission, the four style markers are reset
                ' before MainDetailNews.SettingStyle is given the page.
                If dictPermission.ContainsKey(FeatureType.PropertiesNewsDetail) Then
                    If Not MainDetailNews Is Nothing Then
                        MainDetailNews.CurrentStyleName = "<font face='ms sans serif' size='3'>"
                        MainDetailNews.CurrentStyleName2 = "<font face='courier new' size='3'>"
                        MainDetailNews.CurrentStyleNameMulti = "font-size:10pt;"
                        MainDetailNews.CurrentBodyStyleName = "<body >"
                        MainDetailNews.SettingStyle(strNews)
                    End If
                End If

                Dim strPrintNews As String = strNews
                ' The header image is fetched only when it is missing from LocalRootPath. A failed
                ' fetch is not checked, so the print copy then points at an absent file.
                If NameHeaderPicture <> "" Then
                    Dim bCheck As Boolean = My.Computer.FileSystem.FileExists(MainConfig.LocalRootPath & "\" & NameHeaderPicture)
                    If Not bCheck Then
                        CreateBinaryPicture(NameHeaderPicture)
                    End If
                End If
                ' Replaces the body marker in the print copy with a centred header image and rule.
                ' If MainDetailNews is Nothing this throws, and the catch below shows the raw text
                ' instead.
                strPrintNews = Replace(strPrintNews, MainDetailNews.CurrentBodyStyleName, "<center><div><img src='" & MainConfig.LocalRootPath & "\" & NameHeaderPicture & "'  border=0 ></div><hr size ='1'></center><BR>")
                ' Add header market 
                My.Computer.FileSystem.WriteAllText(MainConfig.LocalRootPath & "\news_print.html", strPrintNews, False)
                My.Computer.FileSystem.WriteAllText(MainConfig.LocalRootPath & "\new.html", strNews, False)
                Dim bCheck_ As Boolean = My.Computer.FileSystem.FileExists(MainConfig.LocalRootPath & "\new.html")
                Dim strNewsUrl As String = ""
                If bCheck_ Then
                    ' On a local path, doubled backslashes are collapsed, e.g. "C:\root\\new.html"
                    ' becomes "C:\root\new.html". A UNC path is left alone so its leading "\\"
                    ' survives. A path shorter than two characters makes Substring throw.
                    If MainConfig.LocalRootPath.Substring(0, 2) <> "\\" Then
                        strNewsUrl = Replace(MainConfig.LocalRootPath & "\new.html", "\\", "\", , , CompareMethod.Text)
                    Else
                        strNewsUrl = MainConfig.LocalRootPath & "\new.html"
                    End If
                    Me.webBrowserNewsDetail.AreScriptErrorsSuspended = True
                    Me.webBrowserNewsDetail.Navigate(strNewsUrl)
                    SetWebBrowserFocus(webBrowserNewsDetail)
                End If
                ' Focus returns whether the form got focus; Show is called only when the form is
                ' visible and that attempt fails. A hidden form stays hidden here.
                If Me.Visible AndAlso Not Me.Focus Then
                    Me.Show()
                End If
                Me.SetControlVisible(Me.ProgressBar1, False)
                Me.SetControlVisible(Me.LabelLoading, False)
                ' Cleared so that the next URL is built fresh.
                m_PathFile = ""

            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                Try
                    ' Fallback: shows the rewritten markup directly. Any error from this is
                    ' swallowed.
                    Me.webBrowserNewsDetail.SetDocumentText(strNews)
                Catch ex2 As Exception
                End Try
            End Try
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Downloads the named image through the web service, configured from MainConfig, and writes it
    ''' to LocalRootPath, replacing any existing file. Any failure returns False.
    ''' </summary>
    Private Function CreateBinaryPicture(ByVal Name As String) As Boolean
        Try
            Dim _SerService As TorneRel.Libraries.WebService.wsRef.Service = Nothing
            _SerService = New TorneRel.Libraries.WebService.wsRef.Service
            _SerService.Url = MainConfig.WebService
            _SerService.MyKeepAlive = MainConfig.KeepAlive
            _SerService.SoapVersion = MainConfig.SoapVersion
            _SerService.Timeout = MainConfig.TimeoutWS
            _SerService.MyHttpVersion = MainConfig.ProtocalVersion
            _SerService.Proxy = MainConfig.Myproxy
            Dim byt As Byte() = _SerService.GetPictureBinaryFile(Name)
            Dim fileLength As Integer = byt.Length
            Using _fs = New FileStream(MainConfig.LocalRootPath & "\" & Name, FileMode.Create, FileAccess.ReadWrite)
                _fs.Write(byt, 0, fileLength)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' First call fills the font list, adding "ms sans serif" and sorting it, and sets the colour
    ''' buttons from MainDetailNews's HTML colours, or white and black if it is Nothing. Every call
    ''' re-focuses the browser.
    ''' </summary>
    Private Sub SettingOption()
        Try
            If Not doSetOptioned Then

                Me.cbFontName.Items.Clear()
                Me.cbFontName.Items.AddRange(GetFontNameProperty.ToArray)
                Me.cbFontName.Items.Add("ms sans serif")
                Me.cbFontName.Sorted = True

                If Not MainDetailNews Is Nothing Then
                    SetControlText(Me.cbFontName, MainDetailNews.FontName)
                    Me.btbgColor.BackColor = ColorTranslator.FromHtml(MainDetailNews.BgColor)
                    Me.btFontColor.BackColor = ColorTranslator.FromHtml(MainDetailNews.FontColor)

                Else
                    SetControlText(Me.cbFontName, "ms sans serif")
                    Me.btbgColor.BackColor = Color.White
                    Me.btFontColor.BackColor = Color.Black
                End If

                doSetOptioned = True
            End If
            SetWebBrowserFocus(Me.webBrowserNewsDetail)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Focus is deferred by a timer created with 300, giving the view time to load. Each call makes
    ''' its own timer, which its handler stops after the first tick.
    ''' </summary>
    Private Sub SetWebBrowserFocus(ByVal wb As ucWebBrowserWebView2)
        Try
            Dim t As TaggedTimer = New TaggedTimer(300)
            t.Tag = wb
            AddHandler t.Elapsed, AddressOf tmWebBrowserFocus_Elapsed
            t.Start()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' The Elapsed event uses System.Timers arguments, so it may run off the UI thread; the focus
    ''' call is therefore marshalled through Invoke.
    ''' </summary>
    Private Sub tmWebBrowserFocus_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Dim tsi As ToolStripItem = Nothing
        Dim wb As ucWebBrowserWebView2 = Nothing
        Try
            CType(sender, TaggedTimer).Stop()
            wb = CType(CType(sender, TaggedTimer).Tag, ucWebBrowserWebView2)
            sender = Nothing

            If Me.InvokeRequired Then
                Dim d As New SetWebBrowserFocusHandler(AddressOf SetWebBrowserFocusProcerss)
                Me.Invoke(d, New Object() {wb})
            Else
                SetWebBrowserFocusProcerss(wb)
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub SetWebBrowserFocusProcerss(ByVal wb As ucWebBrowserWebView2)
        Try
            wb.Focus()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Delegate Sub SetWebBrowserFocusHandler(ByVal wb As ucWebBrowserWebView2)

    ''' <summary>
    ''' Hides all ten style, zoom and print controls when the PropertiesNewsDetail permission is
    ''' absent or isBCS is True, and shows them otherwise.
    ''' </summary>
    Private Sub setControlPpoperties()
        Try
            If Not dictPermission.ContainsKey(FeatureType.PropertiesNewsDetail) OrElse isBCS Then
                SetControlVisible(Me.cbFontName, False)
                SetControlVisible(Me.Label1, False)
                SetControlVisible(Me.Label2, False)
                SetControlVisible(Me.btFontColor, False)
                SetControlVisible(Me.btbgColor, False)
                SetControlVisible(Me.btZoomIn, False)
                SetControlVisible(Me.btZoomOut, False)
                SetControlVisible(Me.Button1, False)
                SetControlVisible(Me.btRestore, False)
                SetControlVisible(Me.btPrint, False)
            Else
                SetControlVisible(Me.cbFontName, True)
                SetControlVisible(Me.Label1, True)
                SetControlVisible(Me.Label2, True)
                SetControlVisible(Me.btFontColor, True)
                SetControlVisible(Me.btbgColor, True)
                SetControlVisible(Me.btZoomIn, True)
                SetControlVisible(Me.btZoomOut, True)
                SetControlVisible(Me.Button1, True)
                SetControlVisible(Me.btRestore, True)
                SetControlVisible(Me.btPrint, True)
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Delegate Sub SetButtonClosePositionHandler()
    Private Sub SetButtonClosePositionProcess()
        Try
            ' Centres the button horizontally, e.g. form width 600 and button width 80 give Left =
            ' 300 - 40 = 260. A fractional result is rounded when it is assigned.
            Me.ButtonClose.Left = (Me.Width / 2) - (Me.ButtonClose.Width / 2)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub SetButtonClosePosition()
        Try
            If Me.InvokeRequired Then
                Dim d As New SetButtonClosePositionHandler(AddressOf SetButtonClosePositionProcess)
                Me.Invoke(d, New Object() {})
            Else
                SetButtonClosePositionProcess()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the close button centred as the form is resized.
    ''' </summary>
    Private Sub frmDetailNews_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            SetButtonClosePosition()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Close raises FormClosing as a user close, so the form only hides.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shown fires only the first time the form appears. Rebuilding the label calls
    ''' InitialNewsBcsUrl, which also overwrites isBCS and m_PathFile from _strNewsId and _bCanRead.
    ''' </summary>
    Private Sub frmReadNewsDetailBCS_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            SetButtonClosePosition()

            If InStr(MainConfig.UserID, "98-", CompareMethod.Text) > 0 Then
                SetControlText(Me.lblNewsUrl, InitialNewsBcsUrl(_strNewsId, _bCanRead))
            Else
                SetControlText(Me.lblNewsUrl, "")
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Any KeyDownCompleted message from the view closes, and therefore hides, the form.
    ''' </summary>
    Private Sub webBrowserNewsDetail_KeyDownCompleted(ByVal sender As Object, ByVal e As Microsoft.Web.WebView2.Core.CoreWebView2WebMessageReceivedEventArgs) Handles webBrowserNewsDetail.KeyDownCompleted
        Try
            Me.Close()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Opens the displayed URL. The label is empty for users without "98-" in their ID, so the
    ''' click does nothing for them.
    ''' </summary>
    Private Sub lblNewsUrl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNewsUrl.Click
        Try
            If Me.lblNewsUrl.Text.Trim <> "" Then
                DetectOpenLinkUrl(Me.lblNewsUrl.Text.Trim)
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
End Class
