' Computes the Price Volume Trend, a running total that adds each bar's percentage price change
' multiplied by its volume. Like the other indicators, it either rebuilds the field or, in partial
' mode, reuses the field cached in CalculateFields to compute only the last record. It then
' publishes the field as Result and caches it again.
Imports System.Drawing

Public Class TechnicalPVT
    Inherits Technical
    '@factory
    Public Const PVT_STRING As String = "PVT"

    Public Sub New()
        Name = "Price Volume Trend"
        Symbol = PVT_STRING
        Group = GroupTypes.Index
        Source = SourceTypes.Close
        Dim LineData As New LineSerie(PVT_STRING, Color.Firebrick)
        LineSeries.Add(LineData)
        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "The Price AndAlso Volume Trend index is closely related to the On Balance Volume index."
        UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        Dim oDb As Database    ' Used for storing database reference
        Dim FPVT As Field  ' Used for storing the output stream
        Dim fVolume As Field  ' Used for storing the input volume stream
        Dim PVTValue As Double
        Dim x, iRecordCount As Integer
        Dim oRs As Recordset
        Dim iStartPeriod, SI As Integer
        Dim CurrentField As Field

        Dim CurrentFieldName As String = PVT_STRING
        ' The handler is armed before any work, so field lookup failures are also rethrown as
        ' 1105.
        On Error GoTo Err_

        If FieldResult Is Nothing Then
            CurrentFieldName = PVT_STRING
        Else
            CurrentFieldName = FieldResult.Fieldname
        End If

        ' Get common fields 
        oDb = Me.Db
        CurrentField = Me.FieldSource

        fVolume = GetFieldSource(SourceTypes.Volume)

        ' Update plotter information
        LineSeries(0).DisplayName = String.Format(".{0} {1}", PVT_STRING, getOptionalString)
        iRecordCount = oDb.GetRecordCount()

        ' Calculate the required data on exception enable
        iStartPeriod = GetStartRecord(CurrentField)
        ' The first computed record is one after the start record, since each step divides by the
        ' previous price.
        SI = iStartPeriod + 1

        ' Calculate the PVT
        FPVT = Nothing

        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(CurrentFieldName) AndAlso CalculateFields(CurrentFieldName) IsNot Nothing Then
            FPVT = CalculateFields(CurrentFieldName)

            ' A new bar gets one appended NULL slot; with equal counts, the last bar is recomputed
            ' from the cached total before it.
            If iRecordCount <> FPVT.Items.Count Then
                FPVT.Items.Add(NULL_VALUE)
            End If

            SI = iRecordCount - 1
        Else
            FPVT = New Field(CurrentFieldName, iRecordCount)
        End If

        oDb.SetPosition(SI)

        For x = SI To iRecordCount - 1
            ' A bar with a missing price is skipped and its slot is left untouched; the next bar
            ' reads whatever is stored there as its previous total.
            If CurrentField.GetValue(oDb.GetPosition()) <> NULL_VALUE Then
                ' No seed value is written. When the previous total is NULL_VALUE, the sum
                ' restarts from the current term alone.
                If FPVT.GetValue(oDb.GetPosition() - 1) <> NULL_VALUE Then
                    ' Example: a price move from 50 to 51 on volume 1000 adds (1 / 50) * 1000 = 20
                    ' to the previous total.
                    PVTValue = (CurrentField.GetValue(oDb.GetPosition()) - CurrentField.GetValue(oDb.GetPosition() - 1)) / CurrentField.GetValue(oDb.GetPosition() - 1) * fVolume.GetValue(oDb.GetPosition()) + FPVT.GetValue(oDb.GetPosition() - 1)
                Else
                    PVTValue = (CurrentField.GetValue(oDb.GetPosition()) - CurrentField.GetValue(oDb.GetPosition() - 1)) / CurrentField.GetValue(oDb.GetPosition() - 1) * fVolume.GetValue(oDb.GetPosition())
                End If

                If IsNotNullResult = False AndAlso PVTValue <> NULL_VALUE Then
                    IsNotNullResult = True
                End If

                FPVT.SetValue(oDb.GetPosition(), PVTValue)
            End If
            oDb.MoveNext()
        Next

        If Result IsNot Nothing Then
            Result.Dispose()
        End If
        oRs = New Recordset()
        oRs.AddField(FPVT)

        If Me.CalculateFields.ContainsKey(FPVT.Fieldname) Then
            Me.CalculateFields(FPVT.Fieldname) = FPVT
        Else : Me.CalculateFields.Add(FPVT.Fieldname, FPVT)
        End If

        Result = oRs
        Exit Sub

Err_:
        ' Do not display error message. Exception can be handled at the Source directly
        Err.Raise(1105, "Index.PriceVolumeTrend.UnexpectedError", "An unexpected error has occured")

    End Sub

End Class
