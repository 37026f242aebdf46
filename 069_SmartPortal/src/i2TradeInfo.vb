' Module window that hosts a BarTrade2 trading control from eFinBarTrade, created on demand
' through NewControl. Creation docks the control to fill the window, opens its "order" menu,
' registers it as the module's reference control and feeds it ds_i2Trade. Stock changes raised by
' the control are forwarded to the portal's BarTrade1, and its log messages go to the error log.
' The caption is set on the controller at load from FeatureTypeID and shown on activation.
Imports System.Windows.Forms

Public Class i2TradeInfo
    Inherits frmMainModule

#Region "Controls"
    ''' <summary>
    ''' Stays Nothing until NewControl runs, so members that use it earlier fail inside their own
    ''' Try blocks.
    ''' </summary>
    Public WithEvents wci2Trade2 As eFinBarTrade.BarTrade2 = Nothing
#End Region

    Private Sub CreateNewsControl()
        Try
            wci2Trade2 = New eFinBarTrade.BarTrade2()
            wci2Trade2.Name = "efintrade+"
            wci2Trade2.Dock = DockStyle.Fill
            wci2Trade2.SelectMenu("order")

            AddControl(wci2Trade2)
            RefControl = wci2Trade2

            ' Loading data has its own Try, so a failed UpdateInfo is ignored and the context menu
            ' is still added.
            Try
                wci2Trade2.UpdateInfo(ds_i2Trade)
            Catch ex As Exception

            End Try
            AddContextMenu()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub UpdateFont()
        ' Exceptions are discarded, so a call made before the control exists changes nothing.
        Try
            wci2Trade2.SetFontSize(MainFont.FontName, MainFont.FontSize)
        Catch ex As Exception

        End Try
    End Sub

    Public Overrides Sub NewControl()
        CreateNewsControl()
    End Sub

    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            ' The template is reloaded only for an authorized module. Because LoadTemplate has no
            ' body here, assigning a controller in effect just stores it.
            If Authorize = True Then
                LoadTemplate()
            End If
        End Set
    End Property
    Public Overrides Sub LoadTemplate()

    End Sub

    Public Overrides Sub UpdateController()

    End Sub


    Protected Overrides Sub UpdateTemplate()
    End Sub

    Public Overrides Sub UpdateColor()
    End Sub


    Public Overrides Sub RefreshProperties()

    End Sub

    Public Overrides Sub UpdateFlash()
    End Sub

    Public Overrides Sub UpdateAutoComplete()
    End Sub

    Public Overrides Sub Active()
        MyBase.Active()
        SetTextForm(Controller.Caption)


    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


        Try
            ' The caption is stored on the controller at load, and Active later shows it through
            ' SetTextForm. A failure here leaves the caption unchanged.
            Controller.Caption = GetWindowCaption(FeatureTypeID)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub News_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown


    End Sub
    Private Sub wci2Trade_OnMsgLog(ByVal message As String) Handles wci2Trade2.OnMsgLog
        AddErrorToLog("BarTrade2_OnMsgLog " & message)
    End Sub

    Private Sub wci2Trade_OnStockChanged(ByVal stock As String) Handles wci2Trade2.OnStockChanged
        Try
            Try
                ' Keeps the portal's main trade bar on the same stock as this control. A failure
                ' is logged rather than raised.
                mdiPortal.BarTrade1.SetCurrentStock(stock)
            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            End Try

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
End Class
