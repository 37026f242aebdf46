''' <summary>
''' Runs a best-case parameter simulation for one simulated indicator on a background worker, then
''' writes the results to an HTML report. Execute locks the controls and starts ExecuteWorker.
''' DoWork copies Db, the numeric box value and IndSymbol into the single BestCaseSimulate instance
''' and calls SimulateBest. That instance reports progress and completion through its events, and
''' every UI change made from those handlers goes through Me.Invoke with one of the three delegate
''' types. GenerateReport builds two tables from SimulateResults, saves them under
''' Mainchart.CachePath, unlocks the controls and asks Mainchart to show the file. The caller must
''' set Db, IndSymbol and Mainchart before the form loads or runs.
''' </summary>
Public Class frmBestCase
    ''' <summary>
    ''' Delegate types used with Me.Invoke to run label updates, control reset and report display on
    ''' the form's UI thread from the simulator's event handlers.
    ''' </summary>
    Public Delegate Sub D_SetText(ByVal Text As String)
    Public Delegate Sub D_ResetControl()
    Public Delegate Sub D_DisplayReport(ByVal HTMLFilename As String)
    ''' <summary>
    ''' Handed to the simulator at the start of each run, so it must be assigned before Execute is
    ''' called.
    ''' </summary>
    Public Db As Libraries.TechnicalAnalysis.Database
    ''' <summary>
    ''' Selects the indicator class in GetIndicatorName and is also passed to the simulator, so the
    ''' report title and the simulation always refer to the same symbol.
    ''' </summary>
    Public IndSymbol As String
    ''' <summary>
    ''' Declared WithEvents so the Completed and ProgressChanged handlers below are wired. The one
    ''' instance is reused across runs, so SimulateResults and MaxValue always describe the latest
    ''' run.
    ''' </summary>
    Private WithEvents newBaseCase As New BestCaseSimulate
    ''' <summary>
    ''' Supplies the first symbol, the date range and the cache folder for the report, and displays
    ''' the finished file; GenerateReport needs it to be set.
    ''' </summary>
    Public Mainchart As StockChart

    ''' <summary>
    ''' Builds a short-lived instance of the indicator class that matches IndSymbol only to read its
    ''' Name. IndSymbol must be one of the six listed symbols, because otherwise indi is still
    ''' Nothing when Name is read.
    ''' </summary>
    Public Function GetIndicatorName() As String
        Dim o As String = ""
        Dim indi As Libraries.TechnicalAnalysis.Technical = Nothing

        Select Case IndSymbol
            Case "SIM_SMAV"
                indi = New TorneRel.Libraries.TechnicalAnalysis.TechnicalSIMSMAV
            Case "SIM_EMAV"
                indi = New TorneRel.Libraries.TechnicalAnalysis.TechnicalSIMEMAV
            Case "SIM_ESMAV"
                indi = New TorneRel.Libraries.TechnicalAnalysis.TechnicalSIMESMAV
            Case "SIM_WSMAV"
                indi = New TorneRel.Libraries.TechnicalAnalysis.TechnicalSIMWSMAV
            Case "SIM_WEMAV"
                indi = New TorneRel.Libraries.TechnicalAnalysis.TechnicalSIMWEMAV
            Case "SIM_ROP"
                indi = New TorneRel.Libraries.TechnicalAnalysis.TechnicalSIMROP
        End Select

        ' Name is copied out before Dispose, because the instance is thrown away right after.
        o = indi.Name
        indi.Dispose()
        indi = Nothing

        Return o
    End Function

    ''' <summary>
    ''' Disables the button and the period box so no second run can start while the worker is busy.
    ''' ResetControl re-enables them, either after the report is shown or after an error.
    ''' </summary>
    Public Sub Execute()
        Me.lblExecute.Visible = True
        Me.btnExecute.Enabled = False
        Me.nmMax.Enabled = False

        Me.ExecuteWorker.RunWorkerAsync()
    End Sub


    ''' <summary>
    ''' Runs on the worker thread. Long work stays off the UI thread, but any control access from
    ''' the handlers it triggers has to be marshalled.
    ''' </summary>
    Private Sub ExecuteWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ExecuteWorker.DoWork
        Dim indi As Libraries.TechnicalAnalysis.Technical = Nothing

        newBaseCase.db = Db
        ' nmMax.Maximum is set to 90 in Load, so MaxPeriods is at most 90. CInt converts the
        ' Decimal value of the box.
        newBaseCase.MaxPeriods = CInt(Me.nmMax.Value)
        newBaseCase.IndSymbol = Me.IndSymbol

        ' Progress and completion come back through the newBaseCase events; only an error is
        ' handled through the worker's own RunWorkerCompleted event.
        newBaseCase.SimulateBest()
    End Sub

    ''' <summary>
    ''' A successful run needs no handling here, because the Completed event already produced the
    ''' report. On an error the message is shown and the controls are unlocked so another run can be
    ''' tried.
    ''' </summary>
    Private Sub ExecuteWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ExecuteWorker.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            MessageBox.Show(e.Error.Message, "Best Case Simulation", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ResetControl()
        End If
    End Sub

    ''' <summary>
    ''' Updates the label through Invoke, then builds the report on the thread that raised the
    ''' event.
    ''' </summary>
    Private Sub newBaseCase_Completed() Handles newBaseCase.Completed
        Me.Invoke(New D_SetText(AddressOf SetText), "Completed")

        GenerateReport()
    End Sub

    ''' <summary>
    ''' Forwards each progress message to the label through Invoke.
    ''' </summary>
    Private Sub newBaseCase_ProgressChanged(ByVal Text As String) Handles newBaseCase.ProgressChanged
        Me.Invoke(New D_SetText(AddressOf SetText), Text)
    End Sub

    ''' <summary>
    ''' Touches a control directly, so it is only ever called through Me.Invoke.
    ''' </summary>
    Private Sub SetText(ByVal Text As String)
        Me.lblExecute.Text = Text
    End Sub

    ''' <summary>
    ''' Builds the whole page as one string. It has a header naming the indicator, the chart's first
    ''' symbol and its date range, then a table of best rows only, then a table of every row with
    ''' the best rows highlighted. The method then writes the file, resets the controls and displays
    ''' the report.
    ''' </summary>
    Private Sub GenerateReport()
        Dim sHTML As String
        Dim filename As String
        Dim i As Integer
        Dim j As Integer
        Dim bgcolor As String
        Dim indName As String

        Me.Invoke(New D_SetText(AddressOf SetText), "Generating report...")

        indName = GetIndicatorName()

        ' Symbols(0) requires the active chart to hold at least one symbol. Both dates go through
        ' CDate and print as dd/MM/yy.
        sHTML = "<HTML><HEAD><TITLE>Best Case Simulate : " & indName & "</TITLE>" & _
        "<META http-equiv=Content-Type content='text/html; charset=utf-8'>" & _
        "<STYLE type=text/css>BODY {Font(-FAMILY) : verdana, arial, sans - serif}</STYLE>" & _
        "</HEAD>" & _
        "<BODY><P><STRONG><FONT face=Tahoma color=#0000ff size=4>Best Case Simulation</FONT></STRONG></P>" & _
        "<P><FONT face=Tahoma><STRONG>Indicator :</STRONG> " & indName & "</FONT></P>" & _
        "<br><FONT face=Tahoma>" & Mainchart.ActiveChart.Symbols(0) & " ( " & CDate(Mainchart.ActiveChart.StartDate).ToString("dd/MM/yy") & " To " & CDate(Mainchart.ActiveChart.EndDate).ToString("dd/MM/yy") & " )</FONT>" & _
        "<P>"

        sHTML &= "Best Case Result<br>" & _
                                "<TABLE width='600' bgcolor='#CDCDCD' cellSpacing=1 cellPadding=1   >" & _
                                "<TBODY>" & _
                                "<TR   >" & _
                                "<TD  width='10%' bgColor=#585858 colSpan=2  >" & _
                                "<FONT face=Tahoma color=#ffffff size=2><CENTER>Parameters</CENTER></FONT>" & _
                                "</TD>" & _
                                "<TD  width='5%' bgColor=#253a72 rowSpan=2  ><FONT color=#ffffff></FONT><FONT face=Tahoma color=#ffffff size=2><CENTER>Win</CENTER></FONT></TD>" & _
                                "<TD  width='5%' bgColor=#253a72 rowSpan=2  ><FONT color=#ffffff></FONT><FONT face=Tahoma color=#ffffff size=2><CENTER>Loss</CENTER></FONT></TD>" & _
                                "<TD  width='10%' bgColor=#008000 rowSpan=2  >" & _
                                "<FONT color=#ffffff></FONT><FONT face=Tahoma color=#ffffff size=2><CENTER>Profit(%)</CENTER></FONT>" & _
                                "</TD>" & _
                                "<TD  width='10%' bgColor=#008000 rowSpan=2  ><FONT color=#ffffff></FONT><FONT face=Tahoma color=#ffffff size=2><CENTER>Avg Profit(%)</CENTER></FONT></TD>" & _
                               "<TD  width='10%' bgColor=#ff4646 rowSpan=2  >" & _
                                "<FONT color=#ffffff></FONT><FONT face=Tahoma color=#ffffff size=2><CENTER>Loss(%)</CENTER></FONT>" & _
                                "</TD>" & _
                               "<TD  width='10%' bgColor=#ff4646 rowSpan=2  ><FONT color=#ffffff></FONT><FONT face=Tahoma color=#ffffff size=2><CENTER>AvgLoss(%)</CENTER></FONT></TD>" & _
                                       "<TD  width='10%' bgColor=#585858 rowSpan=2  ><FONT color=#ffffff></FONT><FONT face=Tahoma color=#ffffff size=2><CENTER>P/L(%)</CENTER></FONT></TD>" & _
                                       "<TD  width='10%' bgColor=#585858 rowSpan=2  ><FONT color=#ffffff></FONT><FONT face=Tahoma color=#ffffff size=2><CENTER>Avg P/L(%)</CENTER></FONT></TD>" & _
                                       "<TD  width='10%' bgColor=#585858 rowSpan=2  ><FONT color=#ffffff></FONT><FONT face=Tahoma color=#ffffff size=2><CENTER>Return of Investment</CENTER></FONT></TD>" & _
                                "</TR>" & _
                                "<TR >" & _
                                "<TD  width=90 bgColor=#999999  >" & _
                                "<FONT face=Tahoma color=#ffffff size=2><CENTER>Buy Periods</CENTER></FONT>" & _
                                "</TD>" & _
                                "<TD  width=150 bgColor=#999999  >" & _
                                "<FONT face=Tahoma color=#ffffff size=2><CENTER>Sell Periods</CENTER></FONT>" & _
                                "</TD>" & _
                                "</TR>"
        ' A row counts as best when its AvgPL exactly equals MaxValue, so ties produce several
        ' rows. For example, AvgPL values 1.2, 3.5 and 3.5 with a MaxValue of 3.5 give two rows.
        ' If nothing matches, the table has only its headers.
        For i = 0 To Me.newBaseCase.SimulateResults.Count - 1
            If Me.newBaseCase.SimulateResults(i).AvgPL = Me.newBaseCase.MaxValue Then
                bgcolor = "#A6FFA6"
                ' The money columns use "#,##0.00", so 1234.5 prints as 1,234.50. AvgPL and
                ' PReturn use four decimals, so 0.12345 prints as 0.1235. Separators follow the
                ' current culture.
                sHTML &= "<TR  bgColor='" & bgcolor & "' > " & _
                                "<TD  width=100 height=22  ><center><FONT  size=3>" & Me.newBaseCase.SimulateResults(i).Params1 & "</FONT></center></TD>" & _
                                "<TD><center><FONT size=3>" & Me.newBaseCase.SimulateResults(i).Params2 & "</FONT></center></TD>" & _
                                "<TD><center><FONT size=3>" & Me.newBaseCase.SimulateResults(i).NumWin & "</FONT></center></TD>" & _
                                "<TD><center><FONT size=3>" & Me.newBaseCase.SimulateResults(i).NumLoss & "</FONT></center></TD>" & _
                                "<TD><div style='text-align:right'><FONT size=3>" & (Me.newBaseCase.SimulateResults(i).PercentProfit).ToString("#,##0.00") & "</div></FONT></TD>" & _
                                  "<TD><div style='text-align:right'><FONT size=3>" & (Me.newBaseCase.SimulateResults(i).AvgProfit).ToString("#,##0.00") & "</div></FONT></TD>" & _
                                  "<TD><div style='text-align:right'><FONT size=3>" & (Me.newBaseCase.SimulateResults(i).PercentLoss).ToString("#,##0.00") & "</div></FONT></TD>" & _
                                  "<TD><div style='text-align:right'><FONT size=3>" & (Me.newBaseCase.SimulateResults(i).AvgLoss).ToString("#,##0.00") & "</div></FONT></TD>" & _
                                   "<TD><div style='text-align:right'><FONT size=3>" & (Me.newBaseCase.SimulateResults(i).PL).ToString("#,##0.00") & "</div></FONT></TD>" & _
                                   "<TD><div style='text-align:right'><FONT size=3>" & (Me.newBaseCase.SimulateResults(i).AvgPL).ToString("#,##0.0000") & "</div></FONT></TD>" & _
                                  "<TD><div style='text-align:right'><FONT size=3>" & (Me.newBaseCase.SimulateResults(i).PReturn).ToString("#,##0.0000") & "</div></FONT></TD>" & _
                                  "</TR>"

            End If
        Next
        ' Closes the best-case table before the full listing starts.
        sHTML &= "</TABLE>"

        sHTML &= "<br><br>"

        ' Repeats the same two-row header layout, so both tables line up column for column.
        sHTML &= "All Result<br>" & _
                                "<TABLE width='600' bgcolor='#CDCDCD' cellSpacing=1 cellPadding=1   >" & _
                                "<TBODY>" & _
                                "<TR   >" & _
                                "<TD  width='10%' bgColor=#585858 colSpan=2  >" & _
                                "<FONT face=Tahoma color=#ffffff size=2><CENTER>Parameters</CENTER></FONT>" & _
                                "</TD>" & _
                                "<TD  width='5%' bgColor=#253a72 rowSpan=2  ><FONT color=#ffffff></FONT><FONT face=Tahoma color=#ffffff size=2><CENTER>Win</CENTER></FONT></TD>" & _
                                "<TD  width='5%' bgColor=#253a72 rowSpan=2  ><FONT color=#ffffff></FONT><FONT face=Tahoma color=#ffffff size=2><CENTER>Loss</CENTER></FONT></TD>" & _
                                "<TD  width='10%' bgColor=#008000 rowSpan=2  >" & _
                                "<FONT color=#ffffff></FONT><FONT face=Tahoma color=#ffffff size=2><CENTER>Profit(%)</CENTER></FONT>" & _
                                "</TD>" & _
                                "<TD  width='10%' bgColor=#008000 rowSpan=2  ><FONT color=#ffffff></FONT><FONT face=Tahoma color=#ffffff size=2><CENTER>Avg Profit(%)</CENTER></FONT></TD>" & _
                               "<TD  width='10%' bgColor=#ff4646 rowSpan=2  >" & _
                                "<FONT color=#ffffff></FONT><FONT face=Tahoma color=#ffffff size=2><CENTER>Loss(%)</CENTER></FONT>" & _
                                "</TD>" & _
                               "<TD  width='10%' bgColor=#ff4646 rowSpan=2  ><FONT color=#ffffff></FONT><FONT face=Tahoma color=#ffffff size=2><CENTER>AvgLoss(%)</CENTER></FONT></TD>" & _
                                       "<TD  width='10%' bgColor=#585858 rowSpan=2  ><FONT color=#ffffff></FONT><FONT face=Tahoma color=#ffffff size=2><CENTER>P/L(%)</CENTER></FONT></TD>" & _
                                       "<TD  width='10%' bgColor=#585858 rowSpan=2  ><FONT color=#ffffff></FONT><FONT face=Tahoma color=#ffffff size=2><CENTER>Avg P/L(%)</CENTER></FONT></TD>" & _
                                       "<TD  width='10%' bgColor=#585858 rowSpan=2  ><FONT color=#ffffff></FONT><FONT face=Tahoma color=#ffffff size=2><CENTER>Return of Investment</CENTER></FONT></TD>" & _
                                "</TR>" & _
                                "<TR >" & _
                                "<TD  width=90 bgColor=#999999  >" & _
                                "<FONT face=Tahoma color=#ffffff size=2><CENTER>Buy Periods</CENTER></FONT>" & _
                                "</TD>" & _
                                "<TD  width=150 bgColor=#999999  >" & _
                                "<FONT face=Tahoma color=#ffffff size=2><CENTER>Sell Periods</CENTER></FONT>" & _
                                "</TD>" & _
                                "</TR>"
        ' Lists every result in simulator order. The same equality test as above decides the
        ' highlight colour, so the highlighted rows here always match the rows in the best-case
        ' table.
        For j = 0 To Me.newBaseCase.SimulateResults.Count - 1
            If Me.newBaseCase.SimulateResults(j).AvgPL = Me.newBaseCase.MaxValue Then
                bgcolor = "#A6FFA6"
            Else
                bgcolor = "white"
            End If
            ' Uses font size 2 instead of 3, keeping the full listing smaller than the best-case
            ' rows.
            sHTML &= "<TR  bgColor='" & bgcolor & "' > " & _
                            "<TD  width=100 height=22  ><center><FONT  size=2>" & Me.newBaseCase.SimulateResults(j).Params1 & "</FONT></center></TD>" & _
                            "<TD><center><FONT size=2>" & Me.newBaseCase.SimulateResults(j).Params2 & "</FONT></center></TD>" & _
                            "<TD><center><FONT size=2>" & Me.newBaseCase.SimulateResults(j).NumWin & "</FONT></center></TD>" & _
                            "<TD><center><FONT size=2>" & Me.newBaseCase.SimulateResults(j).NumLoss & "</FONT></center></TD>" & _
                            "<TD><div style='text-align:right'><FONT size=2>" & (Me.newBaseCase.SimulateResults(j).PercentProfit).ToString("#,##0.00") & "</div></FONT></TD>" & _
                              "<TD><div style='text-align:right'><FONT size=2>" & (Me.newBaseCase.SimulateResults(j).AvgProfit).ToString("#,##0.00") & "</div></FONT></TD>" & _
                              "<TD><div style='text-align:right'><FONT size=2>" & (Me.newBaseCase.SimulateResults(j).PercentLoss).ToString("#,##0.00") & "</div></FONT></TD>" & _
                              "<TD><div style='text-align:right'><FONT size=2>" & (Me.newBaseCase.SimulateResults(j).AvgLoss).ToString("#,##0.00") & "</div></FONT></TD>" & _
                               "<TD><div style='text-align:right'><FONT size=2>" & (Me.newBaseCase.SimulateResults(j).PL).ToString("#,##0.00") & "</div></FONT></TD>" & _
                               "<TD><div style='text-align:right'><FONT size=2>" & (Me.newBaseCase.SimulateResults(j).AvgPL).ToString("#,##0.0000") & "</div></FONT></TD>" & _
                              "<TD><div style='text-align:right'><FONT size=2>" & (Me.newBaseCase.SimulateResults(j).PReturn).ToString("#,##0.0000") & "</div></FONT></TD>" & _
                              "</TR>"
        Next



        ' Closes the second table and the paragraph, body and html elements opened in the header
        ' string.
        sHTML &= "</TABLE>" & _
                  "</P></BODY></HTML>"

        ' The fixed name is appended directly to CachePath, so that path must already end with a
        ' separator. Each run replaces the previous report.
        filename = Mainchart.CachePath & "BestCase.html"

        ' Passing False overwrites any existing file. This overload writes UTF-8, which matches
        ' the charset declared in the page's META tag.
        My.Computer.FileSystem.WriteAllText(filename, sHTML, False)

        ' Both calls go through Invoke because this code runs on the thread that raised Completed.
        ' The controls are unlocked before the report is shown.
        Me.Invoke(New D_ResetControl(AddressOf ResetControl))
        Me.Invoke(New D_DisplayReport(AddressOf DisplayReport), filename)

    End Sub

    ''' <summary>
    ''' Hands the saved file path to the chart, which decides how to show it.
    ''' </summary>
    Private Sub DisplayReport(ByVal HTMLFilename As String)
        Mainchart.DisplayBaseCaseReport(HTMLFilename)
    End Sub

    ''' <summary>
    ''' Reverses what Execute changed. "Done." is set while the label is hidden, so it is what
    ''' appears when Execute shows the label again, until the first progress message replaces it.
    ''' </summary>
    Private Sub ResetControl()
        Me.lblExecute.Text = "Done."
        Me.lblExecute.Visible = False
        Me.nmMax.Enabled = True
        Me.btnExecute.Enabled = True
    End Sub

    ''' <summary>
    ''' The limit 90 appears both as the control maximum and in the label text, so the two must be
    ''' changed together. lblIndName calls GetIndicatorName, so IndSymbol must be set before the
    ''' form is shown.
    ''' </summary>
    Private Sub frmBestCase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.nmMax.Maximum = 90
        Me.lblIndName.Text = GetIndicatorName()
        Me.Label1.Text = "(Maximum " & 90 & ")"
    End Sub

    ''' <summary>
    ''' The button is the only entry point here that starts a run.
    ''' </summary>
    Private Sub btnExecute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExecute.Click
        Execute()
    End Sub


End Class
