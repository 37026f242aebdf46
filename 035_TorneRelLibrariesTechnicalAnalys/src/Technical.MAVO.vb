' Computes an oscillator as, for each record, the Periods1 moving average of Close minus the
' Periods2 moving average. Calculate builds or reuses two moving-average technicals, cached in
' CalculateTechnicals under "SMA1" and "SMA2". It subtracts their "SMA" columns index by index
' into one output field. That field is cached in CalculateFields and wrapped in a new Recordset
' assigned to Result. In partial mode, when that state is cached, only the last index is
' recomputed, so a full calculation must run first to fill the caches.
#Region "Documents History"
#End Region

''' <summary>
''' Represents The Moving Average Oscilator
''' </summary>
''' <remarks></remarks>
Public Class TechnicalMAVO
    Inherits Technical
    ''' <summary>
    ''' Serves as the symbol, the default output field name and the line series name.
    ''' </summary>
    Public Const MAVO_STRING As String = "MAVO"

    ''' <summary>
    ''' Create MAVO on define
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Plots moving average over Periods1 minus moving average over Periods2 of Close, using
        ' MAType, which is Simple by default.
        Me.Name = "Moving Average Oscillator"
        Me.Symbol = MAVO_STRING

        Me.Group = GroupTypes.Oscillator

        Dim p As Parameter
        Dim ls As LineSerie

        ' Calculate reads the parameters by position: index 0 is Periods1 and index 1 is Periods2.
        ' Keep this order.
        p = New Parameter("Periods1", 14, 65500, 1, 1)
        Me.Parameters.Add(p)
        p = New Parameter("Periods2", 28, 65500, 1, 1)
        Me.Parameters.Add(p)

        ls = New LineSerie(MAVO_STRING, Drawing.Color.GreenYellow)
        Me.LineSeries.Add(ls)

        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.Description = "The Moving Average Oscillator indicator plots the difference between two moving averages of different lengths or types. The difference of two moving averages with different sensitivities to market action provides an indication of the development of a change in the market environment, such as the emergence of a new trend or a trend reversal."
        Me.UsingPRSTFEX = True
        Me.SupportDisplayUpDownColor = True
        Me.EnabledDisplayUpDownColor = True
        Me.DisplayUpDownType = "DISPLAY_COLOR_BY_VALUE"
        Me.MAType = MATypes.Simple
        exceptUsing = False
    End Sub


    Public Overrides Sub Calculate()

        Dim iPeriods1 As Single
        Dim iPeriods2 As Single
        Dim iStart As Integer
        Dim i As Integer
        Dim fldMAVO As Field
        Dim tn1, tn2 As Technical
        Dim iEnd As Integer, n As Integer
        Dim rsMA1 As Recordset
        Dim rsMA2 As Recordset
        Dim v1 As Single
        Dim v2 As Single
        Dim dbase As Database
        Dim rsResult As Recordset
        Dim diff As Double
        Dim fldValue As Field
        Dim MAVOName As String

        ' The chosen name is used both for the output field and as its key in CalculateFields, so
        ' partial runs find the field only under the same name.
        If FieldResult Is Nothing Then
            MAVOName = MAVO_STRING
        Else
            MAVOName = Me.FieldResult.Fieldname
        End If

        dbase = Me.Db
        iPeriods1 = Me.Parameters(0).Value
        iPeriods2 = Me.Parameters(1).Value

        v1 = 0.0
        v2 = 0.0

        Me.LineSeries(0).DisplayName = String.Format(".{0}({1},{2}) {3}", MAVO_STRING, iPeriods1, iPeriods2, Me.getOptionalString())
        On Error GoTo LEH
        ' A nonzero LastSignalPrice makes n count one slot beyond the stored records, and iEnd
        ' below then includes that slot.
        If Me.LastSignalPrice <> 0 Then
            n = dbase.GetRecordCount() + 1
        Else
            n = dbase.GetRecordCount()
        End If

        fldValue = Me.GetFieldSource(SourceTypes.Close)

        ' A cached average is reused only in partial mode. It is pointed at the current Db and
        ' Close field and recalculated in place. In any other case a new average is built and
        ' stored under "SMA1", replacing any earlier one.
        If CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("SMA1") Then
            tn1 = Me.CalculateTechnicals("SMA1")
            tn1.CalculateMode = CalculationModes.PartialRecords
            tn1.Db = Db

            If Me.SupportRealtimePortalCalculation Then
                tn1.EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
            End If
            tn1.CustomFieldSource = fldValue
            tn1.Calculate()
        Else
            ' Unlike the MACD indicators, the current CalculateMode and LastSignalPrice are passed
            ' to the moving average.
            tn1 = Technical.GetMovingTechnical(Me.MAType, Me.Db, fldValue, iPeriods1, 0.65, New Field("SMA"), Me.LastSignalPrice, Me.CalculateMode, Me.SupportRealtimePortalCalculation, EnabledRealtimePortalCalculation, v1)
            If CalculateTechnicals.ContainsKey("SMA1") Then
                CalculateTechnicals("SMA1") = tn1
            Else
                CalculateTechnicals.Add("SMA1", tn1)
            End If
        End If

        ' Both averages are built with a field named "SMA", so their recordsets are read by that
        ' name below.
        rsMA1 = tn1.Result


        ' Same reuse rule as for "SMA1", applied to the Periods2 average.
        If CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("SMA2") Then
            tn2 = Me.CalculateTechnicals("SMA2")
            tn2.CalculateMode = CalculationModes.PartialRecords
            tn2.Db = Db
            If Me.SupportRealtimePortalCalculation Then
                tn2.EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
            End If
            tn2.CustomFieldSource = fldValue
            tn2.Calculate()
        Else
            tn2 = Technical.GetMovingTechnical(Me.MAType, Me.Db, fldValue, iPeriods2, 0.65, New Field("SMA"), Me.LastSignalPrice, Me.CalculateMode, Me.SupportRealtimePortalCalculation, EnabledRealtimePortalCalculation, v2)
            If CalculateTechnicals.ContainsKey("SMA2") Then
                CalculateTechnicals("SMA2") = tn2
            Else
                CalculateTechnicals.Add("SMA2", tn2)
            End If
        End If

        rsMA2 = tn2.Result


        ' With realtime portal calculation, the loop starts at index 1 instead of after the
        ' warm-up.
        If EnabledRealtimePortalCalculation Then
            iStart = 1
        Else
            ' Warm-up start is the longer period minus one, 27 with the defaults (14, 28).
            If iPeriods1 > iPeriods2 Then
                iStart = iPeriods1 - 1
            Else
                iStart = iPeriods2 - 1
            End If

        End If

        dbase.SetPosition(iStart)

        iEnd = n - 1

        ' In partial mode the loop covers only iEnd.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(MAVOName) Then
            fldMAVO = CalculateFields(MAVOName)

            ' When the record count grew since the cached field was built, one NULL_VALUE slot is
            ' appended so that SetValue at iEnd has room. For example, a field with 100 items and
            ' n of 101 gains item 101. Only one slot is added per call.
            If n <> fldMAVO.Items.Count Then
                fldMAVO.Items.Add(Technical.NULL_VALUE)
            End If

            iStart = iEnd

        Else
            ' A full run starts from a fresh field of n slots. Indices below iStart are not
            ' written by the loop.
            fldMAVO = New Field(MAVOName, n)
        End If

        For i = iStart To iEnd
            If i = iEnd Then diff = 0
            ' If either average is NULL_VALUE the result is NULL_VALUE. Otherwise it is MA1 minus
            ' MA2, for example 10.5 - 10.2 = 0.3.
            If rsMA2.GetValue("SMA", i) <> Technical.NULL_VALUE AndAlso rsMA1.GetValue("SMA", i) <> Technical.NULL_VALUE Then

                diff = rsMA1.GetValue("SMA", i) - rsMA2.GetValue("SMA", i)
            Else
                diff = Technical.NULL_VALUE
            End If


            ' Latches True on the first non-null value and is not reset here.
            If Not Me.IsNotNullResult AndAlso diff <> Technical.NULL_VALUE Then
                Me.IsNotNullResult = True
            End If

            fldMAVO.SetValue(i, diff)
        Next i

        ' The previous result recordset is released before it is replaced.
        If Not Result Is Nothing Then Result.Dispose()
        rsResult = New Recordset
        rsResult.AddField(fldMAVO)

        UpdateFiledInfo(fldMAVO)

        ' Caching the field lets a later partial call extend it rather than rebuild it.
        If CalculateFields.ContainsKey(MAVOName) Then
            CalculateFields(MAVOName) = fldMAVO
        Else
            CalculateFields.Add(MAVOName, fldMAVO)
        End If

        rsMA1.Dispose()

        ' Result becomes the new recordset holding only the oscillator field.
        Me.Result = rsResult

        Exit Sub

LEH:
        ' Any runtime error is replaced by error 1105 without the original details.
        Err.Raise(1105, "Oscillator.PPO.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
