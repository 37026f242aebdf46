' Keeps one symbol's chart history as comma-separated records in a sorted list keyed by a Long
' built from each record's first field, and serializes it through the SerializeProvider base.
' Incoming pipe-separated text enters through UpdateProxyData, which hands each record to
' UpdateValue to either add it or merge it field by field into the record already stored under the
' same key, and then optionally saves. Save calls Push to copy the sorted records into the public
' Items list before the base class writes. Pop rebuilds the sorted list from Items, so Items
' matches the live records only right after Push. The Check methods scan adjacent record pairs
' from newest to oldest to set public start and end date strings for single data categories. The
' Get methods read records by key, by index or by date range and join slices with pipes.
Imports TorneRel.Libraries
Imports TorneRel.Libraries.TechnicalAnalysis

''' <summary>
''' Save is overridden so that Push runs first, making the Items list that gets serialized match the
''' current sorted records.
''' </summary>
Public Class Proxy
    Inherits Serialization.Graph.SerializeProvider

    ''' <summary>
    ''' Serialized snapshot of the records: Push fills it, Pop and ResetAllItemValue read it, and
    ''' the read-only Items property returns it by reference so callers can still change its
    ''' contents.
    ''' </summary>
    Private _Items As New List(Of ProxyItem)
    ''' <summary>
    ''' Live store of records. SortedList keeps keys ascending, so index 0 is the oldest key and
    ''' Count - 1 the newest; every index-based method and every backward Check scan depends on that
    ''' order. Each value is a comma-joined record whose field 0 is the date text the key was built
    ''' from.
    ''' </summary>
    Private WorkingItems As New SortedList(Of Long, String)
    Private _Title As String = ""
    ''' <summary>
    ''' Recomputed by Push from the first and last copied records, so a value set through StartDate
    ''' or EndDate lasts only until the next Push or Save.
    ''' </summary>
    Private _StartDate As String = ""
    Private _EndDate As String = ""
    Private _StartDateRetrieve As String = ""
    Private _EndDateRetrieve As String = ""
    Private _SymbolBroadcastIndex As Integer = 0
    Private _SymbolType As Integer = 0
    Private _BoardLot As Short = 0
    Private _Multiplier As Integer = 0
    Private _ConversionRatio As Double = 0
    Private _LastEventTimestamp As String = ""
    ''' <summary>
    ''' Count of newest records held back: Push leaves this many off the end of Items, and
    ''' UpdateProxyData skips category date tracking for this many trailing entries of the incoming
    ''' text. At zero nothing is held back.
    ''' </summary>
    Private _RecordExceptCache As Integer = 0
    Private _CompareEnabled As Boolean = False
    Private _RetryLoad As Boolean = False
    ''' <summary>
    ''' Public date-range strings, one start/end pair per data category, written by the Check
    ''' methods and for some categories widened by UpdateProxyData; an empty string means no range
    ''' is known yet.
    ''' </summary>
    Public StartDatePSIMS As String = ""
    Public EndDatePSIMS As String = ""
    Public StartDateFundData As String = ""
    Public EndDateFundData As String = ""

    Public StartDateCostAVGFundFlow As String = ""
    Public EndDateCostAVGFundFlow As String = ""

    Public StartDateCostAVGFundFlowTFEX As String = ""
    Public EndDateCostAVGFundFlowTFEX As String = ""

    Public StartDateBuySell As String = ""
    Public EndDateBuySell As String = ""

    Public StartDateRIGHTS As String = ""
    Public EndDateRIGHTS As String = ""

    Public StartDateAccumOPENINT As String = ""
    Public EndDateAccumOPENINT As String = ""

    Public StartDateReference As String = ""
    Public EndDateReference As String = ""

    Public StartDateNews As String = ""
    Public EndDateNews As String = ""

    Public StartDateIR As String = ""
    Public EndDateIR As String = ""

    Public StartDatePremium As String = ""
    Public EndDatePremium As String = ""

    Public StartDateUnderLyingSymbol As String = ""
    Public EndDateUnderLyingSymbol As String = ""

    Public StartDateFUNDAMENTAL As String = ""
    Public EndDateFUNDAMENTAL As String = ""

    Public UnderlyingSymbol As String = ""
    Public NotFirstGETPSIMS As Boolean = False
    Public NotFirstGETPREF As Boolean = False
    Public NotFirstGETBS As Boolean = False
    Public NotFirstGETRIGHTS As Boolean = False
    Public NotFirstGETFUNDFLOW As Boolean = False
    Private _TradingDate As String = ""
    Public Property TradingDate() As String
        Get
            Return _TradingDate
        End Get
        Set(ByVal Value As String)
            _TradingDate = Value
        End Set
    End Property
    Public Property RetryLoad() As Boolean
        Get
            Return _RetryLoad
        End Get
        Set(ByVal Value As Boolean)
            _RetryLoad = Value
        End Set
    End Property
    Public Property CompareEnabled() As Boolean
        Get
            Return _CompareEnabled
        End Get
        Set(ByVal Value As Boolean)
            _CompareEnabled = Value
        End Set
    End Property
    Public Property LastEventTimestamp() As String
        Get
            Return (_LastEventTimestamp)
        End Get
        Set(ByVal Value As String)
            _LastEventTimestamp = Value
        End Set
    End Property
    Private _LimitRecords As Integer = 0
    Public Property LimitRecords() As Integer
        Get
            Return (_LimitRecords)
        End Get
        Set(ByVal Value As Integer)
            _LimitRecords = Value
        End Set
    End Property
    Private _DisplayRecords As Integer = 0
    Public Property DisplayRecords() As Integer
        Get
            Return (_DisplayRecords)
        End Get
        Set(ByVal Value As Integer)
            _DisplayRecords = Value
        End Set
    End Property


    ''' <summary>
    ''' UpdateProxyData stamps this as 2.0 before saving when user caching is on.
    ''' </summary>
    Private _Version As String = ""
    Public Property Version() As String
        Get
            Return _Version
        End Get
        Set(ByVal Value As String)
            _Version = Value
        End Set
    End Property
    Public Property ConversionRatio() As Double
        Get
            Return _ConversionRatio
        End Get
        Set(ByVal Value As Double)
            _ConversionRatio = Value
        End Set
    End Property
    Public Property Multiplier() As Integer
        Get
            Return _Multiplier
        End Get
        Set(ByVal Value As Integer)
            _Multiplier = Value
        End Set
    End Property
    Public Property BoardLot() As Short
        Get
            Return _BoardLot
        End Get
        Set(ByVal Value As Short)
            _BoardLot = Value
        End Set
    End Property
    Public Property SymbolType() As Integer
        Get
            Return _SymbolType
        End Get
        Set(ByVal Value As Integer)
            _SymbolType = Value
        End Set
    End Property
    Public Property SymbolBroadcastIndex() As Integer
        Get
            Return _SymbolBroadcastIndex
        End Get
        Set(ByVal Value As Integer)
            _SymbolBroadcastIndex = Value
        End Set
    End Property
    Public Property EndDateRetrieve() As String
        Get
            Return _EndDateRetrieve
        End Get
        Set(ByVal Value As String)
            _EndDateRetrieve = Value
        End Set
    End Property
    Public Property StartDateRetrieve() As String
        Get
            Return _StartDateRetrieve
        End Get
        Set(ByVal Value As String)
            _StartDateRetrieve = Value
        End Set
    End Property
    Public Property EndDate() As String
        Get
            Return _EndDate
        End Get
        Set(ByVal Value As String)
            _EndDate = Value
        End Set
    End Property
    Public Property StartDate() As String
        Get
            Return _StartDate
        End Get
        Set(ByVal Value As String)
            _StartDate = Value
        End Set
    End Property
    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal Value As String)
            _Title = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the list itself, not a copy, so the Clear and Add calls in Push act on the same
    ''' instance callers hold.
    ''' </summary>
    Public ReadOnly Property Items() As List(Of ProxyItem)
        Get
            Return _Items
        End Get
    End Property
    ''' <summary>
    ''' Rebuilds Items from WorkingItems in key order, leaving off the _RecordExceptCache newest
    ''' records, and sets StartDate and EndDate from the copied range. Items is cleared first, so a
    ''' failure part-way leaves it holding only the records copied so far.
    ''' </summary>
    Public Sub Push()
        Try
            Dim i As Integer
            Items.Clear()
            Dim small_record As Integer = 0
            ' Highest index to copy. Example: 10 records with _RecordExceptCache 2 gives 9,
            ' reduced to 7, so indexes 0 to 7 are copied and the two newest are left out; if Count
            ' - 1 does not exceed the held-back count, no reduction is made.
            small_record = WorkingItems.Count - 1
            If small_record > _RecordExceptCache Then
                small_record = small_record - _RecordExceptCache
            End If
            ' Both dates are cleared so a Push that copies nothing leaves them empty rather than
            ' carrying values from an earlier Push.
            StartDate = "" : EndDate = ""
            ' Needs small_record of at least 1, so with zero or one record nothing is copied and
            ' Items stays empty.
            If small_record > 0 AndAlso small_record <= (WorkingItems.Count - 1) Then
                Dim arr() As String = Nothing
                Dim item As ProxyItem

                For i = 0 To small_record
                    arr = WorkingItems.Values(i).Split(",")
                    ' StartDate takes field 0 of the first copied record whose field 1 is not the
                    ' null marker. EndDate is set only on the last copied record, only when its
                    ' field 1 is not null and StartDate was already set on an earlier pass. CDbl
                    ' throws on a non-numeric field 1, which ends the whole loop through the outer
                    ' Catch.
                    If StartDate = "" AndAlso CDbl(arr(1)) <> Technical.NULL_VALUE Then
                        StartDate = arr(0)
                    ElseIf i = small_record AndAlso CDbl(arr(1)) <> Technical.NULL_VALUE Then
                        EndDate = arr(0)
                    End If
                    ' A failure building one ProxyItem is swallowed so the rest of the records are
                    ' still copied.
                    Try
                        item = New ProxyItem
                        ' Value keeps the full record text and Key its Long key, which is all Pop
                        ' needs to replay the record later.
                        item.Value = WorkingItems.Values(i)
                        item.Key = WorkingItems.Keys(i)
                        Items.Add(item)
                    Catch ex As Exception

                    End Try

                Next
            End If
        Catch ex As Exception
            ' Errors are logged with the declaring type, method signature, message and the text
            ' from GetErrorLineNumber instead of being rethrown; the same pattern closes every
            ' method below.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Inverse of Push: empties WorkingItems and replays every Items entry through UpdateValue in
    ''' list order. Because the merge rules apply, entries sharing a key are merged into one record,
    ''' and an entry for a new key is dropped unless its fields 1 to 4 are all non-empty.
    ''' </summary>
    Public Sub Pop()
        Try
            Dim item As ProxyItem
            WorkingItems.Clear()
            For Each item In Items
                UpdateValue(item.Key, item.Value)
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Merges pipe-separated records into WorkingItems, widening some category date ranges on the
    ''' way, then saves when user caching is on and bSave is True. Each record is comma-separated
    ''' with the date text in field 0.
    ''' </summary>
    Public Sub UpdateProxyData(ByVal Text As String, Optional ByVal bSave As Boolean = True)
        Try
            ' Null or whitespace-only text skips the merge, but the caching and save block after
            ' this Try still runs.
            If Not Text Is Nothing AndAlso Text.Trim <> "" Then
                Dim arr() As String = Nothing
                Dim arrValue() As String = Nothing
                Dim key As Long = 0
                Dim PSIMS As Boolean, News As Boolean, Reference As Boolean, FN As Boolean, IR As Boolean, FF As Boolean, BS As Boolean, BUYSELL As Boolean, DateForRetreiveBacks As String = ""
                PSIMS = False
                News = False
                Reference = False
                FN = False
                BS = False
                IR = False
                FF = False
                BUYSELL = False

                arr = Text.Split("|")
                ' Walks records from last to first. When two records share a key, the later one is
                ' stored first and the earlier one is merged into it, so the earlier record's
                ' non-empty, non-null fields win in UpdateValue.
                For i As Integer = arr.GetLength(0) - 1 To 0 Step -1
                    ' Empty segments, such as the one after a trailing pipe, are skipped.
                    If arr(i) <> "" Then
                        arrValue = arr(i).Split(",")
                        ' The key decides where the record sits in WorkingItems; records whose
                        ' field 0 gives the same key end up merged by UpdateValue.
                        key = GetDateValue(arrValue(0))
                        ' Any failure in the category checks, such as indexing past the end of a
                        ' short record, is swallowed here; it skips the remaining checks for this
                        ' record, but the record is still merged below.
                        Try
                            If i <= (arr.GetLength(0) - 1 - _RecordExceptCache) AndAlso ((arrValue.GetUpperBound(0) >= 16 AndAlso arrValue(16) <> "") OrElse (arrValue.GetUpperBound(0) >= 17 AndAlso arrValue(17) <> "") OrElse (arrValue.GetUpperBound(0) >= 18 AndAlso arrValue(18) <> "") OrElse (arrValue.GetUpperBound(0) >= 24 AndAlso arrValue(24) <> "") OrElse (arrValue.GetUpperBound(0) >= 25 AndAlso arrValue(25) <> "") OrElse (arrValue.GetUpperBound(0) >= 26 AndAlso arrValue(26) <> "") OrElse (arrValue.GetUpperBound(0) >= 29 AndAlso arrValue(29) <> "") OrElse (arrValue.GetUpperBound(0) >= 27 AndAlso arrValue(27) <> "")) Then
                                PSIMS = True
                            End If

                            If i <= (arr.GetLength(0) - 1 - _RecordExceptCache) AndAlso (arrValue.GetUpperBound(0) >= 20 AndAlso arrValue(20) <> "") OrElse (arrValue(22) <> "") OrElse (arrValue(23) <> "") Then
                                News = True
                                ' Widens the news range: start keeps the date text with the
                                ' smallest key seen, end the one with the largest, and the first
                                ' record seen sets both because both start empty. Example: a range
                                ' keyed 20 to 30 and a record keyed 15 moves the start to that
                                ' record's date and leaves the end. Ranges are not reset here, so
                                ' they accumulate across calls.
                                If StartDateNews = "" OrElse key < GetDateValue(StartDateNews) Then
                                    StartDateNews = arrValue(0)
                                End If
                                If EndDateNews = "" OrElse key > GetDateValue(EndDateNews) Then
                                    EndDateNews = arrValue(0)
                                End If
                            End If
                            If i <= (arr.GetLength(0) - 1 - _RecordExceptCache) AndAlso arrValue.GetUpperBound(0) >= 75 Then
                                If (arrValue(88) <> "" OrElse (arrValue(76) <> "" OrElse arrValue(77) <> "" OrElse arrValue(78) <> "" OrElse arrValue(79) <> "" OrElse arrValue(80) <> "" OrElse arrValue(81) <> "" OrElse arrValue(82) <> "" OrElse arrValue(83) <> "" OrElse arrValue(84) <> "" OrElse arrValue(85) <> "" OrElse arrValue(86) <> "" OrElse arrValue(87) <> "" OrElse arrValue(88) <> "" OrElse arrValue(89) <> "" OrElse arrValue(90) <> "" OrElse arrValue(91) <> "" OrElse arrValue(92) <> "")) Then
                                    FN = True
                                    ' Same widening for the fund-data range, applied only to
                                    ' records with at least 76 fields that carry a value in any of
                                    ' fields 76 to 92.
                                    If StartDateFundData = "" OrElse key < GetDateValue(StartDateFundData) Then
                                        StartDateFundData = arrValue(0)
                                    End If
                                    If EndDateFundData = "" OrElse key > GetDateValue(EndDateFundData) Then
                                        EndDateFundData = arrValue(0)
                                    End If
                                End If
                            End If
                            'Reference
                            If i <= (arr.GetLength(0) - 1 - _RecordExceptCache) AndAlso (arrValue.GetUpperBound(0) >= 19 AndAlso arrValue(19) <> "") Then
                                ' A non-empty field 19 widens the reference range the same way.
                                Reference = True
                                If StartDateReference = "" OrElse key < GetDateValue(StartDateReference) Then
                                    StartDateReference = arrValue(0)
                                End If
                                If EndDateReference = "" OrElse key > GetDateValue(EndDateReference) Then
                                    EndDateReference = arrValue(0)
                                End If
                            End If

                            'IR
                            If i <= (arr.GetLength(0) - 1 - _RecordExceptCache) AndAlso (arrValue.GetUpperBound(0) >= 21 AndAlso arrValue(21) <> "") Then
                                ' A non-empty field 21 widens the IR range the same way.
                                IR = True
                                If StartDateIR = "" OrElse key < GetDateValue(StartDateIR) Then
                                    StartDateIR = arrValue(0)
                                End If
                                If EndDateIR = "" OrElse key > GetDateValue(EndDateIR) Then
                                    EndDateIR = arrValue(0)
                                End If
                            End If

                            If i <= (arr.GetLength(0) - 1 - _RecordExceptCache) AndAlso (arrValue.GetUpperBound(0) >= 21 AndAlso arrValue(29) <> "") Then
                                FF = True
                                If StartDateAccumOPENINT = "" OrElse key < GetDateValue(StartDateAccumOPENINT) Then
                                    StartDateAccumOPENINT = arrValue(0)
                                End If
                                If EndDateAccumOPENINT = "" OrElse key > GetDateValue(EndDateAccumOPENINT) Then
                                    EndDateAccumOPENINT = arrValue(0)
                                End If
                            End If

                            If i <= (arr.GetLength(0) - 1 - _RecordExceptCache) AndAlso (arrValue.GetUpperBound(0) >= 21 AndAlso arrValue(11) <> "") Then
                                BUYSELL = True
                                If StartDateBuySell = "" OrElse key < GetDateValue(StartDateBuySell) Then
                                    StartDateBuySell = arrValue(0)
                                End If
                                If EndDateBuySell = "" OrElse key > GetDateValue(EndDateBuySell) Then
                                    EndDateBuySell = arrValue(0)
                                End If
                            End If
                        Catch ex As Exception

                        End Try

                        ' The merge happens whether or not the category checks succeeded, and
                        ' whether or not the record fell inside the held-back tail.
                        UpdateValue(key, arr(i))
                    End If
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
        ' Runs independently of the parsing Try, so a failed parse still saves whatever was merged
        ' before the failure.
        Try
            ' Save here is the override, so Push runs and Items is rebuilt before the base class
            ' writes to Filename.
            If enableUserCaching Then
                Version = "2.0"
                If bSave Then
                    Save(Filename)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' Finds the newest contiguous run of records that carry fields 32 to 35. It scans adjacent
    ''' pairs from newest to oldest, with arr the later record and arry the one before it. Both
    ''' dates are reset first, and with fewer than two records the loop never runs and both stay
    ''' empty.
    ''' </summary>
    Public Sub CheckCostAVGFundFlowimestamp()
        Try
            StartDateCostAVGFundFlow = ""
            EndDateCostAVGFundFlow = ""
            Dim arr() As String = Nothing
            Dim arry() As String = Nothing
            Dim WorkingDateTo As String = "", WorkingDateFrom As String = "", WorkingBuyValue As String = "", WorkingSellValue As String = "", WorkingNetValue As String = "", WorkingAccumValue As String = ""
            For i As Integer = WorkingItems.Count - 1 To 1 Step -1
                arr = WorkingItems.Values(i).Split(",")
                arry = WorkingItems.Values(i - 1).Split(",")
                WorkingDateTo = arr(0)
                WorkingDateFrom = arry(0)

                WorkingBuyValue = ""
                WorkingSellValue = ""
                WorkingNetValue = ""
                WorkingAccumValue = ""
                ' Records that fail the length guard keep the four values empty and so count as
                ' missing.
                If arr.Length >= 35 Then
                    WorkingBuyValue = arr(32)
                    WorkingSellValue = arr(33)
                    WorkingNetValue = arr(34)
                    WorkingAccumValue = arr(35)
                End If

                ' The first pass always lands here because the end date is still empty, which sets
                ' it to the date of the second-newest record. After that, the end keeps moving
                ' back while the start is empty and values are missing; once a complete record has
                ' set the start, the next incomplete one ends the scan. Example: with A, B, C, D
                ' where B, C and D are complete, i = 3 sets the end to C, i = 2 sets the start to
                ' C and i = 1 moves it to B, and index 0 is only ever read as the earlier half of
                ' a pair.
                If (StartDateCostAVGFundFlow = "" AndAlso (WorkingBuyValue = "" OrElse WorkingSellValue = "" OrElse WorkingNetValue = "" OrElse WorkingAccumValue = "" OrElse WorkingBuyValue = Technical.NULL_VALUE.ToString OrElse WorkingSellValue = Technical.NULL_VALUE.ToString OrElse WorkingNetValue = Technical.NULL_VALUE.ToString OrElse WorkingAccumValue = Technical.NULL_VALUE.ToString)) OrElse EndDateCostAVGFundFlow = "" Then
                    EndDateCostAVGFundFlow = WorkingDateFrom
                ElseIf WorkingBuyValue = "" OrElse WorkingSellValue = "" OrElse WorkingNetValue = "" OrElse WorkingAccumValue = Technical.NULL_VALUE.ToString Then
                    Exit For
                Else
                    StartDateCostAVGFundFlow = WorkingDateTo
                End If

            Next
            ' When no complete record was found, the start falls back to the end, giving a
            ' zero-length range, or two empty strings if nothing was scanned.
            If StartDateCostAVGFundFlow = "" Then
                StartDateCostAVGFundFlow = EndDateCostAVGFundFlow
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Same newest-to-oldest scan as the method above, with completeness judged on fields 48, 49
    ''' and 50.
    ''' </summary>
    Public Sub CheckCostAVGFundFlowTFEXimestamp()
        Try
            StartDateCostAVGFundFlow = ""
            EndDateCostAVGFundFlow = ""
            Dim arr() As String = Nothing
            Dim arry() As String = Nothing
            Dim WorkingDateTo As String = "", WorkingDateFrom As String = ""
            Dim WorkingOPENINT As String = "", WorkingVOLUME As String = "", WorkingVALUE As String = ""
            For i As Integer = WorkingItems.Count - 1 To 1 Step -1
                arr = WorkingItems.Values(i).Split(",")
                arry = WorkingItems.Values(i - 1).Split(",")
                WorkingDateTo = arr(0)
                WorkingDateFrom = arry(0)

                WorkingOPENINT = ""
                WorkingVOLUME = ""
                WorkingVALUE = ""
                If arr.Length >= 49 Then
                    WorkingOPENINT = arr(48)
                    WorkingVOLUME = arr(49)
                    WorkingVALUE = arr(50)
                End If

                If (StartDateCostAVGFundFlow = "" AndAlso (WorkingOPENINT = "" OrElse WorkingVOLUME = "" OrElse WorkingVALUE = "" OrElse WorkingOPENINT = Technical.NULL_VALUE.ToString OrElse WorkingVOLUME = Technical.NULL_VALUE.ToString OrElse WorkingOPENINT = Technical.NULL_VALUE.ToString)) OrElse EndDateCostAVGFundFlow = "" Then
                    EndDateCostAVGFundFlow = WorkingDateFrom
                ElseIf WorkingOPENINT = "" OrElse WorkingVOLUME = "" OrElse WorkingVALUE = "" OrElse WorkingVOLUME = Technical.NULL_VALUE.ToString Then
                    Exit For
                Else
                    StartDateCostAVGFundFlow = WorkingDateTo
                End If

            Next
            If StartDateCostAVGFundFlow = "" Then
                StartDateCostAVGFundFlow = EndDateCostAVGFundFlow
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Same scan for the fund-data range. A record counts as complete only when all eighteen values
    ''' read from fields 75 to 92 are non-empty and differ from the null marker; each value is
    ''' trimmed, so a field holding only spaces counts as empty. This resets the range that
    ''' UpdateProxyData widens and replaces it with the scanned result.
    ''' </summary>
    Public Sub CheckFundDataTimestamp()
        Try
            StartDateFundData = ""
            EndDateFundData = ""
            Dim WorkingDateTo As String = "", WorkingDateFrom As String = ""
            Dim WorkingAmount As String = ""
            Dim WorkingPriceEarnings As String = ""
            Dim WorkingDividend As String = ""
            Dim WorkingDividendYield As String = ""
            Dim WorkingBookValue As String = ""
            Dim WorkingEPS As String = "", WorkingBookValue1 As String = "", WorkingDividendPer As String = "", WorkingRETURNONEQUITY As String = ""
            Dim WorkingOpen As String = ""
            Dim WorkingHigh As String = ""
            Dim WorkingLow As String = ""
            Dim WorkingClose As String = ""
            Dim WorkingAVERAGE As String = ""
            Dim WorkingWAP As String = ""
            Dim WorkingCHANGEBASIS As String = ""
            Dim WorkingChange As String = ""
            Dim WorkingVOLUME As String = ""
            Dim arr() As String = Nothing
            Dim arry() As String = Nothing
            For i As Integer = WorkingItems.Count - 1 To 1 Step -1
                arr = WorkingItems.Values(i).Split(",")
                arry = WorkingItems.Values(i - 1).Split(",")
                WorkingDateTo = arr(0)
                WorkingDateFrom = arry(0)

                WorkingAmount = ""
                WorkingPriceEarnings = ""
                WorkingDividend = ""
                WorkingDividendYield = ""
                WorkingBookValue = ""
                WorkingEPS = "" : WorkingBookValue1 = "" : WorkingDividendPer = "" : WorkingRETURNONEQUITY = ""
                WorkingOpen = ""
                WorkingHigh = ""
                WorkingLow = ""
                WorkingClose = ""
                WorkingAVERAGE = ""
                WorkingWAP = ""
                WorkingCHANGEBASIS = ""
                WorkingChange = ""
                WorkingVOLUME = ""
                ' Shorter records leave all eighteen values empty and are therefore incomplete.
                If arr.Length >= 92 Then
                    WorkingAmount = arr(88).Trim
                    WorkingPriceEarnings = arr(81).Trim
                    WorkingDividend = arr(82).Trim
                    WorkingDividendYield = arr(79).Trim
                    WorkingBookValue = arr(76).Trim
                    WorkingEPS = arr(89).Trim : WorkingBookValue1 = arr(84).Trim : WorkingDividendPer = arr(83).Trim : WorkingRETURNONEQUITY = arr(92).Trim
                    WorkingOpen = arr(91).Trim
                    WorkingHigh = arr(90).Trim
                    WorkingLow = arr(80).Trim
                    WorkingClose = arr(86).Trim
                    WorkingAVERAGE = arr(77).Trim
                    WorkingWAP = arr(87).Trim
                    WorkingCHANGEBASIS = arr(78).Trim
                    WorkingChange = arr(75).Trim
                    WorkingVOLUME = arr(85).Trim
                End If

                ' Both branches run the same eighteen tests. The first keeps moving the end back
                ' while nothing complete has been found; the second stops the scan at the first
                ' incomplete record after the start was set.
                If (StartDateFundData = "" AndAlso (WorkingAmount = Technical.NULL_VALUE.ToString OrElse WorkingAmount = "" OrElse WorkingPriceEarnings = Technical.NULL_VALUE.ToString OrElse WorkingPriceEarnings = "" OrElse WorkingDividend = Technical.NULL_VALUE.ToString OrElse WorkingDividend = "" OrElse WorkingDividendYield = Technical.NULL_VALUE.ToString OrElse WorkingDividendYield = "" OrElse WorkingBookValue = Technical.NULL_VALUE.ToString OrElse WorkingBookValue = "" OrElse WorkingEPS = Technical.NULL_VALUE.ToString OrElse WorkingEPS = "" OrElse WorkingBookValue1 = Technical.NULL_VALUE.ToString OrElse WorkingBookValue1 = "" OrElse WorkingDividendPer = Technical.NULL_VALUE.ToString OrElse WorkingDividendPer = "" OrElse WorkingRETURNONEQUITY = Technical.NULL_VALUE.ToString OrElse WorkingRETURNONEQUITY = "" OrElse WorkingOpen = Technical.NULL_VALUE.ToString OrElse WorkingOpen = "" OrElse WorkingHigh = Technical.NULL_VALUE.ToString OrElse WorkingHigh = "" OrElse WorkingLow = Technical.NULL_VALUE.ToString OrElse WorkingLow = "" OrElse WorkingClose = Technical.NULL_VALUE.ToString OrElse WorkingClose = "" OrElse WorkingAVERAGE = Technical.NULL_VALUE.ToString OrElse WorkingAVERAGE = "" OrElse WorkingWAP = Technical.NULL_VALUE.ToString OrElse WorkingWAP = "" OrElse WorkingCHANGEBASIS = Technical.NULL_VALUE.ToString OrElse WorkingCHANGEBASIS = "" OrElse WorkingChange = Technical.NULL_VALUE.ToString OrElse WorkingChange = "" OrElse WorkingVOLUME = Technical.NULL_VALUE.ToString OrElse WorkingVOLUME = "")) OrElse EndDateFundData = "" Then
                    EndDateFundData = WorkingDateFrom
                ElseIf WorkingAmount = Technical.NULL_VALUE.ToString OrElse WorkingAmount = "" OrElse WorkingPriceEarnings = Technical.NULL_VALUE.ToString OrElse WorkingPriceEarnings = "" OrElse WorkingDividend = Technical.NULL_VALUE.ToString OrElse WorkingDividend = "" OrElse WorkingDividendYield = Technical.NULL_VALUE.ToString OrElse WorkingDividendYield = "" OrElse WorkingBookValue = Technical.NULL_VALUE.ToString OrElse WorkingBookValue = "" OrElse WorkingEPS = Technical.NULL_VALUE.ToString OrElse WorkingEPS = "" OrElse WorkingBookValue1 = Technical.NULL_VALUE.ToString OrElse WorkingBookValue1 = "" OrElse WorkingDividendPer = Technical.NULL_VALUE.ToString OrElse WorkingDividendPer = "" OrElse WorkingRETURNONEQUITY = Technical.NULL_VALUE.ToString OrElse WorkingRETURNONEQUITY = "" OrElse WorkingOpen = Technical.NULL_VALUE.ToString OrElse WorkingOpen = "" OrElse WorkingHigh = Technical.NULL_VALUE.ToString OrElse WorkingHigh = "" OrElse WorkingLow = Technical.NULL_VALUE.ToString OrElse WorkingLow = "" OrElse WorkingClose = Technical.NULL_VALUE.ToString OrElse WorkingClose = "" OrElse WorkingAVERAGE = Technical.NULL_VALUE.ToString OrElse WorkingAVERAGE = "" OrElse WorkingWAP = Technical.NULL_VALUE.ToString OrElse WorkingWAP = "" OrElse WorkingCHANGEBASIS = Technical.NULL_VALUE.ToString OrElse WorkingCHANGEBASIS = "" OrElse WorkingChange = Technical.NULL_VALUE.ToString OrElse WorkingChange = "" OrElse WorkingVOLUME = Technical.NULL_VALUE.ToString OrElse WorkingVOLUME = "" Then
                    Exit For
                Else
                    StartDateFundData = WorkingDateTo
                End If

            Next
            If StartDateFundData = "" Then
                StartDateFundData = EndDateFundData
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' Same scan for the PSIMS range; completeness depends on fields 16, 17 and 18 being non-empty
    ''' and not the null marker.
    ''' </summary>
    Public Sub CheckPSIMSTimestamp()
        Try
            StartDatePSIMS = ""
            EndDatePSIMS = ""
            Dim arr() As String = Nothing
            Dim arry() As String = Nothing
            Dim WorkingDateTo As String = "", WorkingDateFrom As String = "", WorkingNAV As String = "", WorkingCHANGEDPERCENT As String = "", WorkingCHANGEDVALUE As String = "", WorkingVALUATION As String = ""
            For i As Integer = WorkingItems.Count - 1 To 1 Step -1
                arr = WorkingItems.Values(i).Split(",")
                arry = WorkingItems.Values(i - 1).Split(",")
                WorkingDateTo = arr(0)
                WorkingDateFrom = arry(0)

                WorkingNAV = ""
                WorkingCHANGEDPERCENT = ""
                WorkingCHANGEDVALUE = ""
                WorkingVALUATION = ""
                If arr.Length >= 35 Then
                    WorkingNAV = arr(17)
                    WorkingCHANGEDPERCENT = arr(16)
                    WorkingCHANGEDVALUE = arr(18)
                    WorkingVALUATION = arr(31)
                End If

                If (StartDatePSIMS = "" AndAlso (WorkingNAV = "" OrElse WorkingCHANGEDPERCENT = "" OrElse WorkingCHANGEDVALUE = "" OrElse WorkingNAV = Technical.NULL_VALUE.ToString OrElse WorkingCHANGEDPERCENT = Technical.NULL_VALUE.ToString OrElse WorkingCHANGEDVALUE = Technical.NULL_VALUE.ToString)) OrElse EndDatePSIMS = "" Then
                    EndDatePSIMS = WorkingDateFrom
                ElseIf WorkingNAV = "" OrElse WorkingCHANGEDPERCENT = "" OrElse WorkingCHANGEDVALUE = "" OrElse WorkingNAV = Technical.NULL_VALUE.ToString OrElse WorkingCHANGEDPERCENT = Technical.NULL_VALUE.ToString OrElse WorkingCHANGEDVALUE = Technical.NULL_VALUE.ToString Then
                    Exit For
                Else
                    StartDatePSIMS = WorkingDateTo
                End If

            Next
            If StartDatePSIMS = "" Then
                StartDatePSIMS = EndDatePSIMS
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Scan over field 13 alone. The field is read with no length check, so a record with fewer
    ''' than 14 fields throws; the Catch logs it and keeps whatever dates were set before that pair.
    ''' </summary>
    Public Sub CheckPremium()
        Try
            StartDatePremium = ""
            EndDatePremium = ""
            Dim arr() As String = Nothing
            Dim arry() As String = Nothing
            Dim WorkingDateTo As String = "", WorkingDateFrom As String = "", WorkingPremiumValue As String = ""
            For i As Integer = WorkingItems.Count - 1 To 1 Step -1
                arr = WorkingItems.Values(i).Split(",")
                arry = WorkingItems.Values(i - 1).Split(",")
                WorkingDateTo = arr(0)
                WorkingDateFrom = arry(0)

                WorkingPremiumValue = ""
                WorkingPremiumValue = arr(13)

                If (StartDatePremium = "" AndAlso (WorkingPremiumValue = "" OrElse WorkingPremiumValue = Technical.NULL_VALUE.ToString)) OrElse EndDatePremium = "" Then
                    StartDatePremium = WorkingDateFrom
                ElseIf WorkingPremiumValue = "" OrElse WorkingPremiumValue = Technical.NULL_VALUE.ToString Then
                    Exit For
                Else
                    StartDatePremium = WorkingDateTo
                End If

            Next
            ' An empty start falls back to the end value.
            If StartDatePremium = "" Then
                StartDatePremium = EndDatePremium
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Scan over field 30. The reset sits outside the Try and the fallback has a Try of its own, so
    ''' the fallback still runs after a logged failure in the scan.
    ''' </summary>
    Public Sub CheckRIGHTS()
        StartDateRIGHTS = ""
        EndDateRIGHTS = ""
        Try
            Dim arr() As String = Nothing
            Dim arry() As String = Nothing
            Dim workingDateTo As String = "", workingDateFrom As String = "", workingPriceRIGHTS As String = ""
            For i As Integer = WorkingItems.Count - 1 To 1 Step -1
                arr = WorkingItems.Values(i).Split(",")
                arry = WorkingItems.Values(i - 1).Split(",")
                workingDateTo = arr(0)
                workingDateFrom = arry(0)
                workingPriceRIGHTS = ""
                ' No length check here: records with fewer than 31 fields throw into the first
                ' Catch.
                workingPriceRIGHTS = arr(30)

                If (StartDateRIGHTS = "" AndAlso (workingPriceRIGHTS = "" OrElse workingPriceRIGHTS = Technical.NULL_VALUE.ToString)) OrElse EndDateRIGHTS = "" Then
                    StartDateUnderLyingSymbol = workingDateFrom
                ElseIf workingPriceRIGHTS = "" OrElse workingPriceRIGHTS = Technical.NULL_VALUE.ToString Then
                    Exit For
                Else
                    StartDateRIGHTS = workingDateTo
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try

        Try
            If StartDateRIGHTS = "" Then
                StartDateRIGHTS = EndDateRIGHTS
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Scan over field 11, laid out like CheckRIGHTS with the fallback in its own Try.
    ''' </summary>
    Public Sub CheckBuySell()
        Try
            StartDateBuySell = ""
            EndDateBuySell = ""
            Dim arr() As String = Nothing
            Dim arry() As String = Nothing
            Dim workingDateTo As String = "", workingDateFrom As String = "", workingPriceBuySell As String = ""
            For i As Integer = WorkingItems.Count - 1 To 1 Step -1
                arr = WorkingItems.Values(i).Split(",")
                arry = WorkingItems.Values(i - 1).Split(",")
                workingDateTo = arr(0)
                workingDateFrom = arry(0)
                workingPriceBuySell = ""
                workingPriceBuySell = arr(11)

                If (StartDateBuySell = "" AndAlso (workingPriceBuySell = "" OrElse workingPriceBuySell = Technical.NULL_VALUE.ToString)) OrElse EndDateBuySell = "" Then
                    StartDateUnderLyingSymbol = workingDateFrom
                ElseIf workingPriceBuySell = "" OrElse workingPriceBuySell = Technical.NULL_VALUE.ToString Then
                    Exit For
                Else
                    StartDateBuySell = workingDateTo
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try

        Try
            If StartDateBuySell = "" Then
                StartDateBuySell = EndDateBuySell
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Scan over field 29. It is skipped when WorkingItems is Nothing or empty, and the fallback is
    ''' in its own Try.
    ''' </summary>
    Public Sub CheckAccumOpent()
        StartDateAccumOPENINT = ""
        EndDateAccumOPENINT = ""
        Try
            Dim arr() As String = Nothing
            Dim arry() As String = Nothing
            Dim workingDateTo As String = "", workingDateFrom As String = "", workingAccumOPENINT As String = ""
            If WorkingItems IsNot Nothing AndAlso WorkingItems.Count > 0 Then
                For i As Integer = WorkingItems.Count - 1 To 1 Step -1
                    arr = WorkingItems.Values(i).Split(",")
                    arry = WorkingItems.Values(i - 1).Split(",")
                    workingDateTo = arr(0)
                    workingDateFrom = arry(0)
                    workingAccumOPENINT = ""
                    workingAccumOPENINT = arr(29)

                    If (StartDateAccumOPENINT = "" AndAlso (workingAccumOPENINT = "" OrElse workingAccumOPENINT = Technical.NULL_VALUE.ToString)) OrElse EndDateAccumOPENINT = "" Then
                        StartDateUnderLyingSymbol = workingDateFrom
                    ElseIf workingAccumOPENINT = "" OrElse workingAccumOPENINT = Technical.NULL_VALUE.ToString Then
                        Exit For
                    Else
                        StartDateAccumOPENINT = workingDateTo
                    End If
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try

        Try
            If StartDateAccumOPENINT = "" Then
                StartDateAccumOPENINT = EndDateAccumOPENINT
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Scan over field 28. The fallback shares the scan's Try, so an exception in the scan also
    ''' skips the fallback.
    ''' </summary>
    Public Sub CheckUnderlyingSymbol()
        StartDateUnderLyingSymbol = ""
        EndDateUnderLyingSymbol = ""
        Try
            Dim arr() As String = Nothing
            Dim arry() As String = Nothing
            Dim workingDateTo As String = "", workingDateFrom As String = "", workingUnderlyingSymbol As String = ""
            If WorkingItems IsNot Nothing AndAlso WorkingItems.Count > 0 Then
                For i As Integer = WorkingItems.Count - 1 To 1 Step -1
                    arr = WorkingItems.Values(i).Split(",")
                    arry = WorkingItems.Values(i - 1).Split(",")
                    workingDateTo = arr(0)
                    workingDateFrom = arry(0)
                    workingUnderlyingSymbol = ""
                    workingUnderlyingSymbol = arr(28)

                    If (StartDateUnderLyingSymbol = "" AndAlso (workingUnderlyingSymbol = "" OrElse workingUnderlyingSymbol = Technical.NULL_VALUE.ToString)) OrElse EndDateUnderLyingSymbol = "" Then
                        StartDateUnderLyingSymbol = workingDateFrom
                    ElseIf workingUnderlyingSymbol = "" OrElse workingUnderlyingSymbol = Technical.NULL_VALUE.ToString Then
                        Exit For
                    Else
                        StartDateUnderLyingSymbol = workingDateTo
                    End If
                Next
            End If
            If StartDateUnderLyingSymbol = "" Then
                StartDateUnderLyingSymbol = EndDateUnderLyingSymbol
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Scan over field 74 with explicit guards: records with 74 or fewer fields read as empty
    ''' instead of throwing.
    ''' </summary>
    Public Sub CheckFUNDAMENTAL()
        Try
            StartDateFUNDAMENTAL = ""
            EndDateFUNDAMENTAL = ""
            Dim arr() As String = Nothing
            Dim arry() As String = Nothing
            Dim WorkingDateTo As String = "", WorkingDateFrom As String = "", WorkingFUNDAMENTAL As String = ""
            If WorkingItems IsNot Nothing AndAlso WorkingItems.Count > 0 Then
                For i As Integer = WorkingItems.Count - 1 To 1 Step -1
                    ' Pairs where either stored string is Nothing are skipped rather than split.
                    If i >= WorkingItems.Count OrElse i - 1 < 0 OrElse WorkingItems.Values(i) Is Nothing OrElse WorkingItems.Values(i - 1) Is Nothing Then Continue For
                    arr = WorkingItems.Values(i).Split(",")
                    arry = WorkingItems.Values(i - 1).Split(",")
                    If arr.Length > 0 AndAlso arry.Length > 0 Then
                        WorkingDateTo = arr(0)
                        WorkingDateFrom = arry(0)
                        If arr.Length > 74 Then
                            WorkingFUNDAMENTAL = arr(74)
                        Else
                            WorkingFUNDAMENTAL = ""
                        End If

                        If (StartDateFUNDAMENTAL = "" AndAlso (WorkingFUNDAMENTAL = "" OrElse WorkingFUNDAMENTAL = Technical.NULL_VALUE.ToString)) OrElse EndDateFUNDAMENTAL = "" Then
                            StartDateFUNDAMENTAL = WorkingDateFrom
                        ElseIf WorkingFUNDAMENTAL = "" OrElse WorkingFUNDAMENTAL = Technical.NULL_VALUE.ToString Then
                            Exit For
                        Else
                            StartDateFUNDAMENTAL = WorkingDateTo
                        End If
                    End If
                Next
            End If
            If StartDateFUNDAMENTAL = "" Then
                StartDateFUNDAMENTAL = EndDateFUNDAMENTAL
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Scan over field 19 with its own flow. Until a record with a value is found, the end moves
    ''' back to the earlier date of each pair and the loop continues. The first record with a value
    ''' sets the start, each further one moves the start back, and the first missing one ends the
    ''' scan. Example: with A, B, C where C lacks field 19 and A and B have it, i = 2 sets the end
    ''' to B and i = 1 sets the start to B. Unlike the other scans, the start is never copied from
    ''' the end afterwards.
    ''' </summary>
    Public Sub CheckReferenceTimestamp()
        Try
            Dim arr() As String = Nothing
            Dim arry() As String = Nothing
            Dim WorkingDateTo As String = "", WorkingDateFrom As String = "", WorkingSymbolName As String = ""
            StartDateReference = ""
            EndDateReference = ""
            If WorkingItems IsNot Nothing AndAlso WorkingItems.Count > 0 Then
                For i As Integer = WorkingItems.Count - 1 To 1 Step -1
                    If i >= WorkingItems.Count OrElse i - 1 < 0 OrElse WorkingItems.Values(i) Is Nothing OrElse WorkingItems.Values(i - 1) Is Nothing Then Continue For
                    arr = WorkingItems.Values(i).Split(",")
                    arry = WorkingItems.Values(i - 1).Split(",")
                    If arr.Length > 0 AndAlso arry.Length > 0 Then
                        WorkingDateTo = arr(0)
                        WorkingDateFrom = arry(0)
                        ' Records with 19 or fewer fields read as empty.
                        If arr.Length > 19 Then
                            WorkingSymbolName = arr(19)
                        Else
                            WorkingSymbolName = ""
                        End If

                        If StartDateReference = "" Then
                            If WorkingSymbolName = "" OrElse WorkingSymbolName = Technical.NULL_VALUE.ToString Then
                                EndDateReference = WorkingDateFrom
                                Continue For
                            End If
                        End If

                        If WorkingSymbolName = "" Then
                            Exit For
                        ElseIf WorkingSymbolName = Technical.NULL_VALUE.ToString Then
                            Exit For
                        Else
                            StartDateReference = WorkingDateTo
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Returns the records between two date texts, joined by pipes. Both texts go through
    ''' GetDateValue so they compare on the same scale as the stored keys; the start resolves to the
    ''' first key at or after it, and the end to the last key at or before it.
    ''' </summary>
    Public Function GetProxyString(ByVal _StartDate As String, ByVal _EndDate As String, Optional ByVal IncludeNullValue As Boolean = False) As String
        GetProxyString = ""
        Try
            ' Example: keys 10, 20 and 30 with a start of 15 and an end of 25 give indexes 1 and
            ' 1, so only the record keyed 20 is returned. A start later than every key resolves to
            ' 0, and so does an end earlier than every key.
            Dim startIndex As Integer = GetStartItemIndex(GetDateValue(_StartDate))
            Dim endIndex As Integer = GetEndItemIndex(GetDateValue(_EndDate))

            GetProxyString = Me.GetStringItem(startIndex, endIndex, IncludeNullValue)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try

    End Function

    ''' <summary>
    ''' Returns the newest Records records joined by pipes. Example: 10 records and Records 4 give
    ''' indexes 6 to 9; 3 records and Records 4 clamp the start to 0. Records of 0 makes the start
    ''' equal Count, so the loop in GetStringItem never runs and the result is empty.
    ''' </summary>
    Public Function GetProxyStringByRecords(ByVal Records As Integer, Optional ByVal IncludeNullValue As Boolean = False) As String
        GetProxyStringByRecords = ""
        Try
            Dim startIndex As Integer = WorkingItems.Count - Records
            If WorkingItems.Count < Records Then
                startIndex = 0
            End If
            Dim endIndex As Integer = WorkingItems.Count - 1

            GetProxyStringByRecords = Me.GetStringItem(startIndex, endIndex, IncludeNullValue)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try

    End Function

    ''' <summary>
    ''' The parameters shadow the fields of the same names, so each assignment goes through the
    ''' property and stores the argument.
    ''' </summary>
    Public Sub UpdateProxyDetail(ByVal _Title As String, ByVal _SymbolBroadcastIndex As Integer, ByVal _SymbolType As Integer, ByVal _Multiplier As Integer, ByVal _ConversionRatio As Double, ByVal _StartDate As String, ByVal _EndDate As String)
        Try
            Title = _Title
            SymbolBroadcastIndex = _SymbolBroadcastIndex
            SymbolType = _SymbolType
            Multiplier = _Multiplier
            ConversionRatio = _ConversionRatio
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Push runs first so the base class serializes an Items list that matches WorkingItems minus
    ''' the held-back tail; errors from either step are logged, not rethrown.
    ''' </summary>
    Public Overrides Sub Save(ByVal filename As String)
        Try
            Push()
            MyBase.Save(filename)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The Double key is converted to Long for the lookup. If the lookup throws, the error is
    ''' logged and the function falls through to its default result, False.
    ''' </summary>
    Public Function ContainsValue(ByVal Key As Double) As Boolean
        Try
            If WorkingItems.ContainsKey(Key) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Function
    ''' <summary>
    ''' Adds a record under Key or merges it into the one already there. When merging, each field of
    ''' the new record wins if it is non-empty and not the null marker; otherwise the stored field
    ''' at the same position is kept. The result has as many fields as the new record. Example:
    ''' stored d,1,2,3 and new d,,5, merge to d,1,5,3.
    ''' </summary>
    Public Sub UpdateValue(ByVal Key As Long, ByVal Text As String)
        Dim NewRecord As String = Text
        Dim ExistingRecordArray() As String
        Try
            If ContainsValue(Key) Then
                If WorkingItems.ContainsKey(Key) Then
                    ' A stored empty string is simply replaced by the new text.
                    If WorkingItems(Key) = "" Then
                        WorkingItems(Key) = NewRecord
                    Else
                        ExistingRecordArray = WorkingItems(Key).Split(",")
                        Dim NewRecordArray() As String = Text.Split(",")
                        Dim NewRecordItem As String = ""
                        For i As Integer = 0 To NewRecordArray.GetUpperBound(0)
                            ' Reading a stored record that is shorter than the new one throws for
                            ' that position; the error is swallowed and the loop moves on.
                            Try
                                If NewRecordArray(i) <> "" AndAlso NewRecordArray(i) <> Technical.NULL_VALUE.ToString Then
                                    NewRecordItem &= NewRecordArray(i)
                                Else
                                    NewRecordItem &= ExistingRecordArray(i)
                                End If
                                If i <> NewRecordArray.GetUpperBound(0) Then
                                    NewRecordItem &= ","
                                End If
                            Catch ex As Exception

                            End Try

                        Next
                        WorkingItems(Key) = NewRecordItem
                    End If
                Else
                    Dim arr() As String = Text.Split(",")
                    If arr(1) <> "" AndAlso arr(2) <> "" AndAlso arr(3) <> "" AndAlso arr(4) <> "" Then
                        WorkingItems.Add(Key, NewRecord)
                    End If
                End If
            Else
                Dim arr() As String = Text.Split(",")
                ' A new key is accepted only when fields 1 to 4 are all non-empty; text with fewer
                ' than five fields throws and is logged, so nothing is added.
                If arr(1) <> "" AndAlso arr(2) <> "" AndAlso arr(3) <> "" AndAlso arr(4) <> "" Then
                    WorkingItems.Add(Key, NewRecord)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Returns the live sorted list, not a copy, so changes made through it bypass the merge rules
    ''' of UpdateValue.
    ''' </summary>
    Public Function GetWorkingItems() As SortedList(Of Long, String)
        Return (WorkingItems)
    End Function
    ''' <summary>
    ''' Counts records whose field 1 is not the null marker. A failure part-way is logged, and the
    ''' count reached so far is returned.
    ''' </summary>
    Public Function GetDataItemCount() As Integer
        Dim count As Integer = 0
        Dim arr() As String = Nothing
        Try
            For i As Integer = 0 To WorkingItems.Count - 1
                arr = WorkingItems.Values(i).Split(",")
                If arr(1) <> Technical.NULL_VALUE.ToString Then
                    count += 1
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
        Return (count)
    End Function
    Public Function GetItemCount() As Integer
        Try
            Return (WorkingItems.Count)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Function
    ''' <summary>
    ''' Key lookup. This Double overload is picked for a Double argument, while an Integer argument
    ''' picks the index overload further down, so GetItem(5) and GetItem(5.0) read different
    ''' records. Missing keys return Nothing.
    ''' </summary>
    Public Function GetItem(ByVal Key As Double) As String
        Try
            If WorkingItems.ContainsKey(Key) Then
                Return (WorkingItems(Key))
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
        Return (Nothing)

    End Function
    ''' <summary>
    ''' Returns the index of Key if it is stored, else the index of the first larger key. For Each
    ''' runs in ascending key order, so the first match is the smallest larger key. Returns 0 when
    ''' every key is smaller or the list is empty.
    ''' </summary>
    Public Function GetStartItemIndex(ByVal Key As Double) As Integer
        Try
            If WorkingItems.ContainsKey(Key) Then
                Return (WorkingItems.IndexOfKey(Key))
            End If
            For Each OriginalKey As Double In WorkingItems.Keys
                If OriginalKey > Key Then
                    Return (WorkingItems.IndexOfKey(OriginalKey))
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
        Return (0)
    End Function
    ''' <summary>
    ''' Returns the index of Key if it is stored, else the index of the largest key below it, found
    ''' by walking down from the newest index. Returns 0 when every key is larger or the list is
    ''' empty.
    ''' </summary>
    Public Function GetEndItemIndex(ByVal Key As Double) As Integer
        Try
            If WorkingItems.ContainsKey(Key) Then
                Return (WorkingItems.IndexOfKey(Key))
            End If
            For i As Integer = WorkingItems.Count - 1 To 0 Step -1
                If WorkingItems.Keys(i) < Key Then
                    Return (i)
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
        Return (0)
    End Function
    ''' <summary>
    ''' Index lookup: an index outside 0 to Count - 1 throws, is logged and Nothing is returned, as
    ''' it is for an empty list.
    ''' </summary>
    Public Function GetItem(ByVal Index As Integer) As String
        Try
            If WorkingItems.Count > 0 Then
                Return (WorkingItems.Values(Index))
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try

        Return (Nothing)

    End Function
    ''' <summary>
    ''' Joins records startIndex to endIndex with pipes. Unless IncludeNullValue is True, a record
    ''' is left out when fields 1 to 4 all hold the null marker. Example: indexes 0 to 2 where only
    ''' index 1 is all-null give record0|record2. A start above the end gives an empty string, and
    ''' so does any failure, since the result is assigned only after the loop.
    ''' </summary>
    Public Function GetStringItem(ByVal startIndex As Integer, ByVal endIndex As Integer, Optional ByVal IncludeNullValue As Boolean = False) As String
        GetStringItem = ""
        Try
            Dim sb As New System.Text.StringBuilder
            Dim writeToSB As Boolean = True
            For i As Integer = startIndex To endIndex
                writeToSB = True
                If Not IncludeNullValue Then
                    If Me.GetItem(i).Split(",")(1) = Technical.NULL_VALUE.ToString AndAlso Me.GetItem(i).Split(",")(2) = Technical.NULL_VALUE.ToString AndAlso Me.GetItem(i).Split(",")(3) = Technical.NULL_VALUE.ToString AndAlso Me.GetItem(i).Split(",")(4) = Technical.NULL_VALUE.ToString Then
                        writeToSB = False
                    End If
                End If
                If writeToSB Then
                    sb.Append(Me.GetItem(i))
                    sb.Append("|")
                End If
            Next
            If sb.Length > 0 Then
                GetStringItem = sb.ToString
                ' Mid is 1-based; taking Length - 1 characters drops the final pipe.
                GetStringItem = Mid(GetStringItem, 1, GetStringItem.Length - 1)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Function
    ''' <summary>
    ''' Returns the oldest record whose field 1 is not the null marker, else the oldest record, else
    ''' Nothing for an empty list. CDbl throws on a non-numeric field 1; that is logged and Nothing
    ''' is returned.
    ''' </summary>
    Public Function GetFirstItem() As String
        Dim Str As String = Nothing
        Dim bFound As Boolean = False
        Try


            If WorkingItems.Count > 0 Then

                Dim arr() As String = Nothing
                Dim high As Integer = WorkingItems.Count - 1
                For i As Integer = 0 To (WorkingItems.Count - 1)
                    arr = WorkingItems.Values(i).Split(",")
                    If CDbl(arr(1)) <> Technical.NULL_VALUE Then
                        'return the first item with out off range data 
                        Str = WorkingItems.Values(i)
                        bFound = True
                        Exit For
                    End If
                Next

                If bFound Then
                    Exit Try
                Else
                    ' Every record had a null field 1, so the oldest one is returned anyway.
                    Str = WorkingItems.Values(0)
                    bFound = True
                    Exit Try
                End If

            Else
                Str = Nothing
                Exit Try
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
        Return (Str)
    End Function
    ''' <summary>
    ''' Newest record by key, or Nothing when the list is empty.
    ''' </summary>
    Public Function GetLastItem() As String
        Dim Str As String = Nothing
        Dim iCount As Integer = 0
        Try
            If WorkingItems.Count > 0 Then
                iCount = WorkingItems.Count - 1
                Str = WorkingItems.Values(iCount)
                Exit Try
            Else
                Str = Nothing
                Exit Try
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
        Return (Str)
    End Function
    ''' <summary>
    ''' Split fields of the record at Index; an out-of-range index is logged and Nothing is
    ''' returned.
    ''' </summary>
    Public Function GetItemArray(ByVal Index As Integer) As String()
        Dim Str() As String = Nothing
        Try
            Str = (WorkingItems.Values(Index)).Split(",")
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
        Return (Str)
    End Function
    ''' <summary>
    ''' With an empty list GetLastItem returns Nothing and Split then throws; the failure is logged
    ''' and the result stays Nothing. GetFirstItemArray below behaves the same way.
    ''' </summary>
    Public Function GetLastItemArray() As String()
        Dim Str() As String = Nothing
        Try
            Str = (GetLastItem()).Split(",")
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
        Return (Str)
    End Function
    Public Function GetFirstItemArray() As String()
        Dim Str() As String = Nothing
        Try
            Str = (GetFirstItem()).Split(",")
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
        Return (Str)
    End Function
    ''' <summary>
    ''' Blanks every field but field 0 in the Items list, appending one comma per entry of
    ''' Recordset.FieldNames. Example: date d with three field names becomes the text d followed by
    ''' three commas. WorkingItems is not touched; the change reaches it only through Pop.
    ''' </summary>
    Public Sub ResetAllItemValue()
        Try
            Dim arr As String()
            For i As Integer = 0 To Items.Count - 1
                Dim item As ProxyItem = Items(i)
                arr = item.Value.Split(",")
                item.Value = arr(0)
                For j As Integer = 0 To Recordset.FieldNames.GetUpperBound(0)
                    item.Value += ","
                Next
                Items(i).Value = item.Value
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Removes the saved file and a companion file named by the same path with _EFIN appended. Each
    ''' is deleted only if it exists, and a failure on the first skips the second.
    ''' </summary>
    Public Sub Delete()
        Try

            Dim fi As New IO.FileInfo(Filename)
            If fi.Exists Then Kill(Filename)

            Dim fi2 As New IO.FileInfo(Filename + "_EFIN")
            If fi2.Exists Then
                fi2.Delete()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub


End Class
