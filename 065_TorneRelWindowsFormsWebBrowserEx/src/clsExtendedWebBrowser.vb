Imports System.Runtime.InteropServices

''' <summary>
''' A WebBrowser that also reports the browser's BeforeNavigate2 and NewWindow3 events, which the
''' WinForms control does not pass on, as NavigatingExtended and NewWindowExtended, and the
''' page's own request to close its window (window.close) as WBWantsToClose. The events come
''' through clsWebBrowserExtendEvents, sunk on the browser's connection point while the control
''' has its ActiveX instance; where there is none (no browser engine) nothing is sunk.
''' </summary>
Public Class clsExtendedWebBrowser
    Inherits System.Windows.Forms.WebBrowser

    Private oCookie As AxHost.ConnectionPointCookie
    Private oEvents As clsWebBrowserExtendEvents

    Public Delegate Sub WebBrowserNewWindowExtendedEventHandler(ByVal sender As Object, ByVal e As clsWebBrowserNewWindow)
    Public Delegate Sub WebBrowserNavigatingExtendedEventHandler(ByVal sender As Object, ByVal e As clsWebBrowserNavigator)
    Public Event NewWindowExtended As WebBrowserNewWindowExtendedEventHandler
    Public Event NavigatingExtended As WebBrowserNavigatingExtendedEventHandler
    Public Event WBWantsToClose()

    Protected Overrides Sub CreateSink()
        MyBase.CreateSink()
        Try
            If Me.ActiveXInstance IsNot Nothing Then
                oEvents = New clsWebBrowserExtendEvents(Me)
                oCookie = New AxHost.ConnectionPointCookie(Me.ActiveXInstance, oEvents, GetType(DWebBrowserEvents2))
            End If
        Catch ex As Exception
            oCookie = Nothing
        End Try
    End Sub

    Protected Overrides Sub DetachSink()
        If oCookie IsNot Nothing Then
            oCookie.Disconnect()
            oCookie = Nothing
        End If
        MyBase.DetachSink()
    End Sub

    ''' <summary>
    ''' Setting Cancel in a handler stops the navigation.
    ''' </summary>
    Friend Sub OnNavigatingExtended(ByVal Url As String, ByVal Frame As String, ByVal PostData As Object, ByVal Headers As String, ByRef Cancel As Boolean)
        Dim e As New clsWebBrowserNavigator(Url, Frame, TryCast(PostData, Byte()), Headers)
        RaiseEvent NavigatingExtended(Me, e)
        Cancel = e.Cancel
    End Sub

    ''' <summary>
    ''' Setting Cancel in a handler stops the browser from opening its own window.
    ''' </summary>
    Friend Sub OnNewWindowExtended(ByVal Url As String, ByRef Cancel As Boolean, ByVal Flags As Object, ByVal UrlContext As String)
        Dim e As New clsWebBrowserNewWindow(Url, UrlContext, CType(Flags, NWMF))
        RaiseEvent NewWindowExtended(Me, e)
        Cancel = e.Cancel
    End Sub

    Private Const WM_PARENTNOTIFY As Integer = &H210
    Private Const WM_DESTROY As Integer = &H2

    ''' <summary>
    ''' A page that closes its window destroys the browser's own window, which the control hears
    ''' as WM_PARENTNOTIFY carrying WM_DESTROY.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = WM_PARENTNOTIFY AndAlso (m.WParam.ToInt64() And &HFFFF) = WM_DESTROY AndAlso Not Me.DesignMode Then
            RaiseEvent WBWantsToClose()
            Exit Sub
        End If
        MyBase.WndProc(m)
    End Sub

End Class

''' <summary>
''' The browser's event interface (dispatch ids of BeforeNavigate2 and NewWindow3), through which
''' clsWebBrowserExtendEvents receives them.
''' </summary>
<ComImport(), Guid("34A715A0-6587-11D0-924A-0020AFC7AC4D"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FHidden)>
Public Interface DWebBrowserEvents2
    <DispId(250)>
    Sub BeforeNavigate2(<[In](), MarshalAs(UnmanagedType.IDispatch)> pDisp As Object, <[In]()> ByRef URL As String, <[In]()> ByRef flags As Object, <[In]()> ByRef targetFrameName As String, <[In]()> ByRef postData As Object, <[In]()> ByRef headers As String, <[In](), Out()> ByRef cancel As Boolean)
    <DispId(273)>
    Sub NewWindow3(<[In](), MarshalAs(UnmanagedType.IDispatch)> pDisp As Object, <[In](), Out()> ByRef Cancel As Boolean, <[In]()> ByRef Flags As Object, <[In]()> ByRef UrlContext As String, <[In]()> ByRef Url As String)
End Interface

''' <summary>
''' Headers sent with every navigation of the control.
''' </summary>
Public Module mdlMain
    Public strWebBrowserHeader As String
End Module
