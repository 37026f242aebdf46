' Computes Bollinger Band Width, which is (upper band − lower band) / middle band, over a price
' source. Calculate first gets a moving average and a TechnicalSTD child and caches them in
' CalculateTechnicals under "Moving" and "STD". It then builds the upper and lower bands as the
' average plus and minus the deviation value, and divides their spread by the average. The band,
' average and width fields are stored in CalculateFields, so a later partial-records pass can add
' one entry and recompute only the newest record. Only the width field is returned in Result.
Imports System.Math

Public Class TechnicalBBW
    Inherits Technical

    ''' <summary>
    ''' Serves as the symbol, the line-series name, the result field name and a CalculateFields key,
    ''' so changing it renames all four at once.
    ''' </summary>
    Private Const BBW_STRING As String = "BBW"

    Public Sub New()
        MyBase.New()
        Name = "Bollinger Band Width"
        Symbol = BBW_STRING
        Group = GroupTypes.Band
        MAType = MATypes.Simple
        Source = SourceTypes.Close
        Dim p As Parameter
        Dim ls As LineSerie
        ' Calculate reads Parameters(0) as the period count and Parameters(1) as the multiplier
        ' passed to TechnicalSTD, so the order of these Add calls matters.
        p = New Parameter("Periods", 20, 65500, 1, 1) : Parameters.Add(p)
        p = New Parameter("Standard Deviations", 2, 100, 0.01, 0.01) : Parameters.Add(p)
        ls = New LineSerie(BBW_STRING, System.Drawing.ColorTranslator.FromHtml("#FFFF00")) : LineSeries.Add(ls)

        LineSize = LineSizes.Medium
        ' These flags keep the indicator off the default and active panels and allow, but do not
        ' require, overlay use.
        CreateOnDefaultPanel = False
        CreateOnActivePanel = False
        SupportOverlays = True
        isOverlaysOnly = False
        Description = "Bollinger BandWidth is an indicator derived from Bollinger Bands. (Upper Band - Lower Band)/Middle Band"
        UsingPRSTFEX = True
        exceptUsing = False
    End Sub

    Public Overrides Sub Calculate()
        'Parameters
        Dim Periods As Single = Parameters(0).Value, Sd As Single = Parameters(1).Value

        ' STR_AVG, STR_TOP and STR_BOTTOM name the internal average and band fields; together with
        ' BBW they are the CalculateFields keys reused from one pass to the next.
        Dim indBBW As String = BBW_STRING, indMA As String = "STR_AVG", indTop As String = "STR_TOP", _
        indBottom As String = "STR_BOTTOM"
        LineSeries(0).DisplayName = String.Format(".{0} {1}", indBBW, getOptionalString())

        'get the basic infromation
        Dim rCount As Integer = Db.GetRecordCount(), Db_Fld As Field = FieldSource, TopField As Field = Nothing, _
        BottomField As Field = Nothing, MAField As Field = Nothing, BBWField As Field = Nothing
        'save the Value of the MA
        Dim MAValue As Double
        'if disalbed, then stop
        If Disabled = False Then
            ' In partial mode with a cached average, the existing child is pointed at the current
            ' database and source and recalculated; otherwise a new moving average of MAType over
            ' Periods is built and cached under "Moving" for the next pass.
            Dim BollTech As Technical = Nothing
            'can this be partial calculated ?
            If CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("Moving") = True Then
                BollTech = CalculateTechnicals("Moving")
                BollTech.CalculateMode = CalculationModes.PartialRecords
                BollTech.Db = Db
                BollTech.CustomFieldSource = Db_Fld
                BollTech.Calculate()
            Else
                'get the ma technical type
                BollTech = GetMovingTechnical(CType(MAType, MovingAverageType), Db, _
                Db_Fld, Periods, 0.65, New Field(indMA), 0, CalculateMode, False, False, 0)
                If Me.CalculateTechnicals.ContainsKey("Moving") = True Then
                    Me.CalculateTechnicals("Moving") = BollTech
                Else
                    Me.CalculateTechnicals.Add("Moving", BollTech)
                End If
            End If
            Dim BollRes As Recordset = BollTech.Result
            'and get the Starting Point
            Dim BollStartPos As Integer = Periods - 1
            'Move the Database to the Starting Position
            Db.SetPosition(BollStartPos)
            MAValue = 0

            ' MaFld is found by the STR_AVG name given to the Field handed to GetMovingTechnical
            ' when the child was first built.
            Dim count As Integer = 0, MaFld As Field = BollRes.GetField(indMA)
            IsNotNullResult = False

            ' The deviation child is reused from the cache when present, but its database, source,
            ' average type, period, multiplier and mode are reassigned on every call, so it
            ' follows this indicator's current settings.
            Dim x As Technical
            If Me.CalculateTechnicals.ContainsKey("STD") = True Then
                x = Me.CalculateTechnicals("STD")
            Else
                x = New TechnicalSTD
            End If
            With x
                .Db = Db
                .CustomFieldSource = Db_Fld
                .MAType = MAType
                .Parameters(0).Value = Periods
                .Parameters(1).Value = Sd
                .CalculateMode = CalculateMode
                .Calculate()
            End With
            If Me.CalculateTechnicals.ContainsKey("STD") = True Then
                Me.CalculateTechnicals("STD") = x
            Else
                Me.CalculateTechnicals.Add("STD", x)
            End If

            'Get the standard deviation field
            Dim StdField As Field = x.Result.Fields(0)
            'from where we will start
            If CalculateMode = CalculationModes.AllRecords Then
                'based on the type, from where to get the position
                BollStartPos = GetStartRecord(MaFld)
            Else
                ' Partial mode recalculates only the last record, index rCount - 1.
                BollStartPos = rCount - 1
            End If

            'create the fields
            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(indTop) = True Then
                ' A cached field gets one NULL placeholder when a new record has arrived, so its
                ' length matches rCount before SetValue writes the last index; the bottom, average
                ' and width fields below follow the same pattern.
                TopField = CalculateFields(indTop)
                If rCount <> TopField.Items.Count Then
                    TopField.Items.Add(Technical.NULL_VALUE)
                End If
                BollStartPos = rCount - 1
            Else
                ' Without a usable cache the whole range is recalculated into new fields sized
                ' rCount.
                TopField = New Field(indTop, rCount)
            End If
            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(indBottom) Then
                BottomField = CalculateFields(indBottom)
                If rCount <> BottomField.Items.Count Then
                    BottomField.Items.Add(Technical.NULL_VALUE)
                End If
                BollStartPos = rCount - 1
            Else
                BottomField = New Field(indBottom, rCount)
            End If

            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(indMA) Then
                MAField = CalculateFields(indMA)
                If rCount <> MAField.Items.Count Then
                    MAField.Items.Add(Technical.NULL_VALUE)
                End If
                BollStartPos = rCount - 1
            Else
                MAField = New Field(indMA, rCount)
            End If

            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(BBW_STRING) Then
                'the bollinger bandwidth
                BBWField = CalculateFields(BBW_STRING)
                If rCount <> BBWField.Items.Count Then
                    BBWField.Items.Add(Technical.NULL_VALUE)
                End If
                BollStartPos = rCount - 1
            Else
                BBWField = New Field(BBW_STRING, rCount)
            End If

            'make calculations from the starting position
            For count = BollStartPos To rCount - 1
                MAValue = MaFld.GetValue(count)

                ' A NULL average is turned into 0, so the test below skips this record and leaves
                ' its band values unset.
                If MAValue = Technical.NULL_VALUE Then MAValue = 0
                Dim Dx As Double = StdField.GetValue(count)
                If MAValue <> 0 AndAlso MAValue <> Technical.NULL_VALUE Then
                    ' With a NULL deviation the record is marked NULL in the average field itself
                    ' and in both bands, which later makes the width NULL too.
                    If Dx = Technical.NULL_VALUE Then
                        MaFld.SetValue(count, Technical.NULL_VALUE)
                        TopField.SetValue(count, Technical.NULL_VALUE)
                        BottomField.SetValue(count, Technical.NULL_VALUE)
                    Else : TopField.SetValue(count, MAValue + Dx)
                        BottomField.SetValue(count, MAValue - Dx)
                    End If
                End If
            Next
            ' The stored average field becomes the moving-average child's own result field,
            ' including any NULLs written above, and replaces the field created or cached earlier.
            MAField = MaFld
            If BBWField Is Nothing Then BBWField = New Field(BBW_STRING, rCount)
            ' Width is (top - bottom) / average; with the example above, (104 - 96) / 100 = 0.08.
            ' NULL inputs count as 0, and a zero average gives NULL instead of a division by zero.
            For count = BollStartPos To rCount - 1
                'get the value of the ma
                Dim bwMa As Double = MaFld.GetValue(count)
                Dim bwTop As Double = TopField.GetValue(count)
                Dim bwBottom As Double = BottomField.GetValue(count)
                If bwMa = Technical.NULL_VALUE Then bwMa = 0
                If bwTop = Technical.NULL_VALUE Then bwTop = 0
                If bwBottom = Technical.NULL_VALUE Then bwBottom = 0
                If bwMa = 0 Then
                    BBWField.SetValue(count, Technical.NULL_VALUE)
                Else
                    BBWField.SetValue(count, (bwTop - bwBottom) / bwMa)
                End If
            Next
        End If
        ' The previous result is disposed before it is replaced; when the indicator is disabled,
        ' the new result stays an empty recordset.
        If Result IsNot Nothing Then Result.Dispose()
        Dim rst As New Recordset

        If Disabled = False Then
        ' Only the width goes into Result; the bands and the average are kept in CalculateFields
        ' for the next partial pass.
        rst.AddField(BBWField)
        UpdateFiledInfo(TopField)
        UpdateFiledInfo(MAField)
        UpdateFiledInfo(BottomField)
        If CalculateFields.ContainsKey(indTop) Then
            CalculateFields(indTop) = TopField
        Else : CalculateFields.Add(indTop, TopField)
        End If
        If CalculateFields.ContainsKey(indMA) Then
            CalculateFields(indMA) = MAField
        Else : CalculateFields.Add(indMA, MAField)
        End If
        If CalculateFields.ContainsKey(indBottom) Then
            CalculateFields(indBottom) = BottomField
        Else : CalculateFields.Add(indBottom, BottomField)
        End If
        If CalculateFields.ContainsKey(BBW_STRING) Then
            CalculateFields(BBW_STRING) = BBWField
        Else : CalculateFields.Add(BBW_STRING, BBWField)
        End If
        End If
        ' Returns the database cursor, moved by SetPosition earlier, to the first record.
        Db.MoveFirst()
        Result = rst
    End Sub


End Class
