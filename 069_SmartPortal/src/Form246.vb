' Hosts a wcForm246 control inside a frmMainModule form and connects it to the portal's shared
' settings, symbol lists, colors and menus. NewControl must run first: it builds the control,
' fills it from MainConfig and MainGeneral, adds it, and only then wires the context menu and the
' color combo box. Assigning Controller triggers LoadTemplate, which picks the symbol list and
' starts the control's loading. Events raised by the control are passed on to the base class,
' frmMainAppRef or mdiPortal. The LoadComplete handler writes the loaded symbol back into
' Controller.InitialValue for later template loads.
Imports SmartControls
Imports prjForm246
Imports System.Xml.Serialization

Public Class Form246
    Inherits frmMainModule
    ''' <summary>
    ''' Stays Nothing until NewControl runs, which is why several members below check it before use.
    ''' </summary>
    Friend WithEvents wcForm2461 As prjForm246.wcForm246

    ''' <summary>
    ''' Connection settings and the user ID are copied onto the control before it is added to the
    ''' form.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                .wcForm2461 = New wcForm246
                .wcForm2461.Name = "wcForm2461"
                .wcForm2461.KeyAuth = MainConfig.UserID
                .wcForm2461.SetIProxy = MainConfig.Myproxy
                .wcForm2461.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcForm2461.SetMyKeepAlive = MainConfig.KeepAlive
                .wcForm2461.SetMySoapVersion = MainConfig.SoapVersion
                .wcForm2461.SetMyTimeOut = MainConfig.TimeoutWS
                .wcForm2461.Url = MainConfig.WebService
                .wcForm2461.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
                .wcForm2461.ContextMenuStrip = ContextMenuStrip1
                .wcForm2461.Dock = DockStyle.Fill
                Call .AddControl(.wcForm2461)

                ' The context menu and color setup come after this, because AddSetColorControls
                ' reads the control's ComboBox.
                RefControl = .wcForm2461

                Call MyBase.AddContextMenu()
                Call AddSetColorControls()
            End With
        Catch ex As Exception
            ' Errors are logged with type, method, message and line number rather than rethrown,
            ' so a failure here leaves setup partly done.
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when Authorize is True, and replaces ControlComboBoxs with a new list that holds
    ''' just this control's ComboBox.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Authorize = True Then
                ControlComboBoxs = New List(Of ComboBox)
                Call ControlComboBoxs.Add(wcForm2461.ComboBox)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Clears the combo box, then refills it from a shared list. ExcludeDW equal to "N" selects
    ''' arrSymbolListSet, and any other value selects arrSymbolListSetMaiExcludeDW.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        Try
            If Not wcForm2461 Is Nothing Then
                wcForm2461.ComboBox.Items.Clear()

                If MainGeneral.ExcludeDW = "N" Then
                    wcForm2461.ComboBox.Items.AddRange(arrSymbolListSet.ToArray)
                Else
                    wcForm2461.ComboBox.Items.AddRange(arrSymbolListSetMaiExcludeDW.ToArray)
                End If

                wcForm2461.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceSet
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Kept out of XML serialization. Each assignment reloads the template when Authorize is True.
    ''' </summary>
    <XmlIgnoreAttribute()> _
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(value As ModuleController)
            MyBase.Controller = value
            If Authorize = True Then
                Call LoadTemplate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A saved TEXT_SYMBOL_LIST parameter wins over InitialValue. For example, with the parameter
    ''' "" and InitialValue "X", SymbolList becomes "X" and InitialValue is cleared so it applies
    ''' only once. If both are empty, SymbolList is left as it is. LoadControl runs in all three
    ''' cases.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Dim Symbol As String = ""
        Try
            Symbol = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Nothing)

            If Symbol <> "" Then
                wcForm2461.SymbolList = Symbol
            ElseIf Controller.InitialValue <> "" Then
                wcForm2461.SymbolList = Controller.InitialValue
                Controller.InitialValue = ""
            End If
            Call wcForm2461.LoadControl()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Protected Overrides Sub ContextMenuStrip1_ItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub

    Public Overrides Sub UpdateAutoComplete()
        If Not wcForm2461 Is Nothing Then
            wcForm2461.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
        End If
    End Sub

    Public Overrides Sub UpdateFlash()

    End Sub

    ''' <summary>
    ''' Colors are parsed from HTML color strings, and FontSize goes through CInt. A parse failure
    ''' is caught and logged, and it skips every later step, including the link flags and menu
    ''' images.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcForm2461 Is Nothing Then Exit Sub

            wcForm2461.BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
            wcForm2461.GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)
            wcForm2461.FontSize = CInt(Controller.FontSize)
            wcForm2461.FontName = Controller.FontName

            Me.FormLink = Controller.Link1
            Me.FormLink2 = Controller.Link2
            Me.FormLink3 = Controller.Link3
            Me.FormLink4 = Controller.Link4

            ' Menu items are matched by their displayed text against the four link resource
            ' strings. A True flag shows image 3 from ImageList1 and a False flag clears the
            ' image. Items with other text are left untouched.
            Dim Item As ToolStripItem
            For Each Item In LinkToolStripMenuItem.DropDownItems
                Select Case Item.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If Me.FormLink = True Then
                            Item.Image = Me.ImageList1.Images.Item(3)
                        Else
                            Item.Image = Nothing
                        End If

                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If Me.FormLink2 = True Then
                            Item.Image = Me.ImageList1.Images.Item(3)
                        Else
                            Item.Image = Nothing
                        End If

                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If Me.FormLink3 = True Then
                            Item.Image = Me.ImageList1.Images.Item(3)
                        Else
                            Item.Image = Nothing
                        End If

                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If Me.FormLink4 = True Then
                            Item.Image = Me.ImageList1.Images.Item(3)
                        Else
                            Item.Image = Nothing
                        End If
                End Select
            Next

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Copies the global MainColor palette onto the control.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            ' Exit Sub leaves the whole method here, so MyBase.UpdateColor is also skipped when
            ' the control does not exist.
            If wcForm2461 Is Nothing Then Exit Sub

            With wcForm2461
                .DateTimeColor = MainColor.DateTime
                .ValueColor = MainColor.Value
                .NorMalColor = MainColor.Normal
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .HeaderBgColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .SortHeaderBgColor = MainColor.SortHeaderBg
            End With
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        ' Sits outside the Try, so the base class still updates its colors after a caught error.
        MyBase.UpdateColor()
    End Sub

    Private Sub wcForm2461_Active() Handles wcForm2461.Active
        Call MyBase.Active()
    End Sub

    ''' <summary>
    ''' Hands the dragged symbol and its color to the main application form.
    ''' </summary>
    Private Sub wcForm2461_Drag(strSymbol As String, Color As Color) Handles wcForm2461.Drag
        Call frmMainAppRef.Drag(strSymbol, Color)
    End Sub

    ''' <summary>
    ''' Storing the loaded symbol lets a later LoadTemplate with no saved parameter reload it.
    ''' </summary>
    Private Sub wcForm2461_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcForm2461.LoadComplete
        Controller.InitialValue = Symbol
        Call Me.LoadComplete(Symbol, TypeSymbol)
    End Sub

    ''' <summary>
    ''' Tooltip handling is delegated to the portal.
    ''' </summary>
    Private Sub wcForm2461_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcForm2461.MouseLeaveColumn
        If Not wcForm2461 Is Nothing Then
            Call mdiPortal.MouseLeaveColumn(bTooltimActive)
        End If
    End Sub

    ''' <summary>
    ''' The Handles clause routes the control's OpenWith event straight to the base implementation.
    ''' </summary>
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcForm2461.OpenWith
        Call MyBase.SetValue_OpenWith(Symbol)
    End Sub

    Private Sub wcForm2461_MouseOverColumn(ByVal strColumn As String) Handles wcForm2461.MouseOverColumn
        If Not wcForm2461 Is Nothing Then
            ' The control's PictureBox is passed along with the column name.
            Call mdiPortal.MouseOverColumn(wcForm2461.PictureBox, strColumn)
        End If
    End Sub

    Private Sub wcForm2461_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcForm2461.SendErrorMsg
        Call Me.SendErrorMsg(SubName, ErrorMsg)
    End Sub

    ''' <summary>
    ''' Forwards the start of a web-service request for this symbol to the form's own StartGetWs.
    ''' </summary>
    Private Sub wcForm2461_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcForm2461.StartGetWs
        Call Me.StartGetWs(Symbol, TypeSymbol)
    End Sub

End Class
