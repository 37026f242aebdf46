' Holds two Williams indicators that read High, Low and Close from Rs and walk the shared Db
' cursor. TechnicalWILLR places each bar's close within the high-low range of a trailing window,
' scaled from 0 down to -100. TechnicalWLAD keeps a running sum that grows by the close's distance
' above the true low on up bars. It shrinks by the close's distance below the true high on down
' bars. Each Calculate fills a new Field, wraps it in a Recordset and assigns it to Result.
#Region " Imports "

Imports TorneRel.Libraries.Database
Imports TorneRel.Libraries.Database.DataCaching

#End Region

''' <summary>
''' Williams' %R
''' </summary>
''' <remarks>Williams’ %R measures overbought/oversold levels.</remarks>
Public Class TechnicalWILLR
    Inherits Technical

    Public Const WILLR_STRING As String = "WILLR"

#Region " Constructors "
    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()
        Name = "Williams' %R"
        Symbol = WILLR_STRING
        Group = GroupTypes.Oscillator

        Dim P As New Parameter("Periods", 10, 65500, 1, 1)
        Parameters.Add(P)

        Dim Ls As New LineSerie(WILLR_STRING, Color.BurlyWood)
        LineSeries.Add(Ls)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "Williams’ %R measures overbought/oversold levels."
    End Sub
#End Region

    ''' <summary>
    ''' Calculate
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Calculate()
        Dim Result As Field = New Field()
        Dim highestHigh As Double
        Dim lowestLow As Double
        Dim range As Double
        Dim i2 As Integer
        Dim i1 As Integer
        Dim rs1 As Recordset = New Recordset()
        On Error GoTo Err_Renamed
        Dim FieldNameResult As String
        If (Me.FieldNameResult.Length = 0) Then
            FieldNameResult = WILLR_STRING
        Else
            FieldNameResult = Me.FieldNameResult
        End If

        Dim db As Database = Me.Db
        Dim rs As Recordset = Me.Rs
        Dim nPeriods As Single = Parameters(0).Value
        Dim lastRecord As Integer = db.getRecordCount()

        Result.initialize(lastRecord, FieldNameResult)

        ' The first window covers records 1 through nPeriods, and the loop runs to lastRecord + 1.
        ' Values are therefore written from record nPeriods to lastRecord, each at its window's
        ' last bar.
        Dim startPosition As Integer = CInt(nPeriods + 1)
        db.setPosition(startPosition)

        For i1 = startPosition To lastRecord + 1
            ' highestHigh starts at zero. lowestLow starts at the low of record i1 - 1, the
            ' window's last bar.
            highestHigh = 0.0
            lowestLow = rs.getField("Low").getValue(i1 - 1)
            db.setPosition(CInt(i1 - nPeriods))

            For i2 = 1 To CInt(nPeriods)
                If rs.getField("High").getValue(db.getPosition()) > highestHigh Then
                    highestHigh = rs.getField("High").getValue(db.getPosition())
                End If
                If rs.getField("Low").getValue(db.getPosition()) < lowestLow Then
                    lowestLow = rs.getField("Low").getValue(db.getPosition())
                End If
                db.MoveNext()
            Next

            db.MovePrevious()
            range = highestHigh - lowestLow
            ' A flat window would divide by zero, so it gets 0 instead. Example: highest 50,
            ' lowest 40 and close 45 give (50 - 45) / 10 * -100 = -50. A close at the high gives
            ' 0, and a close at the low gives -100.
            If (range <> 0.0) Then
                Result.setValue( _
                  db.getPosition(), _
                  ((highestHigh - rs.getField("Close").getValue( _
                  db.getPosition())) / range * -100.0))
            Else
                Result.setValue(db.getPosition(), 0.0)
            End If
            db.MoveNext()
        Next
        db.MoveFirst()
        rs1.addField(Result)
        Me.Result = rs1

        Exit Sub

' Any runtime error is reported as error 1105 under this indicator's source name instead of the
' original error.
Err_Renamed:
        Err.Raise(1105, "Oscillator.WilliamsPctR.UnexpectedError", "An unexpected error has occured")

    End Sub
End Class


''' <summary>
''' Williams' Accumulation/Distribution
''' </summary>
''' <remarks>The Accumulation/Distribution indicator shows a relationship of price and volume.</remarks>
Public Class TechnicalWLAD
    Inherits Technical

    ''' <summary>
    ''' WLAD takes no parameters; its only inputs are the price fields of Rs.
    ''' </summary>
    Public Const WLAD_STRING As String = "WLAD"

#Region " Constructors "
    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()
        Name = "Williams’ Accumulation/Distribution"
        Symbol = WLAD_STRING
        Group = Technical.GroupTypes.Oscillator

        Dim Ls As New LineSerie(WLAD_STRING, Color.BurlyWood)
        LineSeries.Add(Ls)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "The Accumulation/Distribution indicator shows a relationship of price and volume."
    End Sub
#End Region

    ''' <summary>
    ''' Calculate
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Calculate()
        ' accDist starts at zero as a Double local and carries across the loop, so each stored
        ' value is the running total up to that bar.
        Dim accDist As Double
        Dim Result As Field = New Field()
        On Error GoTo Err_Renamed
        Dim trueLow, trueHigh As Double
        Dim i1 As Integer

        Dim nFieldNameResult As String
        If (Me.FieldNameResult.Length = 0) Then
            nFieldNameResult = WLAD_STRING
        Else
            nFieldNameResult = Me.FieldNameResult
        End If

        Dim db As Database = Me.Db
        Dim rs2 As Recordset = Rs
        Dim lastRecord As Integer = db.getRecordCount()

        Result.initialize(lastRecord, nFieldNameResult)

        ' Starting at record 2 leaves record 1 to supply the previous close for the first bar.
        Dim startPosition As Integer = 2
        db.setPosition(startPosition)

        For i1 = startPosition To lastRecord
            ' trueHigh is the higher of the high and the previous close, and trueLow is the lower
            ' of the low and the previous close.
            trueHigh = rs2.getField("Close").getValue(db.getPosition() - 1)
            If rs2.getField("High").getValue(db.getPosition()) > trueHigh Then
                trueHigh = rs2.getField("High").getValue(db.getPosition())
            End If
            trueLow = rs2.getField("Close").getValue(db.getPosition() - 1)
            If rs2.getField("Low").getValue(db.getPosition()) < trueLow Then
                trueLow = rs2.getField("Low").getValue(db.getPosition())
            End If
            ' An up close adds close minus trueLow, and a down close adds close minus trueHigh,
            ' which is zero or less. An unchanged close adds nothing but still writes the total.
            ' Example: previous close 10, low 9 and close 11 add 11 - 9 = 2.
            If rs2.getField("Close").getValue(db.getPosition()) > rs2.getField _
               ("Close").getValue(db.getPosition() - 1) Then
                accDist = accDist + (rs2.getField("Close").getValue(db.getPosition()) - trueLow)
            Else
                If rs2.getField("Close").getValue(db.getPosition()) < rs2.getField _
                   ("Close").getValue(db.getPosition() - 1) Then
                    accDist = accDist + (rs2.getField("Close").getValue(db.getPosition()) - trueHigh)
                End If
            End If
            Result.setValue(db.getPosition(), accDist)
            db.MoveNext()
        Next

        db.MoveFirst()

        Dim rs1 As Recordset = New Recordset()
        rs1.addField(Result)
        Me.Result = rs1

        Exit Sub

Err_Renamed:
        Err.Raise(1105, "Oscillator.WilliamsAccumultaionDistribution.UnexpectedError", "An unexpected error has occured")

    End Sub
End Class
