' Hosts a dividend-analysis control inside a portal module form, wiring connection settings,
' permissions, saved parameters and colors into it and relaying its events back to the portal.
' NewControl builds, docks and registers the control. Assigning Controller then triggers
' LoadTemplate when authorized, which resolves symbol, interval and year range before calling
' LoadControl. BackGroundProcess fills the symbol combo box, and DataInText filters real-time
' lines by symbol before the base class sees them. The ItemChange handler writes the user's
' choices back to the controller under the same keys LoadTemplate reads, so a reopened module
' restores them.
Imports prjDividendAnalysis
Imports System.Windows.Forms
Imports System.Reflection

Public Class DividendAnalysis
    Inherits frmMainModule
    ''' <summary>Interval (ms) of the queue that hands real-time lines to the control, as UseQueue takes it.</summary>
    Public Enum QueueLevel
        Low = 1
    End Enum

    ''' <summary>
    ''' Builds the control and copies the web-service connection settings from MainConfig onto it.
    ''' Registration steps come after the control exists: AddSetToolStripColor reads its ComboBox,
    ''' so calling it earlier would fail on a null control.
    ''' </summary>
    Public Overrides Sub NewControl()
        wcDividendAnalysis1 = New wcDividendAnalysis
        wcDividendAnalysis1.Name = "wcVolumeAtPrice1"
        wcDividendAnalysis1.KeyAuth = MainConfig.UserID
        wcDividendAnalysis1.SetIProxy = MainConfig.Myproxy
        wcDividendAnalysis1.SetMyHttpVersion = MainConfig.ProtocalVersion
        wcDividendAnalysis1.SetMyKeepAlive = MainConfig.KeepAlive
        wcDividendAnalysis1.SetMySoapVersion = MainConfig.SoapVersion
        wcDividendAnalysis1.SetMyTimeOut = MainConfig.TimeoutWS
        wcDividendAnalysis1.URL = MainConfig.WebService
        wcDividendAnalysis1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
        wcDividendAnalysis1.ContextMenuStrip = ContextMenuStrip1
        wcDividendAnalysis1.Dock = DockStyle.Fill
        AddControl(wcDividendAnalysis1)
        MyBase.RefControl() = wcDividendAnalysis1
        MyBase.AddContextMenu()
        ' Passes the Low level, whose value is 1.
        Call UseQueue(QueueLevel.Low, False)
        AddSetToolStripColor()
    End Sub

    ''' <summary>
    ''' Runs only when Authorize is set. It replaces ControlComboBoxs with a fresh list holding just
    ''' this control's combo box; otherwise the existing list is left as it was. As in the other
    ''' methods, errors are logged with the class, method, message and line number rather than
    ''' rethrown.
    ''' </summary>
    Private Sub AddSetToolStripColor()
        Try
            If Authorize Then
                ControlComboBoxs = New List(Of ComboBox)
                ControlComboBoxs.Add(wcDividendAnalysis1.ComboBox)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & _
                          ", " & Reflection.MethodBase.GetCurrentMethod.ToString & _
                          " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Drops messages that CheckMsg rejects. A non-empty Symbol must equal SymbolList exactly, so
    ''' Symbol "ABC" with SymbolList "XYZ" is discarded. An empty Symbol always passes through to
    ''' the base handler.
    ''' </summary>
    Public Overloads Overrides Sub DataInText(ByVal Text As String, ByVal MsgType As String, ByVal Symbol As String)
        Try
            If Not CheckMsg(MsgType) = True Then Exit Sub
            If Not Symbol = "" Then
                If wcDividendAnalysis1.SymbolList <> Symbol Then Exit Sub
            End If
            MyBase.DataInText(Text, MsgType, Symbol)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & _
                          ", " & Reflection.MethodBase.GetCurrentMethod.ToString & _
                          " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The items are cleared whether or not the DividendAnalysis permission exists, so without it
    ''' the combo box ends empty and has no custom autocomplete source.
    ''' </summary>
    Public Overloads Overrides Sub BackGroundProcess()
        Try
            If wcDividendAnalysis1 Is Nothing Then Exit Sub
            wcDividendAnalysis1.ComboBox.Items.Clear()
            If dictPermission.ContainsKey(FeatureType.DividendAnalysis) = True Then
                wcDividendAnalysis1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceSet
            End If
            If dictPermission.ContainsKey(FeatureType.DividendAnalysis) = True Then
                ' Only the exact value "N" selects the full list; any other value, including an
                ' empty one, selects the list that excludes DW symbols.
                If MainGeneral.ExcludeDW = "N" Then
                    wcDividendAnalysis1.ComboBox.Items.AddRange(arrSymbolListSet.ToArray)
                Else
                    wcDividendAnalysis1.ComboBox.Items.AddRange(arrSymbolListSetMaiExcludeDW.ToArray)
                End If

            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & _
                          ", " & Reflection.MethodBase.GetCurrentMethod.ToString & _
                          " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' XmlIgnore keeps the controller out of XML serialization. The setter stores the value and
    ''' then loads the template when authorized, so assigning a controller is what starts loading.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            If Authorize = True Then
                LoadTemplate()
            End If

        End Set
    End Property

    ''' <summary>
    ''' Starts from interval "5" and an empty symbol. A non-empty InitialValue takes precedence over
    ''' saved parameters.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            Dim strSymbol As String = ""
            Dim strInterval As String = "5"
            Dim strFromYear As String = ""
            Dim strToYear As String = ""

            If Not Controller.InitialValue = "" Then
                Dim strArr() As String = Nothing
                ' InStr returns a position, and any non-zero position counts as True. InitialValue
                ' has the form "encodedSymbol#interval": "X#10" gives the decoded "X" and interval
                ' "10". Split on a string containing "#" yields at least two parts, so strArr(1)
                ' exists. On this path the interval is only checked for being numeric, so "0" or
                ' "-3" is accepted.
                If InStr(Controller.InitialValue, "#", CompareMethod.Text) Then
                    strArr = Split(Controller.InitialValue, "#")
                    If Not strArr(0) Is Nothing Then
                        strSymbol = oEncryptDecrypt.Decode(strArr(0))
                    End If
                    If Not strArr(1) Is Nothing Then
                        If IsNumeric(strArr(1)) Then
                            strInterval = strArr(1)
                        End If
                    End If
                Else
                    ' Without "#", the whole value is the encoded symbol and the interval stays
                    ' "5".
                    strSymbol = oEncryptDecrypt.Decode(Controller.InitialValue)
                End If
            Else
                ' Saved parameters are used only when a symbol list was stored. The saved interval
                ' replaces "5" only if it is numeric and above zero; with no stored symbol the
                ' saved interval is ignored.
                If Not Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST) = "" Then
                    strSymbol = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                    If IsNumeric(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_INTERVAL)) Then
                        If CDbl(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_INTERVAL)) > 0 Then
                            strInterval = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_INTERVAL)
                        End If
                    End If
                End If

            End If
            ' Writes the chosen interval back, so the controller always holds the value the
            ' control is loaded with.
            If IsNumeric(strInterval) Then
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_INTERVAL, strInterval)
            End If
            wcDividendAnalysis1.IsBuddhistDate = booBudistDate
            strFromYear = Controller.GetParameter("DevidendFromYear")
            strToYear = Controller.GetParameter("DevidendToYear")
            wcDividendAnalysis1.FromYear = strFromYear
            wcDividendAnalysis1.ToYear = strToYear
            wcDividendAnalysis1.SymbolList = strSymbol
            ' CInt rounds to the nearest even number on halves, so a stored "2.5" becomes 2.
            wcDividendAnalysis1.Interval = CInt(strInterval)
            ' Clearing InitialValue makes any later LoadTemplate call fall back to the saved
            ' parameters instead of replaying the same initial value.
            Controller.InitialValue = ""
            wcDividendAnalysis1.LoadControl()

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & _
                          ", " & Reflection.MethodBase.GetCurrentMethod.ToString & _
                          " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Left empty, so flash updates have no effect on this module.
    ''' </summary>
    Public Overrides Sub UpdateFlash()

    End Sub

    ''' <summary>
    ''' Re-reads the global autocomplete flag. The guard covers calls made before NewControl has
    ''' created the control.
    ''' </summary>
    Public Overrides Sub UpdateAutoComplete()
        If wcDividendAnalysis1 Is Nothing Then Exit Sub
        wcDividendAnalysis1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
    End Sub

    ''' <summary>
    ''' Colors are parsed from HTML color strings. An invalid string throws, the exception is
    ''' logged, and the later font and link settings are skipped for that call.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcDividendAnalysis1 Is Nothing Then Exit Sub
            wcDividendAnalysis1.Bgcolor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
            wcDividendAnalysis1.GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)
            wcDividendAnalysis1.FontSize = CInt(Controller.FontSize)
            wcDividendAnalysis1.FontName = Controller.FontName
            MyBase.FormLink() = Controller.Link1
            MyBase.FormLink2 = Controller.Link2
            MyBase.FormLink3 = Controller.Link3
            MyBase.FormLink4 = Controller.Link4
            ' Link menu items are matched by their resource text. Image index 3 marks each link
            ' that is currently enabled, and disabled links have their image removed.
            For Each item As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case item.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink Then item.Image = Me.ImageList1.Images(3) Else item.Image = Nothing
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 Then item.Image = Me.ImageList1.Images(3) Else item.Image = Nothing
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 Then item.Image = Me.ImageList1.Images(3) Else item.Image = Nothing
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 Then item.Image = Me.ImageList1.Images(3) Else item.Image = Nothing
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & _
                          ", " & Reflection.MethodBase.GetCurrentMethod.ToString & _
                          " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub UpdateColor()
        Try
            If wcDividendAnalysis1 Is Nothing Then Exit Sub
            With wcDividendAnalysis1
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .DownColor = MainColor.Down
                .Bgcolor = MainColor.Bg
                .GridColor = MainColor.Grid
                .NormalColor = MainColor.Normal
                ' This Coral value is replaced a few lines below by MainColor.HighLight, so the
                ' highlight ends as the global color.
                .HiLightColor = System.Drawing.Color.Coral
                .ValueColor = MainColor.Value
                .HeaderBgColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .HiLightColor = MainColor.HighLight
                .ToolStripBgColor = MainColor.BgColorToolStrip
                .ToolStripForeColor = MainColor.FontColorToolStrip
                .ComboBoxBgColor = MainColor.BgColorComboBox
                .ComboBoxForeColor = MainColor.FontColorComboBox
            End With
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & _
                          ", " & Reflection.MethodBase.GetCurrentMethod.ToString & _
                          " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Forwards the control's activation to the base form.
    ''' </summary>
    Private Sub wcDividendAnalysis1_Active() Handles wcDividendAnalysis1.Active
        Call MyBase.Active()
    End Sub

    ''' <summary>
    ''' Raised by the control to hide the module's loading indicator; EnableLoading below shows it.
    ''' </summary>
    Private Sub wcDividendAnalysis1_DisableLoading() Handles wcDividendAnalysis1.Disableloading
        If wcDividendAnalysis1 IsNot Nothing Then
            SetHideLoading()
        End If
    End Sub

    ''' <summary>
    ''' Hands the dragged symbol and its color to the main application window.
    ''' </summary>
    Private Sub wcDividendAnalysis1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcDividendAnalysis1.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    Private Sub wcDividendAnalysis1_EnableLoading() Handles wcDividendAnalysis1.EnableLoading
        If wcDividendAnalysis1 IsNot Nothing Then
            SetShowLoading()
        End If
    End Sub

    ''' <summary>
    ''' Persists the user's current symbol, interval and year range under the keys LoadTemplate
    ''' reads back.
    ''' </summary>
    Private Sub wcDividendAnalysis1_ItemChange1(ByVal Symbol As String, ByVal strInterval As String, ByVal strFromYear As String, ByVal strToYear As String) Handles wcDividendAnalysis1.ItemChange
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Symbol)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_INTERVAL, strInterval)
        Controller.SetParameter("DevidendFromYear", strFromYear)
        Controller.SetParameter("DevidendToYear", strToYear)
    End Sub

    Private Sub wcDividendAnalysis1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcDividendAnalysis1.LoadComplete
        LoadComplete(Symbol, TypeSymbol)
    End Sub

    Private Sub wcDividendAnalysis1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcDividendAnalysis1.MouseLeaveColumn
        If wcDividendAnalysis1 IsNot Nothing Then
            mdiPortal.MouseLeaveColumn(bTooltimActive)
        End If
    End Sub

    ''' <summary>
    ''' Passes the control's PictureBox so the portal can place the column tooltip over it.
    ''' </summary>
    Private Sub wcDividendAnalysis1_MouseOverColumn(ByVal strColumn As String) Handles wcDividendAnalysis1.MouseOverColumn
        If wcDividendAnalysis1 IsNot Nothing Then
            mdiPortal.MouseOverColumn(wcDividendAnalysis1.PictureBox, strColumn)
        End If
    End Sub

    Private Sub wcDividendAnalysis1_OpenWith(ByVal Symbol As String) Handles wcDividendAnalysis1.OpenWith
        Call MyBase.SetValue_OpenWith(Symbol)
    End Sub

    Private Sub wcDividendAnalysis1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcDividendAnalysis1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub

    ''' <summary>
    ''' Calls the base StartGetWs first, then shows the symbol's full title when dicSET knows the
    ''' symbol. An empty or unknown symbol leaves the previous full name in place.
    ''' </summary>
    Private Sub wcDividendAnalysis1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcDividendAnalysis1.StartGetWs
        StartGetWs(Symbol, TypeSymbol)
        If wcDividendAnalysis1 IsNot Nothing Then
            If Not Symbol = "" Then
                If dicSET.ContainsKey(Symbol) Then
                    wcDividendAnalysis1.SymbollistFullName = dicSET(Symbol).Title
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Only delegates to the base implementation; NewControl reaches that implementation directly
    ''' through MyBase.
    ''' </summary>
    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub

End Class
