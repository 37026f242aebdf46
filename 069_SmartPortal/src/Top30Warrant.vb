' Hosts a third-party warrant grid control inside a portal module window and connects it to the
' module's saved settings and to the main portal. NewControl builds the control and gives it
' connection settings and shared dictionaries. Assigning Controller then triggers LoadTemplate,
' which pushes the saved warrant value and type into the control and starts its load. Whenever the
' control reports ItemChanged, UpdateController writes those values back. The remaining handlers
' pass the control's events on to the base module, mdiPortal or the main form, and bAction follows
' the control's loading state.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports SmartPortal.Constant
Imports System.Drawing
Imports System.Reflection
Imports System.Xml.Serialization
Imports TorneRel.Windows.Forms

Public Class Top30Warrant
    Inherits frmMainModule

    Friend WithEvents wcTop30Warrant1 As TorneRel.Windows.Forms.Top30Warrant.wcTop30Warrant

    ''' <summary>
    ''' Set to False by the EnabledLoading event and back to True by DisabledLoading, so it is False
    ''' while the control reports that it is loading.
    ''' </summary>
    Private bAction As Boolean = True
    Public Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' Gives the control the user ID, proxy, HTTP and SOAP versions, keep-alive, timeout and
    ''' service URL from MainConfig before it is added. RefControl is set and AddContextMenu is
    ''' called only after the control exists and has ContextMenuStrip1. AddSetColorControls comes
    ''' last because it reads the control's combo boxes. An exception is only logged, so the control
    ''' can be left partly configured.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                .wcTop30Warrant1 = New TorneRel.Windows.Forms.Top30Warrant.wcTop30Warrant
                .wcTop30Warrant1.Name = "wcTop30Warrant1"
                .wcTop30Warrant1.KeyAuth = MainConfig.UserID
                .wcTop30Warrant1.SetIProxy = MainConfig.Myproxy
                .wcTop30Warrant1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcTop30Warrant1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcTop30Warrant1.SetMySoapVersion = MainConfig.SoapVersion
                .wcTop30Warrant1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcTop30Warrant1.URL = MainConfig.WebService
                .wcTop30Warrant1.ContextMenuStrip = Me.ContextMenuStrip1
                .wcTop30Warrant1.Dock = DockStyle.Fill
                .wcTop30Warrant1.DateNow = MainConfig.DateTimeServer
                .wcTop30Warrant1.dictShareType = mdlMain.dictShareType
                .wcTop30Warrant1.dictShareTypeIsWarrant = mdlMain.dictShareTypeIsWarrant
                .AddControl(.wcTop30Warrant1)
                Me.RefControl = .wcTop30Warrant1
                MyBase.AddContextMenu()
                .AllowDrop = False
                Me.AddSetColorControls()
            End With
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Only when Authorize is true is ControlComboBoxs replaced with a new list holding the
    ''' control's value and type combo boxes. Otherwise the existing list is kept unchanged.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Authorize Then
                ControlComboBoxs = New List(Of ComboBox)
                ControlComboBoxs.Add(Me.wcTop30Warrant1.ComboBoxValue1)
                ControlComboBoxs.Add(Me.wcTop30Warrant1.ComboBoxType1)
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' XmlIgnore keeps the controller out of XML serialization. When Authorize is true, the setter
    ''' calls LoadTemplate, which uses wcTop30Warrant1. NewControl must therefore run before
    ''' Controller is assigned; otherwise the failure is only logged.
    ''' </summary>
    <XmlIgnore()> Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            If Authorize Then
                LoadTemplate()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Reads the saved warrant value and type under the same resource keys that UpdateController
    ''' writes.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Dim strWarrantValue As String = ""
        Dim strWarrantType As String = ""
        Dim InitialValue As String = ""
        Try
            strWarrantValue = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_WARRANT_VALUE, Nothing)
            strWarrantType = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_WARRANT_TYPE, Nothing)
            InitialValue = Controller.InitialValue.ToUpper
            ' An empty InitialValue is the normal restore: each saved parameter is applied only if
            ' it is non-empty, so blanks keep the control's own defaults. For example, a value of
            ' "" and a type of "A" set only WarrantType. A non-empty InitialValue copies both
            ' values even when they are blank. It is then cleared, so this branch applies only
            ' once.
            If InitialValue = "" Then
                If strWarrantValue <> "" Then
                    Me.wcTop30Warrant1.WarrantValue = strWarrantValue
                End If
                If strWarrantType <> "" Then
                    Me.wcTop30Warrant1.WarrantType = strWarrantType
                End If
            Else
                Me.wcTop30Warrant1.WarrantValue = strWarrantValue
                Me.wcTop30Warrant1.WarrantType = strWarrantType
                Controller.InitialValue = ""
            End If
            ' dictIPO is assigned before LoadControl so that the load can see it.
            Me.wcTop30Warrant1.dictIPO = mdlMain.dictIPO
            Me.wcTop30Warrant1.LoadControl()
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Stores the control's current value and type, then lets the base class persist the rest. The
    ''' ItemChanged handler calls this after every change in the control.
    ''' </summary>
    Public Overrides Sub UpdateController()
        Try
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_WARRANT_VALUE, Me.wcTop30Warrant1.WarrantValue)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_WARRANT_TYPE, Me.wcTop30Warrant1.WarrantType)
            MyBase.UpdateController()
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Adds no handling of its own, so every context menu click is processed by the base class.
    ''' </summary>
    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)

        MyBase.ContextMenuStrip1_ItemClicked(sender, e)

    End Sub

    ''' <summary>
    ''' Overridden with an empty body, so the base behaviour does not run for this module.
    ''' </summary>
    Public Overrides Sub UpdateAutoComplete()
    End Sub


    ''' <summary>
    ''' Also empty, so no flash update happens in this module.
    ''' </summary>
    Public Overrides Sub UpdateFlash()

    End Sub


    ''' <summary>
    ''' Returns early if NewControl has not created the control yet. Colors arrive as HTML strings,
    ''' such as "#000000", and are converted with ColorTranslator.FromHtml. An unparsable string
    ''' ends the refresh in the catch block.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If Me.wcTop30Warrant1 Is Nothing Then
                Exit Sub
            End If
            'Volume Setting 
            Me.UpdateDisplayVolume()
            'Color
            Me.wcTop30Warrant1.BgColor = ColorTranslator.FromHtml(Me.Controller.BgColor)
            Me.wcTop30Warrant1.GridColor = ColorTranslator.FromHtml(Me.Controller.GridColor)
            Me.wcTop30Warrant1.FontSize = Me.Controller.FontSize
            Me.wcTop30Warrant1.FontName = Me.Controller.FontName
            FormLink = Me.Controller.Link1
            FormLink2 = Me.Controller.Link2
            FormLink3 = Me.Controller.Link3
            FormLink4 = Me.Controller.Link4
            ' Menu items are matched by their display text, so each resource text must equal the
            ' item's Text. An item whose link flag is set shows image index 3 of ImageList1;
            ' otherwise its image is removed.
            For Each oMenu As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case oMenu.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink Then
                            oMenu.Image = Me.ImageList1.Images(3)
                        Else
                            oMenu.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 Then
                            oMenu.Image = Me.ImageList1.Images(3)
                        Else
                            oMenu.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 Then
                            oMenu.Image = Me.ImageList1.Images(3)
                        Else
                            oMenu.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 Then
                            oMenu.Image = Me.ImageList1.Images(3)
                        Else
                            oMenu.Image = Nothing
                        End If
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub UpdateDisplayVolume()
        If Me.wcTop30Warrant1 IsNot Nothing Then
            ' Converts the global DisplayVolume option into the form the control expects, and only
            ' after the control exists.
            Me.wcTop30Warrant1.DisplayVolume = ConvertFlagOption(MainGeneral.DisplayVolume)
        End If
    End Sub


    ''' <summary>
    ''' Copies the global palette onto the control.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If Me.wcTop30Warrant1 Is Nothing Then
                Exit Sub
            End If
            With Me.wcTop30Warrant1
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .DownColor = MainColor.Down
                .VolumeColor = MainColor.Volume
                .ValueColor = MainColor.Value
                .CeilingColor = MainColor.Ceiling
                .FloorColor = MainColor.Floor
                .NormalColor = MainColor.Normal
                .AvgColor = MainColor.Avg
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .HeaderBgColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .SortHeaderBgColor = MainColor.SortHeaderBg
                .DateTimeColor = MainColor.DateTime
            End With
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        ' Runs outside the Try block, so the base color update still happens when the copy above
        ' fails.
        MyBase.UpdateColor()
    End Sub


    Private Sub wcTop30Warrant1_Active() Handles wcTop30Warrant1.Active
        MyBase.Active()
    End Sub

    ''' <summary>
    ''' Column is compared numerically, so the text "2" matches 2. Column 2 opens a graph for the
    ''' symbol. Column 3 sends the symbol to the first enabled link, in the order 1 to 4. For
    ''' example, with link 1 off and links 2 and 3 on, LinkModuleNumber becomes 2.
    ''' </summary>
    Private Sub wcTop30Warrant1_DoubleClickColumn(ByVal Symbol As String, ByVal Column As String) Handles wcTop30Warrant1.DoubleClickColumn
        If Symbol <> "" Then
            If Column = 2 Then
                mdiPortal.OpenGraph(Symbol)
            ElseIf Column = 3 Then
                If FormLink = True Then
                    mdlMain.LinkModuleNumber = 1
                ElseIf FormLink2 = True Then
                    mdlMain.LinkModuleNumber = 2
                ElseIf FormLink3 = True Then
                    mdlMain.LinkModuleNumber = 3
                ElseIf FormLink4 = True Then
                    mdlMain.LinkModuleNumber = 4
                Else
                    mdlMain.LinkModuleNumber = -1
                End If

                ' With no link enabled, LinkModuleNumber is -1 and nothing is sent.
                If mdlMain.LinkModuleNumber <> -1 Then
                    ' A double-click while the worker is busy is dropped rather than queued. The
                    ' message is "SET;" plus the trimmed symbol, so " ABC " is sent as "SET;ABC".
                    If Not mdiPortal.bgWorkerSendSymbolLink.IsBusy Then
                        mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET;" & Symbol.Trim)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves every item change to the controller. Any exception is swallowed without logging.
    ''' </summary>
    Private Sub wcTop30Warrant1_ItemChanged() Handles wcTop30Warrant1.ItemChanged
        Try
            Me.UpdateController()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Passes the symbol and type of the completed load to the base module.
    ''' </summary>
    Private Sub wcTop30Warrant1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcTop30Warrant1.LoadComplete
        Me.LoadComplete(Symbol, TypeSymbol)
    End Sub

    ''' <summary>
    ''' The portal handles the tooltip state when the mouse leaves a column.
    ''' </summary>
    Private Sub wcTop30Warrant1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcTop30Warrant1.MouseLeaveColumn
        If Me.wcTop30Warrant1 Is Nothing Then
            Exit Sub
        End If
        mdiPortal.MouseLeaveColumn(bTooltimActive)
    End Sub

    ''' <summary>
    ''' Opening a symbol with another module is left entirely to the base implementation.
    ''' </summary>
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcTop30Warrant1.OpenWith
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    Private Sub wcTop30Warrant1_MouseOverColumn(ByVal strColumn As String) Handles wcTop30Warrant1.MouseOverColumn
        If Me.wcTop30Warrant1 Is Nothing Then
            Exit Sub
        End If

        ' The control's PictureBox is passed so the portal can position the column tooltip against
        ' it.
        mdiPortal.MouseOverColumn(Me.wcTop30Warrant1.PictureBox, strColumn)
    End Sub

    ''' <summary>
    ''' Control errors are reported through the module's own error path.
    ''' </summary>
    Private Sub wcTop30Warrant1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcTop30Warrant1.SendErrorMsg
        Me.SendErrorMsg(SubName, ErrorMsg)
    End Sub

    ''' <summary>
    ''' Forwards the start of a web-service request for the symbol and its type.
    ''' </summary>
    Private Sub wcTop30Warrant1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcTop30Warrant1.StartGetWs
        Me.StartGetWs(Symbol, TypeSymbol)
    End Sub

    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub

    Private Sub wcTop30Warrant1_Drag(ByVal strSymbol As String, ByVal Color As Color) Handles wcTop30Warrant1.Drag
        ' Dragging is handled by the main application form, which receives the symbol and its
        ' color.
        frmMainAppRef.Drag(strSymbol, Color)
    End Sub

    ''' <summary>
    ''' Shows the module's loading indicator and marks bAction False until DisabledLoading arrives.
    ''' </summary>
    Private Sub wcTop30Warrant1_EnabledLoading() Handles wcTop30Warrant1.EnabledLoading
        If Me.wcTop30Warrant1 Is Nothing Then
            Exit Sub
        End If
        Me.SetShowLoading()
        bAction = False
    End Sub

    ''' <summary>
    ''' Hides the loading indicator and sets bAction back to True.
    ''' </summary>
    Private Sub wcTop30Warrant1_DisabledLoading() Handles wcTop30Warrant1.DisabledLoading
        If Me.wcTop30Warrant1 Is Nothing Then
            Exit Sub
        End If
        Me.SetHideLoading()
        bAction = True
    End Sub
End Class
