' Computes an exponential moving average of the source field over the records of Db and returns it
' as a one-field Recordset in Result. The constructor registers the Periods and Shifts parameters
' and one line series. Calculate walks the cursor forward from the record given by GetStartRecord,
' seeds the average with the first value and blends each later value into the running average. At
' the end it returns the cursor to the first record.
Imports TorneRel.Libraries.Database.DataCaching

Public Class TechnicalEMAV
    Inherits Technical

#Region "Constants"
    Private Const EMAV_STRING As String = "EMAV"
#End Region

    Public Sub New()
        Dim p As Parameter
        Dim line As LineSerie

        Me.Name = "Exponential Moving Average"
        Me.Symbol = EMAV_STRING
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
        line = New LineSerie(EMAV_STRING, System.Drawing.Color.AliceBlue)
        Me.LineSeries.Add(line)

        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = True

        Me.Description = "An Exponential Moving Average is similar to a Simple Moving Average. An EMA is calculated by applying a small percentage of the current value to the previous value. An EMA applies more weight to recent values."
    End Sub

    Public Overrides Sub Calculate()
        Dim Db As Database
        Dim EMA, THRESH As Double, ResultFld As New Field
        Dim Periods As Single, Count As Integer, i As Integer, Output As Recordset
        Output = New Recordset
        Db = Me.Db
        Dim CurrencyPrev As Double

        ' Dim Field
        Dim fld As Field = Me.FieldSource


        ' Parameters
        Periods = Me.Parameters(0).Value
        Dim Shifts As Single = Me.Parameters(1).Value

        Dim StartRecord As Integer
        Dim ResName As String


        ' An empty FieldNameResult makes the output field take the symbol EMAV as its name.
        If FieldNameResult.Length = 0 Then
            ResName = EMAV_STRING
        Else
            ResName = FieldNameResult
        End If
        On Error GoTo ErrorHandler

        ' Loop variables
        Dim Paso As Integer
        Dim PrevEMA As Double

        Count = Db.getRecordCount
        ' Create Field
        ResultFld.initialize(Count, ResName)


        ' Get Exp. THRESH
        THRESH = 2 / (Periods + 1)
        StartRecord = GetStartRecord(fld)
        Paso = StartRecord
        Db.setPosition(Paso)

        ' The cursor starts on Paso and steps once per pass, so Db.getPosition equals i
        ' throughout; i is compared with Paso only to find the first pass.
        For i = Paso To Count

            If i = Paso Then
                ' The first record has no earlier average, so its own value seeds the EMA.
                EMA = fld.getValue(Db.getPosition)
            Else
                CurrencyPrev = fld.getValue(Db.getPosition)
                ' With THRESH 0.133, a previous EMA of 10 and a new value of 13, the result is
                ' 13*0.133 + 10*0.867, about 10.4.
                EMA = CurrencyPrev * THRESH + PrevEMA * (1 - THRESH)
            End If

            ' Writes are kept inside 1..Count, the size ResultFld was initialized with.
            If (Db.getPosition >= 1) And (Db.getPosition <= Count) Then
                ResultFld.setValue(Db.getPosition, EMA)
            End If
            PrevEMA = EMA
            Db.MoveNext()

        Next


        ' Calculate has moved the cursor of Db, so it is put back on the first record before the
        ' result is published.
        Db.MoveFirst()

        Output.addField(ResultFld)

        Me.Result = Output
        Exit Sub

ErrorHandler:
        ' Errors raised after On Error are reported as error 1105 with a generic message in place
        ' of the original one.
        Err.Raise(1105, "MovingAverage.ExponentialMovingAverage.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
