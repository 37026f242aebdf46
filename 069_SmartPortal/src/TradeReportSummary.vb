' Hosts a trade report summary control inside a portal module window and connects it to the module
' framework. NewControl builds the control and wires it to the connection settings, and the
' Controller setter calls LoadTemplate to restore the saved trade type and period. LoadTemplate
' applies permission parameters before the control loads. PD and DC lines arriving through
' DataInText are passed to the control, and user changes made in the control flow back through
' UpdateController into the saved parameters. A description button is created on Shown and updated
' from any thread through Invoke.
Imports System.Xml.Serialization
Imports TorneRel.Libraries.WebServiceAPI
Public Class TradeReportSummary
    Inherits frmMainModule
    ''' <summary>Interval (ms) of the queue that hands real-time lines to the control, as UseQueue takes it.</summary>
    Public Enum PrserviceType
        GetRealtime = 1
    End Enum

    ''' <summary>
    ''' The member name is matched through ToString, so the permission parameter must be named
    ''' TEXT_PERIODS in any letter case, since InitialParameter upper-cases the incoming name before
    ''' comparing.
    ''' </summary>
    Public Enum ParameterString
        TEXT_PERIODS
    End Enum

    Friend WithEvents wcTradeReportSummary1 As TorneRel.Windows.Forms.TradeReportSummary.wcTradeReportSummary


    ''' <summary>
    ''' The order matters: the control must exist before AddSetColorControls reads its tool strip
    ''' and combo boxes, and before LoadTemplate sets its properties. Any exception skips the
    ''' remaining steps and is only logged.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                .wcTradeReportSummary1 = New TorneRel.Windows.Forms.TradeReportSummary.wcTradeReportSummary
                .wcTradeReportSummary1.Name = "wcTradeReportSummary1"
                .wcTradeReportSummary1.KeyAuth = MainConfig.UserID
                .wcTradeReportSummary1.SetIProxy = MainConfig.Myproxy
                .wcTradeReportSummary1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcTradeReportSummary1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcTradeReportSummary1.SetMySoapVersion = MainConfig.SoapVersion
                .wcTradeReportSummary1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcTradeReportSummary1.URL = MainConfig.WebService
                .wcTradeReportSummary1.ContextMenuStrip = ContextMenuStrip1
                .wcTradeReportSummary1.Dock = DockStyle.Fill
                .AddControl(.wcTradeReportSummary1)
                RefControl = .wcTradeReportSummary1
                MyBase.AddContextMenu()
                ' GetRealtime has the value 1, so the queue is started with 1 and False.
                Me.UseQueue(PrserviceType.GetRealtime, False)
                AddSetColorControls()
                .AllowDrop = False
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' XmlIgnore leaves the controller out when the module is serialized to XML.
    ''' </summary>
    <XmlIgnore()>
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            If Authorize Then
                Me.LoadTemplate()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Only the message types PD and DC reach the control. Every other type is dropped silently,
    ''' and the text is passed on unchanged.
    ''' </summary>
    Public Overrides Sub DataInText(ByVal Text As String, ByVal MsgType As String, ByVal Symbol As String)
        Try
            If MsgType = "PD" OrElse MsgType = "DC" Then
                Me.wcTradeReportSummary1.DataIn(Text)

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Each call replaces both lists with new ones that hold only this control's items, so repeated
    ''' calls do not add duplicates. When Authorize is false the lists are left as they were.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Authorize Then
                ControlToolStrips = New List(Of ToolStrip)
                ControlToolStrips.Add(Me.wcTradeReportSummary1.MyToolStrip)
                ControlToolStripComboBoxs = New List(Of ToolStripComboBox)
                ControlToolStripComboBoxs.AddRange(Me.wcTradeReportSummary1.MyComboBoxs)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Reads the permission entry for this feature and looks for a TEXT_PERIODS parameter. The
    ''' control's Periods property is only set when that parameter is present.
    ''' </summary>
    Private Sub InitialParameter()
        Try
            Dim period As String
            Dim DefaultPeriodString = "1 Day(s);1|5 Day(s);5|10 Day(s);10|15 Day(s);15|1 Month(s);30|2 Month(s);60|3 Month(s);90|4 Month(s);120|5 Month(s);150|6 Month(s);180|7 Month(s);210|8 Month(s);240|9 Month(s);270|10 Month(s);300|11 Month(s);330|12 Month(s);360"
            period = DefaultPeriodString
            Dim perm As clsPermission = Nothing

            ' Item throws if the feature has no entry in the dictionary. The Catch then logs the
            ' error and Periods stays untouched.
            perm = SmartPortal.dictPermission.Item(FeatureType.TradeReportSummary)
            If Not (perm Is Nothing) Then
                Dim i As Integer
                For i = 0 To perm.ParamList.Count - 1
                    Select Case perm.ParamList(i).Name.ToUpper
                        Case ParameterString.TEXT_PERIODS.ToString
                            period = Decode(perm.ParamList(i).Value)
                            ' Trim and ToUpper make the check tolerant, so a decoded value of " n
                            ' " also clears the period list to an empty string.
                            If period.Trim.ToUpper = "N" Then
                                period = ""
                            End If
                            wcTradeReportSummary1.Periods = period
                    End Select
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Restores the saved state from the controller. These are the same two keys that
    ''' UpdateController writes, so a save followed by a load round-trips the trade type and period.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            Dim strXml As String
            Dim TradeType As String = ""
            Dim Period As String
            TradeType = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_TRADE_REPORT_TYPE, Nothing)
            Period = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_PERIOD, Nothing)
            ' A missing or empty saved period falls back to "1".
            If Period Is Nothing OrElse Period = "" Then
                Period = "1"
            End If
            ' Runs before LoadControl so that the period list from permissions is in place when
            ' the control loads.
            InitialParameter()
            strXml = Controller.InitialValue
            ' "B" is used only when an initial value exists and no trade type was saved. With an
            ' empty initial value, the trade type stays "" even if none was saved.
            If strXml <> "" AndAlso TradeType = "" Then
                TradeType = "B"
            End If
            ' SavePeriod and TradeType must be set before LoadControl, which is the call that uses
            ' them.
            Me.wcTradeReportSummary1.SavePeriod = Period
            Me.wcTradeReportSummary1.TradeType = TradeType
            Me.wcTradeReportSummary1.LoadControl()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Protected Overrides Sub ContextMenuStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub
    Public Overrides Sub UpdateAutoComplete()

    End Sub


    Public Overrides Sub UpdateFlash()
    End Sub
    Public Overrides Sub UpdateDisplayVolume()
        If Not (wcTradeReportSummary1 Is Nothing) Then
            wcTradeReportSummary1.DisplayVolume = ConvertFlagOption(MainGeneral.DisplayVolume)
        End If
    End Sub
    ''' <summary>
    ''' Every step is inside one Try, so an invalid colour string or font size skips all later
    ''' steps, including the link icons. FromHtml accepts forms such as "#FF0000" or colour names.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcTradeReportSummary1 Is Nothing Then Return

            wcTradeReportSummary1.BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
            wcTradeReportSummary1.GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)
            ' CInt rounds halves to the nearest even number, so "12.5" becomes 12. Text that is
            ' not numeric throws and ends the method.
            wcTradeReportSummary1.FontSize = CInt(Controller.FontSize)
            wcTradeReportSummary1.FontName = Controller.FontName

            Me.FormLink = Controller.Link1
            Me.FormLink2 = Controller.Link2
            Me.FormLink3 = Controller.Link3
            Me.FormLink4 = Controller.Link4

            ' Items are matched by their visible text against the resource strings, so an item
            ' whose text differs from all four is left alone. A linked item shows image index 3
            ' and an unlinked one shows no image.
            For Each item As ToolStripItem In Me.LinkToolStripMenuItem.DropDownItems
                Select Case item.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If Me.FormLink Then
                            item.Image = Me.ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If Me.FormLink2 Then
                            item.Image = Me.ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If Me.FormLink3 Then
                            item.Image = Me.ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If Me.FormLink4 Then
                            item.Image = Me.ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If
                End Select
            Next

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Copies the shared colour palette onto the control. The Nothing guard lets this run safely
    ''' before NewControl has created the control.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcTradeReportSummary1 Is Nothing Then Return
            With wcTradeReportSummary1
                .NormalColor = MainColor.Normal
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .DateTimeColor = MainColor.DateTime
                .ValueColor = MainColor.Value
                .VolumeColor = MainColor.Volume
                .HeaderBgColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .SortHeaderBgColor = MainColor.SortHeaderBg
            End With


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcTradeReportSummary1_Activated() Handles wcTradeReportSummary1.Activated
        MyBase.Active()
    End Sub
    Private Sub wcTradeReportSummary1_Drag(Symbol As String, Color As System.Drawing.Color) Handles wcTradeReportSummary1.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub
    ''' <summary>
    ''' Any change the user makes in the control is persisted straight away through
    ''' UpdateController.
    ''' </summary>
    Private Sub wcTradeReportSummary1_ItemChanged(strTradetype As String) Handles wcTradeReportSummary1.ItemChanged
        Me.UpdateController()
    End Sub
    ''' <summary>
    ''' The parameters are written before the base UpdateController runs, so the base class sees the
    ''' current trade type and period.
    ''' </summary>
    Public Overrides Sub UpdateController()
        Try
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TRADE_REPORT_TYPE, Me.wcTradeReportSummary1.TradeType)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_PERIOD, Me.wcTradeReportSummary1.SavePeriod)
            MyBase.UpdateController()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub wcTradeReportSummary1_LoadComplete(Symbol As String, TypeSymbol As String) Handles wcTradeReportSummary1.LoadComplete
        Try
            Me.LoadComplete(Symbol, TypeSymbol)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The check reads this form's field rather than anything in the event itself, so nothing is
    ''' forwarded once the control has been cleared.
    ''' </summary>
    Private Sub wcTradeReportSummary1_MouseLeaveColumn(bTooltimActive As Boolean) Handles wcTradeReportSummary1.MouseLeaveColumn
        Try
            If Not wcTradeReportSummary1 Is Nothing Then
                mdiPortal.MouseLeaveColumn(bTooltimActive)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The control's picture box is passed along with the column name, so the portal can position
    ''' its display relative to the grid.
    ''' </summary>
    Private Sub wcTradeReportSummary1_MouseOverColumn(strColumn As String) Handles wcTradeReportSummary1.MouseOverColumn
        Try
            If Not wcTradeReportSummary1 Is Nothing Then
                mdiPortal.MouseOverColumn(wcTradeReportSummary1.PictureBox, strColumn)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcTradeReportSummary1_OpenWith(Symbol As String) Handles wcTradeReportSummary1.OpenWith
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    Private Sub wcTradeReportSummary1_SendErrorMsg(SubName As String, ErrorMsg As String) Handles wcTradeReportSummary1.SendErrorMsg
        Me.SendErrorMsg(SubName, ErrorMsg)
    End Sub

    Private Sub wcTradeReportSummary1_SetRemarkDescription(strRet As String) Handles wcTradeReportSummary1.SetRemarkDescription
        SetDescriptionAction(strRet)
    End Sub

    Private Sub wcTradeReportSummary1_StartGetWs(Symbol As String, TypeSymbol As String) Handles wcTradeReportSummary1.StartGetWS
        Me.StartGetWs(Symbol, TypeSymbol)
    End Sub

    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub
    ''' <summary>
    ''' Stays Nothing until the first Shown event. Until then, description text sent by the control
    ''' is discarded.
    ''' </summary>
    Private btnDescription As ButtonItem = Nothing

    Private Delegate Sub SetDescriptionHandler(strRet As String)

    ''' <summary>
    ''' The control can raise SetRemarkDescription from a thread other than the form's own. Invoke
    ''' moves the update onto the UI thread and blocks the caller until it finishes.
    ''' </summary>
    Private Sub SetDescriptionAction(strRet As String)
        Try
            If Me.InvokeRequired Then
                Dim cb As New SetDescriptionHandler(AddressOf SetDescriptionProcess)

                Me.Invoke(cb, New Object() {strRet})
            Else
                SetDescriptionProcess(strRet)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Refresh repaints the form so the new button text shows at once.
    ''' </summary>
    Private Sub SetDescriptionProcess(strRet As String)
        Try
            If Not btnDescription Is Nothing Then
                btnDescription.Text = strRet
                Me.Refresh()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The Nothing check ensures the button is created and added to ListButtons only once, even if
    ''' Shown fires again. Its text colour comes from the palette at that moment and is not updated
    ''' by UpdateColor.
    ''' </summary>
    Private Sub TradeReportSummary_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            If btnDescription Is Nothing Then
                btnDescription = New ButtonItem
                With btnDescription
                    .Text = ""
                    .isCheckbox = True
                    .isTitleText = True
                    .BackColor = System.Drawing.Color.Empty
                    .BorderColor = System.Drawing.Color.Empty
                    .FontOfText = New System.Drawing.Font("Arial", 8)
                    .ForeColor = MainColor.FontRemark
                End With
                ListButtons.Add(btnDescription)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
