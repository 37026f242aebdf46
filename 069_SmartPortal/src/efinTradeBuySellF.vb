' Hosts a BarTrade_NewDesign control that fills this form. NewControl builds it, links it to the
' form, stores it as RefControl and hands it a settings string before enabling the queue. Setting
' Controller calls LoadTemplate only when Authorize is True. Every method catches its own
' exceptions and sends them to AddErrorToLog instead of rethrowing them, so callers carry on after
' a failure.
Imports eFinBarTrade.BarTrade
Public Class efinTradeBuySellF
    Inherits frmMainModule

    Public Overrides Sub NewControl()
        Try
            ' The control is added, docked, given this form as parent and recorded as RefControl
            ' before Init runs, so it is already placed in the form when it receives its settings.
            wcefinTradeBuySell = New eFinBarTrade.BarTrade_NewDesign
            AddControl(wcefinTradeBuySell)
            wcefinTradeBuySell.Dock = DockStyle.Fill
            wcefinTradeBuySell.SetParentForm(Me)
            RefControl = wcefinTradeBuySell
            ' Init gets a one-element array whose single entry is a semicolon-separated list of
            ' key=value pairs. Several keys, such as brokerid, userid, sessionid and the proxy
            ' fields, are passed empty, and showloginbox is set to true.
            wcefinTradeBuySell.Init({"brokerid=" & "" & ";userid=" & "" & ";passefin=" & "PASSWORD_PLACEHOLDER" & ";key=APP_KEY_PLACEHOLDER;webserverurl=" & "https://trade.example/Service.asmx" & ";sessionid=" & ";thestrategist=" & "true" & ";i2info_url=" & "https://203.0.113.10/info/i2info.ashx" & ";ProxyUsername=" & "" & ";ProxyPassword=" & "" & ";ProxyHost=" & "" & ";ProxyPort=" & "" & ";showloginbox=" & "true"})
            AddContextMenu()
            ' This runs last, so if any earlier step throws, the catch block skips both the
            ' context menu and the queue setup.
            Me.UseQueue(1, False)
        Catch ex As Exception
            ' The log line is built from the declaring type, the method signature, the exception
            ' message and GetErrorLineNumber(ex).
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(value As ModuleController)
            ' The base value is stored first, so LoadTemplate runs with the new controller already
            ' in place. When Authorize is not True, the assignment is all that happens.
            MyBase.Controller = value
            If Authorize = True Then
                LoadTemplate()
            End If
        End Set
    End Property
    Public Overrides Sub BackGroundProcess()
        ' None of the empty overrides call MyBase, so the base class's own version of each is not
        ' run.
        Try
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Overrides Sub LoadTemplate()
        Try
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Sub SetFilterName()
        Try
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Text, MsgType and Symbol are all ignored, so incoming data has no effect on this form.
    ''' </summary>
    Public Overrides Sub DataInText(ByVal Text As String, ByVal MsgType As String, ByVal Symbol As String)
        Try
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Overrides Sub RefreshProperties()
        Try
            ' UpdateDisplayVolume has an empty body, so a refresh has no effect beyond possible
            ' error logging.
            UpdateDisplayVolume()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Overrides Sub UpdateDisplayVolume()
        Try
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Protected Overrides Sub OnActivated(e As EventArgs)
        Try
            ' Base activation runs before SetFilterName, whose body is also empty.
            MyBase.OnActivated(e)
            SetFilterName()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Overrides Sub UpdateFlash()
        Try
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Overrides Sub UpdateAutoComplete()
        Try
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' UpdateFlash, UpdateAutoComplete and UpdateColor, like this override, do nothing except catch
    ''' and log.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
End Class
