''' <summary>
''' Keeps a symbol's history as a column-oriented Recordset plus a cursor index, and builds that
''' Recordset from delimited text. OpenDatabase discards the current Recordset, splits the text into
''' '|'-separated records, replaces placeholder cells with Technical.NULL_VALUE and appends one cell
''' per column. When a reference Database is passed, it inserts empty rows and drops early records
''' so that each row index carries the same date as the reference. The row count and the cursor
''' bounds come from the length of field 0, and UpdateAvgValue runs over all rows after each load,
''' even when loading stops part way.
''' </summary>
Public Class Database
    Implements IDisposable

    ''' <summary>
    ''' Handed out by GetRecordSet, so callers read and change these same columns; OpenDatabase
    ''' replaces the instance, so a reference taken before a reload keeps the old data.
    ''' </summary>
    Private Record As Recordset = New Recordset()
    ''' <summary>
    ''' Zero-based row index of the cursor; MoveFirst resets it to 0 after a load that completes.
    ''' </summary>
    Private CurrentPosition As Integer = 0
    Private disposedValue As Boolean = False

    Public Sub New()
        Record.Initialize()
    End Sub

    ''' <summary>
    ''' Counts rows by the items in the first field, which OpenDatabase fills as the Date column;
    ''' the other columns are not consulted.
    ''' </summary>
    Public Function GetRecordCount() As Long
        Return Record.Fields(0).Items.Count()
    End Function

    ''' <summary>
    ''' Stores the value as given; unlike MoveNext and MovePrevious, no bounds are applied.
    ''' </summary>
    Public Sub SetPosition(ByVal Position As Integer)
        CurrentPosition = Position
    End Sub
    Public Function GetPosition() As Integer
        Return CurrentPosition
    End Function

    Public Sub MoveFirst()
        CurrentPosition = 0
    End Sub

    Public Sub MoveNext()
        ' Advances only while a field exists and the cursor is below the last row; with 3 rows it
        ' stops at 2, and with 0 rows the limit is -1, so it stays at 0.
        If Not (Record.Fields.Count <= 0) AndAlso Not (CurrentPosition >= (Record.Fields(0).Items.Count() - 1)) Then
            CurrentPosition += 1
        End If
    End Sub

    Public Sub MovePrevious()
        ' Moves back only while the cursor is above 0, so it stops at the first row.
        If Not (Record.Fields.Count <= 0) AndAlso Not (CurrentPosition <= 0) Then
            CurrentPosition -= 1
        End If
    End Sub

    ''' <summary>
    ''' Forwards every argument by position to Recordset.AddNewRecord, so the parameter order here
    ''' must match that method's column order.
    ''' </summary>
    Public Sub AddNewRecord(ByVal m_Date As String, ByVal m_Open As Double, ByVal m_High As Double, ByVal m_Low As Double, ByVal m_Close As Double _
                            , ByVal m_Volume As Double, ByVal m_Value As Double, ByVal m_OpenInt As Double, ByVal m_Settle As Double, ByVal m_Adv As Double _
                            , ByVal m_Dec As Double, ByVal m_BuyVol As Double, ByVal m_SellVol As Double, ByVal m_ClosePremium As Double _
                            , ByVal m_AdvValue As Double, ByVal m_DecValue As Double, ByVal m_PE As Double, ByVal m_PBV As Double _
                            , ByVal m_NVDRVol As Double, ByVal m_ROP As Double, ByVal m_News As Double, ByVal m_Activity As Double _
                            , ByVal m_Hotnews As Double, ByVal m_Exclusive As Double, ByVal m_NVDRVal As Double, ByVal m_PNVDRVol As Double _
                            , ByVal m_PNVDRVal As Double, ByVal m_NVDRAvgPrice As Double, ByVal m_CloseUnderly As Double, ByVal m_AccumOpenInt As Double _
                            , ByVal m_rights As Double, ByVal PDividend As Double _
                            , ByVal CostAvgForeign As Double, ByVal CostAvgLocalInvestor As Double, ByVal CostAvgProprietary As Double, ByVal CostAvgInstitutions As Double _
                            , ByVal RealizedForeign As Double, ByVal RealizedInvestor As Double, ByVal RealizedProprietary As Double, ByVal RealizedInstitutions As Double _
                            , ByVal UnRealizedForeign As Double, ByVal UnRealizedInvestor As Double, ByVal UnRealizedProprietary As Double, ByVal UnRealizedInstitutions As Double _
                            , ByVal AccumPositionsForeign As Double, ByVal AccumPositionsInvestor As Double, ByVal AccumPositionsProprietary As Double, ByVal AccumPositionsInstitutions As Double _
                            , ByVal CostAvgTXIUF As Double, ByVal CostAvgTXIUC As Double, ByVal CostAvgTXIUI As Double, ByVal RealizedTXIUF As Double _
                            , ByVal RealizedTXIUC As Double, ByVal RealizedTXIUI As Double, ByVal UnRealizedTXIUF As Double _
                            , ByVal UnRealizedTXIUC As Double, ByVal UnRealizedTXIUI As Double, ByVal APTXIUF As Double, ByVal APTXIUC As Double _
                            , ByVal APTXIUI As Double, ByVal NdvrTradeValue As Double, ByVal perNdvrTradeValue As Double, ByVal perNdvrTradeVolume As Double, ByVal Trail_EPS As Double, ByVal BVS As Double _
                            , ByVal EP_PE_MARKET As Double, ByVal EP_PE_INDUS As Double, ByVal EP_PE_SECTOR As Double, ByVal EP_PBV_MARKET As Double _
                            , ByVal EP_PBV_INDUS As Double, ByVal EP_PBV_SECTOR As Double, ByVal TEPS_GROWTH_PERCENT As Double, ByVal BVS_GROWTH_PERCENT As Double _
                            , ByVal FSCORE As Double, ByVal GSCORE As Double, ByVal FUND_UP_CAPTURE As Double, ByVal FUND_EXCESS_RETURN As Double _
                            , ByVal FUND_SKEWNESS As Double, ByVal FUND_STANDARD_DEVIATION As Double, ByVal FUND_DOWNSIDE_DEVIATION As Double _
                            , ByVal FUND_R_SQUARE As Double, ByVal FUND_BETA As Double, ByVal FUND_DOWN_CAPTURE As Double, ByVal FUND_DOWN_PAIN_INDEX As Double _
                            , ByVal FUND_MAX_DRAWDOWN As Double, ByVal FUND_KURTOSIS As Double, ByVal FUND_VALUE_AT_RISK As Double _
                            , ByVal FUND_SHARP_RATIO As Double, ByVal FUND_SORTINO_RATIO As Double, ByVal FUND_ALPHA As Double, ByVal FUND_INFOR_RATIO As Double _
                            , ByVal FUND_PAIN_INDEX As Double, ByVal FUND_OMEGA As Double, ByVal BENCHMARK_IDX As Double)
        Record.AddNewRecord(m_Date, m_Open, m_High, m_Low, m_Close, m_Volume, m_Value, m_OpenInt, m_Settle, m_Adv, m_Dec, m_BuyVol, m_SellVol, m_ClosePremium, m_AdvValue, m_DecValue _
                            , m_PE, m_PBV, m_NVDRVol, m_ROP, m_News, m_Activity, m_Hotnews, m_Exclusive, m_NVDRVal, m_PNVDRVol, m_PNVDRVal, m_NVDRAvgPrice, m_CloseUnderly, m_AccumOpenInt, m_rights _
                            , PDividend _
                            , CostAvgForeign, CostAvgLocalInvestor, CostAvgProprietary, CostAvgInstitutions _
                            , RealizedForeign, RealizedInvestor, RealizedProprietary, RealizedInstitutions _
                            , UnRealizedForeign, UnRealizedInvestor, UnRealizedProprietary, UnRealizedInstitutions _
                            , AccumPositionsForeign, AccumPositionsInvestor, AccumPositionsProprietary, AccumPositionsInstitutions _
                            , CostAvgTXIUF, CostAvgTXIUC, CostAvgTXIUI, RealizedTXIUF _
                            , RealizedTXIUC, RealizedTXIUI, UnRealizedTXIUF _
                            , UnRealizedTXIUC, UnRealizedTXIUI, APTXIUF, APTXIUC _
                            , APTXIUI, NdvrTradeValue, perNdvrTradeValue, perNdvrTradeVolume, Trail_EPS, BVS _
                            , EP_PE_MARKET, EP_PE_INDUS, EP_PE_SECTOR, EP_PBV_MARKET _
                            , EP_PBV_INDUS, EP_PBV_SECTOR, TEPS_GROWTH_PERCENT, BVS_GROWTH_PERCENT _
                            , FSCORE, GSCORE, FUND_UP_CAPTURE, FUND_EXCESS_RETURN _
                            , FUND_SKEWNESS, FUND_STANDARD_DEVIATION, FUND_DOWNSIDE_DEVIATION _
                            , FUND_R_SQUARE, FUND_BETA, FUND_DOWN_CAPTURE, FUND_DOWN_PAIN_INDEX _
                            , FUND_MAX_DRAWDOWN, FUND_KURTOSIS, FUND_VALUE_AT_RISK _
                            , FUND_SHARP_RATIO, FUND_SORTINO_RATIO, FUND_ALPHA, FUND_INFOR_RATIO _
                            , FUND_PAIN_INDEX, FUND_OMEGA, BENCHMARK_IDX)
    End Sub
    Public Function GetRecordSet() As Recordset
        Return Record
    End Function

    Public Sub UpdateAvgValue()
        For i As Integer = 0 To GetRecordCount() - 1
            Record.UpdateAvgValue(i)
        Next
    End Sub


    ''' <summary>
    ''' Records in TextData are separated by '|' and cells by the first character of Delimiter.
    ''' FirstData, when it holds dates, is the reference whose Date column the rows are aligned to.
    ''' </summary>
    Public Sub OpenDatabase(ByVal TextData As String, ByVal Delimiter As String, Optional ByVal FirstData As Database = Nothing)
        Dim dataArr() As String
        Dim isMatch As Boolean
        Dim recordLine As String = ""
        Dim i As Long = 0
        Dim recordCount As Long
        Dim size As Integer
        Dim AlignIndex As Integer = 0
        Dim listOfDataIndex() As String = New String() {""}
        Try

            dataArr = Split(TextData, "|")

            i = 0

            'Reset the Recordset
            Record = New Recordset()
            Record.Initialize()

            Dim listOfFirstDate As List(Of String)

            ' Alignment applies only when the reference has at least one date. size is the
            ' reference's last row index, and AlignIndex is the reference row whose date equals
            ' this text's first date, compared ordinally ignoring case, or -1 when none matches.
            If FirstData IsNot Nothing AndAlso FirstData.GetRecordSet().GetField("Date").Items.Count() > 0 Then

                size = CInt(FirstData.GetRecordCount() - 1)
                listOfDataIndex = dataArr(0).Split(CChar(Delimiter))

                listOfFirstDate = FirstData.GetRecordSet().GetField("Date").Items
                AlignIndex = listOfFirstDate.FindIndex(Function(s) s.Equals(listOfDataIndex(0), StringComparison.OrdinalIgnoreCase))
                isMatch = True
            End If

            ' Prepends AlignIndex empty rows when this text has fewer records than the reference's
            ' last index; e.g. reference dates D0..D9 give size 9, and 5 records starting at D3
            ' give UBound 4 < 9 and AlignIndex 3, so rows 0-2 hold Nothing and the first record
            ' lands on row 3.
            If Not (size = 0) AndAlso Not (UBound(dataArr) >= size) Then
                For m As Integer = 0 To AlignIndex - 1
                    Dim field As Field = Nothing
                    Dim f As String = ""
                    For k As Integer = 0 To listOfDataIndex.GetUpperBound(0)
                        If k <= Recordset.FieldNames.GetUpperBound(0) Then
                            f = Recordset.FieldNames(k)
                            field = Record.GetField(f)
                            ' Each place that adds cells flags price columns with usingOHLC and
                            ' volume-type columns with usingVolVal.
                            Select Case f
                                Case "Open", "High", "Low", "Close", "Settle", "Avg"
                                    field.usingOHLC = True
                                Case "Volume", "Value", "OpenInt", "BuyVol", "SellVol"
                                    field.usingVolVal = True
                            End Select
                            field.Items.Add(Nothing)
                        End If
                    Next

                Next
            End If

            Dim dataType As String = ""
            For i = 0 To UBound(dataArr)

                recordLine = dataArr(CInt(i))
                ' Empty records, such as one after a trailing '|', are skipped without moving
                ' AlignIndex.
                If recordLine <> "" Then
                    Dim Items() As String = recordLine.Split(CChar(Delimiter))
                    Dim field As Field = Nothing
                    Dim f As String = ""

                    If isMatch Then
                        ' AlignUntilDateMatch may first add empty rows for reference dates this
                        ' text lacks; it returns False for a record dated before the current
                        ' reference row, and that record is dropped.
                        If Not AlignUntilDateMatch(Items(0), FirstData.GetRecordSet().GetField("Date").Items, AlignIndex, listOfDataIndex) Then
                            Continue For
                        End If
                    End If

                    ' Cells beyond the known field names are ignored, and a record with fewer
                    ' cells leaves its missing columns without a cell for that row.
                    For k As Integer = 0 To Items.GetUpperBound(0)
                        If k <= Recordset.FieldNames.GetUpperBound(0) Then

                            ' The field number 0 is Date field, default value is "".
                            ' This condition prevent from getting Value Null Ref.
                            If Not (k = 0) Then
                                ' Dirty Data
                                If Items(k) = "-12345" OrElse Items(k) = "" Then
                                    Items(k) = CStr(Technical.NULL_VALUE)
                                End If
                            End If

                            f = Recordset.FieldNames(k)
                            field = Record.GetField(f)
                            Select Case f
                                Case "Open", "High", "Low", "Close", "Settle", "Avg"
                                    field.usingOHLC = True
                                Case "Volume", "Value", "OpenInt", "BuyVol", "SellVol"
                                    field.usingVolVal = True
                            End Select
                            field.Items.Add(Items(k))
                        End If
                    Next

                    ' AlignIndex now names the reference row the next record should match; it
                    ' stays -1 when the first date was not found.
                    If AlignIndex <> -1 Then
                        AlignIndex += 1
                    End If
                End If
            Next
            ' Reached only when the whole text is parsed; after an exception the cursor keeps its
            ' previous value.
            MoveFirst()

        Catch ex As Exception
            ' A failure ends the load with the rows added so far and only writes the message to
            ' the console.
            Console.WriteLine(ex.Message)
        Finally
            ' Runs whether or not the load failed, so averages are recomputed for whatever rows
            ' exist.
            UpdateAvgValue()
        End Try
    End Sub

    ''' <summary>
    ''' Compares date_current with the reference date at index through GlobalFunctions.GetDateValue.
    ''' While it is later, adds one empty row (Nothing per column of data_arr), advances index and
    ''' recurses, then returns True; when earlier, returns False; when equal or index is -1, returns
    ''' True with no change. index is ByRef, so the caller's AlignIndex follows the inserted rows.
    ''' Example: reference dates 1,2,3,4, index 1 and a record dated 4 add empty rows for 2 and 3,
    ''' leaving index 3.
    ''' </summary>
    Private Function AlignUntilDateMatch(ByVal date_current As String, ByVal list_data As List(Of String), ByRef index As Integer, ByVal data_arr() As String) As Boolean
        Dim f As String
        Dim field As Field = Nothing
        f = ""
        If Not (index = -1) AndAlso GlobalFunctions.GetDateValue(date_current) > GlobalFunctions.GetDateValue(list_data(index)) Then

            For k As Integer = 0 To data_arr.GetUpperBound(0)
                If k <= Recordset.FieldNames.GetUpperBound(0) Then
                    f = Recordset.FieldNames(k)
                    field = Record.GetField(f)
                    Select Case f
                        Case "Open", "High", "Low", "Close", "Settle", "Avg"
                            field.usingOHLC = True
                        Case "Volume", "Value", "OpenInt", "BuyVol", "SellVol"
                            field.usingVolVal = True
                    End Select
                    field.Items.Add(Nothing)
                End If
            Next

            index += 1
            If GlobalFunctions.GetDateValue(date_current) > GlobalFunctions.GetDateValue(list_data.Item(index)) Then
                AlignUntilDateMatch(date_current, list_data, index, data_arr)
            End If
        ElseIf Not (index = -1) AndAlso GlobalFunctions.GetDateValue(date_current) < GlobalFunctions.GetDateValue(list_data.Item(index)) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' No resources are released; the call only marks the instance disposed.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
