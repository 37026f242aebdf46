' Defines a set of chart indicators. Each one is a Technical subclass: its constructor registers
' the display lines, parameters and panel flags, and its Calculate override turns fundamental
' columns of the active recordset into output fields. Most classes copy one named column through
' with some null handling. TechnicalEP_PE multiplies trailing EPS by its Periods parameter, and
' TechnicalEP_PE_BAND combines a moving average of PE, trailing EPS and a PE standard deviation
' into a centre line with two bands on each side. Every Calculate follows the same path: read Db
' and Rs, build or reuse the output field, fill it, dispose the old Result, publish a new
' Recordset and store the field in CalculateFields. In PartialRecords mode a field cached by an
' earlier run is extended and only the last record is recomputed; when nothing is cached, the full
' computation runs instead.
#Region "imports"

Imports System.Drawing
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Math

#End Region

#Region "General"

#Region "TechnicalEP_PBV_SECTOR"
''' <summary>
''' Passes the EXPBV_SECTOR column of the active recordset through to one line, showing 0 rather
''' than null until the first real value appears.
''' </summary>
Public Class TechnicalEP_PBV_SECTOR
    Inherits Technical

#Region "Declarations"

    ''' <summary>
    ''' One string serves as symbol, line-series name, input column name and output field name, so
    ''' the column read from Rs and the CalculateFields cache key are the same text.
    ''' </summary>
    Public Const EP_PBV_STRING As String = "EXPBV_SECTOR"

#End Region

#Region "New"

    ''' <summary>
    ''' Registers one line series and one Periods parameter, and sets the panel and overlay flags
    ''' that decide where the line is drawn.
    ''' </summary>
    Sub New()
        Name = "Expect Price PPBVE With Sector."
        Symbol = EP_PBV_STRING
        Group = GroupTypes.Data
        Source = SourceTypes.Symbol
        SourceName = "{0}"

        'Define output lineseries
        Dim LineSerie As LineSerie

        LineSerie = New LineSerie(EP_PBV_STRING, ColorTranslator.FromHtml("#9FE475"))
        LineSerie.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(LineSerie)

        'Define parameters
        Dim Parameter As Parameter
        Parameter = New Parameter("Periods", 15, 65500, 1, 1)
        Parameters.Add(Parameter)

        LineSize = LineSizes.Medium
        CreateOnDefaultPanel = False
        CreateOnActivePanel = True
        DecimalPlaces = 3
        Description = "Expect Price PBV With Sector."

        'Define availability
        SupportOverlays = True
        isOverlaysOnly = True
        UsingPSIMS = True

    End Sub

#End Region

#Region "Public"

#Region "Calculate"

    ''' <summary>
    ''' Produces one output value per record of Db, reading the input field at the same row index,
    ''' so the input column is expected to line up with the Db record count.
    ''' </summary>
    Public Overrides Sub Calculate()
        MyBase.Calculate()

        '---------------------------------------------------------------------
        ' Calculate the EXPBV_SECTOR for the given database
        '---------------------------------------------------------------------
        Dim CalculateName As String
        CalculateName = EP_PBV_STRING
        If CalculateName = "" Then CalculateName = EP_PBV_STRING
        Dim ii As Integer
        Dim Rs As Recordset
        Dim Db As Database
        Dim Expect_Value As Double
        Dim Value_IND As Double
        Dim Field_IND As Field
        '
        On Error GoTo new_error
        '
        ' first set reference to the active recordset, active
        ' database and the expect variables
        Db = Me.Db
        Rs = Me.Rs
        ' The input column has the indicator's own name, so the active recordset must already
        ' carry a column called EXPBV_SECTOR.
        Field_IND = Rs.GetField(EP_PBV_STRING)
        ' display the indicator name in the calculation panel
        LineSeries(0).DisplayName = _
        String.Format(".{0} {1}", EP_PBV_STRING, getOptionalString)
        Dim N As Integer
        N = Db.GetRecordCount
        ' check for the field existance in the RS field collection
        Dim StartAt As Integer = 0
        Dim Field As Field = Nothing
        ' Incremental path, taken only when an earlier run cached this field. If a record has
        ' arrived since then (cached 100 items, N = 101), one NULL_VALUE slot is appended and only
        ' index 100 is recomputed. If the counts already match, the last record is recalculated in
        ' place.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(CalculateName) Then
            Field = CalculateFields.Item(CalculateName)
            If N <> Field.Items.Count Then
                Field.Items.Add(NULL_VALUE)
            End If
            StartAt = N - 1
        Else
            ' Full path: a fresh field sized to N is built and every record from index 0 is
            ' computed. With N = 0 the loop does not run and an empty field is published.
            Field = New Field(CalculateName, N)
        End If
        '
        For ii = StartAt To N - 1
            Value_IND = 0
            Value_IND = Field_IND.GetValue(ii)

            ' This method only ever switches IsNotNullResult on, never off. Once any record has a
            ' real value, every later record, including later nulls, takes the branches below that
            ' depend on it.
            If Not IsNotNullResult Then
                If Value_IND <> NULL_VALUE Then
                    IsNotNullResult = True
                End If
            End If

            ' Starting with the flag False, output is 0 before the first real value. After that,
            ' nulls stay NULL_VALUE and real values are copied unchanged: inputs null, null, 1.2,
            ' null give 0, 0, 1.2, NULL_VALUE.
            If Not IsNotNullResult Then
                Expect_Value = 0
            ElseIf Value_IND = NULL_VALUE Then
                Expect_Value = NULL_VALUE
            Else
                Expect_Value = Value_IND
            End If

            Field.SetValue(ii, Expect_Value)
        Next
        '
        Dim RsRet As Recordset
        ' A new Recordset is built on every run, and the previous Result is disposed before its
        ' reference is replaced.
        RsRet = New Recordset
        If Result IsNot Nothing Then Result.Dispose()
        RsRet.AddField(Field)

        ' Caching the field under its name lets the next PartialRecords run find it and recompute
        ' only the last record. In partial mode the entry already holds this same object, so the
        ' assignment simply keeps it.
        If CalculateFields.ContainsKey(Field.Fieldname) Then
            CalculateFields.Item(Field.Fieldname) = Field
        Else
            CalculateFields.Add(Field.Fieldname, Field)
        End If

        Result = RsRet
        '
        Exit Sub
        '
new_error:
        ' Any runtime error in the method ends here and is raised again as error 1105 with this
        ' source; the original error's number and text are not passed on.
        Err.Raise(1105, "General.EXPBV_SECTOR.UnexpectedError", "An unexpected error has occured")
        '
    End Sub

#End Region


#End Region

End Class
#End Region
#Region "TechnicalEP_PE"
''' <summary>
''' Projects a price as the Periods parameter times trailing EPS, drawn as one line.
''' </summary>
Public Class TechnicalEP_PE
    Inherits Technical


#Region "Declarations"

    ''' <summary>
    ''' Used as symbol, line name and CalculateFields key; the input comes from the separate T_EPS
    ''' column.
    ''' </summary>
    Public Const EP_PE_STRING As String = "EXPE"

#End Region


#Region "New"

    Sub New()

        'Initializes variables to default values.
        Name = "Expect Price P/E."
        Symbol = EP_PE_STRING
        Group = GroupTypes.Data
        Source = SourceTypes.Symbol
        SourceName = "{0}"

        'Define output lineseries
        Dim LineSerie As LineSerie

        LineSerie = New LineSerie(EP_PE_STRING, ColorTranslator.FromHtml("#7E87B5"))
        LineSerie.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(LineSerie)

        'Define parameters
        Dim Parameter As Parameter
        ' Periods (default 15) is read in Calculate as the multiple applied to EPS and also
        ' appears in the line's display name.
        Parameter = New Parameter("Periods", 15, 65500, 1, 1)
        Parameters.Add(Parameter)

        LineSize = LineSizes.Medium
        CreateOnDefaultPanel = False
        CreateOnActivePanel = True
        DecimalPlaces = 3
        Description = "Expect Price P/E."

        'Define availability
        SupportOverlays = True
        isOverlaysOnly = True
        UsingPSIMS = True

    End Sub

#End Region

#Region "Public"

#Region "Calculate"

    ''' <summary>
    ''' Turns each record's trailing EPS into Periods × EPS, following the same cache and
    ''' partial-record scheme as the other classes here.
    ''' </summary>
    Public Overrides Sub Calculate()
        MyBase.Calculate()

        '---------------------------------------------------------------------
        ' Computes the Expect Price P/E for the given database.
        '---------------------------------------------------------------------
        Dim CalculateName As String
        CalculateName = EP_PE_STRING
        Dim ii As Integer
        Dim Rs As Recordset
        Dim Db As Database
        Dim N_years As Double
        Dim Value_EPS As Double
        Dim Expect_Value As Double
        Dim Field_T_EPS As Field
        '
        If CalculateName = "" Then CalculateName = EP_PE_STRING
        '
        On Error GoTo new_error
        '
        ' first set reference to the active recordset, active
        ' database and the expect variables
        Db = Me.Db
        Rs = Me.Rs
        ' T_EPS must exist in the active recordset, because every output row is derived from it.
        Field_T_EPS = Rs.GetField("T_EPS")
        ' Periods acts as a P/E multiple: a value of 15 means the projected price is 15 × EPS.
        N_years = Parameters(0).Value
        ' display the indicator name in the calculation panel
        LineSeries(0).DisplayName = _
        String.Format(".{0}({1}) {2}", EP_PE_STRING, N_years, getOptionalString)
        Dim N As Integer
        N = Db.GetRecordCount
        ' check for the field existance in the RS field collection
        Dim StartAt As Integer = 0
        Dim Field As Field = Nothing
        ' In partial mode with a cached field, at most one slot is appended and only record N - 1
        ' is recomputed; otherwise every record is computed into a new field.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(CalculateName) Then
            Field = CalculateFields.Item(CalculateName)
            If N <> Field.Items.Count Then
                Field.Items.Add(NULL_VALUE)
            End If
            StartAt = N - 1
        Else
            Field = New Field(CalculateName, N)
        End If
        '
        For ii = StartAt To N - 1
            Value_EPS = 0
            Value_EPS = Field_T_EPS.GetValue(ii)

            ' The flag turns on at the first non-null EPS and stays on for the rest of the pass.
            If Not IsNotNullResult AndAlso Value_EPS <> NULL_VALUE Then
                IsNotNullResult = True
            End If

            ' A null EPS counts as 0, so once the flag is on the product is 0, and that is stored
            ' as NULL_VALUE below.
            If Value_EPS = NULL_VALUE Then
                Value_EPS = 0
            End If

            ' Before any real EPS the output is NULL_VALUE. After that it is N_years × EPS, for
            ' example 15 × 2.4 = 36.
            If Not IsNotNullResult Then
                Expect_Value = NULL_VALUE
            Else
                Expect_Value = N_years * Value_EPS
            End If

            ' Zero is never stored: a null EPS, an EPS of exactly 0 and any other zero product all
            ' become NULL_VALUE.
            If Expect_Value = 0 Then
                Field.SetValue(ii, NULL_VALUE)
            Else
                Field.SetValue(ii, Expect_Value)
            End If
            '
        Next
        '
        Dim RsRet As Recordset
        ' The old Result is disposed and replaced by a recordset holding only this field, which is
        ' also cached for later partial runs.
        RsRet = New Recordset
        If Result IsNot Nothing Then Result.Dispose()
        RsRet.AddField(Field)
        If CalculateFields.ContainsKey(Field.Fieldname) Then
            CalculateFields.Item(Field.Fieldname) = Field
        Else
            CalculateFields.Add(Field.Fieldname, Field)
        End If
        Result = RsRet
        '
        Exit Sub
        '
new_error:
        ' Any runtime error is raised again as error 1105 under this source, dropping the original
        ' error details.
        Err.Raise(1105, "General.EP_PE.UnexpectedError", "An unexpected error has occured")
        '
    End Sub

#End Region


#End Region

End Class
#End Region
#Region "TechnicalEP_PE_BAND"
''' <summary>
''' Builds P/E bands. The centre line is the moving average of PE times trailing EPS, and the four
''' outer lines sit one and two multiples of the PE standard deviation above and below it. It drives
''' two helper technicals, a moving average and a TechnicalSTD, caches both in CalculateTechnicals
''' and re-runs them on every Calculate.
''' </summary>
Public Class TechnicalEP_PE_BAND
    Inherits Technical


#Region "Declarations"

    ''' <summary>
    ''' These five names are both the LineSeries names and the CalculateFields keys. Lines are added
    ''' as top2, top1, centre, bot1, bot2, and Calculate adds the output fields in that same order,
    ''' so index i of one matches index i of the other.
    ''' </summary>
    Public Const EP_PE_STRING_TOP2 As String = "EXPE_BAND.top2"
    Public Const EP_PE_STRING_TOP1 As String = "EXPE_BAND.top1"
    Public Const EP_PE_STRING As String = "EXPE_BAND"
    Public Const EP_PE_STRING_BOT1 As String = "EXPE_BAND.bot1"
    Public Const EP_PE_STRING_BOT2 As String = "EXPE_BANDl.bot2"

#End Region


#Region "New"

    ''' <summary>
    ''' Registers two parameters and five lines; the moving-average type set here is later handed to
    ''' both helper technicals.
    ''' </summary>
    Sub New()

        'Initializes variables to default values.
        Name = "Expect Price P/E Bands."
        Symbol = EP_PE_STRING
        Group = GroupTypes.Data
        MAType = MATypes.Simple
        Source = SourceTypes.Close
        ' This assignment overrides the Close assignment just above it, so Source ends as Symbol.
        Source = SourceTypes.Symbol
        SourceName = "{0}"

        'Define output lineseries
        Dim LineSerie As LineSerie

        'Define parameters
        Dim Parameter As Parameter
        ' Periods (default 200) is the window used for both the PE moving average and the PE
        ' standard deviation.
        Parameter = New Parameter("Periods", 200, 65500, 1, 1)
        Parameters.Add(Parameter)

        ' Multiple (default 1) scales band width: bands sit at ±1 and ±2 times Multiple times the
        ' standard deviation. It is also passed to the STD helper as that helper's second
        ' parameter.
        Parameter = New Parameter("Multiple", 1, 100, 0.01, 0.01)
        Parameters.Add(Parameter)


        LineSerie = New LineSerie(EP_PE_STRING_TOP2, ColorTranslator.FromHtml("#FFAAC0"))
        LineSerie.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(LineSerie)

        LineSerie = New LineSerie(EP_PE_STRING_TOP1, ColorTranslator.FromHtml("#FFAAC0"))
        LineSerie.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(LineSerie)

        LineSerie = New LineSerie(EP_PE_STRING, ColorTranslator.FromHtml("#FFFFC0"))
        LineSerie.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(LineSerie)

        LineSerie = New LineSerie(EP_PE_STRING_BOT1, ColorTranslator.FromHtml("#FFAAC0"))
        LineSerie.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(LineSerie)

        LineSerie = New LineSerie(EP_PE_STRING_BOT2, ColorTranslator.FromHtml("#FFAAC0"))
        LineSerie.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(LineSerie)

        LineSize = LineSizes.Medium
        CreateOnDefaultPanel = False
        CreateOnActivePanel = True
        DecimalPlaces = 3
        Description = "Expect Price P/E Bands."

        'Define availability
        SupportOverlays = True
        isOverlaysOnly = True
        UsingPSIMS = True

    End Sub

#End Region

#Region "Public"

#Region "Calculate"

    ''' <summary>
    ''' Runs the two helpers over PE, then combines their outputs with T_EPS record by record into
    ''' five fields, which are published together and cached.
    ''' </summary>
    Public Overrides Sub Calculate()
        MyBase.Calculate()

        '---------------------------------------------------------------------
        ' Computes the Expect Price P/E Band for the given database. 
        '---------------------------------------------------------------------
        Dim CalculateName As String
        CalculateName = EP_PE_STRING
        Dim ii As Integer
        Dim Rs As Recordset
        Dim Db As Database
        Dim N_years As Double
        Dim PE_MUL As Double
        Dim Field_T_EPS As Field
        Dim tech_MA As Technical
        Dim RS_MA As Recordset
        Dim Field_MA As Field
        Dim Field_T_PE As Field
        Dim Field_PE As Field
        Dim tech_Std As Technical
        '
        If CalculateName = "" Then CalculateName = EP_PE_STRING
        '
        On Error GoTo new_error
        '
        ' first set reference to the active recordset, active
        ' database and the expect variables
        Db = Me.Db
        Rs = Me.Rs
        ' PE feeds both helpers, and T_EPS converts the averaged PE into a price; both columns
        ' must be present in the active recordset.
        Field_PE = Rs.GetField("PE")
        Field_T_EPS = Rs.GetField("T_EPS")
        N_years = Parameters(0).Value
        PE_MUL = Parameters(1).Value
        LineSeries(0).DisplayName = _
        String.Format(".{0}({1}) {2}", EP_PE_STRING_TOP2, N_years, getOptionalString)
        LineSeries(1).DisplayName = _
        String.Format(".{0}({1}) {2}", EP_PE_STRING_TOP1, N_years, getOptionalString)
        LineSeries(2).DisplayName = _
        String.Format(".{0}({1}) {2}", EP_PE_STRING, N_years, getOptionalString)
        LineSeries(3).DisplayName = _
        String.Format(".{0}({1}) {2}", EP_PE_STRING_BOT1, N_years, getOptionalString)
        LineSeries(4).DisplayName = _
        String.Format(".{0}({1}) {2}", EP_PE_STRING_BOT2, N_years, getOptionalString)
        Dim N As Integer
        N = Db.GetRecordCount
        ' check for the field existance in the RS field collection
        Dim StartAt As Integer = 0
        Dim Field_PE_Avg As Field = Nothing
        Dim Field_PE_Top2 As Field = Nothing
        Dim Field_PE_Top1 As Field = Nothing
        Dim Field_PE_Bot1 As Field = Nothing
        Dim Field_PE_Bot2 As Field = Nothing
        Dim Field_STD_Value As Field = Nothing

        ' All five cached fields are fetched, but only the centre key is checked. This relies on
        ' every run storing all five at the end, which the code below always does.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(CalculateName) Then
            Field_PE_Avg = CalculateFields.Item(CalculateName)
            Field_PE_Top2 = CalculateFields.Item(EP_PE_STRING_TOP2)
            Field_PE_Top1 = CalculateFields.Item(EP_PE_STRING_TOP1)
            Field_PE_Bot1 = CalculateFields.Item(EP_PE_STRING_BOT1)
            Field_PE_Bot2 = CalculateFields.Item(EP_PE_STRING_BOT2)

            ' When the record count has grown, each of the five fields gets one NULL_VALUE slot,
            ' keeping all of them at length N.
            If N <> Field_PE_Avg.Items.Count Then
                Field_PE_Avg.Items.Add(NULL_VALUE)
                Field_PE_Top2.Items.Add(NULL_VALUE)
                Field_PE_Top1.Items.Add(NULL_VALUE)
                Field_PE_Bot1.Items.Add(NULL_VALUE)
                Field_PE_Bot2.Items.Add(NULL_VALUE)

            End If
            StartAt = N - 1
        Else
            Field_PE_Avg = New Field(CalculateName, N)
            Field_PE_Top2 = New Field(EP_PE_STRING_TOP2, N)
            Field_PE_Top1 = New Field(EP_PE_STRING_TOP1, N)
            Field_PE_Bot1 = New Field(EP_PE_STRING_BOT1, N)
            Field_PE_Bot2 = New Field(EP_PE_STRING_BOT2, N)
        End If

        'PE_Def_Avg
        Field_T_PE = Nothing
        ' This uses the same key as the centre field, so in partial mode it returns the object
        ' already held in Field_PE_Avg. That field's count is already N from the block above, so
        ' no second slot is appended and StartAt stays N - 1.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(EP_PE_STRING) Then
            Field_T_PE = CalculateFields.Item(EP_PE_STRING)

            If N <> Field_T_PE.Items.Count Then
                Field_T_PE.Items.Add(NULL_VALUE)
            End If
            StartAt = N - 1
        Else
            Field_T_PE = New Field(EP_PE_STRING, N)
        End If

        N = Db.GetRecordCount

        tech_MA = Nothing

        ' In partial mode the cached moving-average helper is pointed at the current Db and PE
        ' field and recalculated incrementally. Otherwise a new one is built over the whole PE
        ' series for N_years periods and cached under Moving.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("Moving") Then
            tech_MA = CalculateTechnicals.Item("Moving")
            tech_MA.CalculateMode = CalculationModes.PartialRecords
            tech_MA.Db = Db
            tech_MA.CustomFieldSource = Field_PE
            tech_MA.Calculate()
        Else
            ' A field named EXPE_BAND is handed to the helper, and the helper's result is read
            ' back under that same name just below.
            tech_MA = GetMovingTechnical(CType(MAType, MovingAverageType), _
            Db, Field_PE, N_years, 0.65, New Field(EP_PE_STRING), 0, CalculateMode, False, False, 0)
            If CalculateTechnicals.ContainsKey("Moving") Then
                CalculateTechnicals.Item("Moving") = tech_MA
            Else
                CalculateTechnicals.Add("Moving", tech_MA)
            End If

        End If

        RS_MA = tech_MA.Result
        Field_MA = RS_MA.GetField(EP_PE_STRING)

        tech_Std = Nothing
        ' The STD helper is reused whenever one is cached, in any mode. Its Db, source, type,
        ' window, multiple and mode are reset on every run, so it always reflects the current
        ' inputs.
        If CalculateTechnicals.ContainsKey("STD") Then
            tech_Std = CalculateTechnicals.Item("STD")
        Else
            tech_Std = New TechnicalSTD
        End If

        With tech_Std
            .Db = Db
            .CustomFieldSource = Field_PE
            .MAType = MAType
            .Parameters(0).Value = N_years
            .Parameters(1).Value = PE_MUL
            .CalculateMode = CalculateMode
            .Calculate()
        End With

        If CalculateTechnicals.ContainsKey("STD") Then
            CalculateTechnicals.Item("STD") = tech_Std
        Else
            CalculateTechnicals.Add("STD", tech_Std)
        End If

        ' The first field of the helper's result is taken as the standard-deviation series,
        ' indexed by the same record positions.
        Field_STD_Value = tech_Std.Result.Fields(0)

        For ii = StartAt To N - 1
            Dim Element_VALUE As Double
            Dim Element_PE As Double
            Dim Element_MA As Double
            Dim Element_STD As Double
            Element_VALUE = 0
            Element_PE = 0
            Element_MA = 0
            Element_STD = 0

            Dim EP_value As Double

            ' Element_PE is filled from the moving-average field, so it holds the averaged PE for
            ' this record, not the raw PE.
            Element_PE = Field_MA.GetValue(ii)
            Element_VALUE = Field_T_EPS.GetValue(ii)
            Element_STD = Field_STD_Value.GetValue(ii)

            If Not IsNotNullResult AndAlso Element_PE <> NULL_VALUE Then
                IsNotNullResult = True
            End If

            ' If either input is missing, the centre value becomes 0 and Element_PE is marked
            ' null, which also blocks the band branch below.
            If Element_PE = NULL_VALUE OrElse Element_VALUE = NULL_VALUE Then
                Element_PE = NULL_VALUE
                EP_value = 0
            Else
                ' The centre price is averaged PE × EPS; for example, an average PE of 12 and an
                ' EPS of 3 give 36.
                EP_value = Element_PE * Element_VALUE
            End If

            ' Bands are written only after the first non-null averaged PE, and only when averaged
            ' PE, EPS and STD are all present; otherwise this row's band values are left
            ' untouched. With centre 36, STD 2 and Multiple 1 the bands are top1 38, top2 40, bot1
            ' 34 and bot2 32.
            If Not IsNotNullResult Then
            ElseIf Element_STD <> NULL_VALUE AndAlso Element_PE <> NULL_VALUE AndAlso Element_VALUE <> NULL_VALUE Then
                Field_PE_Top1.SetValue(ii, EP_value + (1 * PE_MUL * Element_STD))
                Field_PE_Top2.SetValue(ii, EP_value + (2 * PE_MUL * Element_STD))
                Field_PE_Bot1.SetValue(ii, EP_value - (1 * PE_MUL * Element_STD))
                Field_PE_Bot2.SetValue(ii, EP_value - (2 * PE_MUL * Element_STD))
            End If

            ' The centre is NULL_VALUE whenever the product is 0, which covers missing inputs as
            ' well as a true zero.
            If EP_value = 0 Then
                Field_PE_Avg.SetValue(ii, NULL_VALUE)
            Else
                Field_PE_Avg.SetValue(ii, EP_value)
            End If

        Next

        Dim RsRet As Recordset
        RsRet = New Recordset
        If Result IsNot Nothing Then Result.Dispose()
        RsRet.AddField(Field_PE_Top2)
        RsRet.AddField(Field_PE_Top1)
        RsRet.AddField(Field_PE_Avg)
        RsRet.AddField(Field_PE_Bot1)
        RsRet.AddField(Field_PE_Bot2)

        ' All five fields are stored, which the partial branch above depends on when it fetches
        ' the four band fields by name.
        If CalculateFields.ContainsKey(Field_PE_Avg.Fieldname) Then
            CalculateFields.Item(Field_PE_Avg.Fieldname) = Field_PE_Avg
        Else
            CalculateFields.Add(Field_PE_Avg.Fieldname, Field_PE_Avg)
        End If

        If CalculateFields.ContainsKey(Field_PE_Top2.Fieldname) Then
            CalculateFields.Item(Field_PE_Top2.Fieldname) = Field_PE_Top2
        Else
            CalculateFields.Add(Field_PE_Top2.Fieldname, Field_PE_Top2)
        End If

        If CalculateFields.ContainsKey(Field_PE_Top1.Fieldname) Then
            CalculateFields.Item(Field_PE_Top1.Fieldname) = Field_PE_Top1
        Else
            CalculateFields.Add(Field_PE_Top1.Fieldname, Field_PE_Top1)
        End If

        If CalculateFields.ContainsKey(Field_PE_Bot1.Fieldname) Then
            CalculateFields.Item(Field_PE_Bot1.Fieldname) = Field_PE_Bot1
        Else
            CalculateFields.Add(Field_PE_Bot1.Fieldname, Field_PE_Bot1)
        End If

        If CalculateFields.ContainsKey(Field_PE_Bot2.Fieldname) Then
            CalculateFields.Item(Field_PE_Bot2.Fieldname) = Field_PE_Bot2
        Else
            CalculateFields.Add(Field_PE_Bot2.Fieldname, Field_PE_Bot2)
        End If

        Result = RsRet

        Exit Sub

new_error:
        ' Errors here carry the same source text as TechnicalEP_PE, so the source alone does not
        ' tell the two classes apart.
        Err.Raise(1105, "General.EP_PE.UnexpectedError", "An unexpected error has occured")

    End Sub

#End Region


#End Region

End Class
#End Region
#Region "TechnicalEP_PE_INDUS"
''' <summary>
''' Shows the EXPE_INDUS column of the active recordset as one line, with zeros turned into nulls.
''' </summary>
Public Class TechnicalEP_PE_INDUS
    Inherits Technical


#Region "Declarations"

    ''' <summary>
    ''' Names both the input column and the output field, so Rs must carry a column called
    ''' EXPE_INDUS.
    ''' </summary>
    Public Const EP_PE_STRING As String = "EXPE_INDUS"

#End Region


#Region "New"

    ''' <summary>
    ''' Registers one line and no parameters, so the display name carries no period value.
    ''' </summary>
    Sub New()

        'Initializes variables to default values.
        Name = "Expect Price P/E(Industry)."
        Symbol = EP_PE_STRING
        Group = GroupTypes.Data
        Source = SourceTypes.Symbol
        SourceName = "{0}"

        'Define output lineseries
        Dim LineSerie As LineSerie

        LineSerie = New LineSerie(EP_PE_STRING, ColorTranslator.FromHtml("#7E87B5"))
        LineSerie.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(LineSerie)

        'Parameters = none

        LineSize = LineSizes.Medium
        CreateOnDefaultPanel = False
        CreateOnActivePanel = True
        DecimalPlaces = 3
        Description = "Expect Price P/E(Industry)."

        'Define availability
        SupportOverlays = True
        isOverlaysOnly = True
        UsingPSIMS = True

    End Sub

#End Region

#Region "Public"

#Region "Calculate"

    Public Overrides Sub Calculate()
        MyBase.Calculate()

        '---------------------------------------------------------------------
        ' Computes the Expect Price P/E(Industry) for the given database.
        '---------------------------------------------------------------------
        Dim CalculateName As String
        CalculateName = EP_PE_STRING
        Dim ii As Integer
        Dim Rs As Recordset
        Dim Db As Database
        Dim Value_EPS As Double
        Dim Field_T_EPS As Field
        '
        If CalculateName = "" Then CalculateName = EP_PE_STRING
        '
        On Error GoTo new_error
        '
        ' first set reference to the active recordset, active
        ' database and the expect variables
        Db = Me.Db
        Rs = Me.Rs
        ' Reads the column named after this indicator itself, not T_EPS.
        Field_T_EPS = Rs.GetField(EP_PE_STRING)
        ' display the indicator name in the calculation panel
        LineSeries(0).DisplayName = _
        String.Format(".{0} {1}", EP_PE_STRING, getOptionalString)
        Dim N As Integer
        N = Db.GetRecordCount
        ' check for the field existance in the RS field collection
        Dim StartAt As Integer = 0
        Dim Field As Field = Nothing
        ' Partial mode with a cached field recomputes only record N - 1 after appending a slot if
        ' the count grew; otherwise all records are computed into a new field.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(CalculateName) Then
            Field = CalculateFields.Item(CalculateName)
            If N <> Field.Items.Count Then
                Field.Items.Add(NULL_VALUE)
            End If
            StartAt = N - 1
        Else
            Field = New Field(CalculateName, N)
        End If
        '
        For ii = StartAt To N - 1
            Value_EPS = 0
            Value_EPS = Field_T_EPS.GetValue(ii)

            ' The flag is set here, but the output below depends only on each record's own value.
            If Not IsNotNullResult AndAlso Value_EPS <> NULL_VALUE Then
                IsNotNullResult = True
            End If

            ' Both 0 and NULL_VALUE are stored as NULL_VALUE, and any other value is copied:
            ' inputs 0, 45.5, null give NULL_VALUE, 45.5, NULL_VALUE.
            If Value_EPS = 0 OrElse Value_EPS = NULL_VALUE Then
                Field.SetValue(ii, NULL_VALUE)
            Else
                Field.SetValue(ii, Value_EPS)
            End If
            '
        Next
        '
        Dim RsRet As Recordset
        RsRet = New Recordset
        If Result IsNot Nothing Then Result.Dispose()
        RsRet.AddField(Field)
        If CalculateFields.ContainsKey(Field.Fieldname) Then
            CalculateFields.Item(Field.Fieldname) = Field
        Else
            CalculateFields.Add(Field.Fieldname, Field)
        End If
        Result = RsRet
        '
        Exit Sub
        '
new_error:
        ' Any runtime error is raised again as error 1105 under this class's source name.
        Err.Raise(1105, "General.EP_PE_INDUS.UnexpectedError", "An unexpected error has occured")
        '
    End Sub

#End Region


#End Region

End Class
#End Region
#Region "TechnicalEP_PE_MARKET"
''' <summary>
''' Shows the EXPE_MARKET column of the active recordset as one line, with zeros turned into nulls.
''' </summary>
Public Class TechnicalEP_PE_MARKET
    Inherits Technical


#Region "Declarations"

    ''' <summary>
    ''' Names both the column read from Rs and the output field and cache key.
    ''' </summary>
    Public Const EP_PE_STRING As String = "EXPE_MARKET"

#End Region


#Region "New"

    ''' <summary>
    ''' Registers one line and no parameters, plus the panel and overlay flags.
    ''' </summary>
    Sub New()

        'Initializes variables to default values.
        Name = "Expect Price P/E(MARKET)."
        Symbol = EP_PE_STRING
        Group = GroupTypes.Data
        Source = SourceTypes.Symbol
        SourceName = "{0}"

        'Define output lineseries
        Dim LineSerie As LineSerie

        LineSerie = New LineSerie(EP_PE_STRING, ColorTranslator.FromHtml("#7E87B5"))
        LineSerie.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(LineSerie)

        LineSize = LineSizes.Medium
        CreateOnDefaultPanel = False
        CreateOnActivePanel = True
        DecimalPlaces = 3
        Description = "Expect Price P/E(MARKET)."

        'Define availability
        SupportOverlays = True
        isOverlaysOnly = True
        UsingPSIMS = True

    End Sub

#End Region

#Region "Public"

#Region "Calculate"

    Public Overrides Sub Calculate()
        MyBase.Calculate()

        '---------------------------------------------------------------------
        ' Computes the Expect Price P/E(MARKET).
        '---------------------------------------------------------------------
        Dim CalculateName As String
        CalculateName = EP_PE_STRING
        Dim ii As Integer
        Dim Rs As Recordset
        Dim Db As Database
        Dim Value_EPS As Double
        Dim Expect_Value As Double
        Dim Field_T_EPS As Field
        '
        If CalculateName = "" Then CalculateName = EP_PE_STRING
        '
        On Error GoTo new_error
        '
        ' first set reference to the active recordset, active
        ' database and the expect variables
        Db = Me.Db
        Rs = Me.Rs
        ' The active recordset must contain a column named EXPE_MARKET; each output row copies its
        ' value at the same index.
        Field_T_EPS = Rs.GetField(EP_PE_STRING)
        ' display the indicator name in the calculation panel
        LineSeries(0).DisplayName = _
        String.Format(".{0} {1}", EP_PE_STRING, getOptionalString)
        Dim N As Integer
        N = Db.GetRecordCount
        ' check for the field existance in the RS field collection
        Dim StartAt As Integer = 0
        Dim Field As Field = Nothing
        ' Partial mode reuses the cached field and recomputes only the last record; otherwise a
        ' new field of N records is filled from index 0.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(CalculateName) Then
            Field = CalculateFields.Item(CalculateName)
            If N <> Field.Items.Count Then
                Field.Items.Add(NULL_VALUE)
            End If
            StartAt = N - 1
        Else
            Field = New Field(CalculateName, N)
        End If
        '
        For ii = StartAt To N - 1
            Value_EPS = 0
            Value_EPS = Field_T_EPS.GetValue(ii)

            If Not IsNotNullResult AndAlso Value_EPS <> NULL_VALUE AndAlso Expect_Value <> NULL_VALUE Then
                IsNotNullResult = True
            End If

            ' Both 0 and NULL_VALUE become NULL_VALUE, and other values pass through unchanged.
            If Value_EPS = 0 OrElse Value_EPS = NULL_VALUE Then
                Field.SetValue(ii, NULL_VALUE)
            Else
                Field.SetValue(ii, Value_EPS)
            End If
            '
        Next
        '
        Dim RsRet As Recordset
        RsRet = New Recordset
        If Result IsNot Nothing Then Result.Dispose()
        RsRet.AddField(Field)
        If CalculateFields.ContainsKey(Field.Fieldname) Then
            CalculateFields.Item(Field.Fieldname) = Field
        Else
            CalculateFields.Add(Field.Fieldname, Field)
        End If
        Result = RsRet
        '
        Exit Sub
        '
new_error:
        ' Any runtime error is raised again as error 1105 with this class's source name.
        Err.Raise(1105, "General.EP_PE_MARKET.UnexpectedError", "An unexpected error has occured")
        '
    End Sub

#End Region


#End Region

End Class
#End Region
#Region "TechnicalEP_PE_SECTOR"
''' <summary>
''' Shows the EXPE_SECTOR column of the active recordset as one line, with zeros turned into nulls.
''' </summary>
Public Class TechnicalEP_PE_SECTOR
    Inherits Technical


#Region "Declarations"

    ''' <summary>
    ''' Names both the column read from Rs and the output field and cache key.
    ''' </summary>
    Public Const EP_PE_STRING As String = "EXPE_SECTOR"

#End Region


#Region "New"

    Sub New()

        'Initializes variables to default values.
        Name = "Expect Price P/E(Sector)."
        Symbol = EP_PE_STRING
        Group = GroupTypes.Data
        Source = SourceTypes.Symbol
        SourceName = "{0}"

        'Define output lineseries
        Dim LineSerie As LineSerie

        LineSerie = New LineSerie(EP_PE_STRING, ColorTranslator.FromHtml("#7E87B5"))
        LineSerie.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(LineSerie)

        LineSize = LineSizes.Medium
        CreateOnDefaultPanel = False
        CreateOnActivePanel = True
        DecimalPlaces = 3
        Description = "Expect Price P/E(Sector)."

        'Define availability
        SupportOverlays = True
        isOverlaysOnly = True
        UsingPSIMS = True

    End Sub

#End Region

#Region "Public"

#Region "Calculate"

    Public Overrides Sub Calculate()
        MyBase.Calculate()

        '---------------------------------------------------------------------
        ' Computes the Expect Price P/E(Sector) for the given database. 
        '---------------------------------------------------------------------
        Dim CalculateName As String
        CalculateName = EP_PE_STRING
        Dim ii As Integer
        Dim Rs As Recordset
        Dim Db As Database
        Dim Value_EPS As Double
        Dim Field_T_EPS As Field
        '
        If CalculateName = "" Then CalculateName = EP_PE_STRING
        '
        On Error GoTo new_error
        '
        ' first set reference to the active recordset, active
        ' database and the expect variables
        Db = Me.Db
        Rs = Me.Rs
        ' The active recordset must contain a column named EXPE_SECTOR, indexed in step with the
        ' Db records.
        Field_T_EPS = Rs.GetField(EP_PE_STRING)
        ' display the indicator name in the calculation panel
        LineSeries(0).DisplayName = _
        String.Format(".{0} {1}", EP_PE_STRING, getOptionalString)
        Dim N As Integer
        N = Db.GetRecordCount
        ' check for the field existance in the RS field collection
        Dim StartAt As Integer = 0
        Dim Field As Field = Nothing
        ' Partial mode reuses the cached field, appending one slot if the count grew, and
        ' recomputes only the last record.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(CalculateName) Then
            Field = CalculateFields.Item(CalculateName)
            If N <> Field.Items.Count Then
                Field.Items.Add(NULL_VALUE)
            End If
            StartAt = N - 1
        Else
            Field = New Field(CalculateName, N)
        End If
        '
        For ii = StartAt To N - 1
            Value_EPS = 0
            Value_EPS = Field_T_EPS.GetValue(ii)

            If Not IsNotNullResult AndAlso Value_EPS <> NULL_VALUE Then
                IsNotNullResult = True
            End If

            ' Both 0 and NULL_VALUE become NULL_VALUE, so for example a sector value of 0 shows as
            ' null while 18.2 is copied as is.
            If Value_EPS = 0 OrElse Value_EPS = NULL_VALUE Then
                Field.SetValue(ii, NULL_VALUE)
            Else
                Field.SetValue(ii, Value_EPS)
            End If
            '
        Next
        '
        Dim RsRet As Recordset
        RsRet = New Recordset
        If Result IsNot Nothing Then Result.Dispose()
        RsRet.AddField(Field)
        If CalculateFields.ContainsKey(Field.Fieldname) Then
            CalculateFields.Item(Field.Fieldname) = Field
        Else
            CalculateFields.Add(Field.Fieldname, Field)
        End If
        Result = RsRet
        '
        Exit Sub
        '
new_error:
        ' Any runtime error is raised again as error 1105 with this class's source name.
        Err.Raise(1105, "General.EP_PE_SECTOR.UnexpectedError", "An unexpected error has occured")
        '
    End Sub

#End Region


#End Region

End Class
#End Region
#Region "TechnicalFSCORE"
''' <summary>
''' Plots the FSCORE column of the active recordset unchanged, as a histogram with colouring by
''' value.
''' </summary>
Public Class TechnicalFSCORE
    Inherits Technical

#Region "Declarations"

    ''' <summary>
    ''' Holds FSCORE, which names both the column read from Rs and the output field and cache key.
    ''' </summary>
    Public Const T_EPS_STRING As String = "FSCORE"

#End Region

#Region "New"

    Sub New()
        Name = "F-SCORE"
        Symbol = T_EPS_STRING
        Group = GroupTypes.Data
        Source = SourceTypes.Symbol
        SourceName = "{0}"

        'Define output lineseries
        Dim LineSerie As LineSerie

        LineSerie = New LineSerie(T_EPS_STRING, ColorTranslator.FromHtml("#AB47BC"))
        LineSerie.DisplayType = LineSerie.LineSerieTypes.Histogram
        LineSeries.Add(LineSerie)

        LineSize = LineSizes.Medium
        CreateOnDefaultPanel = False
        SupportDisplayUpDownColor = True
        EnabledDisplayUpDownColor = True
        DisplayUpDownType = "DISPLAY_COLOR_BY_VALUE"
        DecimalPlaces = 3
        Description = "F-SCORE"

        'Define availability
        UsingPSIMS = True
        ' This class also sets UsingFUNDAMENTAL; the other classes here set only UsingPSIMS.
        UsingFUNDAMENTAL = True
    End Sub

#End Region

#Region "Calculate"

    Public Overrides Sub Calculate()
        MyBase.Calculate()

        '---------------------------------------------------------------------
        ' Calculate the F-SCORE for the given database
        '---------------------------------------------------------------------
        Dim CalculateName As String
        CalculateName = T_EPS_STRING
        If CalculateName = "" Then CalculateName = T_EPS_STRING
        Dim ii As Integer
        Dim Rs As Recordset
        Dim Db As Database
        Dim Field_FSCORE As Field
        Dim Value_FSCORE As Double
        Dim Expect_Value As Double

        On Error GoTo new_error
        '
        ' first set reference to the active recordset, active
        ' database and the expect variables
        Db = Me.Db
        Rs = Me.Rs
        Field_FSCORE = Rs.GetField(T_EPS_STRING)
        ' display the indicator name in the calculation panel
        LineSeries(0).DisplayName = _
        String.Format(".{0} {1}", T_EPS_STRING, getOptionalString)
        Dim N As Integer
        N = Db.GetRecordCount
        ' check for the field existance in the RS field collection
        Dim StartAt As Integer = 0
        Dim Field As Field = Nothing
        ' Partial mode reuses the cached field and recomputes only record N - 1; otherwise every
        ' record is copied into a new field.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(CalculateName) Then
            Field = CalculateFields.Item(CalculateName)
            If N <> Field.Items.Count Then
                Field.Items.Add(NULL_VALUE)
            End If
            StartAt = N - 1
        Else
            Field = New Field(CalculateName, N)
        End If
        '
        For ii = StartAt To N - 1
            Value_FSCORE = 0
            Value_FSCORE = Field_FSCORE.GetValue(ii)

            If Not IsNotNullResult AndAlso Value_FSCORE <> NULL_VALUE Then
                IsNotNullResult = True
            End If

            ' There is no mapping here: NULL_VALUE and 0 are stored as they are, unlike the other
            ' copy-through classes, and the flag above does not change the value.
            Expect_Value = Value_FSCORE
            Field.SetValue(ii, Expect_Value)
        Next
        '
        Dim RsRet As Recordset
        RsRet = New Recordset
        If Result IsNot Nothing Then Result.Dispose()
        RsRet.AddField(Field)

        If CalculateFields.ContainsKey(Field.Fieldname) Then
            CalculateFields.Item(Field.Fieldname) = Field
        Else
            CalculateFields.Add(Field.Fieldname, Field)
        End If

        ' The new single-field recordset becomes Result after the field is cached for later
        ' partial runs.
        Result = RsRet
        '
        Exit Sub
        '
new_error:
        ' Any runtime error is raised again as error 1105 with the FSCORE source name.
        Err.Raise(1105, "General.FSCORE.UnexpectedError", "An unexpected error has occured")
        '
    End Sub

#End Region

End Class
#End Region

#End Region
