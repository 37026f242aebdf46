Imports TorneRel.Libraries.Database.DataCaching

''' <summary>
''' Simple moving average computed by walking back over a window of Periods records from each
''' position.
''' </summary>
Public Class TechnicalSMAV
    Inherits Technical

#Region "Constants"
    Public Const SMAV_STRING As String = "SMAV"
#End Region

    Public Sub New()
        Dim p As Parameter
        Dim line As LineSerie

        Me.Name = "Simple Moving Average"
        Me.Symbol = SMAV_STRING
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
        line = New LineSerie(SMAV_STRING, System.Drawing.Color.AliceBlue)
        Me.LineSeries.Add(line)

        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = True


        Me.Description = "The Simple Moving Average is simply an average of values over a specified period of time."
    End Sub

    Public Overrides Sub Calculate()
        Dim Db As Database
        Dim SimpleMA, prevV As Double, CurrMA As Double, ResultFld As New Field
        Dim Periods As Single, i As Integer, count As Integer, Output As Recordset
        Dim j As Integer, sum As Double
        Output = New Recordset
        Dim MA As Single
        Dim fld As Field
        Dim StartRecord As Integer, ResName As String

        ' Any runtime error from here on is replaced by error 1105 and its detail is lost.
        On Error GoTo ErrorHandler


        If FieldNameResult.Length = 0 Then
            ResName = SMAV_STRING
        Else
            ResName = FieldNameResult
        End If
        Db = Me.Db

        ' Parameters
        Periods = Me.Parameters(0).Value
        MA = Me.Parameters(1).Value
        fld = Me.FieldSource

        'Initialize temp field
        count = Db.getRecordCount
        ResultFld.initialize(count, ResName)

        StartRecord = GetStartRecord(fld)
        ' Variables de Control de Bucle

        Dim Paso As Integer

        prevV = 0.0
        ' The first full window ends Periods - 1 records after StartRecord.
        Paso = StartRecord + Periods - 1
        Db.setPosition(Paso)

        For i = Paso To count
            sum = 0.0

            For j = 1 To Periods
                ' Values equal to NULL_VALUE add nothing to sum, but the division below still uses
                ' Periods.
                If fld.getValue(Db.getPosition) <> NULL_VALUE Then
                    prevV = fld.getValue(Db.getPosition)

                    sum = sum + fld.getValue(Db.getPosition)
                End If
                ' Once the walk reaches StartRecord the cursor stays there, so no record
                ' before the first valid one is read.
                If (Db.getPosition > StartRecord) Then
                    Db.MovePrevious()
                End If
            Next

            ' The backward walk moved the cursor, so it is reset to i before the result is stored.
            Db.setPosition(i)


            CurrMA = sum
            ' For example, Periods 3 and values 10, 11, 12 give 33 / 3 = 11.
            SimpleMA = sum / Periods

            If (Db.getPosition >= 1) And (Db.getPosition <= count) Then
                ResultFld.setValue(Db.getPosition, SimpleMA)
            End If

            Db.MoveNext()
        Next
        ' Leaves the cursor on the first record for the next caller.
        Db.MoveFirst()

        Output.addField(ResultFld)

        Me.Result = Output
        Exit Sub

ErrorHandler:
        Err.Raise(1105, "MovingAverage.SimpleMovingAverage.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
