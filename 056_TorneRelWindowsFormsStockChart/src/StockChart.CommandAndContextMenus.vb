' Turns text typed into the symbol box and clicks on the chart's command and context menus into
' actions on the active chart. EnterCommand is the entry point for typed text: debug switches
' return at once, dot-prefixed and most numeric entries go straight to LoadSymbol, a
' "name.command" entry can raise LoadProfile or SaveProfile, and anything else is added to the
' symbol list before the symbol at DataIndex is loaded. The menu handlers hand off to helpers in
' the rest of the class, and each non-empty handler catches exceptions and writes them to the
' error log instead of letting them reach the UI. The indicator-removal handlers walk the
' indicator collection from the end, so removing one does not shift the indexes still to be
' visited. They also set the userRemovingIndicator and FlagRemovepanel fields around their
' RemoveIndicator calls.
Imports System.ComponentModel
Imports AxSTOCKCHARTXLib
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Libraries.Serialization.Graph
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.TechnicalAnalysis

Partial Public Class StockChart
 Inherits UserControl

#Region "Events"

#End Region

#Region "Constant"

#End Region

#Region "Varriable Declaration"

#End Region

#Region "Main Chart"

 Public Sub EnterCommand(ByVal strCommand As String, Optional ByVal bIsAction As Boolean = False)
   ' Becomes True only when the trimmed command equals 24 and bIsAction is False. It blocks the
   ' numeric shortcut below, so a typed " 24" goes on to AddSymbol. The same value passed as an
   ' action still goes straight to LoadSymbol.
   Dim bForceLoad As Boolean = False

   Try
     '********************
     ' Debugging
     If LCase(strCommand) = "!debug!" Then
       Debugging = True
       ApplyDebugging()
       Exit Sub
     End If

     If LCase(strCommand) = "!nodebug!" Then
       Debugging = False
       ApplyDebugging()
       Exit Sub
     End If

     If Not strCommand.Trim = "" Then
       If IsNumeric(strCommand.Trim) Then
         ' The trimmed string is compared with the integer 24 through VB's implicit conversion.
         ' The IsNumeric check just above keeps that conversion from throwing on non-numeric text.
         If strCommand.Trim = 24 Then
           If Not bIsAction Then
             bForceLoad = True
           End If
         End If
       End If
     End If

     ' Add Symbol to Chart
     If strCommand <> cmbSymbol.Tag AndAlso strCommand <> "ENTER SYMBOL" Then
       ' This block runs only when the text differs from the symbol kept in cmbSymbol.Tag and is
       ' not the "ENTER SYMBOL" prompt, so re-entering the current symbol does nothing.
       Dim arrCommand() As String
       Dim strReturn As String

       ' Empty input is ignored when the chart has at most one symbol. With two or more symbols,
       ' the empty string goes on to AddSymbol.
       If strCommand = "" AndAlso ActiveChart.Symbols.Count <= 1 Then Exit Sub

       ' A leading dot marks a command such as ".REFRESH", the same form the refresh menu items
       ' send. It is passed to LoadSymbol unchanged.
       If Mid(strCommand, 1, 1) = "." Then
         LoadSymbol(strCommand, False, "", "", bIsAction)
         Exit Sub
       End If

       If IsNumeric(strCommand) AndAlso Not bForceLoad Then
         LoadSymbol(strCommand, False, "", "", bIsAction)
         Exit Sub
       End If

       ' Base on the command entered it will load different profiles.
       If InStr(strCommand, ".", CompareMethod.Text) > 0 Then

         ' Only the second piece is looked up. For example, "ABC.XYZ" splits into "ABC" and "XYZ",
         ' and CommandList is asked for ".XYZ". Any third piece is ignored.
         arrCommand = strCommand.Split(".")

         strReturn = CommandList.GetCommand("." & UCase(arrCommand(1)))

         Select Case strReturn
           Case SYS_LOAD_PROFILE, SYS_SAVE_PROFILE
             ' Load another profile to add symbol to the list
             If arrCommand(0) <> "" Then
               ' The profile load or save is left to whoever handles the event. Afterwards the
               ' combo text is reset to the active symbol, so the typed command does not stay in
               ' the box.
               If strReturn = SYS_LOAD_PROFILE Then
                 RaiseEvent LoadProfile(arrCommand(0))
               Else
                 RaiseEvent SaveProfile(arrCommand(0))
               End If

               cmbSymbol.Text = ActiveChart.ActiveSymbol
               Exit Sub
             End If

         End Select

       End If

       ' Text whose suffix is not a profile command, including dotted text, is added as a symbol
       ' as it stands.
       AddSymbol(strCommand)

       ' This bound check keeps Symbols.Item from being called with an index past the end of the
       ' list.
       If ActiveChart.DataIndex <= ActiveChart.Symbols.Count - 1 Then
         LoadSymbol(ActiveChart.Symbols.Item(ActiveChart.DataIndex), False, "", "", bIsAction)
       End If
     End If

   Catch ex As Exception
     ' The log entry combines the declaring type, the method signature, the exception message and
     ' the line returned by GetErrorLineNumber. Every handler below uses the same pattern.
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try

 End Sub

#End Region

#Region "Main Chart Remove Indicator"

 Private Sub RemoveOverlaysToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveOverlaysToolStripMenuItem.Click
   Try
     ' Forwards to the overlay remover with a null sender, so the menu item and the RemoveOverlay
     ' button share one code path.
     RemoveOverlay_Click(Nothing, New EventArgs())
   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try
 End Sub

 Private Sub RemoveOverlay_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveOverlay.Click
   Try

     ' The loop runs backwards because RemoveIndicator shrinks the collection. Walking forwards
     ' would skip the indicator that slides into a removed slot.
     For intLp As Integer = ActiveChart.Indicators.Count - 1 To 0 Step -1
       ' The panel is judged from the indicator's first series only. Indicators whose first series
       ' sits on another panel are left alone.
       If Not ActiveChart.Indicators(intLp).Series(0).Panel.Index = ActiveChart.ActivePanelIndex Then Continue For
       ' Only indicators whose Technical settings allow the default or the active panel count as
       ' overlays. Indicators kept in their own panel are skipped.
       If Not CType(ActiveChart.Indicators(intLp).ObjProperty, Technical).CreateOnDefaultPanel AndAlso Not CType(ActiveChart.Indicators(intLp).ObjProperty, Technical).CreateOnActivePanel Then Continue For
       ' The flag is True only while this one RemoveIndicator call runs, and it is cleared right
       ' after.
       userRemovingIndicator = True
       'remove overlay curve from active panel
       RemoveIndicator(intLp)
       userRemovingIndicator = False

       ' RecycleIndicator runs after each removal inside the loop, not once at the end.
       RecycleIndicator()
     Next

   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try
 End Sub

 Private Sub RemoveLastIndicatorToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
   Try
     RemoveLastIndicator()
   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try
 End Sub

 Private Sub RemoveAllIndicatorsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
   Try
     RemoveAllIndicator()
   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try
 End Sub

 Private Sub ContextChart_RemoveAllIndicators_Click(ByVal sender As Object, ByVal e As EventArgs)
   Try
     ' Panel 0 has its own removal path, which clears every indicator on the chart rather than
     ' scanning by panel.
     If ActiveChart.ActivePanel.Index = 0 Then
       RemoveAllIndicator()
       Exit Sub
     End If

     ' The flag is cleared before the scan. If it reads True when a matching indicator is reached,
     ' the scan stops at once.
     FlagRemovepanel = False
     Dim bDone As Boolean = False

     ' The backward pass repeats until it reaches index 0, the flag stops it, or no indicators
     ' remain. For example, with 3 indicators where indexes 2 and 0 are on the active panel, the
     ' pass removes 2, skips 1, removes 0 and finishes.
     While Not bDone
       If ActiveChart.Indicators.Count > 0 Then
         For intLp As Integer = ActiveChart.Indicators.Count - 1 To 0 Step -1
           If ActiveChart.Indicators(intLp).Series(0).Panel.Index = ActiveChart.ActivePanelIndex Then
             If FlagRemovepanel Then
               bDone = True
               Exit For
             End If
             RemoveIndicator(intLp)
           End If
           If intLp = 0 Then
             bDone = True
           End If
         Next
       Else
         bDone = True
       End If
     End While

     RecycleIndicator()

   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   Finally
     ' Finally clears the flag even when a removal throws, so later removals do not start with a
     ' stale True.
     FlagRemovepanel = False
   End Try
 End Sub

#End Region

 Private Sub CreateLogging(ByVal Detail As String)
   Try
     ' The Logging event is raised only while AllowLogging is set. Otherwise the detail text is
     ' dropped.
     If AllowLogging Then
       RaiseEvent Logging(Detail)
     End If
   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try

 End Sub

#Region "Line Study Refresh Size"

 Private Sub ContextTool_Remove_Click(ByVal sender As Object, ByVal e As EventArgs)
   Try
     RemoveTool()
   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try
 End Sub

 Private Sub ContextTool_Size_Medium_Click(ByVal sender As Object, ByVal e As EventArgs)
   Try
     ' Each size handler calls ResetToolSizeContext before applying its weight. Only the enum
     ' value differs between the four size handlers.
     ResetToolSizeContext()
     RefreshToolSize(Tool.ToolLineWeight.Medium)
   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try
 End Sub

 Private Sub RefreshToolSize(ByVal ToolSize As Tool.ToolLineWeight)
   Try
     ' With no selected line study the click has no effect.
     If ActiveChart.ActiveTool IsNot Nothing Then
       ActiveChart.ActiveTool.LineWeight = ToolSize
       ' The new weight is set before RedrawLineStudy, so the redraw uses it.
       RedrawLineStudy(ActiveChart.ActiveTool, True)
     End If
   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try
 End Sub

 Private Sub ContextTool_Size_Thick_Click(ByVal sender As Object, ByVal e As EventArgs)
   Try
     ResetToolSizeContext()
     RefreshToolSize(Tool.ToolLineWeight.Thick)
   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try
 End Sub

 Private Sub ContextTool_Size_Thin_Click(ByVal sender As Object, ByVal e As EventArgs)
   Try
     ResetToolSizeContext()
     RefreshToolSize(Tool.ToolLineWeight.Thin)
   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try
 End Sub

 Private Sub ContextTool_Size_VeryThick_Click(ByVal sender As Object, ByVal e As EventArgs)
   Try
     ResetToolSizeContext()
     RefreshToolSize(Tool.ToolLineWeight.VeryThick)
   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try
 End Sub

 Private Sub FibonacciOptionsToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs)
   Try
     ShowFibonacciRetOption()
   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try
 End Sub

 Private Sub ContextTool_Parallel_Click(ByVal sender As Object, ByVal e As EventArgs)
   Try
     If ActiveChart IsNot Nothing AndAlso ActiveChart.ActiveTool IsNot Nothing Then
       ' The chart's current record is moved to the tool's start record before drawing. The Y
       ' argument is the pixel of the tool's start value shifted by 10, so the parallel line
       ' starts 10 pixels away from the original.
       ActiveChart.CurrentRecord = ActiveChart.ActiveTool.StartRecord
       DrawParellelLine(AxStockChartX1.GetYPixel(ActiveChart.ActiveTool.StartValue) + 10)
     End If
   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try
 End Sub

#End Region

#Region "Show Popup Menu: Back Color"

 Private Sub ColorToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs)
   Try
     ' The preview form reference is cleared before each copy. The flag passed to CopyChart is
     ' False for the colour item and True for the black-and-white item.
     frmChartPrintPreview = Nothing
     CopyChart(False)
   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try
 End Sub

 Private Sub BlackWhiteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
   Try
     frmChartPrintPreview = Nothing
     CopyChart(True)
   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try
 End Sub

#End Region

#Region "Show Popup Menu: Refresh"

 Private Sub RefreshActiveDataToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
   Try
     ' ".REFRESH" is sent straight to LoadSymbol, the same path EnterCommand takes for
     ' dot-prefixed input.
     LoadSymbol(".REFRESH", False, "", "", False)
   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try
 End Sub

#End Region

#Region "Show Popup Menu: Export Files"

 Private Sub PictureToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
   Try
     ExportChart(FileTypes.PictureFile)
   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try
 End Sub

#End Region

#Region "Show Popup Menu: Function Dialog"

 Private Sub FunctionToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
   Try
     ' MousePosition gives screen coordinates, so the function menu opens at the cursor wherever
     ' the click came from.
     ShowFunctionContext(MousePosition.X, MousePosition.Y)
   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try
 End Sub

#End Region

#Region "Show Popup Menu: Clear History"

 Private Sub ClearAllHistoryToolStripMenuItem_Click_1(ByVal sender As Object, ByVal e As EventArgs)
   Try
     ' Sends the ".REFRESH-ALL" command through LoadSymbol, alongside the plain ".REFRESH" item.
     LoadSymbol(".REFRESH-ALL", False, "", "", False)
   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try
 End Sub

#End Region

#Region "Show Popup Menu: Escilication"

 Private Sub EscliToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
   Try
     ' Starts an ellipse line study on the chart.
     CreateLineStudy(LineStudy.Ellipse)
   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try
 End Sub

#End Region

#Region "Show Data Data"

 Private Sub ShowDataToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
   Try
     ShowData()
   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try
 End Sub

#End Region

#Region "Save chart to clipboard"

 Private Sub ImageWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
   Try
     ' DoWork runs on a worker thread, so Invoke moves the clipboard save onto the control's UI
     ' thread, where the chart control lives. The worker waits until the save returns, and
     ' e.Argument is passed through unchanged.
     Me.Invoke(New SaveChartToClibboardHandler(AddressOf SaveChartToClibboard), AxStockChartX1, e.Argument)
   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try
 End Sub

#End Region

#Region "Simulate Trading"

#End Region

 Private Sub ContextChart_SimulateAnalysis_Click(ByVal sender As Object, ByVal e As EventArgs)
   Try
     ' Any open simulation panel is closed before a new one is made, so this control keeps at most
     ' one open.
     If frmSimulateAnalysis IsNot Nothing Then
       frmSimulateAnalysis.Close()
     End If
     frmSimulateAnalysis = New frmSimulatePanel
     ' MainChart must be set before RefreshSimulateIndicator, which runs against this chart.
     frmSimulateAnalysis.MainChart = Me
     frmSimulateAnalysis.RefreshSimulateIndicator()
     frmSimulateAnalysis.Show()
   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try

 End Sub

#Region "Stock Chart - High Frequency Streaming Quotes"

#Region "Variable"

#End Region

#Region "Highlight Line"
#End Region

#Region "Chart"

#End Region

#Region "Main Image"

 Private Sub ContextChart_DataWindow_Click(sender As Object, e As EventArgs) Handles ContextChart_DataWindow.Click
   Try
     ' Opens the same data view as the Show Data menu item.
     ShowData()
   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try
 End Sub

#End Region

#End Region

#Region "Export/Printing"

 Private Sub ExcelToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExcelToolStripMenuItem.Click
   Try
     ' The Excel and text export items differ only in the FileTypes value passed to ExportChart.
     ExportChart(FileTypes.ExcelFile)
   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try
 End Sub

 Private Sub TextFileToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TextFileToolStripMenuItem.Click
   Try
     ExportChart(FileTypes.TextFile)
   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try
 End Sub

#End Region

#Region "Point & Figure"
 Private Sub PointFigureOptionsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PointFigureOptionsToolStripMenuItem.Click
 End Sub
#End Region

#Region "SetChartToBWMode"
 Private Sub SetChartToBWModeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SetChartToBWModeToolStripMenuItem.Click
   Try
     ' Calls SetChartToBWMode with False.
     SetChartToBWMode(False)
   Catch ex As Exception
     AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
   End Try
 End Sub
#End Region

#Region "Ploting"

#End Region

#Region "Streaming"

#End Region

#Region "Line Study"

#End Region

#Region "Offline Mode"


#End Region

End Class
