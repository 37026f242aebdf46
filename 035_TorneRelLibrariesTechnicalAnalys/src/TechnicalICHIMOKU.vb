' Computes the five Ichimoku lines from the high, low and close fields of Db and returns them
' together as one Recordset. Calculate first runs six highest-high and lowest-low sub-technicals
' over the three period parameters. It then averages each high/low pair into the Tenkan and Kijun
' lines, derives the two Senkou lines shifted forward by the second period, and derives the Chikou
' line shifted back by it. Sub-technicals are kept in CalculateTechnicals and output fields in
' CalculateFields under fixed keys, so a later partial calculation can reuse them and fill only
' the newest record.
Imports System.Drawing

''' <summary>
''' Band indicator configured for overlays only. Calculate addresses the five series registered in
''' the constructor by index, so they must stay in the order Tenkan, Kijun, Senkou A, Senkou B,
''' Chikou.
''' </summary>
Public Class TechnicalICHIMOKU
    Inherits Technical
    ''' <summary>
    ''' Series names, also used as the output field names and as the CalculateFields keys for cached
    ''' results.
    ''' </summary>
    Private Const BB_TENKAN_STRING As String = "Tenkan"
    Private Const BB_KIJUN_STRING As String = "Kijun"
    Private Const BB_SENKOU_A_STRING As String = "SenkouA"
    Private Const BB_SENKOU_B_STRING As String = "SenkouB"
    Private Const BB_CHIKOU_STRING As String = "Chikou"

    Public Sub New()
        Name = "Ichimoku Kinko Hyo"
        Symbol = "ICHIMOKU"
        Group = GroupTypes.Band
        Dim p As Parameter
        Dim ls As LineSerie

        ' The three periods default to 9, 26 and 52 and are read back in Calculate by position as
        ' P, P1 and P2. Reordering these adds changes which window feeds which line.
        p = New Parameter("Periods 1", 9, 65500, 1, 1)
        Parameters.Add(p)
        p = New Parameter("Periods 2", 26, 65500, 1, 1)
        Parameters.Add(p)
        p = New Parameter("Periods 3", 52, 65500, 1, 1)
        Parameters.Add(p)

        ls = New LineSerie(BB_TENKAN_STRING, ColorTranslator.FromHtml("#FF0000"))
        LineSeries.Add(ls)
        ls = New LineSerie(BB_KIJUN_STRING, ColorTranslator.FromHtml("#3366FF"))
        LineSeries.Add(ls)
        ' Both Senkou series use the Cloud display type.
        ls = New LineSerie(BB_SENKOU_A_STRING, ColorTranslator.FromHtml("#008000"))
        ls.DisplayType = LineSerie.LineSerieTypes.Cloud
        LineSeries.Add(ls)
        ls = New LineSerie(BB_SENKOU_B_STRING, ColorTranslator.FromHtml("#970000"))
        ls.DisplayType = LineSerie.LineSerieTypes.Cloud
        LineSeries.Add(ls)
        ls = New LineSerie(BB_CHIKOU_STRING, ColorTranslator.FromHtml("#00FF00"))
        LineSeries.Add(ls)
        LineSize = LineSizes.Thin

        CreateOnDefaultPanel = True
        CreateOnActivePanel = True
        SupportOverlays = True
        isOverlaysOnly = True
        Description = "Ichimoku Kinko Hyo Japanese."

        UsingPRSTFEX = True
        exceptUsing = False
    End Sub


    ''' <summary>
    ''' High/low windows come from TechnicalHHV and TechnicalLLV results, read through their "HHV"
    ''' and "LLV" fields at the same record index as the output.
    ''' </summary>
    Public Overrides Sub Calculate()
        Dim res As Recordset

        Dim P As Single
        Dim P1 As Single
        Dim P2 As Single
        ' Periods are held as Single; VB rounds them where they are assigned to Integer loop
        ' bounds below.
        P = Parameters(0).Value
        P1 = Parameters(1).Value
        P2 = Parameters(2).Value

        Dim i, iRecord As Integer
        Dim BB_TENKAN_STRING_STR As String
        Dim BB_KIJUN_STRING_STR As String
        Dim BB_SENKOU_A_STRING_STR As String
        Dim BB_SENKOU_B_STRING_STR As String
        Dim BB_CHIKOU_STRING_STR As String
        Dim Num, numA, numB As Double

        BB_TENKAN_STRING_STR = BB_TENKAN_STRING
        BB_KIJUN_STRING_STR = BB_KIJUN_STRING
        BB_SENKOU_A_STRING_STR = BB_SENKOU_A_STRING
        BB_SENKOU_B_STRING_STR = BB_SENKOU_B_STRING
        BB_CHIKOU_STRING_STR = BB_CHIKOU_STRING

        ' Display names take a leading dot plus whatever getOptionalString returns.
        LineSeries(0).DisplayName = String.Format(".{0} {1}", BB_TENKAN_STRING_STR, getOptionalString())
        LineSeries(1).DisplayName = String.Format(".{0} {1}", BB_KIJUN_STRING_STR, getOptionalString())
        LineSeries(2).DisplayName = String.Format(".{0} {1}", BB_SENKOU_A_STRING, getOptionalString())
        LineSeries(3).DisplayName = String.Format(".{0} {1}", BB_SENKOU_B_STRING, getOptionalString())
        LineSeries(4).DisplayName = String.Format(".{0} {1}", BB_CHIKOU_STRING, getOptionalString())

        Dim nRecord As Integer = Db.GetRecordCount
        ' Mode is set to full recalculation here, before every PartialRecords test below reads it.
        CalculateMode = CalculationModes.AllRecords

        Dim RsHigh As Database = Db
        Dim FHigh As Field = GetFieldSource(SourceTypes.High)
        Dim FLow As Field = GetFieldSource(SourceTypes.Low)
        Dim FSource As Field = GetFieldSource(SourceTypes.Close)

        If Not Disabled Then
            Dim FBBTENKAN As Field
            Dim FBBKIJUN As Field
            Dim FBBSAN As Field
            Dim FBBSBN As Field
            Dim FBBCHIKOUN As Field

            Dim technicalHHV1 As Technical = Nothing
            Dim fHHV1 As Field = Nothing
            ' In partial mode the cached HHV over P is reused and recalculated with the current Db
            ' and window. Otherwise a new TechnicalHHV is built, calculated in full and stored
            ' under "HHV", replacing any earlier entry.
            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("HHV") Then
                technicalHHV1 = CalculateTechnicals("HHV")
                With technicalHHV1
                    .Db = Db
                    .CustomFieldSource = FHigh
                    .Parameters(0).Value = P
                    .CalculateMode = CalculationModes.PartialRecords
                    .Calculate()
                End With
            Else
                technicalHHV1 = New TechnicalHHV
                With technicalHHV1
                    .Db = Db
                    .CustomFieldSource = FHigh
                    .Parameters(0).Value = P
                    .Calculate()
                End With
                If CalculateTechnicals.ContainsKey("HHV") Then
                    CalculateTechnicals("HHV") = technicalHHV1
                Else
                    CalculateTechnicals.Add("HHV", technicalHHV1)
                End If
            End If
            fHHV1 = technicalHHV1.Result.GetField("HHV")
            Dim technicalLLV1 As Technical = Nothing
            Dim fLLV1 As Field = Nothing
            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("LLV") Then
                technicalLLV1 = CalculateTechnicals("LLV")
                With technicalLLV1
                    .Db = Db
                    .CustomFieldSource = FLow
                    .Parameters(0).Value = P
                    .CalculateMode = CalculationModes.PartialRecords
                    .Calculate()
                End With
            Else
                technicalLLV1 = New TechnicalLLV
                With technicalLLV1
                    .Db = Db
                    .CustomFieldSource = FLow
                    .Parameters(0).Value = P
                    .Calculate()
                End With
                If CalculateTechnicals.ContainsKey("LLV") Then
                    CalculateTechnicals("LLV") = technicalLLV1
                Else
                    CalculateTechnicals.Add("LLV", technicalLLV1)
                End If
            End If
            fLLV1 = technicalLLV1.Result.GetField("LLV")

            Dim technicalHHV2 As Technical = Nothing
            Dim fHHV26 As Field = Nothing
            ' Cache keys "HHV26", "LLV26", "HHV52" and "LLV52" are fixed strings; the windows
            ' actually used are P1 and P2, whatever values those parameters hold.
            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("HHV26") Then
                technicalHHV2 = CalculateTechnicals("HHV26")
                With technicalHHV2
                    .Db = Db
                    .CustomFieldSource = FHigh
                    .Parameters(0).Value = P1
                    .CalculateMode = CalculationModes.PartialRecords
                    .Calculate()
                End With
            Else
                technicalHHV2 = New TechnicalHHV
                With technicalHHV2
                    .Db = Db
                    .CustomFieldSource = FHigh
                    .Parameters(0).Value = P1
                    .Calculate()
                End With
                If CalculateTechnicals.ContainsKey("HHV26") Then
                    CalculateTechnicals("HHV26") = technicalHHV2
                Else
                    CalculateTechnicals.Add("HHV26", technicalHHV2)
                End If
            End If
            fHHV26 = technicalHHV2.Result.GetField("HHV")
            Dim technicalLLV2 As Technical = Nothing
            Dim fLLV26 As Field = Nothing
            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("LLV26") Then
                technicalLLV2 = CalculateTechnicals("LLV26")
                With technicalLLV2
                    .Db = Db
                    .CustomFieldSource = FLow
                    .Parameters(0).Value = P1
                    .CalculateMode = CalculationModes.PartialRecords
                    .Calculate()
                End With
            Else
                technicalLLV2 = New TechnicalLLV
                With technicalLLV2
                    .Db = Db
                    .CustomFieldSource = FLow
                    .Parameters(0).Value = P1
                    .Calculate()
                End With
                If CalculateTechnicals.ContainsKey("LLV26") Then
                    CalculateTechnicals("LLV26") = technicalLLV2
                Else
                    CalculateTechnicals.Add("LLV26", technicalLLV2)
                End If
            End If
            fLLV26 = technicalLLV2.Result.GetField("LLV")
            Dim technicalHHV3 As Technical = Nothing
            Dim fHHV52 As Field = Nothing
            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("HHV52") Then
                technicalHHV3 = CalculateTechnicals("HHV52")
                With technicalHHV3
                    .Db = Db
                    .CustomFieldSource = FHigh
                    .Parameters(0).Value = P2
                    .CalculateMode = CalculationModes.PartialRecords
                    .Calculate()
                End With
            Else
                technicalHHV3 = New TechnicalHHV
                With technicalHHV3
                    .Db = Db
                    .CustomFieldSource = FHigh
                    .Parameters(0).Value = P2
                    .Calculate()
                End With
                If CalculateTechnicals.ContainsKey("HHV52") Then
                    CalculateTechnicals("HHV52") = technicalHHV3
                Else
                    CalculateTechnicals.Add("HHV52", technicalHHV3)
                End If
            End If
            fHHV52 = technicalHHV3.Result.GetField("HHV")
            Dim technicalLLV3 As Technical = Nothing
            Dim fLLV52 As Field = Nothing
            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("LLV52") Then
                technicalLLV3 = CalculateTechnicals("LLV52")
                With technicalLLV3
                    .Db = Db
                    .CustomFieldSource = FLow
                    .Parameters(0).Value = P2
                    .CalculateMode = CalculationModes.PartialRecords
                    .Calculate()
                End With
            Else
                technicalLLV3 = New TechnicalLLV
                With technicalLLV3
                    .Db = Db
                    .CustomFieldSource = FLow
                    .Parameters(0).Value = P2
                    .Calculate()
                End With
                If CalculateTechnicals.ContainsKey("LLV52") Then
                    CalculateTechnicals("LLV52") = technicalLLV3
                Else
                    CalculateTechnicals.Add("LLV52", technicalLLV3)
                End If
            End If
            fLLV52 = technicalLLV3.Result.GetField("LLV")

            ' 転換 (9 period)
            iRecord = 1
            ' Tenkan is the midpoint of the highest high and lowest low over P records; e.g. HHV
            ' 110 and LLV 100 give (110 + 100) / 2 = 105. In partial mode the stored field is
            ' reused, a slot is appended when the record count grew, and only the last index is
            ' computed. Otherwise a new field of nRecord entries is filled from index 1.
            FBBTENKAN = Nothing
            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(BB_TENKAN_STRING_STR) AndAlso CalculateFields(BB_TENKAN_STRING_STR) IsNot Nothing Then
                FBBTENKAN = CalculateFields(BB_TENKAN_STRING_STR)
                If nRecord <> FBBTENKAN.Items.Count Then FBBTENKAN.Items.Add(Technical.NULL_VALUE)
                iRecord = nRecord - 1
            Else
                FBBTENKAN = New Field(BB_TENKAN_STRING_STR, nRecord)
            End If

            For i = iRecord To nRecord - 1
                numA = fHHV1.Items(i)
                numB = fLLV1.Items(i)
                ' IsNotNullResult is raised at the first index where both window values differ
                ' from NULL_VALUE and is not reset here.
                If Not IsNotNullResult AndAlso numA <> Technical.NULL_VALUE AndAlso numB <> Technical.NULL_VALUE Then
                    IsNotNullResult = True
                End If
                FBBTENKAN.SetValue(i, (numA + numB) / 2)
            Next i

            ' 基準線 (26 period)
            Dim iStart As Integer = 1
            ' Kijun is the same midpoint over the P1 window, read from the HHV26/LLV26 results.
            FBBKIJUN = Nothing
            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(BB_KIJUN_STRING_STR) AndAlso CalculateFields(BB_KIJUN_STRING_STR) IsNot Nothing Then
                FBBKIJUN = CalculateFields(BB_KIJUN_STRING_STR)
                If nRecord <> FBBTENKAN.Items.Count Then FBBKIJUN.Items.Add(Technical.NULL_VALUE)
                iStart = nRecord - 1
            Else
                FBBKIJUN = New Field(BB_KIJUN_STRING_STR, nRecord)
            End If

            For i = iStart To nRecord - 1
                numA = fHHV26.Items(i)
                numB = fLLV26.Items(i)
                If Not IsNotNullResult AndAlso numA <> Technical.NULL_VALUE AndAlso numB <> Technical.NULL_VALUE Then
                    IsNotNullResult = True
                End If
                FBBKIJUN.SetValue(i, (numA + numB) / 2)
            Next i


            ' 先行スパンB
            iStart = P2 - 1
            ' Senkou B is the midpoint over P2 records, written P1 positions ahead, so the new
            ' field holds nRecord + P1 entries. It starts at P2 - 1, the first index with a full
            ' P2 window. With P2 = 52, P1 = 26 and nRecord = 100, indices 51 to 99 are written to
            ' positions 77 to 125.
            FBBSBN = Nothing
            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(BB_SENKOU_B_STRING_STR) AndAlso CalculateFields(BB_SENKOU_B_STRING_STR) IsNot Nothing Then
                FBBSBN = CalculateFields(BB_SENKOU_B_STRING_STR)
                If nRecord <> FBBSBN.Items.Count Then FBBSBN.Items.Add(Technical.NULL_VALUE)
                iStart = nRecord + P1
            Else
                FBBSBN = New Field(BB_SENKOU_B_STRING_STR, nRecord + P1)
            End If

            For i = iStart To nRecord - 1
                numA = fHHV52.Items(i)
                numB = fLLV52.Items(i)
                If Not IsNotNullResult AndAlso numA <> Technical.NULL_VALUE AndAlso numB <> Technical.NULL_VALUE Then
                    IsNotNullResult = True
                End If
                FBBSBN.SetValue((i + P1), (numA + numB) / 2)
            Next i

            ' 先行スパンA
            iStart = 1
            ' Senkou A averages Tenkan and Kijun at index i and writes the result P1 positions
            ' ahead into a field of nRecord + P1 entries. It relies on both of those lines having
            ' been filled above.
            FBBSAN = Nothing
            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(BB_SENKOU_A_STRING_STR) AndAlso CalculateFields(BB_SENKOU_A_STRING_STR) IsNot Nothing Then
                FBBSAN = CalculateFields(BB_SENKOU_A_STRING_STR)
                If nRecord <> FBBSAN.Items.Count Then FBBSAN.Items.Add(Technical.NULL_VALUE)
                iStart = nRecord + P1
            Else
                FBBSAN = New Field(BB_SENKOU_A_STRING_STR, nRecord + P1)
            End If

            ' The start is reset to P1 - 1 after the branch, so this loop begins there in both
            ' modes; with P1 = 26 it reads index 25 and writes position 51.
            iStart = P1 - 1
            For i = iStart To nRecord - 1
                numA = FBBTENKAN.Items(i)
                numB = FBBKIJUN.Items(i)
                If Not IsNotNullResult AndAlso numA <> Technical.NULL_VALUE AndAlso numB <> Technical.NULL_VALUE Then
                    IsNotNullResult = True
                Else
                    FBBSAN.SetValue((i + P1), (numA + numB) / 2)
                End If
            Next i

            ' 遅行スパン
            iStart = 1
            ' Chikou is the closing price moved back P1 records, so position i holds the close of
            ' record i + P1.
            FBBCHIKOUN = Nothing
            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(BB_CHIKOU_STRING_STR) AndAlso CalculateFields(BB_CHIKOU_STRING_STR) IsNot Nothing Then
                FBBCHIKOUN = CalculateFields(BB_CHIKOU_STRING_STR)
                If nRecord <> FBBCHIKOUN.Items.Count Then FBBCHIKOUN.Items.Add(Technical.NULL_VALUE)
                iStart = nRecord - P1
            Else
                FBBCHIKOUN = New Field(BB_CHIKOU_STRING_STR, nRecord)
            End If

            iStart = 1
            ' The upper bound nRecord - P1 - 1 keeps i + P1 inside the close field. With nRecord =
            ' 100 and P1 = 26, positions 1 to 73 take closes 27 to 99, and the last P1 positions
            ' keep the field's initial values.
            For i = iStart To nRecord - P1 - 1
                Num = FSource.Items(i + P1)
                If Not IsNotNullResult AndAlso Num <> Technical.NULL_VALUE Then
                    IsNotNullResult = True
                Else
                    FBBCHIKOUN.SetValue(i, Num)
                End If
            Next i

            ' Field order in the Recordset matches the LineSeries order set in the constructor.
            res = New Recordset
            res.AddField(FBBTENKAN)
            res.AddField(FBBKIJUN)
            res.AddField(FBBSAN)
            res.AddField(FBBSBN)
            res.AddField(FBBCHIKOUN)
            UpdateFiledInfo(FBBTENKAN)
            UpdateFiledInfo(FBBKIJUN)
            UpdateFiledInfo(FBBSAN)
            UpdateFiledInfo(FBBSBN)
            UpdateFiledInfo(FBBCHIKOUN)
            ' Each output field is stored under its name so a later partial call can pick it up
            ' and extend it.
            If CalculateFields.ContainsKey(BB_TENKAN_STRING_STR) Then CalculateFields(BB_TENKAN_STRING_STR) = FBBTENKAN Else CalculateFields.Add(BB_TENKAN_STRING_STR, FBBTENKAN)
            If CalculateFields.ContainsKey(BB_KIJUN_STRING_STR) Then CalculateFields(BB_KIJUN_STRING_STR) = FBBKIJUN Else CalculateFields.Add(BB_KIJUN_STRING_STR, FBBKIJUN)
            If CalculateFields.ContainsKey(BB_SENKOU_A_STRING_STR) Then CalculateFields(BB_SENKOU_A_STRING_STR) = FBBSAN Else CalculateFields.Add(BB_SENKOU_A_STRING_STR, FBBSAN)
            If CalculateFields.ContainsKey(BB_SENKOU_B_STRING_STR) Then CalculateFields(BB_SENKOU_B_STRING_STR) = FBBSBN Else CalculateFields.Add(BB_SENKOU_B_STRING_STR, FBBSBN)
            If CalculateFields.ContainsKey(BB_CHIKOU_STRING_STR) Then CalculateFields(BB_CHIKOU_STRING_STR) = FBBCHIKOUN Else CalculateFields.Add(BB_CHIKOU_STRING_STR, FBBCHIKOUN)
            ' Result is replaced only when not Disabled; otherwise it keeps its previous value.
            Result = res

        End If

    End Sub

End Class
