' Computes a price oscillator: the percentage by which one moving average of the source field sits
' above or below another, with the MA kind chosen by MAType. Calculate validates the two periods
' and runs two moving-average objects of the same class on the shared Db. It then clamps their
' negative values to 0, fills one result field starting at iStartMA, and resets the cursor to the
' first record.
Imports TorneRel.Libraries.Database.DataCaching

Public Class TechnicalPRO
    Inherits Technical

    Public Const PRO_STRING As String = "PRO"

    Public Sub New()
        Me.Name = "Price Oscillator"
        Me.Symbol = TechnicalPRO.PRO_STRING
        Me.Group = Technical.GroupTypes.Oscillator
        Me.Source = SourceTypes.Close
        Me.MAType = MATypes.Simple

        Dim iLineSerie As LineSerie
        Dim iParameter As Parameter

        ' Parameters(0) is read as the long period and Parameters(1) as the short one; Calculate
        ' requires the first to be strictly larger.
        iParameter = New Parameter("Long Cycle", 25, 65500, 1, 1)
        Me.Parameters.Add(iParameter)
        iParameter = New Parameter("Short Cycle", 1, 65500, 1, 1)
        Me.Parameters.Add(iParameter)
        iLineSerie = New LineSerie(TechnicalPRO.PRO_STRING, Color.BurlyWood)
        Me.LineSeries.Add(iLineSerie)

        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False

        Me.Description = "The Price Oscillator shows a spread of two moving averages."
    End Sub

    Public Overrides Sub Calculate()
        Dim iDb As Database
        Dim iFieldPRO As New Field
        Dim iPeriodMinus As Single
        Dim iRsLong As Recordset = Nothing
        Dim iPeriodPlus As Single
        Dim iRsShort As Recordset = Nothing
        Dim iTechnicalMinus As Technical
        Dim iTechnicalPlus As Technical
        Dim iValuePRO As Double
        Dim iCount As Integer
        Dim iPosition As Integer
        Dim iResult As Recordset
        Dim iStartMA As Integer
        Dim iFieldSource As Field
        Dim iFieldNameResult As String

        If FieldNameResult.Length = 0 Then
            iFieldNameResult = TechnicalPRO.PRO_STRING
        Else
            iFieldNameResult = FieldNameResult
        End If
        iDb = Me.Db
        iPeriodMinus = CType(Me.Parameters(0), Parameter).Value
        iPeriodPlus = CType(Me.Parameters(1), Parameter).Value
        iFieldSource = Me.FieldSource

        ' Raised before On Error is set, so this error 1015 reaches the caller directly instead of
        ' being turned into 1105; equal periods are rejected too.
        If iPeriodMinus <= iPeriodPlus Then
            Err.Raise(1015, "PriceOscillator", _
                      "ShortCycle must be less than LongCycle")
            Me.Result = Nothing
            Exit Sub
        End If

        On Error GoTo errHand

        iCount = iDb.getRecordCount
        iFieldPRO.initialize(iCount, iFieldNameResult)

        iTechnicalMinus = Nothing
        iTechnicalPlus = Nothing
        ' Both averages use the same class; an MAType outside the listed cases leaves them
        ' Nothing, and the first With block then fails into errHand.
        Select Case Me.MAType
            Case Technical.MATypes.Simple
                iTechnicalMinus = New TechnicalSMAV
                iTechnicalPlus = New TechnicalSMAV
            Case Technical.MATypes.Exponential
                iTechnicalMinus = New TechnicalEMAV
                iTechnicalPlus = New TechnicalEMAV
            Case Technical.MATypes.TimeSeries
                iTechnicalMinus = New TechnicalTSMAV
                iTechnicalPlus = New TechnicalTSMAV
            Case Technical.MATypes.Triangular
                iTechnicalMinus = New TechnicalTAMAV
                iTechnicalPlus = New TechnicalTAMAV
            Case Technical.MATypes.Variable
                iTechnicalMinus = New TechnicalVMAV
                iTechnicalPlus = New TechnicalVMAV
            Case Technical.MATypes.Weighted
                iTechnicalMinus = New TechnicalWMAV
                iTechnicalPlus = New TechnicalWMAV
            Case Technical.MATypes.VIDYA
                iTechnicalMinus = New TechnicalVIDYA
                iTechnicalPlus = New TechnicalVIDYA
            Case Technical.MATypes.Modified
                iTechnicalMinus = New TechnicalMMAV
                iTechnicalPlus = New TechnicalMMAV
        End Select
        With iTechnicalMinus
            .Db = iDb
            ' Each average is computed over the same source field and its output is named MA,
            ' which the loops below read by that name.
            .CustomFieldSource = iFieldSource
            .FieldNameResult = "MA"
            .Parameters(0).Value = iPeriodMinus
            .Calculate()
            iRsLong = .Result
        End With

        With iTechnicalPlus
            .Db = iDb
            .CustomFieldSource = iFieldSource
            .FieldNameResult = "MA"
            .Parameters(0).Value = iPeriodPlus
            .Calculate()
            iRsShort = .Result
        End With

        ' Negative averages are clamped to 0, from index 0 through the record count, before the
        ' ratio is taken.
        For iPosition = 0 To iCount
            If iRsLong.getValue("MA", iPosition) < 0 Then iRsLong.setValue("MA", iPosition, 0)
            If iRsShort.getValue("MA", iPosition) < 0 Then iRsShort.setValue("MA", iPosition, 0)
        Next iPosition

        iStartMA = maxVal(iPeriodMinus, iPeriodPlus) + 1

        ' Records before iStartMA are not written and keep their initialized values.
        iDb.setPosition(iStartMA)
        For iPosition = iStartMA To iCount
            ' Example: short average 105 and long 100 give (105 - 100) / 100 * 100 = 5; a long
            ' average of 0 is a Double division by zero and yields an infinite or NaN value rather
            ' than an error.
            iValuePRO = (iRsShort.getValue("MA", iDb.getPosition) - _
                    iRsLong.getValue("MA", iDb.getPosition)) / iRsLong.getValue("MA", iDb.getPosition) * 100
            iFieldPRO.setValue(iDb.getPosition, iValuePRO)
            iDb.MoveNext()
        Next iPosition
        iDb.MoveFirst()

        iResult = New Recordset
        iResult.addField(iFieldPRO)
        Me.Result = iResult
        Exit Sub

errHand:    ' Class is in Error.
        Err.Raise(1105, _
                    "Oscillator.PriceOscillator.UnexpectedError", _
                    "An unexpected error has occured")
    End Sub
End Class
