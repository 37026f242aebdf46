' Produces the time series moving average by running a TechnicalFORC indicator with the same
' period and copying its FORC field into this indicator's own field. The FORC indicator is cached
' in CalculateTechnicals and the output field in CalculateFields, so a partial run can recalculate
' the cached indicator and rewrite only the last slot. The copied field, shifted if asked, becomes
' the result, and any runtime error becomes error 1105.
Imports TorneRel.Libraries.Instrument
Imports TorneRel.Libraries.Security


''' <summary>
''' Determining the Time Series moving average
''' </summary>
Public Class TechnicalTSMAV : Inherits Technical

    Private Const TSMAV_STRING As String = "TSMAV"

    Sub New()
        Name = "TimeSeries Moving Average"
        Symbol = TSMAV_STRING
        Group = GroupTypes.MovingAverage
        Source = SourceTypes.Close

        Dim param As Parameter
        Dim ls As LineSerie

        '  Setup Parameters

        param = New Parameter("Periods", 14, 65500, 1, 1)
        Me.Parameters.Add(param)

        param = New Parameter("Shifts", 0, 65500, -65500, 1)
        Me.Parameters.Add(param)

        'Setup OK Lines

        ls = New LineSerie(TSMAV_STRING, System.Drawing.Color.AliceBlue)
        Me.LineSeries.Add(ls)
        Me.LineSize = LineSizes.Thin

        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = True
        Me.SupportOverlays = True
        Me.isOverlaysOnly = True

        Me.Description = "A Time Series Moving Average is similar to a Simple Moving Average, except that values are derived from " _
                       & "linear regression forecast values instead of raw values."

        Me.UsingPRSTFEX = True
        Me.exceptUsing = False
        Me.isSignal = True
    End Sub

    'Calculate the signal. Use custom Success code for error description
    Public Overrides Sub Calculate()
        Dim db As Database = Me.Db
        Dim SQAR As String = "SQAR"
        Dim FORC As String = "FORC"
        Dim SLOP As String = "SLOP"
        Dim ITCP As String = "ITCP"
        Dim period As Single = Me.Parameters(0).Value
        Dim shiftValue As Single = Me.Parameters(1).Value
        Dim FieldSource As Field = Me.FieldSource
        On Error GoTo l_Err
        Dim item As Integer
        Dim siz As Integer
        Dim data As Double
        Dim rsItem As Field
        Dim rs As Recordset
        Dim rs2 As Recordset

        Dim shift As Single
        Dim tech As Technical
        Dim index As Integer
        Dim start As Integer

        Dim S As String
        If FieldResult Is Nothing Then
            S = TSMAV_STRING
        Else
            S = FieldResult.Fieldname
        End If

        Me.LineSeries(0).DisplayName = String.Format(".{0}({1},{2}) {3}", TSMAV_STRING, GetStringShortSource(FieldSource.Fieldname), period, _
                                                     getOptionalString())

        ' The database record count sets both the output field size and the end of the copy loop.
        siz = db.GetRecordCount()
        ' The old result is disposed before any calculation, so it is already gone if a later step
        ' fails.
        If Not Me.Result Is Nothing Then
            Me.Result.Dispose()
        End If

        Dim StartDate As Integer = GetStartRecord(FieldSource)
        start = StartDate


        ' A partial run recalculates the cached FORC with the current database and source and
        ' copies only the last record, siz - 1; its period stays as it was set when it was built.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso _
              Me.CalculateTechnicals.ContainsKey("FORC") Then
            tech = Me.CalculateTechnicals("FORC")
            tech.CalculateMode = CalculationModes.PartialRecords
            tech.Db = Me.Db
            tech.CustomFieldSource = FieldSource
            tech.Calculate()
            start = siz - 1

        Else
            ' A full run builds a new FORC with this indicator's period, so its output uses the
            ' same window length.
            tech = New TechnicalFORC

            tech.Db = db
            tech.CustomFieldSource = FieldSource
            tech.Parameters(0).Value = period
            tech.Calculate()
            If Me.CalculateTechnicals.ContainsKey("FORC") Then
                Me.CalculateTechnicals("FORC") = tech
            Else
                Me.CalculateTechnicals.Add("FORC", tech)
            End If
        End If
        rs2 = tech.Result
        rsItem = Nothing
        ' A partial run reuses the stored field, appending one null slot when the record count has
        ' grown, and limits the copy to the last slot.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso _
            Me.CalculateFields.ContainsKey(S) Then
            rsItem = Me.CalculateFields(S)
            If siz <> rsItem.Items.Count Then
                rsItem.Items.Add(NULL_VALUE)
            End If
            start = siz - 1

        Else
            rsItem = New Field(S, siz)
        End If
        db.SetPosition(start)
        ' A full run copies from StartDate to the end, and slots before StartDate keep whatever
        ' the new field was created with; null FORC values are copied as they are.
        For item = start To siz - 1
            data = CDbl(rs2.GetValue(FORC, item))
            If item >= 0 AndAlso _
                item < siz Then

                ' The flag is raised only for a non-null value, and this method never lowers it.
                If IsNotNullResult = False AndAlso data <> NULL_VALUE Then
                    IsNotNullResult = True
                End If
                rsItem.SetValue(item, data)
            End If

        Next
        rs = New Recordset()
        If Not Me.Result Is Nothing Then
            Me.Result.Dispose()
        End If
        ' The field is stored under S so the next partial run can find and extend it.
        If Me.CalculateFields.ContainsKey(S) Then
            Me.CalculateFields(S) = rsItem
        Else
            Me.CalculateFields.Add(S, rsItem)
        End If
        Dim invest As Field
        invest = rsItem

        If shiftValue <> 0 Then
            ReplaceShift(invest, shiftValue)
        End If
        rs.AddField(invest)
        UpdateFiledInfo(invest)
        Me.Result = rs


        Exit Sub
' Any runtime error above jumps here and is replaced by error 1105 without the original details.
l_Err:
        Err.Raise(1105, "MovingAverage.TimeSeriesMovingAverage.UnexpectedError", "An unexpected error has occured")
    End Sub


End Class
