' Computes the percentage change in volume over a look-back of Periods records. Calculate reads
' the volume field and starts at record Periods + 1. For each record it moves the cursor back by
' the period count to read the older volume, then forward again to read the current one. The
' output field and line series take their name from VROC_STRING rather than from FieldNameResult.
Imports System.Math

Public Class TechnicalVROC
    Inherits Technical

#Region "Constructors"

    ''' <summary>
    ''' This name is used both for the line series and for the output field.
    ''' </summary>
    Private Const VROC_STRING As String = "PROC"

    Public Sub New()
        Name = "Volume Rate Of Change"
        Symbol = "VROC"
        Group = GroupTypes.General

        Dim param1 As Parameter = New Parameter("Periods", 14, 65500, 1, 1)
        Parameters.Add(param1)
        Dim serie1 As LineSerie = New LineSerie(VROC_STRING, Drawing.Color.Crimson)
        LineSeries.Add(serie1)
        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "The Volume Rate of Change indicator shows clearly whether or not volume is trending in one direction or another."

    End Sub

#End Region

#Region "Calculate Implementation"

    Public Overrides Sub Calculate()

        Dim dbMain As Database
        Dim fieldVRoc As New Field
        Dim threshold As Single
        Dim currentVol As Double
        Dim i As Integer
        Dim records As Integer
        Dim rstResult As New Recordset
        Dim Periods As Integer
        Dim fieldNameVRoc As String = VROC_STRING
        Dim vldIndexes As Field
        Dim VRoc As Double

        On Error GoTo EH

        dbMain = Db
        threshold = Parameters.Item(0).Value
        vldIndexes = Me.GetFieldSource(Technical.SourceTypes.Volume)
        records = dbMain.getRecordCount
        fieldVRoc.initialize(records, fieldNameVRoc)
        ' Holds the first computed record: with 14 periods, record 15 is compared against record
        ' 1.
        Periods = threshold + 1
        dbMain.setPosition(Periods)
        For i = Periods To records
            ' The cursor jumps back by the period count to read the older volume and then returns,
            ' so the net cursor step per iteration is one record.
            dbMain.setPosition(dbMain.getPosition - threshold)
            currentVol = vldIndexes.getValue(dbMain.getPosition)

            dbMain.setPosition(dbMain.getPosition + threshold)
            ' When the older volume is 0 the division is skipped, and VRoc keeps the value from
            ' the previous pass, or 0 on the first.
            If currentVol <> 0 Then
                ' For example, an older volume of 1000 and a current volume of 1500 give 50.
                VRoc = (vldIndexes.getValue(dbMain.getPosition) - currentVol) / currentVol * 100
            End If

            fieldVRoc.setValue(i, VRoc)

            dbMain.MoveNext()
        Next
        dbMain.MoveFirst()
        rstResult.addField(fieldVRoc)
        Me.Result = rstResult

        Exit Sub

EH:
        Err.Raise(1105, "General.VolumeROC.UnexpectedError", "An unexpected error has occured")

    End Sub

#End Region

End Class
