' Computes an Ease of Movement series from each record's High, Low and Volume, then smooths it
' with the moving-average class picked by MAType over the Periods parameter. Calculate fills a raw
' field by walking the shared Db cursor from record 2. It then hands that field to a fresh
' moving-average technical bound to the same Db, renames its "MA" output to the result name and
' publishes it as the only field of Result, leaving the cursor on the first record.
Imports TorneRel.Libraries.Database.DataCaching

Public Class TechnicalEOM
    Inherits Technical

    Public Const EOM_STRING As String = "EOM"

    Public Sub New()
        Me.Name = "Ease Of Movement"
        Me.Symbol = TechnicalEOM.EOM_STRING
        Me.Group = Technical.GroupTypes.Oscillator
        Me.MAType = MATypes.Simple

        Dim iLineSerie As LineSerie
        Dim iParameter As Parameter

        ' Calculate reads this as Parameters(0), so it must stay the first parameter added; its
        ' value becomes the smoothing period.
        iParameter = New Parameter("Periods", 14, 65500, 1, 1)
        Me.Parameters.Add(iParameter)

        iLineSerie = New LineSerie(TechnicalEOM.EOM_STRING, Color.BurlyWood)
        Me.LineSeries.Add(iLineSerie)
        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False

        Me.Description = "The Ease of Movement oscillator shows a unique relationship between price change and volume."
    End Sub

    ''' <exclude/>
    Public Overrides Sub Calculate()
        Dim iDb As Database
        Dim iRs As Recordset
        Dim iEOM1y_2 As Double
        Dim iEOMHigh_Low As Double
        Dim iEOMOther As Double
        Dim iFieldEOM As Field
        Dim iVolume As Double
        Dim iPeriodEOM As Single
        Dim iCount As Integer
        Dim iPosition As Integer
        Dim iTechnicalEOM As Technical
        Dim iResult As Recordset
        Dim iTechnicalEOMResult As Recordset
        Dim iFieldNameResult As String

        iTechnicalEOMResult = Nothing
        iFieldEOM = New Field
        ' From here any runtime error, including one thrown inside the moving-average calculation,
        ' jumps to errHand and is re-raised as error 1105 with this class's source, so the
        ' original error text does not reach the caller.
        On Error GoTo errHand
        If FieldNameResult.Length = 0 Then
            iFieldNameResult = TechnicalEOM.EOM_STRING
        Else
            iFieldNameResult = FieldNameResult
        End If
        iDb = Me.Db
        iRs = Me.Rs
        iPeriodEOM = CType(Me.Parameters(0), Parameter).Value

        iCount = iDb.getRecordCount
        iFieldEOM.initialize(iCount, iFieldNameResult)

        ' Record 1 has no previous bar, so the loop starts at 2 and that slot keeps whatever
        ' initialize put there.
        iPosition = 2
        iDb.setPosition(iPosition)
        For iPosition = iPosition To iCount
            ' Worked example: High 12 and Low 10 after a bar of High 11 and Low 10 give 2/2 - 1/2
            ' = 0.5; with Volume 40000 the ratio below is 40000/100/(2*10000) = 0.02, so the raw
            ' value is 0.5/0.02 = 25.
            iEOM1y_2 = ((iRs.getValue("High", iDb.getPosition) - iRs.getValue("Low", iDb.getPosition)) / 2 - _
                        (iRs.getValue("High", iDb.getPosition - 1) - iRs.getValue("Low", iDb.getPosition - 1)) / 2)
            iEOMHigh_Low = iRs.getValue("High", iDb.getPosition) - iRs.getValue("Low", iDb.getPosition)
            ' A zero range would divide by zero, so such bars store 0; a zero volume with a
            ' nonzero range is not caught here and, as Double division, yields an infinite or NaN
            ' value instead of an error.
            If iEOMHigh_Low <> 0 Then
                iVolume = iRs.getValue("Volume", iDb.getPosition) / 100 / (iEOMHigh_Low * 10000)
                iEOMOther = iEOM1y_2 / iVolume
            Else
                iVolume = 0
                iEOMOther = 0
            End If
            iFieldEOM.setValue(iDb.getPosition, iEOMOther)
            iDb.MoveNext()
        Next iPosition

        iTechnicalEOM = Nothing
        ' Only the listed MATypes create a smoother; any other value leaves it Nothing, the With
        ' block then fails and the error surfaces as 1105.
        Select Case Me.MAType
            Case Technical.MATypes.Simple
                iTechnicalEOM = New TechnicalSMAV
            Case Technical.MATypes.Exponential
                iTechnicalEOM = New TechnicalEMAV
            Case Technical.MATypes.TimeSeries
                iTechnicalEOM = New TechnicalTSMAV
            Case Technical.MATypes.Triangular
                iTechnicalEOM = New TechnicalTAMAV
            Case Technical.MATypes.Variable
                iTechnicalEOM = New TechnicalVMAV
            Case Technical.MATypes.Weighted
                iTechnicalEOM = New TechnicalWMAV
            Case Technical.MATypes.VIDYA
                iTechnicalEOM = New TechnicalVIDYA
            Case Technical.MATypes.Modified
                iTechnicalEOM = New TechnicalMMAV
        End Select
        With iTechnicalEOM
            .Db = iDb
            .CustomFieldSource = iFieldEOM
            .FieldNameResult = "MA"
            .Parameters(0).Value = iPeriodEOM
            .Calculate()
            iTechnicalEOMResult = .Result
        End With

        iFieldEOM = iTechnicalEOMResult.getField("MA")
        iFieldEOM.setName(iFieldNameResult)

        iDb.MoveFirst()

        iResult = New Recordset
        iResult.addField(iFieldEOM)
        Me.Result = iResult
        Exit Sub

errHand:    ' Class is in Error.
        Err.Raise(1105, _
                    "Oscillator.EaseOfMovement.UnexpectedError", _
                    "An unexpected error has occured")
    End Sub

End Class
