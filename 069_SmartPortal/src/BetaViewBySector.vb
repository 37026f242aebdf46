' The form hosts one wcBetaViewBySector control and connects it to the portal's settings, colors,
' permissions and saved template parameters. NewControl builds and configures the control, adds it
' to the form, then passes it the sector list through SetSector. Assigning Controller runs
' LoadTemplate when Authorize is set; LoadTemplate applies permission parameters and saved sector
' and sort values before asking the control to load. Control events are forwarded to base-form,
' main-app or portal methods, and parameter changes raised by the control are written back through
' Controller.SetParameter. BackGroundProcess refills the control's combo box from
' arrSymbolListSector.
Imports System.Xml.Serialization
Imports TorneRel.Windows.Forms.QuickBar.clsQuickBar
Imports TorneRel.BasicObject
Imports TorneRel.Windows.Forms.BetaViewBySector.wcBetaViewBySector


Public Class BetaViewBySector
    Inherits SmartPortal.frmMainModule

    ''' <summary>
    ''' Names of permission parameters; SetParamPermission compares them upper-cased against
    ''' upper-cased parameter names, so matching ignores case.
    ''' </summary>
    Enum ParameterString
        TEXT_PERIOD_DAY
    End Enum

    ''' <summary>
    ''' Creates the control and copies connection settings from MainConfig before adding it to the
    ''' form. SetSector and AddSetColorControls run only after the field is assigned, because both
    ''' read wcBetaViewBySector1. Any exception is logged, and every later step is skipped.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                .wcBetaViewBySector1 = New TorneRel.Windows.Forms.BetaViewBySector.wcBetaViewBySector
                .wcBetaViewBySector1.Name = "wcBetaViewBySector1"
                .wcBetaViewBySector1.KeyAuth = MainConfig.UserID
                .wcBetaViewBySector1.SetIProxy = MainConfig.Myproxy
                .wcBetaViewBySector1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcBetaViewBySector1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcBetaViewBySector1.SetMySoapVersion = MainConfig.SoapVersion
                .wcBetaViewBySector1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcBetaViewBySector1.Url = MainConfig.WebService
                .wcBetaViewBySector1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceSector

                .wcBetaViewBySector1.ContextMenuStrip = ContextMenuStrip1
                .AddControl(.wcBetaViewBySector1)
                .RefControl = .wcBetaViewBySector1
                .wcBetaViewBySector1.Dock = System.Windows.Forms.DockStyle.Fill
                ' The server time string is parsed with CDate and handed to the control as a
                ' yyyy-MM-dd date with no time part.
                .wcBetaViewBySector1.TimeServer = CDate(MainConfig.DateTimeServer).ToString("yyyy-MM-dd")
            End With
            AddContextMenu()
            UseQueue(15, False)

            SetSector()

            AddSetColorControls()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Only when Authorize is set, ControlComboBoxs is replaced by a new list holding just this
    ''' control's combo box; otherwise the existing list is left unchanged.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Authorize Then
                ControlComboBoxs = New List(Of ComboBox)
                ControlComboBoxs.Add(wcBetaViewBySector1.ComboBox)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' The items are cleared before AddRange, so repeated runs do not pile up duplicates. The
    ''' Nothing check covers runs where NewControl has not created the control or failed before
    ''' assigning it.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        Try

            If Not wcBetaViewBySector1 Is Nothing Then
                wcBetaViewBySector1.ComboBox.Items.Clear()
                wcBetaViewBySector1.ComboBox.Items.AddRange(arrSymbolListSector.ToArray)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Builds one string with sectors separated by '#' and fields separated by '|' as
    ''' Name|Id|symbols. For example, sectors A (id 1) and B (id 2) give "A|1|symsA#B|2|symsB#",
    ''' which is trimmed to "A|1|symsA#B|2|symsB". If dicSector is Nothing or empty, ListOfSector is
    ''' not assigned.
    ''' </summary>
    Private Sub SetSector()
        Dim SymbolOfSector As String = ""
        Dim dtSector As New Dictionary(Of String, String)
        Dim Symbol As String = ""
        Try
            If Authorize Then
                If Not wcBetaViewBySector1 Is Nothing Then
                    If Not dicSector Is Nothing Then
                        For Each Sector In dicSector.Values
                            SymbolOfSector = SymbolOfSector & Sector.Name & "|" & Sector.Id & "|" & m_SET.GetIndexIndustryFormNameOfSector(Sector.Name).GetAllSymbol & "#"
                        Next
                    End If
                    If SymbolOfSector <> "" Then
                        ' Removes the '#' appended after the last sector.
                        SymbolOfSector = SymbolOfSector.Substring(0, SymbolOfSector.Length - 1)
                        wcBetaViewBySector1.ListOfSector = SymbolOfSector
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' XmlIgnore keeps the controller out of the form's XML serialization.
    ''' </summary>
    <XmlIgnore()>
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            ' The base value is stored first, so LoadTemplate reads its parameters from the new
            ' controller. UnderConstruction is cleared only on the authorized path.
            MyBase.Controller = value
            If Authorize Then
                LoadTemplate()
                [Controller].UnderConstruction = False
            End If
        End Set
    End Property

    Public Overrides Sub UpdateAutoComplete()
        If Not wcBetaViewBySector1 Is Nothing Then
            ' The global auto-complete flag goes through ConvertFlagOption before it reaches the
            ' control.
            wcBetaViewBySector1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
        End If
    End Sub

    ''' <summary>
    ''' BgColor and GridColor are HTML color strings converted with ColorTranslator.FromHtml. An
    ''' unparsable string throws, the exception is logged, and the font and link-menu updates after
    ''' it are skipped.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcBetaViewBySector1 Is Nothing Then Exit Sub
            wcBetaViewBySector1.BgColor = System.Drawing.ColorTranslator.FromHtml([Controller].BgColor)
            wcBetaViewBySector1.GridColor = System.Drawing.ColorTranslator.FromHtml([Controller].GridColor)
            wcBetaViewBySector1.FontSize = [Controller].FontSize
            wcBetaViewBySector1.FontName = [Controller].FontName

            Me.FormLink = [Controller].Link1
            Me.FormLink2 = [Controller].Link2
            Me.FormLink3 = [Controller].Link3
            Me.FormLink4 = [Controller].Link4

            Dim objItem As ToolStripItem
            ' Menu items are matched by their displayed text against resource strings. A linked
            ' item gets image 3 from ImageList1, and an unlinked item has its image cleared.
            For Each objItem In Me.LinkToolStripMenuItem.DropDownItems
                Select Case objItem.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        objItem.Image = If(Me.FormLink, Me.ImageList1.Images(3), Nothing)
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        objItem.Image = If(Me.FormLink2, Me.ImageList1.Images(3), Nothing)
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        objItem.Image = If(Me.FormLink3, Me.ImageList1.Images(3), Nothing)
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        objItem.Image = If(Me.FormLink4, Me.ImageList1.Images(3), Nothing)
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Looks up this feature's entry in dictPermission and scans its ParamList. For
    ''' TEXT_PERIOD_DAY, Period becomes the integer value, or 6 when the value is blank or not
    ''' numeric. For example, "12" gives 12, "abc" gives 6, and "3.5" gives 4 because CInt rounds to
    ''' even. A numeric value beyond Integer range throws and is logged. With no entry for
    ''' FeatureTypeID, Period is left untouched.
    ''' </summary>
    Private Sub SetParamPermission()
        Dim mParameter As clsParameters
        Try
            If dictPermission.ContainsKey(FeatureTypeID) Then
                mParameter = Nothing
                For i As Integer = 0 To dictPermission(FeatureTypeID).ParamList.Count - 1
                    mParameter = dictPermission(FeatureTypeID).ParamList.Item(i)
                    Dim StrUpper As String = mParameter.Name.ToUpper()
                    Select Case StrUpper
                        Case ParameterString.TEXT_PERIOD_DAY.ToString.ToUpper
                            If mParameter.Value <> "" AndAlso IsNumeric(mParameter.Value) Then
                                wcBetaViewBySector1.Period = CInt(mParameter.Value)
                            Else
                                wcBetaViewBySector1.Period = 6
                            End If
                    End Select
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Permission parameters are applied first, then the saved sector and sort values are read from
    ''' the controller. An empty sector falls back to InitialValue, and an empty sort type defaults
    ''' to "1". A non-numeric sort type makes CInt throw, the exception is logged, and LoadControl
    ''' is not reached.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Dim SectorSymbol As String = ""
        Dim SortType As String = ""

        Try
            Call SetParamPermission()
            SectorSymbol = [Controller].GetParameter(My.Resources.resModuleProperty.TEXT_SECTOR_SYMBOL, Nothing)
            SortType = [Controller].GetParameter(My.Resources.resModuleProperty.TEXT_SORT_TYPE, Nothing)

            CheckReplaceSymbol(SectorSymbol)

            If SectorSymbol = "" AndAlso Not [Controller].InitialValue = "" Then
                SectorSymbol = [Controller].InitialValue
            End If

            If SortType = "" Then
                SortType = "1"
            End If

            wcBetaViewBySector1.SectorName = SectorSymbol
            wcBetaViewBySector1.CompareType = CInt(SortType)

            wcBetaViewBySector1.LoadControl()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Copies the MainColor palette onto the control. MyBase.UpdateColor runs outside the Try, so
    ''' it still runs when copying the colors fails.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcBetaViewBySector1 Is Nothing Then Exit Sub
            With Me.wcBetaViewBySector1
                .ValueColor = MainColor.Value
                .NormalColor = MainColor.Normal
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .HeaderBgColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .HighlightColor = MainColor.HighLight
                .BgComboBoxColor = MainColor.BgColorComboBox
                .FontComboBoxColor = MainColor.FontColorComboBox
                .SortHeaderBgColor = MainColor.SortHeaderBg
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        MyBase.UpdateColor()
    End Sub

    ''' <summary>
    ''' Relays the control's Active event to the base form's Active.
    ''' </summary>
    Private Sub wcBetaView1_Active() Handles wcBetaViewBySector1.Active
        Call MyBase.Active()
    End Sub

    ''' <summary>
    ''' Left empty, so flash updates have no effect on this form.
    ''' </summary>
    Public Overrides Sub UpdateFlash()
    End Sub

    Private Sub wcBetaViewBySector1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcBetaViewBySector1.Drag
        ' Hands dragged symbols and their color to the main application form.
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    Private Sub wcBetaViewBySector1_ItemChanged(ByVal Name As String, ByVal Symbol As String) Handles wcBetaViewBySector1.ItemChanged
        ' Saves each parameter change raised by the control under the given name, so a later
        ' LoadTemplate can read it back.
        Controller.SetParameter(Name, Symbol)
    End Sub

    Private Sub wcBetaViewBySector1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcBetaViewBySector1.LoadComplete
        LoadComplete(Symbol, TypeSymbol)
    End Sub

    ''' <summary>
    ''' Opens a single chart list window at position 5,5 with size 50 by 50 for the double-clicked
    ''' symbol. Its parameter string has the form "Symbol;start;end", where end is the server date
    ''' and start is six months earlier, both as yyyy-MM-dd. An empty symbol opens nothing.
    ''' </summary>
    Private Sub wcBetaViewBySector1_MouseDoubleClickColumn(ByVal Symbol As String) Handles wcBetaViewBySector1.MouseDoubleClickColumn
        If Symbol <> "" Then
            Dim ActiveTemplate As Template = TemplateList.ActiveTemplate
            Dim eId As Integer = FeatureType.TEXT_SINGLE_CHART_LIST
            Dim x As Single = 5
            Dim y As Single = 5
            Dim width As Single = 50
            Dim height As Single = 50
            Dim isSpecialWindow As Boolean = False
            ' DateAdd by months clamps to the last day of the target month, so a 31st moves to
            ' that month's final day.
            Dim strParam As String() = {Symbol, ";", CStr(DateAdd(DateInterval.Month, -6, CDate(MainConfig.DateTimeServer)).ToString("yyyy-MM-dd")), ";", CDate(MainConfig.DateTimeServer).ToString("yyyy-MM-dd")}
            CreateClientForm(ActiveTemplate, eId, x, y, width, height, isSpecialWindow, String.Concat(strParam), False)
        End If
    End Sub

    ''' <summary>
    ''' Tooltip handling is delegated to mdiPortal, and only while the control exists.
    ''' </summary>
    Private Sub wcBetaViewBySector1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcBetaViewBySector1.MouseLeaveColumn
        If Not wcBetaViewBySector1 Is Nothing Then
            mdiPortal.MouseLeaveColumn(bTooltimActive)
        End If
    End Sub

    Private Sub wcBetaViewBySector1_MouseOverColumn(ByVal strColumn As String) Handles wcBetaViewBySector1.MouseOverColumn
        If Not wcBetaViewBySector1 Is Nothing Then
            ' Passes the control's PictureBox so the portal can place the tooltip for the hovered
            ' column.
            mdiPortal.MouseOverColumn(wcBetaViewBySector1.PictureBox, strColumn)
        End If
    End Sub

    ''' <summary>
    ''' Overrides the base method and also handles the control's OpenWith event, so both paths reach
    ''' MyBase.SetValue_OpenWith.
    ''' </summary>
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcBetaViewBySector1.OpenWith
        If Not wcBetaViewBySector1 Is Nothing Then
            MyBase.SetValue_OpenWith(Symbol)
        End If
    End Sub

    Private Sub wcBetaViewBySector1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcBetaViewBySector1.SendErrorMsg
        ' Forwards errors reported by the control to the form's own SendErrorMsg.
        Call Me.SendErrorMsg(SubName, ErrorMsg)
    End Sub

    Private Sub wcBetaViewBySector1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcBetaViewBySector1.StartGetWs
        ' Relays the control's web-service start notice to the base StartGetWs.
        Call StartGetWs(Symbol, TypeSymbol)
    End Sub

    Private Sub BetaView_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' The control's toolbar panel is made visible once the form is shown.
        wcBetaViewBySector1.PanelToolbar.Visible = True
    End Sub

End Class
