' Computes the R-squared of a least-squares line fitted to a trailing window of Periods source
' values and returns it as a one-field Recordset in Result. Inside each window x runs 1..Periods.
' The window handling and the sums are the same as in TechnicalSLOP. The stored value is colx
' squared over D*E, so a perfectly straight window gives 1. TechnicalVIDYA runs this class and
' reads the field by the name SQAR_STRING, which matches while this class's FieldNameResult is
' empty.
Imports TorneRel.Libraries.Database.DataCaching


Public Class TechnicalSQAR
    Inherits Technical

#Region "Constants"
    Public Const SQAR_STRING As String = "SQAR"
#End Region

    Public Sub New()
        Dim p As Parameter
        Dim line As LineSerie

        Me.Name = "LinearRegression RSquared"
        Me.Symbol = SQAR_STRING
        Me.Group = Technical.GroupTypes.Linear
        Me.Source = SourceTypes.Close

        'Setup parameters
        ' Periods
        p = New Parameter("Periods", 14, 65500, 1, 1)
        Me.Parameters.Add(p)
        '  MA 
        line = New LineSerie(SQAR_STRING, System.Drawing.Color.AliceBlue)
        Me.LineSeries.Add(line)

        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False


        Me.Description = "Linear regression is a common statistical method used to forecast values using least squares fit."
    End Sub

    Public Overrides Sub Calculate()
        Dim Db As Database
        Dim fldRes As New Field, fldHelp1 As New Field, fldHelp2 As New Field, _
            fldHelp3 As New Field
        Dim D As Double, E As Double, Sum1 As Double, colx As Double, _
            Sx As Double, Sxy As Double, Syy As Double, Tmp1 As Double, _
            count As Integer, Periods As Single, X As Integer, Output As Recordset
        Dim Rsq As Double = 0.0#, Paso As Integer, i As Integer
        Output = New Recordset
        Db = Me.Db
        ' Dim Field
        Dim fld As Field = Me.FieldSource


        ' Parameters
        Periods = Me.Parameters(0).Value
        Dim StartRecord, EndRecord As Integer
        Dim ResName As String = SQAR_STRING

        ' An empty FieldNameResult keeps the output field named SQAR.
        If FieldNameResult.Length = 0 Then
            ResName = SQAR_STRING
        Else
            ResName = FieldNameResult
        End If
        On Error GoTo ErrorHandler
        ' Loop variables

        count = Db.getRecordCount
        fldRes.initialize(count, ResName)

        StartRecord = GetStartRecord(fld)
        EndRecord = StartRecord + Periods - 1
        ' Starts at StartRecord + Periods - 1, the first record with a complete window.
        Paso = EndRecord
        Db.setPosition(EndRecord)

        For i = Paso To count
            Dim tmpValue As Double
            ' cant holds Periods because count is reused as the inner index; the outer For already
            ' fixed its bound, so overwriting count does not change how many records the loop
            ' visits.
            Dim cant As Integer = Periods
            Dim Y(cant + 1) As Double

            X = i
            ' The window spans records i-Periods+1 through i.
            Db.setPosition((i) - Periods + 1)
            For count = 1 To Periods
                tmpValue = fld.getValue(Db.getPosition)
                Y(count) = tmpValue
                Db.MoveNext()
            Next
            ' The cursor is set back to X, since reading the window moved it to i+1.
            Db.setPosition(X)
            Sx = 0
            Sum1 = 0
            Sxy = 0
            Tmp1 = 0
            Syy = 0
            ' As named here, Sx sums x, Sum1 sums y, Sxy sums x squared, Tmp1 sums y squared and
            ' Syy sums x*y.
            For count = 1 To cant
                Sx = Sx + count
                Sum1 = Sum1 + Y(count)
                Sxy = Sxy + (count * count)
                Tmp1 = Tmp1 + (Y(count) * Y(count))
                Syy = Syy + (Y(count) * count)
            Next
            count = cant
            colx = Syy - (Sx * Sum1 / count)
            D = Sxy - (Sx * Sx / count)
            E = Tmp1 - (Sum1 * Sum1 / count)
            Dim Slop As Double = colx / D
            Dim Intercept As Double = (1 / count * Sum1) - Int(count / 2) * Slop
            Dim RForecast As Double = count * Slop + Intercept
            Dim denom = D * E
            ' For values 2, 4, 6: colx is 4, D is 2 and E = 56 - 48 = 8, so Rsq = 16/16 = 1. A
            ' flat window gives E = 0 and Periods 1 gives D = 0; in both cases 0 is stored here.
            If denom <> 0.0# Then
                Rsq = colx * colx / denom
            Else
                Rsq = 0
            End If
            ' Records before position Periods are not written.
            If X >= Periods Then
                fldRes.setValue(X, Rsq)
            End If
            Db.MoveNext()
        Next


        Output.addField(fldRes)


        ' The cursor is returned to the first record.
        Db.MoveFirst()

        Me.Result = Output
        Exit Sub

ErrorHandler:
        ' Errors after On Error become error 1105 with a generic message.
        Err.Raise(1105, "LinearRegression.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
