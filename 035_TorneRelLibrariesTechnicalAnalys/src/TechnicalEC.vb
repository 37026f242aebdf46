' Runs an external back test for the indicator's formula and turns its trade log into buy and sell
' signal fields aligned with the displayed records. Calculate passes the two parts of
' strBIFormular to TS_Backtest and splits the text output at "Trade Log:". It parses each log line
' into a date key and a price, stored in dictItemBuy or dictItemSell. It then builds the same key
' from each record's Date and copies matching prices into the Buy and Sell fields, which become
' Result. TS_Backtest must be assigned before Calculate runs.
Option Explicit On

Imports TorneRel.Libraries.Portfolio
Imports System.Drawing

Imports System.ComponentModel
Imports TradeScriptLib

Public Class TechnicalEC
    Inherits Technical
    Public Const EC_STRING As String = "IEC"

    ''' <summary>
    ''' Back-test engine from TradeScriptLib; Calculate calls its Backtest method once per run.
    ''' </summary>
    Public WithEvents TS_Backtest As Backtest
    ''' <summary>
    ''' Text after the "Trade Log:" marker from the last run that split cleanly; strBackTest holds
    ''' the text before it.
    ''' </summary>
    Public strTradeLog As String = ""
    Public strBackTest As String = ""
    ''' <summary>
    ''' Maps a date key, in yyyy-MM-dd or yyyy-MM-dd HH:mm:ss form, to the price text of a LONG
    ''' trade; dictItemSell does the same for SHORT trades. Both survive between Calculate calls and
    ''' are cleared only in a full recalculation.
    ''' </summary>
    Dim dictItemBuy As New Dictionary(Of String, String)
    Dim dictItemSell As New Dictionary(Of String, String)

    Sub New()
        MyBase.New()

        Name = EC_STRING
        Symbol = EC_STRING
        Group = Technical.GroupTypes.Simulate
        Source = Technical.SourceTypes.Symbol
        SourceName = "{0}"

        Dim tempSerie As LineSerie

        ' BUY is added first and SELL second, matching BuyFieldIndex 0, SellFieldIndex 1 and the
        ' order in which Calculate adds the Buy and Sell fields to Result.
        tempSerie = New LineSerie("BUY", ColorTranslator.FromHtml("#80FFFF"))
        tempSerie.DisplayType = LineSerie.LineSerieTypes.BuySignal
        LineSeries.Add(tempSerie)
        tempSerie = New LineSerie("SELL", ColorTranslator.FromHtml("#FF80FF"))
        tempSerie.DisplayType = LineSerie.LineSerieTypes.SellSignal
        LineSeries.Add(tempSerie)


        LineSize = Technical.LineSizes.Thin
        CreateOnDefaultPanel = False
        CreateOnActivePanel = False

        DecimalPlaces = 4

        Description = "BackTest Indicator. Create BuySell Signale for Simulate Analysis or Back Test."

        BuyFieldIndex = 0
        SellFieldIndex = 1
        Simulation = True


        ' Visibility
        isOverlaysOnly = True

        SupportSimulation = True
        SupportAlert = True

    End Sub
    Public Overrides Sub Calculate()
        MyBase.Calculate()
        ' The thread culture is set to en-US for the date parsing below, and the change stays on
        ' the calling thread after Calculate returns.
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")

        Dim dbSource As Database = Me.Db  'Database without filters
        Dim rsDisplay As Recordset = Me.Rs  'Recordset for dsiplay Filters
        Dim fClose As Field = rsDisplay.GetField("Close")
        Dim fd As Field = rsDisplay.GetField("Date")
        Dim I As Integer, nLastCalculated As Integer 'For Partial mode
        Dim nRecords As Integer


        Dim _backTemp As String = ""
        Dim AddSignalBuy As Boolean = False

        Name = strBIName
        Dim strSourceValue() As String = Nothing
        Dim strBuyField As String = "Buy" 'Default field Name to create
        Dim strSellField As String = "Sell" 'Default field Name to create
        Dim BuyField As Field = Nothing 'Default field Name to create
        Dim SellField As Field = Nothing 'Default field Name to create
        Dim SignaleField As Field = Nothing 'Default field Name to create
        Dim IndicatorResult As New Recordset


        If Not Result Is Nothing Then Result.Dispose()
        nRecords = dbSource.GetRecordCount 'Get the source Records
        nLastCalculated = 1

        ' In partial mode with an existing Buy field, the field is reused and padded by one
        ' NULL_VALUE item when the record count has grown. Only the last two records are then
        ' revisited: nLastCalculated = nRecords - 1, so the loop below starts at nRecords - 2,
        ' meaning indices 98 and 99 for 100 records.
        If CalculateMode = TechnicalAnalysis.Technical.CalculationModes.PartialRecords _
            AndAlso CalculateFields.ContainsKey(strBuyField) Then
            BuyField = CalculateFields(strBuyField)
            If nRecords <> BuyField.Items.Count Then
                BuyField.Items.Add(NULL_VALUE)
            End If

            nLastCalculated = nRecords - 1
        Else
            ' Full mode starts a fresh field sized to the record count and forgets all earlier
            ' trades.
            BuyField = New Field(strBuyField, nRecords)
            dictItemBuy.Clear()
        End If

        If CalculateMode = TechnicalAnalysis.Technical.CalculationModes.PartialRecords _
            AndAlso CalculateFields.ContainsKey(strSellField) Then
            SellField = CalculateFields(strSellField)
            If nRecords <> SellField.Items.Count Then
                SellField.Items.Add(NULL_VALUE)
            End If

            nLastCalculated = nRecords - 1
        Else
            SellField = New Field(strSellField, nRecords)
            dictItemSell.Clear()
        End If


        ' The formula text must contain at least one |; its first two pieces become the first two
        ' Backtest arguments.
        strSourceValue = Split(strBIFormular, "|", -1, CompareMethod.Text)


        _backTemp = TS_Backtest.Backtest(strSourceValue(0), strSourceValue(1), "", "", 0)

        ' The output must contain the marker exactly once; otherwise no signals are filled, and
        ' the fields are returned as created or reused above.
        Dim arrBackTest As String() = Split(_backTemp, "Trade Log:", -1, CompareMethod.Text)

        If arrBackTest.Length = 2 Then

            strBackTest = arrBackTest(0)
            strTradeLog = arrBackTest(1)

            ' Log lines are separated by CR LF, and each usable line has exactly three
            ' comma-separated items: date, LONG or SHORT, and a price.
            Dim arrTLogs As String() = Split(arrBackTest(1), Chr(13) & Chr(10), -1, CompareMethod.Text)


            For I = 0 To arrTLogs.Length - 1
                If arrTLogs(I) <> "" Then
                    Dim arrItem As String() = Split(arrTLogs(I), ",", -1, CompareMethod.Text)
                    ' A line that fails to parse is skipped by the empty Catch without affecting
                    ' the others.
                    Try
                        If arrItem.Length = 3 Then
                            ' The log date is read as day/month/year with an optional h:m:s time,
                            ' and a two-digit year gets the prefix 20. For example, 3/7/21 9:5:0
                            ' becomes 2021/07/03 09:05:00 and then 2021-07-03 09:05:00. If CDate
                            ' fails, the unformatted text is kept as the key.
                            Dim arrDate As String() = Split(arrItem(0).Trim, " ", -1, CompareMethod.Text)
                            Dim arrSource As String() = Split(arrDate(0), "/", -1, CompareMethod.Text)
                            Dim _sDate As String = ""
                            If arrDate.Length > 1 Then
                                Dim _sHH As String = "", _sMM As String = "", _sDD As String = ""
                                If arrSource(2).Length = 2 Then
                                    _sHH = "20" & arrSource(2)
                                Else
                                    _sHH = arrSource(2)
                                End If
                                If arrSource(1).Length = 1 Then
                                    _sMM = "0" & arrSource(1)
                                Else
                                    _sMM = arrSource(1)
                                End If
                                If arrSource(0).Length = 1 Then
                                    _sDD = "0" & arrSource(0)
                                Else
                                    _sDD = arrSource(0)
                                End If

                                Dim _aTime As String() = Split(arrDate(1), ":", -1, CompareMethod.Text)

                                Dim _aHH As String = ""
                                Dim _aMM As String = ""
                                Dim _aSS As String = ""

                                If _aTime(0).Length = 1 Then
                                    _aHH = "0" & _aTime(0)
                                Else
                                    _aHH = _aTime(0)
                                End If
                                If _aTime(1).Length = 1 Then
                                    _aMM = "0" & _aTime(1)
                                Else
                                    _aMM = _aTime(1)
                                End If
                                If _aTime(2).Length = 1 Then
                                    _aSS = "0" & _aTime(2)
                                Else
                                    _aSS = _aTime(2)
                                End If

                                _sDate = _sHH & "/" & _sMM & "/" & _sDD & " " & _aHH & ":" & _aMM & ":" & _aSS
                                Try
                                    _sDate = CDate(_sDate).ToString("yyyy-MM-dd HH:mm:ss")
                                Catch ex As Exception
                                End Try
                            Else

                                Dim _sHH As String = "", _sMM As String = "", _sDD As String = ""

                                If arrSource(2).Length = 2 Then
                                    _sHH = "20" & arrSource(2)
                                Else
                                    _sHH = arrSource(2)
                                End If
                                If arrSource(1).Length = 1 Then
                                    _sMM = "0" & arrSource(1)
                                Else
                                    _sMM = arrSource(1)
                                End If
                                If arrSource(0).Length = 1 Then
                                    _sDD = "0" & arrSource(0)
                                Else
                                    _sDD = arrSource(0)
                                End If
                                _sDate = _sHH & "/" & _sMM & "/" & _sDD
                                Try
                                    _sDate = CDate(_sDate).ToString("yyyy-MM-dd")
                                Catch ex As Exception
                                End Try

                            End If

                            If arrItem(1).Trim.ToUpper = "LONG" Then
                                ' Only the first trade per date key is kept for each side,
                                ' including entries kept from earlier partial runs.
                                If Not dictItemBuy.ContainsKey(_sDate) Then
                                    dictItemBuy.Add(_sDate, arrItem(2))
                                End If
                            ElseIf arrItem(1).Trim.ToUpper = "SHORT" Then
                                If Not dictItemSell.ContainsKey(_sDate) Then
                                    dictItemSell.Add(_sDate, arrItem(2))
                                End If
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                End If
            Next


            ' A failure while matching records ends the loop early, and signals already written
            ' are kept.
            Try
                ' In full mode nLastCalculated is 1, so the loop covers every index from 0.
                For I = nLastCalculated - 1 To nRecords - 1

                    Dim _sXYZ As String = "", _sTime As String = ""

                    ' Record dates are read as year-month-day, with a time after a space when a
                    ' colon is present, and rebuilt into the same key form as the log. For
                    ' example, 2021-7-3 9:5:0 becomes 2021-07-03 09:05:00 and so matches the log
                    ' entry.
                    If InStr(fd.Items(I), ":") > 0 Then
                        Dim strArr As String() = Split(fd.Items(I), " ", -1, CompareMethod.Text)
                        _sXYZ = strArr(0)
                        _sTime = strArr(1)
                    Else
                        _sXYZ = fd.Items(I)
                    End If

                    Dim arrHHMMSS As String() = Split(_sXYZ, "-", -1, CompareMethod.Text)

                    Dim _sDate As String = ""

                    If _sTime <> "" Then

                        Dim _sHH As String = "", _sMM As String = "", _sDD As String = ""

                        If arrHHMMSS(0).Length = 2 Then
                            _sHH = "20" & arrHHMMSS(0)
                        Else
                            _sHH = arrHHMMSS(0)
                        End If
                        If arrHHMMSS(1).Length = 1 Then
                            _sMM = "0" & arrHHMMSS(1)
                        Else
                            _sMM = arrHHMMSS(1)
                        End If
                        If arrHHMMSS(2).Length = 1 Then
                            _sDD = "0" & arrHHMMSS(2)
                        Else
                            _sDD = arrHHMMSS(2)
                        End If

                        Dim _aTime As String() = Split(_sTime, ":", -1, CompareMethod.Text)

                        Dim _aHH As String = ""
                        Dim _aMM As String = ""
                        Dim _aSS As String = ""

                        If _aTime(0).Length = 1 Then
                            _aHH = "0" & _aTime(0)
                        Else
                            _aHH = _aTime(0)
                        End If
                        If _aTime(1).Length = 1 Then
                            _aMM = "0" & _aTime(1)
                        Else
                            _aMM = _aTime(1)
                        End If
                        If _aTime(2).Length = 1 Then
                            _aSS = "0" & _aTime(2)
                        Else
                            _aSS = _aTime(2)
                        End If

                        _sDate = _sHH & "/" & _sMM & "/" & _sDD & " " & _aHH & ":" & _aMM & ":" & _aSS

                        Try
                            _sDate = CDate(_sDate).ToString("yyyy-MM-dd HH:mm:ss")
                        Catch ex As Exception

                        End Try

                    Else


                        Dim _sHH As String = "", _sMM As String = "", _sDD As String = ""

                        If arrHHMMSS(0).Length = 2 Then
                            _sHH = "20" & arrHHMMSS(0)
                        Else
                            _sHH = arrHHMMSS(0)
                        End If
                        If arrHHMMSS(1).Length = 1 Then
                            _sMM = "0" & arrHHMMSS(1)
                        Else
                            _sMM = arrHHMMSS(1)
                        End If
                        If arrHHMMSS(2).Length = 1 Then
                            _sDD = "0" & arrHHMMSS(2)
                        Else
                            _sDD = arrHHMMSS(2)
                        End If
                        _sDate = _sHH & "/" & _sMM & "/" & _sDD
                        Try
                            _sDate = CDate(_sDate).ToString("yyyy-MM-dd")
                        Catch ex As Exception

                        End Try

                    End If


                    ' A date found in both dictionaries sets only the buy value; records with no
                    ' trade keep the value already in their field.
                    If dictItemBuy.ContainsKey(_sDate) Then
                        BuyField.Items(I) = dictItemBuy(_sDate)
                    ElseIf dictItemSell.ContainsKey(_sDate) Then
                        SellField.Items(I) = dictItemSell(_sDate)
                    End If
                Next
            Catch ex As Exception
            End Try


        End If

        IndicatorResult.AddField(BuyField)
        IndicatorResult.AddField(SellField)
        Result = IndicatorResult
    End Sub


End Class
