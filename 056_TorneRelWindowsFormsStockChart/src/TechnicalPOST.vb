' Builds a positive volume index: a chained series that changes only on records whose volume is
' above the previous record's. On those records it moves by the source's percentage change, scaled
' by the previous index value. Calculate takes the configured source (Close by default) and the
' volume field, and seeds the first valid record. It then walks forward one record at a time,
' reading back the previous output so each value compounds on the last. The cursor is rewound to
' the first record when done.
Imports System.Math

Public Class TechnicalPOST
    Inherits Technical

#Region "Local Const(s)"
    Public Const POST_STRING = "POST"

#End Region

#Region "Constructors"

    Public Sub New()
        Name = "Positive Volume"
        Symbol = POST_STRING
        Group = GroupTypes.Index
        Source = SourceTypes.Close
        Dim serie1 As LineSerie = New LineSerie(POST_STRING, Drawing.Color.BurlyWood)
        LineSeries.Add(serie1)
        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "The Positive Volume Index shows focus on periods when volume increases from the previous period."
    End Sub

#End Region

#Region "Calculate Implementation"

    Public Overrides Sub Calculate()

        Dim dbMain As Database
        Dim fieldPOST As New Field
        Dim POST As Double
        Dim currentvolumeas1 As Field
        Dim currentpostas2 As Field
        Dim i As Integer
        Dim records As Integer
        Dim fieldNamePOST As String = POST_STRING
        Dim startPosition As Integer
        Dim startPositionPos As Integer

        If FieldNameResult.Length = 0 Then
            fieldNamePOST = POST_STRING
        Else
            fieldNamePOST = FieldNameResult
        End If


        dbMain = Db
        currentpostas2 = FieldSource
        currentvolumeas1 = GetFieldSource(SourceTypes.Volume)
        records = dbMain.getRecordCount

        On Error GoTo EH

        fieldPOST.initialize(records, fieldNamePOST)

        startPosition = Me.GetStartRecord(currentpostas2)
        startPositionPos = startPosition + 1
        dbMain.setPosition(startPositionPos)
        ' Seeds the source's first valid record with 1. The chain reads the previous output, so
        ' this seed is its base.
        fieldPOST.setValue(startPosition, 1)
        For i = startPositionPos To records
            ' Only a strict rise in volume changes the index; equal or lower volume copies the
            ' previous value forward.
            If currentvolumeas1.getValue(dbMain.getPosition) > currentvolumeas1.getValue(dbMain.getPosition - 1) Then
                ' For example, a previous index of 1.1 and a source move from 200 to 190 on higher
                ' volume give 1.1 + (-10 / 200) * 1.1 = 1.045.
                POST = fieldPOST.getValue(dbMain.getPosition - 1) + (currentpostas2.getValue(dbMain.getPosition) - currentpostas2.getValue(dbMain.getPosition - 1)) / currentpostas2.getValue(dbMain.getPosition - 1) * fieldPOST.getValue(dbMain.getPosition - 1)
            Else
                POST = fieldPOST.getValue(dbMain.getPosition - 1)
            End If
            fieldPOST.setValue(dbMain.getPosition(), POST)
            dbMain.MoveNext()
        Next
        dbMain.MoveFirst()

        Dim rstPostVol As New Recordset
        rstPostVol.addField(fieldPOST)
        Me.Result = rstPostVol

        Exit Sub

EH:
        Err.Raise(1105, "Index.PositiveVolumeIndex.UnexpectedError", "An unexpected error has occured")

    End Sub

#End Region

End Class
