' Computes the Volume Oscillator. Separate indicator objects calculate two moving averages of the
' volume field, a short one and a long one, of the kind selected by MAType. Each bar's output is
' either their difference or that difference as a percentage of the long average. Both averages
' read the shared Db. The result Field is wrapped in a Recordset and assigned to Result.
#Region " Imports "
Imports TorneRel.Libraries.Database
Imports TorneRel.Libraries.Database.DataCaching
#End Region
Public Class TechnicalVOLO
    Inherits Technical

    Public Const VOLO_STRING As String = "VOLO"

#Region " Constructors "
    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()
        Name = "Volume  Oscillator"
        Symbol = VOLO_STRING
        Group = GroupTypes.Oscillator
        ' MAType defaults to a simple moving average, and Calculate picks the class of both
        ' averages from it.
        MAType = MATypes.Simple

        Dim P As New Parameter("Short Term", 1, 65500, 1, 1)
        Parameters.Add(P)

        Dim P2 As New Parameter("Long Term", 25, 65500, 1, 1)
        Parameters.Add(P2)

        ' Point selects the output form: 1 for the raw difference, 2 for a percentage of the long
        ' average.
        Dim P3 As New Parameter("Point", 1, 65500, 1, 1)
        Parameters.Add(P3)

        Dim Ls As New LineSerie(VOLO_STRING, Color.BurlyWood)
        LineSeries.Add(Ls)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False

        Description = "The Volume Oscillator shows a spread of two different moving averages of volume over a specified period of time."
    End Sub
#End Region

    ''' <summary>
    ''' Calculate
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Calculate()
        Dim d1, d2, d3 As Double
        Dim Result As Field = New Field
        Dim db As Database
        Dim m1, m2 As Technical
        Dim m1Result, m2Result, AddResult As Recordset
        Dim lastRecord, i2 As Integer
        Dim iHigher, iStartRecord1, iStartRecord2 As Integer
        AddResult = New Recordset()
        m1Result = New Recordset()
        m2Result = New Recordset()

        On Error GoTo Err_Renamed
        Dim FieldNameResult As String
        If (Me.FieldNameResult.Length = 0) Then
            FieldNameResult = VOLO_STRING
        Else
            FieldNameResult = Me.FieldNameResult
        End If

        db = Me.Db
        Dim nShortTerm As Single = Parameters(0).Value
        Dim nLongTerm As Single = Parameters(1).Value
        Dim nPoint As Single = Parameters(2).Value
        Dim volumeField As Field = GetFieldSource(SourceTypes.Volume)

        lastRecord = db.getRecordCount()
        Result.initialize(lastRecord, FieldNameResult)

        m1 = Nothing
        m2 = Nothing
        ' Each case builds two objects of the same class, so the short and long averages differ
        ' only in period. A MAType with no matching case leaves m1 as Nothing, and the With block
        ' below then fails into the error handler.
        Select Case (MAType)
            Case MATypes.Simple
                m1 = New TechnicalSMAV()
                m2 = New TechnicalSMAV()
                Exit Select
            Case MATypes.Exponential
                m1 = New TechnicalEMAV()
                m2 = New TechnicalEMAV()
                Exit Select
            Case MATypes.TimeSeries
                m1 = New TechnicalTSMAV()
                m2 = New TechnicalTSMAV()
                Exit Select
            Case MATypes.Triangular
                m1 = New TechnicalTAMAV()
                m2 = New TechnicalTAMAV()
                Exit Select
            Case MATypes.Variable
                m1 = New TechnicalVMAV()
                m2 = New TechnicalVMAV()
                Exit Select
            Case MATypes.Weighted
                m1 = New TechnicalWMAV()
                m2 = New TechnicalWMAV()
                Exit Select
            Case MATypes.VIDYA
                m1 = New TechnicalVIDYA()
                m2 = New TechnicalVIDYA()
                Exit Select
            Case MATypes.Modified
                m1 = New TechnicalMMAV()
                m2 = New TechnicalMMAV()
                Exit Select
        End Select

        With m1
            .Db = db
            .CustomFieldSource = volumeField
            .FieldNameResult = "MA1"
            ' The average's first parameter is set from the short-term value as its period.
            .Parameters(0).Value = nShortTerm
            .Calculate()
        End With

        With m2
            .Db = db
            .CustomFieldSource = volumeField
            .FieldNameResult = "MA2"
            .Parameters(0).Value = nLongTerm
            .Calculate()
        End With

        m1Result = m1.Result
        m2Result = m2.Result

        iStartRecord1 = GetStartRecord(m1Result.getField("MA1"))
        iStartRecord2 = GetStartRecord(m2Result.getField("MA2"))

        If (iStartRecord1 > iStartRecord2) Then
            iHigher = iStartRecord1
        Else
            iHigher = iStartRecord2
        End If

        ' Values are read at the cursor position but written at i2, so they line up only when the
        ' cursor starts at record 1.
        For i2 = 1 To lastRecord
            d1 = m1Result.getField("MA1").getValue(db.getPosition())
            d2 = m2Result.getField("MA2").getValue(db.getPosition())
            ' A bar where either average has no value counts that average as zero.
            If (d1 = Technical.NULL_VALUE) Then
                d1 = 0
            End If

            If (d2 = Technical.NULL_VALUE) Then
                d2 = 0
            End If

            ' When nPoint is neither 1 nor 2, or the long average is not positive, d3 keeps the
            ' previous bar's value, or zero on the first bar. Example: d1 150 and d2 120 give 30
            ' for point 1 and 25 for point 2.
            If nPoint = 1.0! Then
                d3 = d1 - d2
            ElseIf nPoint = 2.0! AndAlso d2 > 0.0 Then
                d3 = (d1 - d2) / d2 * 100.0
            End If

            Result.setValue(i2, d3)
            db.MoveNext()
        Next

        db.MoveFirst()

        AddResult.addField(Result)
        Me.Result = AddResult

        Exit Sub

Err_Renamed:
        Err.Raise(1105, "Oscillator.VolumeOscillator.UnexpectedError", "An unexpected error has occured")

    End Sub
End Class
