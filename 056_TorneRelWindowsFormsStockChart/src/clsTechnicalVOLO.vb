''' <summary>
''' Computes the Volume Oscillator by running two moving-average indicators over the volume field
''' and combining them bar by bar. MAType picks the moving-average class both use, and the Short
''' Term and Long Term parameters set their lengths. Point picks the output form: 1 gives the plain
''' difference, 2 gives the difference as a percentage of the long average. Both helper indicators
''' share this indicator's Database, and their results are read back by the field names MA1 and MA2.
''' </summary>
Public Class clsTechnicalVOLO : Inherits Technical

    Public Const VOLO_STRING = "VOLO"

    Public Sub New()

        Me.Name = "Volume  Oscillator"
        Me.Symbol = VOLO_STRING
        Me.Group = GroupTypes.Oscillator

        ' Simple is only the starting value; Calculate reads MAType on each run, so changing it
        ' before Calculate switches both averages.
        Me.MAType = MATypes.Simple

        Dim newParam As Parameter
        newParam = New Parameter("Short Term", 1, 65500, 1, 1)
        Me.Parameters.Add(newParam)
        newParam = New Parameter("Long Term", 25, 65500, 1, 1)
        Me.Parameters.Add(newParam)
        newParam = New Parameter("Point", 1, 65500, 1, 1)
        Me.Parameters.Add(newParam)

        Dim newLineSerie As LineSerie
        newLineSerie = New LineSerie(VOLO_STRING, Drawing.Color.BurlyWood)
        Me.LineSeries.Add(newLineSerie)

        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.Description = "The Volume Oscillator shows a spread of two different moving averages of volume over a specified period of time."

    End Sub

    Public Overrides Sub Calculate()

        Dim Value As Double
        Dim db As Database
        Dim nField As New Field
        Dim [Short] As Single
        Dim [Long] As Single
        Dim Point As Single
        Dim NumPeriods As Integer
        Dim i As Integer
        Dim Field As String
        Dim tmaShort As Technical
        Dim tmaLong As Technical
        Dim fVolume As Field
        Dim rsResult As New Recordset
        Dim rssShort As New Recordset
        Dim rssLong As New Recordset
        On Error GoTo UnexpectedError

        If Me.FieldNameResult.Length = 0 Then
            Field = VOLO_STRING
        Else
            Field = Me.FieldNameResult
        End If

        db = Me.Db

        [Short] = CSng(Me.Parameters(0).Value)
        [Long] = CSng(Me.Parameters(1).Value)
        Point = CSng(Me.Parameters(2).Value)

        fVolume = Me.GetFieldSource(Technical.SourceTypes.Volume)

        NumPeriods = db.getRecordCount
        nField.initialize(NumPeriods, Field)

        tmaShort = Nothing
        tmaLong = Nothing
        ' Both averages always get the same class. An MAType that matches no case leaves them
        ' Nothing, and the With block then falls into the 1105 handler.
        Select Case Me.MAType
            Case MATypes.Simple
                tmaShort = New TechnicalSMAV
                tmaLong = New TechnicalSMAV

            Case MATypes.Exponential
                tmaShort = New TechnicalEMAV
                tmaLong = New TechnicalEMAV

            Case MATypes.TimeSeries
                tmaShort = New TechnicalTSMAV
                tmaLong = New TechnicalTSMAV

            Case MATypes.Triangular
                tmaShort = New TechnicalTAMAV
                tmaLong = New TechnicalTAMAV

            Case MATypes.Variable
                tmaShort = New TechnicalVMAV
                tmaLong = New TechnicalVMAV

            Case MATypes.Weighted
                tmaShort = New TechnicalWMAV
                tmaLong = New TechnicalWMAV

            Case MATypes.VIDYA
                tmaShort = New TechnicalVIDYA
                tmaLong = New TechnicalVIDYA

            Case MATypes.Modified
                tmaShort = New TechnicalMMAV
                tmaLong = New TechnicalMMAV
        End Select

        '*****Calculate Short MA*******
        With tmaShort
            ' Each helper gets the same Database and the volume field as its custom source. Its
            ' length is written into its first parameter before its Calculate runs.
            .Db = db
            .CustomFieldSource = fVolume
            .FieldNameResult = "MA1"
            .Parameters(0).Value = [Short]
            .Calculate()
        End With

        '*****Calculate Long MA*******
        With tmaLong
            .Db = db
            .CustomFieldSource = fVolume
            .FieldNameResult = "MA2"
            .Parameters(0).Value = [Long]
            .Calculate()
        End With
        rssShort = tmaShort.Result
        rssLong = tmaLong.Result


        'Calculate Volume Oscillator
        For i = 1 To NumPeriods

            ' Example: MA1 1200 and MA2 1000 give 200 with Point 1 and 20 with Point 2. Point 2
            ' writes 0 when MA2 is not positive, and any other Point value leaves Value as it was
            ' on the previous bar.
            If Point = 1 Then
                '='Short-period MA - Long-period MA
                Value = rssShort.getField("MA1").getValue(db.getPosition) - rssLong.getField("MA2").getValue(db.getPosition)
            ElseIf Point = 2 Then
                '='(Short-period MA - Long-period MA) / Long-period MA * 100
                If rssLong.getField("MA2").getValue(db.getPosition) > 0 Then
                    Value = (rssShort.getField("MA1").getValue(db.getPosition) - rssLong.getField("MA2").getValue(db.getPosition)) / rssLong.getField("MA2").getValue(db.getPosition) * 100
                Else
                    Value = 0
                End If
            End If
            nField.setValue(i, Value)

            db.MoveNext()
        Next
        db.MoveFirst()

        rsResult.addField(nField)

        Me.Result = rsResult

        Exit Sub
UnexpectedError:
        Err.Raise(1105, "Oscillator.VolumeOscillator.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class
