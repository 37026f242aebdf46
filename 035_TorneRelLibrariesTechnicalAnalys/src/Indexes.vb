' Defines six index indicators as subclasses of Technical, each with a constructor that sets
' display metadata, parameters and one line series, and a Calculate override that reads source
' fields from Db or Rs and fills one result Field. Every Calculate stores its output in
' CalculateFields under the result field name, disposes any previous Result and assigns a new
' Recordset holding that field. In PartialRecords mode a cached field is reused and padded with
' one NULL_VALUE entry when the record count has grown, and most classes then compute only the
' last record. The Mass Index and Money Flow classes also run helper technicals (HML, EMA, TYP)
' and cache them in CalculateTechnicals between calls. Errors raised after On Error is set are
' replaced by error 1105.
Imports System.Drawing

''' <summary>
''' Cumulative Volume Index: a running total of Adv minus Dec, read from the recordset rather than
''' from a price source, with no period parameter.
''' </summary>
Public Class TechnicalCVI
    Inherits Technical
    Public Const CVI_STRING As String = "CVI"
    Public Sub New()
        Name = "Cumulative Volume Index"
        Symbol = CVI_STRING
        Group = GroupTypes.Index
        Source = SourceTypes.Symbol
        SourceName = "{0}"
        Dim l As New LineSerie(CVI_STRING, Color.Yellow)
        l.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(l)
        LineSize = LineSizes.Medium
        CreateOnDefaultPanel = False
        CreateOnActivePanel = False
        SupportOverlays = True
        isOverlaysOnly = False
        DecimalPlaces = 3
        Description = "Cumulative Volume Index (CVI) is a momentum indicator that gauges the movement of funds into and out of the entire stock market."

        UsingPSIMS = True
    End Sub

    Public Overrides Sub Calculate()
        ' MyBase.Calculate runs before On Error is set, so an error raised there reaches the
        ' caller unchanged rather than as error 1105.
        MyBase.Calculate()
        Dim CVI_S = CVI_STRING
        If CVI_S = "" Then CVI_S = CVI_STRING
        On Error GoTo ErrorHandler

        Dim dbStmp As Database = Me.Db
        Dim rsStmp As Recordset = Me.Rs
        ' The recordset in Me.Rs must supply columns named exactly "Adv" and "Dec"; they are
        ' fetched by name here.
        Dim fldAdv As Field = rsStmp.GetField("Adv")

        Dim fldDec As Field = rsStmp.GetField("Dec")

        LineSeries(0).DisplayName = String.Format(".{0} {1}", CVI_STRING, Me.getOptionalString)
        Dim lngCount As Integer = dbStmp.GetRecordCount
        Dim lngI As Integer

        Dim lngCVIStartRecord As Integer = 0
        Dim fldCVI As Field = Nothing

        ' In partial mode only record lngCount-1 is computed, and it builds on the cached value at
        ' lngCount-2 from the previous run. The single NULL_VALUE append makes the new last index
        ' exist in the cached field.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(CVI_S) Then
            fldCVI = CalculateFields.Item(CVI_S)
            If lngCount <> fldCVI.Items.Count Then fldCVI.Items.Add(CStr(Technical.NULL_VALUE))
            lngCVIStartRecord = lngCount - 1
        Else
            fldCVI = New Field(CVI_S, lngCount)
        End If


        ' A NULL_VALUE in Adv or Dec is counted as 0 for that record rather than making the CVI
        ' null.
        For lngI = lngCVIStartRecord To lngCount - 1
            Dim dblCVI As Double = 0
            Dim dblADV As Double = 0
            Dim dblDEC As Double = 0
            If fldAdv.GetValue(lngI) = Technical.NULL_VALUE Then
                dblADV = 0
            Else
                dblADV = fldAdv.GetValue(lngI)
            End If

            If fldDec.GetValue(lngI) = Technical.NULL_VALUE Then
                dblDEC = 0
            Else
                dblDEC = fldDec.GetValue(lngI)
            End If

            ' Record 0 has no predecessor and is stored as NULL_VALUE. Example: record 1 with Adv
            ' 500 and Dec 300 follows the null record 0, giving 200; record 2 with Adv 400 and Dec
            ' 600 gives 200 + (400 - 600) = 0.
            If lngI = 0 Then
                fldCVI.SetValue(lngI, Technical.NULL_VALUE)
            Else
                Dim dblCVIPrevious As Double = fldCVI.GetValue(lngI - 1)
                If dblCVIPrevious = Technical.NULL_VALUE Then
                    dblCVI = dblADV - dblDEC
                Else
                    dblCVI = dblCVIPrevious + (dblADV - dblDEC)
                End If
                ' IsNotNullResult latches to True on the first non-null value and is never cleared
                ' here.
                If Not Me.IsNotNullResult Then
                    If dblCVI <> Technical.NULL_VALUE Then
                        Me.IsNotNullResult = True
                    End If
                End If
                fldCVI.SetValue(lngI, dblCVI)
                dblCVIPrevious = dblCVI
            End If
        Next lngI

        ' The new recordset carries only the CVI field; the previous Result is disposed before
        ' being replaced.
        Dim rs As New Recordset
        If Not Result Is Nothing Then Result.Dispose()
        rs.AddField(fldCVI)

        If Me.CalculateFields.ContainsKey(fldCVI.Fieldname) Then
            Me.CalculateFields.Item(fldCVI.Fieldname) = fldCVI
        Else
            Me.CalculateFields.Add(fldCVI.Fieldname, fldCVI)
        End If

        Result = rs
        Exit Sub
ErrorHandler:
        ' The original error details are discarded; callers only see number 1105 with this source
        ' string.
        Err.Raise(1105, "General.CVI.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class

''' <summary>
''' Intraday Intensity: a per-record flow ((2 x Close - High - Low) / (High - Low)) x Volume,
''' followed by a rolling sum of that flow over the Periods parameter.
''' </summary>
Public Class TechnicalII
    Inherits Technical
    Public Const II_STRING As String = "III"
    Public Sub New()
        Name = "Intraday Intensity Index"
        Symbol = II_STRING
        Group = GroupTypes.Index
        Source = SourceTypes.Close
        ' This first parameter is read back in Calculate as Parameters.Item(0).Value and used as
        ' the window length.
        Dim intCount As New Parameter("Periods", 20, 65500, 1, 1)
        Parameters.Add(intCount)

        Dim l As New LineSerie(II_STRING, Color.CadetBlue)
        LineSeries.Add(l)
        LineSize = LineSizes.Medium
        Source = SourceTypes.Close
        CreateOnDefaultPanel = False
        Description = "A volume based indicator that depicts the flow of funds for a security according to where it closes in its high and low range."

        UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        On Error GoTo ErrorHandler
        Dim fieldname As String
        ' The result field name, and therefore the cache key, comes from FieldResult when one is
        ' set; otherwise it is the symbol constant.
        If Me.FieldResult Is Nothing Then
            fieldname = II_STRING
        Else
            fieldname = Me.FieldResult.Fieldname
        End If

        Dim dbStmp As Database = Me.Db
        Dim fldClose As Field = Me.FieldSource
        Dim fldHigh As Field = Me.GetFieldSource(SourceTypes.High)
        Dim fldLow As Field = Me.GetFieldSource(SourceTypes.Low)
        Dim fldVolume As Field = Me.GetFieldSource(SourceTypes.Volume)
        LineSeries(0).DisplayName = String.Format(".{0} {1}", II_STRING, Me.getOptionalString)

        ' Periods is held as a Single and converted implicitly wherever it serves as a loop bound
        ' or an index offset.
        Dim intPeriods As Single = Me.Parameters.Item(0).Value

        Dim lngCount As Integer = dbStmp.GetRecordCount
        Dim lngStartRecord As Integer = Me.GetStartRecord(fldClose)
        Dim lngI As Integer = lngStartRecord + 1

        ' "field1" holds the per-record flow values. It is cached under that fixed key next to the
        ' result field, so both survive between calls on this instance.
        Dim fldIsNum As Field = Nothing

        Dim dblInitValuePrevious As Double

        ' code for field 1
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey("field1") Then
            fldIsNum = Me.CalculateFields("field1")
            ' As with the result field below, one NULL_VALUE is appended so that index lngCount-1
            ' exists when the data has grown by a record.
            If lngCount <> fldIsNum.Items.Count Then fldIsNum.Items.Add(CStr(Technical.NULL_VALUE))
            lngI = lngCount - 1

            dblInitValuePrevious = fldIsNum.GetValue(lngCount - 2)
        Else
            fldIsNum = New Field("field1", lngCount)
        End If

        Dim fldIi As Field = Nothing
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(fieldname) Then
            fldIi = Me.CalculateFields.Item(fieldname)
            If lngCount <> fldIi.Items.Count Then fldIi.Items.Add(CStr(Technical.NULL_VALUE))
            lngI = lngCount - 1

            dblInitValuePrevious = fldIi.GetValue(lngCount - 2)
        Else
            fldIi = New Field(fieldname, lngCount)
        End If

        ' Every record's flow from the start record is recomputed here in both modes.
        For lngI = lngStartRecord To lngCount - 1
            ' Close comes from FieldSource, while High, Low and Volume come from GetFieldSource.
            ' All four are read at the same index, so they must be aligned record for record.
            Dim dblHigh As Double = fldHigh.GetValue(lngI)
            Dim dblLow As Double = fldLow.GetValue(lngI)
            Dim dblClose As Double = fldClose.GetValue(lngI)
            ' Volume is held as a Long. A volume beyond the Long range throws, which
            ' ends in error 1105.
            Dim lngVolume As Long = fldVolume.GetValue(lngI)
            Dim dblNum As Double = 0
            Dim dblDen As Double = 0
            ' A zero range would divide by zero, so the denominator becomes 1. Example: High 10,
            ' Low 8, Close 9.5, Volume 1000 gives ((19 - 10 - 8) / 2) x 1000 = 500.
            If (dblHigh - dblLow) = 0 Then
                dblDen = 1
            Else
                dblDen = (dblHigh - dblLow)
            End If
            dblInitValuePrevious = (((2 * dblClose) - dblHigh - dblLow) / (dblDen)) * lngVolume
            fldIsNum.SetValue(lngI, dblInitValuePrevious)
        Next lngI

        ' code for field 2
        Dim dblIi As Double
        ' Each window sums Periods flow values starting at lngI and writes the total at lngI +
        ' Periods - 1, the window's last record. Example: with Periods 3 and start 0, the values
        ' at 0, 1 and 2 are summed into index 2. Records before start + Periods - 1 are never
        ' written.
        For lngI = lngStartRecord To (lngCount - intPeriods)
            Dim j As Integer
            For j = 0 To intPeriods - 1
                dblIi = dblIi + fldIsNum.GetValue(lngI + j)
            Next j

            fldIi.SetValue(lngI + intPeriods - 1, dblIi)
            Dim lngDays As Integer
            lngDays = 0
            ' dblIi must be cleared here because the inner loop only adds to it; without the
            ' reset, each window would include every previous window's total.
            dblIi = 0
        Next lngI

        If Not Result Is Nothing Then Result.Dispose()
        Dim rs As New Recordset
        rs.Fields.Add(fldIi)


        ' Both the result field and the intermediate "field1" are cached, so a later partial call
        ' on this instance can find them.
        If Me.CalculateFields.ContainsKey(fieldname) Then
            Me.CalculateFields.Item(fieldname) = fldIi
        Else
            Me.CalculateFields.Add(fieldname, fldIi)
        End If

        If Me.CalculateFields.ContainsKey("field1") Then
            Me.CalculateFields.Item("field1") = fldIsNum
        Else
            Me.CalculateFields.Add("field1", fldIsNum)
        End If
        Result = rs

        Exit Sub
ErrorHandler:
        Err.Raise(1105, "Index.II.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class

''' <summary>
''' Mass Index: runs HML, then two chained exponential averages of it, and sums the ratio of the
''' first average to the second over the Periods window.
''' </summary>
Public Class TechnicalMASS
    Inherits Technical
    Public Const MASS_STRING As String = "MASS"
    Public Sub New()
        Name = "Mass Index"
        Symbol = MASS_STRING
        Group = GroupTypes.Index
        Dim intCount As New Parameter("Periods", 25, 65500, 1, 1)
        Parameters.Add(intCount)

        Dim l As New LineSerie(MASS_STRING, Color.Cornsilk)
        LineSeries.Add(l)
        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "The Mass Index identifies price changes by indexing the narrowing AndAlso widening change between high AndAlso low prices."

        UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        Dim fieldname As String
        If Me.FieldResult Is Nothing Then
            fieldname = MASS_STRING
        Else
            fieldname = Me.FieldResult.Fieldname
        End If

        On Error GoTo ErrorHandler

        Dim dbStmp As Database = Me.Db
        Dim intPeriods As Single = Me.Parameters.Item(0).Value
        LineSeries(0).DisplayName = String.Format(".{0} {1}", MASS_STRING, Me.getOptionalString)
        Dim lngCount As Integer = dbStmp.GetRecordCount

        ' The HML helper runs on the same Db and is cached under "GEHML". In partial mode the
        ' cached instance is recalculated partially, otherwise a fresh one is built with a
        ' full-length field.
        Dim tecHml As Technical = Nothing
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("GEHML") Then
            tecHml = Me.CalculateTechnicals.Item("GEHML")
            tecHml.CalculateMode = CalculationModes.PartialRecords
            tecHml.Calculate()
        Else
            tecHml = New TechnicalHML
            tecHml.Db = Me.Db
            tecHml.FieldResult = New Field("HML", lngCount)
            tecHml.Calculate()
        End If

        If CalculateTechnicals.ContainsKey("GEHML") Then
            Me.CalculateTechnicals.Item("GEHML") = tecHml
        Else
            Me.CalculateTechnicals.Add("GEHML", tecHml)
        End If


        Dim fldTQ As Field = tecHml.Result.GetField("HML")
        Dim tecEma9 As Technical = Nothing
        ' The first exponential average takes the HML output as its source and is cached under
        ' "EMA1". In partial mode its CustomFieldSource is pointed at the newly calculated HML
        ' field before it recalculates.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("EMA1") Then
            tecEma9 = Me.CalculateTechnicals.Item("EMA1")
            tecEma9.CalculateMode = CalculationModes.PartialRecords
            tecEma9.CustomFieldSource = fldTQ

            tecEma9.Calculate()
        Else
            ' Built by Technical.GetMovingTechnical with the Exponential type, the HML field and
            ' the literal 9. Its output field is named "EMA", which the ratio loop reads by name.
            tecEma9 = Technical.GetMovingTechnical(MovingAverageType.Exponential, Me.Db, fldTQ, 9, 0, New Field("EMA", lngCount), 0D, CalculationModes.AllRecords, False, False, 0)
            If CalculateTechnicals.ContainsKey("EMA1") Then
                Me.CalculateTechnicals.Item("EMA1") = tecEma9
            Else
                Me.CalculateTechnicals.Add("EMA1", tecEma9)
            End If
        End If

        ' The second average takes the first average's "EMA" output as its source, making it an
        ' average of an average. It is built with the same literal 9 and cached under "EMA2".
        fldTQ = tecEma9.Result.GetField("EMA")
        Dim tecEma18 As Technical = Nothing
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("EMA2") Then
            tecEma18 = Me.CalculateTechnicals.Item("EMA2")
            tecEma18.CalculateMode = CalculationModes.PartialRecords
            tecEma18.CustomFieldSource = fldTQ
            tecEma18.Calculate()
        Else
            tecEma18 = Technical.GetMovingTechnical(MovingAverageType.Exponential, Me.Db, fldTQ, 9, 0, New Field("EMA", lngCount), 0D, CalculationModes.AllRecords, False, False, 0)
            If CalculateTechnicals.ContainsKey("EMA2") Then
                Me.CalculateTechnicals.Item("EMA2") = tecEma18
            Else
                Me.CalculateTechnicals.Add("EMA2", tecEma18)
            End If
        End If

        fldTQ = tecEma9.Result.GetField("EMA")

        ' First computed record is 18 + (Periods - 3); with the default 25 that is index 40. The
        ' earliest index any window then reads is 18 + P - 3 - (P - 1) = 16, so lngI - j never
        ' goes negative.
        Dim lngPeriods As Integer = 18 + (intPeriods - 3)

        Dim fldMASS As Field = Nothing
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(fieldname) AndAlso Not CalculateFields.Item(fieldname) Is Nothing Then
            fldMASS = Me.CalculateFields.Item(fieldname)
            If lngCount <> fldMASS.Items.Count Then fldMASS.Items.Add(CStr(Technical.NULL_VALUE))
            ' In partial mode only the last record is recomputed, but its window still reads
            ' Periods values from both cached averages.
            lngPeriods = lngCount - 1
        Else
            fldMASS = New Field(fieldname, lngCount)
        End If
        dbStmp.SetPosition(lngPeriods)
        For lngI As Integer = lngPeriods To lngCount - 1
            Dim dblSum As Double = 0
            ' Each term is EMA1 / EMA2 at the same record, and a zero divisor makes that term
            ' contribute nothing. If every ratio were exactly 1.0 with Periods 25, the index would
            ' be 25.
            For j As Integer = 0 To intPeriods - 1
                Dim dblDivider As Double
                dblDivider = CDbl(tecEma18.Result.GetValue("EMA", lngI - j))
                If dblDivider <> 0 Then
                    dblSum = dblSum + (CDbl(tecEma9.Result.GetValue("EMA", lngI - j)) / dblDivider)
                End If
            Next
            If Not Me.IsNotNullResult Then
                If dblSum <> Technical.NULL_VALUE Then
                    Me.IsNotNullResult = True
                End If
            End If
            fldMASS.SetValue(lngI, dblSum)
        Next

        If Not Result Is Nothing Then Result.Dispose()
        Dim rsMass As New Recordset
        rsMass.AddField(fldMASS)

        If Me.CalculateFields.ContainsKey(fldMASS.Fieldname) Then
            Me.CalculateFields.Item(fldMASS.Fieldname) = fldMASS
        Else
            Me.CalculateFields.Add(fldMASS.Fieldname, fldMASS)
        End If

        Result = rsMass

        Exit Sub
ErrorHandler:
        Err.Raise(1105, "Index.MassIndex.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class

''' <summary>
''' Money Flow Index: compares each day's typical price (from TechnicalTYP) with the day before,
''' weights it by volume, and converts the ratio of positive to negative flow into a 0-100 value.
''' </summary>
Public Class TechnicalMOF
    Inherits Technical
    Public Const MOF_STRING As String = "MOF"
    Public Sub New()
        Name = "Money Flow"
        Symbol = MOF_STRING
        Group = GroupTypes.Index
        Dim intCount As New Parameter("Periods", 14, 65500, 1, 1)
        Parameters.Add(intCount)

        Dim l As New LineSerie(MOF_STRING, Color.BurlyWood)
        LineSeries.Add(l)
        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "Money Flow Index measures money flow of a security, using volume AndAlso price for calculations."

        UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        Dim fieldname As String
        If Me.FieldResult Is Nothing Then
            fieldname = MOF_STRING
        Else
            fieldname = Me.FieldResult.Fieldname
        End If
        Dim dbStmp As Database = Me.Db
        Dim rsStmp As Recordset = Me.Rs
        Dim intPeriods As Single = Me.Parameters.Item(0).Value
        LineSeries(0).DisplayName = String.Format(".{0} {1}", MOF_STRING, Me.getOptionalString)

        Dim lngCount As Integer = dbStmp.GetRecordCount
        Dim lngI As Integer
        Dim lngX As Integer

        Dim posDays As Integer = 0

        Dim tecTyp As Technical = Nothing
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("TYP") Then
            tecTyp = Me.CalculateTechnicals.Item("TYP")
            tecTyp.CalculateMode = CalculationModes.PartialRecords
        Else
            tecTyp = New TechnicalTYP
            tecTyp.FieldResult = New Field("TYP", lngCount)
        End If
        tecTyp.Db = Me.Db
        tecTyp.Calculate()

        If CalculateTechnicals.ContainsKey("TYP") Then
            Me.CalculateTechnicals.Item("TYP") = tecTyp
        Else
            Me.CalculateTechnicals.Add("TYP", tecTyp)
        End If

        On Error GoTo ErrorHandler
        ' The first computed record equals Periods, because the earliest window then reaches back
        ' to posDays - 1 = 0. In partial mode only lngCount - 1 is computed.
        Dim intCurrentPeriod As Integer = CInt(intPeriods)
        Dim fldMOF As Field = Nothing

        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(fieldname) AndAlso CalculateFields.Item(fieldname) IsNot Nothing Then
            fldMOF = CalculateFields.Item(fieldname)
            If lngCount <> fldMOF.Items.Count Then fldMOF.Items.Add(CStr(Technical.NULL_VALUE))
            intCurrentPeriod = lngCount - 1
        Else
            fldMOF = New Field(fieldname, lngCount)
        End If
        dbStmp.SetPosition(intCurrentPeriod)
        For lngI = intCurrentPeriod To lngCount - 1
            Dim dblSumOfPositiveRawFlow As Double = 0
            Dim dblSumOfNegativeRawFlow As Double = 0
            Dim dblPreviousDayByRawMoneyFlow As Double
            ' posDays runs from lngI - Periods + 1 to lngI. Example: Periods 14 and lngI 20 cover
            ' days 7 through 20, each compared with the day before it.
            For lngX = 1 To intPeriods
                posDays = lngI - intPeriods + lngX
                Dim dblPreviousDayByRawTyp As Double = tecTyp.Result.GetField("TYP").GetValue(posDays - 1)
                Dim dblCurrentDayByRawTyp As Double = tecTyp.Result.GetField("TYP").GetValue(posDays)

                ' Volume is read by the column name "Volume" from Me.Rs. Values below 1 are raised
                ' to 1, so even a zero-volume day still adds its typical price to a flow sum.
                dblPreviousDayByRawMoneyFlow = rsStmp.GetField("Volume").GetValue(posDays)

                If dblPreviousDayByRawMoneyFlow < 1 Then
                    dblPreviousDayByRawMoneyFlow = 1
                End If

                ' Flow is typical price times volume. A rising TYP adds to the positive sum and a
                ' falling one to the negative sum; equal TYP is resolved by comparing Close with
                ' the previous Close, and if both are equal the day adds nothing.
                If dblCurrentDayByRawTyp > dblPreviousDayByRawTyp Then
                    dblSumOfPositiveRawFlow += dblCurrentDayByRawTyp * dblPreviousDayByRawMoneyFlow
                ElseIf dblCurrentDayByRawTyp < dblPreviousDayByRawTyp Then
                    dblSumOfNegativeRawFlow += dblCurrentDayByRawTyp * dblPreviousDayByRawMoneyFlow
                Else
                    If rsStmp.GetField("Close").GetValue(posDays) < rsStmp.GetField("Close").GetValue(posDays - 1) Then
                        dblSumOfNegativeRawFlow += dblCurrentDayByRawTyp * dblPreviousDayByRawMoneyFlow
                    ElseIf rsStmp.GetField("Close").GetValue(posDays) > rsStmp.GetField("Close").GetValue(posDays - 1) Then
                        dblSumOfPositiveRawFlow += dblCurrentDayByRawTyp * dblPreviousDayByRawMoneyFlow
                    End If
                End If

            Next lngX
            Dim dblRSI As Double
            Dim dblMFI As Double
            ' Example: positive flow 3000 and negative flow 1000 give a ratio of 3, so MFI = 100 -
            ' 100 / 4 = 75. With no negative flow the value is fixed at 100, and IsNotNullResult
            ' is not updated in that branch.
            If dblSumOfNegativeRawFlow <> 0 Then
                dblRSI = dblSumOfPositiveRawFlow / dblSumOfNegativeRawFlow
                dblMFI = 100 - (100 / (1 + dblRSI))
                If Not Me.IsNotNullResult Then
                    If dblMFI <> Technical.NULL_VALUE Then
                        Me.IsNotNullResult = True
                    End If
                End If
            Else
                dblMFI = 100
            End If

            fldMOF.SetValue(lngI, dblMFI)
        Next lngI

        If Not Result Is Nothing Then Result.Dispose()
        Dim rs As New Recordset
        rs.AddField(fldMOF)

        If Me.CalculateFields.ContainsKey(fldMOF.Fieldname) Then
            Me.CalculateFields.Item(fldMOF.Fieldname) = fldMOF
        Else
            Me.CalculateFields.Add(fldMOF.Fieldname, fldMOF)
        End If

        Result = rs
        tecTyp.Dispose()
        Exit Sub
ErrorHandler:
        Err.Raise(1105, "Index.MoneyFlowIndex.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class

''' <summary>
''' Negative Volume Index: seeded at 1000 and changed only on records whose volume is lower than the
''' previous record's, by the percentage change in price.
''' </summary>
Public Class TechnicalNEGV
    Inherits Technical
    Public Const NEGV_STRING As String = "NEGV"
    Public Sub New()
        Name = "Negative Volume"
        Symbol = NEGV_STRING
        Group = GroupTypes.Index
        Source = SourceTypes.Close
        Dim l As New LineSerie(NEGV_STRING, Color.BurlyWood)
        LineSeries.Add(l)
        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "The Negative Volume Index shows focus on periods when volume decreases from the previous period."

        UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        Dim fieldname As String = NEGV_STRING
        If Me.FieldResult Is Nothing Then
            fieldname = NEGV_STRING
        Else
            fieldname = Me.FieldResult.Fieldname
        End If

        Dim dbStmp As Database = Me.Db
        ' Despite their names, these locals hold single Decimal values, not Field objects.
        Dim fldCloseToday As Decimal
        Dim fldCloseYest As Decimal
        Dim fldNevative As Decimal
        Dim dblValue As Double
        Dim fldVolumeToday As Decimal
        Dim fldVolumeYest As Decimal

        Dim fldVolume As Field = Me.GetFieldSource(SourceTypes.Volume)
        Dim fldPrice As Field = Me.FieldSource
        LineSeries(0).DisplayName = String.Format(".{0} {1}", NEGV_STRING, Me.getOptionalString)
        Dim lngCount As Integer = dbStmp.GetRecordCount
        Dim lngI As Integer

        On Error GoTo ErrorHandler
        Dim lngStartRecord As Integer
        lngStartRecord = Me.GetStartRecord(fldPrice)
        ' Calculation begins one record after the start record because every step reads the
        ' previous record's price, volume and NEGV value.
        lngI = lngStartRecord + 1

        Dim fldNegV As Field = Nothing

        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(fieldname) AndAlso Not CalculateFields.Item(fieldname) Is Nothing Then
            fldNegV = Me.CalculateFields.Item(fieldname)
            If lngCount <> fldNegV.Items.Count Then fldNegV.Items.Add(CStr(Technical.NULL_VALUE))
            lngI = lngCount - 1
        Else
            fldNegV = New Field(fieldname, lngCount)
        End If
        ' The loop indexes by dbStmp.GetPosition, kept equal to lngI by this SetPosition and the
        ' MoveNext at the end of each pass. The shared Db cursor is moved as a side effect.
        dbStmp.SetPosition(lngI)
        For lngI = lngI To lngCount - 1
            fldCloseToday = fldPrice.GetValue(dbStmp.GetPosition)
            fldCloseYest = fldPrice.GetValue(dbStmp.GetPosition - 1)

            If fldCloseToday <> Technical.NULL_VALUE AndAlso fldCloseYest <> Technical.NULL_VALUE Then
                ' The base value 1000 is written at the start record only on the first full-mode
                ' step. When that step is also the last record, or in partial mode where lngI is
                ' lngCount - 1, the seed is not written.
                If lngI = lngStartRecord + 1 AndAlso lngI <> lngCount - 1 Then
                    fldNegV.SetValue(lngStartRecord, 1000)
                End If
                ' Example: previous NEGV 1000, close moving from 50 to 51 and volume falling from
                ' 2000 to 1500 give 1000 + (1 x 1000) / 50 = 1020. If volume does not fall, the
                ' previous value carries over.
                fldNevative = fldNegV.GetValue(dbStmp.GetPosition - 1)
                fldVolumeToday = fldVolume.GetValue(dbStmp.GetPosition)
                fldVolumeYest = fldVolume.GetValue(dbStmp.GetPosition - 1)
                If fldVolumeToday < fldVolumeYest Then
                    dblValue = fldNevative + (((fldCloseToday - fldCloseYest) * fldNevative) / fldCloseYest)
                Else
                    dblValue = fldNevative
                End If
            Else
                ' A null close on either day makes this record NULL_VALUE, and the next record
                ' reads that NULL_VALUE as its previous NEGV.
                dblValue = Technical.NULL_VALUE
            End If

            If Not Me.IsNotNullResult Then
                If dblValue <> Technical.NULL_VALUE Then
                    Me.IsNotNullResult = True
                End If
            End If

            fldNegV.SetValue(dbStmp.GetPosition, dblValue)
            dbStmp.MoveNext()
        Next lngI

        If Not Result Is Nothing Then Result.Dispose()
        Dim rs As New Recordset
        rs.AddField(fldNegV)

        If Me.CalculateFields.ContainsKey(fldNegV.Fieldname) Then
            Me.CalculateFields.Item(fldNegV.Fieldname) = fldNegV
        Else
            Me.CalculateFields.Add(fldNegV.Fieldname, fldNegV)
        End If

        Result = rs

        Exit Sub
ErrorHandler:
        Err.Raise(1105, "Index.NegativeVolumeIndex.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class

''' <summary>
''' On Balance Volume: a running total that adds the record's volume on an up close, subtracts it on
''' a down close, and holds it on an unchanged close.
''' </summary>
Public Class TechnicalOBV
    Inherits Technical
    Public Const OBV_STRING As String = "OBV"
    Public Sub New()
        Name = "On Balance Volume"
        Symbol = OBV_STRING
        Group = GroupTypes.Index
        Source = SourceTypes.Close
        Dim l As New LineSerie(OBV_STRING, Color.BurlyWood)
        LineSeries.Add(l)
        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "The On Balance Volume indicator shows a relationship of price AndAlso volume as a momentum index."

        UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        On Error GoTo ErrorHandler
        Dim fieldname As String
        If Me.FieldResult Is Nothing Then
            fieldname = OBV_STRING
        Else
            fieldname = Me.FieldResult.Fieldname
        End If

        Dim dbStmp As Database = Me.Db
        LineSeries(0).DisplayName = String.Format(".{0} {1}", OBV_STRING, Me.getOptionalString)
        Dim lngCount As Integer = dbStmp.GetRecordCount
        Dim fldClose As Field = Me.FieldSource
        Dim fldVolume As Field = Me.GetFieldSource(SourceTypes.Volume)
        Dim lngI As Integer
        Dim lngStartRecord As Integer
        lngStartRecord = Me.GetStartRecord(fldClose)
        Dim dblValuePrevious As Double = fldVolume.GetValue(0)
        Dim dblOBV As Double
        Dim lngJ As Integer = 0
        lngI = lngStartRecord + 1
        ' In full mode the loop starts one past the start record, so the start record itself is
        ' never written. dblOBV starts from the Double default of 0.
        lngJ = lngStartRecord + 1
        Dim fldOBV As Field = Nothing
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(fieldname) Then
            fldOBV = CalculateFields.Item(fieldname)
            If lngCount <> fldOBV.Items.Count Then fldOBV.Items.Add(CStr(Technical.NULL_VALUE))
            lngI = lngCount - 1
            dblValuePrevious = fldVolume.GetValue(lngCount - 2)
            ' In partial mode the running total is restored from the cached value at lngCount - 2,
            ' so the single new record continues the existing sum.
            dblOBV = fldOBV.GetValue(lngCount - 2)
        Else
            fldOBV = New Field(fieldname, lngCount)
        End If
        For lngI = lngI To lngCount - 1
            If dblValuePrevious <> Technical.NULL_VALUE Then
                If fldClose.GetValue(lngI) <> Technical.NULL_VALUE AndAlso fldClose.GetValue(lngI - 1) <> Technical.NULL_VALUE AndAlso fldVolume.GetValue(lngI) <> Technical.NULL_VALUE Then
                    ' Example: from 0, close 10 to 11 with volume 500 gives 500; close 11 to 10.5
                    ' with volume 300 gives 200. If any input is NULL_VALUE, the total is left as
                    ' it was and written again for this record.
                    If fldClose.GetValue(lngI - 1) < fldClose.GetValue(lngI) Then
                        dblOBV += fldVolume.GetValue(lngI)
                    ElseIf fldClose.GetValue(lngI) < fldClose.GetValue(lngI - 1) Then
                        dblOBV -= fldVolume.GetValue(lngI)
                    Else
                        ' On an unchanged close the total is reloaded from the stored previous
                        ' record when that value is not null, which matches the running total
                        ' written at that record.
                        If fldOBV.GetValue(lngI - 1) <> Technical.NULL_VALUE Then dblOBV = fldOBV.GetValue(lngI - 1)
                    End If
                End If
            Else
                If fldClose.GetValue(lngI) <> Technical.NULL_VALUE AndAlso fldClose.GetValue(lngI - 1) <> Technical.NULL_VALUE AndAlso fldVolume.GetValue(lngI) <> Technical.NULL_VALUE Then
                    If fldClose.GetValue(lngI - 1) < fldClose.GetValue(lngI) Then
                        dblOBV += fldVolume.GetValue(lngI)
                    ElseIf fldClose.GetValue(lngI) < fldClose.GetValue(lngI - 1) Then
                        dblOBV -= fldVolume.GetValue(lngI)
                    Else
                        If fldOBV.GetValue(lngI - 1) <> Technical.NULL_VALUE Then dblOBV = fldOBV.GetValue(lngI - 1)
                    End If
                End If
            End If

            fldOBV.Items(lngI) = CStr(dblOBV)

            dblValuePrevious = fldVolume.GetValue(lngI)
            If Not Me.IsNotNullResult Then
                If dblOBV <> Technical.NULL_VALUE Then
                    Me.IsNotNullResult = True
                End If
            End If
        Next lngI

        If Not Result Is Nothing Then Result.Dispose()
        Dim rs As New Recordset
        rs.Fields.Add(fldOBV)

        If Me.CalculateFields.ContainsKey(fieldname) Then
            Me.CalculateFields.Item(fieldname) = fldOBV
        Else
            Me.CalculateFields.Add(fieldname, fldOBV)
        End If


        Result = rs

        Exit Sub
ErrorHandler:
        Err.Raise(1105, "Index.OnBalanceVolume.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class

''' <summary>
''' Performance: the percentage change of each price from the price at the start record.
''' </summary>
Public Class TechnicalPERF
    Inherits Technical
    Public Const PERF_STRING As String = "PERF"
    Public Sub New()
        Name = "Performance"
        Symbol = PERF_STRING
        Group = GroupTypes.Index
        Source = SourceTypes.Close
        Dim l As New LineSerie(PERF_STRING, Color.BurlyWood)
        LineSeries.Add(l)
        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "The Performance indicator calculates price performance as a normalized value OrElse percentage."

        UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        Dim fieldname As String = PERF_STRING
        On Error GoTo ErrorHandler
        If Me.FieldResult Is Nothing Then
            fieldname = PERF_STRING
        Else
            fieldname = Me.FieldResult.Fieldname
        End If

        Dim dbStmp As Database = Me.Db
        Dim fldPrice As Field = Me.FieldSource
        Dim fldNum As Decimal
        Dim lngJ As Integer
        LineSeries(0).DisplayName = String.Format(".{0} {1}", PERF_STRING, Me.getOptionalString)

        Dim lngCount As Integer = dbStmp.GetRecordCount
        Dim lngIStart As Integer
        lngIStart = Me.GetStartRecord(fldPrice)
        lngJ = lngIStart

        Dim fldPerf As Field = Nothing

        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(fieldname) AndAlso Not CalculateFields.Item(fieldname) Is Nothing Then
            fldPerf = Me.CalculateFields.Item(fieldname)
            If lngCount <> fldPerf.Items.Count Then fldPerf.Items.Add(CStr(Technical.NULL_VALUE))
            lngJ = lngCount - 1
        Else
            fldPerf = New Field(fieldname, lngCount)
        End If
        dbStmp.SetPosition(lngJ)
        Dim dblValue As Double

        ' Every record, including the one recomputed in partial mode, is measured against this
        ' price at the start record.
        Dim fldFirst As Double = fldPrice.GetValue(lngIStart)
        ' This seeds fldNum with the latest non-null price before the first computed record, so a
        ' null price at that record carries the last known price forward. In full mode lngJ equals
        ' lngIStart, the range is empty and fldNum keeps its Decimal default of 0.
        For lngK As Integer = lngJ - 1 To lngIStart Step -1
            If fldPrice.GetValue(lngK) <> Technical.NULL_VALUE Then
                fldNum = fldPrice.GetValue(lngK)
                Exit For
            End If
        Next


        For lngJ = lngJ To lngCount - 1
            ' A NULL_VALUE price keeps the last known price in fldNum instead of producing a null
            ' result.
            If fldPrice.GetValue(dbStmp.GetPosition) <> Technical.NULL_VALUE Then
                fldNum = fldPrice.GetValue(dbStmp.GetPosition)
            End If
            ' Example: first price 50 and current price 55 give (55 - 50) / 50 x 100 = 10. A base
            ' of 0 or NULL_VALUE makes the record NULL_VALUE rather than dividing.
            If fldNum <> Technical.NULL_VALUE AndAlso fldFirst <> 0 AndAlso fldFirst <> Technical.NULL_VALUE Then
                dblValue = (CDbl(fldNum) - fldFirst) / fldFirst * 100
            Else
                dblValue = Technical.NULL_VALUE
            End If
            fldPerf.SetValue(dbStmp.GetPosition, dblValue)

            If Not Me.IsNotNullResult Then
                If dblValue <> Technical.NULL_VALUE Then
                    Me.IsNotNullResult = True
                End If
            End If

            ' MoveNext keeps dbStmp.GetPosition in step with lngJ, since reads and writes above
            ' index by the cursor position rather than by lngJ.
            dbStmp.MoveNext()
        Next lngJ

        If Not Result Is Nothing Then Result.Dispose()
        Dim rs As New Recordset
        rs.AddField(fldPerf)

        If Me.CalculateFields.ContainsKey(fldPerf.Fieldname) Then
            Me.CalculateFields.Item(fldPerf.Fieldname) = fldPerf
        Else
            Me.CalculateFields.Add(fldPerf.Fieldname, fldPerf)
        End If

        Result = rs
        Exit Sub
ErrorHandler:
        Err.Raise(1105, "Index.Performance.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
