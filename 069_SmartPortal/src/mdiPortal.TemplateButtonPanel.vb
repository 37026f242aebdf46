' Builds the clickable list of template buttons on the main MDI form, lets the user sort and
' filter that list, and holds several menu handlers. Template names go through
' InitializeTemplateButtons, which makes one styled button per name and groups the buttons into
' batches of 50. A WinForms timer then adds one batch per tick, so a long list fills the panel
' step by step. The panel's Tag points to its timer and the timer's Tag holds the panel and its
' batches, which lets a new render stop the old one. The sort buttons and the search box reorder
' or filter the shared customize-template list, clear PanelCustomize and start such a render. The
' remaining handlers open chart-related forms, toggle the date panel and switch a chart's record
' view.
Imports System.ComponentModel
Imports System.Threading
Imports STOCKCHARTXLib
Imports TorneRel.Libraries.WebService
Imports TorneRel.Windows.Forms.StockChart

Partial Public Class mdiPortal
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Marks the panel as busy before a render. Sorting passes True, which locks both sort buttons
	''' and the search box until the last batch lands. Searching passes False, so the box stays
	''' usable while the user is still typing.
	''' </summary>
	Private Sub SetStartInitializingTemplate(ByVal bIsLocked As Boolean)
		Try
			SetControlText(ToolStripLabelQBTOP, "Select Template - Initializing")
			If (bIsLocked = True) Then
				SetControlEnabled(btAZ, False)
				SetControlEnabled(btZA, False)
				SetControlEnabled(txtSearchTemplate, False)
			End If
		Catch ex As Exception
			AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub
	''' <summary>
	''' Runs once per render, either after the timer's last batch or at once when there is nothing
	''' to render. It re-enables all three controls, whatever was locked.
	''' </summary>
	Private Sub SetFinishInitializingTemplate()
		Try
			SetControlText(ToolStripLabelQBTOP, "Select Template")
			SetControlEnabled(btAZ, True)
			SetControlEnabled(btZA, True)
			SetControlEnabled(txtSearchTemplate, True)
		Catch ex As Exception
			AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub
	''' <summary>
	''' Highlights the A-Z button first, because the search handler later reads btAZ.Tag to choose
	''' the sort direction.
	''' </summary>
	Private Sub btSortAZ_Click(sender As Object, e As EventArgs)
		Try
			SetButtonStyleAZ()
			SortTemplateAZProcess()
		Catch ex As Exception
			AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub
	''' <summary>
	''' Both workers only forward to the sort processes. Exceptions are logged inside DoWork, so
	''' they never reach the worker's completed event as an error.
	''' </summary>
	Private WithEvents bgSortTemplateAZ As BackgroundWorker
	Private Sub bgSortTemplateAZ_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgSortTemplateAZ.DoWork
		Try
			SortTemplateAZProcess()
		Catch ex As Exception
			AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub
	Private WithEvents bgSortTemplateZA As BackgroundWorker
	Private Sub bgSortTemplateZA_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgSortTemplateZA.DoWork
		Try
			SortTemplateZAProcess()
		Catch ex As Exception
			AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub
	''' <summary>
	''' Builds one button per name in oTemplates, in list order, and queues the buttons in batches
	''' for tmApplyTemplateButtonsToPanel_Tick instead of adding them here. The caller is expected
	''' to have cleared oPanel, because the progress label counts every control on it. Null or empty
	''' input renders nothing and finishes at once.
	''' </summary>
	Private Sub InitializeTemplateButtons(ByVal oTemplates As List(Of String), oPanel As System.Windows.Forms.Panel, ByVal bIsLocked As Boolean)
		Try
			Dim intHotKeyNum As Integer = 0
			Dim ButtonTmp As Button = Nothing
			Dim bIsStandardTemplate As Boolean = False
			Dim RunHotKeyByNameTemplate As String = ""
			Dim oListAllTemplateButtonsTmp As New List(Of Button)
			' Batch size: 120 names become batches of 50, 50 and 20, which are added on three
			' ticks 500 ms apart.
			Dim intPerButtonGroup As Integer = 50
			Dim intIndex As Integer = 0
			SetStartInitializingTemplate(bIsLocked)
			' A render still running on this panel is replaced: its timer stops and its batches are
			' left behind, so none of its buttons reach the panel that the caller cleared.
			If TypeOf oPanel.Tag Is Windows.Forms.Timer Then CType(oPanel.Tag, Windows.Forms.Timer).Stop()
			' The field gets a fresh queue, while an earlier render still reaches its own queue
			' through its timer's Tag.
			oListAllTemplateButtons = New Queue(Of List(Of Button))
			' The first button of PanelStandard is captured once and used only as a height model,
			' so custom buttons match the standard ones.
			If (PanelStandard.Controls.Count > 0 AndAlso oMasterButton Is Nothing) Then oMasterButton = PanelStandard.Controls(0)
			' Denominator of the progress label. It stays 0 when there are no names.
			intAllCustomizeTemplateNumber = 0
			If (oTemplates IsNot Nothing AndAlso oTemplates.Count > 0) Then
				intAllCustomizeTemplateNumber = oTemplates.Count
				Dim strTemplateName As String = ""
				While intIndex < oTemplates.Count
					RunHotKeyByNameTemplate = oTemplates(intIndex)
					ButtonTmp = New Button
					With ButtonTmp
						intHotKeyNum = TemplateList.GetHotkeyByNameTemplate(RunHotKeyByNameTemplate)
						If intHotKeyNum <> 0 Then
							strTemplateName = "[" & GetHotKeysName(intHotKeyNum) & "]-" & RunHotKeyByNameTemplate
						ElseIf (intHotKeyNum = 0 AndAlso intHotKeyNum < 400) Then
							strTemplateName = RunHotKeyByNameTemplate
						End If
						' Numbering is 1-based by position in this list. For example, the third
						' name with a hotkey shows as "3 : [hotkey name]-name". The number
						' therefore follows the sorted or filtered list, not a fixed template id.
						.Text = intIndex + 1 & " : " & strTemplateName
						.Font = New Font(objFontName, objFontSize, FontStyle.Bold)
						.AutoSize = True
						.Dock = DockStyle.Top
						.FlatStyle = Windows.Forms.FlatStyle.Flat
						.FlatAppearance.BorderSize = 0
						.AutoEllipsis = True
						If (oMasterButton IsNot Nothing) Then .Height = oMasterButton.Height
						If MainColor IsNot Nothing Then
							.FlatAppearance.BorderColor = MainColor.BorderColorQuickBar
							.FlatAppearance.MouseOverBackColor = MainColor.HoverColorQuickBar
							.FlatAppearance.MouseDownBackColor = MainColor.BgColorQuickBar
							.ForeColor = MainColor.FontColorQuickBar
							.BackColor = MainColor.BgColorQuickBar
						Else
							.FlatAppearance.BorderColor = Color.Gray
							.FlatAppearance.MouseOverBackColor = Color.LightSkyBlue
							.FlatAppearance.MouseDownBackColor = Color.Transparent
							.ForeColor = Color.Transparent
						End If
						.TextAlign = ContentAlignment.MiddleLeft
						' Each template is judged on its own, so a standard one doesn't mark the ones after it.
						bIsStandardTemplate = False
						' Names missing from dictTemplateInfoDetail count as non-standard.
						If dictTemplateInfoDetail.ContainsKey(RunHotKeyByNameTemplate) AndAlso dictTemplateInfoDetail(RunHotKeyByNameTemplate).type = enumTemplateTypeId.standard_template Then
							bIsStandardTemplate = True
						End If
						If (bIsStandardTemplate = False) Then
							' Non-standard names are recorded in the shared customize list, which
							' the sort and search handlers read. Contains keeps that list free of
							' duplicates.
							If (Not oListCustomizeTemplate.Contains(RunHotKeyByNameTemplate)) Then oListCustomizeTemplate.Add(RunHotKeyByNameTemplate)
						End If
					End With
					' Every template button shares the same four handlers.
					AddHandler ButtonTmp.MouseEnter, AddressOf OnButtonTemplateMouseEnter
					AddHandler ButtonTmp.MouseLeave, AddressOf OnButtonTemplateMouseLeave
					AddHandler ButtonTmp.MouseHover, AddressOf TabControl2_MouseHover
					AddHandler ButtonTmp.Click, AddressOf OnButtonTemplateClick
					oListAllTemplateButtonsTmp.Add(ButtonTmp)
					' A full batch is queued and a new list is started, so no batch holds more
					' than 50 buttons.
					If (oListAllTemplateButtonsTmp.Count >= intPerButtonGroup) Then
						oListAllTemplateButtons.Enqueue(oListAllTemplateButtonsTmp)
						oListAllTemplateButtonsTmp = New List(Of Button)
					End If
					intIndex = intIndex + 1
				End While
			End If
			' Queues the remainder, for example the last 20 of 120.
			If (oListAllTemplateButtonsTmp.Count > 0) Then
				oListAllTemplateButtons.Enqueue(oListAllTemplateButtonsTmp)
			End If
			' A timer exists only when there is at least one batch. Otherwise the busy state is
			' cleared right here.
			If (oListAllTemplateButtons.Count > 0) Then
				Dim oTimerRender As New Windows.Forms.Timer
				AddHandler oTimerRender.Tick, AddressOf tmApplyTemplateButtonsToPanel_Tick
				oTimerRender.Interval = 500
				' The shared Tick handler reads the target panel and this render's batches from Tag.
				oTimerRender.Tag = New Object() {oPanel, oListAllTemplateButtons}
				' Linking the panel to its timer lets the next call on this panel stop that timer
				' first.
				oPanel.Tag = oTimerRender
				oTimerRender.Start()
			Else
				SetFinishInitializingTemplate()
			End If
		Catch ex As Exception
			AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub
	''' <summary>
	''' Each tick moves one batch onto the panel. The shared bIsRenderTemplatePanel flag makes a
	''' tick that arrives while another tick is still running exit at once, and its timer simply
	''' tries again on the next interval.
	''' </summary>
	Private Sub tmApplyTemplateButtonsToPanel_Tick(sender As Object, e As EventArgs)
		If (bIsRenderTemplatePanel = True) Then Exit Sub
		bIsRenderTemplatePanel = True
		' The panel and queue come from the firing timer's Tag, not from the form fields, so each
		' tick feeds its own render.
		Dim oRender As Object() = CType(CType(sender, Windows.Forms.Timer).Tag, Object())
		Dim oPanel As System.Windows.Forms.Panel = CType(oRender(0), System.Windows.Forms.Panel)
		Dim oBatches As Queue(Of List(Of Button)) = CType(oRender(1), Queue(Of List(Of Button)))
		Try
			Dim oListAllTemplateButtonsTmp = oBatches.Dequeue
			If (oListAllTemplateButtonsTmp IsNot Nothing) Then ApplyTemplateButtonsToPanel(oListAllTemplateButtonsTmp, oPanel)
		Catch ex As Exception
			AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		Finally
			' Runs even when adding the batch failed, so after the final batch the timer stops and
			' the controls are re-enabled. The flag is released last.
			If (oBatches.Count <= 0) Then
				CType(sender, Windows.Forms.Timer).Stop()
				SetFinishInitializingTemplate()
			End If
			bIsRenderTemplatePanel = False
		End Try
	End Sub
	Delegate Sub SetPanelSuspendLayoutHandler(oPanel As System.Windows.Forms.Panel)
	''' <summary>
	''' When reached from another thread, marshals the call onto the UI thread with a blocking
	''' Invoke, which re-enters this method with the same panel.
	''' </summary>
	Private Sub SetPanelSuspendLayout(ByVal oPanel As System.Windows.Forms.Panel)
		Try
			If Me.InvokeRequired Then
				Dim d As New SetPanelSuspendLayoutHandler(AddressOf SetPanelSuspendLayout)
				Me.Invoke(d, New Object() {oPanel})
			Else
				oPanel.SuspendLayout()
			End If
		Catch ex As Exception
			AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub
	Delegate Sub SetPanelResumeLayoutHandler(oPanel As System.Windows.Forms.Panel)
	''' <summary>
	''' Counterpart of SetPanelSuspendLayout, marshalled the same way.
	''' </summary>
	Private Sub SetPanelResumeLayout(ByVal oPanel As System.Windows.Forms.Panel)
		Try
			If Me.InvokeRequired Then
				Dim d As New SetPanelResumeLayoutHandler(AddressOf SetPanelResumeLayout)
				Me.Invoke(d, New Object() {oPanel})
			Else
				oPanel.ResumeLayout()
			End If
		Catch ex As Exception
			AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub
	''' <summary>
	''' Adds one batch with a single AddRange between SuspendLayout and ResumeLayout, so the docking
	''' layout runs once per batch rather than once per button. Every button is docked to the top,
	''' and WinForms stacks later controls above earlier ones, so the first name given ends up
	''' lowest on the panel.
	''' </summary>
	Private Sub ApplyTemplateButtonsToPanel(ByVal oButtons As List(Of Button), oPanel As System.Windows.Forms.Panel)
		Try
			oPanel.SuspendLayout()
			oPanel.Controls.AddRange(oButtons.ToArray())
			' Shows progress, for example "Select Template - 100/120" after the second of three
			' batches.
			SetControlText(ToolStripLabelQBTOP, "Select Template - " & oPanel.Controls.Count.ToString("#,##0") & "/" & intAllCustomizeTemplateNumber.ToString("#,##0"))
			oPanel.ResumeLayout()
			' Forces a repaint now, so each batch appears before the next tick.
			oPanel.Refresh()
		Catch ex As Exception
			AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub
    ''' <summary>
    ''' Sorts the shared list in place and then reverses it, leaving it in descending order. With
    ''' top docking, the panel then lists the names A to Z from the top.
    ''' </summary>
    Private Sub SortTemplateAZProcess()
        Try
            doSortAZ = True
            ' Clearing the panel and scrolling to the top before the render makes the progress
            ' count and the view start from zero.
            PanelCustomize.Controls.Clear()
            PanelCustomize.AutoScrollPosition = New Point(0, 0)
            oListCustomizeTemplate.Sort()
			oListCustomizeTemplate.Reverse()
			Dim oListCustomizeTemplateTmp As List(Of String) = Nothing
			' A copy is handed on, so the render walks its own list while
			' InitializeTemplateButtons may add to the shared one.
			oListCustomizeTemplateTmp = (From strTemplate As String In oListCustomizeTemplate Select strTemplate).ToList
			InitializeTemplateButtons(oListCustomizeTemplateTmp, PanelCustomize, True)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Ascending sort without reversal, so under top docking the panel shows Z to A from the top.
    ''' </summary>
    Private Sub SortTemplateZAProcess()
        Try
            doSortAZ = False
            PanelCustomize.Controls.Clear()
			PanelCustomize.AutoScrollPosition = New Point(0, 0)
            oListCustomizeTemplate.Sort()
			Dim oListCustomizeTemplateTmp As List(Of String) = Nothing
            oListCustomizeTemplateTmp = (From strTemplate As String In oListCustomizeTemplate Select strTemplate).ToList
			InitializeTemplateButtons(oListCustomizeTemplateTmp, PanelCustomize, True)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Delegate Sub SetButtonStyleAZHandler()
    ''' <summary>
    ''' Marks A-Z as the active sort button. When A-Z is not already active, Z-A first takes A-Z's
    ''' current plain colours and a regular font. A-Z then takes the highlight colours, Tag "1" and
    ''' bold. Tag "1" is what the search handler reads as A-Z being active.
    ''' </summary>
    Private Sub SetButtonStyleAZ()
        Try
            If Me.InvokeRequired Then
                Dim d As New SetButtonStyleAZHandler(AddressOf SetButtonStyleAZ)
                Me.Invoke(d, New Object() {})
            Else
                ' The reset must copy A-Z's colours before A-Z is recoloured below.
                If btAZ.Tag Is Nothing OrElse btAZ.Tag = "" Then
                    btZA.BackColor = btAZ.BackColor
                    btZA.FlatAppearance.BorderColor = btAZ.FlatAppearance.BorderColor
                    btZA.Tag = ""
                    btZA.Font = New Font(btZA.Font.Name, btZA.Font.Size, FontStyle.Regular)
                End If
                If MainColor IsNot Nothing Then
                    btAZ.BackColor = MainColor.HoverColorQuickBar
                    btAZ.FlatAppearance.BorderColor = MainColor.BorderColorQuickBar
                Else
                    btAZ.BackColor = Color.LightSkyBlue
                    btAZ.FlatAppearance.BorderColor = Color.Transparent
                End If
                btAZ.Tag = "1"

                btAZ.Font = New Font(btAZ.Font.Name, btAZ.Font.Size, FontStyle.Bold)
                btAZ.Refresh()
                btZA.Refresh()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Mirror of SetButtonStyleAZ with the two buttons swapped, but without the Invoke marshalling,
    ''' so it has to run on the UI thread.
    ''' </summary>
    Private Sub SetButtonStyleZA()
        Try
            If (btZA.Tag Is Nothing OrElse btZA.Tag = "") Then
                btAZ.BackColor = btZA.BackColor
                btAZ.FlatAppearance.BorderColor = btZA.FlatAppearance.BorderColor
                btAZ.Tag = ""
                btAZ.Font = New Font(btAZ.Font.Name, btAZ.Font.Size, FontStyle.Regular)
            End If
            If (MainColor IsNot Nothing) Then
                btZA.BackColor = MainColor.HoverColorQuickBar
                btZA.FlatAppearance.BorderColor = MainColor.BorderColorQuickBar
            Else
                btZA.BackColor = Color.LightSkyBlue
                btZA.FlatAppearance.BorderColor = Color.Transparent
            End If
            btZA.Tag = "1"

            btZA.Font = New Font(btZA.Font.Name, btZA.Font.Size, FontStyle.Bold)
            btAZ.Refresh()
            btZA.Refresh()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub btSortZA_Click(sender As Object, e As EventArgs)
        Try
            SetButtonStyleZA()
            SortTemplateZAProcess()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Each keystroke clears PanelCustomize and starts a new render of the matches, which stops any
    ''' render still running on that panel.
    ''' </summary>
    Private Sub txtSearchTemplate_TextChanged(sender As Object, e As EventArgs) Handles txtSearchTemplate.TextChanged
		Try
			PanelCustomize.Controls.Clear()
			PanelCustomize.AutoScrollPosition = New Point(0, 0)
			If oListCustomizeTemplate Is Nothing = False Then
				Dim oResultTemplate As List(Of String) = Nothing
				' The direction follows btAZ.Tag. Empty means ascending, and "1" (A-Z active)
				' means sorted and reversed, the same orders the two sort processes produce.
				If (btAZ.Tag Is Nothing OrElse btAZ.Tag = "") Then
					oListCustomizeTemplate.Sort()
				Else
					oListCustomizeTemplate.Sort()
					oListCustomizeTemplate.Reverse()
				End If
				' Case-insensitive substring match with Like. Typing "ab" keeps "Crab" and "ABC",
				' and an empty box gives the pattern "**", which keeps every name. Characters such
				' as ?, # and [ in the box act as Like pattern characters.
				oResultTemplate = (From strTemplate As String In oListCustomizeTemplate
								   Where strTemplate.ToLower Like "*" & txtSearchTemplate.Text.ToLower & "*"
								   Select strTemplate).ToList
				If oResultTemplate Is Nothing = False Then
					' Passes False, so the search box stays enabled during the render.
					InitializeTemplateButtons(oResultTemplate, PanelCustomize, False)
				End If
			End If
		Catch ex As Exception
			AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub
	''' <summary>
	''' Toggles the date panel and shows the arrow that matches its new state.
	''' </summary>
	Private Sub LabelHideDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelHideDate.Click
		If PaneldtGraph.Visible = True Then
			LabelHideDate.Image = My.Resources.arrowRight
			PaneldtGraph.Visible = False
		Else
			LabelHideDate.Image = My.Resources.arrowLeft
			PaneldtGraph.Visible = True
		End If
	End Sub
	''' <summary>
	''' Opens a new formula dialog modally, so the handler waits here until the dialog closes.
	''' </summary>
	Private Sub tsGraphFormular_Click(sender As Object, e As EventArgs) Handles tsGraphFormular.Click
		Dim objfrmChartFormular As New frmChartFormular
		objfrmChartFormular.ShowDialog()
	End Sub
	''' <summary>
	''' Opens a new, modeless queue window on each click, so several can be open at once.
	''' </summary>
	Private Sub QueueToolStripMenuItem_Click(sender As Object, e As EventArgs)
		Dim frmShowQueueChartFormular As New frmShowQueue
		frmShowQueueChartFormular.Show()

	End Sub
	Public WithEvents frmDebugTimeGraph As frmDebugTimming

	''' <summary>
	''' The debug window is created on first use, and later clicks show the same instance and bring
	''' it to the front.
	''' </summary>
	Private Sub DataInTimmingGraphToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DataInTimmingGraphToolStripMenuItem.Click
		If (frmDebugTimeGraph Is Nothing) Then frmDebugTimeGraph = New frmDebugTimming
		frmDebugTimeGraph.Show()
		frmDebugTimeGraph.BringToFront()
	End Sub
#Region "set default view"
	''' <summary>
	''' MousePosition is in screen coordinates, which is what the context menu's Show(Point)
	''' expects, so the menu opens at the cursor.
	''' </summary>
	Private Sub defaultView_Click(sender As Object, e As EventArgs) Handles defaultView.Click
		Contextdefaultview.Show(New Point(MousePosition.X, MousePosition.Y))
	End Sub
#End Region
#Region "Customize CheckToolBarBottomMondi"
	''' <summary>
	''' Each TFEX item opens a client form of one feature type inside the active template. The
	''' market info form passes 60, 90 where the most-active lists pass 90, 50.
	''' </summary>
	Private Sub MarketInfoTFEXToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TFEXToolStripMenuItem6.Click
		CreateClientForm(TemplateList.ActiveTemplate, FeatureType.MarketInfoTFEX, 5, 5, 60, 90, False, "", False)
	End Sub
	Private Sub VolumeToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles VolumeToolStripMenuItem11.Click
		CreateClientForm(TemplateList.ActiveTemplate, FeatureType.MostActiveVolumeTfexSingleStk, 5, 5, 90, 50, False, "", False)
	End Sub
	Private Sub ValueToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles ValueToolStripMenuItem10.Click
		CreateClientForm(TemplateList.ActiveTemplate, FeatureType.MostActiveValueTfexSingleStk, 5, 5, 90, 50, False, "", False)
	End Sub
	Private Sub GainerToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles GainerToolStripMenuItem11.Click
		CreateClientForm(TemplateList.ActiveTemplate, FeatureType.MostActiveGainerTfexSingleStk, 5, 5, 90, 50, False, "", False)
	End Sub
	Private Sub LoserToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles LoserToolStripMenuItem11.Click
		CreateClientForm(TemplateList.ActiveTemplate, FeatureType.MostActiveLoserTfexSingleStk, 5, 5, 90, 50, False, "", False)
	End Sub
	Private Sub OpenInterestToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles OpenInterestToolStripMenuItem4.Click
		CreateClientForm(TemplateList.ActiveTemplate, FeatureType.MostActiveOpenIntTfexSingleStk, 5, 5, 90, 50, False, "", False)
	End Sub
#End Region

	''' <summary>
	''' Switches the active template's current chart from calendar view to default-record display.
	''' The type test matches StockChart exactly, so forms of a derived type are left alone. The
	''' controller update and view refresh run only while doingSelectChangeView is set.
	''' </summary>
	Private Sub RecordViewToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RecordViewToolStripMenuItem.Click
		Try
			If (TemplateList.ActiveTemplate.CurrentForm.Form IsNot Nothing) Then
				If (TemplateList.ActiveTemplate.CurrentForm.Form.GetType Is GetType(StockChart) = True) Then
					CType(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart).wcStockChart1.useCarlendarView = False
					CType(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart).wcStockChart1.AlwayDisplayDefaultRecord = True
					CType(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart).Controller.doAwayDefaultRecords = True
					If doingSelectChangeView Then
						CType(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart).UpdateController()
						CType(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart).wcStockChart1.ChangeRefreshView()
					End If

				End If
			End If
		Catch ex As Exception

		End Try

	End Sub
End Class
