' Defines chart indicators, each a Technical subclass, that copy per-bar data columns from the
' base recordset into output fields for plotting. Four classes (G-SCORE, trailing EPS, book value
' per share growth, trailing EPS growth) copy one source field through unchanged. Four
' cost-average classes split one cost-average field into a long series and a short series,
' choosing per bar by comparing an AP field with the previous bar's cost average. Every Calculate
' calls MyBase.Calculate, reads Db and Rs from the base class, refreshes only the last bar in
' partial mode, then replaces MyBase.Result and CalculateFields.
Imports System.Drawing

''' <summary>
''' Pass-through indicator that plots the GSCORE column of the source recordset as a histogram, one
''' value per record.
''' </summary>
Public Class TechnicalGSCORE
    Inherits Technical
    ''' <summary>
    ''' Used as the symbol, the series key, the source field name and the output field name, so
    ''' renaming it changes all four.
    ''' </summary>
    Public Const T_EPS_STRING As String = "GSCORE"
    ''' <summary>
    ''' Initializes a new instance of the <see cref="TechnicalGSCORE"/> class.
    ''' </summary>
    Public Sub New()
        MyBase.new()
        Name = "G-SCORE"
        Symbol = T_EPS_STRING
        Group = Technical.GroupTypes.Data
        Source = Technical.SourceTypes.Symbol
        SourceName = "{0}"

        Dim E As LineSerie
        ' The series is keyed by T_EPS_STRING; ColorTranslator.FromHtml turns the hex string into
        ' a System.Drawing.Color.
        E = New LineSerie(T_EPS_STRING, ColorTranslator.FromHtml("#A4D2FF"))
        E.DisplayType = LineSerie.LineSerieTypes.Histogram
        LineSeries.Add(E)

        LineSize = Technical.LineSizes.Medium
        CreateOnDefaultPanel = False
        ' These three settings turn on up/down colouring for the histogram; the mode string
        ' differs from the growth classes below, which use DISPLAY_COLOR_BY_ZERO.
        SupportDisplayUpDownColor = True
        EnabledDisplayUpDownColor = True
        DisplayUpDownType = "DISPLAY_COLOR_BY_VALUE"
        DecimalPlaces = 3


        Description = "G-SCORE"
        UsingPSIMS = True
        UsingFUNDAMENTAL = True

    End Sub

    ''' <summary>
    ''' Calculates this instance.
    ''' </summary>
    Public Overrides Sub Calculate()
        ' The base calculation runs before On Error is set, so its own errors reach the caller
        ' unchanged instead of being turned into error 1105.
        MyBase.Calculate()
        Dim Db As Database
        Dim FIELD_GSCORE As Field
        Dim Rs As Recordset
        Dim I As Integer
        Dim CalculateRows As Integer
        Dim Result As Recordset
        Dim F As Field
        ' DataSrc is both the CalculateFields key looked up in partial mode and the name given to
        ' a newly created output field, so the two stay in step.
        Dim DataSrc As String = T_EPS_STRING
        If DataSrc = "" Then DataSrc = T_EPS_STRING

        ' From here on, any runtime error jumps to nextsub, which replaces the original error with
        ' a generic error 1105.
        On Error GoTo nextsub
        Db = MyBase.Db
        Rs = MyBase.Rs

        ' Source column read from the base recordset; it must be indexable for every row from 0 to
        ' Db.GetRecordCount() - 1.
        F = Rs.GetField(T_EPS_STRING)

        ' The label is a dot, the series key, a space and whatever getOptionalString returns.
        LineSeries(0).DisplayName = String.Format(".{0} {1}", T_EPS_STRING, getOptionalString())

        ' Number of rows the output field must cover; the loop below writes indexes up to this
        ' count minus one.
        CalculateRows = Db.GetRecordCount()
        Dim startIndex As Integer = 0

        ' Partial mode only helps if an earlier run has already cached this field; otherwise the
        ' code falls back to a full rebuild even in partial mode.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(DataSrc) Then
            FIELD_GSCORE = CalculateFields(DataSrc)

            ' If a record was appended since the last run, the cached field gains one NULL_VALUE
            ' slot so index CalculateRows - 1 exists; this covers one new bar per run.
            If CalculateRows <> FIELD_GSCORE.Items.Count Then
                FIELD_GSCORE.Items.Add(NULL_VALUE)
            End If

            ' Only the last row is recomputed: with a cached field of 100 items and 101 records,
            ' one slot is added and the loop runs once for I = 100; with the count unchanged at
            ' 100, I = 99 is overwritten.
            startIndex = CalculateRows - 1
        Else
            ' Full mode creates a field sized to the record count and fills every row from 0.
            FIELD_GSCORE = New Field(DataSrc, CalculateRows)
        End If

        Dim D As Double
        For I = startIndex To CalculateRows - 1

            D = F.GetValue(I)
            ' The flag only ever moves from False to True here, as soon as any copied value
            ' differs from NULL_VALUE.
            If IsNotNullResult = False AndAlso D <> NULL_VALUE Then
                IsNotNullResult = True
            End If
            ' The value is copied as is, NULL_VALUE included, so gaps in the source stay gaps in
            ' the plot.
            FIELD_GSCORE.SetValue(I, D)
        Next I

        Result = New Recordset
        ' The previous result is disposed only after the new Recordset exists, and before
        ' MyBase.Result is pointed at the new one.
        If MyBase.Result IsNot Nothing Then
            MyBase.Result.Dispose()
        End If

        Result.AddField(FIELD_GSCORE)
        ' Caching the field under its Fieldname is what lets the next partial-mode run find it at
        ' the ContainsKey check above.
        If CalculateFields.ContainsKey(FIELD_GSCORE.Fieldname) Then
            CalculateFields(FIELD_GSCORE.Fieldname) = FIELD_GSCORE
        Else
            CalculateFields.Add(FIELD_GSCORE.Fieldname, FIELD_GSCORE)
        End If

        ' Assigning last means MyBase.Result keeps the disposed recordset if an error occurs after
        ' the Dispose call above.
        MyBase.Result = Result
        Exit Sub
nextsub:
        ' Raised from the error label reached only through On Error; the Exit Sub above keeps the
        ' normal path from falling into it.
        Err.Raise(1105, "General.GSCORE.UnexpectedError", "An unexpected error has occured")
    End Sub


End Class

''' <summary>
''' Pass-through indicator that plots the T_EPS source column as a line under a differently named
''' output field.
''' </summary>
Public Class TechnicalT_EPS
    Inherits Technical
    ''' <summary>
    ''' Despite the shared name with the other classes, this constant holds "T_EPS" and is the
    ''' symbol, series key and source column here.
    ''' </summary>
    Public Const T_EPS_STRING As String = "T_EPS"
    ''' <summary>
    ''' Initializes a new instance of the <see cref="TechnicalT_EPS"/> class.
    ''' </summary>
    Public Sub New()
        MyBase.new()
        Name = T_EPS_STRING
        Symbol = T_EPS_STRING
        Group = Technical.GroupTypes.Data
        Source = Technical.SourceTypes.Symbol
        SourceName = "{0}"

        Dim E As LineSerie
        E = New LineSerie(T_EPS_STRING, ColorTranslator.FromHtml("#7E87B5"))
        ' Drawn as a plain line, with no up/down colouring, unlike the other pass-through classes
        ' in this file.
        E.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(E)

        LineSize = Technical.LineSizes.Medium
        CreateOnDefaultPanel = False
        ' Both panel flags are False, so this indicator is not placed on the default panel or on
        ' the active panel.
        CreateOnActivePanel = False
        DecimalPlaces = 3


        Description = "Trailing EPS."
        UsingPSIMS = True


    End Sub

    ''' <summary>
    ''' Calculates this instance.
    ''' </summary>
    Public Overrides Sub Calculate()
        MyBase.Calculate()
        Dim Db As Database
        Dim FIELD_TPE As Field
        Dim Rs As Recordset
        Dim I As Integer
        Dim CalculateRows As Integer
        Dim Result As Recordset
        Dim F As Field
        ' The output field and cache key is "Trailing EPS", which differs from the source column
        ' name T_EPS_STRING read below.
        Dim DataSrc As String = "Trailing EPS"
        If DataSrc = "" Then DataSrc = T_EPS_STRING

        On Error GoTo nextsub
        Db = MyBase.Db
        Rs = MyBase.Rs

        ' Input is read by T_EPS_STRING, while output goes to DataSrc, so the recordset column and
        ' the cached field have different names.
        F = Rs.GetField(T_EPS_STRING)

        LineSeries(0).DisplayName = String.Format(".{0} {1}", T_EPS_STRING, getOptionalString())

        CalculateRows = Db.GetRecordCount()
        Dim startIndex As Integer = 0

        ' Same incremental scheme as TechnicalGSCORE: reuse the cached "Trailing EPS" field and
        ' recompute only index CalculateRows - 1.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(DataSrc) Then
            FIELD_TPE = CalculateFields(DataSrc)

            ' One NULL_VALUE slot is appended when the record count no longer matches the cached
            ' length, so the following SetValue has a slot to write.
            If CalculateRows <> FIELD_TPE.Items.Count Then
                FIELD_TPE.Items.Add(NULL_VALUE)
            End If

            startIndex = CalculateRows - 1
        Else
            FIELD_TPE = New Field(DataSrc, CalculateRows)
        End If

        Dim D As Double
        ' In full mode this runs from 0; in partial mode it runs once, for the last row only.
        For I = startIndex To CalculateRows - 1

            D = F.GetValue(I)
            ' Marks that at least one real value was seen; this method never clears the flag.
            If IsNotNullResult = False AndAlso D <> NULL_VALUE Then
                IsNotNullResult = True
            End If
            FIELD_TPE.SetValue(I, D)
        Next I

        Result = New Recordset
        If MyBase.Result IsNot Nothing Then
            MyBase.Result.Dispose()
        End If

        Result.AddField(FIELD_TPE)
        ' Stored under Fieldname so that the partial lookup by DataSrc finds it, provided the
        ' field keeps the name it was created with.
        If CalculateFields.ContainsKey(FIELD_TPE.Fieldname) Then
            CalculateFields(FIELD_TPE.Fieldname) = FIELD_TPE
        Else
            CalculateFields.Add(FIELD_TPE.Fieldname, FIELD_TPE)
        End If

        MyBase.Result = Result
        Exit Sub
nextsub:
        ' All failures after On Error surface as error 1105 with this source string.
        Err.Raise(1105, "General.PE.UnexpectedError", "An unexpected error has occured")
    End Sub


End Class


''' <summary>
''' Pass-through indicator for the BVS_GROWTH_PERCENT column, plotted as a histogram with colouring
''' by sign.
''' </summary>
Public Class TechnicalBVS_GROWTH_PERCENT
    Inherits Technical
    ''' <summary>
    ''' Holds "BVSG" here and serves as symbol and series key, while the data itself is read and
    ''' stored as BVS_GROWTH_PERCENT.
    ''' </summary>
    Public Const T_EPS_STRING As String = "BVSG"
    ''' <summary>
    ''' Initializes a new instance of the <see cref="TechnicalBVS_GROWTH_PERCENT"/> class.
    ''' </summary>
    Public Sub New()
        MyBase.new()
        Name = "Book Value Per Share GROWTH %"
        Symbol = T_EPS_STRING
        Group = Technical.GroupTypes.Data
        Source = Technical.SourceTypes.Symbol
        SourceName = "{0}"

        Dim E As LineSerie
        E = New LineSerie(T_EPS_STRING, ColorTranslator.FromHtml("#FFFF55"))
        E.DisplayType = LineSerie.LineSerieTypes.Histogram
        LineSeries.Add(E)

        LineSize = Technical.LineSizes.Medium
        CreateOnDefaultPanel = False
        CreateOnActivePanel = False
        SupportDisplayUpDownColor = True
        EnabledDisplayUpDownColor = True
        ' Up/down colouring is set to DISPLAY_COLOR_BY_ZERO, the same mode as the trailing EPS
        ' growth class.
        DisplayUpDownType = "DISPLAY_COLOR_BY_ZERO"
        DecimalPlaces = 3


        Description = "Book Value Per Share GROWTH %"
        UsingPSIMS = True
        UsingFUNDAMENTAL = True

    End Sub

    ''' <summary>
    ''' Calculates this instance.
    ''' </summary>
    Public Overrides Sub Calculate()
        MyBase.Calculate()
        Dim Db As Database
        Dim FIELD_TPE As Field
        Dim Rs As Recordset
        Dim I As Integer
        Dim CalculateRows As Integer
        Dim Result As Recordset
        Dim F As Field
        ' Source column name and output field name are the same string here, so the cached field
        ' and the input column share a name.
        Dim DataSrc As String = "BVS_GROWTH_PERCENT"
        If DataSrc = "" Then DataSrc = T_EPS_STRING

        On Error GoTo nextsub
        Db = MyBase.Db
        Rs = MyBase.Rs

        ' The column name is written out again instead of using DataSrc, so both must be changed
        ' together.
        F = Rs.GetField("BVS_GROWTH_PERCENT")

        LineSeries(0).DisplayName = String.Format(".{0} {1}", T_EPS_STRING, getOptionalString())

        CalculateRows = Db.GetRecordCount()
        Dim startIndex As Integer = 0

        ' Partial recalculation reuses the cached field and touches only the newest row, as in the
        ' classes above.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(DataSrc) Then
            FIELD_TPE = CalculateFields(DataSrc)

            ' Append one NULL_VALUE when a bar has been added, keeping the field length equal to
            ' the record count.
            If CalculateRows <> FIELD_TPE.Items.Count Then
                FIELD_TPE.Items.Add(NULL_VALUE)
            End If

            startIndex = CalculateRows - 1
        Else
            FIELD_TPE = New Field(DataSrc, CalculateRows)
        End If

        Dim D As Double
        ' Copies each row from the source field to the output field, starting at 0 or at the last
        ' row.
        For I = startIndex To CalculateRows - 1

            D = F.GetValue(I)
            ' The flag becomes True on the first non-null value and stays True.
            If IsNotNullResult = False AndAlso D <> NULL_VALUE Then
                IsNotNullResult = True
            End If
            FIELD_TPE.SetValue(I, D)
        Next I

        Result = New Recordset
        If MyBase.Result IsNot Nothing Then
            MyBase.Result.Dispose()
        End If

        Result.AddField(FIELD_TPE)
        ' Replace or add the cache entry so later partial runs start from this field.
        If CalculateFields.ContainsKey(FIELD_TPE.Fieldname) Then
            CalculateFields(FIELD_TPE.Fieldname) = FIELD_TPE
        Else
            CalculateFields.Add(FIELD_TPE.Fieldname, FIELD_TPE)
        End If

        MyBase.Result = Result
        Exit Sub
nextsub:
        ' The error source names trailing EPS growth although this class handles book value
        ' growth; callers matching on the source string see the same text for both.
        Err.Raise(1105, "General.TEPS_GROWTH_PERCENT.UnexpectedError", "An unexpected error has occured")
    End Sub


End Class

''' <summary>
''' Pass-through indicator for the TEPS_GROWTH_PERCENT column, drawn as a histogram coloured by
''' sign.
''' </summary>
Public Class TechnicalTEPS_GROWTH_PERCENT
    Inherits Technical
    ''' <summary>
    ''' "T_EPSG" is the symbol and series key; the source column and output field use
    ''' TEPS_GROWTH_PERCENT instead.
    ''' </summary>
    Public Const T_EPS_STRING As String = "T_EPSG"
    ''' <summary>
    ''' Initializes a new instance of the <see cref="TechnicalTEPS_GROWTH_PERCENT"/> class.
    ''' </summary>
    Public Sub New()
        MyBase.new()
        Name = "Trailing EPS GROWTH %"
        Symbol = T_EPS_STRING
        Group = Technical.GroupTypes.Data
        Source = Technical.SourceTypes.Symbol
        SourceName = "{0}"

        Dim E As LineSerie
        E = New LineSerie(T_EPS_STRING, ColorTranslator.FromHtml("#006400"))
        E.DisplayType = LineSerie.LineSerieTypes.Histogram
        LineSeries.Add(E)

        LineSize = Technical.LineSizes.Medium
        CreateOnDefaultPanel = False
        CreateOnActivePanel = False
        SupportDisplayUpDownColor = True
        EnabledDisplayUpDownColor = True
        DisplayUpDownType = "DISPLAY_COLOR_BY_ZERO"
        DecimalPlaces = 3


        Description = "Trailing EPS GROWTH %"
        UsingPSIMS = True
        UsingFUNDAMENTAL = True

    End Sub

    ''' <summary>
    ''' Calculates this instance.
    ''' </summary>
    Public Overrides Sub Calculate()
        MyBase.Calculate()
        Dim Db As Database
        Dim FIELD_TPE As Field
        Dim Rs As Recordset
        Dim I As Integer
        Dim CalculateRows As Integer
        Dim Result As Recordset
        Dim F As Field
        ' Acts as the cache key and output field name; it matches the column read below.
        Dim DataSrc As String = "TEPS_GROWTH_PERCENT"
        If DataSrc = "" Then DataSrc = T_EPS_STRING

        On Error GoTo nextsub
        Db = MyBase.Db
        Rs = MyBase.Rs

        ' The source column name is repeated here as a literal and must match DataSrc for input
        ' and output to line up.
        F = Rs.GetField("TEPS_GROWTH_PERCENT")

        LineSeries(0).DisplayName = String.Format(".{0} {1}", T_EPS_STRING, getOptionalString())

        CalculateRows = Db.GetRecordCount()
        Dim startIndex As Integer = 0

        ' When the field is already cached, only index CalculateRows - 1 is rebuilt; otherwise
        ' every row is rebuilt.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(DataSrc) Then
            FIELD_TPE = CalculateFields(DataSrc)

            ' Grows the cached field by one when the record count has moved past it.
            If CalculateRows <> FIELD_TPE.Items.Count Then
                FIELD_TPE.Items.Add(NULL_VALUE)
            End If

            startIndex = CalculateRows - 1
        Else
            FIELD_TPE = New Field(DataSrc, CalculateRows)
        End If

        Dim D As Double
        For I = startIndex To CalculateRows - 1

            D = F.GetValue(I)
            ' Records that the output holds real data; never reset inside this method.
            If IsNotNullResult = False AndAlso D <> NULL_VALUE Then
                IsNotNullResult = True
            End If
            FIELD_TPE.SetValue(I, D)
        Next I

        Result = New Recordset
        If MyBase.Result IsNot Nothing Then
            MyBase.Result.Dispose()
        End If

        Result.AddField(FIELD_TPE)
        ' Keeps CalculateFields pointing at the field placed in the new result.
        If CalculateFields.ContainsKey(FIELD_TPE.Fieldname) Then
            CalculateFields(FIELD_TPE.Fieldname) = FIELD_TPE
        Else
            CalculateFields.Add(FIELD_TPE.Fieldname, FIELD_TPE)
        End If

        MyBase.Result = Result
        Exit Sub
nextsub:
        Err.Raise(1105, "General.TEPS_GROWTH_PERCENT.UnexpectedError", "An unexpected error has occured")
    End Sub


End Class


''' <summary>
''' Splits the foreign cost-average column into two line series: a long series where the AP value is
''' above the previous bar's cost average, and a short series otherwise.
''' </summary>
Public Class TechnicalCostAVGForeign
    Inherits Technical
    ''' <summary>
    ''' Key and output field name of the long series, which is LineSeries(0).
    ''' </summary>
    Public Const CAF_STRING_LONG As String = "COSTAVG_F_L"
    ''' <summary>
    ''' Key and output field name of the short series, which is LineSeries(1).
    ''' </summary>
    Public Const CAF_STRING_SHORT As String = "COSTAVG_F_S"

    ''' <summary>
    ''' Initializes a new instance of the <see cref="TechnicalCostAVGForeign"/> class.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Name = "Cost AVG Foreign Investors"
        Symbol = "COSTAVG_F"
        Group = Technical.GroupTypes.Data
        Source = Technical.SourceTypes.Symbol
        SourceName = "{0}"
        Dim LineSerie As LineSerie

        ' The order of these Add calls fixes the indexes used in Calculate: long first at 0, short
        ' second at 1.
        LineSerie = New LineSerie(CAF_STRING_LONG, ColorTranslator.FromHtml("#80CA51"))
        LineSerie.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(LineSerie)

        LineSerie = New LineSerie(CAF_STRING_SHORT, ColorTranslator.FromHtml("#F80028"))
        LineSerie.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(LineSerie)

        LineSize = Technical.LineSizes.Medium
        ' Unlike the pass-through classes, the cost-average indicators are created on the default
        ' panel.
        CreateOnDefaultPanel = True
        CreateOnActivePanel = False

        DecimalPlaces = 3

        Description = "Cost AVG Foreign Investors"

        UsingCostAVGFundFlow = True
    End Sub

    ''' <summary>
    ''' Calculates this instance.
    ''' </summary>
    Public Overrides Sub Calculate()
        MyBase.Calculate()

        Dim Db As Database
        Dim FIELD_CAF_RESULT_LONG As Field
        Dim FIELD_CAF_RESULT_SHORT As Field

        Dim FIELD_CAF As Field
        Dim FIELD_AP As Field

        Dim Rs As Recordset
        Dim I As Integer
        Dim CalculateRows As Integer

        Dim Result As Recordset

        On Error GoTo nextsub
        Db = MyBase.Db
        Rs = MyBase.Rs

        ' Cost-average values to plot; GetValue(I - 1) of this same field is the threshold for bar
        ' I.
        FIELD_CAF = Rs.GetField("CostAVGForeign")
        ' Compared per bar with the previous cost average to decide whether the bar's value goes
        ' to the long or the short series.
        FIELD_AP = Rs.GetField("APForeign")

        LineSeries(0).DisplayName = String.Format(".{0} {1}", CAF_STRING_LONG, getOptionalString())
        LineSeries(1).DisplayName = String.Format(".{0} {1}", CAF_STRING_SHORT, getOptionalString())

        CalculateRows = Db.GetRecordCount()
        Dim startIndex As Integer = 0
        ' Each of the two output fields is checked in the cache on its own, and each gets one
        ' NULL_VALUE slot if a record was added since the last run.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(CAF_STRING_LONG) Then
            FIELD_CAF_RESULT_LONG = CalculateFields(CAF_STRING_LONG)

            If CalculateRows <> FIELD_CAF_RESULT_LONG.Items.Count Then
                FIELD_CAF_RESULT_LONG.Items.Add(NULL_VALUE)
            End If

            startIndex = CalculateRows - 1
        Else
            FIELD_CAF_RESULT_LONG = New Field(CAF_STRING_LONG, CalculateRows)
        End If

        ' startIndex is set again to the same value; if only one of the two fields is cached, the
        ' whole range is rebuilt from 0.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(CAF_STRING_SHORT) Then
            FIELD_CAF_RESULT_SHORT = CalculateFields(CAF_STRING_SHORT)

            If CalculateRows <> FIELD_CAF_RESULT_SHORT.Items.Count Then
                FIELD_CAF_RESULT_SHORT.Items.Add(NULL_VALUE)
            End If

            startIndex = CalculateRows - 1
        Else
            FIELD_CAF_RESULT_SHORT = New Field(CAF_STRING_SHORT, CalculateRows)
        End If
        Dim V As Double

        For I = startIndex To CalculateRows - 1
            V = FIELD_CAF.GetValue(I)
            If IsNotNullResult = False AndAlso V <> NULL_VALUE Then
                IsNotNullResult = True
            End If
            ' Bar 0 has no previous cost average to compare with, so both series are NULL_VALUE
            ' there.
            If I = 0 Then
                FIELD_CAF_RESULT_LONG.SetValue(I, NULL_VALUE)
                FIELD_CAF_RESULT_SHORT.SetValue(I, NULL_VALUE)
            Else
                ' A cost average of exactly 0 hides the bar from both series.
                If V = 0 Then
                    'remove cost avg if net = 0
                    FIELD_CAF_RESULT_SHORT.SetValue(I, NULL_VALUE)
                    FIELD_CAF_RESULT_LONG.SetValue(I, NULL_VALUE)
                Else
                    ' Example: previous cost average 10.0, AP 10.5 and value 10.2 put 10.2 in the
                    ' long series; AP 9.8, or AP exactly 10.0, puts it in the short series, since
                    ' the test is strictly greater.
                    If FIELD_AP.GetValue(I) > FIELD_CAF.GetValue(I - 1) Then
                        FIELD_CAF_RESULT_LONG.SetValue(I, V)
                        FIELD_CAF_RESULT_SHORT.SetValue(I, NULL_VALUE)
                    Else
                        FIELD_CAF_RESULT_SHORT.SetValue(I, V)
                        FIELD_CAF_RESULT_LONG.SetValue(I, NULL_VALUE)
                    End If
                End If
            End If


        Next I

        ' Both output fields go into one new recordset, long first, matching the LineSeries order.
        Result = New Recordset
        If MyBase.Result IsNot Nothing Then
            MyBase.Result.Dispose()
        End If
        Result.AddField(FIELD_CAF_RESULT_LONG)
        Result.AddField(FIELD_CAF_RESULT_SHORT)
        ' Both fields are cached under their own names so that a partial run can pick up each of
        ' them.
        If CalculateFields.ContainsKey(FIELD_CAF_RESULT_LONG.Fieldname) Then
            CalculateFields(FIELD_CAF_RESULT_LONG.Fieldname) = FIELD_CAF_RESULT_LONG
        Else
            CalculateFields.Add(FIELD_CAF_RESULT_LONG.Fieldname, FIELD_CAF_RESULT_LONG)
        End If

        If CalculateFields.ContainsKey(FIELD_CAF_RESULT_SHORT.Fieldname) Then
            CalculateFields(FIELD_CAF_RESULT_SHORT.Fieldname) = FIELD_CAF_RESULT_SHORT
        Else
            CalculateFields.Add(FIELD_CAF_RESULT_SHORT.Fieldname, FIELD_CAF_RESULT_SHORT)
        End If

        MyBase.Result = Result
        Exit Sub
nextsub:
        ' Any runtime error after On Error ends here as error 1105.
        Err.Raise(1105, "General.CostAVGForeign.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class

''' <summary>
''' Same long/short split as TechnicalCostAVGForeign, applied to the local institutions cost-average
''' and AP columns.
''' </summary>
Public Class TechnicalCostAVGLocalInstitutions
    Inherits Technical
    ''' <summary>
    ''' Long series key, shown as LineSeries(0).
    ''' </summary>
    Public Const CAF_STRING_LONG As String = "COSTAVG_I_L"
    ''' <summary>
    ''' Short series key, shown as LineSeries(1).
    ''' </summary>
    Public Const CAF_STRING_SHORT As String = "COSTAVG_I_S"

    ''' <summary>
    ''' Initializes a new instance of the <see cref="TechnicalCostAVGLocalInstitutions"/> class.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Name = "Cost AVG Institutions"
        Symbol = "COSTAVG_I"
        Group = Technical.GroupTypes.Data
        Source = Technical.SourceTypes.Symbol
        SourceName = "{0}"
        Dim LineSerie As LineSerie

        ' Long series must be added before short, because Calculate refers to them by index 0 and
        ' 1.
        LineSerie = New LineSerie(CAF_STRING_LONG, ColorTranslator.FromHtml("#80CA51"))
        LineSerie.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(LineSerie)

        LineSerie = New LineSerie(CAF_STRING_SHORT, ColorTranslator.FromHtml("#F80028"))
        LineSerie.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(LineSerie)

        LineSize = Technical.LineSizes.Medium
        CreateOnDefaultPanel = True
        CreateOnActivePanel = False

        DecimalPlaces = 3

        Description = "Cost AVG Institutions"

        UsingCostAVGFundFlow = True
    End Sub

    ''' <summary>
    ''' Calculates this instance.
    ''' </summary>
    Public Overrides Sub Calculate()
        MyBase.Calculate()

        Dim Db As Database
        Dim FIELD_CAF_RESULT_LONG As Field
        Dim FIELD_CAF_RESULT_SHORT As Field

        Dim FIELD_CAF As Field
        Dim FIELD_AP As Field

        Dim Rs As Recordset
        Dim I As Integer
        Dim CalculateRows As Integer

        Dim Result As Recordset

        On Error GoTo nextsub
        Db = MyBase.Db
        Rs = MyBase.Rs

        ' Cost-average source; the previous row of this field is the comparison threshold.
        FIELD_CAF = Rs.GetField("CostAVGLocalInstitutions")
        ' AP value compared against the previous bar's cost average.
        FIELD_AP = Rs.GetField("APLocalInstitutions")

        LineSeries(0).DisplayName = String.Format(".{0} {1}", CAF_STRING_LONG, getOptionalString())
        LineSeries(1).DisplayName = String.Format(".{0} {1}", CAF_STRING_SHORT, getOptionalString())

        CalculateRows = Db.GetRecordCount()
        Dim startIndex As Integer = 0
        ' Partial mode is chosen per output field; each cached field is extended by one slot when
        ' the record count has grown.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(CAF_STRING_LONG) Then
            FIELD_CAF_RESULT_LONG = CalculateFields(CAF_STRING_LONG)

            If CalculateRows <> FIELD_CAF_RESULT_LONG.Items.Count Then
                FIELD_CAF_RESULT_LONG.Items.Add(NULL_VALUE)
            End If

            startIndex = CalculateRows - 1
        Else
            FIELD_CAF_RESULT_LONG = New Field(CAF_STRING_LONG, CalculateRows)
        End If

        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(CAF_STRING_SHORT) Then
            FIELD_CAF_RESULT_SHORT = CalculateFields(CAF_STRING_SHORT)

            If CalculateRows <> FIELD_CAF_RESULT_SHORT.Items.Count Then
                FIELD_CAF_RESULT_SHORT.Items.Add(NULL_VALUE)
            End If

            ' Both branches give the same startIndex, so the last row alone is recomputed only
            ' when both fields are cached.
            startIndex = CalculateRows - 1
        Else
            FIELD_CAF_RESULT_SHORT = New Field(CAF_STRING_SHORT, CalculateRows)
        End If
        Dim V As Double

        For I = startIndex To CalculateRows - 1
            V = FIELD_CAF.GetValue(I)
            If IsNotNullResult = False AndAlso V <> NULL_VALUE Then
                IsNotNullResult = True
            End If
            ' No previous bar exists at index 0, so both series stay empty there.
            If I = 0 Then
                FIELD_CAF_RESULT_LONG.SetValue(I, NULL_VALUE)
                FIELD_CAF_RESULT_SHORT.SetValue(I, NULL_VALUE)
            Else
                ' Zero cost average clears both series for this bar.
                If V = 0 Then
                    'remove cost avg if net = 0
                    FIELD_CAF_RESULT_SHORT.SetValue(I, NULL_VALUE)
                    FIELD_CAF_RESULT_LONG.SetValue(I, NULL_VALUE)
                Else
                    ' Strictly greater sends the value to the long series; equal or lower sends it
                    ' to the short series.
                    If FIELD_AP.GetValue(I) > FIELD_CAF.GetValue(I - 1) Then
                        FIELD_CAF_RESULT_LONG.SetValue(I, V)
                        FIELD_CAF_RESULT_SHORT.SetValue(I, NULL_VALUE)
                    Else
                        FIELD_CAF_RESULT_SHORT.SetValue(I, V)
                        FIELD_CAF_RESULT_LONG.SetValue(I, NULL_VALUE)
                    End If
                End If
            End If


        Next I

        Result = New Recordset
        If MyBase.Result IsNot Nothing Then
            MyBase.Result.Dispose()
        End If
        Result.AddField(FIELD_CAF_RESULT_LONG)
        Result.AddField(FIELD_CAF_RESULT_SHORT)
        ' Cache both fields by name for the next incremental run.
        If CalculateFields.ContainsKey(FIELD_CAF_RESULT_LONG.Fieldname) Then
            CalculateFields(FIELD_CAF_RESULT_LONG.Fieldname) = FIELD_CAF_RESULT_LONG
        Else
            CalculateFields.Add(FIELD_CAF_RESULT_LONG.Fieldname, FIELD_CAF_RESULT_LONG)
        End If

        If CalculateFields.ContainsKey(FIELD_CAF_RESULT_SHORT.Fieldname) Then
            CalculateFields(FIELD_CAF_RESULT_SHORT.Fieldname) = FIELD_CAF_RESULT_SHORT
        Else
            CalculateFields.Add(FIELD_CAF_RESULT_SHORT.Fieldname, FIELD_CAF_RESULT_SHORT)
        End If

        MyBase.Result = Result
        Exit Sub
nextsub:
        ' The error source string is the same as in the foreign investors class, so callers cannot
        ' tell the two apart by it.
        Err.Raise(1105, "General.CostAVGForeign.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class

''' <summary>
''' Long/short cost-average split for the local investors columns, with the same per-bar rule as the
''' other cost-average classes.
''' </summary>
Public Class TechnicalCostAVGInvestor
    Inherits Technical
    ''' <summary>
    ''' Long series key at LineSeries(0).
    ''' </summary>
    Public Const CAF_STRING_LONG As String = "COSTAVG_C_L"
    ''' <summary>
    ''' Short series key at LineSeries(1).
    ''' </summary>
    Public Const CAF_STRING_SHORT As String = "COSTAVG_C_S"

    ''' <summary>
    ''' Initializes a new instance of the <see cref="TechnicalCostAVGInvestor"/> class.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Name = "Cost AVG Local Investors"
        Symbol = "COSTAVG_C"
        Group = Technical.GroupTypes.Data
        Source = Technical.SourceTypes.Symbol
        SourceName = "{0}"
        Dim LineSerie As LineSerie

        ' Adding long before short keeps LineSeries(0) and LineSeries(1) in the order Calculate
        ' expects.
        LineSerie = New LineSerie(CAF_STRING_LONG, ColorTranslator.FromHtml("#80CA51"))
        LineSerie.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(LineSerie)

        LineSerie = New LineSerie(CAF_STRING_SHORT, ColorTranslator.FromHtml("#F80028"))
        LineSerie.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(LineSerie)

        LineSize = Technical.LineSizes.Medium
        CreateOnDefaultPanel = True
        CreateOnActivePanel = False

        DecimalPlaces = 3

        Description = "Cost AVG Local Investors"

        UsingCostAVGFundFlow = True
    End Sub

    ''' <summary>
    ''' Calculates this instance.
    ''' </summary>
    Public Overrides Sub Calculate()
        MyBase.Calculate()

        Dim Db As Database
        Dim FIELD_CAF_RESULT_LONG As Field
        Dim FIELD_CAF_RESULT_SHORT As Field

        Dim FIELD_CAF As Field
        Dim FIELD_AP As Field

        Dim Rs As Recordset
        Dim I As Integer
        Dim CalculateRows As Integer

        Dim Result As Recordset

        On Error GoTo nextsub
        Db = MyBase.Db
        Rs = MyBase.Rs

        ' Source column names must match the recordset exactly; this one is spelled
        ' CostAvgLocalInvestors.
        FIELD_CAF = Rs.GetField("CostAvgLocalInvestors")
        ' AP column for local investors, compared with the previous bar's cost average.
        FIELD_AP = Rs.GetField("APLocalInvestors")

        LineSeries(0).DisplayName = String.Format(".{0} {1}", CAF_STRING_LONG, getOptionalString())
        LineSeries(1).DisplayName = String.Format(".{0} {1}", CAF_STRING_SHORT, getOptionalString())

        CalculateRows = Db.GetRecordCount()
        Dim startIndex As Integer = 0
        ' Reuse the cached long field in partial mode, appending one NULL_VALUE slot if a bar was
        ' added.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(CAF_STRING_LONG) Then
            FIELD_CAF_RESULT_LONG = CalculateFields(CAF_STRING_LONG)

            If CalculateRows <> FIELD_CAF_RESULT_LONG.Items.Count Then
                FIELD_CAF_RESULT_LONG.Items.Add(NULL_VALUE)
            End If

            startIndex = CalculateRows - 1
        Else
            FIELD_CAF_RESULT_LONG = New Field(CAF_STRING_LONG, CalculateRows)
        End If

        ' Same for the short field; if either lookup fails, that field is rebuilt from row 0.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(CAF_STRING_SHORT) Then
            FIELD_CAF_RESULT_SHORT = CalculateFields(CAF_STRING_SHORT)

            If CalculateRows <> FIELD_CAF_RESULT_SHORT.Items.Count Then
                FIELD_CAF_RESULT_SHORT.Items.Add(NULL_VALUE)
            End If

            startIndex = CalculateRows - 1
        Else
            FIELD_CAF_RESULT_SHORT = New Field(CAF_STRING_SHORT, CalculateRows)
        End If
        Dim V As Double

        For I = startIndex To CalculateRows - 1
            V = FIELD_CAF.GetValue(I)
            If IsNotNullResult = False AndAlso V <> NULL_VALUE Then
                IsNotNullResult = True
            End If
            ' Index 0 has no prior cost average, so it is NULL_VALUE in both series.
            If I = 0 Then
                FIELD_CAF_RESULT_LONG.SetValue(I, NULL_VALUE)
                FIELD_CAF_RESULT_SHORT.SetValue(I, NULL_VALUE)
            Else
                ' A zero cost average yields no point in either series.
                If V = 0 Then
                    'remove cost avg if net = 0
                    FIELD_CAF_RESULT_SHORT.SetValue(I, NULL_VALUE)
                    FIELD_CAF_RESULT_LONG.SetValue(I, NULL_VALUE)
                Else
                    ' Example: previous cost average 50, AP 51 and value 50.4 give long 50.4 and
                    ' short NULL_VALUE; AP 50 gives short 50.4.
                    If FIELD_AP.GetValue(I) > FIELD_CAF.GetValue(I - 1) Then
                        FIELD_CAF_RESULT_LONG.SetValue(I, V)
                        FIELD_CAF_RESULT_SHORT.SetValue(I, NULL_VALUE)
                    Else
                        FIELD_CAF_RESULT_SHORT.SetValue(I, V)
                        FIELD_CAF_RESULT_LONG.SetValue(I, NULL_VALUE)
                    End If
                End If
            End If


        Next I

        Result = New Recordset
        If MyBase.Result IsNot Nothing Then
            MyBase.Result.Dispose()
        End If
        Result.AddField(FIELD_CAF_RESULT_LONG)
        Result.AddField(FIELD_CAF_RESULT_SHORT)
        ' Registers both fields so partial recalculation can find them by name.
        If CalculateFields.ContainsKey(FIELD_CAF_RESULT_LONG.Fieldname) Then
            CalculateFields(FIELD_CAF_RESULT_LONG.Fieldname) = FIELD_CAF_RESULT_LONG
        Else
            CalculateFields.Add(FIELD_CAF_RESULT_LONG.Fieldname, FIELD_CAF_RESULT_LONG)
        End If

        If CalculateFields.ContainsKey(FIELD_CAF_RESULT_SHORT.Fieldname) Then
            CalculateFields(FIELD_CAF_RESULT_SHORT.Fieldname) = FIELD_CAF_RESULT_SHORT
        Else
            CalculateFields.Add(FIELD_CAF_RESULT_SHORT.Fieldname, FIELD_CAF_RESULT_SHORT)
        End If

        MyBase.Result = Result
        Exit Sub
nextsub:
        ' Error 1105 replaces whatever error triggered the jump.
        Err.Raise(1105, "General.CostAVGForeign.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class


''' <summary>
''' Long/short cost-average split for the proprietary columns, displayed under the broker name.
''' </summary>
Public Class TechnicalCostAVGProprietary
    Inherits Technical
    ''' <summary>
    ''' Long series key at LineSeries(0).
    ''' </summary>
    Public Const CAF_STRING_LONG As String = "COSTAVG_B_L"
    ''' <summary>
    ''' Short series key at LineSeries(1).
    ''' </summary>
    Public Const CAF_STRING_SHORT As String = "COSTAVG_B_S"

    ''' <summary>
    ''' Initializes a new instance of the <see cref="TechnicalCostAVGProprietary"/> class.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Name = "Cost AVG Broker"
        Symbol = "COSTAVG_B"
        Group = Technical.GroupTypes.Data
        Source = Technical.SourceTypes.Symbol
        SourceName = "{0}"
        Dim LineSerie As LineSerie

        ' Long first, then short, to match the indexes used when setting display names in
        ' Calculate.
        LineSerie = New LineSerie(CAF_STRING_LONG, ColorTranslator.FromHtml("#80CA51"))
        LineSerie.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(LineSerie)

        LineSerie = New LineSerie(CAF_STRING_SHORT, ColorTranslator.FromHtml("#F80028"))
        LineSerie.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(LineSerie)

        LineSize = Technical.LineSizes.Medium
        CreateOnDefaultPanel = True
        CreateOnActivePanel = False

        DecimalPlaces = 3

        Description = "Cost AVG Broker"

        UsingCostAVGFundFlow = True
    End Sub

    ''' <summary>
    ''' Calculates this instance.
    ''' </summary>
    Public Overrides Sub Calculate()
        MyBase.Calculate()

        Dim Db As Database
        Dim FIELD_CAF_RESULT_LONG As Field
        Dim FIELD_CAF_RESULT_SHORT As Field

        Dim FIELD_CAF As Field
        Dim FIELD_AP As Field

        Dim Rs As Recordset
        Dim I As Integer
        Dim CalculateRows As Integer

        Dim Result As Recordset

        On Error GoTo nextsub
        Db = MyBase.Db
        Rs = MyBase.Rs

        ' Cost-average source for this class; its previous row is the threshold for the long/short
        ' choice.
        FIELD_CAF = Rs.GetField("CostAvgProprietary")
        ' AP column for the proprietary group.
        FIELD_AP = Rs.GetField("APProprietary")

        LineSeries(0).DisplayName = String.Format(".{0} {1}", CAF_STRING_LONG, getOptionalString())
        LineSeries(1).DisplayName = String.Format(".{0} {1}", CAF_STRING_SHORT, getOptionalString())

        CalculateRows = Db.GetRecordCount()
        Dim startIndex As Integer = 0
        ' Incremental path for the long field: reuse the cache, extend by one slot if needed, and
        ' recompute the last row only.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(CAF_STRING_LONG) Then
            FIELD_CAF_RESULT_LONG = CalculateFields(CAF_STRING_LONG)

            If CalculateRows <> FIELD_CAF_RESULT_LONG.Items.Count Then
                FIELD_CAF_RESULT_LONG.Items.Add(NULL_VALUE)
            End If

            startIndex = CalculateRows - 1
        Else
            FIELD_CAF_RESULT_LONG = New Field(CAF_STRING_LONG, CalculateRows)
        End If

        ' Incremental path for the short field, which must also be cached for the run to stay
        ' partial.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(CAF_STRING_SHORT) Then
            FIELD_CAF_RESULT_SHORT = CalculateFields(CAF_STRING_SHORT)

            If CalculateRows <> FIELD_CAF_RESULT_SHORT.Items.Count Then
                FIELD_CAF_RESULT_SHORT.Items.Add(NULL_VALUE)
            End If

            startIndex = CalculateRows - 1
        Else
            FIELD_CAF_RESULT_SHORT = New Field(CAF_STRING_SHORT, CalculateRows)
        End If
        Dim V As Double

        For I = startIndex To CalculateRows - 1
            V = FIELD_CAF.GetValue(I)
            If IsNotNullResult = False AndAlso V <> NULL_VALUE Then
                IsNotNullResult = True
            End If
            ' At bar 0 both series are NULL_VALUE, because no previous cost average exists.
            If I = 0 Then
                FIELD_CAF_RESULT_LONG.SetValue(I, NULL_VALUE)
                FIELD_CAF_RESULT_SHORT.SetValue(I, NULL_VALUE)
            Else
                ' Bars with a cost average of 0 are dropped from both series.
                If V = 0 Then
                    'remove cost avg if net = 0
                    FIELD_CAF_RESULT_SHORT.SetValue(I, NULL_VALUE)
                    FIELD_CAF_RESULT_LONG.SetValue(I, NULL_VALUE)
                Else
                    ' Exactly one series gets the value at each bar after the first with a
                    ' non-zero cost average; the other gets NULL_VALUE.
                    If FIELD_AP.GetValue(I) > FIELD_CAF.GetValue(I - 1) Then
                        FIELD_CAF_RESULT_LONG.SetValue(I, V)
                        FIELD_CAF_RESULT_SHORT.SetValue(I, NULL_VALUE)
                    Else
                        FIELD_CAF_RESULT_SHORT.SetValue(I, V)
                        FIELD_CAF_RESULT_LONG.SetValue(I, NULL_VALUE)
                    End If
                End If
            End If


        Next I

        Result = New Recordset
        If MyBase.Result IsNot Nothing Then
            MyBase.Result.Dispose()
        End If
        Result.AddField(FIELD_CAF_RESULT_LONG)
        Result.AddField(FIELD_CAF_RESULT_SHORT)
        ' Cache update keeps both fields available for the next partial calculation.
        If CalculateFields.ContainsKey(FIELD_CAF_RESULT_LONG.Fieldname) Then
            CalculateFields(FIELD_CAF_RESULT_LONG.Fieldname) = FIELD_CAF_RESULT_LONG
        Else
            CalculateFields.Add(FIELD_CAF_RESULT_LONG.Fieldname, FIELD_CAF_RESULT_LONG)
        End If

        If CalculateFields.ContainsKey(FIELD_CAF_RESULT_SHORT.Fieldname) Then
            CalculateFields(FIELD_CAF_RESULT_SHORT.Fieldname) = FIELD_CAF_RESULT_SHORT
        Else
            CalculateFields.Add(FIELD_CAF_RESULT_SHORT.Fieldname, FIELD_CAF_RESULT_SHORT)
        End If

        MyBase.Result = Result
        Exit Sub
nextsub:
        ' Any failure after On Error is reported as error 1105 with this source string.
        Err.Raise(1105, "General.CostAVGForeign.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class
