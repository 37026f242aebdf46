' Computes a modified moving average of the source field and returns it as a one-field Recordset
' in Result. Calculate seeds with the plain average of the Periods records that follow the start
' record. It then moves each later value a fraction 1/Periods of the way from the previous average
' toward the new value. Records before the seed position are not written, and the cursor is left
' on the first record at the end.
Imports TorneRel.Libraries.Database.DataCaching

Public Class TechnicalMMAV
    Inherits Technical

#Region "Constants"
    Public Const MMAV_STRING As String = "MMAV"
#End Region

    Public Sub New()
        Dim p As Parameter
        Dim line As LineSerie

        Me.Name = "Modified Moving Average"
        Me.Symbol = MMAV_STRING
        Me.Group = Technical.GroupTypes.MovingAverage
        Me.Source = SourceTypes.Close

        'Setup parameters
        ' Periods
        p = New Parameter("Periods", 14, 65500, 1, 1)
        Me.Parameters.Add(p)
        ' Shifts
        p = New Parameter("Shifts", 0, 65500, -65500, 1)
        Me.Parameters.Add(p)
        '  MA 
        line = New LineSerie(MMAV_STRING, System.Drawing.Color.AliceBlue)
        Me.LineSeries.Add(line)

        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = True

        Me.Description = "No detail."
    End Sub

    Public Overrides Sub Calculate()
        Dim Db As Database
        Dim SimpleMA, ExpTHRESH As Double, ResultFld As New Field
        Dim Periods As Single, i As Integer, count As Integer, Output As Recordset
        Output = New Recordset

        On Error GoTo ErrorHandler

        Dim MA As Single
        Dim fld As Field
        Dim StartRecord, EndRecord As Integer, ResName As String

        ' Without a FieldNameResult the output field is named MMAV.
        If FieldNameResult.Length = 0 Then
            ResName = MMAV_STRING
        Else
            ResName = FieldNameResult
        End If
        Db = Me.Db
        fld = Me.FieldSource

        ' Parameters
        Periods = Me.Parameters(0).Value
        MA = Me.Parameters(1).Value

        'Initialize temp field
        count = Db.getRecordCount
        ResultFld.initialize(count, ResName)

        StartRecord = GetStartRecord(fld)
        EndRecord = StartRecord + Periods - 1

        ' Variables de Control de Bucle

        Dim Paso As Integer

        ' Variables de Calculo
        Dim j As Integer
        Dim PrevMoveAvg, MoveAvg As Double, CurrValue As Double

        ' Get Exp. Threshold
        ExpTHRESH = 1 / Periods


        ' The first output sits Periods records after StartRecord, on the last record of the seed
        ' window.
        Paso = StartRecord + Periods
        Db.setPosition(Paso)
        Db.setPosition(Paso)

        For i = Paso To count
            If i = Paso Then
                SimpleMA = 0
                ' The seed sums StartRecord+1 through StartRecord+Periods; with StartRecord 1 and
                ' Periods 3 it averages records 2, 3 and 4 and writes the mean at record 4.
                For j = StartRecord + 1 To StartRecord + Periods
                    Db.setPosition(j)
                    SimpleMA = SimpleMA + fld.getValue(Db.getPosition)
                Next
                MoveAvg = SimpleMA / Periods
                ' The seed loop ends on record Paso; setting it again keeps the cursor equal to i
                ' for the write and MoveNext below.
                Db.setPosition(Paso)
            Else
                CurrValue = fld.getValue(Db.getPosition)
                ' A previous average of 10, a value of 13 and Periods 3 give 10 + (13 - 10)/3 =
                ' 11.
                MoveAvg = PrevMoveAvg + ExpTHRESH * (CurrValue - PrevMoveAvg)
            End If

            ' Writes stay inside 1..count, the range ResultFld was sized for.
            If (Db.getPosition >= 1) And (Db.getPosition <= count) Then
                ResultFld.setValue(Db.getPosition, MoveAvg)
            End If

            PrevMoveAvg = MoveAvg
            Db.MoveNext()
        Next

        ' Leaves the cursor of Db on the first record.
        Db.MoveFirst()

        Output.addField(ResultFld)

        Me.Result = Output
        Exit Sub

ErrorHandler:
        ' Runtime errors after On Error surface as error 1105 with a generic message.
        Err.Raise(1105, "MovingAverage.ModifiedMovingAverage.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
