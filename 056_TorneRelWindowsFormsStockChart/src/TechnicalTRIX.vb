' Computes TRIX. The configured source field is smoothed by three chained exponential moving
' averages, and the one-bar percentage change of the third average becomes the output. Calculate
' reuses one TechnicalEMAV instance and feeds each pass's result field into the next pass. It then
' walks the shared Db cursor to fill a new Field, which it wraps in a Recordset and assigns to
' Result. The Periods parameter sets the length of all three averages.
#Region " Imports "
Imports TorneRel.Libraries.Database
Imports TorneRel.Libraries.Database.DataCaching
#End Region

''' <summary>
''' TRIX Class
''' </summary>
Public Class TechnicalTRIX
    Inherits Technical

    Public Const TRIX_STRING As String = "TRIX"

#Region " Constructors "
    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()

        Name = TRIX_STRING
        Symbol = TRIX_STRING
        Group = GroupTypes.Oscillator
        Source = SourceTypes.Close

        Dim P As New Parameter("Periods", 4, 65500, 1, 1)
        Parameters.Add(P)

        Dim Ls As New LineSerie(TRIX_STRING, Color.BurlyWood)
        LineSeries.Add(Ls)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False

        Description = "TRIX is a momentum oscillator that shows " _
                 & "the rate of change of an exponentially averaged closing price."

    End Sub
#End Region

    ''' <summary>
    ''' Calculate
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Calculate()
        Dim db As Database
        Dim fieldString As Field = New Field()
        Dim Result As Field = New Field()

        ' Any runtime error below jumps to the label at the end, which raises error 1105 under
        ' this indicator's source name in place of the original error.
        On Error GoTo Err_Renamed
        Dim FieldNameResult As String
        If (Me.FieldNameResult.Length = 0) Then
            FieldNameResult = TRIX_STRING
        Else
            FieldNameResult = Me.FieldNameResult
        End If

        db = Me.Db
        Dim CustomFieldSource As Field = FieldSource
        Dim Periods As Single = Parameters(0).Value
        Dim lastRecord As Integer = db.getRecordCount()

        Dim eMaV As Technical = New TechnicalEMAV
        eMaV.Db = Me.Db
        eMaV.Parameters(0).Value = Periods
        eMaV.FieldNameResult = "EMA1"
        eMaV.CustomFieldSource = CustomFieldSource
        eMaV.Calculate()

        ' The EMA object's Result is replaced on every Calculate, so each pass's recordset is
        ' captured before the next pass changes the source field.
        Dim tmpResult As Recordset = eMaV.Result
        eMaV.FieldNameResult = "EMA2"
        eMaV.CustomFieldSource = tmpResult.getField("EMA1")
        eMaV.Calculate()
        tmpResult = eMaV.Result

        eMaV.FieldNameResult = "EMA3"
        eMaV.CustomFieldSource = tmpResult.getField("EMA2")
        eMaV.Calculate()
        tmpResult = eMaV.Result

        fieldString = tmpResult.getField("EMA3")

        Result.initialize(lastRecord, FieldNameResult)

        Dim startRecord As Integer = GetStartRecord(CustomFieldSource)
        ' Starting one past the start record ensures that the MovePrevious below lands on a record
        ' that already holds a smoothed value.
        Dim startPosition As Integer = startRecord + 1
        db.setPosition(startPosition)

        Dim i As Integer
        Dim n As Double
        For i = startPosition To lastRecord

            db.MovePrevious()
            n = fieldString.getValue(db.getPosition()) 'YP
            db.MoveNext()

            ' A zero previous value is skipped to avoid dividing by zero, so that position is
            ' never set here. Example: previous 50 and current 51 give (51 - 50) / 50 * 100 = 2.
            If n <> 0.0 Then
                n = (fieldString.getValue(db.getPosition()) - n) _
                        / n * 100.0
                Result.setValue(db.getPosition(), n)
            End If
            db.MoveNext()
        Next

        db.MoveFirst()

        Dim AddResult As Recordset = New Recordset
        AddResult.addField(Result)
        Me.Result = AddResult

        Exit Sub

Err_Renamed:
        Err.Raise(1105, "Oscillator.TRIX.UnexpectedError", "An unexpected error has occured")

    End Sub

End Class
