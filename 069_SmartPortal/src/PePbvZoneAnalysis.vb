''' <summary>
''' Hosts one zone analysis user control inside a portal module form, feeding it the shared
''' web-service settings, colors and symbol lists and passing its events on to the form and the
''' portal. NewControl builds and configures the control. After that, assigning Controller runs
''' LoadTemplate for authorized users, which restores the saved symbol list and five analysis
''' options into the control before it loads. When the user changes a selection, the ItemChange
''' handler writes the same six values back under the same parameter keys, so the keys in both
''' places must stay identical for settings to survive a reload. The refresh, color, auto-complete
''' and symbol-list methods return early if the control has not been created. Most methods catch
''' exceptions and log them rather than raise them.
''' </summary>
Public Class PePbvZoneAnalysis
    Inherits SmartPortal.frmMainModule

#Region " Windows Form Designer generated code "

    Public Overrides Sub NewControl()
        Try
            With Me
                ' The control takes its user key, proxy, HTTP version, keep-alive, SOAP version,
                ' timeout and endpoint from MainConfig only here, at creation. Nothing in this
                ' class pushes later MainConfig changes to it.
                .wcPePbvZoneAnalysis = New TorneRel.Windows.Forms.PE_PBVZoneAnalysis.ucPePbvZone_Analysis
                .wcPePbvZoneAnalysis.Name = "wcPePbvZoneAnalysis"
                .wcPePbvZoneAnalysis.KeyAuth = MainConfig.UserID
                .wcPePbvZoneAnalysis.SetIProxy = MainConfig.Myproxy
                .wcPePbvZoneAnalysis.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcPePbvZoneAnalysis.SetMyKeepAlive = MainConfig.KeepAlive
                .wcPePbvZoneAnalysis.SetMySoapVersion = MainConfig.SoapVersion
                .wcPePbvZoneAnalysis.SetMyTimeOut = MainConfig.TimeoutWS
                .wcPePbvZoneAnalysis.URL = MainConfig.WebService
                .wcPePbvZoneAnalysis.Dock = Windows.Forms.DockStyle.Fill
                ' The auto-complete source is the shared AutoCPCustomSourceSet, so this module
                ' suggests the same entries as every other form that assigns it.
                .wcPePbvZoneAnalysis.ComboBoxAutoComplete.AutoCompleteCustomSource = AutoCPCustomSourceSet
                .wcPePbvZoneAnalysis.ContextMenuStrip = Me.ContextMenuStrip1

                ' The control is fully configured before it is added. RefControl then points the
                ' base form at it, and the base context menu is attached to the menu strip
                ' assigned above.
                .AddControl(.wcPePbvZoneAnalysis)
                .RefControl = Me.wcPePbvZoneAnalysis
                MyBase.AddContextMenu()

                UseQueue(1, False)
                ' This runs last because it reads the combo boxes of the control created above;
                ' calling it earlier would fail on a null control and only be logged.
                AddSetColorControls()
            End With
        Catch ex As Exception
            ' Each log entry joins the declaring type, the method signature, the exception message
            ' and the line number found by GetErrorLineNumber.
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The list is built only for authorized users. Each call replaces any previous list with a new
    ''' one holding the control's six combo boxes.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Me.Authorize Then
                ControlToolStripComboBoxs = New List(Of ToolStripComboBox)
                ControlToolStripComboBoxs.Add(Me.wcPePbvZoneAnalysis.ComboBoxAutoComplete)
                ControlToolStripComboBoxs.Add(Me.wcPePbvZoneAnalysis.ComboBoxType)
                ControlToolStripComboBoxs.Add(Me.wcPePbvZoneAnalysis.ComboBoxPeriod)
                ControlToolStripComboBoxs.Add(Me.wcPePbvZoneAnalysis.ComboBoxTrailingEPS)
                ControlToolStripComboBoxs.Add(Me.wcPePbvZoneAnalysis.ComboBoxCGrowth)
                ControlToolStripComboBoxs.Add(Me.wcPePbvZoneAnalysis.ComboBoxGroupSpread)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub RefreshProperties()
        Try
            Dim tx As ToolStripItem

            If wcPePbvZoneAnalysis Is Nothing Then Exit Sub
            ' FromHtml parses HTML-style color strings such as "#FFFFFF" or named colors. An
            ' unparsable value throws, so the remaining settings and link icons are skipped and
            ' the error is logged.
            wcPePbvZoneAnalysis.BgColor = Drawing.ColorTranslator.FromHtml(Controller.BgColor)
            wcPePbvZoneAnalysis.GridColor = Drawing.ColorTranslator.FromHtml(Controller.GridColor)
            wcPePbvZoneAnalysis.FontSize = Controller.FontSize
            wcPePbvZoneAnalysis.FontName = Controller.FontName

            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4

            ' Menu items are matched by their display text against the four resource strings. Icon
            ' index 3 marks an enabled link and is removed otherwise, and items with any other
            ' text are left untouched.
            For Each tx In LinkToolStripMenuItem.DropDownItems
                Select Case tx.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If Me.FormLink Then
                            tx.Image = Me.ImageList1.Images(3)
                        Else
                            tx.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If Me.FormLink2 Then
                            tx.Image = Me.ImageList1.Images(3)
                        Else
                            tx.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If Me.FormLink3 Then
                            tx.Image = Me.ImageList1.Images(3)
                        Else
                            tx.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If Me.FormLink4 Then
                            tx.Image = Me.ImageList1.Images(3)
                        Else
                            tx.Image = Nothing
                        End If
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub LoadTemplate()
        Try
            Dim SymbolList As String
            Dim Type As String
            Dim Period As String
            Dim Trailing_EPS As String
            Dim ContinueGrowth As String
            Dim GroupSpread As String

            SymbolList = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
            Type = Controller.GetParameter("Type")
            Period = Controller.GetParameter("Peroid")
            Trailing_EPS = Controller.GetParameter("Trailing_EPS")
            ContinueGrowth = Controller.GetParameter("ContinueGrowth")
            GroupSpread = Controller.GetParameter("GroupSpread")

            ' A non-empty InitialValue is decoded and takes priority over the saved list. If both
            ' are empty, the control keeps whatever SymbolList it already had.
            If Not Controller.InitialValue = "" Then
                wcPePbvZoneAnalysis.SymbolList = oEncryptDecrypt.Decode(Controller.InitialValue)
            ElseIf SymbolList IsNot Nothing AndAlso SymbolList.Trim <> "" Then
                wcPePbvZoneAnalysis.SymbolList = SymbolList
            End If
            ' An empty parameter means nothing was saved, so these defaults apply, for example
            ' Type "PE" and Period "7".
            If Type = "" Then Type = "PE"
            ' VB string comparison treats Nothing as equal to "", so a parameter that comes back
            ' as Nothing also gets its default.
            If Period = "" Then Period = "7"
            If Trailing_EPS = "" Then Trailing_EPS = "28"
            If ContinueGrowth = "" Then ContinueGrowth = "2"
            If GroupSpread = "" Then GroupSpread = "0"

            ' Only the exact value "PE" selects the first type entry; any other value selects the
            ' second. Likewise, a saved GroupSpread of "1" gives index 1, while an empty one
            ' becomes "0" and gives index 0.
            If Type = "PE" Then
                wcPePbvZoneAnalysis.ComboBoxType.SelectedIndex = 0
            Else
                wcPePbvZoneAnalysis.ComboBoxType.SelectedIndex = 1
            End If
            If GroupSpread = "0" Then
                wcPePbvZoneAnalysis.ComboBoxGroupSpread.SelectedIndex = 0
            Else
                wcPePbvZoneAnalysis.ComboBoxGroupSpread.SelectedIndex = 1
            End If

            ' The raw strings are handed over as well as the combo selections, and LoadControl is
            ' called last so it sees every value set above.
            wcPePbvZoneAnalysis.PType = Type
            wcPePbvZoneAnalysis.PeriodList = Period
            wcPePbvZoneAnalysis.Trailing_EPS = Trailing_EPS
            wcPePbvZoneAnalysis.ContinueGrowth = ContinueGrowth
            wcPePbvZoneAnalysis.GroupSpread = GroupSpread
            wcPePbvZoneAnalysis.LoadControl()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub BackGroundProcess()
        Try
            ' Is and = share one precedence level and evaluate left to right, so this reads as
            ' (control Is Nothing) = False, meaning the control exists.
            If Me.wcPePbvZoneAnalysis Is Nothing = False Then
                ' The list is cleared before refilling so that repeated background runs do not
                ' duplicate entries. Only ExcludeDW equal to "N" uses the full symbol set; any
                ' other value uses arrSymbolListSetMaiExcludeDW.
                Me.wcPePbvZoneAnalysis.ComboBoxAutoComplete.Items.Clear()
                If MainGeneral.ExcludeDW = "N" Then
                    Me.wcPePbvZoneAnalysis.ComboBoxAutoComplete.Items.AddRange(arrSymbolListSet.ToArray)
                Else
                    Me.wcPePbvZoneAnalysis.ComboBoxAutoComplete.Items.AddRange(arrSymbolListSetMaiExcludeDW.ToArray)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub

    Public Overrides Sub UpdateAutoComplete()
        ' This has no Try block, so an exception from ConvertFlagOption reaches the caller instead
        ' of the log.
        If Me.wcPePbvZoneAnalysis Is Nothing = False Then Me.wcPePbvZoneAnalysis.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
    End Sub

    Public Overrides Sub UpdateColor()
        Try
            ' Exit Sub inside Try leaves the whole method, so MyBase.UpdateColor is also skipped
            ' when the control is missing. If an assignment throws, the error is logged and the
            ' base call still runs.
            If Me.wcPePbvZoneAnalysis Is Nothing Then Exit Sub
            With Me.wcPePbvZoneAnalysis
                .FontNormalColor = MainColor.Normal
                .ValueColor = MainColor.Value
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .HeadBgColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .SubHeaderBgColor = MainColor.SubHeaderBg
                .SortHeaderBgColor = MainColor.SortHeaderBg

                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .DownColor = MainColor.Down
                .CeilingColor = MainColor.Ceiling
                .FloorColor = MainColor.Floor
            End With
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

        MyBase.UpdateColor()
    End Sub

    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            ' The value is stored in the base first because LoadTemplate reads it back through the
            ' getter. NewControl must already have run, otherwise LoadTemplate's use of the
            ' control throws and is only logged.
            MyBase.Controller = value
            If Me.Authorize Then
                LoadTemplate()
            End If
        End Set
    End Property

#End Region

    Private Sub wcPePbvZoneAnalysis_Activated() Handles wcPePbvZoneAnalysis.Activated
        Active()
    End Sub

    Private Sub wcPePbvZoneAnalysis_Disableloading() Handles wcPePbvZoneAnalysis.Disableloading
        ' The control raises this to hide the form's loading indicator, and EnableLoading below
        ' shows it again.
        If Me.wcPePbvZoneAnalysis Is Nothing = False Then SetHideLoading()
    End Sub

    Private Sub wcPePbvZoneAnalysis_DoubleclickOpenGraph(ByVal Symbol As String) Handles wcPePbvZoneAnalysis.DoubleclickOpenGraph
        ' Double-clicking a row opens the portal's graph for that symbol.
        mdiPortal.OpenGraph(Symbol)
    End Sub

    Private Sub wcPePbvZoneAnalysis_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcPePbvZoneAnalysis.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    Private Sub wcPePbvZoneAnalysis_EnableLoading() Handles wcPePbvZoneAnalysis.EnableLoading
        If Me.wcPePbvZoneAnalysis Is Nothing = False Then SetShowLoading()
    End Sub

    Private Sub wcPePbvZoneAnalysis_ItemChange(ByVal Symbol As String, ByVal Type As String, ByVal Period As String,
                                               ByVal Trailing_EPS As String, ByVal ContinueGrowth As String,
                                               ByVal GroupSpread As String) _
            Handles wcPePbvZoneAnalysis.ItemChange
        Try
            ' The keys match those read in LoadTemplate exactly, including "Peroid"; renaming one
            ' side alone would stop that option from being restored.
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Symbol)
            Controller.SetParameter("Type", Type)
            Controller.SetParameter("Peroid", Period)
            Controller.SetParameter("Trailing_EPS", Trailing_EPS)
            Controller.SetParameter("ContinueGrowth", ContinueGrowth)
            Controller.SetParameter("GroupSpread", GroupSpread)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcPePbvZoneAnalysis_LoadComplete(Symbol As String, TypeSymbol As String) Handles wcPePbvZoneAnalysis.LoadComplete
        Me.LoadComplete(Symbol, TypeSymbol)
    End Sub

    Private Sub wcPePbvZoneAnalysis_OpenWith(ByVal Symbol As String) Handles wcPePbvZoneAnalysis.OpenWith
        Me.SetValue_OpenWith(Symbol)
    End Sub


    Private Sub wcPePbvZoneAnalysis_SendErrorMsg(SubName As String, ErrorMsg As String) Handles wcPePbvZoneAnalysis.SendErrorMsg
        Me.SendErrorMsg(SubName, ErrorMsg)
    End Sub

    Private Sub wcPePbvZoneAnalysis_StartGetWs(Symbol As String, TypeSymbol As String) Handles wcPePbvZoneAnalysis.StartGetWs
        ' The base handler runs first. The full name is set only when the symbol is non-empty and
        ' present in dicSET, so an unknown symbol leaves the previous full name shown.
        Me.StartGetWs(Symbol, TypeSymbol)
        If Me.wcPePbvZoneAnalysis Is Nothing Then Exit Sub
        If Symbol <> "" AndAlso dicSET.ContainsKey(Symbol) Then Me.wcPePbvZoneAnalysis.SymbollistFullName = dicSET(Symbol).Title
    End Sub


    ''' <summary>
    ''' This adds nothing beyond the base menu, and NewControl calls the base version directly.
    ''' </summary>
    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub

End Class
