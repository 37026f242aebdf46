''' <summary>
''' Builds a negative volume index: a chained series that changes only on records whose volume is
''' below the previous record's. On those records it moves by the source's percentage change, scaled
''' by the previous index value. Calculate takes the volume field and the configured source (Close
''' by default) and seeds the first valid record. It then walks forward from the next record,
''' reading back the previous output so each value builds on the one before. The cursor is rewound
''' to the first record afterwards.
''' </summary>
Public Class TechnicalNEGV
    Inherits Technical

#Region "Local Const(s)"
    Public Const NEGV_STRING = "NEGV"

#End Region

#Region "Constructors"

    Public Sub New()
        Name = "Negative Volume"
        Symbol = NEGV_STRING
        Group = GroupTypes.Index
        Source = SourceTypes.Close
        Dim serie1 As LineSerie = New LineSerie(NEGV_STRING, Drawing.Color.BurlyWood)
        LineSeries.Add(serie1)
        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "The Negative Volume Index shows focus on periods when volume decreases from the previous period."
    End Sub

#End Region

#Region "Calculate Implementation"

    Public Overrides Sub Calculate()

        Dim dbMain As Database
        Dim fieldNEGV As New Field
        Dim NEGV As Double
        Dim currentVol As Field
        Dim currentNEGV As Field
        Dim i As Integer
        Dim records As Integer
        Dim fieldNameNEGV As String = NEGV_STRING
        Dim startPosition As Integer
        Dim startPositionNeg As Integer

        If FieldNameResult.Length = 0 Then
            fieldNameNEGV = NEGV_STRING
        Else
            fieldNameNEGV = FieldNameResult
        End If


        dbMain = Db
        currentVol = GetFieldSource(SourceTypes.Volume)
        currentNEGV = FieldSource
        records = dbMain.getRecordCount

        On Error GoTo EH

        fieldNEGV.initialize(records, fieldNameNEGV)

        startPosition = Me.GetStartRecord(currentNEGV)
        startPositionNeg = startPosition + 1
        dbMain.setPosition(startPositionNeg)
        ' Seeds the source's first valid record with 1. The chain reads the previous output, so
        ' this seed is its base.
        fieldNEGV.setValue(startPosition, 1)
        For i = startPositionNeg To records
            ' Only a strict drop in volume changes the index; equal or higher volume copies the
            ' previous value forward.
            If currentVol.getValue(dbMain.getPosition) < currentVol.getValue(dbMain.getPosition - 1) Then
                ' For example, a previous index of 1 and a source move from 100 to 110 on lower
                ' volume give 1 + 10 / 100 * 1 = 1.1.
                NEGV = fieldNEGV.getValue(dbMain.getPosition - 1) + (currentNEGV.getValue(dbMain.getPosition) - currentNEGV.getValue(dbMain.getPosition - 1)) / currentNEGV.getValue(dbMain.getPosition - 1) * fieldNEGV.getValue(dbMain.getPosition - 1)
            Else
                NEGV = fieldNEGV.getValue(dbMain.getPosition - 1)
            End If
            fieldNEGV.setValue(dbMain.getPosition(), NEGV)
            dbMain.MoveNext()
        Next
        dbMain.MoveFirst()

        Dim rstNegVol As New Recordset
        rstNegVol.addField(fieldNEGV)
        Me.Result = rstNegVol
        Exit Sub

EH:
        Err.Raise(1105, "Index.NegativeVolumeIndex.UnexpectedError", "An unexpected error has occured")

    End Sub

#End Region

End Class
