' Computes on-balance volume: a running total that adds the record's volume when the source rises
' from the previous record and subtracts it when the source falls. Calculate uses the configured
' source (Close by default) and the volume field, and starts at the source's first valid record.
' It stores each running value in the output, so the next step can inspect the previous output.
' The result is a single field, and the cursor is rewound at the end.
Imports System.Math

Public Class TechnicalOBV
    Inherits Technical

#Region "Local Const(s)"
    Public Const OBV_STRING = "OBV"

#End Region

#Region "Constructors"

    Public Sub New()
        Name = "On Balance Volume"
        Symbol = OBV_STRING
        Group = GroupTypes.Index
        Source = SourceTypes.Close
        Dim serie1 As LineSerie = New LineSerie(OBV_STRING, Drawing.Color.BurlyWood)
        LineSeries.Add(serie1)
        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "The On Balance Volume indicator shows a relationship of price and volume as a momentum index."
    End Sub

#End Region

#Region "Calculate Implementation"

    Public Overrides Sub Calculate()

        Dim dbMain As Database
        Dim fieldOBV As New Field
        Dim onBalanceValue As Double
        Dim currentCAV As Field
        Dim currentVol As Field
        Dim i As Integer
        Dim records As Integer
        Dim fieldNameOBV As String
        Dim PRstart As Integer
        Dim valueposition As Integer


        On Error GoTo EH

        If FieldNameResult.Length = 0 Then
            fieldNameOBV = OBV_STRING
        Else
            fieldNameOBV = FieldNameResult
        End If


        dbMain = Db
        currentCAV = FieldSource
        currentVol = GetFieldSource(SourceTypes.Volume)
        records = dbMain.getRecordCount
        fieldOBV.initialize(records, fieldNameOBV)
        PRstart = Me.GetStartRecord(currentCAV)
        valueposition = PRstart

        dbMain.setPosition(valueposition)

        For i = valueposition To records

            ' On the first pass, a previous output of 0 is replaced by the previous record's
            ' volume before it is used.
            If i = valueposition AndAlso fieldOBV.getValue(dbMain.getPosition - 1) = 0 Then
                fieldOBV.setValue(dbMain.getPosition - 1, currentVol.getValue(dbMain.getPosition - 1))

            End If

            ' A previous output equal to NULL_VALUE restarts the total from the current record's
            ' volume.
            If fieldOBV.getValue(dbMain.getPosition - 1) = NULL_VALUE Then
                onBalanceValue = currentVol.getValue(dbMain.getPosition)

            ElseIf currentCAV.getValue(dbMain.getPosition - 1) < currentCAV.getValue(dbMain.getPosition) Then
                ' The running total lives in onBalanceValue, not in the output field. For example,
                ' from 500, a rise on volume 200 gives 700 and a fall gives 300.
                onBalanceValue = onBalanceValue + currentVol.getValue(dbMain.getPosition)

            ElseIf currentCAV.getValue(dbMain.getPosition) < currentCAV.getValue(dbMain.getPosition - 1) Then
                onBalanceValue = onBalanceValue - currentVol.getValue(dbMain.getPosition)

            Else
                ' An unchanged source copies the previous output. On the first pass, that output
                ' can be the previous record's volume written just above.
                onBalanceValue = fieldOBV.getValue(dbMain.getPosition - 1)

            End If

            fieldOBV.setValue(dbMain.getPosition, onBalanceValue)

            dbMain.MoveNext()
        Next
        dbMain.MoveFirst()

        Dim rstOnBalanceVol As New Recordset
        rstOnBalanceVol.addField(fieldOBV)
        Me.Result = rstOnBalanceVol

        Exit Sub

EH:
        Err.Raise(1105, "Index.OnBalanceVolume.UnexpectedError", "An unexpected error has occured")

    End Sub

#End Region

End Class
