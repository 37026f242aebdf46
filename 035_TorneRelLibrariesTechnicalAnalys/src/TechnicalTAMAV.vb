' Builds a triangular moving average by feeding one simple moving average into another: the first
' averages the source over time1 records, and the second averages the first one's output over
' time2 records. Both inner indicators are cached in CalculateTechnicals under MA1 and MA2. A
' partial calculation recalculates the cached ones in place, while any other call creates new ones
' and replaces the cache entries. The second average's first field, shifted if asked, becomes the
' result, and any runtime error is turned into error 1105.
Imports TorneRel.Libraries
Imports TorneRel.Libraries.Security
Imports TorneRel.Libraries.Instrument


''' <summary>
''' Determining the Triangular moving average
''' </summary>
Public Class TechnicalTAMAV : Inherits Technical

    Public Const TAMAV_STRING As String = "TAMAV"

    ''' <summary>
    ''' Calculate reads Parameters(0) as the period and Parameters(1) as the shift, so the order of
    ''' the Add calls matters.
    ''' </summary>
    Sub New()
        Name = "Triangular Moving Average"
        Symbol = TAMAV_STRING
        Group = GroupTypes.MovingAverage
        Source = SourceTypes.Close

        Dim param As Parameter
        Dim ls As LineSerie

        '  Setup Parameters

        param = New Parameter("Periods", 14, 65500, 1, 1)
        Me.Parameters.Add(param)

        param = New Parameter("Shifts", 0, 65500, -65500, 1)
        Me.Parameters.Add(param)

        ' Setup OK Parameter

        'Setup OK Lines

        ls = New LineSerie(TAMAV_STRING, System.Drawing.Color.AliceBlue)
        Me.LineSeries.Add(ls)
        Me.LineSize = LineSizes.Thin

        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = True
        Me.Description = "The Triangular Moving Average is similar to a Simple Moving Average, except that more weight is " _
                    & "given to the price in the middle of the moving average periods."
        Me.SupportOverlays = True
        Me.isOverlaysOnly = True

        Me.UsingPRSTFEX = True
        Me.exceptUsing = False
        Me.isSignal = True
    End Sub

    'Calculate the signal. Use custom Success code for error description
    Public Overrides Sub Calculate()
        On Error GoTo l_Err
        Dim db As Database = Me.Db
        Dim time1, time2 As Integer
        Dim labelMI As Integer
        Dim MA1, MA2 As Technical
        Dim rst As Field
        Dim rs As Recordset
        Dim siz As Integer
        Dim shift As Single
        Dim outputMI As Field
        Dim period As Single = Me.Parameters(0).Value
        Dim shiftValue As Single = Me.Parameters(1).Value
        Dim FieldSource As Field = Me.FieldSource
        Dim StartDate As Integer = GetStartRecord(FieldSource)

        Dim S As String
        If FieldResult Is Nothing Then
            S = TAMAV_STRING
        Else
            S = FieldResult.Fieldname
        End If

        Me.LineSeries(0).DisplayName = String.Format(".{0}({1},{2}) {3}", TAMAV_STRING, GetStringShortSource(FieldSource.Fieldname), period, _
                                                     getOptionalString())

        siz = db.GetRecordCount()

        ' Even periods split unevenly between the two averages: period 14 gives 7 for the first
        ' and 8 for the second.
        If (period Mod 2) = 0 Then
            time1 = CInt(period / 2)
            time2 = time1 + 1
        Else
            ' Halves round away from zero: period 15 gives 8 and 8, period 13 gives 7 and
            ' 7, and period 1 gives 1.
            time1 = Math.Round(period / 2, MidpointRounding.AwayFromZero)
            time2 = time1
        End If

        ' Each inner average length is kept at least 1 before it is passed on.
        If time1 = 0 Then time1 = 1
        If time2 = 0 Then time2 = 1

        ' A partial run recalculates the cached MA1 against the current database and source,
        ' keeping the length it was built with; otherwise a new simple average of length time1 is
        ' built over the source into a field named MA1.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso _
              Me.CalculateTechnicals.ContainsKey("MA1") Then
            MA1 = Me.CalculateTechnicals("MA1")
            MA1.CalculateMode = CalculationModes.PartialRecords
            MA1.Db = Me.Db
            MA1.CustomFieldSource = FieldSource
            MA1.Calculate()
        Else
            ' MA1 gets 0 in the argument where MA2 gets LastSignalPrice, so the signal price
            ' enters only through the outer average.
            MA1 = Technical.GetMovingTechnical(MovingAverageType.Simple, db, FieldSource, time1, 0.65, _
                                                New Field("MA1"), 0, Me.CalculateMode, False, False, 0)

            If Me.CalculateTechnicals.ContainsKey("MA1") Then
                Me.CalculateTechnicals("MA1") = MA1
            Else
                Me.CalculateTechnicals.Add("MA1", MA1)
            End If

        End If
        ' The second average takes its input from the first field of MA1's result, so MA1 must be
        ' calculated before MA2.
        rst = MA1.Result.Fields(0)

        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso _
              Me.CalculateTechnicals.ContainsKey("MA2") Then
            MA2 = Me.CalculateTechnicals("MA2")
            MA2.CalculateMode = CalculationModes.PartialRecords
            MA2.Db = Me.Db
            MA2.CustomFieldSource = rst
            MA2.Calculate()
        Else

            ' The outer average writes into a field named S, so the result carries that name.
            MA2 = Technical.GetMovingTechnical(MovingAverageType.Simple, db, rst, time2, 0.65, _
                                               New Field(S), Me.LastSignalPrice, Me.CalculateMode, False, False, 0)
            If Me.CalculateTechnicals.ContainsKey("MA2") Then
                Me.CalculateTechnicals("MA2") = MA2
            Else
                Me.CalculateTechnicals.Add("MA2", MA2)
            End If
        End If

        rst = MA2.Result.Fields(0)

        outputMI = rst
        If shiftValue <> 0 Then
            ReplaceShift(outputMI, shiftValue)
        End If
        ' The old result is disposed but not cleared here; it is replaced a few lines below.
        If Not Me.Result Is Nothing Then
            Me.Result.Dispose()
        End If
        rs = New Recordset()
        rs.AddField(outputMI)
        UpdateFiledInfo(outputMI)
        Me.Result = rs
        Exit Sub
' Any runtime error above jumps here and is replaced by error 1105, so the original error's
' details are not passed on to the caller.
l_Err:
        Err.Raise(1105, "MovingAverage.TriangularMovingAverage.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class
