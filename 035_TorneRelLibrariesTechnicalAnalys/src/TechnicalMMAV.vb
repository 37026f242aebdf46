' Computes a modified moving average, an exponential-style average whose weight is 1 / Periods. A
' full run seeds the first value with the plain average of the first Periods source values. It
' then steps forward with last + (value - last) / Periods, moving the database cursor in step with
' the loop index. A PartialRecords run recomputes only the last record, starting from an average
' saved in CalculateValues, and the unshifted field is cached in CalculateFields for that run.
Imports System.Drawing

Public Class TechnicalMMAV
    Inherits Technical

    Public Const MMAV_STRING = "MMAV"

    ''' <summary>
    ''' Calculate reads Periods at index 0 and Shifts at index 1, so the parameter order matters.
    ''' </summary>
    Public Sub New()
        Me.Name = "Modified Moving Average"
        Me.Symbol = MMAV_STRING
        Me.Group = GroupTypes.MovingAverage
        Me.Source = SourceTypes.Close
        Dim tParameter As Parameter
        Dim tLineSerie As LineSerie

        tParameter = New Parameter("Periods", 14, 65500, 1, 1)
        Me.Parameters.Add(tParameter)
        tParameter = New Parameter("Shifts", 0, 65500, -65500, 1)
        Me.Parameters.Add(tParameter)

        tLineSerie = New LineSerie(MMAV_STRING, Color.AliceBlue)
        Me.LineSeries.Add(tLineSerie)

        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = True
        Me.Description = "An Modified Moving Average is similar to a Exponential Moving Average. Exponential Value of MMAV is 1 divide by periods"
        Me.UsingPRSTFEX = True
        Me.SupportOverlays = True
        Me.isOverlaysOnly = True
        Me.exceptUsing = False
        Me.isSignal = True
    End Sub

    ''' <summary>
    ''' Any runtime error jumps to errorHandler and is replaced by a single generic error.
    ''' </summary>
    Overloads Overrides Sub Calculate()
        On Error GoTo errorHandler

        Dim tDB As Database
        Dim tFieldSource As Field
        Dim tFieldResult As Field
        Dim tPeriods As Single
        Dim tShift As Single
        Dim tResult As Recordset
        Dim tRecordCount As Integer
        Dim tStartRecord As Integer
        Dim tEndRecord As Integer
        Dim tMMAV As Double
        Dim tTotalMMAV As Double
        Dim tLastMMAV As Double
        Dim cPrevMMA As Double
        Dim tValue As Double
        Dim tMultiplier As Double
        Dim tFieldResultReset As Field
        Dim tResultReset As Recordset
        Dim tIndex As Integer
        Dim tFieldnameCalculate As String
        Dim tPartialRun As Boolean

        If Me.FieldResult Is Nothing Then
            tFieldnameCalculate = MMAV_STRING
        Else
            tFieldnameCalculate = Me.FieldResult.Fieldname
        End If

        tDB = Db
        tFieldSource = FieldSource
        tPeriods = Parameters(0).Value
        tShift = Parameters(1).Value

        LineSeries(0).DisplayName = String.Format(".{0}({1},{2}) {3}", MMAV_STRING, GetStringShortSource(tFieldSource.Fieldname), tPeriods, getOptionalString)

        tRecordCount = tDB.GetRecordCount

        tStartRecord = GetStartRecord(tFieldSource)
        ' The first averaged record is the last one of the first full window: a start of 0 and
        ' Periods 14 give record 13.
        tEndRecord = tStartRecord - 1
        ' Periods 14 gives a weight of about 0.0714.
        tMultiplier = 1 / tPeriods
        'Create MMAV field
        tEndRecord = tPeriods + tEndRecord
        If CalculateMode = CalculationModes.PartialRecords AndAlso
           CalculateFields.ContainsKey(tFieldnameCalculate) Then

            tFieldResult = CalculateFields(tFieldnameCalculate)
            tPartialRun = True
            ' On a new record, the previous average is LastMMA, the value at the old last record,
            ' and it also becomes PrevMMA. On an unchanged count, the last record is redone from
            ' PrevMMA, the value before it, so repeated recalculation of the last record does not
            ' compound.
            If Not tRecordCount = tFieldResult.Items.Count Then
                tFieldResult.Items.Add(ToString(NULL_VALUE))
                tLastMMAV = CalculateValues("LastMMA")
                CalculateValues("PrevMMA") = CalculateValues("LastMMA")
            Else
                tLastMMAV = CalculateValues("PrevMMA")
            End If
            tEndRecord = tRecordCount - 1
        Else
            tFieldResult = New Field(tFieldnameCalculate, tRecordCount)
        End If
        tDB.SetPosition(tEndRecord)
        For i As Integer = tEndRecord To tRecordCount - 1

            ' The seed is used only for the first record of a full run. Null source values add
            ' nothing but the sum is still divided by the full
            ' Periods.
            If i = tEndRecord AndAlso Not tPartialRun Then
                ' Worked seed: Periods 3 with 10, 20, 30 gives 20. With the 20 null, it gives 40 /
                ' 3, about 13.33.
                tTotalMMAV = 0
                For j = 0 To tPeriods - 1
                    tDB.SetPosition(i - j)
                    If Not tFieldSource.GetValue(tDB.GetPosition) = NULL_VALUE Then
                        tTotalMMAV += tFieldSource.GetValue(tDB.GetPosition)
                    End If
                Next
                tMMAV = tTotalMMAV / tPeriods
                ' The seed loop walked the cursor backwards, so it is put back on the seed record
                ' before writing.
                tDB.SetPosition(tEndRecord)
            Else
                tValue = tFieldSource.GetValue(tDB.GetPosition)
                ' Worked: a last value of 100, a value of 114 and Periods 14 give 100 + 14 / 14 =
                ' 101. A null value keeps whatever tMMAV held, which in a full run is the previous
                ' record's average.
                If Not tValue = NULL_VALUE AndAlso Not tLastMMAV = NULL_VALUE Then
                    tMMAV = tLastMMAV + (tMultiplier * (tValue - tLastMMAV))
                End If
            End If
            If tDB.GetPosition >= 0 AndAlso tDB.GetPosition <= tRecordCount Then
                If Me.IsNotNullResult = False AndAlso Not tMMAV = NULL_VALUE Then
                    Me.IsNotNullResult = True
                End If

                tFieldResult.SetValue(tDB.GetPosition, tMMAV)
            End If


            tLastMMAV = tMMAV

            ' Records before the last save their average as PrevMMA, and the last saves it as
            ' LastMMA; a partial run picks one of the two.
            If Not i = tRecordCount - 1 Then
                If CalculateValues.ContainsKey("PrevMMA") Then
                    CalculateValues("PrevMMA") = tLastMMAV
                Else
                    CalculateValues.Add("PrevMMA", tLastMMAV)
                End If
            Else
                If CalculateValues.ContainsKey("LastMMA") Then
                    CalculateValues("LastMMA") = tLastMMAV
                Else
                    CalculateValues.Add("LastMMA", tLastMMAV)
                End If
            End If

            ' Moving on keeps the cursor on record i + 1 for the next read.
            tDB.MoveNext()
        Next
        If CalculateFields.ContainsKey(tFieldnameCalculate) Then
            CalculateFields.Item(tFieldnameCalculate) = tFieldResult
        Else
            CalculateFields.Add(tFieldnameCalculate, tFieldResult)
        End If
        tFieldResultReset = tFieldResult

        ' ReplaceShift receives this separate Field, so the field kept in CalculateFields for
        ' partial runs is not passed to it.
        tFieldResultReset = New Field(tFieldnameCalculate, tFieldResult.GetRecordCount)
        For tIndex = 0 To tFieldResult.GetRecordCount - 1
            tFieldResultReset.Items(tIndex) = tFieldResult.Items(tIndex)
        Next

        If Not tShift = 0 Then
            ReplaceShift(tFieldResultReset, tShift)
        End If

        If Not Result Is Nothing Then
            Result.Dispose()
        End If

        tResult = New Recordset
        tResult.AddField(tFieldResultReset)
        UpdateFiledInfo(tFieldResultReset)
        Result = tResult
        Exit Sub

errorHandler:
        Err.Raise(vbObjectError + 1105, "MovingAverage.ModifiedMovingAverage.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
