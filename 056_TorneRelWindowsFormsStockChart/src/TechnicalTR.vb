' Computes the true range of each record from its High and Low and the previous record's Close,
' reading all values by explicit index rather than through the Db cursor. Record 1 has no previous
' close, so the loop starts at 2 and record 1 keeps its initialized value; Result holds the single
' field.
Imports TorneRel.Libraries.Database.DataCaching

Public Class TechnicalTR
    Inherits Technical

    Public Const TR_STRING As String = "TR"

    Public Sub New()
        Me.Name = "TrueRange"
        Me.Symbol = TechnicalTR.TR_STRING
        Me.Group = Technical.GroupTypes.Oscillator

        Dim iLineSerie As LineSerie

        iLineSerie = New LineSerie(TechnicalTR.TR_STRING, Color.BurlyWood)
        Me.LineSeries.Add(iLineSerie)
        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False

        Me.Description = "No detail."
    End Sub

    Public Overrides Sub Calculate()
        Dim iDb As Database
        Dim iRs As Recordset
        Dim iResult As New Recordset
        Dim iFieldTR As New Field
        Dim iCount As Integer
        Dim iPosition As Integer
        Dim iResultTR As Recordset
        Dim iHighLow As Double
        Dim iHighClose As Double
        Dim iLowClose As Double
        Dim iValueTR As Double
        Dim iFieldNameResult As String

        ' Any runtime error in the calculation is re-raised as 1105 with this class's source.
        On Error GoTo errHand

        If FieldNameResult.Length = 0 Then
            iFieldNameResult = TechnicalTR.TR_STRING
        Else
            iFieldNameResult = FieldNameResult
        End If
        iDb = Me.Db
        iRs = Me.Rs

        iCount = iDb.getRecordCount
        iFieldTR.initialize(iCount, iFieldNameResult)

        For iPosition = 2 To iCount
            iHighLow = iRs.getValue("High", iPosition) - iRs.getValue("Low", iPosition)
            iHighClose = Math.Abs(iRs.getValue("High", iPosition) - iRs.getValue("Close", iPosition - 1))
            iLowClose = Math.Abs(iRs.getValue("Close", iPosition - 1) - iRs.getValue("Low", iPosition))

            ' Starting from 0 and keeping the largest of the three spans yields the true range;
            ' for example, High 15, Low 12 and previous close 10 give 3, 5 and 2, so 5.
            iValueTR = 0
            If iHighLow > iValueTR Then iValueTR = iHighLow
            If iHighClose > iValueTR Then iValueTR = iHighClose
            If iLowClose > iValueTR Then iValueTR = iLowClose
            iFieldTR.setValue(iPosition, iValueTR)
        Next iPosition
        iFieldTR.setName(iFieldNameResult)

        ' The shared Db cursor is reset to the first record, as the other calculations here also
        ' do before publishing Result.
        iDb.MoveFirst()
        iResultTR = New Recordset
        iResultTR.addField(iFieldTR)
        Me.Result = iResultTR
        Exit Sub

errHand:    ' Class is in Error.
        Err.Raise(1105, _
                    "Oscillator.TrueRange.UnexpectedError", _
                    "An unexpected error has occured")
    End Sub
End Class
