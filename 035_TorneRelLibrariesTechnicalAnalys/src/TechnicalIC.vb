' Runs a user-written trading script for the current symbol and turns its text output into chart
' line series and result fields. Calculate sends the formula to the TS_OUTPUT engine, reads the
' first output line as semicolon-separated column names and each later line as a comma-separated
' row for one record, and builds one Field for each plain column name. Names starting with "@"
' restyle series instead of producing data. BUY_SIGNAL and SELL_SIGNAL columns store the Close
' price where the script fires and are trimmed so the two kinds alternate. The firstStep flag and
' the CalculateFields cache carry series and fields between calls, so partial recalculations touch
' only the newest record.
Imports System.math
Imports System.Drawing
Imports System.Xml.Serialization
Imports TradeScriptLib


Public Class TechnicalIC
    Inherits Technical

    ''' <summary>
    ''' Used as both Name and Symbol by the constructor, but Calculate overwrites Name with
    ''' strBIName.
    ''' </summary>
    Public Const IB_STRING As String = "IC"

    ''' <summary>
    ''' Script engine whose GetScriptOutput returns the CRLF-separated text that Calculate parses;
    ''' WithEvents lets this class handle its events.
    ''' </summary>
    Public WithEvents TS_OUTPUT As ScriptOutput
    ''' <summary>
    ''' The indicator is never placed on a panel automatically, shows four decimals, and advertises
    ''' simulation and alert support from the start.
    ''' </summary>
    Public Sub New()
        Name = IB_STRING
        Symbol = IB_STRING
        Group = GroupTypes.Simulate
        Source = SourceTypes.Symbol
        SourceName = "{0}"
        CreateOnDefaultPanel = False
        CreateOnActivePanel = False
        DecimalPlaces = 4

        Description = "Custom Indicator. Create BuySell Signale for Simulate Analysis or Back Test."
        SupportSimulation = True
        SupportAlert = True
    End Sub

    ''' <summary>
    ''' Rebuilds Result from scratch on every call, reusing cached fields only in partial mode;
    ''' every exception is swallowed, so a failed pass simply leaves firstStep unset.
    ''' </summary>
    Public Overrides Sub Calculate()
        MyBase.Calculate()
        Dim Db As Database = Me.Db
        Dim rs As Recordset = Me.rs
        Dim intRecordCount As Integer
        Dim udtClose As Field = rs.GetField("Close")
        Dim strIndicatorDisplayName As String
        Dim strTechOutputCode As String = ""
        Dim firstField As Boolean = False
        Name = strBIName
        Dim vstrLine() As String = Nothing
        strIndicatorDisplayName = ""
        Dim udtField As Field = Nothing
        Dim udtSignalFields As Field = Nothing
        Dim udtRecordset As Recordset = New Recordset
        ' The previous result is disposed before anything is recomputed; a new recordset is
        ' assigned only when the Try block reaches its end or the early exit.
        If Result IsNot Nothing Then Result.Dispose()
        Dim dblValue As Double
        Dim i As Integer
        Dim intFirstRecord As Integer
        Try

            ' An empty formula is replaced by a one-statement script so the engine always receives
            ' something to run.
            If strBIFormular = "" Then
                strTechOutputCode = TS_OUTPUT.GetScriptOutput("SET NO = 0")
            Else
                strTechOutputCode = TS_OUTPUT.GetScriptOutput(strBIFormular)
            End If
            intFirstRecord = 0
            If strTechOutputCode <> "" Then
                Dim vstrLines() As String = Split(strTechOutputCode, vbCrLf, , CompareMethod.Text)
                Dim dataArr As Boolean = False
                ' Header entries 0 to 5 are leading columns that never become series, and header
                ' entry k names column k of every comma-split data row.
                vstrLine = vstrLines(0).Split(";"c)

                ' With nothing past the sixth entry, one unnamed placeholder series and a "NONE"
                ' field sized to the record count are published. This exits before firstStep is
                ' set, so the next call rebuilds the series again.
                If vstrLine.Length <= 6 Then
                    Dim lsColor As String = "#F0EDC8"
                    Dim sName As String = strIndicatorDisplayName
                    Dim udtLS As New LineSerie(sName, ColorTranslator.FromHtml(lsColor))
                    LineSeries.Clear()
                    LineSeries.Add(udtLS)
                    intRecordCount = db.GetRecordCount
                    udtField = New Field("NONE", intRecordCount)
                    udtRecordset.AddField(udtField)
                    Me.Result = udtRecordset
                    Exit Sub
                End If
                ' Series are created only on the first completed pass; later passes keep them and
                ' their styles while still recomputing every field.
                If Not firstStep Then LineSeries.Clear()
                For intIndiVar = 6 To vstrLine.Length - 1

                    ' The quote-stripped name is also the key into CalculateFields, so it must
                    ' match from one call to the next for partial mode to find its field.
                    strIndicatorDisplayName = Replace(vstrLine(intIndiVar), """", "")
                    ' Names starting with "@" never produce data; only the @LINE[n][KEY:VALUE]
                    ' form is acted on, and any other directive is ignored.
                    If Left(strIndicatorDisplayName, 1) = "@" Then
                        If InStr(strIndicatorDisplayName, "@LINE", CompareMethod.Text) > 0 AndAlso InStr(strIndicatorDisplayName, "[", CompareMethod.Text) > 0 AndAlso InStr(strIndicatorDisplayName, "]", CompareMethod.Text) > 0 Then
                            Try
                                ' For "@LINE[2][COLOR:Red]", uppercasing and splitting on "["
                                ' gives "@LINE", "2]" and "COLOR:RED]". That yields line "2", key
                                ' "COLOR" and value "RED", so LineSeries(1) is coloured red.
                                Dim strColor() As String = Split(strIndicatorDisplayName.ToUpper(), "[", , CompareMethod.Text)
                                Dim strLineDef As String = Replace(strColor(1), "]", "", , , CompareMethod.Text)
                                Dim linecolorDef As String = Replace(strColor(2), "]", "", , , CompareMethod.Text)
                                Dim linecolor() As String = Split(linecolorDef, ":", , CompareMethod.Text)

                                If linecolor(0).Trim = "LINECOLOR" OrElse linecolor(0).Trim() = "COLOR" Then
                                    Dim lscolor As Color = Color.FromName(linecolor(1).Trim.ToLower)
                                    ' Line numbers are 1-based. On the first pass LineSeries holds
                                    ' only the series added so far, so a directive naming a later
                                    ' series throws and is discarded by the surrounding catch.
                                    LineSeries(CInt(CDbl(strLineDef) - 1)).LineColor = lscolor
                                ElseIf linecolor(0).Trim = "LINETYPE" OrElse linecolor(0).Trim() = "TYPE" Then
                                    ' The value is matched case-insensitively against the
                                    ' LineSerieTypes member names; an unmatched value leaves the
                                    ' display type as it was.
                                    Select Case linecolor(1).Trim.ToLower
                                        Case LineSerie.LineSerieTypes.Point.ToString.ToLower
                                            LineSeries(CInt(CDbl(strLineDef) - 1)).DisplayType = LineSerie.LineSerieTypes.Point
                                        Case LineSerie.LineSerieTypes.LineUpDown.ToString.ToLower
                                            LineSeries(CInt(CDbl(strLineDef) - 1)).DisplayType = LineSerie.LineSerieTypes.LineUpDown
                                        Case LineSerie.LineSerieTypes.Histogram.ToString.ToLower
                                            LineSeries(CInt(CDbl(strLineDef) - 1)).DisplayType = LineSerie.LineSerieTypes.Histogram
                                        Case LineSerie.LineSerieTypes.HistogramCon.ToString.ToLower
                                            LineSeries(CInt(CDbl(strLineDef) - 1)).DisplayType = LineSerie.LineSerieTypes.HistogramCon
                                        Case LineSerie.LineSerieTypes.ZigZag.ToString.ToLower
                                            LineSeries(CInt(CDbl(strLineDef) - 1)).DisplayType = LineSerie.LineSerieTypes.ZigZag
                                        Case LineSerie.LineSerieTypes.Stair.ToString.ToLower
                                            LineSeries(CInt(CDbl(strLineDef) - 1)).DisplayType = LineSerie.LineSerieTypes.Stair
                                        Case LineSerie.LineSerieTypes.Hide.ToString.ToLower
                                            LineSeries(CInt(CDbl(strLineDef) - 1)).DisplayType = LineSerie.LineSerieTypes.Hide
                                        Case LineSerie.LineSerieTypes.Cloud.ToString.ToLower
                                            LineSeries(CInt(CDbl(strLineDef) - 1)).DisplayType = LineSerie.LineSerieTypes.Cloud
                                        Case LineSerie.LineSerieTypes.CandleBuySignal.ToString.ToLower
                                            LineSeries(CInt(CDbl(strLineDef) - 1)).DisplayType = LineSerie.LineSerieTypes.CandleBuySignal
                                        Case LineSerie.LineSerieTypes.CandleSellSignal.ToString.ToLower
                                            LineSeries(CInt(CDbl(strLineDef) - 1)).DisplayType = LineSerie.LineSerieTypes.CandleSellSignal
                                        Case LineSerie.LineSerieTypes.AreaBuySignal.ToString.ToLower
                                            LineSeries(CInt(CDbl(strLineDef) - 1)).DisplayType = LineSerie.LineSerieTypes.AreaBuySignal
                                        Case LineSerie.LineSerieTypes.AreaSellSignal.ToString.ToLower
                                            LineSeries(CInt(CDbl(strLineDef) - 1)).DisplayType = LineSerie.LineSerieTypes.AreaSellSignal
                                        Case LineSerie.LineSerieTypes.BuySignal.ToString.ToLower
                                            LineSeries(CInt(CDbl(strLineDef) - 1)).DisplayType = LineSerie.LineSerieTypes.BuySignal
                                        Case LineSerie.LineSerieTypes.SellSignal.ToString.ToLower
                                            LineSeries(CInt(CDbl(strLineDef) - 1)).DisplayType = LineSerie.LineSerieTypes.SellSignal
                                        Case LineSerie.LineSerieTypes.Line.ToString.ToLower
                                            LineSeries(CInt(CDbl(strLineDef) - 1)).DisplayType = LineSerie.LineSerieTypes.Line
                                        Case LineSerie.LineSerieTypes.TDUP.ToString.ToLower
                                            LineSeries(CInt(CDbl(strLineDef) - 1)).DisplayType = LineSerie.LineSerieTypes.TDUP
                                        Case LineSerie.LineSerieTypes.TDDOWN.ToString.ToLower
                                            LineSeries(CInt(CDbl(strLineDef) - 1)).DisplayType = LineSerie.LineSerieTypes.TDDOWN
                                        Case LineSerie.LineSerieTypes.TDSTup.ToString.ToLower
                                            LineSeries(CInt(CDbl(strLineDef) - 1)).DisplayType = LineSerie.LineSerieTypes.TDSTup
                                        Case LineSerie.LineSerieTypes.TDSTdown.ToString.ToLower
                                            LineSeries(CInt(CDbl(strLineDef) - 1)).DisplayType = LineSerie.LineSerieTypes.TDSTdown

                                    End Select
                                End If
                            Catch ex As Exception

                            End Try


                        End If 'End LINE
                    ElseIf InStr(strIndicatorDisplayName, "(") = 0 AndAlso InStr(strIndicatorDisplayName, "+") = 0 AndAlso InStr(strIndicatorDisplayName, "-") = 0 AndAlso InStr(strIndicatorDisplayName, "*") = 0 AndAlso InStr(strIndicatorDisplayName, "/") = 0 Then

                        ' Only names free of parentheses and the operators + - * / reach here. A
                        ' column such as "A+B" gets neither a series nor a field.
                        If Not firstStep Then
                            Dim lsColor As String = "#F0EDC8"
                            Dim udtLS As New LineSerie(strIndicatorDisplayName, ColorTranslator.FromHtml(lsColor))
                            If strIndicatorDisplayName = "BUY_SIGNAL" Then
                                udtLS = New LineSerie(strIndicatorDisplayName, ColorTranslator.FromHtml("#00FF00"))
                                udtLS.DisplayType = LineSerie.LineSerieTypes.BuySignal
                                ' The index counts header entries from the seventh onward,
                                ' including any directive or expression columns that precede it,
                                ' not just the series actually added.
                                BuyFieldIndex = intIndiVar - 6
                                Simulation = True
                                SupportAlert = True
                            ElseIf strIndicatorDisplayName = "SELL_SIGNAL" Then
                                udtLS = New LineSerie(strIndicatorDisplayName, ColorTranslator.FromHtml("#FF0000"))
                                udtLS.DisplayType = LineSerie.LineSerieTypes.SellSignal
                                SellFieldIndex = intIndiVar - 6
                                Simulation = True
                                SupportAlert = True
                            Else
                                udtLS.DisplayType = LineSerie.LineSerieTypes.Line
                            End If
                            LineSeries.Add(udtLS)
                            LineSize = LineSizes.Thin
                            udtLS.DisplayName = strIndicatorDisplayName
                            LineSeries(LineSeries.Count - 1).DisplayName = strIndicatorDisplayName
                        End If

                        intRecordCount = db.GetRecordCount
                        Dim firstDefine As Integer = 1
                        ' In partial mode with a cached field, only the newest record is
                        ' recomputed. A single NULL_VALUE is appended when the counts differ, so
                        ' the cached field is expected to trail the database by at most one
                        ' record.
                        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(strIndicatorDisplayName) Then
                            udtField = CalculateFields(strIndicatorDisplayName)
                            If intRecordCount <> udtField.Items.Count Then udtField.Items.Add(NULL_VALUE)
                            firstDefine = intRecordCount - 1
                        Else
                            ' A full calculation starts at record 1 with a fresh field, leaving
                            ' any record without a usable row as the field was created.
                            udtField = New Field(strIndicatorDisplayName, intRecordCount)
                        End If
                        intFirstRecord = firstDefine
                        ' The upper bound is inclusive. A missing row, a short row or a
                        ' non-numeric entry throws inside the per-record Try, and that record is
                        ' skipped without stopping the loop.
                        For i = firstDefine To intRecordCount
                            Try
                                If vstrLines(i) <> "" Then

                                    Dim szLine() As String = vstrLines(i).Split(","c)

                                    dblValue = CDbl(szLine(intIndiVar))
                                    ' The constructor sets CreateOnActivePanel to False, so zeros
                                    ' are normally stored too; when it is True, zero values leave
                                    ' the record unset.
                                    If dblValue <> 0 OrElse Not CreateOnActivePanel Then
                                        ' A NULL_VALUE on the newest record is shown as 0 rather
                                        ' than as a gap.
                                        If i = intRecordCount - 1 AndAlso dblValue = NULL_VALUE Then
                                            dblValue = 0
                                        End If
                                        ' Values are clamped to plus or minus 1e10, so a script
                                        ' output of 3e10 is stored as 1e10.
                                        If dblValue > 10000000000.0 Then
                                            dblValue = 10000000000.0
                                        ElseIf dblValue < -10000000000.0 Then
                                            dblValue = -10000000000.0
                                        End If
                                        ' For signal columns, any non-zero value marks a bar, and
                                        ' the bar's Close price is stored so the marker sits on
                                        ' the price. A zero leaves the record unset.
                                        If strIndicatorDisplayName = "BUY_SIGNAL" Then
                                            If CInt(dblValue) <> 0 Then udtField.SetValue(i, CDbl(rs.GetField("Close").Items(i)))
                                        ElseIf strIndicatorDisplayName = "SELL_SIGNAL" Then
                                            If CInt(dblValue) <> 0 Then udtField.SetValue(i, CDbl(rs.GetField("Close").Items(i)))
                                        Else
                                            udtField.SetValue(i, dblValue)

                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                            End Try

                        Next i
                        ' The first signal column met becomes the reference in udtSignalFields.
                        ' When the second one arrives, both are trimmed so buys and sells
                        ' alternate.
                        If strIndicatorDisplayName = "BUY_SIGNAL" OrElse strIndicatorDisplayName = "SELL_SIGNAL" Then
                            If udtSignalFields Is Nothing Then
                                udtSignalFields = udtField
                            Else
                                ' Example for a full calculation: reference signals at records 3
                                ' and 5, and this column's signals at 4, 6 and 7. The first pass
                                ' leaves this column with 4 and 6, and the second pass leaves the
                                ' reference with 3 and 5.
                                If firstDefine = 1 Then
                                    Dim lastFirstReocrd As Integer = 0
                                    Try
                                        ' The first pass keeps only the first of each run of this
                                        ' column's signals before the next reference signal. Index
                                        ' 0 doubles as "nothing pending", so a signal at record 0
                                        ' is never tracked.
                                        For x = intFirstRecord - 1 To intRecordCount - 1
                                            If lastFirstReocrd <> 0 Then
                                                If udtSignalFields.Items(x) <> NULL_VALUE Then
                                                    For a = lastFirstReocrd + 1 To x
                                                        udtField.Items(a) = NULL_VALUE
                                                    Next
                                                    lastFirstReocrd = 0
                                                End If
                                            Else
                                                If udtField.Items(x) <> NULL_VALUE Then
                                                    lastFirstReocrd = x
                                                End If
                                            End If
                                        Next
                                    Catch ex As Exception
                                    End Try


                                    Try
                                        ' A run still pending at the end keeps only its first
                                        ' signal; every later record of this column is cleared.
                                        If lastFirstReocrd <> 0 Then
                                            For a = lastFirstReocrd + 1 To intRecordCount - 1
                                                udtField.Items(a) = NULL_VALUE
                                            Next
                                            lastFirstReocrd = 0
                                        End If
                                        ' The mirror pass keeps only the first of each run of
                                        ' reference signals before the next signal in this column.
                                        ' The clear runs through x, so a reference signal on the
                                        ' same bar is removed as well.
                                        For x = intFirstRecord - 1 To intRecordCount - 1
                                            If lastFirstReocrd <> 0 Then

                                                If udtField.Items(x) <> NULL_VALUE Then
                                                    For a = lastFirstReocrd + 1 To x
                                                        udtSignalFields.Items(a) = NULL_VALUE
                                                    Next
                                                    lastFirstReocrd = 0
                                                End If
                                            Else
                                                If udtSignalFields.Items(x) <> NULL_VALUE Then
                                                    lastFirstReocrd = x
                                                End If
                                            End If
                                        Next
                                        ' The same trailing clear, applied to the reference
                                        ' column.
                                        If lastFirstReocrd <> 0 Then
                                            For a = lastFirstReocrd + 1 To intRecordCount - 1
                                                udtSignalFields.Items(a) = NULL_VALUE
                                            Next
                                        End If
                                    Catch ex As Exception
                                    End Try

                                Else
                                    ' In partial mode only the newest bar can change. Scanning
                                    ' backward, whichever kind fired most recently before it has
                                    ' its own signal on the newest bar cleared, so a repeated buy
                                    ' or sell is dropped. The reference column is checked first
                                    ' when both fire on one bar.
                                    For x = intRecordCount - 2 To 0 Step -1
                                        If udtSignalFields.Items(x) <> NULL_VALUE Then
                                            udtSignalFields.Items(intRecordCount - 1) = NULL_VALUE
                                            ' Exit For ends only the scan. The AddField for this
                                            ' field and the remaining columns still follow.
                                            Exit For
                                        ElseIf udtField.Items(x) <> NULL_VALUE Then
                                            udtField.Items(intRecordCount - 1) = NULL_VALUE
                                            Exit For
                                        End If

                                    Next

                                End If

                            End If
                        End If

                        ' The field goes into this pass's result and replaces any cached copy, so
                        ' the next partial call extends it.
                        udtRecordset.AddField(udtField)
                        If CalculateFields.ContainsKey(strIndicatorDisplayName) Then
                            CalculateFields(strIndicatorDisplayName) = udtField
                        Else
                            CalculateFields.Add(strIndicatorDisplayName, udtField)
                        End If

                    End If
                Next intIndiVar
            End If
            ' This is reached only when the pass completes without an exception reaching the outer
            ' catch. Until then, each call clears and rebuilds the line series.
            firstStep = True
            Me.Result = udtRecordset
        Catch ex As Exception

        End Try

    End Sub

End Class
