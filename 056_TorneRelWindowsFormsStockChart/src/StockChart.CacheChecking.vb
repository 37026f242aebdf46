' CacheChecking gets the chart's data proxy ready before data is fetched. It makes sure a Chart
' exists and turns a plain cache file into its compressed "_EFIN" form. It then loads or builds a
' Proxy, resets the cached start and end dates from the proxy's first and last records, and
' compares the user's requested range with the cached range to set the retrieve dates. After that
' it applies record limits and merges in the date ranges of the extra data each indicator needs.
' Finally it calls RefreshData or prepares the download manager form. The GoTo labels CheckCache,
' SearchEndDate and RecheckingCache fix the order of these stages, and all state lives in shared
' members such as ActiveChart, ActiveProxy, enableUserCaching and AlwayDisplayDefaultRecord.
Imports System.IO
Imports System.Xml.Serialization
Imports TorneRel.Libraries.Serialization.Graph
Imports TorneRel.Libraries.BroadcastMsg

Imports Newtonsoft.Json
Imports TorneRel.Libraries.TechnicalAnalysis
Imports TorneRel.Libraries.StockGridView
Imports System.Net.Sockets


Partial Public Class StockChart
    Inherits System.Windows.Forms.UserControl

#Region "Variable"


    ' Performance measurement variables

#End Region


#Region "Property"
    ''' <summary>
    ''' Download manager form, created lazily by CacheChecking when datProxy ends up False;
    ''' WithEvents lets this class handle the form's events.
    ''' </summary>
    Private WithEvents frmDownloadData As frmDownloadManager
#End Region

#Region "Caching"

    ''' <summary>
    ''' Runs every stage in sequence inside one Try; any exception is written to the error log and
    ''' not rethrown, so callers never see a failure and later stages are skipped.
    ''' </summary>
    Public Sub CacheChecking()
        Try

            ' Set True only when a version "2.0" cache was loaded, or when ActiveProxy already
            ' belonged to this cache file; it gates the date rebuild and the cached-range
            ' comparison below.
            Dim proxyModified As Boolean
            ' All four hold GetDateValue results so ranges can be compared as numbers; EFTStart
            ' and EFTEnd stay 0 when the proxy has no cached date.
            Dim userStartSearch, userEndSearch, EFTStart, EFTEnd As Double
            ' Decides the final step: True calls RefreshData, False only prepares the download
            ' manager form.
            Dim datProxy As Boolean
            ' searchCache (start) and searchProxy (end) take 1, 2 or 3 for a requested date
            ' before, inside, or after the cached range.
            Dim searchProxy As Byte
            Dim searchCache As Byte
            Dim proxyActStart As String
            Dim proxyActEnd As String

            Dim arrItems() As String
            Dim w As StreamWriter


            ' Performance measurement uninit
            If Retring Then Exit Sub
            ' StartTicks is turned into elapsed time in the debug block near the end of the
            ' method.
            If Debugging Then
                StartTicks = Now.Ticks
            End If

            ' Status text is shown before any file work, so it is visible even when a later stage
            ' fails.
            ActiveStatus.Message = "Cache checking..."

            proxyModified = False

            ' Initialized chart
            If ActiveChart Is Nothing Then
                ' A chart is created on demand so the ActiveChart reads below never hit Nothing.
                ActiveChart = New Chart(ChartPermission)
            End If

            ' Runs before anything further down reads ActiveChart.ServerDate, including the
            ' RealtimeMode check.
            CheckSynServerDate()

            '***
            '******************** ActiveProxy *************************'
            '***
            If ActiveProxy Is Nothing OrElse ActiveProxy.Filename <> CacheFilename Then
                ' Switching to a different cache file clears the old proxy's ProxyString, so it is
                ' not carried over to the new file's data.
                If (Not ActiveProxy Is Nothing) AndAlso ActiveProxy.Filename <> CacheFilename Then
                    ActiveChart.ProxyString = ""  ' / New for cache compression
                End If
                ' Check CachePath is not empty
                If CachePath <> "" Then
                    ' Plain cache files are compressed into CacheFilename & "_EFIN", and the
                    ' original is then deleted permanently. Errors are swallowed, so a failed
                    ' conversion just leaves the next block to look for the "_EFIN" file on its
                    ' own.
                    Try
                        Dim f As FileInfo = New FileInfo(CacheFilename)
                        If f.Exists Then
                            Dim strData As String = My.Computer.FileSystem.ReadAllText(CacheFilename)
                            strData = TorneRel.Libraries.Serialization.Graph.SerializeProvider.CompressData(strData)
                            My.Computer.FileSystem.WriteAllText(String.Concat(CacheFilename, "_EFIN"), strData, False)
                            FileIO.FileSystem.DeleteFile(CacheFilename, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                        End If
                    Catch ex As Exception

                    End Try

                    ' From here on only the compressed "_EFIN" file counts as an existing cache;
                    ' every failure path below falls back to GetNewProxy.
                    Try
                        Dim f As FileInfo = New FileInfo(CacheFilename & "_EFIN")
                        If f.Exists Then
                            '***
                            '******************** CacheExisted ************************'
                            '***
                            If ActiveChart.Symbols.Count > 1 Then
                                ' Refresh chart by deleting Cache files
                                f.Delete()
                                ' Charts with more than one symbol delete the cache before jumping
                                ' ahead. Since the "_EFIN" file is now gone, the CheckCache block
                                ' replaces ActiveProxy with a new proxy.
                                GoTo CheckCache
                            End If


                            ' Only non-intraday periods reuse a cached proxy; intraday always
                            ' starts from a new one.
                            If ActiveChart.PeriodType <> Chart.Period.Intraday Then
                                ' Serialized cached data
                                ActiveProxy = TorneRel.Libraries.Serialization.Graph.SerializeProvider.Load(CacheFilename, GetType(Proxy))
                                Try
                                    ' Only version "2.0" is accepted; its Pop result is treated as
                                    ' modified so its dates get rebuilt. A Nothing result from
                                    ' Load throws on the Version read and lands in the Catch,
                                    ' which also builds a new proxy.
                                    If ActiveProxy.Version = "2.0" Then
                                        ActiveProxy.Pop()
                                        proxyModified = True
                                        Exit Try
                                    Else
                                        ' Initialized new prox viers 2.0
                                        ActiveProxy = GetNewProxy()
                                    End If
                                Catch ex As Exception
                                    ' Old version of Cache file will error in AUTOFUND version
                                    ActiveProxy = GetNewProxy()
                                End Try
                            Else
                                '***
                                '******************** CacheExisted ************************'
                                '***
                                ' Initialized new prox viers 2.0
                                ActiveProxy = GetNewProxy()
                            End If
                        Else
                            ' Initialized new prox viers 2.0
                            ActiveProxy = GetNewProxy()
                        End If
                    Catch ex As Exception
                        ' Any error while reading or loading the cache still leaves a usable new
                        ' proxy.
                        ActiveProxy = GetNewProxy()
                    End Try
                Else
                    ' Initialized new prox viers 2.0
                    ActiveProxy = GetNewProxy()
                End If

            Else

                ' The in-memory proxy already belongs to this file, so it is reused as is and
                ' marked modified so its dates are rebuilt from its items.
                proxyModified = True
            End If

' enableUserCaching ends True only when the "_EFIN" file exists. If it is missing, a new proxy is
' saved and the file is checked again; an exception from Save leaves caching off.
CheckCache:

            Try
                enableUserCaching = False
                Dim f As FileInfo = New FileInfo(String.Concat(CacheFilename, "_EFIN"))
                If f.Exists Then
                    enableUserCaching = True
                Else
                    ActiveProxy = GetNewProxy()
                    ActiveProxy.Save(CacheFilename)
                    f = New FileInfo(String.Concat(CacheFilename, "_EFIN"))
                    If f.Exists Then
                        enableUserCaching = True
                    End If
                End If
            Catch ex As Exception
                enableUserCaching = False
            End Try

            ' Recording the file name lets the next call take the reuse branch at the top when
            ' CacheFilename has not changed.
            ActiveProxy.Filename = CacheFilename
            ' For review charts, prevent additional calling
            If ActiveProxy.StartDate IsNot Nothing Then
                ' The rebuild is skipped for an empty StartDate or an unmodified proxy; the same
                ' two tests guard EndDate below.
                If ActiveProxy.StartDate = "" Then GoTo SearchEndDate
                If proxyModified = False Then GoTo SearchEndDate

                ' Records are comma-separated and field 0 is the date. Intraday and Minute keep
                ' that text unchanged, time included; other periods go through CDate and Format to
                ' a "yyyy-MM-dd" string unless IsLeapYear returns True, in which case the raw text
                ' is kept.
                If ActiveProxy.GetItemCount > 0 Then
                    ' Despite its name, this variable holds GetFirstItem, which supplies
                    ' StartDate.
                    Dim lastRecord As String = ActiveProxy.GetFirstItem
                    arrItems = lastRecord.Split(",")
                    If ActiveChart.PeriodType = Chart.Period.Intraday OrElse ActiveChart.PeriodType = Chart.Period.Minute Then
                        ActiveProxy.StartDate = arrItems(0)
                    Else
                        If Not IsLeapYear(arrItems(0)) Then
                            ActiveProxy.StartDate = Format(CDate(arrItems(0)), "yyyy-MM-dd")
                        Else
                            ActiveProxy.StartDate = arrItems(0)
                        End If
                    End If
                End If
            End If

' Mirrors the start-date block, but takes the date from GetLastItem to rebuild EndDate.
SearchEndDate:

            ' For review charts, prevent additional calling
            If ActiveProxy.EndDate IsNot Nothing Then
                If ActiveProxy.EndDate = "" Then GoTo RecheckingCache
                If proxyModified = False Then GoTo RecheckingCache

                If ActiveProxy.GetItemCount > 0 Then
                    Dim lastRecord As String = ActiveProxy.GetLastItem
                    arrItems = lastRecord.Split(",")
                    If ActiveChart.PeriodType = Chart.Period.Intraday OrElse ActiveChart.PeriodType = Chart.Period.Minute Then
                        ActiveProxy.EndDate = arrItems(0)
                    Else
                        If Not IsLeapYear(arrItems(0)) Then
                            ActiveProxy.EndDate = Format(CDate(arrItems(0)), "yyyy-MM-dd")
                        Else
                            ActiveProxy.EndDate = arrItems(0)
                        End If
                    End If
                End If

            End If


            ' Arraging start/end date sequence wise
RecheckingCache:

            ' The user's range is read from the chart. The cached dates go through the same
            ' yyyy-MM-dd formatting rule before GetDateValue, so both sides are compared on one
            ' scale.
            userStartSearch = GetDateValue(ActiveChart.StartDate)
            userEndSearch = GetDateValue(ActiveChart.EndDate)
            EFTStart = 0
            If ActiveProxy.StartDate <> "" Then
                If Not IsLeapYear(ActiveProxy.StartDate) Then
                    EFTStart = GetDateValue(Format(CDate(ActiveProxy.StartDate), "yyyy-MM-dd"))
                Else
                    EFTStart = GetDateValue(ActiveProxy.StartDate)
                End If


            End If

            EFTEnd = 0
            ' A cached EndDate that CDate cannot parse lands in the Catch, leaving EFTEnd at 0 and
            ' switching userCompressingTimescale off.
            Try
                If ActiveProxy.EndDate <> "" Then
                    If ActiveChart.userCompressingTimescale Then
                        If Not IsLeapYear(ActiveProxy.EndDate) Then
                            EFTEnd = GetDateValue(Format(CDate(ActiveProxy.EndDate), "yyyy-MM-dd"))
                        Else
                            EFTEnd = GetDateValue(ActiveProxy.EndDate)
                        End If
                    Else
                        If Not IsLeapYear(ActiveProxy.EndDate) Then
                            EFTEnd = GetDateValue(Format(CDate(ActiveProxy.EndDate), "yyyy-MM-dd"))
                        Else
                            EFTEnd = GetDateValue(ActiveProxy.EndDate)
                        End If
                    End If
                End If
            Catch ex As Exception
                ActiveChart.userCompressingTimescale = False
            End Try



            ' Set default start end date
            datProxy = True

            ' Range comparison runs only for a proxy marked modified that has both cached dates;
            ' otherwise the branches below request the user's whole range.
            If ActiveProxy IsNot Nothing AndAlso proxyModified Then
                If ActiveProxy.StartDate <> "" AndAlso ActiveProxy.EndDate <> "" Then
                    ActiveProxy.StartDateRetrieve = ActiveChart.StartDate
                    ActiveProxy.EndDateRetrieve = ActiveChart.EndDate

                    ' Example with EFTStart 100 and EFTEnd 200: a user start of 50 gives 1 and
                    ' retrieval starts at the chart start; 150 gives 2 and keeps the chart start
                    ' set just above; 250 gives 3 and retrieval starts at the cached StartDate.
                    If userStartSearch < EFTStart Then
                        searchCache = 1
                        ActiveProxy.StartDateRetrieve = ActiveChart.StartDate
                    ElseIf (userStartSearch >= EFTStart) AndAlso (userStartSearch < EFTEnd) Then
                        searchCache = 2

                    Else
                        searchCache = 3
                        ActiveProxy.StartDateRetrieve = ActiveProxy.StartDate

                    End If

                    ' Same example for the end: a user end of 80 gives 1, and retrieval ends at
                    ' the cached StartDate; 150 gives 2 and keeps the chart end; 300 gives 3,
                    ' ending at the chart start while compressing the timescale and at the chart
                    ' end otherwise.
                    If userEndSearch < EFTStart Then
                        searchProxy = 1
                        ActiveProxy.EndDateRetrieve = ActiveProxy.StartDate

                    Else
                        If userEndSearch >= EFTStart AndAlso userEndSearch <= EFTEnd Then
                            searchProxy = 2

                        Else

                            searchProxy = 3

                            If ActiveChart.userCompressingTimescale Then
                                ActiveProxy.EndDateRetrieve = ActiveChart.StartDate
                            Else
                                ActiveProxy.EndDateRetrieve = ActiveChart.EndDate
                            End If
                        End If

                    End If


                    ' Refixing Star End date
                    If searchCache = 1 AndAlso searchProxy = 1 Then ActiveProxy.EndDateRetrieve = ActiveProxy.StartDate

                    ' Arranging start end date sequence wise could cause false at wrong time depends on the start end date sequence..
                    If searchCache >= 2 AndAlso ActiveChart.userCompressingTimescale Then
                        datProxy = False
                    Else
                        datProxy = True
                    End If
                Else
                    ' One cached date is empty, so there is no range to compare and the whole
                    ' chart range is requested.
                    ActiveProxy.StartDateRetrieve = ActiveChart.StartDate
                    ActiveProxy.EndDateRetrieve = ActiveChart.EndDate
                End If
            Else
                ' A proxy that was not marked modified is replaced, and the whole chart range is
                ' requested.
                ActiveProxy = GetNewProxy()
                ActiveProxy.StartDateRetrieve = ActiveChart.StartDate
                ActiveProxy.EndDateRetrieve = ActiveChart.EndDate
            End If
            ' The control state is set to UserRequestSymbol before the fetch step at the end of
            ' the method.
            ControlState = mdlGlobal.ControlStates.UserRequestSymbol
            ' Performance end
            If userEndSearch < GetDateValue(ActiveChart.ServerDate) Then
                ' A request ending before the server date turns realtime mode off; this method
                ' never turns it on.
                RealtimeMode = False
            End If

            ' Debug timing block
            If Debugging Then
                ' .NET ticks are 100 ns, so dividing by 10,000,000 gives seconds: 25,000,000
                ' elapsed ticks logs "2.5 seconds". Each run is appended to Debug.txt under
                ' CachePath, and SumTicks adds up across calls.
                StartTicks = Now.Ticks - StartTicks
                SumTicks = SumTicks + StartTicks
                w = New StreamWriter(String.Concat(CachePath, "Debug.txt"), True)
                w.WriteLine("CacheChecking : " & StartTicks / 10000000.0 & " seconds.")
                w.Close()
            End If

            ' A proxy with no items has no real cached range, so its dates are cleared and a
            ' refresh is forced.
            If ActiveProxy.Items.Count = 0 Then
                datProxy = True
                ActiveProxy.StartDate = ""
                ActiveProxy.EndDate = ""
            End If


            Try
                ' This is a one-way switch. For daily charts using the calendar-view limit, once
                ' PeriodIntervals is within PeriodLimitCalendarView but the cache holds more than
                ' PeriodLimitRecordCalendarView items, the control moves to default-record
                ' display. For example, 3 intervals against a limit of 5, with 600 items against
                ' 500, flips both flags. Errors here are ignored.
                If (booFlagUserDelete = False AndAlso UseLimitCalendarView AndAlso AlwayDisplayDefaultRecord = False AndAlso PeriodType = Chart.Period.Day AndAlso PeriodIntervals <= PeriodLimitCalendarView AndAlso ActiveProxy.GetItemCount > PeriodLimitRecordCalendarView) Then
                    AlwayDisplayDefaultRecord = True
                    UseLimitCalendarView = False
                End If
            Catch ex As Exception

            End Try

            ' <---------------------------------------------------------------------------------------------------------------------------------->



            If ActiveChart.userCompressingTimescale = False AndAlso AlwayDisplayDefaultRecord AndAlso ActiveChart.userChangePeriod = False Then

                ' Set limit record based on active chart periods
                ActiveProxy.LimitRecords = PeriodConfiguration(ActiveChart.PeriodType).LimitLoadHistorical
                ' LimitRecords keeps the configured load size, but DisplayRecords is capped:
                ' LimitLoadHistorical 1000 with MaxLoadHistorical 500 gives LimitRecords 1000 and
                ' DisplayRecords 500.
                ActiveProxy.DisplayRecords = PeriodConfiguration(ActiveChart.PeriodType).LimitLoadHistorical

                If ActiveProxy.DisplayRecords > PeriodConfiguration(ActiveChart.PeriodType).MaxLoadHistorical Then
                    ActiveProxy.DisplayRecords = PeriodConfiguration(ActiveChart.PeriodType).MaxLoadHistorical
                End If

                ' Retrieval now starts at the cached end date, replacing the start chosen by the
                ' range comparison.
                If ActiveProxy.EndDate <> "" Then
                    ' Must have !!!
                    ActiveProxy.StartDateRetrieve = ActiveProxy.EndDate
                End If

                ' RetryLoad is cleared whenever the default record limits are applied.
                ActiveProxy.RetryLoad = False

            End If

            ' <---------------------------------------------------------------------------------------------------------------------------------->



            ' Add by 10/09/2007
            If ActiveChart.userCompressingTimescale = False AndAlso AlwayDisplayDefaultRecord = False AndAlso ActiveChart.userChangePeriod Then
                ActiveProxy.LimitRecords = 0
            End If

            ' Add by 10/06/2007
            If AlwayDisplayDefaultRecord = False Then
                ' Whenever default-record display is off, no record limit applies, whatever was
                ' set above.
                ActiveProxy.LimitRecords = 0
            End If

            ' Compressing the timescale always ends in RefreshData, whatever the range comparison
            ' decided.
            If ActiveChart.userCompressingTimescale = True Then datProxy = True


            ' Runs after the proxy's limits and dates are settled and before they are snapshotted
            ' for the indicator checks.
            ActiveChart.UpdateCurrentUsingData()


            ' These snapshot the cached range before the indicator blocks may clear StartDate and
            ' EndDate. Each block then narrows them: start to the later date, end to the earlier,
            ' and an empty extra-data date replaces them.
            proxyActStart = ActiveProxy.StartDate
            proxyActEnd = ActiveProxy.EndDate

            ' Add - 10/14/2008
            ' Dated Cache
            ' Add - 4/22/2008
            ' All kind of Indicator require retrieve data from webservice

            ' Add - 11/11/2011
            ' Must be check before the calling of GetData

            For Each comp As Indicator In ActiveChart.Indicators

                ' Cache checking after ProxyString updated

                Dim itg As Technical
                ' One indicator may set several flags; each flag runs its own block in turn, so
                ' the last block that runs decides the final proxy state.
                itg = comp.ObjProperty

                ' 11/11/2011
                If itg.UsingIR Then
                    ' In every indicator block, retrieval is reset to the chart's own start date,
                    ' overriding any start chosen above.
                    ActiveProxy.StartDateRetrieve = ActiveChart.StartDate
                    If proxyActStart = "" Then proxyActStart = ActiveProxy.StartDateIR
                    If proxyActEnd = "" Then proxyActEnd = ActiveProxy.EndDateIR

                    ' Example: proxyActStart "2010-01-01" with StartDateIR "2010-06-01" becomes
                    ' "2010-06-01"; an empty EndDateIR makes proxyActEnd empty.
                    If ActiveProxy.StartDateIR = "" OrElse GetDateValue(ActiveProxy.StartDateIR) > GetDateValue(proxyActStart) Then proxyActStart = ActiveProxy.StartDateIR
                    If ActiveProxy.EndDateIR = "" OrElse GetDateValue(ActiveProxy.EndDateIR) < GetDateValue(proxyActEnd) Then proxyActEnd = ActiveProxy.EndDateIR

                    ' Cached dates are cleared unless the user is deleting. The range comparison
                    ' has already used them, so clearing affects only code that reads the proxy
                    ' later.
                    If booFlagUserDelete = False Then
                        ' If have problem in InterestRate Delete, need to remove the datestart/endstart
                        ActiveProxy.StartDate = ""
                        ActiveProxy.EndDate = ""
                    End If
                End If

                ' 11/11/2011
                If itg.UsingNews Then
                    ' Same pattern as above, using the news date range.
                    ActiveProxy.StartDateRetrieve = ActiveChart.StartDate
                    If proxyActStart = "" Then proxyActStart = ActiveProxy.StartDateNews
                    If proxyActEnd = "" Then proxyActEnd = ActiveProxy.EndDateNews

                    If ActiveProxy.StartDateNews = "" OrElse GetDateValue(ActiveProxy.StartDateNews) > GetDateValue(proxyActStart) Then proxyActStart = ActiveProxy.StartDateNews
                    If ActiveProxy.EndDateNews = "" OrElse GetDateValue(ActiveProxy.EndDateNews) < GetDateValue(proxyActEnd) Then proxyActEnd = ActiveProxy.EndDateNews

                    If booFlagUserDelete = False Then
                        ' If have problem in InterestRate Delete, need to remove the datestart/endstart
                        ActiveProxy.StartDate = ""
                        ActiveProxy.EndDate = ""
                    End If
                End If


                ' 11/11/2011
                If itg.usingBuySell Then
                    ' Check the presence of Buy/Sell Indicator
                    ActiveProxy.CheckBuySell()

                    ' Runs after CheckBuySell, so the buy/sell dates read here are those present
                    ' after that call.
                    ActiveProxy.StartDateRetrieve = ActiveChart.StartDate
                    If proxyActStart = "" Then proxyActStart = ActiveProxy.StartDateBuySell
                    If proxyActEnd = "" Then proxyActEnd = ActiveProxy.EndDateBuySell

                    If ActiveProxy.StartDateBuySell = "" OrElse GetDateValue(ActiveProxy.StartDateBuySell) > GetDateValue(proxyActStart) Then proxyActStart = ActiveProxy.StartDateBuySell
                    If ActiveProxy.EndDateBuySell = "" OrElse GetDateValue(ActiveProxy.EndDateBuySell) < GetDateValue(proxyActEnd) Then proxyActEnd = ActiveProxy.EndDateBuySell

                    If booFlagUserDelete = False Then
                        ' If have problem in InterestRate Delete, need to remove the datestart/endstart
                        ActiveProxy.StartDate = ""
                        ActiveProxy.EndDate = ""
                        ' NotFirstGETBS is set only together with clearing the cached dates.
                        ActiveProxy.NotFirstGETBS = True
                    End If
                End If

                ' 11/11/2011
                If itg.UsingRIGHTS Then
                    ' Check the presence of Rights Indicator
                    ActiveProxy.CheckRIGHTS()

                    ' Runs after CheckRIGHTS; same narrowing pattern, using the rights date range.
                    ActiveProxy.StartDateRetrieve = ActiveChart.StartDate
                    If proxyActStart = "" Then proxyActStart = ActiveProxy.StartDateRIGHTS
                    If proxyActEnd = "" Then proxyActEnd = ActiveProxy.EndDateRIGHTS

                    If ActiveProxy.StartDateRIGHTS = "" OrElse GetDateValue(ActiveProxy.StartDateRIGHTS) > GetDateValue(proxyActStart) Then proxyActStart = ActiveProxy.StartDateRIGHTS
                    If ActiveProxy.EndDateRIGHTS = "" OrElse GetDateValue(ActiveProxy.EndDateRIGHTS) < GetDateValue(proxyActEnd) Then proxyActEnd = ActiveProxy.EndDateRIGHTS

                    If booFlagUserDelete = False Then
                        ' If have problem in InterestRate Delete, need to remove the datestart/endstart
                        ActiveProxy.StartDate = ""
                        ActiveProxy.EndDate = ""
                        ' NotFirstGETRIGHTS is set only together with clearing the cached dates.
                        ActiveProxy.NotFirstGETRIGHTS = True
                    End If
                End If


                ' 11/11/2011
                If itg.UsingPSIMS Then
                    ' Check the presence of Psims
                    ActiveProxy.CheckPSIMSTimestamp()
                    ' Runs after CheckPSIMSTimestamp; same pattern, using the PSIMS date range.
                    ActiveProxy.StartDateRetrieve = ActiveChart.StartDate
                    If proxyActStart = "" Then proxyActStart = ActiveProxy.StartDatePSIMS
                    If proxyActEnd = "" Then proxyActEnd = ActiveProxy.EndDatePSIMS

                    If ActiveProxy.StartDatePSIMS = "" OrElse GetDateValue(ActiveProxy.StartDatePSIMS) > GetDateValue(proxyActStart) Then proxyActStart = ActiveProxy.StartDatePSIMS
                    If ActiveProxy.EndDatePSIMS = "" OrElse GetDateValue(ActiveProxy.EndDatePSIMS) < GetDateValue(proxyActEnd) Then proxyActEnd = ActiveProxy.EndDatePSIMS

                    If booFlagUserDelete = False Then
                        ' If have problem in InterestRate Delete, need to remove the datestart/endstart
                        ActiveProxy.StartDate = ""
                        ActiveProxy.EndDate = ""
                    End If
                End If


                ' 11/11/2011
                If itg.UsingFUNDAMENTAL Then

                    ' Called before the FUNDAMENTAL dates are read in this block.
                    ActiveProxy.CheckFUNDAMENTAL()


                    ActiveProxy.StartDateRetrieve = ActiveChart.StartDate
                    If proxyActStart = "" Then proxyActStart = ActiveProxy.StartDateFUNDAMENTAL
                    If proxyActEnd = "" Then proxyActEnd = ActiveProxy.EndDateFUNDAMENTAL

                    If ActiveProxy.StartDateFUNDAMENTAL = "" OrElse GetDateValue(ActiveProxy.StartDateFUNDAMENTAL) > GetDateValue(proxyActStart) Then proxyActStart = ActiveProxy.StartDateFUNDAMENTAL
                    If ActiveProxy.EndDateFUNDAMENTAL = "" OrElse GetDateValue(ActiveProxy.EndDateFUNDAMENTAL) < GetDateValue(proxyActEnd) Then proxyActEnd = ActiveProxy.EndDateFUNDAMENTAL

                    If booFlagUserDelete = False Then
                        ' If have problem in InterestRate Delete, need to remove the datestart/endstart
                        ActiveProxy.StartDate = ""
                        ActiveProxy.EndDate = ""
                    End If
                End If

                If itg.UsingFundDataIndi Then
                    ' Runs before the fund-data dates are read; the same narrowing and clearing
                    ' follow.
                    ActiveProxy.CheckFundDataTimestamp()
                    ActiveProxy.StartDateRetrieve = ActiveChart.StartDate

                    If proxyActStart = "" Then proxyActStart = ActiveProxy.StartDateFundData
                    If proxyActEnd = "" Then proxyActEnd = ActiveProxy.EndDateFundData


                    If ActiveProxy.StartDateFundData = "" OrElse GetDateValue(ActiveProxy.StartDateFundData) > GetDateValue(proxyActStart) Then proxyActStart = ActiveProxy.StartDateFundData
                    If ActiveProxy.EndDateFundData = "" OrElse GetDateValue(ActiveProxy.EndDateFundData) < GetDateValue(proxyActEnd) Then proxyActEnd = ActiveProxy.EndDateFundData

                    If booFlagUserDelete = False Then
                        ' If have problem in InterestRate Delete, need to remove the datestart/endstart
                        ActiveProxy.StartDate = ""
                        ActiveProxy.EndDate = ""
                    End If
                End If


                ' 11/11/2011
                If itg.UsingCostAVGFundFlow Then
                    ' Called before the CostAVGFundFlow dates are read; same pattern follows.
                    ActiveProxy.CheckCostAVGFundFlowimestamp()
                    ActiveProxy.StartDateRetrieve = ActiveChart.StartDate
                    If proxyActStart = "" Then proxyActStart = ActiveProxy.StartDateCostAVGFundFlow
                    If proxyActEnd = "" Then proxyActEnd = ActiveProxy.EndDateCostAVGFundFlow

                    If ActiveProxy.StartDateCostAVGFundFlow = "" OrElse GetDateValue(ActiveProxy.StartDateCostAVGFundFlow) > GetDateValue(proxyActStart) Then proxyActStart = ActiveProxy.StartDateCostAVGFundFlow
                    If ActiveProxy.EndDateCostAVGFundFlow = "" OrElse GetDateValue(ActiveProxy.EndDateCostAVGFundFlow) < GetDateValue(proxyActEnd) Then proxyActEnd = ActiveProxy.EndDateCostAVGFundFlow

                    If booFlagUserDelete = False Then
                        ' If have problem in InterestRate Delete, need to remove the datestart/endstart
                        ActiveProxy.StartDate = ""
                        ActiveProxy.EndDate = ""
                    End If
                End If

                ' 11/11/2011
                If itg.RequiredPremium Then
                    ' Check the presence of Premium Volume
                    ActiveProxy.CheckPremium()
                    ' Runs after CheckPremium. Empty snapshot dates are filled from the Reference
                    ' range, then narrowed by the Premium range.
                    ActiveProxy.StartDateRetrieve = ActiveChart.StartDate
                    If proxyActStart = "" Then proxyActStart = ActiveProxy.StartDateReference
                    If proxyActEnd = "" Then proxyActEnd = ActiveProxy.EndDateReference

                    If ActiveProxy.StartDatePremium = "" OrElse GetDateValue(ActiveProxy.StartDatePremium) > GetDateValue(proxyActStart) Then proxyActStart = ActiveProxy.StartDatePremium
                    If ActiveProxy.EndDatePremium = "" OrElse GetDateValue(ActiveProxy.EndDatePremium) < GetDateValue(proxyActEnd) Then proxyActEnd = ActiveProxy.EndDatePremium

                    If booFlagUserDelete = False Then
                        ' If have problem in InterestRate Delete, need to remove the datestart/endstart
                        ActiveProxy.StartDate = ""
                        ActiveProxy.EndDate = ""
                    End If
                End If


                ' 11/11/2011
                If itg.UsingReference Then

                    ' Called before the Reference dates are read in this block.
                    ActiveProxy.CheckReferenceTimestamp()

                    ActiveProxy.StartDateRetrieve = ActiveChart.StartDate
                    If proxyActStart = "" Then proxyActStart = ActiveProxy.StartDateReference
                    If proxyActEnd = "" Then proxyActEnd = ActiveProxy.EndDateReference

                    If ActiveProxy.StartDateReference = "" OrElse GetDateValue(ActiveProxy.StartDateReference) > GetDateValue(proxyActStart) Then proxyActStart = ActiveProxy.StartDateReference
                    If ActiveProxy.EndDateReference = "" OrElse GetDateValue(ActiveProxy.EndDateReference) < GetDateValue(proxyActEnd) Then proxyActEnd = ActiveProxy.EndDateReference

                    If booFlagUserDelete = False Then
                        ' If have problem in InterestRate Delete, need to remove the datestart/endstart
                        ActiveProxy.StartDate = ""
                        ActiveProxy.EndDate = ""
                    End If
                End If

                ' 11/11/2011
                If itg.usingUnderlyingSymbol Then
                    ' Check the presence of the underlying symbol
                    ActiveProxy.CheckUnderlyingSymbol()
                    ' Runs after CheckUnderlyingSymbol; same pattern, using the underlying-symbol
                    ' date range.
                    ActiveProxy.StartDateRetrieve = ActiveChart.StartDate
                    If proxyActStart = "" Then proxyActStart = ActiveProxy.StartDateUnderLyingSymbol
                    If proxyActEnd = "" Then proxyActEnd = ActiveProxy.EndDateUnderLyingSymbol

                    If ActiveProxy.StartDateUnderLyingSymbol = "" OrElse GetDateValue(ActiveProxy.StartDateUnderLyingSymbol) > GetDateValue(proxyActStart) Then proxyActStart = ActiveProxy.StartDateUnderLyingSymbol
                    If ActiveProxy.EndDateUnderLyingSymbol = "" OrElse GetDateValue(ActiveProxy.EndDateUnderLyingSymbol) < GetDateValue(proxyActEnd) Then proxyActEnd = ActiveProxy.EndDateUnderLyingSymbol

                    If booFlagUserDelete = False Then
                        ' If have problem in InterestRate Delete, need to remove the datestart/endstart
                        ActiveProxy.StartDate = ""
                        ActiveProxy.EndDate = ""
                    End If
                End If

                If itg.usingAccumOpentInt Then
                    ' Check the presence of accumulated open interest
                    ' <---------------------------------------------------------------------------------------------------------------------------------->
                    ActiveProxy.CheckAccumOpent()
                    ' <---------------------------------------------------------------------------------------------------------------------------------->
                    ActiveProxy.StartDateRetrieve = ActiveChart.StartDate
                    ' Runs after CheckAccumOpent; same pattern, using the accumulated open
                    ' interest range.
                    If proxyActStart = "" Then proxyActStart = ActiveProxy.StartDateAccumOPENINT
                    If proxyActEnd = "" Then proxyActEnd = ActiveProxy.EndDateAccumOPENINT

                    If ActiveProxy.StartDateAccumOPENINT = "" OrElse GetDateValue(ActiveProxy.StartDateAccumOPENINT) > GetDateValue(proxyActStart) Then proxyActStart = ActiveProxy.StartDateAccumOPENINT
                    If ActiveProxy.EndDateAccumOPENINT = "" OrElse GetDateValue(ActiveProxy.EndDateAccumOPENINT) < GetDateValue(proxyActEnd) Then proxyActEnd = ActiveProxy.EndDateAccumOPENINT

                    If booFlagUserDelete = False Then
                        ' If have problem in InterestRate Delete, need to remove the datestart/endstart
                        ActiveProxy.StartDate = ""
                        ActiveProxy.EndDate = ""
                    End If
                End If
            Next
            ' <---------------------------------------------------------------------------------------------------------------------------------->

            ' 11/11/2011
            ' Call GetDataTimer after prepared all the proxy string and updated proxy datestart/date

            ' Call GetDataTimer (If any missing data from cache check)
            If datProxy Then

                ' <---------------------------------------------------------------------------------------------------------------------------------->
                RefreshData()
            Else

                ' The download manager is created once and linked back to this chart through
                ' MainChart; later calls reuse it.
                If (frmDownloadData Is Nothing) Then
                    frmDownloadData = New frmDownloadManager
                    frmDownloadData.MainChart = Me
                End If
                usingKeyUpDown = False
            End If

            ' <---------------------------------------------------------------------------------------------------------------------------------->

        Catch ex As Exception
            ' The log entry joins the declaring type, the method, the message and the line from
            ' GetErrorLineNumber, separated by ", " and " : ".
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try


    End Sub

#End Region

End Class
