' Hosts a wcForecast control inside a portal module. NewControl builds the control from
' MainConfig, registers it, adds the context menu and, when Authorize is set, registers its combo
' box for coloring. Setting Controller calls LoadTemplate when Authorize is set, which applies the
' news EXCEPT_CATEGORY permission and picks a symbol list before the control loads.
' BackGroundProcess, RefreshProperties, UpdateColor, UpdateFlash and UpdateAutoComplete push
' shared lists, controller settings and global colors into the control, and each one skips its
' work while wcForecast1 is Nothing. Control events go to the portal, the main app or the base
' class, and LoadComplete saves the loaded symbol into Controller.InitialValue for the next
' LoadTemplate.
Partial Public Class Forecast
    Inherits frmMainModule

    Public Overrides Sub NewControl()
        Try
            With Me
                ' The control is created and configured from the shared MainConfig and MainGeneral
                ' values before it is added, docked to fill the module and tied to the module's
                ' context menu.
                Me.wcForecast1 = New prjForecast.wcForecast()
                Me.wcForecast1.Name = "wcForecast1"
                Me.wcForecast1.KeyAuth = MainConfig.UserID
                Me.wcForecast1.SetIProxy = MainConfig.Myproxy
                Me.wcForecast1.SetMyHttpVersion = MainConfig.ProtocalVersion
                Me.wcForecast1.SetMyKeepAlive = MainConfig.KeepAlive
                Me.wcForecast1.SetMySoapVersion = MainConfig.SoapVersion
                Me.wcForecast1.SetMyTimeOut = MainConfig.TimeoutWS
                Me.wcForecast1.Url = MainConfig.WebService
                Me.wcForecast1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
                Me.wcForecast1.ContextMenuStrip = ContextMenuStrip1
                Me.wcForecast1.Dock = DockStyle.Fill
                Call .AddControl(Me.wcForecast1)

                ' RefControl is pointed at the same instance, so the base class and this class
                ' work on one control.
                RefControl = Me.wcForecast1

                Call MyBase.AddContextMenu()
                Call Me.AddSetColorControls()
            End With
        Catch ex As Exception
            ' Failures are logged with the declaring type, method signature, message and line
            ' number instead of being rethrown. The module can therefore stay partly built, for
            ' example without its context menu.
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub AddSetColorControls()
        Try
            ' ControlComboBoxs is created only for authorized modules. Otherwise it keeps whatever
            ' value it already had.
            If Me.Authorize Then
                Me.ControlComboBoxs = New List(Of System.Windows.Forms.ComboBox)
                Call Me.ControlComboBoxs.Add(Me.wcForecast1.ComboBox)
            End If
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub BackGroundProcess()
        Try
            If Not Me.wcForecast1 Is Nothing Then
                ' The items are cleared before refilling, so repeated background runs do not pile
                ' up duplicate symbols.
                Me.wcForecast1.ComboBox.Items.Clear()
                ' Only the exact value "N" selects the full arrSymbolListSet. Any other value,
                ' including an empty string, selects arrSymbolListSetMaiExcludeDW.
                If MainGeneral.ExcludeDW = "N" Then
                    Call Me.wcForecast1.ComboBox.Items.AddRange(arrSymbolListSet.ToArray)
                Else
                    Call Me.wcForecast1.ComboBox.Items.AddRange(arrSymbolListSetMaiExcludeDW.ToArray)
                End If

                Me.wcForecast1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceSet
            End If
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    <System.Xml.Serialization.XmlIgnore>
    Public Overrides Property Controller As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(value As ModuleController)
            ' The base property is assigned first, so LoadTemplate reads the new controller's
            ' parameters and InitialValue.
            MyBase.Controller = value
            If (Me.Authorize) Then
                Call Me.LoadTemplate()
            End If
        End Set
    End Property


    Private Sub SetParamPermissionNews()
        Try
            If dictPermission.ContainsKey(FeatureType.News) Then
                For Each Param As clsParameters In dictPermission(FeatureType.News).ParamList
                    ' Only the first EXCEPT_CATEGORY parameter whose value is non-empty and not
                    ' "N" (any case) is used, and Exit For ignores later ones. The decoded text is
                    ' split on ';', so "A;B;" adds "A", "B" and an empty entry.
                    If Param.Name = "EXCEPT_CATEGORY" AndAlso Param.Value <> "" AndAlso Param.Value.ToUpper <> "N" Then
                        Me.wcForecast1.ExceptCatgory.AddRange(Decode(Param.Value).Split(";"c))
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub LoadTemplate()
        Dim strSymbolList As String = ""
        Try

            ' LoadTemplate uses wcForecast1 without a Nothing check. If it runs before NewControl,
            ' the resulting exception is caught and logged, and nothing loads.
            Me.SetParamPermissionNews()

            ' A saved TEXT_SYMBOL_LIST parameter takes priority. InitialValue, which LoadComplete
            ' writes, is used only when no list is saved. If both are empty, SymbolList keeps its
            ' current value.
            strSymbolList = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Nothing)
            If strSymbolList <> "" Then
                Me.wcForecast1.SymbolList = strSymbolList
            End If

            If Me.Controller.InitialValue <> "" AndAlso strSymbolList = "" Then
                Me.wcForecast1.SymbolList = Me.Controller.InitialValue
            End If

            ' LoadControl runs last, after the excluded categories and the symbol list have been
            ' set.
            Call Me.wcForecast1.LoadControl()

        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub

    Public Overrides Sub UpdateFlash()
        If Not Me.wcForecast1 Is Nothing Then
            Me.wcForecast1.Flash = ConvertFlagOption(MainGeneral.Flash)
        End If
    End Sub

    Public Overrides Sub UpdateAutoComplete()
        If Not Me.wcForecast1 Is Nothing Then
            Me.wcForecast1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
        End If
    End Sub

    Public Overrides Sub RefreshProperties()
        Try
            If Me.wcForecast1 Is Nothing Then
                Exit Sub
            End If
            ' ColorTranslator.FromHtml parses strings such as "#FF0000". A value it cannot parse,
            ' or a FontSize that CInt rejects, throws, and the remaining properties and link icons
            ' are then left unchanged.
            Me.wcForecast1.FlashColor = ColorTranslator.FromHtml(Me.Controller.FlashColor)
            Me.wcForecast1.BgColor = ColorTranslator.FromHtml(Me.Controller.BgColor)
            Me.wcForecast1.GridColor = ColorTranslator.FromHtml(Me.Controller.GridColor)
            Me.wcForecast1.FontSize = CInt(Me.Controller.FontSize)
            Me.wcForecast1.FontName = Me.Controller.FontName

            Me.FormLink = Me.Controller.Link1
            Me.FormLink2 = Me.Controller.Link2
            Me.FormLink3 = Me.Controller.Link3
            Me.FormLink4 = Me.Controller.Link4
            ' Menu items are matched by their displayed text against the resource strings. Image 3
            ' marks an enabled link and Nothing clears the mark, so ImageList1 needs at least four
            ' images.
            For Each item As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case item.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink Then
                            item.Image = Me.ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 Then
                            item.Image = Me.ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 Then
                            item.Image = Me.ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 Then
                            item.Image = Me.ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If

                End Select
            Next

        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub UpdateColor()
        Try
            ' Exit Sub leaves the whole method here, so MyBase.UpdateColor is skipped while no
            ' control exists. It still runs when an assignment inside the Try throws.
            If Me.wcForecast1 Is Nothing Then
                Exit Sub
            End If
            With Me.wcForecast1
                .DateTimeColor = MainColor.DateTime
                .NorMalColor = MainColor.Normal
                .ValueColor = MainColor.Value
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .FlashColor = MainColor.Flash
                .FontColor = MainColor.FontNews
                .HeaderBgColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .SubHeaderBgColor = MainColor.SubHeaderBg
            End With

        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        MyBase.UpdateColor()
    End Sub


    Private Sub wcForecast1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcForecast1.MouseLeaveColumn
        If Not Me.wcForecast1 Is Nothing Then
            ' Tooltip handling is delegated to mdiPortal, which is shared by all modules.
            mdiPortal.MouseLeaveColumn(bTooltimActive)
        End If
    End Sub
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcForecast1.OpenWith
        MyBase.SetValue_OpenWith(Symbol)
    End Sub
    Private Sub wcForecast1_Active() Handles wcForecast1.Active
        MyBase.Active()
    End Sub

    Private Sub wcForecast1_DoubleClickColumn(ByVal NewsID As String) Handles wcForecast1.DoubleClickColumn
        ' Double-clicking a row opens that news item's detail by its ID, with the other arguments
        ' empty and the boolean set to True.
        mdiPortal.OpenNewsDetail(NewsID, "", "", True, "", "", "", "")
    End Sub

    Private Sub wcForecast1_Drag(ByVal strSymbol As String, ByVal Color As System.Drawing.Color) Handles wcForecast1.Drag
        frmMainAppRef.Drag(strSymbol, Color)
    End Sub

    Private Sub wcForecast1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcForecast1.LoadComplete
        ' The symbol is stored before the base LoadComplete runs, so a later LoadTemplate reloads
        ' it when no symbol list parameter is saved.
        Me.Controller.InitialValue = Symbol
        LoadComplete(Symbol, TypeSymbol)
    End Sub

    Private Sub wcForecast1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcForecast1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub

    Private Sub wcForecast1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcForecast1.StartGetWs
        StartGetWs(Symbol, TypeSymbol)
    End Sub

    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub

    Private Sub wcForecast1_MouseOverColumn(ByVal strColumn As String) Handles wcForecast1.MouseOverColumn
        If Not Me.wcForecast1 Is Nothing Then
            ' The control's PictureBox is passed along with the column text, so mdiPortal can
            ' position its hover display on that surface.
            mdiPortal.MouseOverColumn(Me.wcForecast1.PictureBox, strColumn)
        End If
    End Sub
End Class
