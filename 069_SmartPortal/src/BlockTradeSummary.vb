' Hosts a block-trade summary control inside a portal module window, connects it to the configured
' web service, and forwards its events to the module base class and the main application.
' NewControl builds and configures the control. Setting Controller then calls LoadTemplate when
' Authorize is true, which makes the control load its data. RefreshProperties copies appearance
' and link flags from the controller, and UpdateColor applies the shared palette. NewControl,
' LoadTemplate, RefreshProperties and UpdateColor log exceptions instead of rethrowing, so a
' failure leaves the module open with a partial setup.
Imports System.Reflection

Public Class BlockTradeSummary
    Inherits frmMainModule

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub NewControl()
        Try
            With Me
                ' Assigning this field attaches the Handles methods further down, so events start
                ' reaching this form from this point on.
                .wcBlockTrade1 = New TorneRel.Windows.Forms.BlockTradeSummary.wcBlockTrade
                .wcBlockTrade1.Name = "wcBlockTrade1"
                ' Connection settings are copied from MainConfig before the control is added or
                ' loaded, so the later LoadControl call uses them.
                .wcBlockTrade1.KeyAuth = MainConfig.UserID
                .wcBlockTrade1.SetIProxy = MainConfig.Myproxy
                .wcBlockTrade1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcBlockTrade1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcBlockTrade1.SetMySoapVersion = MainConfig.SoapVersion
                .wcBlockTrade1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcBlockTrade1.URL = MainConfig.WebService
                .wcBlockTrade1.ContextMenuStrip = ContextMenuStrip1
                .wcBlockTrade1.Dock = DockStyle.Fill
                .AddControl(.wcBlockTrade1)
                ' The interest-rate symbol lookup has its own Try so that a failure is only
                ' logged, and RefControl and the context menu are still set up afterwards.
                Try
                    GetTFEXInterestRateSymbol()
                    ' Runs only if the lookup above succeeded; otherwise the control keeps
                    ' whatever list it already had.
                    wcBlockTrade1.ListOfTFEXInterest = ListOfTFEXInterest
                Catch ex As Exception
                    AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                End Try
                .RefControl = .wcBlockTrade1
                MyBase.AddContextMenu()
            End With
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    <System.Xml.Serialization.XmlIgnore()>
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal Value As ModuleController)
            MyBase.Controller = Value
            ' Loading happens only for an authorized user. LoadTemplate catches its own errors, so
            ' UnderConstruction is cleared even when loading fails.
            If Authorize Then
                LoadTemplate()
                Me.Controller.UnderConstruction = False
            End If
        End Set
    End Property

    Public Overrides Sub LoadTemplate()
        Try
            wcBlockTrade1.LoadControl()
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' This module does no flash update.
    ''' </summary>
    Public Overrides Sub UpdateFlash()
    End Sub

    Public Overrides Sub RefreshProperties()
        Try
            ' Guards against a call before NewControl has created the control.
            If wcBlockTrade1 Is Nothing Then Exit Sub
            ' FromHtml accepts strings such as "#FF0000" or a named color. An unparseable value
            ' throws, is logged, and leaves the font and link settings below unapplied.
            wcBlockTrade1.BgColor = System.Drawing.ColorTranslator.FromHtml(Me.Controller.BgColor)
            wcBlockTrade1.GridColor = System.Drawing.ColorTranslator.FromHtml(Me.Controller.GridColor)
            wcBlockTrade1.FontSize = Me.Controller.FontSize
            wcBlockTrade1.FontName = Me.Controller.FontName
            FormLink = Me.Controller.Link1
            FormLink2 = Me.Controller.Link2
            FormLink3 = Me.Controller.Link3
            FormLink4 = Me.Controller.Link4
            Dim Item As ToolStripItem
            ' Menu items are matched by their displayed text against the resource strings. Items
            ' whose text matches none of the four are left untouched. A set link flag shows image
            ' 3 from ImageList1, and a cleared flag removes the image.
            For Each Item In LinkToolStripMenuItem.DropDownItems
                Select Case Item.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink = True Then
                            Item.Image = ImageList1.Images(3)
                        Else
                            Item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 = True Then
                            Item.Image = ImageList1.Images(3)
                        Else
                            Item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 = True Then
                            Item.Image = ImageList1.Images(3)
                        Else
                            Item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 = True Then
                            Item.Image = ImageList1.Images(3)
                        Else
                            Item.Image = Nothing
                        End If
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub UpdateColor()
        Try
            ' Exit Sub leaves the whole method, so when the control is missing the base
            ' UpdateColor below is skipped as well.
            If wcBlockTrade1 Is Nothing Then Exit Sub
            With Me.wcBlockTrade1
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .HeaderBgColor = MainColor.HeaderBg
                .DateTimeColor = MainColor.DateTime
                .FontHeaderColor = MainColor.FontHeader
                .NormalColor = MainColor.Normal
            End With
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

        ' Runs after the control's colors have been applied, and still runs if that block threw
        ' and logged an error.
        MyBase.UpdateColor()
    End Sub

    ''' <summary>
    ''' The two activation handlers work in opposite directions: the control's Activated event marks
    ''' the module active in the base class, and its Active event brings this form to the front.
    ''' </summary>
    Private Sub wcBlockTrade1_Activated() Handles wcBlockTrade1.Activated
        MyBase.Active()
    End Sub

    Private Sub wcBlockTrade1_Active() Handles wcBlockTrade1.Active
        Me.Activate()
    End Sub

    ''' <summary>
    ''' The base override handles the control's OpenWith event directly and passes the chosen symbol
    ''' to the base implementation.
    ''' </summary>
    Protected Overloads Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcBlockTrade1.OpenWith
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    Private Sub wcBlockTrade1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcBlockTrade1.SendErrorMsg
        Me.SendErrorMsg(SubName, ErrorMsg)
    End Sub

    Private Sub wcBlockTrade1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcBlockTrade1.StartGetWs
        StartGetWs(Symbol, TypeSymbol)
    End Sub

    Private Sub wcBlockTrade1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcBlockTrade1.LoadComplete
        LoadComplete(Symbol, TypeSymbol)
    End Sub

    Protected Overloads Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub

    ''' <summary>
    ''' The dragged symbol and its color are passed to the main application, which handles the drop.
    ''' </summary>
    Private Sub wcBlockTrade1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcBlockTrade1.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    Private Sub wcBlockTrade1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcBlockTrade1.MouseLeaveColumn
        If wcBlockTrade1 IsNot Nothing Then
            My.Forms.mdiPortal.MouseLeaveColumn(bTooltimActive)
        End If
    End Sub

    Private Sub wcBlockTrade1_MouseOverColumn(ByVal strColumn As String) Handles wcBlockTrade1.MouseOverColumn
        If wcBlockTrade1 IsNot Nothing Then
            ' The control's PictureBox is passed as the anchor for the portal's column tooltip.
            My.Forms.mdiPortal.MouseOverColumn(wcBlockTrade1.PictureBox, strColumn)
        End If
    End Sub
End Class
