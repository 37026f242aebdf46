' Computes the Vertical Horizontal Filter on the configured source field. For each bar it divides
' the spread between the highest and lowest values in a trailing window by the sum of absolute
' bar-to-bar changes in that window. Calculate makes two passes over each window with the shared
' Db cursor, one for the extremes and one for the changes. It stores the ratio at the window's
' last bar in a new Field, which becomes Result inside a Recordset.
#Region " Imports "

Imports TorneRel.Libraries.Database
Imports TorneRel.Libraries.Database.DataCaching

#End Region 'Imports

Public Class TechnicalVHF
    Inherits Technical

    Public Const VHF_STRING As String = "VHF"

#Region " Private Members "
    Private m_Periods As Short
#End Region ' Private Members

#Region " Constructors "
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub New()
        Name = "Vertical Horizontal Filter"
        Symbol = VHF_STRING
        Group = GroupTypes.Oscillator
        Source = SourceTypes.Close

        Dim P As New Parameter("Periods", 28, 65500, 1, 1)
        Parameters.Add(P)

        Dim Ls As New LineSerie(VHF_STRING, Color.BurlyWood)
        LineSeries.Add(Ls)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False

        Description = "The Vertical Horizontal Filter (VHF) identifies whether " _
                 & "a market is in a trending or choppy movement phase."
    End Sub
#End Region ' Constructors

#Region " Public Methods "
    ''' <summary>
    ''' Calculate
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Overrides Sub Calculate()
        Dim db As Database
        Dim Result As Field = New Field()
        Dim numA As Double
        Dim numB As Double
        Dim i2 As Integer
        Dim Periods As Single
        Dim i1 As Integer
        Dim lastRecord As Integer
        Dim Rs As Recordset = New Recordset()

        On Error GoTo Err_Renamed
        Dim FieldNameResult As String
        If (Me.FieldNameResult.Length = 0) Then
            FieldNameResult = VHF_STRING
        Else
            FieldNameResult = Me.FieldNameResult
        End If

        db = Me.Db
        Dim CustomFieldSource As Field = Me.FieldSource
        Periods = Parameters(0).Value

        Dim startRecord As Integer = GetStartRecord(CustomFieldSource)
        lastRecord = db.getRecordCount()
        Result.initialize(lastRecord, FieldNameResult)

        ' The first window starts at startRecord + 1, so the first change reads its previous value
        ' at startRecord itself.
        Dim StartCalcAt As Integer = CInt(startRecord + Periods + 1)
        db.setPosition(StartCalcAt)

        Dim sumChange As Double
        For i1 = StartCalcAt To lastRecord + 1
            numA = 0.0
            ' numA tracks the highest value upward from zero, and numB tracks the lowest, seeded
            ' from the value at the cursor's current position. Because of the Else, a value can
            ' update numA only when it is not below numB.
            numB = CustomFieldSource.getValue(db.getPosition())

            db.setPosition(CInt(i1 - Periods))
            For i2 = 1 To CInt(Periods)

                If CustomFieldSource.getValue(db.getPosition()) < numB Then
                    numB = CustomFieldSource.getValue(db.getPosition())
                Else
                    If CustomFieldSource.getValue(db.getPosition()) > numA Then
                        numA = CustomFieldSource.getValue(db.getPosition())
                    End If
                End If

                db.MoveNext()
            Next

            sumChange = 0.0
            db.setPosition(CInt(i1 - Periods))
            For i2 = 1 To CInt(Periods)
                ' Sums absolute changes over bars i1 - Periods through i1 - 1, each measured
                ' against its predecessor. Example: values 10, 12, 11, 14 with Periods 3 give 2 +
                ' 1 + 3 = 6, and an extreme range of 14 - 11 then yields 3 / 6 = 0.5.
                sumChange = sumChange + System.Math.Abs _
                 (CustomFieldSource.getValue(db.getPosition()) - _
                  CustomFieldSource.getValue(db.getPosition() - 1))
                db.MoveNext()
            Next

            db.MovePrevious()
            Result.setValue(db.getPosition(), _
                            (Math.Abs(numA - numB)) / sumChange)

            db.MoveNext()
        Next

        db.MoveFirst()

        Rs.addField(Result)
        Me.Result = Rs

        Exit Sub

Err_Renamed:

        Err.Raise(1105, "Oscillator.VerticalHorizontalFilter.UnexpectedError", "An unexpected error has occured")

    End Sub
#End Region ' Public Methods

End Class
