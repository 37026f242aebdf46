' Runs the login step of a trading bar by hosting a BarTrade_NewDesign control and reacting to its
' events. Loading the form creates the control and passes strBarTradeParam, after handing it to
' frmMainAppRef, to the control's Init. When the control reports its info loaded, the login flag
' and dataset are stored and BarTradeMain is initialized; when it asks to start, BarTradeMain
' starts its main node and DialogResult becomes OK. Showing the form nudges its width, and both
' showing and closing save its position as percentages of the main screen area.
Imports tordaNoBarTrade

Public Class frmBarTradeMainLoginF
    ''' <summary>
    ''' Holds a warning that is shown once the form appears and cleared when the form closes.
    ''' </summary>
    Public strDisplayMsg As String = ""
    ''' <summary>
    ''' The value -1 marks that the width before the first nudge has not been captured yet.
    ''' </summary>
    Private dblOriginalWidth As Double = -1

    Dim WithEvents tmRefresh As System.Timers.Timer = Nothing

    Private Sub NewControl()
        Try
            With Me
                .wcefinBarTrade = New BarTrade_NewDesign()
                .wcefinBarTrade.SetParentForm(frmMainAppRef)

                .wcefinBarTrade.Default_Font = New Font("Microsoft Sans Serif", 10.0)
                .wcefinBarTrade.MainNode = False
                ' Inside With Me this renames the form itself, not the hosted control.
                .Name = "tordanoTradeBuySell1"
                .pnlMain.Controls.Add(Me.wcefinBarTrade)

                Me.wcefinBarTrade.Dock = DockStyle.Fill

                .AllowDrop = False
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Friend WithEvents wcefinBarTrade As BarTrade_NewDesign = Nothing

    Public Sub InitTrade()

        Try
            ' Init is skipped when the control is missing or has already finished loading its
            ' info, so repeated calls do not start a second load.
            If Not Me.wcefinBarTrade Is Nothing Then
                If wcefinBarTrade.loadInfoComplete = False Then
                    wcefinBarTrade.Init(strBarTradeParam)
                End If
            End If
        Catch ex As Exception

            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#Region "frmBarTradeWindows"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Sub wcefinBarTrade_OnLoadInfoComplete(ds As DataSet) Handles wcefinBarTrade.OnLoadInfoComplete
        Try

            ' The login flag and dataset are stored before BarTradeMain.Init runs; Init is skipped
            ' when BarTradeMain is Nothing.
            bBarTradeIsLogin = True
            SetLoadInfoCompleted(ds)
            If BarTradeMain IsNot Nothing Then
                BarTradeMain.Init()
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcefinBarTrade_OnStartMain() Handles wcefinBarTrade.OnStartMain

        Try

            If BarTradeMain IsNot Nothing Then
                BarTradeMain.StartMainNode()
            End If
            ' Setting DialogResult closes the form when it was opened as a dialog, which then runs
            ' FormClosing.
            Me.DialogResult = Windows.Forms.DialogResult.OK

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

    Private Sub frmBarTradeMainLoginF_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try
            strDisplayMsg = ""
            ' Each close records the position and registers the hot key on the main form,
            ' including the close that follows a start.
            CalculateBarTradePosition()
            RegisterHotKey(frmMainAppRef.Handle)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    Private Sub CalculateBarTradePosition()
        Try
            ' Stores the position as a whole percentage of the usable area. For example,
            ' FormResize at X 300 with LeftPos 100 and MaxWidth 1000 gives 100*200/1000 = 20. A
            ' negative result, when FormResize lies left of or above the area, falls back to this
            ' form's own Location.
            dblTempXBarTradeMain = CInt(Math.Floor(100 * (FormResize.Location.X - MainVar.LeftPos) / MainVar.MaxWidth))
            dblTempYBarTradeMain = CInt(Math.Floor(100 * (FormResize.Location.Y - MainVar.TopPos) / MainVar.MaxHeight))
            If dblTempXBarTradeMain < 0 Then
                dblTempXBarTradeMain = CInt(Math.Floor(100 * (Location.X - MainVar.LeftPos) / MainVar.MaxWidth))
            End If
            If dblTempYBarTradeMain < 0 Then
                dblTempYBarTradeMain = CInt(Math.Floor(100 * (Location.Y - MainVar.TopPos) / MainVar.MaxHeight))
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub frmBarTradeMainLoginF_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try



            NewControl()
            LoadTemplate()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))

        End Try
    End Sub

    Public Sub LoadTemplate()

        Try

            ' The main form receives strBarTradeParam before it is logged and handed to Init, and
            ' Init runs here unconditionally, unlike in InitTrade.
            frmMainAppRef.Initiali2TradeInfoResult(strBarTradeParam)
            If CheckDisplayGetWsTaggingLog() Then
                AddErrorToLog("Initial BarTradeMain Param : " & strBarTradeParam)
            End If
            wcefinBarTrade.Init(strBarTradeParam)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub RefreshFormProcess()
        Try
            ' Restores the width captured by RefreshForm, undoing its one-pixel widening.
            Me.Width = dblOriginalWidth
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    Private Sub tmRefresh_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs)
        Try
            ' Each timer fires once because it is stopped on its first Elapsed. That event runs
            ' off the UI thread, so the resize is marshalled to the UI thread with Invoke when
            ' required.
            Dim s As System.Timers.Timer = CType(sender, System.Timers.Timer)
            s.Stop()

            s = Nothing

            If Me.InvokeRequired Then

                Dim d As New RefreshForProcessHandler(AddressOf RefreshFormProcess)
                Invoke(d)

            Else
                RefreshFormProcess()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub RefreshForm()
        Try
            ' Capturing only while the value is -1 keeps the first width, so later calls widen
            ' from the same base instead of growing each time.
            If dblOriginalWidth = -1 Then
                dblOriginalWidth = Me.Width
            End If

            Me.Width = dblOriginalWidth + 1

            ' Each call creates a new 15 ms timer that puts the width back shortly after, so the
            ' form and its docked control go through a brief resize.
            Dim tmRefresh1 As System.Timers.Timer = New System.Timers.Timer()
            tmRefresh1.Interval = 15
            AddHandler tmRefresh1.Elapsed, AddressOf tmRefresh_Elapsed
            tmRefresh1.Start()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    Private Delegate Sub RefreshForProcessHandler()
    Private Sub frmBarTradeMainLoginF_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Try

            ' The message box comes after the resize nudge, and the position is saved only after
            ' the user dismisses it.
            RefreshForm()
            If strDisplayMsg <> "" Then
                MsgBox(strDisplayMsg, MsgBoxStyle.Exclamation, "Warning !")
            End If
            CalculateBarTradePosition()


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))

        End Try
    End Sub
End Class
