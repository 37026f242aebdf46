' Computes a linearly weighted moving average of the source field. At each record from the first
' full window on, the newest value gets weight Periods and each older value a weight one lower,
' and the sum is divided by the weight total. The result is returned as a one-field Recordset in
' Result, and the cursor is left on the first record.
Imports TorneRel.Libraries.Database.DataCaching

Public Class TechnicalWMAV
    Inherits Technical

#Region "Constants"
    Public Const WMAV_STRING As String = "WMAV"
#End Region

    Public Sub New()
        Dim p As Parameter
        Dim line As LineSerie

        Me.Name = "Weighted Moving Average"
        Me.Symbol = WMAV_STRING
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
        line = New LineSerie(WMAV_STRING, System.Drawing.Color.AliceBlue)
        Me.LineSeries.Add(line)

        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = True


        Me.Description = "The Simple Moving Average is simply an average of values over a specified period of time."
    End Sub

    Public Overrides Sub Calculate()
        Dim Db As Database, i, counter, paso As Integer, WMA As Double, _
            resultField As New Field, totalW As Double, Output As Recordset
        Output = New Recordset
        ' Parameters

        Dim Periods As Single = Me.Parameters(0).Value
        Dim Shifts As Single = Me.Parameters(1).Value
        Dim fld As Field = Me.FieldSource
        Dim StartRecord As Integer = GetStartRecord(fld)
        Dim ResName As String


        ' An empty FieldNameResult names the output field WMAV.
        If FieldNameResult.Length = 0 Then
            ResName = WMAV_STRING
        Else
            ResName = FieldNameResult
        End If
        On Error GoTo ErrorHandler

        'Initialize temp field

        Db = Me.Db

        Db.MoveLast()
        counter = Db.getRecordCount

        resultField.initialize(counter, ResName)

        ' Get Avg Periods

        For i = 1 To Periods
            totalW = totalW + i
        Next

        ' This is the first record whose window of Periods values reaches back to StartRecord.
        paso = StartRecord + Periods - 1
        Db.setPosition(paso)

        For counter = paso To Db.getRecordCount
            WMA = 0
            ' With Periods 3 and values 10, 11, 12 (oldest to newest): 3*12 + 2*11 + 1*10 = 68,
            ' and 68/6 is about 11.33.
            For i = Periods To 1 Step -1
                WMA = WMA + (i * fld.getValue(Db.getPosition))
                If Db.getPosition > 1 Then Db.MovePrevious()
            Next
            ' The inner loop stepped back Periods times, so adding Periods returns the cursor to
            ' the record the window ended on, provided no step was stopped at record 1.
            Db.setPosition(Db.getPosition + Periods)
            WMA = WMA / totalW
            If (Db.getPosition >= 1) And (Db.getPosition <= Db.getRecordCount) Then resultField.setValue(Db.getPosition, WMA)

            ' The cursor is not advanced past the last record.
            If Db.getPosition < Db.getRecordCount Then Db.MoveNext()
        Next

        Db.MoveFirst()
        Output.addField(resultField)

        Me.Result = Output
        Exit Sub

ErrorHandler:
        ' Errors after On Error become error 1105 with a generic message.
        Err.Raise(1105, "MovingAverage.WeightedMovingAverage.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
