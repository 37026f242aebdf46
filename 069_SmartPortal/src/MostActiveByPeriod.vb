' Hosts a grid control that shows most-active lists for four periods and can switch between trade,
' value and volume modes. NewControl builds and docks the grid and a hidden authorization panel.
' Assigning Controller then runs LoadTemplate, which either asks for a row count on first
' insertion or restores the saved mode, rows and periods. The chosen mode lives in strFeatureType,
' which LoadTemplate, the three SetMostActiveBy methods and CheckedButtonAndText all share;
' CheckedButtonAndText syncs the toolbar buttons, caption and feature id and saves the template.
' Grid events write period changes back into controller parameters and pass double clicks, drags,
' tooltips and errors on to the portal.
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports System.Xml
Imports PopupNotifier
Imports prjMostActiveByPeriod.wcMostActiveByPeriod

Public Class MostActiveByPeriod

#Region "Contructor"
    ''' <summary>
    ''' Row-count default, minimum and maximum, loaded from resources at the start of LoadTemplate
    ''' and passed to SetMatrixCollection in ShowInsertDialog; they stay "0" until LoadTemplate has
    ''' run.
    ''' </summary>
    Dim DefaultR As String = "0"
    Dim MinR As String = "0"
    Dim MaxR As String = "0"
    ''' <summary>
    ''' Current mode shared by the load and switch methods; while it stays None, LoadTemplate skips
    ''' LoadControl, so the grid is never loaded.
    ''' </summary>
    Dim strFeatureType As FeatureType = FeatureType.None

#End Region

#Region "Base Control"

    ''' <summary>
    ''' Creates the grid, wires it to the user id, web service and context menu, and adds it before
    ''' the authorization panel, so the panel can later be brought in front of it.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            Me.InitializeComponent()
            With Me
                .wcMostActiveByPreiod1 = New prjMostActiveByPeriod.wcMostActiveByPeriod
                .wcMostActiveByPreiod1.Name = "wcMostActiveByPreiod1"
                .wcMostActiveByPreiod1.KeyAuth = MainConfig.UserID
                .wcMostActiveByPreiod1.URL = MainConfig.WebService
                .wcMostActiveByPreiod1.ContextMenuStrip = Me.ContextMenuStrip1
                .AddControl(.wcMostActiveByPreiod1)
                Me.AddControl(Me.pnlAuthorize)
                ' The panel starts hidden and only becomes visible through ShowPnlAuthorize.
                Me.pnlAuthorize.Visible = False
                Me.RefControl = .wcMostActiveByPreiod1
                .wcMostActiveByPreiod1.Dock = DockStyle.Fill

                ' The four grid headers (indexes 0 to 3) are pushed below the toolbar by its
                ' height plus 4 pixels; ShowPnlAuthorize uses the same offset, so the panel lines
                ' up with the grid content.
                .wcMostActiveByPreiod1.oListsOfGridList.oHeads(0).TopPos = Me.ToolStripMostActivePeriod.Height + 4
                .wcMostActiveByPreiod1.oListsOfGridList.oHeads(1).TopPos = Me.ToolStripMostActivePeriod.Height + 4
                .wcMostActiveByPreiod1.oListsOfGridList.oHeads(2).TopPos = Me.ToolStripMostActivePeriod.Height + 4
                .wcMostActiveByPreiod1.oListsOfGridList.oHeads(3).TopPos = Me.ToolStripMostActivePeriod.Height + 4

                MyBase.AddContextMenu()
                .AllowDrop = False
                'Add status queue
                UseQueue(1, False)
                AddSetControlColor()
            End With
        Catch ex As Exception
            ' Errors here and in the other handlers are logged as declaring type, method, message
            ' and line number, then swallowed, so a failure leaves the window partly set up
            ' instead of throwing to the caller.
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Registers the toolbar in ControlToolStrips only when Authorize is true; otherwise the list
    ''' is left as it was.
    ''' </summary>
    Private Sub AddSetControlColor()
        Try
            If Authorize = True Then
                ControlToolStrips = New List(Of ToolStrip)
                ControlToolStrips.Add(ToolStripMostActivePeriod)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Assigning the controller triggers the template load, so LoadTemplate, which reads Controller
    ''' throughout, only runs after the base controller is set and only for authorized users.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> _
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            If Authorize = True Then
                Me.LoadTemplate()
                MyBase.UpdateTemplate()
            End If
        End Set
    End Property

    Public Overrides Sub LoadTemplate()
        Try
            ' An empty Rows parameter marks a window that has never been configured; any other
            ' value takes the restore path.
            Dim strRows As String = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_ROWS, Nothing)
            DefaultR = My.Resources.resStrRowsColumn.TEXT_MOSTACTIVE_PRERIOD_DEFAULT_ROW()
            MinR = My.Resources.resStrRowsColumn.TEXT_MOSTACTIVE_PRERIOD_MIN_ROW()
            MaxR = My.Resources.resStrRowsColumn.TEXT_MOSTACTIVE_PRERIOD_MAX_ROW()
            If Trim(strRows) = "" Then
                ' Each branch needs both the permission and a matching controller FeatureTypeId.
                ' If none matches, the authorization panel is shown and strFeatureType stays None.
                If dictPermission.ContainsKey(FeatureType.MostActivePeriodTrade) AndAlso Controller.FeatureTypeId = FeatureType.MostActivePeriodTrade Then
                    If ShowInsertDialog() Then
                        strFeatureType = FeatureType.MostActivePeriodTrade
                        ' MostActiveType mapping used throughout: 0 trade, 1 volume, 2 value (note
                        ' that value is 2 even though it is the second branch).
                        Me.wcMostActiveByPreiod1.MostActiveType = 0
                        Me.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MOSTACTIVE_BY_PERIOD_TYPE, "mostactivetrade")
                    End If
                ElseIf dictPermission.ContainsKey(FeatureType.MostActivePeriodValue) AndAlso Controller.FeatureTypeId = FeatureType.MostActivePeriodValue Then
                    If ShowInsertDialog() Then
                        strFeatureType = FeatureType.MostActivePeriodValue
                        Me.wcMostActiveByPreiod1.MostActiveType = 2
                        Me.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MOSTACTIVE_BY_PERIOD_TYPE, "mostactivevalue")
                    End If
                ElseIf dictPermission.ContainsKey(FeatureType.MostActivePeriodVolume) AndAlso Controller.FeatureTypeId = FeatureType.MostActivePeriodVolume Then
                    If ShowInsertDialog() Then
                        strFeatureType = FeatureType.MostActivePeriodVolume
                        Me.wcMostActiveByPreiod1.MostActiveType = 1
                        Me.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MOSTACTIVE_BY_PERIOD_TYPE, "mostactivevolume")
                    End If
                Else
                    Me.ShowPnlAuthorize()
                End If
                ' Runs even if the dialog was cancelled; with strFeatureType still None, no button
                ' case matches, so the buttons keep their state and the controller FeatureTypeId
                ' is written as None.
                CheckedButtonAndText()
            Else
                ' Restore path: rows, the saved mode and all four periods come from the controller
                ' parameters written by ShowInsertDialog, ItemChange or the SetMostActiveBy
                ' methods.
                Dim strMostActiveByPeriodType As String = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_MOSTACTIVE_BY_PERIOD_TYPE, Nothing)
                wcMostActiveByPreiod1.Rows = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_ROWS, Nothing)
                wcMostActiveByPreiod1.PeriodValue1 = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_PERIOD1, Nothing)
                wcMostActiveByPreiod1.PeriodValue2 = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_PERIOD2, Nothing)
                wcMostActiveByPreiod1.PeriodValue3 = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_PERIOD3, Nothing)
                wcMostActiveByPreiod1.PeriodValue4 = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_PERIOD4, Nothing)

                ' The comparison ignores case through ToLower. An unrecognised type shows the
                ' authorization panel and leaves strFeatureType unchanged.
                Select Case strMostActiveByPeriodType.ToLower
                    Case "mostactivetrade"
                        strFeatureType = FeatureType.MostActivePeriodTrade
                        ' Each SetMostActiveBy method already calls CheckedButtonAndText and saves
                        ' the template, so the call after End Select repeats that work with the
                        ' same mode.
                        SetMostActiveByTrade()

                    Case "mostactivevalue"
                        strFeatureType = FeatureType.MostActivePeriodValue
                        SetMostActiveByValue()

                    Case "mostactivevolume"
                        strFeatureType = FeatureType.MostActivePeriodVolume
                        SetMostActiveByVolume()

                    Case Else
                        ShowPnlAuthorize()
                End Select
                CheckedButtonAndText()
            End If
            ' The grid is loaded only once a mode is known. For example, a cancelled insert dialog
            ' leaves None, and nothing is fetched.
            If strFeatureType <> FeatureType.None Then
                Me.wcMostActiveByPreiod1.LoadControl()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Checks exactly one toolbar button for a known mode, then copies the mode's caption and id to
    ''' both the controller and this window's FeatureTypeID and saves the template.
    ''' </summary>
    Private Sub CheckedButtonAndText()
        Try
            Select Case strFeatureType
                Case FeatureType.MostActivePeriodTrade
                    ToolStripButtonTrade.Checked = True
                    ToolStripButtonVolume.Checked = False
                    ToolStripButtonValue.Checked = False
                Case FeatureType.MostActivePeriodValue
                    ToolStripButtonTrade.Checked = False
                    ToolStripButtonVolume.Checked = False
                    ToolStripButtonValue.Checked = True
                Case FeatureType.MostActivePeriodVolume
                    ToolStripButtonTrade.Checked = False
                    ToolStripButtonVolume.Checked = True
                    ToolStripButtonValue.Checked = False
            End Select
            Controller.Caption = GetWindowCaption(strFeatureType)
            SetTextForm(Controller.Caption)
            Controller.FeatureTypeId = strFeatureType
            FeatureTypeID = strFeatureType
            MyBase.UpdateTemplate()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the row dialog was confirmed and every parameter was saved; it
    ''' returns False on cancel or on any exception.
    ''' </summary>
    Private Function ShowInsertDialog() As Boolean
        Dim bResult As Boolean = False
        Try
            ' SetMatrixCollection is followed by reads of _DialogCancelled and SetRows, which
            ' carry the dialog outcome and the chosen row count.
            SetMatrixCollection(My.Resources.resStrRowsColumn.TEXT_MOSTACTIVE_PRERIOD, Controller.Caption, DefaultR, MinR, MaxR)
            'Rows
            If _DialogCancelled = False Then
                Me.wcMostActiveByPreiod1.Rows = SetRows
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_ROWS, SetRows)
            Else
                ' On cancel, nothing is saved and the default periods are not written, so the Rows
                ' parameter stays empty and the next load again counts as a first insert.
                Return bResult
            End If

            'Period 1,2,3,4
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_PERIOD1, "1")
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_PERIOD2, "2")
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_PERIOD3, "3")
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_PERIOD4, "4")
            ' Reached only after the rows and the default periods 1, 2, 3 and 4 are stored; the
            ' restore path of LoadTemplate later reads these back into PeriodValue1 to
            ' PeriodValue4.
            bResult = True
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Places the panel just below the toolbar at the left edge and in front of the grid; the grid
    ''' Resize handler keeps its size matched to the grid.
    ''' </summary>
    Private Sub ShowPnlAuthorize()
        Try
            If Not wcMostActiveByPreiod1 Is Nothing Then
                Me.pnlAuthorize.Top = Me.ToolStripMostActivePeriod.Height + 4
                Me.pnlAuthorize.Left = 0
                Me.pnlAuthorize.Visible = True
                Me.pnlAuthorize.BringToFront()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Reapplies the display-volume flag, colours parsed from the controller's HTML colour strings,
    ''' fonts and the four link flags.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcMostActiveByPreiod1 Is Nothing Then Exit Sub
            UpdateDisplayVolume()
            With Me.wcMostActiveByPreiod1
                .BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
                .GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)
                .FontSize = Controller.FontSize
                .FontName = Controller.FontName
                Me.FormLink = Controller.Link1
                Me.FormLink2 = Controller.Link2
                Me.FormLink3 = Controller.Link3
                Me.FormLink4 = Controller.Link4
                ' Menu items are matched by their text against the resource strings; image 3 marks
                ' an enabled link and is cleared for a disabled one, and other items are left
                ' alone.
                For Each item As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                    Select Case item.Text
                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                            If Me.FormLink = True Then
                                item.Image = Me.ImageList1.Images(3)
                            Else
                                item.Image = Nothing
                            End If
                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                            If Me.FormLink2 = True Then
                                item.Image = Me.ImageList1.Images(3)
                            Else
                                item.Image = Nothing
                            End If
                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                            If Me.FormLink3 = True Then
                                item.Image = Me.ImageList1.Images(3)
                            Else
                                item.Image = Nothing
                            End If
                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                            If Me.FormLink4 = True Then
                                item.Image = Me.ImageList1.Images(3)
                            Else
                                item.Image = Nothing
                            End If
                    End Select
                Next
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    Protected Overloads Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub

    ''' <summary>
    ''' Guarded because RefreshProperties and outside callers may run before NewControl has created
    ''' the grid.
    ''' </summary>
    Public Overrides Sub UpdateDisplayVolume()
        If Not wcMostActiveByPreiod1 Is Nothing Then
            wcMostActiveByPreiod1.DisplayVolume = ConvertFlagOption(MainGeneral.DisplayVolume)
        End If
    End Sub

    ''' <summary>
    ''' Copies the global colour palette onto the grid.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If Me.wcMostActiveByPreiod1 Is Nothing Then Exit Sub
            With Me.wcMostActiveByPreiod1
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .DownColor = MainColor.Down
                .CeilingColor = MainColor.Ceiling
                .FloorColor = MainColor.Floor
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .HeaderBgColor = MainColor.HeaderBg
                .SubHeaderBgColor = MainColor.SubHeaderBg
                .ValueColor = MainColor.Value
                .VolumeColor = MainColor.Volume
                .SortHeaderBgColor = MainColor.SortHeaderBg
                .FontHeaderColor = MainColor.FontHeader
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
        ' Sits outside the Try, so the base colour update still runs even if one of the
        ' assignments above fails.
        MyBase.UpdateColor()
    End Sub

    Public Overrides Sub UpdateAutoComplete()
    End Sub

    Public Overrides Sub UpdateFlash()
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Grid activation is passed on so the window becomes the active module.
    ''' </summary>
    Private Sub wcMostActiveByPreiod1_Actived() Handles wcMostActiveByPreiod1.Actived
        MyBase.Active()
    End Sub

    ''' <summary>
    ''' Ignores empty symbols and rows 0 and 1. Column 2 opens a graph for the symbol; column 3
    ''' sends it to linked modules.
    ''' </summary>
    Private Sub wcMostActiveByPreiod1_DoubleClickColumn(ByVal Symbol As String, ByVal Row As Byte, ByVal Col As Byte) Handles wcMostActiveByPreiod1.DoubleClickColumn
        If Not Symbol = "" AndAlso Row > 1 Then
            If Col = 2 Then
                mdiPortal.OpenGraph(Symbol)
            ElseIf Col = 3 Then
                ' The first enabled link wins. If none is enabled, LinkModuleNumber is -1 and
                ' nothing is sent.
                If FormLink = True Then
                    LinkModuleNumber = 1
                ElseIf FormLink2 = True Then
                    LinkModuleNumber = 2
                ElseIf FormLink3 = True Then
                    LinkModuleNumber = 3
                ElseIf FormLink4 = True Then
                    LinkModuleNumber = 4
                Else
                    LinkModuleNumber = -1
                End If
                If LinkModuleNumber <> -1 Then
                    ' When the send worker is already busy, this click is dropped rather than
                    ' queued. A symbol " XYZ " is sent as "SET;XYZ".
                    If Not mdiPortal.bgWorkerSendSymbolLink.IsBusy Then
                        mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET;" + Symbol.Trim)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passes the dragged symbol and its colour to the main application.
    ''' </summary>
    Private Sub wcMostActiveByPreiod1_Drag(ByVal strSymbol As String, ByVal Color As System.Drawing.Color) Handles wcMostActiveByPreiod1.Drag
        frmMainAppRef.Drag(strSymbol, Color)
    End Sub

    ''' <summary>
    ''' Saves the grid's current mode string and four periods, so the restore path of LoadTemplate
    ''' reopens the window in the same state.
    ''' </summary>
    Private Sub wcMostActiveByPreiod1_ItemChange(ByVal MostActiveByPeriod As String, ByVal Period1 As Single, ByVal Period2 As Single, ByVal Period3 As Single, ByVal Period4 As Single) Handles wcMostActiveByPreiod1.ItemChange
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MOSTACTIVE_BY_PERIOD_TYPE, MostActiveByPeriod)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_PERIOD1, Period1)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_PERIOD2, Period2)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_PERIOD3, Period3)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_PERIOD4, Period4)
    End Sub

    ''' <summary>
    ''' Tooltip leave and hover events go to the portal; the hover event also passes the grid's
    ''' PictureBox for placement.
    ''' </summary>
    Private Sub wcMostActiveByPreiod1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcMostActiveByPreiod1.MouseLeaveColumn
        Try
            If Not wcMostActiveByPreiod1 Is Nothing Then
                mdiPortal.MouseLeaveColumn(bTooltimActive)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcMostActiveByPreiod1_MouseOverColumn(ByVal strColumn As String) Handles wcMostActiveByPreiod1.MouseOverColumn
        Try
            If Not wcMostActiveByPreiod1 Is Nothing Then
                mdiPortal.MouseOverColumn(Me.wcMostActiveByPreiod1.PictureBox, strColumn)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the authorization panel covering the whole grid width and the height below its top
    ''' offset.
    ''' </summary>
    Private Sub wcMostActiveByPreiod1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles wcMostActiveByPreiod1.Resize
        If Not wcMostActiveByPreiod1 Is Nothing Then
            If Not pnlAuthorize Is Nothing Then
                Me.pnlAuthorize.Size = New System.Drawing.Size(Me.wcMostActiveByPreiod1.Width, Me.wcMostActiveByPreiod1.Height - Me.pnlAuthorize.Top)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passes grid errors to the shared SendErrorMsg handler.
    ''' </summary>
    Private Sub wcMostActiveByPreiod1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcMostActiveByPreiod1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub

    ''' <summary>
    ''' With permission, sets trade mode (0), sets StopAuth and hides the panel; without it, clears
    ''' StopAuth and shows the panel. In both cases the mode is recorded and saved, so the window
    ''' remembers the choice even when it is not authorized.
    ''' </summary>
    Private Sub SetMostActiveByTrade()
        If dictPermission.ContainsKey(FeatureType.MostActivePeriodTrade) Then
            Me.wcMostActiveByPreiod1.MostActiveType = 0
            Me.wcMostActiveByPreiod1.StopAuth = True
            Me.pnlAuthorize.Visible = False
        Else
            Me.wcMostActiveByPreiod1.StopAuth = False
            Me.ShowPnlAuthorize()
        End If
        strFeatureType = FeatureType.MostActivePeriodTrade
        CheckedButtonAndText()
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MOSTACTIVE_BY_PERIOD_TYPE, "mostactivetrade")
        ' CheckedButtonAndText already saved the template before the type parameter was written
        ' above, so this second save is what stores the new type.
        MyBase.UpdateTemplate()
    End Sub

    ''' <summary>
    ''' Same pattern as SetMostActiveByTrade, for volume mode (MostActiveType 1).
    ''' </summary>
    Private Sub SetMostActiveByVolume()
        If dictPermission.ContainsKey(FeatureType.MostActivePeriodVolume) Then
            Me.wcMostActiveByPreiod1.MostActiveType = 1
            Me.wcMostActiveByPreiod1.StopAuth = True
            Me.pnlAuthorize.Visible = False
        Else
            Me.wcMostActiveByPreiod1.StopAuth = False
            Me.ShowPnlAuthorize()
        End If
        strFeatureType = FeatureType.MostActivePeriodVolume
        CheckedButtonAndText()
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MOSTACTIVE_BY_PERIOD_TYPE, "mostactivevolume")
        MyBase.UpdateTemplate()
    End Sub

    ''' <summary>
    ''' Same pattern as SetMostActiveByTrade, for value mode (MostActiveType 2).
    ''' </summary>
    Private Sub SetMostActiveByValue()
        If dictPermission.ContainsKey(FeatureType.MostActivePeriodValue) Then
            Me.wcMostActiveByPreiod1.MostActiveType = 2
            Me.wcMostActiveByPreiod1.StopAuth = True
            Me.pnlAuthorize.Visible = False
        Else
            Me.wcMostActiveByPreiod1.StopAuth = False
            Me.ShowPnlAuthorize()
        End If
        strFeatureType = FeatureType.MostActivePeriodValue
        CheckedButtonAndText()
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MOSTACTIVE_BY_PERIOD_TYPE, "mostactivevalue")
        MyBase.UpdateTemplate()
    End Sub

#End Region

    Private Sub ToolStripButtonTrade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonTrade.Click
        SetMostActiveByTrade()
    End Sub

    Private Sub ToolStripButtonVolume_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonVolume.Click
        SetMostActiveByVolume()
    End Sub

    Private Sub ToolStripButtonValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonValue.Click
        SetMostActiveByValue()
    End Sub

    Private Sub ResetBgWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            ' DoWork runs off the UI thread, so Invoke moves the confirmation box and the grid
            ' reset back onto the UI thread.
            Me.Invoke(New ResetData(AddressOf Reset))
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub tsbReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbReset.Click
        ' Each click creates its own worker; the Complete handler disposes it, so no worker is
        ' reused between clicks.
        Dim BgWorker As New System.ComponentModel.BackgroundWorker
        AddHandler BgWorker.DoWork, AddressOf Me.ResetBgWorker_DoWork
        AddHandler BgWorker.RunWorkerCompleted, AddressOf Me.ResetBgWorker_Complete
        BgWorker.RunWorkerAsync()
    End Sub

    Private Sub ResetBgWorker_Complete(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            ' The finished worker is the sender and is disposed here, once the reset is done.
            DirectCast(sender, System.ComponentModel.BackgroundWorker).Dispose()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    Delegate Sub ResetData()
    Private Sub Reset()
        ' The grid is reset only on a Yes answer; No leaves every setting unchanged.
        If MsgBox("Do you want to reset your setting to defalut?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Confirm") = MsgBoxResult.Yes Then
            Me.wcMostActiveByPreiod1.ResetProcess()
        End If
    End Sub

    ''' <summary>
    ''' Clicking the toolbar activates the window the same way the grid's Actived event does.
    ''' </summary>
    Private Sub ToolStripMostActivePeriod_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ToolStripMostActivePeriod.MouseClick
        MyBase.Active()
    End Sub
End Class
