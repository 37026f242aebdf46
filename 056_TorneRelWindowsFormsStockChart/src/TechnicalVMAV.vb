' Computes a variable moving average whose smoothing follows the CMO field from TechnicalCMO. Each
' step moves |CMO|/100 of the way from the previous average to the current value. Calculate seeds
' the average with a plain mean of Periods records from the start record and starts writing at
' StartRecord + Periods. It removes the CMO field before returning the Recordset in Result and
' leaves the cursor of Db on the first record.
Imports TorneRel.Libraries.Database.DataCaching

Public Class TechnicalVMAV
    Inherits Technical

#Region "Constants"
    Public Const VMAV_STRING As String = "VMAV"
#End Region

    Public Sub New()
        Dim p As Parameter
        Dim line As LineSerie

        Me.Name = "Variable Moving Average"
        Me.Symbol = VMAV_STRING
        Me.Group = Technical.GroupTypes.MovingAverage
        Me.Source = SourceTypes.Close

        'Setup parameters
        ' Periods
        p = New Parameter("Periods", 14, 65500, 1, 1)
        Me.Parameters.Add(p)
        ' Shifts
        p = New Parameter("Shifts", 0, 65500, 1, 1)
        Me.Parameters.Add(p)
        '  MA 
        line = New LineSerie(VMAV_STRING, System.Drawing.Color.AliceBlue)
        Me.LineSeries.Add(line)

        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = True

        Me.Description = "A Variable Moving Average is an exponential moving average that adjusts to volatility."
    End Sub

    Public Overrides Sub Calculate()
        Dim Db As Database, Indicator As TechnicalCMO
        Dim cmod, AvgClose As Double, CalcPrice As Double, counter As Integer, _
            StartRecord, EndRecord, count As Integer, ResName As String
        Dim Periods As Single, Shifts As Single, Paso As Integer, Output As Recordset
        Output = New Recordset
        Dim totalw As Double, VMA As Double, resultField As New Field

        Dim fld As Field
        Dim nombreCMO As String = "CMO"
        Db = Me.Db

        If FieldNameResult.Length = 0 Then
            ResName = VMAV_STRING
        Else
            ResName = FieldNameResult
        End If
        On Error GoTo ErrorHandler

        fld = Me.FieldSource

        Periods = Me.Parameters(0).Value
        Shifts = Me.Parameters(1).Value

        count = Db.getRecordCount
        ' Create Field
        resultField.initialize(count, ResName)

        If Output.isValidField(nombreCMO) Then
            Output.removeField(nombreCMO)
        End If

        ' The helper's CMO uses a fixed 9 as its first parameter, whatever this indicator's
        ' Periods is, and reads the same source field.
        Indicator = New TechnicalCMO
        Indicator.Db = Db
        Indicator.CustomFieldSource = fld
        Indicator.Parameters(0).Value = 9
        Indicator.Calculate()
        ' Output becomes the helper's Recordset, and the loop below reads the field named CMO from
        ' it.
        Output = Indicator.Result
        Indicator = Nothing

        ' Get Avg Periods
        StartRecord = GetStartRecord(fld)
        ' With StartRecord 1 and Periods 14, the first written record is 15, right after the seed
        ' window of records 1..14.
        EndRecord = CInt(StartRecord + Periods)

        Paso = EndRecord

        Db.setPosition(Paso)

        ' The seed average is taken over the Periods records starting at StartRecord.
        For counter = StartRecord To CInt(StartRecord + Periods - 1)
            ' Values are read by record number rather than through the cursor, so the cursor stays
            ' on Paso.
            totalw = totalw + fld.getValue(counter)

        Next

        AvgClose = totalw

        AvgClose = AvgClose / Periods
        For j As Integer = Paso To count

            ' CMO is divided by 100 and only its magnitude is used as the blend weight; CMO values
            ' of -40 and +40 both give 0.4.
            cmod = Output.getValue(nombreCMO, Db.getPosition) / 100
            CalcPrice = fld.getValue(Db.getPosition)
            ' With weight 0.4, a price of 50 and a previous average of 45: 0.4*50 + 0.6*45 = 47.
            VMA = System.Math.Abs(cmod) * CalcPrice + (1 - (System.Math.Abs(cmod))) * AvgClose

            If (Db.getPosition >= 1) And (Db.getPosition <= count) Then resultField.setValue(Db.getPosition, VMA)
            ' The new value becomes the previous average for the next record.
            AvgClose = VMA

            Db.MoveNext()
        Next

        Db.MoveFirst()
        Output.addField(resultField)
        ' Drops the helper's CMO field so Result carries the VMAV field in its place.
        Output.removeField(nombreCMO)
        Me.Result = Output
        Exit Sub

ErrorHandler:
        ' Errors after On Error become error 1105 with a generic message.
        Err.Raise(1105, "MovingAverage.VariableMovingAverage.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
