' Produces a running total of a swing index series. The swing index comes from a TechnicalSWG
' instance that is cached in CalculateTechnicals under "SWG" and recalculated on each call; its
' "SI" column is then added up record by record. CalculateValues also keeps "PrevValue", the total
' through the second-to-last record, and "LastValue", the total through the last record. These let
' a PartialRecords call recompute only the newest record without re-adding the whole history. Any
' runtime error after the handler is armed becomes error 1105.
Imports System.Drawing

Public Class TechnicalACCS
    Inherits Technical

    Public Const ACCS_STRING As String = "ACCS"

    Public Sub New()
        Name = "Accumulative Swing"
        Symbol = ACCS_STRING
        Group = GroupTypes.Index

        Dim p As New Parameter("Limit Move Value", 3, 30000, 0.05, 0.05)
        Parameters.Add(p)
        Dim ls As New LineSerie(ACCS_STRING, Color.BurlyWood)
        LineSeries.Add(ls)

        LineSize = LineSizes.Thin

        CreateOnDefaultPanel = False
        Description = "The Accumulation Swing Index (Wilder) is a cumulative total of the Swing Index."
        Me.UsingPRSTFEX = True
    End Sub

#Region "ICalculate Interface Implementation"

    Public Overrides Sub Calculate()
        Dim fieldResultName As String

        If Me.FieldResult Is Nothing Then
            fieldResultName = ACCS_STRING
        Else
            fieldResultName = Me.FieldResult.Fieldname
        End If

        Dim currentDb As Database = Me.Db

        'get technical parameters
        Dim LimitMoveValue As Single = Parameters(0).Value

        'get contents of the specified fields
        LineSeries(0).DisplayName = String.Format(".{0} {1}", ACCS_STRING, getOptionalString())

        'get technical parameters
        Dim numRecords As Integer = currentDb.GetRecordCount()

        Dim swgTech As Technical = Nothing

        ' A cached SWG is reused and recalculated in partial mode. Otherwise a new one is given
        ' the Limit Move Value, writes to a column named "SI" (the name read below), and is then
        ' cached.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("SWG") Then
            swgTech = CalculateTechnicals("SWG")
            swgTech.CalculateMode = CalculationModes.PartialRecords
            swgTech.Db = Me.Db
            swgTech.Calculate()
        Else
            swgTech = New TechnicalSWG()
            Dim tech As Technical = swgTech
            tech.Db = Me.Db
            tech.Parameters(0).Value = LimitMoveValue
            tech.FieldResult = New Field("SI", numRecords)
            tech.Calculate()
            tech = Nothing

            If CalculateTechnicals.ContainsKey("SWG") Then
                CalculateTechnicals("SWG") = swgTech
            Else
                CalculateTechnicals.Add("SWG", swgTech)
            End If
        End If

        Dim rstechSWG As Recordset = swgTech.Result

        On Error GoTo ErrorHandler
        Dim startPos As Integer = 2 ' week 2

        ' Now, it is the number of the record after the last one in which
        ' we encountered an error
        Dim start As Integer = startPos

        ' The total is seeded with the swing index of record 1, and accumulation begins at
        ' record 2.
        Dim accswi As Double = Convert.ToDouble(rstechSWG.GetValue("SI", 1))

        Dim accswIField As Field = Nothing
        ' A reused column with fewer items than records means a new record has arrived, so the
        ' total resumes from LastValue, which also becomes PrevValue. Equal counts mean the last
        ' record is being recomputed, so the total restarts from PrevValue. Example: SI values 5,
        ' -2 and 4 at records 1 to 3 leave PrevValue 3 and LastValue 7. A new record with SI 1
        ' then gives 8, while a revised last SI of 6 gives 3+6 = 9.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(fieldResultName) AndAlso CalculateFields(fieldResultName) IsNot Nothing Then
            accswIField = CalculateFields(fieldResultName)

            If numRecords <> accswIField.Items.Count Then
                accswIField.Items.Add(NULL_VALUE)
                accswi = Me.CalculateValues("LastValue")
                Me.CalculateValues("PrevValue") = Me.CalculateValues("LastValue")
            Else
                accswi = Me.CalculateValues("PrevValue")
            End If

            start = numRecords - 1
        Else
            accswIField = New Field(fieldResultName, numRecords)
        End If

        ' The loop reads and writes at the database cursor position. That position starts at start
        ' and is advanced by MoveNext at the end of every iteration.
        currentDb.SetPosition(start)

        For i As Integer = start To numRecords - 1
            accswi += Convert.ToDouble(rstechSWG.GetValue("SI", currentDb.GetPosition()))

            ' IsNotNullResult flips to True on the first total that differs from NULL_VALUE and is
            ' not reset here.
            If Me.IsNotNullResult = False AndAlso accswi <> NULL_VALUE Then
                Me.IsNotNullResult = True
            End If

            accswIField.SetValue(currentDb.GetPosition(), accswi)

            ' Every record but the last updates PrevValue, so after a full pass PrevValue holds
            ' the total through record numRecords-2 and LastValue holds the total through the
            ' final record.
            If i <> (numRecords - 1) Then
                If Me.CalculateValues.ContainsKey("PrevValue") Then
                    Me.CalculateValues("PrevValue") = accswi
                Else
                    Me.CalculateValues.Add("PrevValue", accswi)
                End If
            Else
                If Me.CalculateValues.ContainsKey("LastValue") Then
                    Me.CalculateValues("LastValue") = accswi
                Else
                    Me.CalculateValues.Add("LastValue", accswi)
                End If
            End If

            currentDb.MoveNext()
        Next


        If Me.Result IsNot Nothing Then
            Me.Result.Dispose()
        End If


        'build a recost containing the new values
        Dim rsResult As New Recordset()
        rsResult.AddField(accswIField)

        If Me.CalculateFields.ContainsKey(accswIField.Fieldname) Then
            Me.CalculateFields(accswIField.Fieldname) = accswIField
        Else
            Me.CalculateFields.Add(accswIField.Fieldname, accswIField)
        End If

        Result = rsResult


        ' Exit Sub keeps the normal path from falling into the error handler.
        Exit Sub
ErrorHandler:
        Err.Raise(1105, "Index.AccumulativeSwingIndex.UnexpectedError", "An unexpected error has occured", Nothing, Nothing)
    End Sub

#End Region
End Class
