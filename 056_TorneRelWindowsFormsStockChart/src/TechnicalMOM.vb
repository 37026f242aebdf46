' Computes momentum as the difference between the source value at each record and the value a
' fixed number of records earlier, using the Periods parameter. Calculate begins at the source's
' first usable record plus the period. It moves the shared Db cursor back and forward to read both
' values, then returns a single-field Result with the cursor reset to the first record.
Imports TorneRel.Libraries.Database.DataCaching

Public Class TechnicalMOM
    Inherits Technical

    Public Const MOM_STRING As String = "MOM"
    Private m_Periods As Short

    Public Sub New()
        Me.Name = "Momentum"
        Me.Symbol = TechnicalMOM.MOM_STRING
        Me.Group = Technical.GroupTypes.Oscillator
        Me.Source = SourceTypes.Close

        Dim iLineSerie As LineSerie
        Dim iParameter As Parameter

        ' Calculate reads this as Parameters(0) for the look-back distance, so it must stay first.
        iParameter = New Parameter("Periods", 14, 65500, 1, 1)
        Me.Parameters.Add(iParameter)

        iLineSerie = New LineSerie(TechnicalMOM.MOM_STRING, Color.BurlyWood)
        Me.LineSeries.Add(iLineSerie)
        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False

        Me.Description = "The momentum indicator calculates change of over a specified length of time as a ratio."
    End Sub

    Public Overrides Sub Calculate()
        Dim iDb As Database
        Dim iFieldMom As Field
        Dim iPeriodMom As Single
        Dim iFieldSource As Field
        Dim iCount As Integer
        Dim iPosition As Integer
        Dim iStartSource As Integer
        Dim iResult As Recordset
        Dim iPositionMom As Integer
        Dim iValue1 As Double
        Dim iFieldNameResult As String

        iFieldMom = New Field
        On Error GoTo errHand
        If FieldNameResult.Length = 0 Then
            iFieldNameResult = TechnicalMOM.MOM_STRING
        Else
            iFieldNameResult = FieldNameResult
        End If

        iDb = Me.Db
        iFieldSource = Me.FieldSource
        iPeriodMom = CType(Me.Parameters(0), Parameter).Value

        iCount = iDb.getRecordCount
        iFieldMom.initialize(iCount, iFieldNameResult)

        ' Example: with Periods 14 and a source starting at record 1, the first output is at
        ' record 15, equal to the source at 15 minus the source at 1.
        iStartSource = GetStartRecord(iFieldSource)
        iPositionMom = iStartSource + iPeriodMom
        iDb.setPosition(iPositionMom)
        For iPosition = iPositionMom To iCount
            ' The cursor steps back by the period to read the older value and then forward again,
            ' so its net position only changes through MoveNext.
            iDb.setPosition(iDb.getPosition - iPeriodMom)
            iValue1 = iFieldSource.getValue(iDb.getPosition)
            iDb.setPosition(iDb.getPosition + iPeriodMom)
            ' If the older value is NULL_VALUE the record is skipped and keeps the value
            ' initialize gave it.
            If iValue1 <> Technical.NULL_VALUE Then
                iValue1 = iFieldSource.getValue(iDb.getPosition) - iValue1
                iFieldMom.setValue(iDb.getPosition, iValue1)
            End If
            iDb.MoveNext()
        Next iPosition
        iDb.MoveFirst()

        iResult = New Recordset
        iResult.addField(iFieldMom)
        Me.Result = iResult
        Exit Sub

errHand:    ' Class is in Error.
        Err.Raise(1105, _
                    "Oscillator.Momentum.UnexpectedError", _
                    "An unexpected error has occured")
    End Sub
End Class
