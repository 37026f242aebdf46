' Computes a variable index dynamic average by weighting each source value against the source
' value just before it. The weight comes from the SQAR field of a TechnicalSQAR indicator run over
' the same period, scaled by the R2 Size parameter. The SQAR indicator is cached in
' CalculateTechnicals and the output field in CalculateFields, so a partial run recalculates the
' cached indicator and rewrites only the last slot. The output field, shifted if asked, becomes
' the result, and any runtime error becomes error 1105.
Imports TorneRel.Libraries
Imports TorneRel.Libraries.Security
Imports TorneRel.Libraries.Instrument


''' <summary>
''' Determining the Variable Index Dynamic Average
''' </summary>
Public Class TechnicalVIDYA : Inherits Technical
    Public Const VIDYA_STRING As String = "VIDYA"

    ''' <summary>
    ''' Calculate reads the three parameters by position: 0 is the period, 1 the R2 Size scale
    ''' (default 0.65, step 0.01) and 2 the shift.
    ''' </summary>
    Sub New()
        Name = "Variable Index Dynamic Average"
        Symbol = VIDYA_STRING
        Group = GroupTypes.MovingAverage
        Source = SourceTypes.Close

        Dim param As Parameter
        Dim ls As LineSerie

        '  Setup Parameters

        param = New Parameter("Periods", 14, 65500, 1, 1)
        Me.Parameters.Add(param)

        param = New Parameter("R2 Size", 0.65, 99, 0, 0.01)
        Me.Parameters.Add(param)

        param = New Parameter("Shifts", 0, 65500, -65500, 1)
        Me.Parameters.Add(param)

        ' Setup OK Parameter

        'Setup OK Lines

        ls = New LineSerie(VIDYA_STRING, System.Drawing.Color.AliceBlue)
        Me.LineSeries.Add(ls)
        Me.LineSize = LineSizes.Thin

        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = True
        Me.SupportOverlays = True
        Me.isOverlaysOnly = True

        Me.Description = "VIDYA (Variable Index Dynamic Average), developed by Chande, is a moving average derived from " _
                       & "linear regression R2."

        Me.UsingPRSTFEX = True
        Me.exceptUsing = False
        Me.isSignal = True
    End Sub

    'Calculate the signal. Use custom Success code for error description
    Public Overrides Sub Calculate()
        On Error GoTo l_Err
        Dim db As Database = Me.Db
        Dim time As Integer
        Dim periodCounter As Single
        Dim dample As Double
        Dim r2Size As Single
        Dim r2data As Double
        Dim data As Double
        Dim item As Integer
        Dim siz As Integer
        Dim cmoOuput As Recordset
        Dim rs As Recordset
        Dim shift As Single
        Dim rsItem As Field
        Dim tech As Technical
        Dim index As Integer
        Dim start As Integer
        Dim iCount As Integer

        Dim S1 As String
        Dim S2 As String
        Dim S3 As String
        Dim S4 As String
        Dim S5 As String

        If FieldResult Is Nothing Then
            S1 = VIDYA_STRING
        Else
            S1 = FieldResult.Fieldname
        End If

        ' S2 names the field read from the SQAR result inside the loop.
        S2 = "SQAR"
        S3 = "FORC"
        S4 = "SLOP"
        S5 = "ITCP"

        Dim period As Single = Me.Parameters(0).Value
        r2Size = Me.Parameters(1).Value
        Dim shiftValue As Single = Me.Parameters(2).Value
        Dim FieldSource As Field = Me.FieldSource

        Me.LineSeries(0).DisplayName = String.Format(".{0}({1},{2}) {3}", VIDYA_STRING, GetStringShortSource(FieldSource.Fieldname), period, _
                                                     getOptionalString())
        siz = db.GetRecordCount()

        ' The old result is disposed before any calculation, so it is already gone if a later step
        ' fails.
        If Not Me.Result Is Nothing Then
            Me.Result.Dispose()
        End If

        rs = New Recordset()

        Dim StartDate As Integer = GetStartRecord(FieldSource)

        ' A full run starts at period - 1, counted from index 0 rather than from StartDate: period
        ' 14 gives 13.
        index = CInt(period - 1)
        data = 0
        ' A partial run recalculates the cached SQAR with the current database and source, keeping
        ' the period it was built with, and only the last slot is redone.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso _
                 Me.CalculateTechnicals.ContainsKey("SQAR") Then
            tech = Me.CalculateTechnicals("SQAR")

            tech.CalculateMode = CalculationModes.PartialRecords
            tech.Db = Me.Db
            tech.CustomFieldSource = FieldSource
            tech.Calculate()

            index = siz - 1
        Else

            tech = New TechnicalSQAR

            tech.Db = db
            tech.CustomFieldSource = FieldSource
            tech.Parameters(0).Value = period
            tech.Calculate()

            If Me.CalculateTechnicals.ContainsKey("SQAR") Then
                Me.CalculateTechnicals("SQAR") = tech
            Else
                Me.CalculateTechnicals.Add("SQAR", tech)
            End If
        End If

        cmoOuput = tech.Result
        rsItem = Nothing

        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso _
                Me.CalculateFields.ContainsKey(S1) Then
            rsItem = Me.CalculateFields(S1)
            If siz <> rsItem.Items.Count Then
                rsItem.Items.Add(NULL_VALUE)
            End If
            index = siz - 1
        Else
            rsItem = New Field(S1, siz)
        End If
        ' The cursor is kept on item: each iteration steps back to read the previous source value
        ' into dample, returns, and steps forward at the end.
        db.SetPosition(index)

        For item = index To siz - 1
            db.MovePrevious()
            dample = FieldSource.GetValue(db.GetPosition())
            db.MoveNext()
            ' Where SQAR has no value, the previous source value is written as it is, provided
            ' that value is not null.
            If cmoOuput.GetValue(S2, db.GetPosition()) = NULL_VALUE AndAlso _
            dample <> NULL_VALUE Then
                rsItem.SetValue(db.GetPosition(), dample)
            Else
                ' The flag is raised on entering this branch, even if no value ends up written.
                If IsNotNullResult = False Then
                    IsNotNullResult = True
                End If

                If FieldSource.GetValue(db.GetPosition()) <> NULL_VALUE AndAlso _
                dample <> NULL_VALUE Then
                    ' The weight is the SQAR value converted to Single and multiplied by R2 Size:
                    ' SQAR 0.8 and size 0.65 give 0.52, so a price of 20 after 10 yields 0.52 * 20
                    ' + 0.48 * 10 = 15.2.
                    r2data = CSng(cmoOuput.GetValue(S2, db.GetPosition())) * r2Size
                    data = (r2data * FieldSource.GetValue(db.GetPosition())) + ((1 - r2data) * dample)
                    ' Slot 0 is never written by this formula, and positions past the end are
                    ' skipped.
                    If db.GetPosition() > 0 AndAlso db.GetPosition() < siz Then
                        rsItem.SetValue(db.GetPosition(), data)
                    End If

                End If
            End If


            db.MoveNext()

        Next
        ' The field is stored under S1 so the next partial run can find and extend it.
        If Me.CalculateFields.ContainsKey(S1) Then
            Me.CalculateFields(S1) = rsItem
        Else
            Me.CalculateFields.Add(S1, rsItem)
        End If

        Dim invest As Field
        invest = rsItem
        If shiftValue <> 0 Then
            ReplaceShift(invest, shiftValue)
        End If
        rs.AddField(invest)
        UpdateFiledInfo(invest)
        Me.Result = rs

        Exit Sub
' Any runtime error above jumps here and is replaced by error 1105 without the original details.
l_Err:
        Err.Raise(1105, "MovingAverage.VIDYA.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class
