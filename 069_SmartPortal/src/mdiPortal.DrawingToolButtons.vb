' Routes clicks on the main portal window's drawing toolbar to the active chart template. Most
' tool handlers check that TemplateList.ActiveTemplate is set and then call CreateLineStudy with
' the clicked item and a fixed integer code, so the template decides what gets drawn, and each
' code must stay paired with its button. Split and group buttons remember the last sub-tool picked
' because its image and tooltip are copied onto them. Their own main-part click replays that
' sub-tool by matching the image. Checking the draw-mode button shows or hides the whole drawing
' tool set, and chart-only actions cast the current form to StockChart only after checking its
' feature type.
Option Strict Off
Option Explicit On

Imports TorneRel.Libraries.WebServiceTemplate
Imports TorneRel.Libraries.ClientTemplate
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.WebService.Parameter
Imports TorneRel.Libraries.SystemEvents
Imports TorneRel.Libraries.Template
Imports TorneRel.Windows.Forms.StockChart
Imports TorneRel.Windows.Forms.Tickers
Imports TorneRel.Libraries.Serialization
Imports System.Security.Permissions
Imports System.Net.Mime.MediaTypeNames
Imports SmartPortal.DB
Imports SmartPortal.Constant
Imports TorneRel.Libraries.AlertClient
Imports TorneRel.Windows.Forms.AlertPopup
Imports TorneRel.Windows.Forms.AlertSettings
Imports PopupNotifier
Imports System.Drawing
Imports System.Windows.Forms
Imports IPWorksSSL
Imports TorneRel.Libraries.BroadcastMsg
Imports SmartPortal.Page
Imports SmartPortal.Component
Imports TorneRel.Windows.Forms.Hotkey
Imports System.Reflection
Imports SmartPortal.Constant.Language
Imports TorneRel.Windows.Forms.IndexBoard
Imports TorneRel.Windows.Forms.WebBrowserExtend
Imports SmartPortal.SmartButtonHelper
Imports TorneRel.Libraries.WebServiceAPI
Imports TorneRel.Libraries.WebServiceAPI.Model

Partial Public Class mdiPortal
    Inherits Form
#Region "Global Caption"
#Region "Variable"
#End Region
#End Region

    ''' <summary>
    ''' Sends the text command ".Premium" to the current form only when it is a StockChart; other
    ''' form types are ignored. ActiveTemplate is not null-checked here, so with no active template
    ''' the property chain throws and the empty Catch discards the error without logging it.
    ''' </summary>
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        Try

            If TypeOf TemplateList.ActiveTemplate.CurrentForm.Form Is StockChart Then
                CType(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart).EnterCommand(".Premium")
            End If

        Catch ex As Exception

        End Try

    End Sub

#Region "Tool Button"


    ''' <summary>
    ''' Runs only when the button carries a Tag; a button with no Tag does nothing even when a
    ''' template is active.
    ''' </summary>
    Private Sub PointLineButton_Click(sender As Object, e As EventArgs) Handles PointLineButton.Click
        Try
            If Not TemplateList.ActiveTemplate Is Nothing Then
                If Not PointLineButton.Tag Is Nothing Then
                    ' Passes code 99 together with sender, so CreateLineStudy receives the clicked
                    ' button itself.
                    TemplateList.ActiveTemplate.CreateLineStudy(sender, 99)
                    If Not TemplateList.ActiveTemplate.CurrentForm.Form.Tag Is Nothing Then
                        ' With Option Strict Off, Tag is compared late-bound. Once Tag holds the
                        ' Boolean from the next line (True converts to -1, False to 0), it no
                        ' longer equals 99. The replacement therefore happens at most once for
                        ' each time the value 99 is placed in Tag.
                        If TemplateList.ActiveTemplate.CurrentForm.Form.Tag = 99 Then

                            TemplateList.ActiveTemplate.CurrentForm.Form.Tag = PointLineButton.Checked
                        End If
                    End If
                End If

            End If
        Catch ex As Exception
            ' Logs the declaring type, the method signature, the message and the line given by
            ' GetErrorLineNumber. The same logging line repeats in the handlers below that log;
            ' several later handlers swallow errors instead.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub btAnnoText_Click(sender As Object, e As EventArgs) Handles btAnnoText.Click
        Try
            If Not TemplateList.ActiveTemplate Is Nothing Then

                ' Code 19. Unlike the Fibonacci items, this button does not change any
                ' split-button image, so the split and group buttons cannot replay it.
                TemplateList.ActiveTemplate.CreateLineStudy(sender, 19)

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub TrendLineButton_Click(sender As Object, e As EventArgs) Handles TrendLineButton.Click
        Try
            If Not TemplateList.ActiveTemplate Is Nothing Then
                ' Code 2. No chart-type check is made here, so the request goes through the
                ' template for whatever form is current.
                TemplateList.ActiveTemplate.CreateLineStudy(sender, 2)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub ParellelButton_Click(sender As Object, e As EventArgs) Handles ParellelButton.Click
        Try
            If Not TemplateList.ActiveTemplate Is Nothing Then
                ' SelectedTool is read late-bound from the form. The code-98 study starts only
                ' when a line is already selected; a form without that member throws into the
                ' logging Catch.
                If TemplateList.ActiveTemplate.CurrentForm.Form.SelectedTool = True Then
                    TemplateList.ActiveTemplate.CreateLineStudy(sender, 98)
                Else
                    ' Unchecks the button so it does not look active when no study started, then
                    ' shows a modal warning.
                    ParellelButton.Checked = False
                    MsgBox("Please select Line ", MsgBoxStyle.Exclamation, "Warning !")
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub VeticalBT_Click(sender As Object, e As EventArgs) Handles VeticalBT.Click
        Try
            If Not TemplateList.ActiveTemplate Is Nothing Then
                ' Code 18, passed with the clicked button as sender.
                TemplateList.ActiveTemplate.CreateLineStudy(sender, 18)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub HorizontalButton_Click(sender As Object, e As EventArgs) Handles HorizontalButton.Click
        Try
            If Not TemplateList.ActiveTemplate Is Nothing Then
                ' Code 97, passed with the clicked button as sender.
                TemplateList.ActiveTemplate.CreateLineStudy(sender, 97)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub EllipseButton_Click(sender As Object, e As EventArgs) Handles EllipseButton.Click
        Try
            If Not TemplateList.ActiveTemplate Is Nothing Then
                ' Code 0; no other toolbar state is touched.
                TemplateList.ActiveTemplate.CreateLineStudy(sender, 0)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub RectangleButton_Click(sender As Object, e As EventArgs) Handles RectangleButton.Click
        Try
            If Not TemplateList.ActiveTemplate Is Nothing Then
                ' Code 1; no other toolbar state is touched.
                TemplateList.ActiveTemplate.CreateLineStudy(sender, 1)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub TextButton_Click(sender As Object, e As EventArgs) Handles TextButton.Click
        Try
            If Not TemplateList.ActiveTemplate Is Nothing Then
                ' Code 95; a separate code from btAnnoText's 19.
                TemplateList.ActiveTemplate.CreateLineStudy(sender, 95)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub FiboArcButton_Click(sender As Object, e As EventArgs) Handles FiboArcButton.Click
        Try
            If Not TemplateList.ActiveTemplate Is Nothing Then

                ' Copies this item's image and text onto the Fibonacci split button. The copied
                ' Image object is what ToolStripSplitButton1_ButtonClick later compares against,
                ' so this step is what lets a main-part click repeat the arc tool.
                ToolStripSplitButton1.Image = FiboArcButton.Image
                ToolStripSplitButton1.ToolTipText = FiboArcButton.Text

                ' Code 5, sent only after the split button has been updated.
                TemplateList.ActiveTemplate.CreateLineStudy(sender, 5)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub FiboFanButton_Click(sender As Object, e As EventArgs) Handles FiboFanButton.Click
        Try
            If Not TemplateList.ActiveTemplate Is Nothing Then

                ' Same remember-then-create order as the arc item, here with code 6.
                ToolStripSplitButton1.Image = FiboFanButton.Image
                ToolStripSplitButton1.ToolTipText = FiboFanButton.Text

                TemplateList.ActiveTemplate.CreateLineStudy(sender, 6)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    Private Sub FiboRetButton_Click(sender As Object, e As EventArgs) Handles FiboRetButton.Click
        Try
            If Not TemplateList.ActiveTemplate Is Nothing Then

                ' Makes retracement the remembered Fibonacci tool. It is also the dispatcher's
                ' fallback when no image matches.
                ToolStripSplitButton1.Image = FiboRetButton.Image
                ToolStripSplitButton1.ToolTipText = FiboRetButton.Text

                ' Code 7.
                TemplateList.ActiveTemplate.CreateLineStudy(sender, 7)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    Private Sub FiboProButton_Click(sender As Object, e As EventArgs) Handles FiboProButton.Click
        Try
            If Not TemplateList.ActiveTemplate Is Nothing Then

                ' Code 14, after the split button takes this item's image.
                ToolStripSplitButton1.Image = FiboProButton.Image
                ToolStripSplitButton1.ToolTipText = FiboProButton.Text

                TemplateList.ActiveTemplate.CreateLineStudy(sender, 14)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub FiboTimeRetButton_Click(sender As Object, e As EventArgs) Handles FiboTimeRetButton.Click
        Try
            If Not TemplateList.ActiveTemplate Is Nothing Then
                ' Code 21, after the split button takes this item's image and text.
                ToolStripSplitButton1.Image = FiboTimeRetButton.Image
                ToolStripSplitButton1.ToolTipText = FiboTimeRetButton.Text

                TemplateList.ActiveTemplate.CreateLineStudy(sender, 21)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The Handles clause binds this method to FiboTimeProButton despite its name. The split-button
    ''' dispatcher calls it by this name, so a rename must update both places. Errors here are
    ''' swallowed without logging.
    ''' </summary>
    Private Sub FibonacciTimeProjectionsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FiboTimeProButton.Click
        Try
            If Not TemplateList.ActiveTemplate Is Nothing Then
                ToolStripSplitButton1.Image = FiboTimeProButton.Image
                ToolStripSplitButton1.ToolTipText = FiboTimeProButton.Text
                ' Code 20.
                TemplateList.ActiveTemplate.CreateLineStudy(sender, 20)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Code 15. It does not update any split image, and errors are discarded silently.
    ''' </summary>
    Private Sub AndrewPitchForg_Click(sender As Object, e As EventArgs) Handles AndrewPitchForg.Click
        Try
            If Not TemplateList.ActiveTemplate Is Nothing Then
                TemplateList.ActiveTemplate.CreateLineStudy(sender, 15)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub ToolStripDrawMode_Click(sender As Object, e As EventArgs) Handles ToolStripDrawMode.Click
        Try
            If Not TemplateList.ActiveTemplate Is Nothing Then
                ' The Graph feature-type check is what makes the StockChart cast valid; other form
                ' types are skipped without error. Tool visibility is handled separately by the
                ' CheckedChanged handler.
                If TemplateList.ActiveTemplate.CurrentForm.Form.FeatureTypeID = FeatureType.Graph Then
                    CType(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart).wcStockChart1.SetDrawMode()
                End If

            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Shows or hides the drawing tools and their separators as one set. CrossHairBT,
    ''' ToolStripButton3, PointLineButton and ToolStripDrawMode itself are not listed, so they stay
    ''' as they are. A new drawing button must be added here if it should follow draw mode.
    ''' </summary>
    Private Sub SetVisibleTools(Visibilit As Boolean)
        Try
            TrendLineButton.Visible = Visibilit
            ParellelButton.Visible = Visibilit
            VeticalBT.Visible = Visibilit
            HorizontalButton.Visible = Visibilit
            EllipseButton.Visible = Visibilit
            RectangleButton.Visible = Visibilit
            btAnnoText.Visible = Visibilit
            TextButton.Visible = Visibilit
            ToolStripGroupTool1.Visible = Visibilit
            ToolStripGroupTool2.Visible = Visibilit
            ToolStripSplitButton1.Visible = Visibilit
            GannFanButton.Visible = Visibilit
            ToolStripDropDownButton2.Visible = Visibilit
            AndrewPitchForg.Visible = Visibilit
            MagentBT.Visible = Visibilit
            ToolStripSeparator55.Visible = Visibilit
            ToolStripSeparator26.Visible = Visibilit
            ToolStripSeparator31.Visible = Visibilit
            ToolStripSeparator32.Visible = Visibilit
            ToolStripSeparator49.Visible = Visibilit
            ToolStripSeparator56.Visible = Visibilit
            ToolStripSeparator37.Visible = Visibilit
            ToolStripSeparator51.Visible = Visibilit
        Catch ex As Exception

        End Try
    End Sub
    Private Sub ToolStripDrawMode_EnabledChanged(sender As Object, e As EventArgs) Handles ToolStripDrawMode.CheckedChanged
        ' Despite its name, this runs on CheckedChanged. Visibility therefore follows the checked
        ' state whether it changes by a click or by code.
        SetVisibleTools(ToolStripDrawMode.Checked)
    End Sub

    Private Sub MagentBT_Click(sender As Object, e As EventArgs) Handles MagentBT.Click
        Try
            If Not TemplateList.ActiveTemplate Is Nothing Then
                ' Guards the StockChart cast with the Graph check. SetAutoSnap on the chart
                ' control comes first, and then Active is called on the chart form.
                If TemplateList.ActiveTemplate.CurrentForm.Form.FeatureTypeID = FeatureType.Graph Then
                    CType(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart).wcStockChart1.SetAutoSnap()
                    CType(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart).Active()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CrossHairBT_Click(sender As Object, e As EventArgs) Handles CrossHairBT.Click
        Try
            If Not TemplateList.ActiveTemplate Is Nothing Then
                ' Same guard and order as the snap handler: SetCrossHair on the chart control
                ' first, then Active on the form.
                If TemplateList.ActiveTemplate.CurrentForm.Form.FeatureTypeID = FeatureType.Graph Then
                    CType(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart).wcStockChart1.SetCrossHair()
                    CType(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart).Active()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        Try
            If Not TemplateList.ActiveTemplate Is Nothing Then
                ' Reads FeatureTypeId from CurrentForm rather than from its Form, as the sibling
                ' handlers do. It then opens the chart's theme menu at the cursor position given
                ' by Control.MousePosition, which is in screen coordinates.
                If TemplateList.ActiveTemplate.CurrentForm.FeatureTypeId = FeatureType.Graph Then
                    CType(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart).wcStockChart1.ContextMenuTheme.Show(MousePosition.X, MousePosition.Y)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub FiboTimeButton_Click(sender As Object, e As EventArgs) Handles FiboTimeButton.Click
        Try
            If Not TemplateList.ActiveTemplate Is Nothing Then

                ' Remembers the Fibonacci time tool on the split button, then requests code 8;
                ' errors are discarded silently.
                ToolStripSplitButton1.Image = FiboTimeButton.Image
                ToolStripSplitButton1.ToolTipText = FiboTimeButton.Text

                TemplateList.ActiveTemplate.CreateLineStudy(sender, 8)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub GannFanButton_Click(sender As Object, e As EventArgs) Handles GannFanButton.Click
        Try
            If Not TemplateList.ActiveTemplate Is Nothing Then
                ' Code 4. The dispatchers do not track this button, and errors are discarded
                ' silently.
                TemplateList.ActiveTemplate.CreateLineStudy(sender, 4)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ToolStripGroupTool1_ButtonClick(sender As Object, e As EventArgs) Handles ToolStripGroupTool1.ButtonClick
        Try
            ' Replays the tool last shown on the first group button. Images are compared with Is,
            ' so a branch matches only when the group button holds the very same Image object as
            ' that item. The matched item is checked, and its handler is invoked directly with a
            ' new EventArgs. Example: if the group image is QuadrantButton.Image, a main-part
            ' click checks QuadrantButton and runs QuadrantButton_Click.
            If ToolStripGroupTool1.Image Is ErrorChannelButton.Image Then
                ErrorChannelButton.Checked = True
                ErrorChannelButton_Click(ErrorChannelButton, New System.EventArgs)
            ElseIf ToolStripGroupTool1.Image Is QuadrantButton.Image Then
                QuadrantButton.Checked = True
                QuadrantButton_Click(QuadrantButton, New System.EventArgs)
            ElseIf ToolStripGroupTool1.Image Is TironLevelsButton.Image Then
                TironLevelsButton.Checked = True
                TironLevelsButton_Click(TironLevelsButton, New System.EventArgs)
            ElseIf ToolStripGroupTool1.Image Is RaffRegressButton.Image Then
                RaffRegressButton.Checked = True
                RaffRegressButton_Click(RaffRegressButton, New System.EventArgs)
            ElseIf ToolStripGroupTool1.Image Is SpeedLineButton.Image Then
                SpeedLineButton.Checked = True
                SpeedLineButton_Click(SpeedLineButton, New System.EventArgs)
            Else
                ' No reference match, such as a group image never replaced by an item, falls back
                ' to the error-channel tool.
                ErrorChannelButton.Checked = True
                ErrorChannelButton_Click(ErrorChannelButton, New System.EventArgs)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ToolStripSplitButton1_ButtonClick(sender As Object, e As EventArgs) Handles ToolStripSplitButton1.ButtonClick
        Try
            ' Replays the last Fibonacci tool by reference-matching the split button's image.
            ' Example: after FiboFanButton_Click copied its image, a main-part click takes the fan
            ' branch and calls FiboFanButton_Click again. That call re-copies the same image and
            ' passes code 6. The branch order only matters if two items share one Image object.
            If ToolStripSplitButton1.Image Is FiboRetButton.Image Then
                FiboRetButton.Checked = True
                FiboRetButton_Click(FiboRetButton, New System.EventArgs)
            ElseIf ToolStripSplitButton1.Image Is FiboProButton.Image Then
                FiboProButton.Checked = True
                FiboProButton_Click(FiboProButton, New System.EventArgs)
            ElseIf ToolStripSplitButton1.Image Is FiboArcButton.Image Then
                FiboArcButton.Checked = True
                FiboArcButton_Click(FiboArcButton, New System.EventArgs)
            ElseIf ToolStripSplitButton1.Image Is FiboTimeButton.Image Then
                FiboTimeButton.Checked = True
                FiboTimeButton_Click(FiboTimeButton, New System.EventArgs)
            ElseIf ToolStripSplitButton1.Image Is FiboFanButton.Image Then
                FiboFanButton.Checked = True
                FiboFanButton_Click(FiboFanButton, New System.EventArgs)
            ElseIf ToolStripSplitButton1.Image Is FiboTimeRetButton.Image Then
                FiboTimeRetButton.Checked = True
                FiboTimeRetButton_Click(FiboTimeRetButton, New System.EventArgs)
            ElseIf ToolStripSplitButton1.Image Is FiboTimeProButton.Image Then
                FiboTimeProButton.Checked = True
                FibonacciTimeProjectionsToolStripMenuItem_Click(FiboTimeProButton, New System.EventArgs)
            Else
                ' The fallback when no image matches is retracement, code 7.
                FiboRetButton.Checked = True
                FiboRetButton_Click(FiboRetButton, New System.EventArgs)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ToolStripGroupTool2_ButtonClick(sender As Object, e As EventArgs) Handles ToolStripGroupTool2.ButtonClick
        Try
            ' Same reference-match replay for the wave group. The two wave handlers are the ones
            ' that set this group's image.
            If ToolStripGroupTool2.Image Is toolWave15.Image Then
                toolWave15.Checked = True
                toolWave15_Click(toolWave15, New System.EventArgs)
            ElseIf ToolStripGroupTool2.Image Is toolWaveAB.Image Then
                toolWaveAB.Checked = True
                toolWaveAB_Click(toolWaveAB, New System.EventArgs)
            Else
                ' With no match, the 1-5 wave tool is used by default.
                toolWave15.Checked = True
                toolWave15_Click(toolWave15, New System.EventArgs)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub toolWave15_Click(sender As Object, e As EventArgs) Handles toolWave15.Click
        Try
            If Not TemplateList.ActiveTemplate Is Nothing Then
                ' Remembers this tool on the second group button before requesting code 16, so the
                ' next main-part click repeats it.
                ToolStripGroupTool2.Image = toolWave15.Image
                ToolStripGroupTool2.ToolTipText = toolWave15.Text
                TemplateList.ActiveTemplate.CreateLineStudy(sender, 16)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub toolWaveAB_Click(sender As Object, e As EventArgs) Handles toolWaveAB.Click
        Try
            If Not TemplateList.ActiveTemplate Is Nothing Then
                ' Remembers this tool on the second group button before requesting code 17; errors
                ' are discarded silently.
                ToolStripGroupTool2.Image = toolWaveAB.Image
                ToolStripGroupTool2.ToolTipText = toolWaveAB.Text
                TemplateList.ActiveTemplate.CreateLineStudy(sender, 17)
            End If
        Catch ex As Exception
        End Try
    End Sub


#End Region



End Class
