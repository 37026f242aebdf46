' Computes Bear Power: each record's low minus a moving average of the source field, shown as a
' histogram. GetMovingTechnical builds the moving average (exponential by default through MAType)
' into a column named "EMA1" and caches it in CalculateTechnicals under "EMA1". In PartialRecords
' mode the cached instance is re-pointed at the current database and source, then recalculated.
' The output column and the moving-average column are both stored in CalculateFields, and any
' runtime error becomes error 1105.
Imports System.Drawing

Public Class TechnicalBEARP
    Inherits Technical

    Public Const BEARP_STRING As String = "BEAR_P"

    Public Sub New()
        Name = "Bear Power"
        Symbol = BEARP_STRING
        Group = GroupTypes.Index

        Source = SourceTypes.Close

        Dim p As New Parameter("Periods", 13, 65500, 1, 1)
        Parameters.Add(p)

        Dim ls As New LineSerie(BEARP_STRING, Color.Red)
        ls.DisplayType = LineSerie.LineSerieTypes.Histogram
        LineSeries.Add(ls)

        LineSize = LineSizes.Medium
        Source = SourceTypes.Close

        MAType = MATypes.Exponential

        CreateOnDefaultPanel = False
        Description = "Bear Power should normally remain negative. But Dr. Alexander Elder suggests using the exponential moving averages slope to determine the market trend direction. He describes the best buy signals as being when bullish divergence occurs between Bear Power and price (i.e. lower lows in price and higher lows in Bear Power)"
        Me.UsingPRSTFEX = True
    End Sub

#Region "ICalculate Interface Implementation"

    Public Overrides Sub Calculate()
        On Error GoTo ErrorHandler
        'get technical parameters

        Dim fieldResultName As String

        If Me.FieldResult Is Nothing Then
            fieldResultName = BEARP_STRING
        Else
            fieldResultName = Me.FieldResult.Fieldname
        End If

        Dim currentDb As Database = Me.Db
        Dim fldSource As Field = Me.FieldSource
        ' Low always comes from its own field; Source only selects the series the moving average
        ' is built from.
        Dim fldLow As Field = GetFieldSource(SourceTypes.Low)

        'get contents of the specified fields
        LineSeries(0).DisplayName = String.Format(".{0} {1}", BEARP_STRING, getOptionalString())

        'get technical parameters
        Dim Periods As Single = Parameters(0).Value

        Dim numRecords As Integer = currentDb.GetRecordCount()

        Dim startPos As Integer = GetStartRecord(fldSource)

        ' Now, it is the number of the record after the last one in which
        ' we encountered an error
        Dim start As Integer = startPos + 1

        Dim tech As Technical = Nothing

        'we do need to calculate EMA first
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("EMA1") Then
            ' A cached average is brought up to date instead of rebuilt. It is switched to partial
            ' mode and given the current database and source, and the realtime flag is passed on
            ' only when this technical supports realtime calculation.
            tech = CalculateTechnicals("EMA1")
            tech.CalculateMode = CalculationModes.PartialRecords
            tech.Db = Me.Db
            If SupportRealtimePortalCalculation Then
                tech.EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
            End If
            tech.CustomFieldSource = Me.FieldSource
            tech.Calculate()
        Else
            ' Otherwise a new average over Periods records of the source is built with this
            ' technical's mode and realtime settings, then cached for the next call.
            tech = GetMovingTechnical(CType(MAType, MovingAverageType), Me.Db, fldSource, Periods, 0.65, New Field("EMA1"),
                                      Me.LastSignalPrice, Me.CalculateMode, SupportRealtimePortalCalculation, EnabledRealtimePortalCalculation, 0)

            If CalculateTechnicals.ContainsKey("EMA1") Then
                CalculateTechnicals("EMA1") = tech
            Else
                CalculateTechnicals.Add("EMA1", tech)
            End If
        End If

        Dim rstechEMA As Recordset = tech.Result

        Dim bearpField As Field = Nothing
        Dim prevBearP As Double

        ' In partial mode the column stored under "field1" is reused. It is grown by one
        ' NULL_VALUE slot when a record has been appended, so its indices match the database.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey("field1") Then
            bearpField = CalculateFields("field1")

            If numRecords <> bearpField.Items.Count Then
                bearpField.Items.Add(NULL_VALUE)
            End If

            start = numRecords - 1

            prevBearP = bearpField.GetValue(numRecords - 2)
        Else
            bearpField = New Field("field1", numRecords) 'PreBearPower
        End If

        Dim dLow As Double
        Dim dEMA As Double

        ' Values are written from index Periods onward, so earlier records are not written by this
        ' loop. Each call, partial or not, recomputes this whole range. Example: a low of 48
        ' against an average of 50 gives -2.
        For i As Integer = CInt(Periods) To (numRecords - 1)
            dLow = fldLow.GetValue(i)
            dEMA = rstechEMA.GetField("EMA1").GetValue(i)

            prevBearP = dLow - dEMA
            bearpField.SetValue(i, prevBearP)
        Next

        If Me.Result IsNot Nothing Then
            Me.Result.Dispose()
        End If

        'build a recost containing the new values
        Dim rsResult As New Recordset()
        rsResult.Fields.Add(bearpField)

        If Me.CalculateFields.ContainsKey(fieldResultName) Then
            Me.CalculateFields(fieldResultName) = bearpField
        Else
            Me.CalculateFields.Add(fieldResultName, bearpField)
        End If

        ' The moving-average column is also published in CalculateFields under its own field name.
        If Me.CalculateFields.ContainsKey(rstechEMA.GetField("EMA1").Fieldname) Then
            Me.CalculateFields(rstechEMA.GetField("EMA1").Fieldname) = rstechEMA.GetField("EMA1")
        Else
            Me.CalculateFields.Add(rstechEMA.GetField("EMA1").Fieldname, rstechEMA.GetField("EMA1"))
        End If

        Result = rsResult

        Exit Sub
ErrorHandler:
        Err.Raise(1105, "Index.BEARP.UnexpectedError", "An unexpected error has occured", Nothing, Nothing)
    End Sub

#End Region
End Class
