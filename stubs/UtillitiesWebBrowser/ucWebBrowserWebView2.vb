' Stand-in for the in-house web-view wrapper ucWebBrowserWebView2, a user control around the
' WebView2 browser that can't be had here. The callers name it under three namespaces
' (tordanoTools, efinTools and draveVo .Utillities.WebBrowser); this is the one implementation, and
' the other two names are subclasses of it, so that a control made under any name can be cast to the
' tordanoTools name as mdiPortal.ThemeApplyAndTemplateNames.vb does.
' Navigate fetches the page with HttpWebRequest (CustomHeaders sent along), shows its text and raises
' NavigationCompleted with the page's content, then ItemChanged and TitleDocChanged; an address typed
' in the address box (cmbUrl) and Enter navigates there. There is no
' script engine: ExecuteScript runs nothing, and the script-driven events (WebMessageReceived,
' MouseDownCompleted, KeyDownCompleted, ClickOpenLinkNewWindow) are never raised. The WebView2 event
' args are those of the Microsoft.Web.WebView2 package; NavigationCompleted passes Nothing for them,
' as they can only come from the browser itself.
Imports System.Net
Imports System.Text.RegularExpressions
Imports Microsoft.Web.WebView2.Core

Namespace tordanoTools.Utillities.WebBrowser
    Public Class ucWebBrowserWebView2
        Inherits UserControl

        Public Event NavigationCompleted(sender As Object, e As CoreWebView2NavigationCompletedEventArgs, content As String)
        Public Event WebMessageReceived(sender As Object, e As CoreWebView2WebMessageReceivedEventArgs)
        Public Event MouseDownCompleted(sender As Object, e As CoreWebView2WebMessageReceivedEventArgs)
        Public Event KeyDownCompleted(sender As Object, e As CoreWebView2WebMessageReceivedEventArgs)
        Public Event ClickOpenLinkNewWindow(strUrl As String, IsActionNewWindow As Boolean, IsActionHideTopMenu As Boolean)
        Public Event ItemChanged(url As String, title As String, uc As UserControl)
        Public Event TitleDocChanged(Str As String)
        Public Event SendErrorMsg(SubName As String, ErrorMsg As String)
        Public Event ObjClick()
        Public Event Activated()

        Private ReadOnly m_ToolStrip As New ToolStrip
        Private ReadOnly m_View As New TextBox
        Public ReadOnly Property cmbUrl As New ToolStripComboBox
        Public ReadOnly Property Url As String = ""
        ''' <summary>The area that shows the page; callers keep a value in its Tag.</summary>
        Public Property WebView2 As Control
        Public ReadOnly Property CustomHeaders As New Dictionary(Of String, String)
        Public Property AllowZoom As Boolean = True
        Public Property AllowRightClick As Boolean = True
        Public Property AllowDevToolsEnabled As Boolean = True
        Public Property AreScriptErrorsSuspended As Boolean
        Public Property AllowPreviewKeyDown As Boolean
        Public Property IsActionNewWindow As Boolean

        Public Sub New()
            m_View.Multiline = True
            m_View.ReadOnly = True
            m_View.ScrollBars = ScrollBars.Vertical
            m_View.Dock = DockStyle.Fill
            ' The page's text in a fixed-width font, so that its tables' columns line up.
            m_View.Font = New Font(FontFamily.GenericMonospace, 9)
            m_ToolStrip.Items.Add(cmbUrl)
            m_ToolStrip.Dock = DockStyle.Top
            ' The address box takes the bar's width.
            AddHandler m_ToolStrip.Resize, Sub() cmbUrl.Width = Math.Max(120, m_ToolStrip.Width - 30)
            Controls.Add(m_View)
            Controls.Add(m_ToolStrip)
            WebView2 = m_View
            AddHandler m_View.MouseDown, Sub()
                                             RaiseEvent Activated()
                                             RaiseEvent ObjClick()
                                         End Sub
            ' An address typed in the address box goes there on Enter, as in a browser's.
            AddHandler cmbUrl.KeyDown, Sub(sender, e)
                                           If e.KeyCode = Keys.Enter AndAlso cmbUrl.Text.Trim() <> "" Then Navigate(cmbUrl.Text.Trim())
                                       End Sub
        End Sub

        Public Property ShowToolStrip As Boolean
            Get
                Return m_ToolStrip.Visible
            End Get
            Set(value As Boolean)
                m_ToolStrip.Visible = value
            End Set
        End Property

        Public Sub SetBackColor(color As Color)
            BackColor = color
            m_View.BackColor = color
        End Sub

        ''' <summary>Fetches the page on a worker thread; the events follow on the control's thread (the navigating thread's while it has no handle).</summary>
        Public Sub Navigate(strUrl As String)
            _Url = strUrl
            cmbUrl.Text = strUrl
            Dim headers As New Dictionary(Of String, String)(CustomHeaders)
            Dim oCaller As Threading.SynchronizationContext = Threading.SynchronizationContext.Current
            Dim worker As New Threading.Thread(Sub() Fetch(strUrl, headers, oCaller))
            worker.IsBackground = True
            worker.Start()
        End Sub

        Private Sub Fetch(strUrl As String, headers As Dictionary(Of String, String), oCaller As Threading.SynchronizationContext)
            Dim content As String = Nothing, failure As String = Nothing
            Try
                ' A page of the web or a file (a page that the caller wrote, as the news reader's new.html).
                Dim request As WebRequest = WebRequest.Create(strUrl)
                For Each header As KeyValuePair(Of String, String) In headers
                    request.Headers(header.Key) = header.Value
                Next
                Using response As WebResponse = request.GetResponse()
                    Dim encoding As System.Text.Encoding = System.Text.Encoding.UTF8
                    If TypeOf response Is HttpWebResponse AndAlso CType(response, HttpWebResponse).CharacterSet <> "" Then
                        Try
                            encoding = System.Text.Encoding.GetEncoding(CType(response, HttpWebResponse).CharacterSet)
                        Catch ex As ArgumentException
                        End Try
                    End If
                    Using reader As New IO.StreamReader(response.GetResponseStream(), encoding)
                        content = reader.ReadToEnd()
                    End Using
                End Using
            Catch ex As Exception
                failure = ex.Message
            End Try
            Dim complete As Action = Sub()
                                         If failure IsNot Nothing Then
                                             m_View.Text = failure
                                             RaiseEvent SendErrorMsg("Navigate", strUrl & " : " & failure)
                                         Else
                                             ShowDocument(content)
                                         End If
                                     End Sub
            If Not IsHandleCreated AndAlso oCaller IsNot Nothing Then
                oCaller.Post(Sub(state) complete(), Nothing)
            ElseIf Not IsHandleCreated Then
                complete()
            Else
                Try
                    BeginInvoke(complete)
                Catch ex As InvalidOperationException
                    ' The control was closed before the page came.
                End Try
            End If
        End Sub

        ''' <summary>Shows the given HTML as the page, as after a navigation.</summary>
        Public Sub SetDocumentText(html As String)
            ShowDocument(html)
        End Sub

        Private Sub ShowDocument(html As String)
            Dim text As String = Regex.Replace(html, "<(script|style)\b.*?</\1\s*>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            m_View.Text = System.Web.HttpUtility.HtmlDecode(Regex.Replace(text, "<[^>]*>", ""))
            Dim title As String = System.Web.HttpUtility.HtmlDecode(Regex.Match(html, "<title[^>]*>(.*?)</title>", RegexOptions.Singleline Or RegexOptions.IgnoreCase).Groups(1).Value.Trim())
            RaiseEvent NavigationCompleted(Me, Nothing, html)
            RaiseEvent ItemChanged(Url, title, Me)
            RaiseEvent TitleDocChanged(title)
        End Sub

        ''' <summary>There is no script engine here: the script is not run.</summary>
        Public Sub ExecuteScript(script As String)
        End Sub
    End Class
End Namespace

Namespace efinTools.Utillities.WebBrowser
    ''' <summary>The same control under the name most callers use.</summary>
    Public Class ucWebBrowserWebView2
        Inherits Global.tordanoTools.Utillities.WebBrowser.ucWebBrowserWebView2
    End Class
End Namespace

Namespace draveVo.Utillities.WebBrowser
    ''' <summary>The same control under the name the config loader uses.</summary>
    Public Class ucWebBrowserWebView2
        Inherits Global.tordanoTools.Utillities.WebBrowser.ucWebBrowserWebView2
    End Class
End Namespace
