' Shows one news article in a window that is reused rather than disposed. LoadNewsID builds the
' article URL from a semicolon-separated id string, or uses a fallback URL when reading is not
' allowed, and the HTTPS component downloads it asynchronously. When the transfer ends, the HTML
' is rewritten so relative links point at the main web host and, if permitted, restyled through
' the shared MainDetailNews settings. It is then saved as two local files: new.html for the
' on-screen browser and news_print.html, which carries a header picture, for printing. The font
' and colour controls restyle the document currently shown and rewrite both files. ProgressBar1's
' visibility doubles as a busy flag, and closing only hides the form.
Imports System.Threading
Imports System.IO

Public Class frmDetailNewsOLD
    ''' <summary>
    ''' Raw HTML of the last download after rewriting; it is cleared when the form is hidden.
    ''' </summary>
    Dim strNews As String = ""
    ''' <summary>
    ''' Main web host without its final character, used as the prefix for every article URL and for
    ''' rewritten links.
    ''' </summary>
    Dim mainWeb As String = ""
    ''' <summary>
    ''' Same host as mainWeb with forward slashes turned into backslashes, used to rewrite
    ''' backslash-style news paths in the HTML.
    ''' </summary>
    Dim mainWeb2 As String = ""
    ''' <summary>
    ''' URL of the request in progress; it stays set until OnEndTransfer clears it, so the error
    ''' handler can still report it.
    ''' </summary>
    Dim m_PathFile As String
    ''' <summary>
    ''' True when the current article id contains "B"; such articles hide the top banner browser,
    ''' all styling controls and the restyling step.
    ''' </summary>
    Public isBCS As Boolean

    ''' <summary>
    ''' Command id passed to the browser's ExecWB call by the three zoom handlers.
    ''' </summary>
    Private Enum Exec As Integer
        OLECMDID_OPTICAL_ZOOM = 63
    End Enum

    ''' <summary>
    ''' Option values for ExecWB; only PROMPTUSER is passed by the zoom handlers.
    ''' </summary>
    Private Enum execOpt As Integer
        OLECMDEXECOPT_DODEFAULT = 0
        OLECMDEXECOPT_PROMPTUSER = 1
        OLECMDEXECOPT_DONTPROMPTUSER = 2
        OLECMDEXECOPT_SHOWHELP = 3
    End Enum
    ''' <summary>
    ''' Makes SettingOption fill the font list only once; the restore handler resets it so the list
    ''' and defaults are rebuilt.
    ''' </summary>
    Private doSetOptioned As Boolean

    ''' <summary>
    ''' Caches the fallback URL for articles the user may not read, so the permission parameters are
    ''' searched only until a value has been stored.
    ''' </summary>
    Dim strNotAllowReadNewsUrl As String = ""

    ''' <summary>
    ''' Fragments removed from or rewritten in the downloaded HTML: the embedded close button, the
    ''' onload handler, news paths in both slash styles, the parent-folder prefix and three
    ''' site-relative pages that are made absolute.
    ''' </summary>
    Dim strReplace As String = "<input type='submit' name='bclose' tabindex='1' value=' Close ' onclick='javascript: parent.window.close();'>"
    Dim strReplace2 As String = "onload='setf();'"
    Dim strReplace3 As String = "\news\"
    Dim strReplace4 As String = "/news/"
    Dim strReplace5 As String = "..\.."
    Dim strReplace6 As String = "/GalvaTra/live_live.aspx"
    Dim strReplace7 As String = "/ixronor/radio_howto.aspx"
    Dim strReplace8 As String = "/GalvaTra/re_live.aspx"

    ''' <summary>
    ''' File name of the header picture placed at the top of the print copy; it is empty when the
    ''' permission parameter is absent.
    ''' </summary>
    Dim NameHeaderPicture As String = ""


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Try
            ' The window is capped at 1024 pixels wide and otherwise leaves 100 pixels of margin.
            ' For example, a working width of 1366 gives 1024, and a width of 1000 gives 900.
            Top = 50
            Left = 50

            If My.Computer.Screen.WorkingArea.Width > 1024 Then
                Width = 1024
            Else
                Width = My.Computer.Screen.WorkingArea.Width - 100
            End If
            Height = My.Computer.Screen.WorkingArea.Height - 100

            ' Date parsing in SetValueDate depends on the culture of this thread, so it is fixed
            ' to en-US here before any article is loaded.
            Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")

            ' A configured proxy connection takes priority. Otherwise a "host:port" string from
            ' GetIPProxyServer is split, with no firewall type set, and strIPServer(1) must be a
            ' number.
            If MainProxyConnection IsNot Nothing Then
                With Https1
                    .ProxyAuthorization = "Basic [encoded-" & MainProxyConnection.ProxyUsername & "-" & MainProxyConnection.ProxyPassword & "]"
                    .ProxyServer = MainProxyConnection.ProxyAddress
                    .ProxyPort = MainProxyConnection.ProxyPort
                    .ProxyUser = MainProxyConnection.ProxyUsername
                    .ProxyPassword = MainProxyConnection.ProxyPassword
                    .InvokeThrough = Me
                End With
            Else
                Dim strIPServer() As String = Nothing
                If GetIPProxyServer() <> "" Then
                    strIPServer = GetIPProxyServer.Split(":")

                    With Https1
                        .FirewallType = nsoftware.IPWorksSSL.HttpsFirewallTypes.fwNone
                        .ProxyServer = strIPServer(0)
                        .ProxyPort = CInt(strIPServer(1))
                    End With
                End If
            End If

            mainWeb = Mid(MainConfig.MainWeb, 1, MainConfig.MainWeb.Length - 1)
            ' Two specific configured hosts are mapped to a fixed alternative host before any URL
            ' is built.
            If mainWeb = "http://10.88.40.114" OrElse mainWeb = "http://10.88.40.29" Then
                mainWeb = "http://203.0.113.70"
            End If
            mainWeb2 = Replace(mainWeb, "/", "\")

            WebBrowserTopNews.ScriptErrorsSuppressed = True
            ' If the permission parameter is empty, the designer height of the banner browser is
            ' kept; a non-numeric value throws and is only logged.
            Dim topHeightBrowser As String = GetValuePermission(FeatureType.News, "HEIGHT_TOP_BANNER")
            If topHeightBrowser <> "" Then
                WebBrowserTopNews.Height = CInt(topHeightBrowser)
            End If

            NameHeaderPicture = GetValuePermission(FeatureType.News, "NAME_HEADER_PRINT")

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

#Region "Fucntion Private"

    ''' <summary>
    ''' Fills the font combo on the first call only, from GetFontNameProperty plus "ms sans serif",
    ''' sorted. It then loads the saved style, or white background, black text and "ms sans serif"
    ''' when none exists. Setting cbFontName.Text can raise SelectedIndexChanged, which restyles
    ''' only once b_loaded is true.
    ''' </summary>
    Private Sub SettingOption()
        Try
            If doSetOptioned = False Then
                cbFontName.Items.Clear()
                cbFontName.Items.AddRange(GetFontNameProperty.ToArray)
                cbFontName.Items.Add("ms sans serif")
                cbFontName.Sorted = True
                If MainDetailNews IsNot Nothing Then
                    cbFontName.Text = MainDetailNews.FontName
                    btbgColor.BackColor = ColorTranslator.FromHtml(MainDetailNews.BgColor)
                    btFontColor.BackColor = ColorTranslator.FromHtml(MainDetailNews.FontColor)
                Else
                    cbFontName.Text = "ms sans serif"
                    btbgColor.BackColor = Color.White
                    btFontColor.BackColor = Color.Black
                End If

                doSetOptioned = True
            End If

            WebBrowserNews.Focus()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Styling, zoom and print controls are shown only when the PropertiesNewsDetail permission
    ''' exists and the article is not a "B" article. This runs after LoadNewsIDProcess has set isBCS
    ''' for the new article.
    ''' </summary>
    Private Sub setControlPpoperties()
        Try
            If Not dictPermission.ContainsKey(FeatureType.PropertiesNewsDetail) OrElse isBCS = True Then
                cbFontName.Visible = False
                Label1.Visible = False
                Label2.Visible = False
                btFontColor.Visible = False
                btbgColor.Visible = False
                btZoomIn.Visible = False
                btZoomOut.Visible = False
                Button1.Visible = False
                btRestore.Visible = False
                btPrint.Visible = False
            Else
                cbFontName.Visible = True
                Label1.Visible = True
                Label2.Visible = True
                btFontColor.Visible = True
                btbgColor.Visible = True
                btZoomIn.Visible = True
                btZoomOut.Visible = True
                Button1.Visible = True
                btRestore.Visible = True
                btPrint.Visible = True
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Expects str as "id;date;folder". For example, "B12;05/07/24;cat" gives mainWeb &amp;
    ''' "/news/2024/7/cat/B12.htm", hides the top banner and sets isBCS. Fewer than three parts
    ''' throws, and the catch shows the message in the browser.
    ''' </summary>
    Private Sub LoadNewsIDProcess(ByVal str As String, ByVal bCanReadNews As Boolean)
        Try

            SettingOption()
            ' Making the progress bar visible marks the form busy; LoadNewsID refuses new requests
            ' until OnEndTransfer or the catch below hides it again.
            ProgressBar1.Visible = True
            LabelLoading.Visible = True

            If bCanReadNews = True Then
                Dim strid() As String = Split(str, ";")

                If InStr(strid(0), "B") > 0 Then
                    WebBrowserTopNews.Visible = False
                    isBCS = True
                Else
                    WebBrowserTopNews.Visible = True
                    isBCS = False
                End If

                m_PathFile = mainWeb & "/news/" & SetValueDate(strid(1)) & strid(2) & "/" & strid(0) & ".htm"
            Else
                ' The fallback URL is looked up once from the News permission parameter
                ' TEXT_NOT_ALLOW_CATEGORY_URL and cached. If the parameter is missing, m_PathFile
                ' keeps its earlier value, which is empty after a finished transfer.
                If strNotAllowReadNewsUrl = "" Then
                    If dictPermission.ContainsKey(FeatureType.News) Then
                        Dim p As clsPermission = dictPermission(FeatureType.News)

                        For Each ctm As clsParameters In p.ParamList
                            If ctm.Name = "TEXT_NOT_ALLOW_CATEGORY_URL" Then
                                m_PathFile = mainWeb & "/" & Decode(ctm.Value)
                                Exit For
                            End If
                        Next
                    End If
                    strNotAllowReadNewsUrl = m_PathFile
                Else
                    m_PathFile = strNotAllowReadNewsUrl
                End If
            End If

            Me.setControlPpoperties()

            ' The download is asynchronous: the result arrives in Https1_OnEndTransfer, and
            ' failures arrive in Https1_OnError.
            Https1.Get(m_PathFile)
        Catch ex1 As Exception
            WebBrowserNews.DocumentText = ex1.Message
            ProgressBar1.Visible = False
            LabelLoading.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Public entry point. A call made while a download is still running, shown by the visible
    ''' progress bar, is ignored and not queued.
    ''' </summary>
    Public Sub LoadNewsID(ByVal str As String, ByVal bCanReadNews As Boolean)
        Try
            If Not ProgressBar1.Visible Then
                LoadNewsIDProcess(str, bCanReadNews)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Turns the date part of the id into a "yyyy/m/" folder. Parsed in en-US, "05/07/24" gives
    ''' "2024/7/". A text that does not parse as a date is treated as a two-digit year, so "31/07/24
    ''' 10:00" gives "20" &amp; "24" → "2024/7/". A year before 2000 shows a warning but still
    ''' builds the path, and any failure in both attempts returns "".
    ''' </summary>
    Private Function SetValueDate(ByVal [DateTime] As String)
        Dim sValue As String = ""
        Dim sDate() As String = Nothing
        Try
            sDate = [DateTime].Split("/")

            If IsDate([DateTime]) Then
                If CType([DateTime], Date).ToString("yyyy") < 2000 Then
                    MsgBox("Please set regional date format !", MsgBoxStyle.Exclamation, "Warning !")
                End If
                sValue = CType([DateTime], Date).ToString("yyyy") & "/" & CInt(sDate(1)) & "/"
            Else
                sValue = "20" & sDate(2).Split(" ")(0) & "/" & CInt(sDate(1)) & "/"
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            Try
                sValue = "20" & sDate(2).Split(" ")(0) & "/" & CInt(sDate(1)) & "/"
            Catch ex2 As Exception
                sValue = ""
            End Try
        End Try
        Return sValue
    End Function

#End Region

#Region "Handle Event"

    Private Sub Https1_OnEndTransfer(ByVal sender As Object, ByVal e As nsoftware.IPWorksSSL.HttpsEndTransferEventArgs) Handles Https1.OnEndTransfer
        Try
            ' The replacement order matters only where patterns could overlap; forward-slash news
            ' paths become absolute on mainWeb, and backslash paths use mainWeb2.
            strNews = Https1.TransferredData

            strNews = Replace(strNews, strReplace, "")
            strNews = Replace(strNews, strReplace2, "")
            strNews = Replace(strNews, strReplace4, mainWeb & "/news/")
            strNews = Replace(strNews, strReplace3, mainWeb2 & "\news\")
            strNews = Replace(strNews, strReplace5, "")
            strNews = Replace(strNews, strReplace6, mainWeb & strReplace6)
            strNews = Replace(strNews, strReplace7, mainWeb & strReplace7)
            strNews = Replace(strNews, strReplace8, mainWeb & strReplace8)
            ' The charset meta tag is inserted only when the document contains a lowercase
            ' "<head>", because Replace here is case-sensitive.
            strNews = Replace(strNews, "<head>", "<head><meta http-equiv=""content-type"" content=""text/html; charset=TIS-620"">")

            ' Restyling uses the shared MainDetailNews object. The Current* markers tell
            ' SettingStyle which tags in the article to change, and CurrentBodyStyleName is later
            ' replaced by the header block in the print copy.
            If dictPermission.ContainsKey(FeatureType.PropertiesNewsDetail) AndAlso isBCS = False Then
                If MainDetailNews IsNot Nothing Then
                    MainDetailNews.CurrentStyleName = "<font face='ms sans serif' size='3'>"
                    MainDetailNews.CurrentStyleName2 = "<font face='courier new' size='3'>"
                    MainDetailNews.CurrentStyleNameMulti = "font-size:10pt;"
                    MainDetailNews.CurrentBodyStyleName = "<body >"
                    MainDetailNews.SettingStyle(strNews)
                End If
            End If

            Dim strPrint As String = strNews
            ' The header picture is downloaded through the web service only when it is missing
            ' from LocalRootPath. The result of that download is not checked, so the print copy
            ' may point at a missing file.
            If NameHeaderPicture <> "" Then
                Dim sb1 As Boolean = My.Computer.FileSystem.FileExists(MainConfig.LocalRootPath & "\" & NameHeaderPicture)
                If sb1 = False Then
                    CreateBinaryPicture(NameHeaderPicture)
                End If
            End If

            If MainDetailNews IsNot Nothing Then
                ' The print copy swaps the body marker for the centred header image and a rule;
                ' the on-screen copy keeps no header.
                strPrint = Replace(strPrint, MainDetailNews.CurrentBodyStyleName, "<center><div><img src='" & MainConfig.LocalRootPath & "\" & NameHeaderPicture & "'  border=0 ></div><hr size ='1'></center><BR>")
            End If

            My.Computer.FileSystem.WriteAllText(MainConfig.LocalRootPath & "\news_print.html", strPrint, False)

            My.Computer.FileSystem.WriteAllText(MainConfig.LocalRootPath & "\new.html", strNews, False)

            Dim b As Boolean = My.Computer.FileSystem.FileExists(MainConfig.LocalRootPath & "\new.html")
            Dim s As String = ""
            If b = True Then
                ' Doubled backslashes are collapsed for local paths, so "C:\data\" & "\new.html"
                ' becomes "C:\data\new.html". UNC paths keep their leading "\\" because they skip
                ' this step.
                If MainConfig.LocalRootPath.Substring(0, 2) <> "\\" Then
                    s = Replace(MainConfig.LocalRootPath & "\new.html", "\\", "\", 1, -1, CompareMethod.Text)
                Else
                    s = MainConfig.LocalRootPath & "\new.html"
                End If
                WebBrowserNews.ScriptErrorsSuppressed = True
                WebBrowserNews.Navigate(s)
            End If

            ' Focus() returns False when the form cannot take focus, and in that case the visible
            ' form is shown again.
            If Me.Visible AndAlso Not Me.Focus() Then
                Me.Show()
            End If
            ProgressBar1.Visible = False
            LabelLoading.Visible = False

            ' Clearing the path ends the request; the error handler would now report an empty URL.
            m_PathFile = ""

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            Try
                ' If processing fails, the rewritten HTML is still shown directly in the browser
                ' without being saved to disk.
                WebBrowserNews.DocumentText = strNews
            Catch ex2 As Exception

            End Try
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Fetches the named picture as bytes from the configured web service and writes it under
    ''' LocalRootPath with the same name, replacing any existing file. It returns False on any
    ''' failure, including a null byte array.
    ''' </summary>
    Private Function CreateBinaryPicture(ByVal Name As String) As Boolean
        Try
            Dim baFile As Byte()
            Dim ws As TorneRel.Libraries.WebService.wsRef.Service = Nothing
            ws = New TorneRel.Libraries.WebService.wsRef.Service()
            With ws
                .Url = MainConfig.WebService
                .MyKeepAlive = MainConfig.KeepAlive
                .SoapVersion = MainConfig.SoapVersion
                .Timeout = MainConfig.TimeoutWS
                .MyHttpVersion = MainConfig.ProtocalVersion
                .Proxy = MainConfig.Myproxy
            End With

            baFile = ws.GetPictureBinaryFile(Name)

            Dim fileLength As Integer = baFile.Length
            Using stream_1 As New FileStream(MainConfig.LocalRootPath & "\" & Name, FileMode.Create, FileAccess.ReadWrite)
                stream_1.Write(baFile, 0, fileLength)
                stream_1.Close()
            End Using

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub frmDetailNews_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Cancelling the close and hiding the form keeps this instance alive for the next
            ' LoadNewsID. Hiding the progress bar here clears the busy flag, so a later load is
            ' accepted.
            e.Cancel = True
            Me.Visible = False
            WebBrowserNews.DocumentText = ""
            strNews = ""
            ProgressBar1.Visible = False
            LabelLoading.Visible = False
        Catch ex As Exception
        End Try
    End Sub

    Private b_loaded As Boolean
    Private Sub frmDetailNews_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' b_loaded is set on the first Load only. The colour, font, restore and print handlers
            ' act only after it is true, so control setup during construction or SettingOption
            ' does not restyle.
            If b_loaded = False Then
                If MainConfig.Customer_ID = 0 AndAlso dictPermission.ContainsKey(FeatureType.BannerNews) Then

                    If dictPermission(FeatureType.BannerNews).ParamList IsNot Nothing Then
                        For Each m1 As clsParameters In dictPermission(FeatureType.BannerNews).ParamList
                        Next
                        ResizeBrowserRight()
                    Else
                        ResizeBrowserRight()
                    End If
                Else
                    ResizeBrowserRight()
                End If
                b_loaded = True
                Return
            End If
            If MainConfig.Customer_ID = 0 Then
                dictPermission.ContainsKey(FeatureType.BannerNews)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmDetailNews_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' Puts the left edge of the close button at half the form width; the Double result is
            ' converted to Integer on assignment.
            Me.ButtonClose.Left = Me.Width / 2
            ResizeBrowserRight()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub ResizeBrowserRight()
        Try
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub

    Private Sub WebBrowserNews_PreviewKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles WebBrowserNews.PreviewKeyDown
        Try
            If Me.WebBrowserNews.Document Is Nothing = False Then

                ' Key value 13 is Enter, which closes the form; FormClosing turns that into
                ' hiding.
                If e.KeyValue = 13 Then
                    Me.Close()
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub frmDetailNews_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.ResizeBrowserRight()
    End Sub

    Private Sub cbFontName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFontName.SelectedIndexChanged
        Try
            ' Restyling needs a loaded form and a document in the browser. The current
            ' DocumentText is restyled again and not the original download, and a style object is
            ' created if none exists yet.
            If b_loaded AndAlso WebBrowserNews.DocumentText <> "" Then
                If MainDetailNews Is Nothing Then MainDetailNews = New clsDetailNews()
                MainDetailNews.FontName = cbFontName.Text
                Dim strNews As String = WebBrowserNews.DocumentText
                RefreshValuetoWebBrowser(strNews)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ButtonClose.Focus()
        End Try
    End Sub

    ''' <summary>
    ''' Applies the current MainDetailNews style to the given HTML and rewrites both local files. It
    ''' then calls Refresh, which reloads new.html because the browser was navigated to that file.
    ''' MainDetailNews must already exist; callers create it first.
    ''' </summary>
    Private Sub RefreshValuetoWebBrowser(ByVal strNews As String)
        Dim strNetNews As String
        Try
            MainDetailNews.SettingStyle(strNews)

            strNetNews = strNews
            strNetNews = Replace(strNetNews, MainDetailNews.CurrentBodyStyleName, "<center><div><img src='" & MainConfig.LocalRootPath & "\" & NameHeaderPicture & "'  border=0 ></div><hr size ='1'></center><BR>")
            My.Computer.FileSystem.WriteAllText(MainConfig.LocalRootPath & "\news_print.html", strNetNews, False)

            My.Computer.FileSystem.WriteAllText(MainConfig.LocalRootPath & "\new.html", strNews, False)
            WebBrowserNews.Refresh()
            MainDetailNews.Filename = MainConfig.LocalDetailNews
            ButtonClose.Focus()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub btbgColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btbgColor.Click
        Try
            If b_loaded Then
                Dim myDialog As New ColorDialog
                myDialog.Color = btbgColor.BackColor
                ' A cancelled dialog leaves both the button colour and the stored style unchanged.
                If (myDialog.ShowDialog() = DialogResult.OK) Then

                    If MainDetailNews Is Nothing Then MainDetailNews = New clsDetailNews()

                    btbgColor.BackColor = myDialog.Color
                    MainDetailNews.BgColor = ColorTranslator.ToHtml(myDialog.Color)
                    If WebBrowserNews.DocumentText <> "" Then
                        Dim strNews As String = WebBrowserNews.DocumentText
                        RefreshValuetoWebBrowser(strNews)
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ButtonClose.Focus()
        End Try
    End Sub

    Private Sub btFontColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFontColor.Click
        Try
            If b_loaded Then
                Dim myDialog As New ColorDialog
                myDialog.Color = btFontColor.BackColor
                If (myDialog.ShowDialog() = DialogResult.OK) Then
                    If MainDetailNews Is Nothing Then MainDetailNews = New clsDetailNews()
                    btFontColor.BackColor = myDialog.Color
                    MainDetailNews.FontColor = ColorTranslator.ToHtml(myDialog.Color)
                    If WebBrowserNews.DocumentText <> "" Then
                        Dim strNews As String = WebBrowserNews.DocumentText
                        RefreshValuetoWebBrowser(strNews)
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ButtonClose.Focus()
        End Try
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRestore.Click
        Try
            ' Resets the stored style to the defaults. b_loaded is false while SettingOption
            ' rebuilds the font list, so the combo's change event does not restyle halfway
            ' through. doSetOptioned is reset to force that rebuild, and then a single refresh
            ' applies the defaults.
            If MsgBox("Would you like to restore ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm !") = MsgBoxResult.Yes Then
                MainDetailNews.FontName = "ms sans serif"
                MainDetailNews.FontSize = 3
                MainDetailNews.BgColor = ColorTranslator.ToHtml(Color.White)
                MainDetailNews.FontColor = ColorTranslator.ToHtml(Color.Black)
                btbgColor.BackColor = Color.White
                btFontColor.BackColor = Color.Black
                b_loaded = False
                doSetOptioned = False
                SettingOption()

                b_loaded = True
                If WebBrowserNews.DocumentText <> "" Then
                    Dim strNews As String = WebBrowserNews.DocumentText
                    RefreshValuetoWebBrowser(strNews)
                End If

            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ButtonClose.Focus()
        End Try
    End Sub


    Private Sub WebBrowserPrinting_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles webBrowserPrinting.DocumentCompleted
        Try
            ' Printing is in two steps: btPrint_Click loads news_print.html into the hidden print
            ' browser, and the preview dialog opens only when that document has finished loading.
            If b_loaded Then
                webBrowserPrinting.ShowPrintPreviewDialog()
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ButtonClose.Focus()
        End Try
    End Sub

    Private Sub btPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPrint.Click
        Try
            If b_loaded Then
                webBrowserPrinting.ScriptErrorsSuppressed = True
                webBrowserPrinting.Navigate(MainConfig.LocalRootPath & "\news_print.html")
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ButtonClose.Focus()
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btZoomOut.Click
        Try
            Dim pvaOut As Object = Nothing
            Dim PIE_Doc As Object
            PIE_Doc = WebBrowserNews.ActiveXInstance

            ' Sets the browser's zoom to 120 percent rather than stepping it, so repeated clicks
            ' give the same level. btZoomIn uses 100 and Button1 uses 90. The call is late-bound
            ' on the ActiveX instance, and errors are shown to the user instead of being logged.
            PIE_Doc.ExecWB(Exec.OLECMDID_OPTICAL_ZOOM, execOpt.OLECMDEXECOPT_PROMPTUSER, 120, IntPtr.Zero)

        Catch err As Exception
            MsgBox(err.Message)
        End Try
    End Sub

    Private Sub Button3_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btZoomIn.Click
        Try
            Dim pvaOut As Object = Nothing
            Dim PIE_Doc As Object
            PIE_Doc = WebBrowserNews.ActiveXInstance

            PIE_Doc.ExecWB(Exec.OLECMDID_OPTICAL_ZOOM, execOpt.OLECMDEXECOPT_PROMPTUSER, 100, IntPtr.Zero)

        Catch err As Exception
            MsgBox(err.Message)
        End Try
    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            Dim pvaOut As Object = Nothing
            Dim PIE_Doc As Object
            PIE_Doc = WebBrowserNews.ActiveXInstance

            PIE_Doc.ExecWB(Exec.OLECMDID_OPTICAL_ZOOM, execOpt.OLECMDEXECOPT_PROMPTUSER, 90, IntPtr.Zero)

        Catch err As Exception
            MsgBox(err.Message)
        End Try
    End Sub

    Private Sub frmDetailNews_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        Try
            If Me.Visible = True Then
                If MainConfig.Customer_ID = 0 Then
                    dictPermission.ContainsKey(FeatureType.BannerNews)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Https1_OnError(ByVal sender As Object, ByVal e As nsoftware.IPWorksSSL.HttpsErrorEventArgs) Handles Https1.OnError
        Dim str As String = ""
        Try
            ' m_PathFile still holds the failed URL because only OnEndTransfer clears it, so the
            ' message can name the file that was requested.
            str = e.ErrorCode & " : " & e.Description

            MsgBox("ERROR : " & vbNewLine & str & vbNewLine & vbNewLine & "File path url : " & m_PathFile, MsgBoxStyle.Exclamation, "Warning !")
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region


End Class
