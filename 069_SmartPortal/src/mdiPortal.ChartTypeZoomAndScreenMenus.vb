' Event handlers on the portal's main window pass toolbar and menu clicks to the chart in the
' active template, and switch window-layout flags in the general settings. Drawing-tool buttons
' call the active template's CreateLineStudy and copy the clicked button's picture onto a group
' button. Chart-style menu items send a dot-prefixed text command when the current form is a
' StockChart, and the zoom and dialog buttons call the current form directly. Layout toggles
' change a flag in MainGeneral, mostly save it to the local general config file, then apply it
' with SetGeneralConfig. The background worker reloads that same file and applies it when it
' finishes.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Threading

Imports TorneRel.Libraries.Serialization
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.WebServiceAPI
Imports TorneRel.Libraries.WebServiceTemplate
Imports TorneRel.Windows.Forms
Imports TorneRel.Windows.Forms.StockChart
Imports draveVo.Utillities.WebBrowser
Imports ePortalTemplateLibs
Imports TorneRel.Libraries.BroadcastMsg
Imports System.Deployment.Application
Imports TorneRel.Windows.Forms.WebBrowserExtend

Partial Public Class mdiPortal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the DoWork and RunWorkerCompleted handlers below can attach through
    ''' Handles clauses. ToolStripButtonNews_Click checks its IsBusy state before changing the
    ''' settings.
    ''' </summary>
    Public WithEvents bgWorkerSetGeneralConfig As New System.ComponentModel.BackgroundWorker

    ''' <summary>Reads the general settings as last saved (Options' Restore saves them first).</summary>
    Private Sub bgWorkerSetGeneralConfig_DoWork(sender As Object, e As DoWorkEventArgs) Handles bgWorkerSetGeneralConfig.DoWork
        ' Runs off the UI thread, so it only loads from disk and touches no control. The loaded
        ' object reaches the completed handler through e.Result, and all work on the form happens
        ' there.
        e.Result = SerializeProvider.Load(MainConfig.LocalConfigGeneralFile, GetType(clsGeneralSetting))
    End Sub

    ''' <summary>The settings read become the program's and are applied to the window.</summary>
    Private Sub bgWorkerSetGeneralConfig_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles bgWorkerSetGeneralConfig.RunWorkerCompleted
        Try
            ' If the load returned Nothing, the current MainGeneral is kept and still applied. If
            ' DoWork threw, reading e.Result raises the stored exception, and the Catch below logs
            ' it instead of applying anything. A completed run replaces MainGeneral wholesale, so
            ' any change made to the old object while the worker ran is lost.
            If e.Result IsNot Nothing Then MainGeneral = CType(e.Result, clsGeneralSetting)
            SetGeneralConfig()
        Catch ex As Exception
            ' The log entry is built as declaring type, method signature, exception message and
            ' the line number from GetErrorLineNumber. Every settings handler in this class uses
            ' the same format.
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Drawing-tool buttons check ActiveTemplate for Nothing before using it. The chart-type menu
    ''' items further down have no such check. Any exception from the tool creation is swallowed, so
    ''' a failed click leaves no trace.
    ''' </summary>
    Private Sub ErrorChannelButton_Click(sender As System.Object, e As System.EventArgs) Handles ErrorChannelButton.Click
        Try
            If TemplateList.ActiveTemplate IsNot Nothing Then

                ' The group button takes the picture and text of the chosen tool, so it shows the
                ' last tool picked. This happens before CreateLineStudy, so the picture changes
                ' even if creating the study then fails.
                ToolStripGroupTool1.Image = ErrorChannelButton.Image
                ToolStripGroupTool1.ToolTipText = ErrorChannelButton.Text
                ' The clicked control is passed on as the sender, together with the LineStudy
                ' value that selects the tool.
                TemplateList.ActiveTemplate.CreateLineStudy(sender, LineStudy.ErrorChannel)
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the error-channel button, with LineStudy.Quadrant.
    ''' </summary>
    Private Sub QuadrantButton_Click(sender As System.Object, e As System.EventArgs) Handles QuadrantButton.Click
        Try
            If TemplateList.ActiveTemplate IsNot Nothing Then
                ToolStripGroupTool1.Image = QuadrantButton.Image
                ToolStripGroupTool1.ToolTipText = QuadrantButton.Text
                TemplateList.ActiveTemplate.CreateLineStudy(sender, LineStudy.Quadrant)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern, with LineStudy.TironLevels.
    ''' </summary>
    Private Sub TironLevelsButton_Click(sender As System.Object, e As System.EventArgs) Handles TironLevelsButton.Click
        Try
            If TemplateList.ActiveTemplate IsNot Nothing Then
                ToolStripGroupTool1.Image = TironLevelsButton.Image
                ToolStripGroupTool1.ToolTipText = TironLevelsButton.Text
                TemplateList.ActiveTemplate.CreateLineStudy(sender, LineStudy.TironLevels)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern, with LineStudy.RaffRegress.
    ''' </summary>
    Private Sub RaffRegressButton_Click(sender As System.Object, e As System.EventArgs) Handles RaffRegressButton.Click
        Try
            If TemplateList.ActiveTemplate IsNot Nothing Then
                ToolStripGroupTool1.Image = RaffRegressButton.Image
                ToolStripGroupTool1.ToolTipText = RaffRegressButton.Text
                TemplateList.ActiveTemplate.CreateLineStudy(sender, LineStudy.RaffRegress)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern, with LineStudy.SpeedLines.
    ''' </summary>
    Private Sub SpeedLineButton_Click(sender As System.Object, e As System.EventArgs) Handles SpeedLineButton.Click
        Try
            If TemplateList.ActiveTemplate IsNot Nothing Then
                ToolStripGroupTool1.Image = SpeedLineButton.Image
                ToolStripGroupTool1.ToolTipText = SpeedLineButton.Text
                TemplateList.ActiveTemplate.CreateLineStudy(sender, LineStudy.SpeedLines)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' There is no Nothing check on ActiveTemplate or CurrentForm. When either is missing, the
    ''' member access throws a NullReferenceException that the empty Catch swallows, so the click
    ''' does nothing. A current form that is not a StockChart is skipped by the TypeOf test.
    ''' </summary>
    Private Sub BreakStrongTrendToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles BreakStrongTrendToolStripMenuItem.Click
        Try
            If TypeOf (TemplateList.ActiveTemplate.CurrentForm.Form) Is StockChart Then
                Dim chart As StockChart = CType(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart)
                ' The chart style is chosen by a text command rather than a method call. The
                ' string is passed to EnterCommand as written, so its spelling must match what
                ' that method accepts.
                chart.EnterCommand(".Break-Strong-Trend")
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub HeikinashiToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles HeikinashiToolStripMenuItem.Click
        Try
            If TypeOf (TemplateList.ActiveTemplate.CurrentForm.Form) Is StockChart Then
                Dim chart As StockChart = CType(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart)
                chart.EnterCommand(".Heikin-Ashi")
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the other chart-type items; only the command string differs.
    ''' </summary>
    Private Sub CandlePsMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CandlePsMenuItem.Click
        Try
            If TypeOf (TemplateList.ActiveTemplate.CurrentForm.Form) Is StockChart Then
                Dim chart As StockChart = CType(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart)
                chart.EnterCommand(".Candle")
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub LinePSMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles LinePSMenuItem.Click
        Try
            If TypeOf (TemplateList.ActiveTemplate.CurrentForm.Form) Is StockChart Then
                Dim chart As StockChart = CType(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart)
                chart.EnterCommand(".Line")
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BarPSMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles BarPSMenuItem.Click
        Try
            If TypeOf (TemplateList.ActiveTemplate.CurrentForm.Form) Is StockChart Then
                Dim chart As StockChart = CType(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart)
                ' Same pattern, sending ".BAR".
                chart.EnterCommand(".BAR")
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OpenClosePSMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles OpenClosePSMenuItem.Click
        Try
            If TypeOf (TemplateList.ActiveTemplate.CurrentForm.Form) Is StockChart Then
                Dim chart As StockChart = CType(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart)
                chart.EnterCommand(".OPEN-CLOSE")
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RenkoMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles RenkoMenuItem.Click
        Try
            If TypeOf (TemplateList.ActiveTemplate.CurrentForm.Form) Is StockChart Then
                Dim chart As StockChart = CType(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart)
                chart.EnterCommand(".Renko")
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub KagiMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles KagiMenuItem.Click
        Try
            If TypeOf (TemplateList.ActiveTemplate.CurrentForm.Form) Is StockChart Then
                Dim chart As StockChart = CType(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart)
                chart.EnterCommand(".Kagi")
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ThreeLineBreakMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ThreeLineBreakMenuItem.Click
        Try
            If TypeOf (TemplateList.ActiveTemplate.CurrentForm.Form) Is StockChart Then
                Dim chart As StockChart = CType(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart)
                chart.EnterCommand(".3LB")
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern, sending ".CANDLE-VOL".
    ''' </summary>
    Private Sub CandleVolumeMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CandleVolumeMenuItem.Click
        Try
            If TypeOf (TemplateList.ActiveTemplate.CurrentForm.Form) Is StockChart Then
                Dim chart As StockChart = CType(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart)
                chart.EnterCommand(".CANDLE-VOL")
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub EQVolumeMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles EQVolumeMenuItem.Click
        Try
            If TypeOf (TemplateList.ActiveTemplate.CurrentForm.Form) Is StockChart Then
                Dim chart As StockChart = CType(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart)
                chart.EnterCommand(".EQ-VOL")
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub EQVolumeShadowMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles EQVolumeShadowMenuItem.Click
        Try
            If TypeOf (TemplateList.ActiveTemplate.CurrentForm.Form) Is StockChart Then
                Dim chart As StockChart = CType(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart)
                chart.EnterCommand(".EQ-VOL-SHADOW")
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub PointFigureMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PointFigureMenuItem.Click
        Try
            If TypeOf (TemplateList.ActiveTemplate.CurrentForm.Form) Is StockChart Then
                Dim chart As StockChart = CType(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart)
                ' Same pattern, sending ".P&F".
                chart.EnterCommand(".P&F")
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs on MouseDown rather than Click, so the menu opens as soon as the button is pressed. The
    ''' position is taken from the main window's edges. For example, with Right = 1600,
    ''' PanelRight.Width = 250 and Top = 0, the menu opens at x = 1600 − 250 − 210 = 1140 and y =
    ''' 200.
    ''' </summary>
    Private Sub btAddIndicator_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles btAddIndicator.MouseDown
        Try
            TemplateList.ActiveTemplate.CurrentForm.Form.ShowChartIndicatorContext(Me.Right - PanelRight.Width - 210, Me.Top + 200)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only if attached to an event some other way. It calls
    ''' RemoveToolGraph on the current form and ignores any failure.
    ''' </summary>
    Private Sub ZoomOutButton_Click(sender As System.Object, e As System.EventArgs)
        Try
            TemplateList.ActiveTemplate.CurrentForm.Form.RemoveToolGraph()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the symbol list through ShowListSymbol, with no template check and no error handling
    ''' of its own.
    ''' </summary>
    Private Sub ToolStripButton5_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton5.Click
        ShowListSymbol()
    End Sub

    ''' <summary>
    ''' One handler serves both btZoomIn and ExpandChart, so the two controls always zoom the same
    ''' way. Without an active chart, the exception is swallowed.
    ''' </summary>
    Private Sub btZoomIn_Click(sender As System.Object, e As System.EventArgs) Handles btZoomIn.Click, ExpandChart.Click
        Try
            TemplateList.ActiveTemplate.CurrentForm.Form.ZoomIn()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shared by btZoomOut and CompressChart in the same way.
    ''' </summary>
    Private Sub btZoomOut_Click(sender As System.Object, e As System.EventArgs) Handles btZoomOut.Click, CompressChart.Click
        Try
            TemplateList.ActiveTemplate.CurrentForm.Form.ZoomOut()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Calls ResetZoom on the current form; any exception, including a missing active template, is
    ''' ignored.
    ''' </summary>
    Private Sub ResetZoomButton_Click(sender As System.Object, e As System.EventArgs) Handles ResetZoomButton.Click
        Try
            TemplateList.ActiveTemplate.CurrentForm.Form.ResetZoom()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The method name does not match the control. It handles ShowIndicatorDialogButton and opens
    ''' the current form's indicator dialog.
    ''' </summary>
    Private Sub ToolStripButton28_Click(sender As System.Object, e As System.EventArgs) Handles ShowIndicatorDialogButton.Click
        Try
            TemplateList.ActiveTemplate.CurrentForm.Form.ShowIndicatorDialog()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handles ShowChartPropertiesDialogButton and opens the chart properties dialog of the current
    ''' form.
    ''' </summary>
    Private Sub ToolStripButton29_Click(sender As System.Object, e As System.EventArgs) Handles ShowChartPropertiesDialogButton.Click
        Try
            TemplateList.ActiveTemplate.CurrentForm.Form.ShowChartPropertiesDialog()
        Catch ex As Exception
        End Try
    End Sub

#Region "ReSizeScrean"

    ''' <summary>
    ''' Stores ConvertFlagOptionToSrting of the current FullScreen value and applies it with
    ''' SetGeneralConfig. Unlike the bar toggles below, it neither saves MainGeneral to the config
    ''' file nor requires FullScreen to be "N".
    ''' </summary>
    Private Sub FullScreenToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles FullScreenToolStripMenuItem.Click
        Try
            MainGeneral.FullScreen = ConvertFlagOptionToSrting(MainGeneral.FullScreen)
            SetGeneralConfig()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Changes FullScreen in the same way as the full-screen item. It then applies the result
    ''' through SetGeneralConfigProcess instead of SetGeneralConfig, and it also does not save to
    ''' the file.
    ''' </summary>
    Private Sub NormalScreenToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles NormalScreenToolStripMenuItem.Click
        Try
            MainGeneral.FullScreen = ConvertFlagOptionToSrting(MainGeneral.FullScreen)
            SetGeneralConfigProcess()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Returns while the worker is busy. Otherwise the worker's completed handler would replace
    ''' MainGeneral with the copy it loaded from disk and undo this change.
    ''' </summary>
    Private Sub ToolStripButtonNews_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonNews.Click
        Try
            If bgWorkerSetGeneralConfig.IsBusy = True Then
                Exit Sub
            End If

            ' doAboutTemplate is cleared before the settings are changed and applied.
            doAboutTemplate = False


            ' Unlike NewsBarToolStripMenuItem_Click, this button changes NewsBar without checking
            ' FullScreen.
            MainGeneral.NewsBar = ConvertFlagOptionToSrting(MainGeneral.NewsBar)
            ' Filename is set to the same path that Save writes to, so the saved object records
            ' where it came from. A later load from MainConfig.LocalConfigGeneralFile, such as the
            ' worker's, then sees this change.
            MainGeneral.Filename = MainConfig.LocalConfigGeneralFile
            MainGeneral.Save(MainConfig.LocalConfigGeneralFile)
            SetGeneralConfig()

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub BannerBarToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles BannerBarToolStripMenuItem.Click
        Try
            ' Bar toggles act only when FullScreen is exactly "N". With any other value the click
            ' is ignored, and nothing is changed or saved.
            If MainGeneral.FullScreen = "N" Then
                ' The new flag is stored, saved to the local general file, and then applied. This
                ' order means the file already holds the new value when SetGeneralConfig runs.
                MainGeneral.BannerBar = ConvertFlagOptionToSrting(MainGeneral.BannerBar)
                MainGeneral.Filename = MainConfig.LocalConfigGeneralFile
                MainGeneral.Save(MainConfig.LocalConfigGeneralFile)
                SetGeneralConfig()
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub NewsBarToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles NewsBarToolStripMenuItem.Click
        Try
            ' Same guard and save-then-apply order as the banner bar, for NewsBar.
            If MainGeneral.FullScreen = "N" Then
                MainGeneral.NewsBar = ConvertFlagOptionToSrting(MainGeneral.NewsBar)
                MainGeneral.Filename = MainConfig.LocalConfigGeneralFile
                MainGeneral.Save(MainConfig.LocalConfigGeneralFile)
                SetGeneralConfig()
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub StatusBarToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles StatusBarToolStripMenuItem.Click
        Try
            ' Same guard and order, for StatusBar.
            If MainGeneral.FullScreen = "N" Then
                MainGeneral.StatusBar = ConvertFlagOptionToSrting(MainGeneral.StatusBar)
                MainGeneral.Filename = MainConfig.LocalConfigGeneralFile
                MainGeneral.Save(MainConfig.LocalConfigGeneralFile)
                SetGeneralConfig()
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub QuickBarToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles QuickBarToolStripMenuItem.Click
        Try
            ' Same guard and order, for QuickBar.
            If MainGeneral.FullScreen = "N" Then
                MainGeneral.QuickBar = ConvertFlagOptionToSrting(MainGeneral.QuickBar)
                MainGeneral.Filename = MainConfig.LocalConfigGeneralFile
                MainGeneral.Save(MainConfig.LocalConfigGeneralFile)
                SetGeneralConfig()
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Shows the standard template window when it is hidden and hides it when it is visible, so
    ''' repeated calls switch it back and forth. If frmStandardTemplate is Nothing, the call does
    ''' nothing.
    ''' </summary>
    Private Sub ClickMenuTemplate()
        Try
            If frmStandardTemplate IsNot Nothing Then
                If Not frmStandardTemplate.Visible Then
                    ' RefreshSaveData runs only after ShowForm, so the window's data is reloaded
                    ' each time it is opened, not when it is hidden.
                    frmStandardTemplate.ShowForm()
                    frmStandardTemplate.RefreshSaveData()
                Else
                    frmStandardTemplate.HideForm()
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Sets StatePanel to Hide, starts TimerPanelTemplate, and points ObjectPanel at PanelTemplate.
    ''' All three assignments happen in one call. Errors are logged in the same format as the
    ''' settings handlers.
    ''' </summary>
    Private Sub CheckVisibleStandardTemplateOld()
        Try
            StatePanel = StatePanelEnumeration.Hide
            TimerPanelTemplate.Start()
            ObjectPanel = PanelTemplate
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
