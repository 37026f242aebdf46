' Hosts one auto-trade user control in a portal window and relays traffic between it and the rest
' of the application. NewControl creates the control and docks it; setting Controller then reloads
' it when Authorize is true. Control events go out to mdlMain.BarTradeMain, the main form
' reference and the active template. Outside calls come back in through SetSessionLocked,
' InitAutoTrade, SetCurrentStock and SetSwitchAccount. The field strCurrentSymbol is shared by the
' stock-change handler and SetCurrentStock, so a symbol already known to this window is not pushed
' back into the control.
Imports System.ComponentModel
Partial Public Class valsaTecF

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below bind to whatever instance is assigned. When
    ''' NewControl assigns a new control, the handlers move to it. Until then it is Nothing, and
    ''' every public method checks for that before touching it.
    ''' </summary>
    Public WithEvents wcAutoTrade1 As tordaNoBarTrade.User_Control.ucAutoTrade = Nothing

    Public Overrides Sub UpdateFont()
        Try
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The last symbol this window saw, from either direction. It starts empty, so the first
    ''' non-empty symbol passed to SetCurrentStock always reaches the control.
    ''' </summary>
    Dim strCurrentSymbol As String = ""

    ''' <summary>
    ''' Must run before Controller is set. Otherwise LoadTemplate calls Reload on Nothing, and the
    ''' NullReferenceException is only logged.
    ''' </summary>
    Public Overrides Sub NewControl()
        wcAutoTrade1 = New tordaNoBarTrade.User_Control.ucAutoTrade
        With wcAutoTrade1
            .Name = "wcAutoTrade1"
            .ContextMenuStrip = ContextMenuStrip1
            .Dock = DockStyle.Fill
        End With
        AddControl(wcAutoTrade1)
        RefControl = wcAutoTrade1
        Call MyBase.AddContextMenu()
        Me.AllowDrop = False
    End Sub
    Public Overrides Property Controller() As ModuleController
        Get

            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            ' The base value is stored first, so LoadTemplate runs with the new controller in
            ' place. Without authorization the control is left as it was.
            MyBase.Controller = value
            If Authorize Then
                Call LoadTemplate()
            End If
        End Set
    End Property
    Public Overrides Sub LoadTemplate()
        Try
            wcAutoTrade1.Reload()
        Catch ex As Exception
            ' Log lines read "type, method : message, line", e.g. "SmartPortal.valsaTecF,
            ' Void LoadTemplate() : <message>, <line>".
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        Try
            Call MyBase.OnActivated(e)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Overrides Sub BackGroundProcess()
        Try
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Overrides Sub UpdateController()

    End Sub
    Protected Overrides Sub UpdateTemplate()

    End Sub

    Public Overrides Sub UpdateColor()

    End Sub
    Public Overrides Sub RefreshProperties()
        Try
            ' Does nothing until NewControl has created the control.
            If wcAutoTrade1 Is Nothing Then Exit Sub

            ' Turns off all four form-link flags and hides the link menu entry and its separator,
            ' so this window offers no linking.
            Me.FormLink = False
            Me.FormLink2 = False
            Me.FormLink3 = False
            Me.FormLink4 = False
            LinkToolStripMenuItem.Visible = False
            ToolStripSeparatorMain1.Visible = False
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        Call MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub
    Protected Overrides Sub AddContextMenu()
        Call MyBase.AddContextMenu()
    End Sub
    Public Overrides Sub UpdateFlash()

    End Sub

    Public Overrides Sub UpdateAutoComplete()

    End Sub
    Public Overrides Sub Active()
        MyBase.Active()
        ' Re-applies the caption that Me_Load fetched, so the window title follows the controller
        ' each time it becomes active.
        SetTextForm(Controller.Caption)
    End Sub

    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Any failure here is swallowed without logging, leaving the caption unchanged.
            Controller.Caption = mdlFunctions.GetWindowCaption(FeatureTypeID)

        Catch ex As Exception
        End Try
    End Sub


    Private Sub wcAutoTrade1_OnAccountChanged(ByVal account As String, ByVal accountType As String) Handles wcAutoTrade1.OnAccountChanged
        Try
            ' The account switch is forwarded only when the main bar-trade object exists;
            ' otherwise the event is dropped silently.
            If Not mdlMain.BarTradeMain Is Nothing Then
                mdlMain.BarTradeMain.SwitchAccount(account, accountType)
            End If
        Catch ex As System.Exception

            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    Private Sub wcAutoTrade1_OnLogin() Handles wcAutoTrade1.OnLogin
        Try
            ' A login inside the control is reported to the main form as a session-lock process
            ' call with an empty string and True.
            frmMainAppRef.tordanoBarTradeOnSessionLockProcess("", True)
        Catch ex As System.Exception

            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcAutoTrade1_OnLogout() Handles wcAutoTrade1.OnLogout
        Try
            If Not mdlMain.BarTradeMain Is Nothing Then
                mdlMain.BarTradeMain.SetLogout()
            End If
        Catch ex As System.Exception

            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcAutoTrade1_OnMouseDown() Handles wcAutoTrade1.OnMouseDown
        Try
            ' A mouse press anywhere in the hosted control activates this window, the same as
            ' clicking its frame.
            Active()
        Catch ex As System.Exception

            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub wcAutoTrade1_OnMsgLog(ByVal message As String) Handles wcAutoTrade1.OnMsgLog
        ' No Try block here: the control's message goes straight to the error log with a fixed
        ' prefix.
        mdlFunctions.AddErrorToLog("Sub wcAutoTrade1_OnMsgLog : " & message)
    End Sub
    Private Sub wcAutoTrade1_OnSessionLock(ByVal isLock As Boolean, ByVal message As String) Handles wcAutoTrade1.OnSessionLock
        Try
            ' The lock state and message are passed through to the main form, with False as the
            ' third argument.
            frmMainAppRef.tordanoBarTradeOnSessionLock(isLock, message, False)
        Catch ex As System.Exception

            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub wci2Trade_OnStockChanged(ByVal stock As String) Handles wcAutoTrade1.OnStockChanged
        Try
            If Not mdlMain.BarTradeMain Is Nothing Then
                mdlMain.BarTradeMain.SetCurrentStock(stock)
                ' The symbol is recorded before the template is told. Any later SetCurrentStock
                ' call with the same symbol and the flag unset will then skip the control. The
                ' active template then gets the symbol link and is pointed at this window's
                ' controller. Nothing here runs, not even the recording, when BarTradeMain is
                ' Nothing.
                strCurrentSymbol = stock
                mdlMain.TemplateList.ActiveTemplate.SendSymbolSETLink(stock, True)
                mdlMain.TemplateList.ActiveTemplate.ActiveWindow = Controller
            End If
        Catch ex As System.Exception

            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Sub SetSessionLocked(ByVal is_lock As Boolean)
        Try
            If Not wcAutoTrade1 Is Nothing Then
                wcAutoTrade1.SetSessionLock(is_lock)
            End If
        Catch ex As System.Exception

            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Sub InitAutoTrade()
        Try
            If Not wcAutoTrade1 Is Nothing Then
                ' Reload runs before InitAccount, the same Reload that LoadTemplate uses.
                wcAutoTrade1.Reload()
                wcAutoTrade1.InitAccount()
            End If
        Catch ex As System.Exception

            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Sub SetCurrentStock(ByVal stock As String)
        Try
            If Not wcAutoTrade1 Is Nothing Then
                ' When the control's IsSetStockComplete flag is set, this call only clears it and
                ' sends nothing, so one incoming call is absorbed per flag set. Example: the flag
                ' is False and the stored symbol is "A". A call with "A" does nothing, while a
                ' call with "B" sends "B" to the control and stores it.
                If Not wcAutoTrade1.IsSetStockComplete Then
                    If strCurrentSymbol <> stock Then
                        wcAutoTrade1.SetCurrentSymbol(stock)
                        strCurrentSymbol = stock
                    End If

                Else
                    wcAutoTrade1.IsSetStockComplete = False
                End If

            End If
        Catch ex As System.Exception

            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Sub SetSwitchAccount(ByVal account As String, ByVal accountType As String)
        Try
            If Not wcAutoTrade1 Is Nothing Then
                ' Only the control's own switch routine is called; the account values passed in
                ' are not forwarded to it.
                wcAutoTrade1.SetSwitchAccount()
            End If
        Catch ex As System.Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
End Class
