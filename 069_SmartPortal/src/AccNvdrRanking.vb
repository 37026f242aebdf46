''' <summary>
''' Hosts an NVDR ranking user control inside the base module form, wiring its settings, saved
''' parameters, colours and events to the host. NewControl builds and configures the control, and
''' setting Controller (when Authorize is true) runs LoadTemplate. LoadTemplate fills in the period
''' list, defaults missing parameters, pushes them into the control, loads it and writes the
''' resolved values back to the Controller. Later choices flow back through the ItemChanged handler
''' under the same parameter keys. LoadTemplate and InitialParameter dereference the control, so
''' NewControl needs to run before Controller is assigned; otherwise the exception is only logged.
''' Description text raised by the control is marshalled to the UI thread and shown on a ButtonItem
''' created on the first Shown event.
''' </summary>
Public Class AccNvdrRanking
    ''' <summary>
    ''' InitialParameter matches member names via ToString against upper-cased permission parameter
    ''' names, so each member must be spelled in upper case to ever match.
    ''' </summary>
    Public Enum ParameterString
        TEXT_PERIODS
    End Enum
    ''' <summary>
    ''' Interval (ms) of the queue that hands real-time lines to the control, as UseQueue takes it.
    ''' </summary>
    Public Enum AssetQueue
        Queue_A = 1
    End Enum
    ''' <summary>
    ''' Stays Nothing until NewControl runs, which is why UpdateFlash, RefreshProperties and
    ''' UpdateColor test it before use.
    ''' </summary>
    Friend WithEvents wcAccumulateNvdrRanking1 As AccumulateNvdrRanking.ucAccumulateNvdrRanking
    ''' <summary>
    ''' Created once in the Shown handler; until then SetDescriptionProcess drops any incoming text.
    ''' </summary>
    Private btnDescription As ButtonItem = Nothing


    ''' <summary>
    ''' Creates the control, copies the web-service connection settings and user ID from MainConfig
    ''' into it, and registers it with the base form before enabling context menu, queue and colour
    ''' lists.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try

            wcAccumulateNvdrRanking1 = New AccumulateNvdrRanking.ucAccumulateNvdrRanking
            With wcAccumulateNvdrRanking1
                .Name = "wcAccumulateNvdrRanking1"
                .KeyAuth = MainConfig.UserID
                .SetIProxy = MainConfig.Myproxy
                .SetMyHttpVersion = MainConfig.ProtocalVersion
                .SetMyKeepAlive = MainConfig.KeepAlive
                .SetMySoapVersion = MainConfig.SoapVersion
                .SetMyTimeOut = MainConfig.TimeoutWS
                .Url = MainConfig.WebService
                .ContextMenuStrip = ContextMenuStrip1
                .Dock = DockStyle.Fill
            End With

            AddControl(wcAccumulateNvdrRanking1)

            ' RefControl is assigned before MyBase.AddContextMenu runs, so the base form already
            ' knows which control is hosted.
            RefControl = wcAccumulateNvdrRanking1
            MyBase.AddContextMenu()
            UseQueue(AssetQueue.Queue_A, False)

            ' Runs last because it reads the toolstrip, combo boxes and text boxes exposed by the
            ' fully configured control.
            AddSetColorControls()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Only when Authorize is true, each list is replaced with a fresh one, so repeated calls do
    ''' not pile up duplicate entries.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Authorize = True Then
                ControlToolStrips = New List(Of ToolStrip)
                ControlToolStrips.Add(wcAccumulateNvdrRanking1.MyToolStrip)

                ControlToolStripComboBoxs = New List(Of ToolStripComboBox)
                ControlToolStripComboBoxs.AddRange(wcAccumulateNvdrRanking1.MyComboBoxs)

                ControlToolStripTextBoxs = New List(Of ToolStripTextBox)
                ControlToolStripTextBoxs.AddRange(wcAccumulateNvdrRanking1.MyTextBoxs)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    <Xml.Serialization.XmlIgnore()> _
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal Value As ModuleController)
            MyBase.Controller = Value
            ' Every assignment while authorized reloads the template, re-reading all saved
            ' parameters and reloading the control.
            If Authorize = True Then LoadTemplate()
        End Set
    End Property


    ''' <summary>
    ''' Reads five saved parameters, replaces missing or unusable ones with defaults, applies them
    ''' to the control, loads it, then stores the resolved values so the next load reads valid data.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            Dim strRankingMode, strRankingPeriod, strRankingModeType, strStartDate, strEndDate, strNow As String

            strRankingMode = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_MODE_DISPLAY, Nothing)
            strRankingPeriod = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_PERIOD, Nothing)
            strRankingModeType = Controller.GetParameter("TEXT_MODE_TYPE", Nothing)
            strStartDate = Controller.GetParameter("START_DATE", Nothing)
            strEndDate = Controller.GetParameter("END_DATE", Nothing)
            ' Today's date as yyyy-MM-dd; it is the default end date and the base for the default
            ' start date.
            strNow = Now.ToString("yyyy-MM-dd")

            ' Sets RankingPeriods before LoadControl so the control loads with the permitted
            ' period list.
            Call InitialParameter()

            ' Missing or empty mode, period and mode type each fall back to "1"; whitespace-only
            ' text is not treated as empty here, unlike the date checks below.
            If strRankingMode Is Nothing OrElse strRankingMode = "" Then strRankingMode = "1"
            If strRankingPeriod Is Nothing OrElse strRankingPeriod = "" Then strRankingPeriod = "1"
            If strRankingModeType Is Nothing OrElse strRankingModeType = "" Then strRankingModeType = "1"

            ' A start date that is missing, blank or rejected by IsDate becomes two days before
            ' today; for example, the text "abc" is replaced by today minus 2 days in yyyy-MM-dd
            ' form.
            If strStartDate Is Nothing OrElse strStartDate.Trim = "" OrElse IsDate(strStartDate) = False Then
                strStartDate = CDate(strNow).AddDays(-2).ToString("yyyy-MM-dd")
            End If

            ' An invalid or missing end date becomes today; the two dates are not compared with
            ' each other.
            If strEndDate Is Nothing OrElse strEndDate.Trim = "" OrElse IsDate(strEndDate) = False Then
                strEndDate = strNow
            End If

            wcAccumulateNvdrRanking1.SaveRankingMode = strRankingMode
            wcAccumulateNvdrRanking1.SaveRankingPeriod = strRankingPeriod
            wcAccumulateNvdrRanking1.SaveRankingModeType = strRankingModeType
            wcAccumulateNvdrRanking1.StartDate = strStartDate
            wcAccumulateNvdrRanking1.EndDate = strEndDate


            ' Must follow the property assignments above, since the control loads using them.
            wcAccumulateNvdrRanking1.LoadControl()

            ' Writes back the possibly defaulted values, so defaults chosen here become the stored
            ' parameters.
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MODE_DISPLAY, strRankingMode)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_PERIOD, strRankingPeriod)
            Controller.SetParameter("TEXT_MODE_TYPE", strRankingModeType)
            Controller.SetParameter("START_DATE", strStartDate)
            Controller.SetParameter("END_DATE", strEndDate)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Protected Overrides Sub ContextMenuStrip1_ItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub

    ''' <summary>
    ''' Converts the global MainGeneral.Flash setting with ConvertFlagOption and applies it; it does
    ''' nothing before NewControl has created the control.
    ''' </summary>
    Public Overrides Sub UpdateFlash()
        If wcAccumulateNvdrRanking1 IsNot Nothing Then wcAccumulateNvdrRanking1.Flash = ConvertFlagOption(MainGeneral.Flash)
    End Sub


    ''' <summary>
    ''' Builds the period choices for the control. The built-in list holds entries separated by "|",
    ''' each written as label;value, such as "1 Month(s);30". A TEXT_PERIODS parameter in the
    ''' feature's permission replaces the whole list with its Decode result, and if several such
    ''' parameters exist the last one wins.
    ''' </summary>
    Private Sub InitialParameter()
        Dim strPeriodList As String
        Dim clsPm As clsPermission = Nothing
        Dim itm As Integer
        Try
            strPeriodList = "1 Day(s);1|5 Day(s);5|10 Day(s);10|15 Day(s);15|1 Month(s);30|2 Month(s);60|3 Month(s);90|4 Month(s);120|5 Month(s);150|6 Month(s);180|7 Month(s);210|8 Month(s);240|9 Month(s);270|10 Month(s);300|11 Month(s);330|12 Month(s);360"

            clsPm = dictPermission.Item(FeatureType.AccumulateNVDRRanking)

            If clsPm IsNot Nothing Then
                For itm = 0 To clsPm.ParamList.Count - 1
                    ' Upper-casing the parameter name makes the match case-insensitive against the
                    ' upper-case enum name.
                    Select Case clsPm.ParamList(itm).Name.ToUpper
                        Case ParameterString.TEXT_PERIODS.ToString : strPeriodList = Decode(clsPm.ParamList(itm).Value)
                    End Select
                Next
            End If
            wcAccumulateNvdrRanking1.RankingPeriods = strPeriodList
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Reapplies the Controller's background, grid, font and link settings to the control and to
    ''' the link menu.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            Dim itm As ToolStripItem
            If wcAccumulateNvdrRanking1 Is Nothing Then Exit Sub
            UpdateFlash()

            wcAccumulateNvdrRanking1.BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
            wcAccumulateNvdrRanking1.GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)
            ' CInt throws on a non-numeric FontSize; the catch then logs it, and the font name,
            ' link flags and menu images are not updated.
            wcAccumulateNvdrRanking1.FontSize = CInt(Controller.FontSize)
            wcAccumulateNvdrRanking1.FontName = Controller.FontName

            Me.FormLink = Controller.Link1
            Me.FormLink2 = Controller.Link2
            Me.FormLink3 = Controller.Link3
            Me.FormLink4 = Controller.Link4


            ' Link menu items are matched by their localized text; each matching item shows
            ' ImageList1 image 3 when its FormLink flag is True and no image otherwise.
            For Each itm In LinkToolStripMenuItem.DropDownItems
                Select Case itm.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1 : If FormLink = True Then itm.Image = ImageList1.Images(3) Else itm.Image = Nothing
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2 : If FormLink2 = True Then itm.Image = ImageList1.Images(3) Else itm.Image = Nothing
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3 : If FormLink3 = True Then itm.Image = ImageList1.Images(3) Else itm.Image = Nothing
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4 : If FormLink4 = True Then itm.Image = ImageList1.Images(3) Else itm.Image = Nothing
                End Select
            Next

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

#Region "wcAccumulateNvdrRanking1"
    Private Sub wcAccumulateNvdrRanking_Activated() Handles wcAccumulateNvdrRanking1.Activated
        Call MyBase.Active()
    End Sub
    ''' <summary>
    ''' Copies the shared MainColor palette into the control, then lets the base class update its
    ''' own colours.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            ' Exit Sub leaves the whole method, so MyBase.UpdateColor is also skipped while the
            ' control does not exist.
            If wcAccumulateNvdrRanking1 Is Nothing Then Exit Sub

            With wcAccumulateNvdrRanking1
                .FlashColor = MainColor.Flash
                .BgColor = MainColor.Bg
                .CeilingColor = MainColor.Ceiling
                .DownColor = MainColor.Down
                .FloorColor = MainColor.Floor
                .GridColor = MainColor.Grid
                .NoChgColor = MainColor.NoChg
                .UpColor = MainColor.Up
                .ValueColor = MainColor.Value
                .HeaderBgColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .SortHeaderBgColor = MainColor.SortHeaderBg
            End With
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
        ' Outside the Try, so the base colours still update if a property assignment above fails.
        MyBase.UpdateColor()
    End Sub
    Private Sub wcAccumulateNvdrRanking_Disableloading() Handles wcAccumulateNvdrRanking1.Disableloading
        SetHideLoading()
    End Sub

    Private Sub wcAccumulateNvdrRanking_DoubleClickColumn(strSymbol As String, Row As Integer, Col As Integer, strColName As String) Handles wcAccumulateNvdrRanking1.DoubleClickColumn
        Try
            ' An empty symbol opens no graph.
            If strSymbol <> "" Then mdiPortal.OpenGraph(strSymbol)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcAccumulateNvdrRanking_Drag(Symbol As String, Color As System.Drawing.Color) Handles wcAccumulateNvdrRanking1.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    Private Sub wcAccumulateNvdrRanking_EnableLoading() Handles wcAccumulateNvdrRanking1.EnableLoading
        SetShowLoading()
    End Sub

    ''' <summary>
    ''' Persists the control's current selections under the same five keys LoadTemplate reads; both
    ''' places must use the same keys or changes will not survive a reload.
    ''' </summary>
    Private Sub wcAccumulateNvdrRanking_ItemChanged() Handles wcAccumulateNvdrRanking1.ItemChanged
        Try
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MODE_DISPLAY, wcAccumulateNvdrRanking1.SaveRankingMode)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_PERIOD, wcAccumulateNvdrRanking1.SaveRankingPeriod)
            Controller.SetParameter("TEXT_MODE_TYPE", wcAccumulateNvdrRanking1.SaveRankingModeType)
            Controller.SetParameter("START_DATE", wcAccumulateNvdrRanking1.StartDate)
            Controller.SetParameter("END_DATE", wcAccumulateNvdrRanking1.EndDate)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcAccumulateNvdrRanking_LoadComplete(Symbol As String, TypeSymbol As String) Handles wcAccumulateNvdrRanking1.LoadComplete
        Try
            LoadComplete(Symbol, TypeSymbol)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcAccumulateNvdrRanking_MouseLeaveColumn(bTooltimActive As Boolean) Handles wcAccumulateNvdrRanking1.MouseLeaveColumn
        Try
            If wcAccumulateNvdrRanking1 IsNot Nothing Then mdiPortal.MouseLeaveColumn(bTooltimActive)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcAccumulateNvdrRanking_MouseOverColumn(strColumn As String) Handles wcAccumulateNvdrRanking1.MouseOverColumn
        Try
            If wcAccumulateNvdrRanking1 IsNot Nothing Then mdiPortal.MouseOverColumn(wcAccumulateNvdrRanking1.PictureBox, strColumn)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcAccumulateNvdrRanking_OpenWith(ByVal strSymbol As String) Handles wcAccumulateNvdrRanking1.OpenWith
        Try
            Call MyBase.SetValue_OpenWith(strSymbol)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcAccumulateNvdrRanking_SendErrorMsg(SubName As System.String, ErrorMsg As System.String) Handles wcAccumulateNvdrRanking1.SendErrorMsg
        Try
            SendErrorMsg(SubName, ErrorMsg)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The control can raise SetDescription off the UI thread; Invoke runs SetDescriptionProcess on
    ''' the UI thread and blocks until it finishes.
    ''' </summary>
    Private Overloads Sub SetDescriptionAction(ByVal strRet As String)
        Try
            If Me.InvokeRequired Then
                Dim d As New SetDescriptionHandler(AddressOf SetDescriptionProcess)
                Me.Invoke(d, New Object() {strRet})
            Else
                SetDescriptionProcess(strRet)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Text that arrives before the Shown handler has created the button is discarded, not queued.
    ''' </summary>
    Private Overloads Sub SetDescriptionProcess(ByVal strRet As String)
        Try
            If btnDescription IsNot Nothing Then
                btnDescription.Text = strRet
                Me.Refresh()
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Delegate Sub SetDescriptionHandler(ByVal strRet As String)

    Private Sub wcAccumulateNvdrRanking_StartGetWs(Symbol As System.String, TypeSymbol As System.String) Handles wcAccumulateNvdrRanking1.StartGetWs
        Try
            StartGetWs(Symbol, TypeSymbol)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub


    ''' <summary>
    ''' Creates the description button only once, seeding it with the control's stored description
    ''' message so text set before the form was shown is not lost.
    ''' </summary>
    Private Sub AccNvdrRanking_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            If btnDescription Is Nothing Then
                btnDescription = New ButtonItem
                With btnDescription
                    .Text = wcAccumulateNvdrRanking1.strTempSetDescriptionMsg
                    .isCheckbox = True
                    .isTitleText = True
                    .BackColor = System.Drawing.Color.Empty
                    .BorderColor = System.Drawing.Color.Empty
                    .FontOfText = New System.Drawing.Font("Arial", 8)
                    .ForeColor = MainColor.FontRemark
                End With
                ' Adding to ListButtons makes the base form display the button; the Nothing check
                ' above keeps later Shown events from adding a second one.
                ListButtons.Add(btnDescription)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub wcAccumulateNvdrRanking_SetDescription(ByVal strRet As String) Handles wcAccumulateNvdrRanking1.SetDescription
        SetDescriptionAction(strRet)
    End Sub
End Class
