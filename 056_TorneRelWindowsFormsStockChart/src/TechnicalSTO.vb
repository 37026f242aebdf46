' Computes stochastic %K and %D fields from the High, Low and Close fields, in a fast or slow form
' chosen by the %K Slowing parameter. Calculate first fills raw %K by scanning each record's
' lookback window with the shared Db cursor, then smooths it into %D with the moving-average class
' picked by MAType. When slowing exceeds 1, that %D becomes slow %K and is smoothed again into
' slow %D. TechnicalFSTO and TechnicalSSTO both drive this class through its parameters.
Imports TorneRel.Libraries.Database.DataCaching

Public Class TechnicalSTO
    Inherits Technical

    Public Const STO_K_STRING As String = "%K"
    Public Const STO_D_STRING As String = "%D"

    Public Sub New()
        Me.Name = "Stochastics Oscillator"
        Me.Symbol = "STO"
        Me.Group = Technical.GroupTypes.Oscillator
        Me.MAType = MATypes.Simple

        Dim iLineSerie As LineSerie
        Dim iParameter As Parameter

        ' Calculate reads Parameters(0) as the lookback length, Parameters(1) only as a fast/slow
        ' switch, and Parameters(2) as the %D moving-average period, so the order must stay.
        iParameter = New Parameter("%K Periods", 9, 65500, 1, 1)
        Me.Parameters.Add(iParameter)
        iParameter = New Parameter("%K Slowing", 3, 65500, 1, 1)
        Me.Parameters.Add(iParameter)
        iParameter = New Parameter("%D Periods", 3, 120, 1, 1)
        Me.Parameters.Add(iParameter)

        iLineSerie = New LineSerie(TechnicalSTO.STO_K_STRING, Color.Cyan)
        Me.LineSeries.Add(iLineSerie)
        iLineSerie = New LineSerie(TechnicalSTO.STO_D_STRING, Color.Red)
        Me.LineSeries.Add(iLineSerie)
        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False

        Me.Description = "The Stochastic Oscillator is a popular indicator that shows where a security’s price has closed " & _
                         "in proportion to its closing price range over a specified period of time."
    End Sub

    Public Overrides Sub Calculate()
        Dim iDb As Database
        Dim iRs As Recordset
        Dim iFieldSTOK As New Field
        Dim iFieldSTOD As New Field
        Dim iFieldSTOSlow_K As New Field
        Dim iFieldSTOSlow_D As New Field
        Dim iPeriodK As Single
        Dim iSlowingK As Single
        Dim iPeriodD As Single
        Dim iValueHighest As Double
        Dim iLowest As Double
        Dim iCount As Integer
        Dim iStartPosition As Integer
        Dim iPosition As Integer
        Dim iPositionLookBack As Integer
        Dim iValueK As Double
        Dim iTechnicalMAV As Technical
        Dim iValueD As Double
        Dim iResultK As Recordset
        Dim iResultSTO As New Recordset
        Dim iResultD As Recordset
        Dim iFieldSource As Field
        Dim iFieldNameResultK As String
        Dim iFieldNameResultD As String

        iFieldNameResultK = TechnicalSTO.STO_K_STRING
        iFieldNameResultD = TechnicalSTO.STO_D_STRING
        ' Any runtime error from here on, including inside the moving averages, is re-raised as
        ' 1105 with this class's source.
        On Error GoTo errHand
        iDb = Me.Db
        iRs = Me.Rs
        iPeriodK = CType(Me.Parameters(0), Parameter).Value
        iSlowingK = CType(Me.Parameters(1), Parameter).Value
        iPeriodD = CType(Me.Parameters(2), Parameter).Value
        iFieldSource = Me.FieldSource

        iCount = iDb.getRecordCount
        iFieldSTOK.initialize(iCount, iFieldNameResultK)
        iFieldSTOD.initialize(iCount, iFieldNameResultD)
        iFieldSTOSlow_K.initialize(iCount, iFieldNameResultK)
        iFieldSTOSlow_D.initialize(iCount, iFieldNameResultD)

        iStartPosition = 2
        iDb.setPosition(iStartPosition)
        ' Each iPosition computes %K for record iPosition - 1, so the loop runs one past the
        ' record count to reach the last record; with no records it does not run.
        For iPosition = iStartPosition To iCount + 1
            If iDb.getPosition < iCount Then iDb.setPosition(iPosition)

            ' Highest starts at 0 and lowest at 99999, so any high above 0 and any low below 99999
            ' replace them on the first record seen.
            iValueHighest = 0
            iLowest = 99999
            ' The window covers records iPosition - 1 down to iPosition - %K periods, clipped at
            ' record 1, so early records use a shorter window.
            For iPositionLookBack = iPosition - 1 To iPosition - iPeriodK Step -1
                If iPositionLookBack >= 1 Then
                    iDb.setPosition(iPositionLookBack)
                    If iRs.getField("High").getValue(iDb.getPosition) > iValueHighest Then iValueHighest = iRs.getField("High").getValue(iDb.getPosition)
                    If iRs.getField("Low").getValue(iDb.getPosition) < iLowest Then iLowest = iRs.getField("Low").getValue(iDb.getPosition)
                End If
            Next iPositionLookBack

            iDb.setPosition(iPosition)
            ' Example: %K periods 3 at iPosition 6 scans records 5, 4 and 3; highest 12, lowest 8
            ' and a close of 11 at record 5 give (11 - 8) / (12 - 8) * 100 = 75. A flat window
            ' would divide by zero, so it stores 0.
            If iValueHighest <> iLowest Then
                ' When the cursor reports record 1 the close is read there; otherwise it is read
                ' one record back, matching the record the value is stored at.
                If iDb.getPosition = 1 Then
                    iValueK = (iRs.getField("Close").getValue(iDb.getPosition) - iLowest) / (iValueHighest - iLowest) * 100
                Else
                    iValueK = (iRs.getField("Close").getValue(iDb.getPosition - 1) - iLowest) / (iValueHighest - iLowest) * 100
                End If
            Else
                iValueK = 0
            End If

            iFieldSTOK.setValue(iPosition - 1, iValueK)
            If iDb.getPosition < iCount Then iDb.MoveNext()
        Next iPosition

        iTechnicalMAV = Nothing
        If iCount > 0 Then
            iValueD = iFieldSTOK.getValue(iStartPosition - 1)

            iResultK = Nothing
            iResultD = Nothing

            ' %D is the chosen moving average of raw %K over %D periods, named %D through
            ' FieldNameResult; an MAType outside the listed cases leaves the object Nothing, and
            ' the failure ends in errHand.
            Select Case Me.MAType
                Case Technical.MATypes.Simple
                    iTechnicalMAV = New TechnicalSMAV
                Case Technical.MATypes.Exponential
                    iTechnicalMAV = New TechnicalEMAV
                Case Technical.MATypes.TimeSeries
                    iTechnicalMAV = New TechnicalTSMAV
                Case Technical.MATypes.Triangular
                    iTechnicalMAV = New TechnicalTAMAV
                Case Technical.MATypes.Variable
                    iTechnicalMAV = New TechnicalVMAV
                Case Technical.MATypes.Weighted
                    iTechnicalMAV = New TechnicalWMAV
                Case Technical.MATypes.VIDYA
                    iTechnicalMAV = New TechnicalVIDYA
                Case Technical.MATypes.Modified
                    iTechnicalMAV = New TechnicalMMAV
            End Select
            With iTechnicalMAV
                .Db = iDb
                .CustomFieldSource = iFieldSTOK
                .FieldNameResult = iFieldNameResultD
                .Parameters(0).Value = iPeriodD
                .Calculate()
                iResultK = .Result
            End With
            iFieldSTOD = iResultK.getField(iFieldNameResultD)

            ' The slowing value only picks this branch; its size is not used as a period, and both
            ' smoothings use %D periods.
            If iSlowingK > 1 Then
                'Slow Stochastics
                For iPosition = 1 To iCount
                    ' Slow %K is a copy of fast %D for records 1 to the count, kept in the field
                    ' initialized with the %K name.
                    iFieldSTOSlow_K.setValue(iPosition, iFieldSTOD.getValue(iPosition))
                Next iPosition

                Select Case Me.MAType
                    Case Technical.MATypes.Simple
                        iTechnicalMAV = New TechnicalSMAV
                    Case Technical.MATypes.Exponential
                        iTechnicalMAV = New TechnicalEMAV
                    Case Technical.MATypes.TimeSeries
                        iTechnicalMAV = New TechnicalTSMAV
                    Case Technical.MATypes.Triangular
                        iTechnicalMAV = New TechnicalTAMAV
                    Case Technical.MATypes.Variable
                        iTechnicalMAV = New TechnicalVMAV
                    Case Technical.MATypes.Weighted
                        iTechnicalMAV = New TechnicalWMAV
                    Case Technical.MATypes.VIDYA
                        iTechnicalMAV = New TechnicalVIDYA
                    Case Technical.MATypes.Modified
                        iTechnicalMAV = New TechnicalMMAV
                End Select
                ' Slow %D smooths slow %K again over the same %D periods, with the same MA kind
                ' chosen by MAType.
                With iTechnicalMAV
                    .Db = iDb
                    .CustomFieldSource = iFieldSTOSlow_K
                    .FieldNameResult = iFieldNameResultD
                    .Parameters(0).Value = iPeriodD
                    .Calculate()
                    iResultD = .Result
                End With
                iFieldSTOSlow_D = iResultD.getField(iFieldNameResultD)
            End If
        End If

        ' Result always gets a %K field then a %D field, in that order; with no records these are
        ' just the initialized fields.
        If iSlowingK > 1 Then
            ' Slow Stochastics
            iResultSTO.addField(iFieldSTOSlow_K)    ' %K
            iResultSTO.addField(iFieldSTOSlow_D)    ' %D
        Else
            ' Fast Stochastics
            iResultSTO.addField(iFieldSTOK) ' %K
            iResultSTO.addField(iFieldSTOD) ' %D
        End If

        iDb.MoveFirst()
        Me.Result = iResultSTO
        Exit Sub

errHand:    ' Class is in Error.
        Err.Raise(1105, _
                    "Oscillator.StochasticOscillator.UnexpectedError", _
                    "An unexpected error has occured")
    End Sub
End Class
