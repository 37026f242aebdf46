' Defines two oscillator indicators that read the shared Database and publish one result field
' each through Result. TechnicalACC runs a momentum indicator over the source field, runs a second
' one over that output, and copies the second series into its result. TechnicalAC builds a
' median-price series from High and Low and subtracts two simple moving averages of it. It then
' subtracts a moving average of that difference from the difference. Both classes keep child
' indicators in CalculateTechnicals and result fields in CalculateFields, so a later call in
' PartialRecords mode can reuse them and recompute only the newest record.
Imports System.Drawing

Public Class TechnicalACC
    Inherits Technical

    Public Const ACC_STRING As String = "ACC"

    ''' <summary>
    ''' Sets up two periods, Periods1 for the first momentum pass and Periods2 for the second, plus
    ''' one thin line series named ACC that is not placed on the default panel.
    ''' </summary>
    Public Sub New()
        Me.Name = "Accerelation"
        Me.Symbol = TechnicalACC.ACC_STRING
        Me.Group = Technical.GroupTypes.Oscillator
        Me.Source = Technical.SourceTypes.Close


        Dim objParam As Parameter
        objParam = New Parameter("Periods1", 10, 65500, 1, 1)
        Parameters.Add(objParam)
        objParam = New Parameter("Periods2", 10, 65500, 1, 1)
        Parameters.Add(objParam)

        Dim tmpLs As LineSerie
        tmpLs = New LineSerie(TechnicalACC.ACC_STRING, Color.BurlyWood)
        LineSeries.Add(tmpLs)
        LineSize = Technical.LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "No detail."
        Me.UsingPRSTFEX = True
    End Sub

    ''' <summary>
    ''' Chains two TechnicalMOM children, and the second child's values become this indicator's
    ''' result. In full mode both children are built fresh and stored under MOM1 and MOM2. In
    ''' PartialRecords mode, cached entries are reused and only the last record is rewritten.
    ''' </summary>
    Public Overrides Sub Calculate()
        Dim tmpRs As New Recordset
        Dim SThisResultFieldName As String
        ' Without FieldResult the result field is named ACC, and the same name is used below to
        ' look up fields inside the children's results.
        If Me.FieldResult Is Nothing Then
            SThisResultFieldName = TechnicalACC.ACC_STRING
        Else
            SThisResultFieldName = Me.FieldResult.Fieldname
        End If

        Dim objDb As Database = Db
        Dim fSource As Field
        Dim iSource As Technical
        Dim iSource2 As Technical
        Dim close As Double, open As Double
        Dim p1, p2 As Single
        p1 = Parameters(0).Value
        p2 = Parameters(1).Value
        fSource = Me.FieldSource
        Dim iCount As Integer = objDb.GetRecordCount

        LineSeries(0).DisplayName = String.Format(".{0} {1}", TechnicalACC.ACC_STRING, getOptionalString())

        ' A cached child keeps the period it was given when created, because this branch sets only
        ' mode, Db and source; a changed p1 takes effect only through the Else branch.
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("MOM1") Then
            iSource = Me.CalculateTechnicals("MOM1")
            iSource.CalculateMode = Technical.CalculationModes.PartialRecords
            iSource.Db = Me.Db
            iSource.CustomFieldSource = fSource
            iSource.Calculate()

        Else
            ' This branch covers full mode, and partial mode with no cached child: a new momentum
            ' indicator is calculated and stored under MOM1, replacing any earlier entry.
            iSource = New TechnicalMOM
            iSource.Db = objDb
            iSource.CustomFieldSource = fSource
            iSource.Parameters(0).Value = p1
            iSource.Calculate()
            If Me.CalculateTechnicals.ContainsKey("MOM1") Then
                Me.CalculateTechnicals("MOM1") = iSource
            Else
                Me.CalculateTechnicals.Add("MOM1", iSource)
            End If

        End If

        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("MOM2") Then
            iSource2 = Me.CalculateTechnicals("MOM2")
            iSource2.CalculateMode = Technical.CalculationModes.PartialRecords
            iSource2.Db = Me.Db
            ' The second pass reads the first child's output field that carries this indicator's
            ' result name, so MOM1 must already be calculated here.
            iSource2.CustomFieldSource = iSource.Result.GetField(SThisResultFieldName)
            iSource2.Calculate()
        Else

            iSource2 = New TechnicalMOM
            iSource2.Db = objDb
            iSource2.CustomFieldSource = iSource.Result.GetField(SThisResultFieldName)
            iSource2.Parameters(0).Value = p2
            iSource2.Calculate()
            If Me.CalculateTechnicals.ContainsKey("MOM2") Then
                Me.CalculateTechnicals("MOM2") = iSource2
            Else
                Me.CalculateTechnicals.Add("MOM2", iSource2)
            End If

        End If
        ' In full mode the loop starts after both momentum periods, so earlier records stay as New
        ' Field created them; with p1 = 10 and p2 = 10 it starts at index 20.
        Dim iStartIndex As Integer = CInt(p1 + p2)
        Dim resultfield As Field = Nothing
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords Then
            If Me.CalculateFields.ContainsKey(SThisResultFieldName) AndAlso Not Me.CalculateFields(SThisResultFieldName) Is Nothing Then
                resultfield = Me.CalculateFields(SThisResultFieldName)
                ' The new slot starts as a copy of the previous value, and the loop then
                ' overwrites index iCount - 1. The append happens only when the record
                ' count grew, as in the other indicators.
                If iCount <> resultfield.Items.Count Then
                    resultfield.Items.Add(resultfield.Items(resultfield.Items.Count - 1))
                End If
                iStartIndex = iCount - 1
            Else
                ' Partial mode with no cached field gets a full-length field while iStartIndex
                ' stays at p1 + p2, so the whole range is filled as in full mode.
                resultfield = New Field(SThisResultFieldName, iCount)
            End If
        Else
            resultfield = New Field(SThisResultFieldName, iCount)
        End If
        close = 0
        open = 0
        Dim close2 As Double = 0
        Dim i As Integer
        ' Each result value is the second child's output at the same index.
        For i = iStartIndex To iCount - 1

            close2 = Convert.ToDouble(iSource2.Result.GetValue(SThisResultFieldName, i))

            close = close2

            resultfield.SetValue(i, close)
        Next

        ' The old Result recordset is disposed before being replaced, while resultfield stays
        ' referenced in CalculateFields for the next partial call.
        If Not Me.Result Is Nothing Then Me.Result.Dispose()
        Dim rsResult As New Recordset
        rsResult.AddField(resultfield)
        If Me.CalculateFields.ContainsKey(resultfield.Fieldname) Then
            Me.CalculateFields(resultfield.Fieldname) = resultfield
        Else
            Me.CalculateFields.Add(resultfield.Fieldname, resultfield)
        End If
        Me.Result = rsResult

        iSource.Dispose()
        iSource2.Dispose()
    End Sub
End Class

''' <summary>
''' Uses three periods: SMA1 (default 5) and SMA2 (default 34) average the median price, and SMAAC
''' (default 5) averages their difference. Only the AC_Line series is drawn, as a histogram with
''' up/down coloring set to DISPLAY_COLOR_BY_ZERO.
''' </summary>
Public Class TechnicalAC
    Inherits Technical

    Public Const AO_SMA_STRING As String = "AO_SMA"
    Public Const AO_STRING As String = "AO"
    Public Const AC_STRING As String = "AC_Line"

    Public Sub New()
        Me.Name = "Accelerator/Decelerator Oscillator"
        Me.Symbol = "AC"
        Me.Group = Technical.GroupTypes.Oscillator

        Dim objParam As Parameter
        objParam = New Parameter("SMA1", 5, 65500, 1, 1)
        Parameters.Add(objParam)
        objParam = New Parameter("SMA2", 34, 65500, 1, 1)
        Parameters.Add(objParam)
        objParam = New Parameter("SMAAC", 5, 65500, 1, 1)
        Parameters.Add(objParam)

        Dim tmpLs As LineSerie
        tmpLs = New LineSerie(TechnicalAC.AC_STRING, Color.Yellow)
        tmpLs.DisplayType = LineSerie.LineSerieTypes.Histogram
        LineSeries.Add(tmpLs)

        LineSize = Technical.LineSizes.Medium
        CreateOnDefaultPanel = False
        Description = "The Acceleration-Deceleration Oscillator plots the difference between the Awesome Oscillator and a Moving Average of the Awesome Oscillator."

        SupportDisplayUpDownColor = True
        EnabledDisplayUpDownColor = True
        DisplayUpDownType = "DISPLAY_COLOR_BY_ZERO"
        UsingPRSTFEX = True
    End Sub

    ''' <summary>
    ''' Builds three fields in order, each feeding the next: median price, SMA1 average minus SMA2
    ''' average, and that difference minus its SMAAC average. Only the last field goes into Result,
    ''' and the first two are kept in CalculateFields for partial calls.
    ''' </summary>
    Public Overrides Sub Calculate()
        ' Any error in the body jumps to ErrHandler, which raises error 1105 with a fixed message
        ' instead of the original error text.
        On Error GoTo ErrHandler
        Dim sThisResultField As String
        ' With no FieldResult, the median-price field is named AO_SMA and the difference field AO;
        ' otherwise they are named after FieldResult and FieldResult followed by _AO.
        If Me.FieldResult Is Nothing Then
            sThisResultField = TechnicalAC.AO_SMA_STRING
        Else
            sThisResultField = Me.FieldResult.Fieldname
        End If
        Dim sThisResultField_AO As String
        If Me.FieldResult Is Nothing Then
            sThisResultField_AO = TechnicalAC.AO_STRING
        Else
            sThisResultField_AO = Me.FieldResult.Fieldname & "_" & TechnicalAC.AO_STRING
        End If

        Dim objDb As Database = Db
        Dim fHigh As Field = Rs.GetField("High")
        Dim fLow As Field = Rs.GetField("Low")
        Dim dbSMA1 As Single = Parameters(0).Value
        Dim dbSMA2 As Single = Parameters(1).Value
        Dim dbSMAAC As Single = Parameters(2).Value

        LineSeries(0).DisplayName = String.Format(".{0} {1}", TechnicalAC.AC_STRING, getOptionalString())

        Dim iCount As Integer = objDb.GetRecordCount
        ' In full mode the loops start at SMA1 - 1, which is 4 by default, so lower indices keep
        ' whatever New Field put there.
        Dim iStartIndex As Integer = CInt(dbSMA1 - 1)

        Dim resultfield_AO As Field = Nothing
        ' In PartialRecords mode each of the three fields is taken from the cache if present. It
        ' gets one NULL_VALUE slot when the record count changed, and iStartIndex moves to the
        ' last record.
        If CalculateMode = Technical.CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(sThisResultField) AndAlso CalculateFields(sThisResultField) IsNot Nothing Then
            resultfield_AO = CalculateFields(sThisResultField)
            If iCount <> resultfield_AO.Items.Count Then
                resultfield_AO.Items.Add(Technical.NULL_VALUE)
            End If
            iStartIndex = iCount - 1
        Else
            resultfield_AO = New Field(sThisResultField, iCount)
        End If

        Dim resultFiled_SMA_AO As Field = Nothing
        If CalculateMode = Technical.CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(sThisResultField_AO) AndAlso CalculateFields(sThisResultField_AO) IsNot Nothing Then
            resultFiled_SMA_AO = CalculateFields(sThisResultField_AO)
            If iCount <> resultFiled_SMA_AO.Items.Count Then
                resultFiled_SMA_AO.Items.Add(Technical.NULL_VALUE)
            End If
            iStartIndex = iCount - 1
        Else
            resultFiled_SMA_AO = New Field(sThisResultField_AO, iCount)
        End If

        Dim resultFiled_AC As Field = Nothing
        If CalculateMode = Technical.CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(TechnicalAC.AC_STRING) AndAlso CalculateFields(TechnicalAC.AC_STRING) IsNot Nothing Then
            resultFiled_AC = CalculateFields(TechnicalAC.AC_STRING)
            If iCount <> resultFiled_AC.Items.Count Then
                resultFiled_AC.Items.Add(Technical.NULL_VALUE)
            End If
            iStartIndex = iCount - 1
        Else
            resultFiled_AC = New Field(TechnicalAC.AC_STRING, iCount)
        End If

        Dim i As Integer
        Dim dbTempValue As Double
        'Tinh AO
        For i = iStartIndex To iCount - 1
            ' For example, High 12 and Low 10 give 11.
            dbTempValue = (CDbl(fHigh.Items(i)) + CDbl(fLow.Items(i))) / 2
            ' IsNotNullResult becomes true at the first non-null value and is never reset here.
            If Not Me.IsNotNullResult AndAlso dbTempValue <> Technical.NULL_VALUE Then Me.IsNotNullResult = True
            resultfield_AO.SetValue(i, dbTempValue)
        Next

        'Tinh SMA5 cua AO
        Dim iSMA5 As Technical
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("SMA5") Then
            iSMA5 = Me.CalculateTechnicals("SMA5")
            iSMA5.CalculateMode = Technical.CalculationModes.PartialRecords
        Else
            iSMA5 = New TechnicalSMAV
        End If

        ' Db, source and period are set on every call, so a cached child also picks up a changed
        ' SMA1.
        With iSMA5
            .Db = objDb
            .CustomFieldSource = resultfield_AO
            .Parameters(0).Value = dbSMA1
            .Calculate()
        End With
        If Me.CalculateTechnicals.ContainsKey("SMA5") Then
            Me.CalculateTechnicals("SMA5") = iSMA5
        Else
            Me.CalculateTechnicals.Add("SMA5", iSMA5)
        End If

        'Tinh SMA34 cua AO
        Dim iSMA34 As Technical
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("SMA34") Then
            iSMA34 = Me.CalculateTechnicals("SMA34")
            iSMA34.CalculateMode = Technical.CalculationModes.PartialRecords
        Else
            iSMA34 = New TechnicalSMAV
        End If

        With iSMA34
            .Db = objDb
            .CustomFieldSource = resultfield_AO
            .Parameters(0).Value = dbSMA2
            .Calculate()
        End With
        If Me.CalculateTechnicals.ContainsKey("SMA34") Then
            Me.CalculateTechnicals("SMA34") = iSMA34
        Else
            Me.CalculateTechnicals.Add("SMA34", iSMA34)
        End If
        'Tinh Dulieu AO
        For i = iStartIndex To iCount - 1
            dbTempValue = Technical.NULL_VALUE
            ' The difference stays NULL_VALUE unless both averages exist at i; averages of 11.2
            ' and 10.7 give 0.5. The averages are read from fields named SMA5 and SMA34 whatever
            ' periods were set.
            If iSMA5.Result.GetField("SMA5").Items(i) <> Technical.NULL_VALUE AndAlso iSMA34.Result.GetField("SMA34").Items(i) <> Technical.NULL_VALUE Then
                dbTempValue = CDbl(iSMA5.Result.GetField("SMA5").Items(i)) - CDbl(iSMA34.Result.GetField("SMA34").Items(i))
            End If

            If Not Me.IsNotNullResult AndAlso dbTempValue <> Technical.NULL_VALUE Then Me.IsNotNullResult = True
            resultFiled_SMA_AO.SetValue(i, dbTempValue)
        Next

        'Tinh SMA cua AO
        Dim iSMAAO As Technical
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("SMA5AC") Then
            iSMAAO = Me.CalculateTechnicals("SMA5AC")
            iSMAAO.CalculateMode = Technical.CalculationModes.PartialRecords
        Else
            iSMAAO = New TechnicalSMAV
        End If

        ' This average runs over the difference field filled just above, so it must come after
        ' that loop.
        With iSMAAO
            .Db = objDb
            .CustomFieldSource = resultFiled_SMA_AO
            .Parameters(0).Value = dbSMAAC
            .Calculate()
        End With
        If Me.CalculateTechnicals.ContainsKey("SMA5AC") Then
            Me.CalculateTechnicals("SMA5AC") = iSMAAO
        Else
            Me.CalculateTechnicals.Add("SMA5AC", iSMAAO)
        End If
        'Tinh AC
        For i = iStartIndex To iCount - 1
            dbTempValue = Technical.NULL_VALUE
            ' With a difference of 0.5 and an average of 0.3, AC is 0.2; if either value is
            ' missing, AC is NULL_VALUE.
            If iSMAAO.Result.GetField("SMA5AC").Items(i) <> Technical.NULL_VALUE AndAlso resultFiled_SMA_AO.GetValue(i) <> Technical.NULL_VALUE Then
                dbTempValue = resultFiled_SMA_AO.GetValue(i) - CDbl(iSMAAO.Result.GetField("SMA5AC").Items(i))
            End If

            If Not Me.IsNotNullResult AndAlso dbTempValue <> Technical.NULL_VALUE Then Me.IsNotNullResult = True
            resultFiled_AC.SetValue(i, dbTempValue)
        Next

        If Not Me.Result Is Nothing Then Me.Result.Dispose()
        Dim rsResult As New Recordset
        ' Only the AC field is exposed in Result, while the two intermediate fields are stored so
        ' a later partial call can extend them.
        rsResult.AddField(resultFiled_AC)
        If Me.CalculateFields.ContainsKey(resultFiled_SMA_AO.Fieldname) Then
            Me.CalculateFields(resultFiled_SMA_AO.Fieldname) = resultFiled_SMA_AO
        Else
            Me.CalculateFields.Add(resultFiled_SMA_AO.Fieldname, resultFiled_SMA_AO)
        End If
        If Me.CalculateFields.ContainsKey(resultFiled_AC.Fieldname) Then
            Me.CalculateFields(resultFiled_AC.Fieldname) = resultFiled_AC
        Else
            Me.CalculateFields.Add(resultFiled_AC.Fieldname, resultFiled_AC)
        End If
        If Me.CalculateFields.ContainsKey(resultfield_AO.Fieldname) Then
            Me.CalculateFields(resultfield_AO.Fieldname) = resultfield_AO
        Else
            Me.CalculateFields.Add(resultfield_AO.Fieldname, resultfield_AO)
        End If
        Me.Result = rsResult
        Exit Sub
ErrHandler:
        Err.Raise(1105, "General.QSTICK_SMA.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
