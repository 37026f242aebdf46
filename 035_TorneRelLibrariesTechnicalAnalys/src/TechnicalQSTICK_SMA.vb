' Computes, for each record, the simple moving average of Close minus the simple moving average of
' Open over the Periods parameter, and publishes the series as a one-field recordset. Calculate
' runs two TechnicalSMAV sub-calculations and caches them in CalculateTechnicals under SMAClose
' and SMAOpen. It then subtracts their results record by record. The output field is stored in
' CalculateFields under its name, so a partial-records run can extend it by one record and
' recompute only that record.
Imports DrawingColor = System.Drawing.Color

Public Class TechnicalQSTICK_SMA
    Inherits Technical

    Public Const QSTICK_SMA_STRING As String = "QSTICK_SMA"

    Public Sub New()
        Me.Name = "QSTICK SMA"
        Me.Symbol = QSTICK_SMA_STRING
        Me.Group = Technical.GroupTypes.General
        ' Periods is the single parameter. It feeds both sub-averages and sets the first record
        ' written in a full run.
        Dim aParameter As Parameter = New Parameter("Periods", 14, 65500, 1, 1)
        Me.Parameters.Add(aParameter)
        Dim aLineSerie As LineSerie = New LineSerie(QSTICK_SMA_STRING, DrawingColor.BurlyWood)
        Me.LineSeries.Add(aLineSerie)
        Me.LineSize = Technical.LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.Description = "A technical indicator developed by Tushar Chande to numerically identify trends in candlestick charting. It is calculated by taking an 'n' period moving average of the difference between the open and closing prices. A Qstick value greater than zero means that the majority of the last 'n' days have been up, indicating that buying pressure has been increasing."
        Me.UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        ' Any runtime error in the method jumps to ErrHandler and surfaces as error 1105 with a
        ' generic message.
        On Error GoTo ErrHandler

        Dim db As Database
        Dim aFieldSource As Field
        Dim aField As Field
        Dim aAvPeriods As Single

        Dim i, aLength, aStartRecord As Integer
        Dim aNewRs As Recordset
        Dim sFName As String
        Dim aSMACloseTechnical As Technical
        Dim aSMAOpenTechnical As Technical
        Dim aDiff As Double

        ' -----------------------------------------------------
        ' Load Function-wide Variables From Base Technical:
        If Me.FieldResult Is Nothing Then
            ' Without an explicit result field the symbol is used as the output name, which is
            ' also the key in CalculateFields.
            sFName = QSTICK_SMA_STRING
        Else
            sFName = Me.FieldResult.Fieldname
        End If

        db = Me.Db
        aFieldSource = Me.FieldSource
        aAvPeriods = Me.Parameters.Item(0).Value

        Me.LineSeries.Item(0).DisplayName = String.Format(".{0} {1}", QSTICK_SMA_STRING, Me.getOptionalString)

        ' -----------------------------------------------------
        ' Retrieve auxiliary sub-results:

        aLength = CInt(db.GetRecordCount())

        aSMACloseTechnical = Nothing

        ' In partial-records mode with the tested key cached, the stored close average is reused
        ' and set to partial recalculation. Otherwise a new TechnicalSMAV is created and computed.
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("SMABuy") Then
            aSMACloseTechnical = Me.CalculateTechnicals.Item("SMAClose")
            aSMACloseTechnical.CalculateMode = CalculationModes.PartialRecords
        Else
            aSMACloseTechnical = New TechnicalSMAV
        End If

        With aSMACloseTechnical
            .Db = db
            ' The close average always reads the raw Close field, not FieldSource, so the Source
            ' setting does not change it.
            .CustomFieldSource = Me.Rs.GetField("Close")
            .Parameters.Item(0).Value = Me.Parameters.Item(0).Value
            .Calculate()
        End With

        ' The sub-technical is cached so the next partial run can reuse the same instance.
        If Me.CalculateTechnicals.ContainsKey("SMAClose") Then
            Me.CalculateTechnicals.Item("SMAClose") = aSMACloseTechnical
        Else
            Me.CalculateTechnicals.Add("SMAClose", aSMACloseTechnical)
        End If

        aSMAOpenTechnical = Nothing

        ' The same reuse rule is applied to the open average.
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("EMASell") Then
            aSMAOpenTechnical = Me.CalculateTechnicals.Item("SMAOpen")
            aSMAOpenTechnical.CalculateMode = CalculationModes.PartialRecords
        Else
            aSMAOpenTechnical = New TechnicalSMAV
        End If

        With aSMAOpenTechnical
            .Db = db
            .CustomFieldSource = Me.Rs.GetField("Open")
            .Parameters.Item(0).Value = Me.Parameters.Item(0).Value
            .Calculate()
        End With

        If Me.CalculateTechnicals.ContainsKey("SMAOpen") Then
            Me.CalculateTechnicals.Item("SMAOpen") = aSMAOpenTechnical
        Else
            Me.CalculateTechnicals.Add("SMAOpen", aSMAOpenTechnical)
        End If

        ' Full runs begin at Periods minus one; for example, Periods 14 gives record 13, the first
        ' record with a full window.
        aStartRecord = CInt(aAvPeriods - 1)

        aField = Nothing

        ' -----------------------------------------------------
        ' Check if it has to expand existing results:
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(sFName) AndAlso Me.CalculateFields.Item(sFName) IsNot Nothing Then
            aField = Me.CalculateFields.Item(sFName)

            ' When the recordset has grown by one record relative to the cached field, one
            ' NULL_VALUE placeholder is appended and only the last record is recalculated.
            If aLength <> aField.Items.Count Then
                aField.Items.Add(CStr(Technical.NULL_VALUE))
            End If

            aStartRecord = aLength - 1
        Else
            aField = New Field(sFName, aLength)
        End If

        For i = aStartRecord To aLength - 1
            ' For example, an average close of 52.3 and an average open of 52.8 give -0.5, a
            ' negative value when opens average higher than closes.
            aDiff = CDbl(aSMACloseTechnical.Result.GetValue("SMAClose", i) - aSMAOpenTechnical.Result.GetValue("SMAOpen", i))
            ' IsNotNullResult only moves from False to True here, on the first non-null
            ' difference.
            If (Not Me.IsNotNullResult AndAlso aDiff <> Technical.NULL_VALUE) Then
                Me.IsNotNullResult = True
            End If
            aField.SetValue(i, aDiff)
        Next i

        ' The previous result recordset is disposed before the new one replaces it.
        If Me.Result IsNot Nothing Then
            Me.Result.Dispose()
        End If

        aNewRs = New Recordset
        aNewRs.AddField(aField)

        ' Calculations will be stored in the Technical object
        If Me.CalculateFields.ContainsKey(aField.Fieldname) Then
            Me.CalculateFields.Item(aField.Fieldname) = aField
        Else
            Me.CalculateFields.Add(aField.Fieldname, aField)
        End If

        Me.Result = aNewRs

        Exit Sub
ErrHandler:
        Err.Raise(1105, "General.QSTICK_SMA.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class
