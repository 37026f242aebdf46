' Exposes stored per-symbol NVDR and realized-profit data as chart indicators, one Technical
' subclass per series, each copying a single named column of the symbol recordset into a result
' field unchanged. Each constructor only sets display and grouping metadata and registers exactly
' one LineSerie. Calculate then runs the base calculation, reads the source column from Rs, fills
' a Field sized to Db's record count, and publishes that field both as Result and in the
' CalculateFields cache. The cache lets a later PartialRecords pass reuse the stored field and
' rewrite only its final slot. Every Calculate turns any runtime error raised after its On Error
' statement into error 1105.
Imports System.Drawing
Imports TorneRel.ExpressionParser.Functions

''' <summary>
''' Indicator that charts the NVDRVol column of the current symbol as a whole-number histogram with
''' colour-by-value up/down display. Its Calculate is the template the other classes in this file
''' repeat with a different source column.
''' </summary>
Public Class TechnicalNVDR
    Inherits Technical

    ''' <summary>
    ''' Used as Name, Symbol, the LineSerie name and the result field name, so it is also the key
    ''' under which the computed field is cached in CalculateFields.
    ''' </summary>
    Public Const NVDR_STRING As String = "NVDR"

    ''' <summary>
    ''' Configures metadata only; no data is read until Calculate runs, so the series exists with no
    ''' values until then.
    ''' </summary>
    Sub New()
        Name = NVDR_STRING
        Symbol = NVDR_STRING
        Group = GroupTypes.Data
        Source = SourceTypes.Symbol
        SourceName = "{0}"
        Dim serie As LineSerie
        serie = New LineSerie(NVDR_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        ' Histogram bars suit a per-record quantity. The percentage and average-price classes
        ' below use Line instead.
        serie.DisplayType = LineSerie.LineSerieTypes.Histogram
        LineSeries.Add(serie)
        LineSize = LineSizes.Medium
        CreateOnDefaultPanel = False
        Description = "No Share In Hand of NVDR."
        TickVisibled = False
        CreateOnActivePanel = False
        ' Zero decimals because the column is a share count; the price and percentage classes use
        ' 4 and the realized-profit classes use 3.
        DecimalPlaces = 0
        UsingPSIMS = True

        ' These settings let the series be coloured by its own values. Calculate later points
        ' SerieNameToDisplayUpDown at the result field so the colouring reads this indicator's
        ' output.
        SupportDisplayUpDownColor = True
        SupportOverlays = True
        isOverlaysOnly = False
        DisplayUpDownType = "DISPLAY_COLOR_BY_VALUE"

        EnabledDisplayUpDownColor = True


    End Sub

    ''' <summary>
    ''' Produces one Field with one value per database record, copied from the source column. In
    ''' PartialRecords mode it reuses the cached field and rewrites only the newest record instead
    ''' of the whole history.
    ''' </summary>
    Public Overrides Sub Calculate()
        ' Runs before On Error is set, so exceptions from the base class reach the caller
        ' unchanged instead of becoming error 1105.
        MyBase.Calculate()

        Dim serieName As String = NVDR_STRING
        If (serieName = "") Then serieName = NVDR_STRING
        On Error GoTo ErrorHandler

        Dim dbData As Database
        Dim rst As Recordset
        Dim fds As Field

        ' Get the arguments
        dbData = Db
        rst = Rs
        ' The column name differs from the series name; the series is keyed by NVDR_STRING, while
        ' the data comes from the NVDRVol column.
        fds = rst.GetField("NVDRVol")

        ' The label is a leading dot, the constant, a "(Vol)" tag, a space, then whatever
        ' getOptionalString returns. It is rebuilt on every Calculate, so option changes show up
        ' on the next pass.
        LineSeries(0).DisplayName = String.Format(".{0}(Vol) {1}", NVDR_STRING, getOptionalString())

        ' The loop bound comes from Db's record count, not from the source field. The source
        ' column must therefore hold at least this many values for every index to be readable.
        Dim recordSize As Integer = dbData.GetRecordCount
        Dim startIndex As Integer = 0
        Dim resultField As Field
        resultField = Nothing
        Dim fieldValue As Double

        ' Time to populate the array
        If (CalculateMode = TechnicalAnalysis.Technical.CalculationModes.PartialRecords) AndAlso CalculateFields.ContainsKey(serieName) Then
            ' Reached only in PartialRecords mode when an earlier pass already cached this series.
            ' Otherwise, including the first call in partial mode, the Else branch rebuilds
            ' everything.
            resultField = CalculateFields(serieName)
            ' Grows the cached field by one placeholder when a record has been added. Example: 100
            ' cached items and recordSize 101 gives 101 items, and slot 100 is then overwritten by
            ' the loop. If the counts already match, nothing is appended and the last existing
            ' slot is refreshed.
            If (recordSize <> resultField.Items.Count) Then resultField.Items.Add(TechnicalAnalysis.Technical.NULL_VALUE)
            ' Limits the loop to the final record. With recordSize 101, only i = 100 is copied, so
            ' earlier values stay as they were cached.
            startIndex = recordSize - 1
        Else
            ' Full rebuild: a fresh field sized to recordSize, named serieName so the cache lookup
            ' in the partial branch can find it next time.
            resultField = New Field(serieName, recordSize)
        End If

        ' For a full rebuild this visits 0 to recordSize - 1. With zero records the range is empty
        ' and an empty field is still published.
        For i = startIndex To recordSize - 1
            fieldValue = fds.GetValue(i)
            ' The flag is only ever set to True here, once any copied value differs from
            ' NULL_VALUE. A series that is entirely NULL_VALUE leaves it unchanged.
            If Not IsNotNullResult Then
                If fieldValue <> TechnicalAnalysis.Technical.NULL_VALUE Then
                    IsNotNullResult = True
                End If
            End If
            ' Values are copied as is; this class does no arithmetic on the source data.
            resultField.SetValue(i, fieldValue)
        Next

        Dim rstResult As New Recordset   ' Used to store the result into a recordset
        ' The previous result recordset is disposed before being replaced. The cached field may
        ' still be reused in the next partial pass, since it is stored separately in
        ' CalculateFields.
        If (Not Result Is Nothing) Then Result.Dispose()
        rstResult.AddField(resultField) ' Add the result in the recordset
        ' Adds or replaces the cache entry under the field's name. That name is serieName, which
        ' is exactly the key the partial-mode check looks up.
        If CalculateFields.ContainsKey(resultField.Fieldname) = True Then
            CalculateFields(resultField.Fieldname) = resultField
        Else
            CalculateFields.Add(resultField.Fieldname, resultField)
        End If

        ' Links the up/down colour settings from the constructor to this result field by name.
        SerieNameToDisplayUpDown = resultField.Fieldname

        ' Assigned only after the cache is updated, so a failure earlier in the method leaves
        ' Result pointing at the already disposed previous recordset or at Nothing.
        Result = rstResult

        Exit Sub
ErrorHandler:
        ' Replaces the original error with a fixed code, source and message, so callers lose the
        ' underlying description.
        Err.Raise(1105, "General.Volume.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class

''' <summary>
''' Same flow as TechnicalNVDR, but charts the NVDRVal column and labels it "(Val)". It enables
''' SupportDisplayUpDownColor but does not set EnabledDisplayUpDownColor.
''' </summary>
Public Class TechnicalNVDR_VAL
    Inherits Technical

    ''' <summary>
    ''' Shadows the identically named constant of the other classes; each class refers to its own
    ''' value, here "NVDR_VAL", which is also its cache key.
    ''' </summary>
    Public Const NVDR_STRING As String = "NVDR_VAL"

    Sub New()
        Name = NVDR_STRING
        Symbol = NVDR_STRING
        Group = GroupTypes.Data
        Source = SourceTypes.Symbol
        SourceName = "{0}"
        Dim serie As LineSerie
        serie = New LineSerie(NVDR_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        serie.DisplayType = LineSerie.LineSerieTypes.Histogram
        LineSeries.Add(serie)
        LineSize = LineSizes.Medium
        CreateOnDefaultPanel = False
        Description = "Value share on hand of NVDR."
        TickVisibled = False
        CreateOnActivePanel = False
        DecimalPlaces = 0
        UsingPSIMS = True
        SupportOverlays = True
        isOverlaysOnly = False
        SupportDisplayUpDownColor = True
        DisplayUpDownType = "DISPLAY_COLOR_BY_VALUE"
    End Sub

    Public Overrides Sub Calculate()
        MyBase.Calculate()

        Dim serieName As String = NVDR_STRING
        If (serieName = "") Then serieName = NVDR_STRING
        On Error GoTo ErrorHandler

        Dim dbData As Database
        Dim rst As Recordset
        Dim fds As Field

        ' Get the arguments
        dbData = Db
        rst = Rs
        ' Value column, as opposed to the volume column read by TechnicalNVDR.
        fds = rst.GetField("NVDRVal")

        LineSeries(0).DisplayName = String.Format(".{0}(Val) {1}", NVDR_STRING, getOptionalString())

        Dim recordSize As Integer = dbData.GetRecordCount
        Dim startIndex As Integer = 0
        Dim resultField As Field
        resultField = Nothing
        Dim fieldValue As Double

        ' Time to populate the array
        If (CalculateMode = TechnicalAnalysis.Technical.CalculationModes.PartialRecords) AndAlso CalculateFields.ContainsKey(serieName) Then
            resultField = CalculateFields(serieName)
            ' Same single-placeholder growth as in TechnicalNVDR; only the final slot is
            ' recomputed in partial mode.
            If (recordSize <> resultField.Items.Count) Then resultField.Items.Add(TechnicalAnalysis.Technical.NULL_VALUE)
            startIndex = recordSize - 1
        Else
            resultField = New Field(serieName, recordSize)
        End If

        For i = startIndex To recordSize - 1
            fieldValue = fds.GetValue(i)
            If Not IsNotNullResult Then
                If fieldValue <> TechnicalAnalysis.Technical.NULL_VALUE Then
                    IsNotNullResult = True
                End If
            End If
            resultField.SetValue(i, fieldValue)
        Next

        Dim rstResult As New Recordset   ' Used to store the result into a recordset
        ' The old result is disposed before the new recordset replaces it, as in every Calculate
        ' in this file.
        If (Not Result Is Nothing) Then Result.Dispose()
        rstResult.AddField(resultField) ' Add the result in the recordset
        If CalculateFields.ContainsKey(resultField.Fieldname) = True Then
            CalculateFields(resultField.Fieldname) = resultField
        Else
            CalculateFields.Add(resultField.Fieldname, resultField)
        End If

        ' As in TechnicalNVDR, colour-by-value display is tied to this result field's name.
        SerieNameToDisplayUpDown = resultField.Fieldname

        Result = rstResult

        Exit Sub
ErrorHandler:
        ' Uses the same error code and source as TechnicalNVDR, so the raised error does not
        ' identify which indicator failed.
        Err.Raise(1105, "General.Volume.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class

''' <summary>
''' Charts an average-cost column as a line with 4 decimals. It sets no up/down colouring and never
''' assigns SerieNameToDisplayUpDown.
''' </summary>
Public Class TechnicalNVDRAvgPrice
    Inherits Technical

    Public Const NVDR_STRING As String = "NVDRAvgPrice"

    Sub New()
        ' Name and Symbol are upper-cased, giving "NVDRAVGPRICE". The LineSerie, the label and the
        ' cache key keep the mixed-case constant.
        Name = NVDR_STRING.ToUpper
        Symbol = NVDR_STRING.ToUpper
        Group = GroupTypes.Data
        Source = SourceTypes.Symbol
        SourceName = "{0}"
        Dim serie As LineSerie
        ' The series name here is the mixed-case form, unlike Name and Symbol.
        serie = New LineSerie(NVDR_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        serie.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(serie)
        LineSize = LineSizes.Medium
        CreateOnDefaultPanel = False

        Description = "Average cost of NVDR."
        TickVisibled = False

        CreateOnActivePanel = False
        SupportOverlays = True
        isOverlaysOnly = False
        DecimalPlaces = 4
        UsingPSIMS = True
    End Sub

    Public Overrides Sub Calculate()
        MyBase.Calculate()

        Dim serieName As String = NVDR_STRING
        If (serieName = "") Then serieName = NVDR_STRING
        On Error GoTo ErrorHandler

        Dim dbData As Database
        Dim rst As Recordset
        Dim fds As Field

        ' Get the arguments
        dbData = Db
        rst = Rs
        ' The source column is looked up by the upper-cased constant, so its name in the recordset
        ' must match "NVDRAVGPRICE" as GetField compares names.
        fds = rst.GetField(NVDR_STRING.ToUpper)

        ' No "(Vol)" or "(Val)" tag; the label is the dot, the constant and the optional string.
        LineSeries(0).DisplayName = String.Format(".{0} {1}", NVDR_STRING, getOptionalString())

        Dim recordSize As Integer = dbData.GetRecordCount
        Dim startIndex As Integer = 0
        Dim resultField As Field
        resultField = Nothing
        Dim fieldValue As Double

        ' Time to populate the array
        If (CalculateMode = TechnicalAnalysis.Technical.CalculationModes.PartialRecords) AndAlso CalculateFields.ContainsKey(serieName) Then
            resultField = CalculateFields(serieName)
            ' Partial-mode growth works as in TechnicalNVDR: at most one placeholder is appended,
            ' then the last index is rewritten.
            If (recordSize <> resultField.Items.Count) Then resultField.Items.Add(TechnicalAnalysis.Technical.NULL_VALUE)
            startIndex = recordSize - 1
        Else
            ' The field name is the mixed-case serieName, so the CalculateFields key differs in
            ' case from Name and Symbol.
            resultField = New Field(serieName, recordSize)
        End If

        For i = startIndex To recordSize - 1
            fieldValue = fds.GetValue(i)
            If Not IsNotNullResult Then
                If fieldValue <> TechnicalAnalysis.Technical.NULL_VALUE Then
                    IsNotNullResult = True
                End If
            End If
            resultField.SetValue(i, fieldValue)
        Next

        Dim rstResult As New Recordset   ' Used to store the result into a recordset
        If (Not Result Is Nothing) Then Result.Dispose()
        rstResult.AddField(resultField) ' Add the result in the recordset
        If CalculateFields.ContainsKey(resultField.Fieldname) = True Then
            CalculateFields(resultField.Fieldname) = resultField
        Else
            CalculateFields.Add(resultField.Fieldname, resultField)
        End If

        ' Unlike the first two classes, no SerieNameToDisplayUpDown assignment precedes
        ' publishing.
        Result = rstResult

        Exit Sub
ErrorHandler:
        Err.Raise(1105, "General.Volume.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class

''' <summary>
''' Charts the NvdrTradeValue column as a histogram with 4 decimals. It does not set
''' SupportOverlays, so that property keeps whatever value the base class gives it.
''' </summary>
Public Class TechnicalNVDRTradeValue
    Inherits Technical

    ''' <summary>
    ''' One string serves as name, symbol, series name and cache key, as elsewhere in this file.
    ''' </summary>
    Public Const NVDR_TRADE_VALUE_STRING As String = "NVDR_TRADE_VAL"

    Sub New()
        Name = NVDR_TRADE_VALUE_STRING
        Symbol = NVDR_TRADE_VALUE_STRING
        Group = GroupTypes.Data
        Source = SourceTypes.Symbol
        SourceName = "{0}"
        Dim serie As LineSerie
        serie = New LineSerie(NVDR_TRADE_VALUE_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        serie.DisplayType = LineSerie.LineSerieTypes.Histogram
        LineSeries.Add(serie)
        LineSize = LineSizes.Medium
        CreateOnDefaultPanel = False
        Description = "NVDR_TRADE_VALUE."
        TickVisibled = False
        CreateOnActivePanel = False
        DecimalPlaces = 4
        UsingPSIMS = True
    End Sub

    Public Overrides Sub Calculate()
        MyBase.Calculate()

        Dim serieName As String = NVDR_TRADE_VALUE_STRING
        If (serieName = "") Then serieName = NVDR_TRADE_VALUE_STRING
        On Error GoTo ErrorHandler

        Dim dbData As Database
        Dim rst As Recordset
        Dim fds As Field

        ' Get the arguments
        dbData = Db
        rst = Rs
        ' The source column name is mixed case and unrelated in spelling to the series constant.
        fds = rst.GetField("NvdrTradeValue")

        LineSeries(0).DisplayName = String.Format(".{0} {1}", NVDR_TRADE_VALUE_STRING, getOptionalString())

        Dim recordSize As Integer = dbData.GetRecordCount
        Dim startIndex As Integer = 0
        Dim resultField As Field
        resultField = Nothing
        Dim fieldValue As Double

        ' Time to populate the array
        If (CalculateMode = TechnicalAnalysis.Technical.CalculationModes.PartialRecords) AndAlso CalculateFields.ContainsKey(serieName) Then
            resultField = CalculateFields(serieName)
            ' Same partial-mode rule as the classes above: a changed record count adds one
            ' NULL_VALUE slot, and only the last index is copied.
            If (recordSize <> resultField.Items.Count) Then resultField.Items.Add(TechnicalAnalysis.Technical.NULL_VALUE)
            startIndex = recordSize - 1
        Else
            resultField = New Field(serieName, recordSize)
        End If

        For i = startIndex To recordSize - 1
            fieldValue = fds.GetValue(i)
            If Not IsNotNullResult Then
                If fieldValue <> TechnicalAnalysis.Technical.NULL_VALUE Then
                    IsNotNullResult = True
                End If
            End If
            resultField.SetValue(i, fieldValue)
        Next

        Dim rstResult As New Recordset   ' Used to store the result into a recordset
        If (Not Result Is Nothing) Then Result.Dispose()
        rstResult.AddField(resultField) ' Add the result in the recordset
        If CalculateFields.ContainsKey(resultField.Fieldname) = True Then
            CalculateFields(resultField.Fieldname) = resultField
        Else
            CalculateFields.Add(resultField.Fieldname, resultField)
        End If

        Result = rstResult

        Exit Sub
ErrorHandler:
        ' This error source names the trade-value indicator, unlike the shared source string used
        ' by the NVDR volume and value classes.
        Err.Raise(1105, "General.NvdrTradeValue.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class

''' <summary>
''' Charts the PerNvdrTradeValue column as a 4-decimal histogram, following the same copy-and-cache
''' flow as TechnicalNVDRTradeValue.
''' </summary>
Public Class TechnicalPerNVDRTradeValue
    Inherits Technical

    ''' <summary>
    ''' The "PNVDR_TRADE_VAL" string is both the displayed symbol and the CalculateFields key;
    ''' renaming it invalidates earlier cache lookups only within the same instance.
    ''' </summary>
    Public Const PNVDR_TRADE_VALUE As String = "PNVDR_TRADE_VAL"

    Sub New()
        Name = PNVDR_TRADE_VALUE
        Symbol = PNVDR_TRADE_VALUE
        Group = GroupTypes.Data
        Source = SourceTypes.Symbol
        SourceName = "{0}"
        Dim serie As LineSerie
        serie = New LineSerie(PNVDR_TRADE_VALUE, ColorTranslator.FromHtml("#F0EDC8"))
        serie.DisplayType = LineSerie.LineSerieTypes.Histogram
        LineSeries.Add(serie)
        LineSize = LineSizes.Medium
        CreateOnDefaultPanel = False
        Description = "% NVDR_TRADE_VALUE."
        TickVisibled = False
        CreateOnActivePanel = False
        DecimalPlaces = 4
        UsingPSIMS = True
    End Sub

    Public Overrides Sub Calculate()
        MyBase.Calculate()

        Dim serieName As String = PNVDR_TRADE_VALUE
        If (serieName = "") Then serieName = PNVDR_TRADE_VALUE
        On Error GoTo ErrorHandler

        Dim dbData As Database
        Dim rst As Recordset
        Dim fds As Field

        ' Get the arguments
        dbData = Db
        rst = Rs
        ' Percentage column for trade value; the class copies it without scaling.
        fds = rst.GetField("PerNvdrTradeValue")

        LineSeries(0).DisplayName = String.Format(".{0} {1}", PNVDR_TRADE_VALUE, getOptionalString())

        Dim recordSize As Integer = dbData.GetRecordCount
        Dim startIndex As Integer = 0
        Dim resultField As Field
        resultField = Nothing
        Dim fieldValue As Double

        ' Time to populate the array
        If (CalculateMode = TechnicalAnalysis.Technical.CalculationModes.PartialRecords) AndAlso CalculateFields.ContainsKey(serieName) Then
            resultField = CalculateFields(serieName)
            ' A single appended placeholder keeps the cached field's count in step with recordSize
            ' when one record has been added since the last pass.
            If (recordSize <> resultField.Items.Count) Then resultField.Items.Add(TechnicalAnalysis.Technical.NULL_VALUE)
            startIndex = recordSize - 1
        Else
            resultField = New Field(serieName, recordSize)
        End If

        For i = startIndex To recordSize - 1
            fieldValue = fds.GetValue(i)
            If Not IsNotNullResult Then
                If fieldValue <> TechnicalAnalysis.Technical.NULL_VALUE Then
                    IsNotNullResult = True
                End If
            End If
            resultField.SetValue(i, fieldValue)
        Next

        Dim rstResult As New Recordset   ' Used to store the result into a recordset
        If (Not Result Is Nothing) Then Result.Dispose()
        rstResult.AddField(resultField) ' Add the result in the recordset
        If CalculateFields.ContainsKey(resultField.Fieldname) = True Then
            CalculateFields(resultField.Fieldname) = resultField
        Else
            CalculateFields.Add(resultField.Fieldname, resultField)
        End If

        Result = rstResult

        Exit Sub
ErrorHandler:
        ' The error source identifies this indicator specifically.
        Err.Raise(1105, "General.PerNvdrTradeValue.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class
''' <summary>
''' Charts the PerNvdrTradeVolume column as a 4-decimal histogram through the same copy-and-cache
''' flow.
''' </summary>
Public Class TechnicalPerNVDRTradeVolume
    Inherits Technical

    ''' <summary>
    ''' "PNVDR_TRADE_VOL" identifies this series everywhere it is used, including the cache key.
    ''' </summary>
    Public Const PNVDR_TRADE_VOLUME As String = "PNVDR_TRADE_VOL"

    Sub New()
        Name = PNVDR_TRADE_VOLUME
        Symbol = PNVDR_TRADE_VOLUME
        Group = GroupTypes.Data
        Source = SourceTypes.Symbol
        SourceName = "{0}"
        Dim serie As LineSerie
        serie = New LineSerie(PNVDR_TRADE_VOLUME, ColorTranslator.FromHtml("#F0EDC8"))
        serie.DisplayType = LineSerie.LineSerieTypes.Histogram
        LineSeries.Add(serie)
        LineSize = LineSizes.Medium
        CreateOnDefaultPanel = False
        Description = "% NVDR_TRADE_VALUE."
        TickVisibled = False
        CreateOnActivePanel = False
        DecimalPlaces = 4
        UsingPSIMS = True
    End Sub

    Public Overrides Sub Calculate()
        MyBase.Calculate()

        Dim serieName As String = PNVDR_TRADE_VOLUME
        If (serieName = "") Then serieName = PNVDR_TRADE_VOLUME
        On Error GoTo ErrorHandler

        Dim dbData As Database
        Dim rst As Recordset
        Dim fds As Field

        ' Get the arguments
        dbData = Db
        rst = Rs
        ' Volume-percentage column, read and copied unchanged.
        fds = rst.GetField("PerNvdrTradeVolume")

        LineSeries(0).DisplayName = String.Format(".{0} {1}", PNVDR_TRADE_VOLUME, getOptionalString())

        Dim recordSize As Integer = dbData.GetRecordCount
        Dim startIndex As Integer = 0
        Dim resultField As Field
        resultField = Nothing
        Dim fieldValue As Double

        ' Time to populate the array
        If (CalculateMode = TechnicalAnalysis.Technical.CalculationModes.PartialRecords) AndAlso CalculateFields.ContainsKey(serieName) Then
            resultField = CalculateFields(serieName)
            ' Same partial-mode growth and last-index rewrite as the other classes.
            If (recordSize <> resultField.Items.Count) Then resultField.Items.Add(TechnicalAnalysis.Technical.NULL_VALUE)
            startIndex = recordSize - 1
        Else
            resultField = New Field(serieName, recordSize)
        End If

        For i = startIndex To recordSize - 1
            fieldValue = fds.GetValue(i)
            If Not IsNotNullResult Then
                If fieldValue <> TechnicalAnalysis.Technical.NULL_VALUE Then
                    IsNotNullResult = True
                End If
            End If
            resultField.SetValue(i, fieldValue)
        Next

        Dim rstResult As New Recordset   ' Used to store the result into a recordset
        If (Not Result Is Nothing) Then Result.Dispose()
        rstResult.AddField(resultField) ' Add the result in the recordset
        If CalculateFields.ContainsKey(resultField.Fieldname) = True Then
            CalculateFields(resultField.Fieldname) = resultField
        Else
            CalculateFields.Add(resultField.Fieldname, resultField)
        End If

        Result = rstResult

        Exit Sub
ErrorHandler:
        ' The error source names this indicator; the code and message are the shared ones.
        Err.Raise(1105, "General.PerNvdrTradeVolume.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class
''' <summary>
''' Charts the PNVDRVal column as a line with 4 decimals, with no overlay or up/down settings of its
''' own.
''' </summary>
Public Class TechnicalPNVDR_VAL
    Inherits Technical

    ''' <summary>
    ''' Shadows the other NVDR_STRING constants; here it is "PNVDR_VAL", the cache key for this
    ''' class.
    ''' </summary>
    Public Const NVDR_STRING As String = "PNVDR_VAL"

    Sub New()
        Name = NVDR_STRING
        Symbol = NVDR_STRING
        Group = GroupTypes.Data
        Source = SourceTypes.Symbol
        SourceName = "{0}"
        Dim serie As LineSerie
        serie = New LineSerie(NVDR_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        ' Drawn as a line, unlike the histogram used by the raw NVDR value series.
        serie.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(serie)
        LineSize = LineSizes.Medium
        CreateOnDefaultPanel = False
        Description = "% of values on hand of NVDR."
        TickVisibled = False

        CreateOnActivePanel = False
        DecimalPlaces = 4
        UsingPSIMS = True
    End Sub

    Public Overrides Sub Calculate()
        MyBase.Calculate()

        Dim serieName As String = NVDR_STRING
        If (serieName = "") Then serieName = NVDR_STRING
        On Error GoTo ErrorHandler

        Dim dbData As Database
        Dim rst As Recordset
        Dim fds As Field

        ' Get the arguments
        dbData = Db
        rst = Rs
        ' Percentage-of-value column, copied as stored.
        fds = rst.GetField("PNVDRVal")

        LineSeries(0).DisplayName = String.Format(".{0} {1}", NVDR_STRING, getOptionalString())

        Dim recordSize As Integer = dbData.GetRecordCount
        Dim startIndex As Integer = 0
        Dim resultField As Field
        resultField = Nothing
        Dim fieldValue As Double

        ' Time to populate the array
        If (CalculateMode = TechnicalAnalysis.Technical.CalculationModes.PartialRecords) AndAlso CalculateFields.ContainsKey(serieName) Then
            resultField = CalculateFields(serieName)
            ' Partial updates append at most one placeholder and recompute only index recordSize -
            ' 1.
            If (recordSize <> resultField.Items.Count) Then resultField.Items.Add(TechnicalAnalysis.Technical.NULL_VALUE)
            startIndex = recordSize - 1
        Else
            resultField = New Field(serieName, recordSize)
        End If

        For i = startIndex To recordSize - 1
            fieldValue = fds.GetValue(i)
            If Not IsNotNullResult Then
                If fieldValue <> TechnicalAnalysis.Technical.NULL_VALUE Then
                    IsNotNullResult = True
                End If
            End If
            resultField.SetValue(i, fieldValue)
        Next

        Dim rstResult As New Recordset   ' Used to store the result into a recordset
        If (Not Result Is Nothing) Then Result.Dispose()
        rstResult.AddField(resultField) ' Add the result in the recordset
        If CalculateFields.ContainsKey(resultField.Fieldname) = True Then
            CalculateFields(resultField.Fieldname) = resultField
        Else
            CalculateFields.Add(resultField.Fieldname, resultField)
        End If

        Result = rstResult

        Exit Sub
ErrorHandler:
        ' Shares the error source used by the NVDR volume and value classes.
        Err.Raise(1105, "General.Volume.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
''' <summary>
''' Charts the PNVDRVol column as a 4-decimal line, following the same flow as TechnicalPNVDR_VAL
''' but for share counts.
''' </summary>
Public Class TechnicalPNVDR_VOL
    Inherits Technical

    ''' <summary>
    ''' "PNVDR_VOL" is this class's symbol, series name and cache key.
    ''' </summary>
    Public Const NVDR_STRING As String = "PNVDR_VOL"

    Sub New()
        Name = NVDR_STRING
        Symbol = NVDR_STRING
        Group = GroupTypes.Data
        Source = SourceTypes.Symbol
        SourceName = "{0}"
        Dim serie As LineSerie
        serie = New LineSerie(NVDR_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        serie.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(serie)
        LineSize = LineSizes.Medium
        CreateOnDefaultPanel = False
        Description = "% of share on hand of NVDR."
        TickVisibled = False

        CreateOnActivePanel = False
        DecimalPlaces = 4
        UsingPSIMS = True
    End Sub

    Public Overrides Sub Calculate()
        MyBase.Calculate()

        Dim serieName As String = NVDR_STRING
        If (serieName = "") Then serieName = NVDR_STRING
        On Error GoTo ErrorHandler

        Dim dbData As Database
        Dim rst As Recordset
        Dim fds As Field

        ' Get the arguments
        dbData = Db
        rst = Rs
        ' Percentage-of-shares column, copied as stored.
        fds = rst.GetField("PNVDRVol")

        LineSeries(0).DisplayName = String.Format(".{0} {1}", NVDR_STRING, getOptionalString())

        Dim recordSize As Integer = dbData.GetRecordCount
        Dim startIndex As Integer = 0
        Dim resultField As Field
        resultField = Nothing
        Dim fieldValue As Double

        ' Time to populate the array
        If (CalculateMode = TechnicalAnalysis.Technical.CalculationModes.PartialRecords) AndAlso CalculateFields.ContainsKey(serieName) Then
            resultField = CalculateFields(serieName)
            ' Same one-slot growth rule; if several records arrived since the cached pass, only
            ' one slot is appended.
            If (recordSize <> resultField.Items.Count) Then resultField.Items.Add(TechnicalAnalysis.Technical.NULL_VALUE)
            startIndex = recordSize - 1
        Else
            resultField = New Field(serieName, recordSize)
        End If

        For i = startIndex To recordSize - 1
            fieldValue = fds.GetValue(i)
            If Not IsNotNullResult Then
                If fieldValue <> TechnicalAnalysis.Technical.NULL_VALUE Then
                    IsNotNullResult = True
                End If
            End If
            resultField.SetValue(i, fieldValue)
        Next

        Dim rstResult As New Recordset   ' Used to store the result into a recordset
        If (Not Result Is Nothing) Then Result.Dispose()
        rstResult.AddField(resultField) ' Add the result in the recordset
        If CalculateFields.ContainsKey(resultField.Fieldname) = True Then
            CalculateFields(resultField.Fieldname) = resultField
        Else
            CalculateFields.Add(resultField.Fieldname, resultField)
        End If

        Result = rstResult

        Exit Sub
ErrorHandler:
        ' Shares the common error source string with the other NVDR volume and value classes.
        Err.Raise(1105, "General.Volume.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class

''' <summary>
''' Charts the RealizedForeign column as a 3-decimal line. Unlike the NVDR classes, it sets
''' UsingCostAVGFundFlow instead of UsingPSIMS and skips copying data when Disabled is set.
''' </summary>
Public Class TechnicalRealizedProfitForeign
    Inherits Technical

    ''' <summary>
    ''' Short symbol and cache key; the longer text goes into Name and Description instead.
    ''' </summary>
    Public Const RPF_STRING As String = "RP_F"

    Sub New()
        ' Name differs from Symbol here, while most NVDR classes use the same string for both.
        Name = "Realized Profits Foreign (M฿)"
        Symbol = RPF_STRING
        Group = GroupTypes.Data
        Source = SourceTypes.Symbol
        SourceName = "{0}"
        Dim serie As LineSerie
        serie = New LineSerie(RPF_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        serie.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(serie)
        LineSize = LineSizes.Medium
        CreateOnDefaultPanel = False
        CreateOnActivePanel = False
        DecimalPlaces = 3
        SupportOverlays = True
        isOverlaysOnly = False

        Description = "Realized Profits Foreign (M฿)"

        ' This is the only data-usage flag these two realized-profit classes set; neither sets
        ' UsingPSIMS.
        UsingCostAVGFundFlow = True
    End Sub

    Public Overrides Sub Calculate()
        MyBase.Calculate()


        Dim serieName As String = RPF_STRING
        If (serieName = "") Then serieName = RPF_STRING
        On Error GoTo ErrorHandler

        Dim dbData As Database
        Dim rst As Recordset
        Dim fds As Field

        ' Get the arguments
        dbData = Db
        rst = Rs
        ' Column holding realized profit for the foreign group.
        fds = rst.GetField("RealizedForeign")

        LineSeries(0).DisplayName = String.Format(".{0} {1}", RPF_STRING, getOptionalString())


        Dim recordSize As Integer = dbData.GetRecordCount
        Dim startIndex As Integer = 0
        Dim resultField As Field
        resultField = Nothing
        Dim fieldValue As Double

        ' Time to populate the array
        If (CalculateMode = TechnicalAnalysis.Technical.CalculationModes.PartialRecords) AndAlso CalculateFields.ContainsKey(serieName) Then
            resultField = CalculateFields(serieName)
            ' NULL_VALUE is referenced unqualified here through inheritance, whereas the earlier
            ' classes qualify it with TechnicalAnalysis.Technical.
            If (recordSize <> resultField.Items.Count) Then resultField.Items.Add(NULL_VALUE)
            startIndex = recordSize - 1

        Else
            resultField = New Field(serieName, recordSize)
        End If

        ' When Disabled is True the loop is skipped, but the field is still placed in Result and
        ' the cache. It then holds only what its constructor or an earlier pass left in it, and
        ' IsNotNullResult is not touched.
        If Not Disabled Then
            For i = startIndex To recordSize - 1
                fieldValue = fds.GetValue(i)
                If Not IsNotNullResult Then
                    If fieldValue <> NULL_VALUE Then
                        IsNotNullResult = True
                    End If
                End If
                resultField.SetValue(i, fieldValue)

            Next
        End If

        ' The result is published whether or not the loop ran, so the chart always receives a
        ' field with recordSize slots.
        Dim rstResult As New Recordset   ' Used to store the result into a recordset
        If (Not Result Is Nothing) Then Result.Dispose()
        rstResult.AddField(resultField) ' Add the result in the recordset
        If CalculateFields.ContainsKey(resultField.Fieldname) = True Then
            CalculateFields(resultField.Fieldname) = resultField
        Else
            CalculateFields.Add(resultField.Fieldname, resultField)
        End If

        Result = rstResult


        Exit Sub
ErrorHandler:
        ' The error source names this indicator by its constant's identifier.
        Err.Raise(1105, "General.RPF_STRING.UnexpectedError", "An unexpected error has occured")
    End Sub


End Class

''' <summary>
''' Same flow as TechnicalRealizedProfitForeign, including the Disabled check, but reads the column
''' for local institutions.
''' </summary>
Public Class TechnicalRealizedProfitInstitutions
    Inherits Technical

    ''' <summary>
    ''' "RP_I" is the symbol and cache key; the display name is set separately in Name.
    ''' </summary>
    Public Const RPI_STRING As String = "RP_I"

    Sub New()
        Name = "Realized Profits Institutions (M฿)"
        Symbol = RPI_STRING
        Group = GroupTypes.Data
        Source = SourceTypes.Symbol
        SourceName = "{0}"
        Dim serie As LineSerie
        serie = New LineSerie(RPI_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        serie.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(serie)
        LineSize = LineSizes.Medium
        CreateOnDefaultPanel = False
        CreateOnActivePanel = False
        DecimalPlaces = 3
        SupportOverlays = True
        isOverlaysOnly = False

        Description = "Realized Profits Institutions (M฿)"

        UsingCostAVGFundFlow = True
    End Sub

    Public Overrides Sub Calculate()
        MyBase.Calculate()


        Dim serieName As String = RPI_STRING
        If (serieName = "") Then serieName = RPI_STRING
        On Error GoTo ErrorHandler

        Dim dbData As Database
        Dim rst As Recordset
        Dim fds As Field

        ' Get the arguments
        dbData = Db
        rst = Rs
        ' Realized profit of local institutions, copied without conversion.
        fds = rst.GetField("RealizedLocalInstitutions")

        LineSeries(0).DisplayName = String.Format(".{0} {1}", RPI_STRING, getOptionalString())


        Dim recordSize As Integer = dbData.GetRecordCount
        Dim startIndex As Integer = 0
        Dim resultField As Field
        resultField = Nothing
        Dim fieldValue As Double

        ' Time to populate the array
        If (CalculateMode = TechnicalAnalysis.Technical.CalculationModes.PartialRecords) AndAlso CalculateFields.ContainsKey(serieName) Then
            resultField = CalculateFields(serieName)
            ' A new record adds one NULL_VALUE slot, which the loop fills only if the indicator is
            ' not Disabled.
            If (recordSize <> resultField.Items.Count) Then resultField.Items.Add(NULL_VALUE)
            startIndex = recordSize - 1

        Else
            resultField = New Field(serieName, recordSize)
        End If

        ' Disabling skips the copy but not the publishing and caching steps that follow.
        If Not Disabled Then
            For i = startIndex To recordSize - 1
                fieldValue = fds.GetValue(i)
                If Not IsNotNullResult Then
                    If fieldValue <> NULL_VALUE Then
                        IsNotNullResult = True
                    End If
                End If
                resultField.SetValue(i, fieldValue)

            Next
        End If

        Dim rstResult As New Recordset   ' Used to store the result into a recordset
        If (Not Result Is Nothing) Then Result.Dispose()
        rstResult.AddField(resultField) ' Add the result in the recordset
        If CalculateFields.ContainsKey(resultField.Fieldname) = True Then
            CalculateFields(resultField.Fieldname) = resultField
        Else
            CalculateFields.Add(resultField.Fieldname, resultField)
        End If

        Result = rstResult


        Exit Sub
ErrorHandler:
        ' The error source names this indicator by its constant's identifier.
        Err.Raise(1105, "General.RPI_STRING.UnexpectedError", "An unexpected error has occured")
    End Sub


End Class
