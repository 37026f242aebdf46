Imports System.Runtime.InteropServices

''' <summary>
''' Define a new class that will manage two new events.
''' </summary>
Public Class clsWebBrowserExtendEvents
  Inherits StandardOleMarshalObject
  Implements DWebBrowserEvents2    '---this interface will give us the ability to sink the events

  ''' <summary>
  ''' Store a reference to the parent ExtendedWebBrowser object so that we can raise events on it.
  ''' </summary>
  Private m_Browser As clsExtendedWebBrowser = Nothing

  ''' <summary>
  ''' Every event handler forwards to this browser, so a Nothing browser makes each handler throw
  ''' a NullReferenceException.
  ''' </summary>
  Public Sub New(ByVal browser As clsExtendedWebBrowser)
    m_Browser = browser
  End Sub

  ''' <summary>
  ''' pDisp is not passed on, so the handler cannot tell which frame's browser raised the event.
  ''' The remaining arguments go to the browser in the same order.
  ''' </summary>
  Public Sub BeforeNavigate2(pDisp As Object, ByRef URL As String, ByRef flags As Object, ByRef targetFrameName As String, ByRef postData As Object, ByRef headers As String, ByRef cancel As Boolean) Implements DWebBrowserEvents2.BeforeNavigate2
    m_Browser.OnNavigatingExtended(URL, targetFrameName, postData, headers, cancel)
  End Sub


  ''' <summary>
  ''' The argument order changes here: Url goes first, then Cancel, Flags and UrlContext. pDisp is
  ''' dropped.
  ''' </summary>
  Public Sub NewWindow3(pDisp As Object, ByRef Cancel As Boolean, ByRef Flags As Object, ByRef UrlContext As String, ByRef Url As String) Implements DWebBrowserEvents2.NewWindow3
    m_Browser.OnNewWindowExtended(Url, Cancel, Flags, UrlContext)
  End Sub

End Class


''' <summary>
''' Provide a new argument type that will hold all of the arguments that we want to pass when the event is raised.
''' </summary>
Public Class clsWebBrowserNavigator
  Inherits System.ComponentModel.CancelEventArgs

  Private m_Url As String = ""
  Private m_Frame As String = ""
  ''' <summary>
  ''' This stays Nothing when no post data was given. Postdata then returns "" and PostdataByte
  ''' returns Nothing.
  ''' </summary>
  Private m_Postdata As Byte() = Nothing
  Private m_Headers As String = ""

  Public ReadOnly Property Url As String
    Get
      Return m_Url
    End Get
  End Property

  Public ReadOnly Property Frame As String
    Get
      Return m_Frame
    End Get
  End Property

  Public ReadOnly Property Headers As String
    Get
      Return m_Headers
    End Get
  End Property

  ''' <summary>
  ''' This is rebuilt from the bytes on every read, so repeated reads repeat the conversion.
  ''' </summary>
  Public ReadOnly Property Postdata As String
    Get
      Return PostdataToString(m_Postdata)
    End Get
  End Property
  Public ReadOnly Property PostdataByte As Byte()
    Get
      Return m_Postdata
    End Get
  End Property


  Public Sub New(ByVal url As String, ByVal frame As String, ByVal postdata As Byte(), ByVal headers As String)
    m_Url = url
    m_Frame = frame
    m_Postdata = postdata
    m_Headers = headers
  End Sub

  ''' <summary>
  ''' Each byte becomes the character with the same code, so multi-byte text is not decoded. CR,
  ''' LF and null characters are then stripped. For example, bytes 97,61,49,13,10,0 give "a=1".
  ''' </summary>
  Private Function PostdataToString(ByVal p As Byte()) As String
    Dim PostDataStr As String = ""
    Dim i As Integer
    Dim PostDataGrabbed As Boolean = False

    i = 0
    If p Is Nothing OrElse p.Length = 0 Then
      Return ""
    End If
    For Each b As Byte In p
      PostDataStr = PostDataStr + ChrW(b)
      i += 1
    Next
    PostDataStr = Replace(PostDataStr, vbCr, "")
    PostDataStr = Replace(PostDataStr, vbLf, "")
    PostDataStr = Replace(PostDataStr, vbNullChar, "")
    If PostDataStr = vbNullString Then
      Return ""
    End If
    Return PostDataStr
  End Function

End Class

''' <summary>
''' Provide a new argument type that will hold all of the arguments that we want to pass when the event is raised.
''' </summary>
Public Class clsWebBrowserNewWindow
  Inherits System.ComponentModel.CancelEventArgs
  Private m_Url As String = ""
  Private m_UrlContext As String = ""
  ''' <summary>
  ''' This has no initializer and is only set by the constructor.
  ''' </summary>
  Private m_Flags As NWMF
  Public ReadOnly Property Url As String
    Get
      Return m_Url
    End Get
  End Property
  Public ReadOnly Property UrlContext As String
    Get
      Return m_UrlContext
    End Get
  End Property
  Public ReadOnly Property Flags As NWMF
    Get
      Return m_Flags
    End Get
  End Property

  Public Sub New(ByVal url As String, ByVal urlcontext As String, ByVal flags As NWMF)
    m_Url = url
    m_UrlContext = urlcontext
    m_Flags = flags
  End Sub

End Class

''' <summary>
''' Each member is a separate bit, so several can be combined with Or and tested with And. There
''' is no Flags attribute, so ToString on a combination such as &amp;H3 returns "3" rather than
''' the names.
''' </summary>
Public Enum NWMF
    NWMF_UNLOADING = &H1 ' Application is unloading.
    NWMF_USERINITED = &H2 ' User user has performed an initiated action.
    NWMF_FIRST_USERINITED = &H4 ' User user has performed the first initiated action.
    NWMF_OVERRIDEKEY = &H8 ' The user is pressing the Ctrl or Alt key which is overriding the window-management to cause a drag, drop or sizing action.
    NWMF_SHOWHELP = &H10 ' The window has shown a help window.
    NWMF_HTMLDIALOG = &H20 ' The window is showing an HTML dialog.
    NWMF_FROMPROXY = &H40
End Enum
