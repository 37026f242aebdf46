''' <summary>
''' Holds a column-oriented table of market and fund data, with one Field per named column and rows
''' growing in step across all columns. Initialize must run first: it creates one column per entry
''' of FieldNames and maps each uppercase name to its position in Fields through FieldsOptimize.
''' GetField, SetValue, GetValue and RemoveField use that map for lookup by name in any letter case.
''' AddNewRecord appends a whole row by fixed column positions and derives an average-price column,
''' which UpdateAvgValue recomputes or appends for a single row. AddField and RemoveField keep the
''' name-to-position map in step with the list, and most methods rethrow failures as a new Exception
''' prefixed with the class and method name.
''' </summary>
Public Class Recordset
    Implements IDisposable

    ''' <summary>
    ''' After Initialize, positions follow FieldNames order. AddNewRecord, and the append path of
    ''' UpdateAvgValue through Fields(94), address columns by position, so adding or removing a
    ''' column below 94 changes which column those writes land in.
    ''' </summary>
    Public Fields As New List(Of Field)
    ''' <summary>
    ''' Uppercase column name to its index in Fields. RemoveField lowers every entry above a removed
    ''' index so that the remaining entries still point at the right Field.
    ''' </summary>
    Public FieldsOptimize As New Dictionary(Of String, Integer)
    Private DB As Database
    ''' <summary>
    ''' Set by Dispose(Boolean) so later calls find it already True.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

#Region "Consts"
    ''' <summary>
    ''' Members without an explicit value continue counting from the previous one, so fUCAP is 75
    ''' and fAvg is 94.
    ''' </summary>
    Public Enum FieldDataTypes As Integer
        fDate = 0
        fOpen = 1
        fHigh = 2
        fLow = 3
        fClose = 4
        fVolume = 5
        fValue = 6
        fOpenInt = 7
        fSettle = 8
        fAdv = 9
        fDec = 10
        fBuyVol = 11
        fSellVol = 12
        fClosePremium = 13
        fAdvValue = 14
        fDecValue = 15
        fPE = 16
        fPBV = 17
        fNVDRVol = 18
        fROP = 19
        fNews = 20
        fActivity = 21
        fHotnews = 22
        fExclusive = 23
        fNVDRVal = 24
        fPNVDRVol = 25
        fPNVDRVal = 26
        fNVDRAvgPrice = 27
        fCloseUnderly = 28
        fSummaryopentInt = 29
        frights = 30
        fPDividebd = 31
        fCostAVGForeign = 32
        fCostLocalInvestor = 33
        fCostProprietary = 34
        fCostInstitutions = 35
        fRealizedForeign = 36
        fRealizedInvestor = 37
        fRealizedprietary = 38
        fRealizedInstitutions = 39
        fUnRealizedForeign = 40
        fUnRealizedInvestor = 41
        fUnRealizedprietary = 42
        fUnRealizedInstitutions = 43
        fAPForeign = 44
        fAPInvestor = 45
        fAPProprietary = 46
        fAPInstitutions = 47
        fCostAVGTXIUF = 48
        fCostAVGTXIUC = 49
        fCostAVGTXIUI = 50
        fRealizedTXIUF = 51
        fRealizedTXIUC = 52
        fRealizedTXIUI = 53
        fUnRealizedTXIUF = 54
        fUnRealizedTXIUC = 55
        fUnRealizedTXIUI = 56
        fAPTXIUF = 57
        fAPTXIUC = 58
        fAPTXIUI = 59
        fNvdrTradeValue = 60
        fPerNvdrTradeValue = 61
        fPerNvdrTradeVolume = 62
        fT_EPS = 63
        fBVS = 64
        fEP_PE_MARKET = 65
        fEP_PE_INDUS = 66
        fEP_PE_SECTOR = 67
        fEP_PBV_MARKET = 68
        fEP_PBV_INDUS = 69
        fEP_PBV_SECTOR = 70
        fTEPS_GROWTH_PERCENT = 71
        fBVS_GROWTH_PERCENT = 72
        fFSCORE = 73
        fGSCORE = 74
        fUCAP
        fER
        fSKN
        fSD
        fDD
        fRSQ
        fBETA
        fDCT
        fMXD
        fKTS
        fVAR
        fSHR
        fSTR
        fALPHA
        fINFOR
        fPR
        fPI
        fOMG
        fBenchmarkIdx
        fAvg

    End Enum
    ''' <summary>
    ''' 95 names at indexes 0 to 94. Initialize gives each name its array index as its column
    ''' position, so "Avg" becomes Fields(94), which is where AddNewRecord and UpdateAvgValue write
    ''' the derived average.
    ''' </summary>
    Public Shared FieldNames() As String = {"Date", "Open", "High", "Low", "Close", "Volume", "Value", "OpenInt", "Settle", "Adv", "Dec", _
                                            "BuyVol", "SellVol", "ClosePremium", "AdvValue", "DecValue", "PE", "PBV", "NVDRVol", "ROP", "News", _
                                            "Activity", "Hotnews", "Exclusive", "NVDRVal", "PNVDRVol", "PNVDRVal", "NVDRAvgPrice", "CloseUnderly", "SummaryOpenInt", "Rights", "PDividend", _
                                            "CostAvgForeign", "CostAvgLocalInvestors", "CostAvgProprietary", "CostAVGLocalInstitutions", "APForeign", "APLocalInvestors", "APProprietary", "APLocalInstitutions", _
                                            "RealizedForeign", "RealizedLocalInvestors", "RealizedProprietary", "RealizedLocalInstitutions", _
                                            "UnRealizedForeign", "UnRealizedLocalInvestors", "UnRealizedProprietary", "UnRealizedLocalInstitutions", _
                                            "CostAvgTXIUF", "CostAvgTXIUC", "CostAvgTXIUI", "RealizedTXIUF", "RealizedTXIUC", "RealizedTXIUI", _
                                            "UnRealizedTXIUF", "UnRealizedTXIUC", "UnRealizedTXIUI", "APTXIUF", "APTXIUC", "APTXIUI", _
                                            "NvdrTradeValue", "PerNvdrTradeValue", "PerNvdrTradeVolume", "T_EPS", "BVS", "EXPE_MARKET", "EXPE_INDUS", "EXPE_SECTOR", "EXPBV_MARKET", "EXPBV_INDUS", "EXPBV_SECTOR", "TEPS_GROWTH_PERCENT", "BVS_GROWTH_PERCENT", "FSCORE", "GSCORE", "UCAP", "ER", "SKN", "SD", "DD", "RSQ", "BETA", "DCT", "MXD", "KTS", "VAR", "SHR", "STR", "ALPHA", "INFOR", "PR", "PI", "OMG", "BenchmarkIdx", "Avg"}
#End Region

#Region "COM Interfaces"

    ''' <summary>
    ''' Running this a second time throws from Dictionary.Add on the first repeated key, after one
    ''' extra Field has already been appended to Fields.
    ''' </summary>
    Public Sub Initialize()
        Try
            Dim TempField As Field = Nothing
            For i As Int16 = 0 To FieldNames.GetUpperBound(0)
                ' Both the Field name and the dictionary key are uppercased, and GetField
                ' uppercases its argument before the lookup, so "close" and "CLOSE" find the same
                ' column.
                TempField = New Field(FieldNames(i).ToUpper)
                Fields.Add(TempField)
                ' -- fill dictionary.
                FieldsOptimize.Add(FieldNames(i).ToUpper, (i))
            Next
        Catch ex As Exception
            ' Only the message text is carried over, with no InnerException, so callers lose the
            ' original exception type and stack trace. The catch blocks below work the same way.
            Throw New Exception(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one value to each of the 95 columns, so every column grows by exactly one row.
    ''' Column positions follow FieldNames order, not parameter order.
    ''' </summary>
    Public Sub AddNewRecord(ByVal m_Date As String, ByVal m_Open As Double, ByVal m_High As Double, ByVal m_Low As Double, ByVal m_Close As Double, ByVal m_Volume As Double, ByVal m_Value As Double, ByVal m_OpenInt As Double, ByVal m_Settle As Double, ByVal m_Adv As Double, ByVal m_Dec As Double, ByVal m_BuyVol As Double, ByVal m_SellVol As Double, ByVal m_ClosePremium As Double, ByVal m_AdvValue As Double, ByVal m_DecValue As Double, ByVal m_PE As Double, ByVal m_PBV As Double, ByVal m_NVDRVol As Double, ByVal m_ROP As Double, ByVal m_News As Double, ByVal m_Activity As Double, ByVal m_Hotnews As Double, ByVal m_Exclusive As Double, _
                               ByVal m_NVDRVal As Double, ByVal m_PNVDRVol As Double, ByVal m_PNVDRVal As Double, ByVal m_NVDRAvgPrice As Double, ByVal m_CloseUnderly As Double, ByVal m_SummaryOpenInt As Double, ByVal m_rights As Double, ByVal PDividend As Double, ByVal CostAvgForeign As Double, ByVal CostAvgLocalInvestor As Double, ByVal CostAvgProprietary As Double, ByVal CostAvgInstitutions As Double, ByVal RealizedForeign As Double, ByVal RealizedInvestor As Double, ByVal RealizedProprietary As Double, ByVal RealizedInstitutions As Double, ByVal UnRealizedForeign As Double, ByVal UnRealizedInvestor As Double, ByVal UnRealizedProprietary As Double, ByVal UnRealizedInstitutions As Double, _
                               ByVal APForeign As Double, ByVal APInvestor As Double, ByVal APProprietary As Double, ByVal APInstitutions As Double, _
                               ByVal CostAvgTXIUF As Double, ByVal CostAvgTXIUC As Double, ByVal CostAvgTXIUI As Double, ByVal RealizedTXIUF As Double, ByVal RealizedTXIUC As Double, ByVal RealizedTXIUI As Double, ByVal UnRealizedTXIUF As Double, ByVal UnRealizedTXIUC As Double, ByVal UnRealizedTXIUI As Double, ByVal APTXIUF As Double, ByVal APTXIUC As Double, ByVal APTXIUI As Double, _
                               ByVal NdvrTradeValue As Double, ByVal perNdvrTradeValue As Double, ByVal perNdvrTradeVolume As Double, ByVal Trail_EPS As Double, ByVal BVS As Double, ByVal EP_PE_MARKET As Double, ByVal EP_PE_INDUS As Double, ByVal EP_PE_SECTOR As Double, ByVal EP_PBV_MARKET As Double, ByVal EP_PBV_INDUS As Double, ByVal EP_PBV_SECTOR As Double, ByVal TEPS_GROWTH_PERCENT As Double, ByVal BVS_GROWTH_PERCENT As Double, ByVal FSCORE As Double, ByVal GSCORE As Double, ByVal FUND_UP_CAPTURE As Double, ByVal FUND_EXCESS_RETURN As Double, ByVal FUND_SKEWNESS As Double, ByVal FUND_STANDARD_DEVIATION As Double, ByVal FUND_DOWNSIDE_DEVIATION As Double, ByVal FUND_R_SQUARE As Double, ByVal FUND_BETA As Double, ByVal FUND_DOWN_CAPTURE As Double, ByVal FUND_PAIN_RATIO As Double, ByVal FUND_MAX_DRAWDOWN As Double, ByVal FUND_KURTOSIS As Double, ByVal FUND_VALUE_AT_RISK As Double, ByVal FUND_SHARP_RATIO As Double, ByVal FUND_SORTINO_RATIO As Double, ByVal FUND_ALPHA As Double, ByVal FUND_INFOR_RATIO As Double, ByVal FUND_PAIN_INDEX As Double, ByVal FUND_OMEGA As Double, ByVal BENCHMARK_IDX As Double)
        Dim m_Avg As Decimal
        Try
            ' The date string is stored unchanged. Every other value is turned into text by CStr
            ' using the current culture, which the CDbl and CDec calls in UpdateAvgValue parse
            ' back.
            Fields(0).Items.Add(m_Date)
            Fields(1).Items.Add(CStr(m_Open))
            Fields(2).Items.Add(CStr(m_High))
            Fields(3).Items.Add(CStr(m_Low))
            Fields(4).Items.Add(CStr(m_Close))
            Fields(5).Items.Add(CStr(m_Volume))
            Fields(6).Items.Add(CStr(m_Value))
            Fields(7).Items.Add(CStr(m_OpenInt))
            Fields(8).Items.Add(CStr(m_Settle))
            Fields(9).Items.Add(CStr(m_Adv))
            Fields(10).Items.Add(CStr(m_Dec))
            Fields(11).Items.Add(CStr(m_BuyVol))
            Fields(12).Items.Add(CStr(m_SellVol))
            Fields(13).Items.Add(CStr(m_ClosePremium))
            Fields(14).Items.Add(CStr(m_AdvValue))
            Fields(15).Items.Add(CStr(m_DecValue))
            Fields(16).Items.Add(CStr(m_PE))
            Fields(17).Items.Add(CStr(m_PBV))
            Fields(18).Items.Add(CStr(m_NVDRVol))
            Fields(19).Items.Add(CStr(m_ROP))
            Fields(20).Items.Add(CStr(m_News))
            Fields(21).Items.Add(CStr(m_Activity))
            Fields(22).Items.Add(CStr(m_Hotnews))
            Fields(23).Items.Add(CStr(m_Exclusive))

            ' The average is Value times 10 divided by Volume. For example, Value 1000 and Volume
            ' 200 give 1000*10/200 = 50. When Volume is 0, m_Avg keeps its default of 0.
            If m_Volume <> 0 Then
                m_Avg = (m_Value * 10) / m_Volume
            End If
            ' -- REVIEW : AVG VALUE MUST IN RANGE OF LOW AND HIGH
            If CDbl(m_Avg) < m_Low OrElse CDbl(m_Avg) > m_High Then
                m_Avg = (m_Low + m_High) / 2
            End If

            ' The average is computed early but appended last, at position 94, after all the other
            ' columns.
            Fields(24).Items.Add(CStr(m_NVDRVal))
            Fields(25).Items.Add(CStr(m_PNVDRVol))
            Fields(26).Items.Add(CStr(m_PNVDRVal))
            Fields(27).Items.Add(CStr(m_NVDRAvgPrice))
            Fields(28).Items.Add(CStr(m_CloseUnderly))
            Fields(29).Items.Add(CStr(m_SummaryOpenInt))
            Fields(30).Items.Add(CStr(m_rights))

            Fields(31).Items.Add(CStr(PDividend))
            Fields(32).Items.Add(CStr(CostAvgForeign))
            Fields(33).Items.Add(CStr(CostAvgLocalInvestor))
            Fields(34).Items.Add(CStr(CostAvgProprietary))
            Fields(35).Items.Add(CStr(CostAvgInstitutions))
            ' The Realized and UnRealized values are passed before the AP values but go to
            ' positions 40-47, while the AP values go to 36-39, matching FieldNames.
            Fields(40).Items.Add(CStr(RealizedForeign))
            Fields(41).Items.Add(CStr(RealizedInvestor))
            Fields(42).Items.Add(CStr(RealizedProprietary))
            Fields(43).Items.Add(CStr(RealizedInstitutions))
            Fields(44).Items.Add(CStr(UnRealizedForeign))
            Fields(45).Items.Add(CStr(UnRealizedInvestor))
            Fields(46).Items.Add(CStr(UnRealizedProprietary))
            Fields(47).Items.Add(CStr(UnRealizedInstitutions))
            Fields(36).Items.Add(CStr(APForeign))
            Fields(37).Items.Add(CStr(APInvestor))
            Fields(38).Items.Add(CStr(APProprietary))
            Fields(39).Items.Add(CStr(APInstitutions))

            Fields(48).Items.Add(CStr(CostAvgTXIUF))
            Fields(49).Items.Add(CStr(CostAvgTXIUC))
            Fields(50).Items.Add(CStr(CostAvgTXIUI))
            Fields(51).Items.Add(CStr(RealizedTXIUF))
            Fields(52).Items.Add(CStr(RealizedTXIUC))
            Fields(53).Items.Add(CStr(RealizedTXIUI))
            Fields(54).Items.Add(CStr(UnRealizedTXIUF))
            Fields(55).Items.Add(CStr(UnRealizedTXIUC))
            Fields(56).Items.Add(CStr(UnRealizedTXIUI))
            Fields(57).Items.Add(CStr(APTXIUF))
            Fields(58).Items.Add(CStr(APTXIUC))
            Fields(59).Items.Add(CStr(APTXIUI))
            Fields(60).Items.Add(CStr(NdvrTradeValue))
            Fields(61).Items.Add(CStr(perNdvrTradeValue))
            Fields(62).Items.Add(CStr(perNdvrTradeVolume))

            Fields(63).Items.Add(CStr(Trail_EPS))
            Fields(64).Items.Add(CStr(BVS))
            Fields(65).Items.Add(CStr(EP_PE_MARKET))
            Fields(66).Items.Add(CStr(EP_PE_INDUS))
            Fields(67).Items.Add(CStr(EP_PE_SECTOR))
            Fields(68).Items.Add(CStr(EP_PBV_MARKET))
            Fields(69).Items.Add(CStr(EP_PBV_INDUS))
            Fields(70).Items.Add(CStr(EP_PBV_SECTOR))
            Fields(71).Items.Add(CStr(TEPS_GROWTH_PERCENT))
            Fields(72).Items.Add(CStr(BVS_GROWTH_PERCENT))
            Fields(73).Items.Add(CStr(FSCORE))
            Fields(74).Items.Add(CStr(GSCORE))

            Fields(75).Items.Add(CStr(FUND_UP_CAPTURE))
            Fields(76).Items.Add(CStr(FUND_EXCESS_RETURN))
            Fields(77).Items.Add(CStr(FUND_SKEWNESS))
            Fields(78).Items.Add(CStr(FUND_STANDARD_DEVIATION))
            Fields(79).Items.Add(CStr(FUND_DOWNSIDE_DEVIATION))
            Fields(80).Items.Add(CStr(FUND_R_SQUARE))
            Fields(81).Items.Add(CStr(FUND_BETA))
            Fields(82).Items.Add(CStr(FUND_DOWN_CAPTURE))
            ' FUND_MAX_DRAWDOWN goes to 83 ("MXD") and FUND_PAIN_RATIO, though passed earlier,
            ' goes to 90 ("PR").
            Fields(83).Items.Add(CStr(FUND_MAX_DRAWDOWN))
            Fields(84).Items.Add(CStr(FUND_KURTOSIS))
            Fields(85).Items.Add(CStr(FUND_VALUE_AT_RISK))
            Fields(86).Items.Add(CStr(FUND_SHARP_RATIO))
            Fields(87).Items.Add(CStr(FUND_SORTINO_RATIO))
            Fields(88).Items.Add(CStr(FUND_ALPHA))
            Fields(89).Items.Add(CStr(FUND_INFOR_RATIO))
            Fields(90).Items.Add(CStr(FUND_PAIN_RATIO))
            Fields(91).Items.Add(CStr(FUND_PAIN_INDEX))
            Fields(92).Items.Add(CStr(FUND_OMEGA))
            Fields(93).Items.Add(CStr(BENCHMARK_IDX))
            Fields(94).Items.Add(CStr(m_Avg))

        Catch ex As Exception
            ' An exception partway through leaves the earlier columns one item longer than the
            ' later ones.
            Throw New Exception(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' If row RowIndex already has an Avg, it is recomputed and overwritten in place.
    ''' Otherwise a new Avg value is appended, so that path expects RowIndex to be the next row
    ''' without an Avg.
    ''' </summary>
    Public Sub UpdateAvgValue(ByVal RowIndex As Integer)
        Try
            Dim m_Avg As Decimal
            m_Avg = 0
            ' The count check confirms the row already has an Avg entry.
            If Me.GetField("Avg").Items.Count > RowIndex Then
                ' The recompute path follows the same rule as AddNewRecord: Value*10/Volume
                ' clamped into Low..High. For example, Value 500 and Volume 100 give 50, which
                ' stays as is when Low is 49 and High is 51.
                If CDbl(Me.GetField("Volume").Items(RowIndex)) <> 0 Then
                    m_Avg = (CDbl(Me.GetField("Value").Items(RowIndex)) * 10) / CDbl(Me.GetField("Volume").Items(RowIndex))
                    ' -- REVIEW : AVG VALUE MUST IN RANGE OF LOW AND HIGH
                    If CDbl(m_Avg) < CDbl(Me.GetField("Low").Items(RowIndex)) OrElse CDbl(m_Avg) > CDbl(Me.GetField("High").Items(RowIndex)) Then
                        m_Avg = (CDec(Me.GetField("Low").Items(RowIndex)) + CDec(Me.GetField("High").Items(RowIndex))) / 2
                    End If
                Else
                    ' With zero Volume, the row's Close becomes the average, with no range check.
                    m_Avg = CDec(Me.GetField("Close").Items(RowIndex))
                End If
                ' This path writes a Double through Field.SetValue, while the append path below
                ' adds text made by CStr.
                Me.GetField("Avg").SetValue(RowIndex, CDbl(m_Avg))
                Return
            End If
            ' The Volume, Value, Low, High and Close columns must already hold row RowIndex,
            ' because both paths read them by that index.
            If CDbl(Me.GetField("Volume").Items(RowIndex)) <> 0 Then
                m_Avg = (CDbl(Me.GetField("Value").Items(RowIndex)) * 10) / CDbl(Me.GetField("Volume").Items(RowIndex))
                ' -- REVIEW : AVG VALUE MUST IN RANGE OF LOW AND HIGH
                If CDbl(m_Avg) < CDbl(Me.GetField("Low").Items(RowIndex)) OrElse CDbl(m_Avg) > CDbl(Me.GetField("High").Items(RowIndex)) Then
                    m_Avg = (CDec(Me.GetField("Low").Items(RowIndex)) + CDec(Me.GetField("High").Items(RowIndex))) / 2
                End If
            Else
                m_Avg = CDec(Me.GetField("Close").Items(RowIndex))
            End If
            ' Appends at the end of Fields(94) whatever RowIndex is, so the new item lands at
            ' RowIndex only when the Avg column is exactly RowIndex items long.
            Fields(94).Items.Add(CStr(m_Avg))
        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the column through GetField, so the name is matched in any letter case, then lets
    ''' that Field store Value at RowIndex.
    ''' </summary>
    Public Sub SetValue(ByVal FieldName As String, ByVal RowIndex As Integer, ByVal Value As Double)
        Try
            Dim TempField As Field
            TempField = Me.GetField(FieldName)
            TempField.SetValue(RowIndex, Value)
        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the uppercased name in FieldsOptimize for a direct index. The linear scan runs only
    ''' for names that are not keys.
    ''' </summary>
    Public Function GetField(ByVal FieldName As String) As Field
        Dim TempField As Field = Nothing
        Try
            If FieldsOptimize.ContainsKey(FieldName.ToUpper) Then
                TempField = Fields(FieldsOptimize.Item(FieldName.ToUpper))
                Return TempField
            End If
            ' The scan compares names exactly, case-sensitively. Initialize and AddField register
            ' every name they add, so it mainly reaches fields placed into the public Fields list
            ' directly.
            For Each TempField In Fields
                If TempField.Fieldname.Equals(FieldName) Then
                    Exit For
                End If
            Next
        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message)
        End Try
        Return TempField
    End Function

    ''' <summary>
    ''' Appends the field, then registers its name at the new last index.
    ''' </summary>
    Public Sub AddField(ByVal newField As Field)
        ' This runs outside the Try, so a failure here is not rewrapped.
        Fields.Add(newField)
        Try
            ' For a duplicate name the earlier field keeps the key, so GetField keeps returning
            ' the earlier field.
            If Not FieldsOptimize.ContainsKey(newField.Fieldname.ToUpper) Then
                FieldsOptimize.Add(newField.Fieldname.ToUpper, Fields.Count - 1)
            End If
        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Removes a column by name. For a registered name the map is repaired afterwards so that the
    ''' indexes stay valid.
    ''' </summary>
    Public Sub RemoveField(ByVal FieldName As String)
        Try
            Dim TempField As Field = Nothing
            If FieldsOptimize.ContainsKey(FieldName.ToUpper) Then
                Dim RemovedIndex As Integer = FieldsOptimize.Item(FieldName.ToUpper)
                ' Removing at the index shifts every later Field down by one. For example,
                ' removing "VOLUME" at 5 moves "VALUE" from 6 to 5.
                Fields.RemoveAt(RemovedIndex)
                FieldsOptimize.Remove(FieldName.ToUpper)
                ' The loop walks a copy of the keys, which lets it change dictionary values during
                ' the loop. Each index above the removed one drops by 1 to follow the shift.
                For Each Key As String In New List(Of String)(FieldsOptimize.Keys)
                    If FieldsOptimize(Key) > RemovedIndex Then FieldsOptimize(Key) -= 1
                Next
                Return
            End If
            ' Names not in the map are matched exactly, case-sensitively. Only the first match is
            ' removed, and the map is not touched.
            For Each TempField In Fields
                If TempField.Fieldname.Equals(FieldName) Then
                    Me.Fields.Remove(TempField)
                    Exit For
                End If
            Next
        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns 0 when GetField yields Nothing. Otherwise the Field's stored value is converted with
    ''' CDec, so text that cannot be read as a number raises the wrapped exception.
    ''' </summary>
    Public Function GetValue(ByVal Fieldname As String, ByVal Index As Integer) As Decimal
        Dim m_Value As Decimal = 0
        Try
            Dim tempField As Field
            tempField = Me.GetField(Fieldname)
            If tempField IsNot Nothing Then
                m_Value = CDec(tempField.GetValue(Index))
            End If
        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message)
        End Try
        Return m_Value
    End Function

#End Region

#Region "IDisposable"
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' No resources are released, so this only records that disposal happened and repeat calls
        ' change nothing.
        If Not Me.disposedValue Then

        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' Follows the standard pattern of telling the garbage collector that finalization is
        ' unnecessary after an explicit Dispose.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
