''' <summary>
''' Hosts a prjFundamental.wcFundamental control inside a frmMainModule window and connects it to
''' the portal's global settings. NewControl creates and configures the control from MainConfig and
''' MainGeneral. Assigning Controller triggers LoadTemplate when the module is authorized.
''' LoadTemplate applies news-category exclusions from the News permission, picks a symbol list,
''' then loads the control. BackGroundProcess, the Update methods and RefreshProperties later push
''' shared symbol lists, colors, fonts and link flags into it, and the event handlers forward the
''' control's events to the base class or to mdiPortal. Most methods log exceptions through
''' AddErrorToLog instead of rethrowing them.
''' </summary>
Public Class Fundamental
    Inherits frmMainModule
    ''' <summary>
    ''' Stays Nothing until NewControl assigns it, which is why several methods check for Nothing
    ''' first; the Handles clauses below bind to whatever instance is assigned here.
    ''' </summary>
    Friend WithEvents wcFundamental1 As prjFundamental.wcFundamental


#Region " Overriden method "
    ''' <summary>
    ''' The order matters: the control is added and set as RefControl before the base context menu
    ''' is built, and AddSetColorControls runs last because it reads wcFundamental1.ComboBox. An
    ''' exception part way skips the remaining steps and is only logged, so the field can be
    ''' assigned without the control having been added.
    ''' </summary>
    Public Overrides Sub NewControl()
        ' Declared up front so that the Catch clause below reuses this variable instead of
        ' declaring its own.
        Dim ex As Exception
        Try
            wcFundamental1 = New prjFundamental.wcFundamental
            wcFundamental1.Name = "wcFundamental1"
            wcFundamental1.KeyAuth = mdlMain.MainConfig.UserID
            wcFundamental1.SetIProxy = mdlMain.MainConfig.Myproxy
            wcFundamental1.SetMyHttpVersion = mdlMain.MainConfig.ProtocalVersion
            wcFundamental1.SetMyKeepAlive = mdlMain.MainConfig.KeepAlive
            wcFundamental1.SetMySoapVersion = mdlMain.MainConfig.SoapVersion
            wcFundamental1.SetMyTimeOut = mdlMain.MainConfig.TimeoutWS
            wcFundamental1.Url = mdlMain.MainConfig.WebService
            wcFundamental1.AutoComplete = mdlFunctions.ConvertFlagOption(mdlMain.MainGeneral.AutoComplete)
            wcFundamental1.ContextMenuStrip = Me.ContextMenuStrip1
            wcFundamental1.Dock = DockStyle.Fill
            Me.AddControl(wcFundamental1)
            Me.RefControl = Me.wcFundamental1
            Call MyBase.AddContextMenu()
            Call AddSetColorControls()
        Catch ex
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Only authorized modules register the combo box; otherwise ControlComboBoxs is left as it
    ''' was. Each call replaces the list with a new one holding just this combo box.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If (Me.Authorize) Then
                Me.ControlComboBoxs = New List(Of ComboBox)
                Me.ControlComboBoxs.Add(wcFundamental1.ComboBox)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Items are cleared first so repeated calls do not stack duplicates. The ExcludeDW test is an
    ''' exact match on "N", so any other value, including "" or "n", selects the list without DW
    ''' entries.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        Try
            If Not wcFundamental1 Is Nothing Then
                wcFundamental1.ComboBox.Items.Clear()
                If mdlMain.MainGeneral.ExcludeDW = "N" Then
                    wcFundamental1.ComboBox.Items.AddRange(mdlMain.arrSymbolListSet.ToArray)
                Else
                    wcFundamental1.ComboBox.Items.AddRange(mdlMain.arrSymbolListSetMaiExcludeDW.ToArray)
                End If


                ' The combo box is given the shared custom source object from mdlMain rather than
                ' a list built here.
                wcFundamental1.ComboBox.AutoCompleteCustomSource = mdlMain.AutoCPCustomSourceSet
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the controller out of XML serialization of the module.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            ' The base value is stored before LoadTemplate runs so that it reads the new
            ' controller; an unauthorized module keeps the controller but loads nothing.
            MyBase.Controller = value
            If Me.Authorize = True Then
                Me.LoadTemplate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Scans the News permission parameters for the first EXCEPT_CATEGORY whose value is neither
    ''' empty nor "N" (any case), decodes it and splits it on semicolons. For example, a decoded
    ''' "A;B" appends "A" and "B" to ExceptCatgory. Exit For stops at that first match, and nothing
    ''' happens when there is no News permission.
    ''' </summary>
    Private Sub SetParamPermissionNews()
        Try
            If mdlMain.dictPermission.ContainsKey(FeatureType.News) = True Then
                For Each param As clsParameters In mdlMain.dictPermission(FeatureType.News).ParamList
                    If param.Name = "EXCEPT_CATEGORY" AndAlso param.Value <> "" AndAlso param.Value.ToUpper <> "N" Then
                        Me.wcFundamental1.ExceptCatgory.AddRange(Decode(param.Value).Split(";"c))
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub LoadTemplate()
        Dim SymbolList As String = ""
        Try
            Call SetParamPermissionNews()

            ' In VB a Nothing string compares equal to "", so a missing parameter is handled by
            ' the empty checks below.
            SymbolList = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Nothing)

            ' The controller's InitialValue is used only when no saved list exists, and it is
            ' cleared so that it applies once; later reloads without a saved list do not reuse it.
            If SymbolList = "" AndAlso Controller.InitialValue <> "" Then
                SymbolList = Controller.InitialValue

                Controller.InitialValue = ""
            End If

            ' An empty result leaves the control's current SymbolList untouched, but LoadControl
            ' runs either way.
            If SymbolList <> "" Then
                Me.wcFundamental1.SymbolList = SymbolList
            End If
            Me.wcFundamental1.LoadControl()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub

    ''' <summary>
    ''' Unlike most methods here, this one and UpdateAutoComplete have no Try, so exceptions from
    ''' the setters reach the caller.
    ''' </summary>
    Public Overrides Sub UpdateFlash()
        If Not wcFundamental1 Is Nothing Then
            wcFundamental1.Flash = mdlFunctions.ConvertFlagOption(MainGeneral.Flash)
        End If
    End Sub
    Public Overrides Sub UpdateAutoComplete()
        If Not wcFundamental1 Is Nothing Then
            wcFundamental1.AutoComplete = mdlFunctions.ConvertFlagOption(MainGeneral.AutoComplete)
        End If
    End Sub
    ''' <summary>
    ''' Colors are parsed from HTML color strings, such as "#FF0000" or a named color. An unparsable
    ''' color or a non-numeric FontSize throws, and the rest is skipped, including the link menu
    ''' images.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcFundamental1 Is Nothing Then Exit Sub
            wcFundamental1.FlashColor = System.Drawing.ColorTranslator.FromHtml(Me.Controller.FlashColor)
            wcFundamental1.BgColor = System.Drawing.ColorTranslator.FromHtml(Me.Controller.BgColor)
            wcFundamental1.GridColor = System.Drawing.ColorTranslator.FromHtml(Me.Controller.GridColor)
            wcFundamental1.FontSize = CInt(Me.Controller.FontSize)
            wcFundamental1.FontName = Me.Controller.FontName

            Me.FormLink = Me.Controller.Link1
            Me.FormLink2 = Me.Controller.Link2
            Me.FormLink3 = Me.Controller.Link3
            Me.FormLink4 = Me.Controller.Link4
            ' Link items are matched by their displayed text against the resource strings. A set
            ' flag shows image 3 of ImageList1 and a cleared flag removes the image, while items
            ' matching no link text are left alone.
            For Each item As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case item.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If Me.FormLink = True Then
                            item.Image = ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If Me.FormLink2 = True Then
                            item.Image = ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If Me.FormLink3 = True Then
                            item.Image = ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If Me.FormLink4 = True Then
                            item.Image = ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Exit Sub leaves the whole method, so when the control is Nothing, MyBase.UpdateColor is
    ''' skipped as well. An exception from a setter is logged, and the base update still runs after
    ''' the Try.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcFundamental1 Is Nothing Then Exit Sub
            ' BgColor, GridColor and FlashColor are also set by RefreshProperties, so whichever of
            ' the two methods runs last decides them.
            With Me.wcFundamental1
                .NorMalColor = mdlMain.MainColor.Normal
                .BuyColor = mdlMain.MainColor.Buy
                .SellColor = mdlMain.MainColor.Sell
                .DateTimeColor = mdlMain.MainColor.DateTime
                .ValueColor = mdlMain.MainColor.Value
                .BgColor = mdlMain.MainColor.Bg
                .GridColor = mdlMain.MainColor.Grid
                .FlashColor = mdlMain.MainColor.Flash
                .FontColor = mdlMain.MainColor.FontNews

                .HeaderBgColor = mdlMain.MainColor.HeaderBg
                .FontHeaderColor = mdlMain.MainColor.FontHeader
                .SubHeaderBgColor = mdlMain.MainColor.SubHeaderBg
                .FontRemarkColor = mdlMain.MainColor.FontRemark

            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
        MyBase.UpdateColor()
    End Sub
#End Region

#Region " Handles "
    Private Sub wcFundamental1_Active() Handles wcFundamental1.Active
        MyBase.Active()
    End Sub

    ''' <summary>
    ''' Only the news ID is passed along, with empty strings and True for the remaining arguments.
    ''' </summary>
    Private Sub wcFundamental1_DoubleClickColumn(ByVal NewsID As String) Handles wcFundamental1.DoubleClickColumn
        mdiPortal.OpenNewsDetail(NewsID, "", "", True, "", "", "", "")
    End Sub
    Private Sub wcFundamental1_Drag(ByVal strSymbol As String, ByVal Color As System.Drawing.Color) Handles wcFundamental1.Drag
        mdlMain.frmMainAppRef.Drag(strSymbol, Color)
    End Sub
    Private Sub wcFundamental1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcFundamental1.LoadComplete
        Me.LoadComplete(Symbol, TypeSymbol)
    End Sub
    Private Sub wcFundamental1_OpenForecast(ByVal Symbol As String) Handles wcFundamental1.OpenForecast
        mdiPortal.OpenForecast(Symbol)
    End Sub
    Private Sub wcFundamental1_OpenForm246(ByVal Symbol As String) Handles wcFundamental1.OpenForm246
        mdiPortal.OpenForm246(Symbol)
    End Sub

    Private Sub wcFundamental1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcFundamental1.SendErrorMsg
        Me.SendErrorMsg(SubName, ErrorMsg)
    End Sub
    Private Sub wcFundamental1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcFundamental1.StartGetWs
        Me.StartGetWs(Symbol, TypeSymbol)
    End Sub

    ''' <summary>
    ''' Both overrides the base method and handles the control's OpenWith event, sending it to the
    ''' base implementation.
    ''' </summary>
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcFundamental1.OpenWith
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub

    Private Sub wcFundamental1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcFundamental1.MouseLeaveColumn
        If Not wcFundamental1 Is Nothing Then
            mdiPortal.MouseLeaveColumn(bTooltimActive)
        End If
    End Sub

    Private Sub wcFundamental1_MouseOverColumn(ByVal strColumn As String) Handles wcFundamental1.MouseOverColumn
        If Not wcFundamental1 Is Nothing Then
            ' Passes the control's PictureBox along with the hovered column name.
            mdiPortal.MouseOverColumn(Me.wcFundamental1.PictureBox, strColumn)
        End If
    End Sub
#End Region


End Class
