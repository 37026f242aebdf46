' Computes a price-volume trend: a running total of each record's volume weighted by the source's
' fractional change from the previous record. Calculate starts one record after the source's first
' valid record and moves the cursor one record per step. The previous output value decides whether
' a new term is added to it or starts the total afresh. The output takes FieldNameResult or "PVT",
' and the cursor is rewound at the end.
Imports System.Math

Public Class TechnicalPVT
    Inherits Technical

#Region "Local Const(s)"
    Public Const PVT_STRING = "PVT"

#End Region

#Region "Constructors"

    Public Sub New()
        Name = "Price Volume Trend"
        Symbol = PVT_STRING
        Group = GroupTypes.Index
        Source = SourceTypes.Close
        Dim serie1 As LineSerie = New LineSerie(PVT_STRING, Drawing.Color.Firebrick)
        LineSeries.Add(serie1)
        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "The Price and Volume Trend index is closely related to the On Balance Volume index."
    End Sub

#End Region

#Region "Calculate Implementation"

    Public Overrides Sub Calculate()

        Dim dbMain As Database
        Dim fieldPVT As New Field
        Dim volumeOscilator As Double
        Dim currentCAV As Field
        Dim currentVol As Field
        Dim i As Integer
        Dim records As Integer
        Dim fieldNamePVT As String = PVT_STRING
        Dim PRstart As Integer
        Dim valueposition As Integer


        On Error GoTo EH

        If FieldNameResult.Length = 0 Then
            fieldNamePVT = PVT_STRING
        Else
            fieldNamePVT = FieldNameResult
        End If


        dbMain = Db
        currentCAV = FieldSource
        currentVol = GetFieldSource(SourceTypes.Volume)
        records = dbMain.getRecordCount
        fieldPVT.initialize(records, fieldNamePVT)
        PRstart = Me.GetStartRecord(currentCAV)
        valueposition = PRstart + 1

        dbMain.setPosition(valueposition)

        For i = valueposition To records
            ' When the previous output holds a value, the new term is added to it. When that
            ' output equals NULL_VALUE, the term stands alone, which restarts the total.
            If fieldPVT.getValue(dbMain.getPosition - 1) <> NULL_VALUE Then
                ' For example, the source moves from 100 to 102 on volume 1000, adding 0.02 * 1000
                ' = 20; a previous total of 50 becomes 70.
                volumeOscilator = (currentCAV.getValue(dbMain.getPosition) - currentCAV.getValue(dbMain.getPosition - 1)) / currentCAV.getValue(dbMain.getPosition - 1) * currentVol.getValue(dbMain.getPosition) + fieldPVT.getValue(dbMain.getPosition - 1)

            Else : volumeOscilator = (currentCAV.getValue(dbMain.getPosition) - currentCAV.getValue(dbMain.getPosition - 1)) / currentCAV.getValue(dbMain.getPosition - 1) * currentVol.getValue(dbMain.getPosition)
            End If

            fieldPVT.setValue(dbMain.getPosition, volumeOscilator)

            dbMain.MoveNext()
        Next
        dbMain.MoveFirst()

        Dim rstPrVolTrend As New Recordset
        rstPrVolTrend.addField(fieldPVT)
        Me.Result = rstPrVolTrend

        Exit Sub

EH:
        Err.Raise(1105, "Index.PriceVolumeTrend.UnexpectedError", "An unexpected error has occured")

    End Sub

#End Region

End Class
