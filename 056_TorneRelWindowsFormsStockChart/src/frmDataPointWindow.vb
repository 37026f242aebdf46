' Shows a small window that lists, for the chart's current record, the bar's date, its High, Low,
' Open and Close values, and the values of indicator series grouped by chart panel. The caller
' sets MainChart and calls RefreshPanel whenever the current record changes. RefreshPanel
' invalidates the picture box, and its Paint handler then reads everything straight from MainChart
' and draws it. The two fonts are shared by every paint and disposed with the form, and a check
' box keeps the window on top.
Imports TorneRel.Libraries.TechnicalAnalysis

Public Class frmDataPointWindow

#Region "Object Variables"
    Private _MainChart As StockChart 'This variable is used to pass the StockChart

#End Region

#Region "Properties"
    Public Property MainChart() As StockChart
        Get
            Return _MainChart
        End Get
        Set(ByVal value As StockChart)
            _MainChart = value
        End Set
    End Property
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Both fonts reuse the form font's family at 8 points and live until the Disposed handler
    ''' releases them.
    ''' </summary>
    Private fontDisplay As New Font(Me.Font.Name, 8, FontStyle.Regular)
    Private fontTitle As New Font(Me.Font.Name, 8, FontStyle.Bold)

    ''' <summary>
    ''' Only requests a repaint; the values are read again from MainChart when pbDataView_Paint
    ''' runs.
    ''' </summary>
    Public Sub RefreshPanel()
        pbDataView.Invalidate()
    End Sub

#End Region

#Region "Events"

    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
    End Sub
    Private Sub pbDataView_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbDataView.Paint

        Dim g As Graphics = e.Graphics
        Dim y As Single
        Dim rs As Recordset
        Dim strDisplay As String = ""
        Dim strField As String = ""
        Dim strValue As String
        Dim szText As SizeF
        Dim spanY As Single = 2
        ' Row spacing comes from the height of "X" in the form font, not fontDisplay; row k, with
        ' the title as row 0, is drawn at spanY plus k times that height.
        Dim szX As SizeF = g.MeasureString("X", Me.Font)
        Dim PointY As Integer = 0
        Dim strSymbol As String = ""
        Dim ColWidth As Single
        Dim ColLineY As Single

        strValue = ""

        ' Runs before the Try, so if MainChart or its first data set is Nothing, the exception
        ' leaves the handler instead of being drawn as a red message.
        rs = MainChart.ActiveChart.Data(0).GetRecordSet
        y = 0
        ColWidth = 0
        ColLineY = 0

        Try
            If Not MainChart.AxStockChartX1 Is Nothing Then
                With MainChart.AxStockChartX1
                    If .SeriesCount > 0 Then
                        ' The current record is used minus one to index the Date items, but
                        ' unchanged when passed to GetValue below.
                        strDisplay = String.Format("{0}", rs.GetField("Date").Items(.GetCurrentRecord() - 1))
                        ' Intraday and minute bars also show the time; other periods show only
                        ' day, month and two-digit year.
                        If MainChart.ActiveChart.PeriodType = Chart.Period.Intraday OrElse MainChart.ActiveChart.PeriodType = Chart.Period.Minute Then
                            strDisplay = Format(CDate(strDisplay), "dd/MM/yy HH:mm:ss")
                        Else
                            strDisplay = Format(CDate(strDisplay), "dd/MM/yy")
                        End If
                        strDisplay = String.Format("{0}-{1}", MainChart.ActiveChart.Symbols(0), strDisplay)
                        szText = g.MeasureString(strDisplay, Me.Font)
                        If szText.Width > ColWidth Then ColWidth = szText.Width + 1
                        g.DrawString(strDisplay, fontTitle, Brushes.Black, 2, spanY)

                        ' Four price rows in fixed order; with row height h they land at 2+h
                        ' through 2+4h, leaving ColLineY at 4 and y at 2+5h, the bottom of the
                        ' Close row.
                        For iValue As Integer = 0 To 3
                            Select Case iValue
                                Case 0 'High
                                    strField = String.Format("{0}.High", MainChart.ActiveChart.Symbols(0))
                                Case 1 'Low
                                    strField = String.Format("{0}.Low", MainChart.ActiveChart.Symbols(0))
                                Case 2 'Open
                                    strField = String.Format("{0}.Open", MainChart.ActiveChart.Symbols(0))
                                Case 3 'Close
                                    strField = String.Format("{0}.Close", MainChart.ActiveChart.Symbols(0))
                            End Select

                            ' Uses the series' own decimal places and always shows a leading digit
                            ' before the decimal point.
                            strValue = FormatNumber(.GetValue(strField, .GetCurrentRecord), .SeriesDecimalPlaces(strField), TriState.True, TriState.UseDefault, TriState.UseDefault)
                            PointY = strField.IndexOf(".")
                            If PointY <> -1 Then
                                If strField.IndexOf("@") <> -1 Then
                                    strField = strField.Substring(PointY)
                                Else
                                    strField = strField.Substring(PointY + 1)
                                End If
                            End If
                            If strValue = Technical.NULL_VALUE Then
                                strDisplay = String.Format("{0}=n/a", strField)
                            Else
                                strDisplay = String.Format("{0}={1}", strField, strValue)
                            End If
                            szText = g.MeasureString(strDisplay, Me.Font)
                            If szText.Width > ColWidth Then ColWidth = szText.Width + 1

                            g.DrawString(strDisplay, fontDisplay, Brushes.Blue, 2, spanY + szX.Height * (iValue + 1))
                            y = spanY + szX.Height * (iValue + 2)
                            ColLineY = iValue + 1
                        Next

                        For p As Integer = 0 To MainChart.ActiveChart.Panels.Count - 1
                            For n As Integer = 0 To MainChart.ActiveChart.Indicators.Count - 1
                                For s As Integer = 0 To MainChart.ActiveChart.Indicators(n).Series.Count - 1
                                    ' An ordinary series is drawn on the pass for its own panel. A
                                    ' buy/sell series is drawn only on the pass for panel 0, and
                                    ' only when its indicator's Technical object has Simulation
                                    ' set. Because OrElse short-circuits, the CType is reached
                                    ' only for buy/sell series at p = 0.
                                    If MainChart.ActiveChart.Indicators(n).Series(s).Panel Is MainChart.ActiveChart.Panels(p) AndAlso Not MainChart.ActiveChart.Indicators(n).Series(s).IsBuySell Then

                                    ElseIf Not MainChart.ActiveChart.Indicators(n).Series(s).IsBuySell OrElse p <> 0 OrElse Not CType(MainChart.ActiveChart.Indicators(n).ObjProperty, Technical).Simulation Then
                                        Continue For
                                    End If

                                    strField = MainChart.ActiveChart.Indicators(n).Series(s).Name
                                    strValue = FormatNumber(.GetValue(strField, .GetCurrentRecord), .SeriesDecimalPlaces(strField), TriState.True, TriState.UseDefault, TriState.UseDefault)
                                    PointY = strField.IndexOf(".")
                                    If PointY <> -1 Then
                                        If strField.IndexOf("@") <> -1 Then
                                            strField = strField.Substring(PointY)
                                        Else
                                            strField = strField.Substring(PointY + 1)
                                        End If
                                    End If
                                    If strValue = Technical.NULL_VALUE Then
                                        strDisplay = String.Format("{0}=n/a", strField)
                                    Else
                                        strDisplay = String.Format("{0}={1}", strField, strValue)
                                    End If
                                    szText = g.MeasureString(strDisplay, Me.Font)
                                    If szText.Width > ColWidth Then ColWidth = szText.Width + 1

                                    ' ColLineY carries on from the price rows, so indicator rows
                                    ' follow without gaps across panels, and y keeps tracking the
                                    ' bottom of the last drawn row.
                                    g.DrawString(strDisplay, fontDisplay, Brushes.Blue, 2, spanY + szX.Height * (ColLineY + 1))
                                    y = spanY + szX.Height * (ColLineY + 2)
                                    ColLineY += 1
                                Next
                            Next
                            ' Separator after each panel's rows; it does not advance ColLineY, so
                            ' a panel that adds no rows draws its line at the same height as the
                            ' previous one.
                            g.DrawLine(Pens.Blue, 1, spanY + szX.Height * (ColLineY + 1), Me.Width - 1, spanY + szX.Height * (ColLineY + 1))
                        Next
                        g.DrawLine(Pens.Blue, 1, spanY + szX.Height * (ColLineY + 1), Me.Width - 1, spanY + szX.Height * (ColLineY + 1))
                        ' Sizes the picture box to the bottom of the last row and to the form's
                        ' width, so its height follows the number of listed series.
                        pbDataView.Height = CInt(y)
                        pbDataView.Width = Me.Width
                    End If
                End With
            End If
        Catch ex As Exception
            ' Any failure inside the Try is shown as red text at the title position instead of
            ' propagating.
            g.DrawString(ex.Message, fontDisplay, Brushes.Red, 2, spanY)
        End Try
    End Sub

    Private Sub chkAlwayTop_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAlwayTop.CheckedChanged
        Me.TopMost = chkAlwayTop.Checked
    End Sub
    Private Sub frmDataPointWindow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Setting Checked raises CheckedChanged, which writes the same TopMost value back.
        chkAlwayTop.Checked = Me.TopMost
    End Sub
    Private Sub frmDataPointWindow_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        fontDisplay.Dispose()
        fontTitle.Dispose()
    End Sub
#End Region
End Class
