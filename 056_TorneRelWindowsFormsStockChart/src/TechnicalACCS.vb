' Accumulates a swing-index series into a running total and returns it as a one-field recordset.
' Calculate first runs a TechnicalSWG on the same record cursor with this indicator's limit-move
' value, then reads that helper's "SI" field. It walks from record 2 to the record count, adding
' each swing value to the running sum and writing the sum at the same position. The cursor is
' moved back to the first record before the result is stored.
Imports System.Math

Public Class TechnicalACCS
    Inherits Technical

#Region "Local Const(s)"
    Public Const ACCS_STRING = "ACCS"

#End Region

#Region "Constructors"

    Public Sub New()
        Name = "Accumulative Swing"
        Symbol = ACCS_STRING
        Group = GroupTypes.Index
        Dim param1 As Parameter = New Parameter("Limit Move Value", 10, 30000, 0.05, 0.05)
        Parameters.Add(param1)
        Dim serie1 As LineSerie = New LineSerie(ACCS_STRING, Drawing.Color.BurlyWood)
        LineSeries.Add(serie1)
        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "The Accumulation Swing Index (Wilder) is a cumulative total of the Swing Index."
    End Sub

#End Region

#Region "Calculate Implementation"

    Public Overrides Sub Calculate()

        Dim dbMain As Database
        Dim fieldACCS As New Field
        Dim limtMoveValue As Single
        Dim i As Integer
        Dim rsMain As Recordset
        Dim records As Integer
        Dim swiRst As Recordset
        Dim accSwingIndex As Double
        Dim fieldNameACCS As String
        Dim swingIndexTLA As New TechnicalSWG
        Dim accIndexResult As Recordset
        Dim positionstart As Integer

        ' An empty FieldNameResult falls back to the class symbol, so the output field is named
        ' "ACCS" unless the caller sets a name.
        If FieldNameResult.Length = 0 Then
            fieldNameACCS = ACCS_STRING
        Else
            fieldNameACCS = FieldNameResult
        End If

        dbMain = Db
        rsMain = Rs
        limtMoveValue = Parameters.Item(0).Value
        records = dbMain.getRecordCount
        ' Negative limit moves are rejected before any work is done. This check runs before On
        ' Error is set, so it raises error 1108 directly; zero passes.
        If limtMoveValue < 0 Then
            Err.Raise(1108, "Index.AccumulativeSwingIndex", "Invalid LimitMoveValue")
        End If
        swingIndexTLA.Db = dbMain
        swingIndexTLA.Parameters.Item(0).Value = limtMoveValue
        ' The helper's result field must be named "SI" because the accumulation loop reads it by
        ' that name.
        swingIndexTLA.FieldNameResult = "SI"
        swingIndexTLA.Calculate()
        swiRst = swingIndexTLA.Result
        fieldACCS.initialize(records, fieldNameACCS)

        ' Any runtime error from the helper result onward is reported as error 1105.
        On Error GoTo EH

        ' Output begins at record 2, so record 1 keeps whatever Field.initialize put there.
        positionstart = 2

        dbMain.setPosition(positionstart)

        Dim intAccSwingIndex As Double = 0

        For i = positionstart To records
            ' accSwingIndex starts at 0, so each output is the sum of SI from record 2 up to the
            ' current record. For example, SI values 5, -2 and 4 give 5, 3 and 7.
            accSwingIndex = accSwingIndex + swiRst.getValue("SI", dbMain.getPosition)
            fieldACCS.setValue(dbMain.getPosition, accSwingIndex)
            dbMain.MoveNext()
        Next
        ' Rewinds the shared cursor so the next user of it starts at the first record.
        dbMain.MoveFirst()

        accIndexResult = New Recordset
        accIndexResult.addField(fieldACCS)
        Me.Result = accIndexResult
        Exit Sub

EH:
        Err.Raise(1105, "Index.AccumulativeSwingIndex.UnexpectedError", "An unexpected error has occured")

    End Sub

#End Region

End Class
