' Calculate reads the base value once at the source's first valid record. It moves the cursor from
' the next record to the end, writing (value - base) / base * 100 at each position. It then
' rewinds the cursor and returns a single-field recordset named from FieldNameResult or "PERF".
Imports System.Math

''' <summary>
''' Percentage change of the source from its value at the source's first valid record.
''' </summary>
Public Class TechnicalPERF
    Inherits Technical

#Region "Local Const(s)"
    Public Const PERF_STRING = "PERF"

#End Region

#Region "Constructors"

    Public Sub New()
        Name = "Performance"
        Symbol = PERF_STRING
        Group = GroupTypes.Index
        Source = SourceTypes.Close
        Dim serie1 As LineSerie = New LineSerie(PERF_STRING, Drawing.Color.BurlyWood)
        LineSeries.Add(serie1)
        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "The Performance indicator calculates price performance as a normalized value or percentage."
    End Sub

#End Region

#Region "Calculate Implementation"

    Public Overrides Sub Calculate()

        Dim dbMain As Database
        Dim fieldPERF As New Field
        Dim perf As Double
        Dim currentPosition As Field
        Dim i As Integer
        Dim records As Integer
        Dim fieldNamePERF As String = PERF_STRING
        Dim PRstart As Integer
        Dim valueposition As Integer
        Dim initialValue As Double

        On Error GoTo EH

        If FieldNameResult.Length = 0 Then
            fieldNamePERF = PERF_STRING
        Else
            fieldNamePERF = FieldNameResult
        End If

        dbMain = Db
        currentPosition = FieldSource
        records = dbMain.getRecordCount
        fieldPERF.initialize(records, fieldNamePERF)

        PRstart = Me.GetStartRecord(currentPosition)
        ' Output starts one record after the base, so the base record keeps the value
        ' Field.initialize gave it.
        valueposition = PRstart + 1
        dbMain.setPosition(valueposition)

        ' The base is the source's first valid record.
        initialValue = currentPosition.getValue(PRstart)

        For i = valueposition To records
            ' For example, with a base of 50, a value of 60 gives 20 and a value of 45 gives -10.
            perf = (currentPosition.getValue(dbMain.getPosition) - initialValue) / initialValue * 100
            fieldPERF.setValue(dbMain.getPosition, perf)
            dbMain.MoveNext()
        Next
        dbMain.MoveFirst()

        Dim rstPerf As New Recordset
        rstPerf.addField(fieldPERF)
        Me.Result = rstPerf

        Exit Sub

EH:
        Err.Raise(1105, "Index.Performance.UnexpectedError", "An unexpected error has occured")

    End Sub

#End Region

End Class
