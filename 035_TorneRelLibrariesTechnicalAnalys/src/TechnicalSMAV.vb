' Computes a simple moving average by summing, for each record, the Periods source values that end
' at it and dividing by Periods. The database cursor is walked backwards through each window and
' reset to the record afterwards. A null inside a window is replaced by the last non-null value
' read. A non-zero LastSignalPrice replaces the newest value of the last window, and in FutureMode
' the record count grows by one for it. A PartialRecords run with a cached field recomputes only
' the last record.
#Region "Imports"
Imports System
Imports System.Drawing


#End Region

Public Class TechnicalSMAV
    Inherits Technical

    Public Const SMAV_STRING = "SMAV"

    ''' <summary>
    ''' Calculate reads Periods at index 0 and Shifts at index 1.
    ''' </summary>
    Public Sub New()
        Me.Name = "Simple Moving Average"
        Me.Symbol = SMAV_STRING
        Me.Group = GroupTypes.MovingAverage
        Me.Source = SourceTypes.Close
        Dim tParameter As Parameter
        Dim tLineSerie As LineSerie

        tParameter = New Parameter("Periods", 14, 65500, 1, 1)
        Me.Parameters.Add(tParameter)
        tParameter = New Parameter("Shifts", 0, 65500, -65500, 1)
        Me.Parameters.Add(tParameter)

        tLineSerie = New LineSerie(SMAV_STRING, GetRandomColor)
        Me.LineSeries.Add(tLineSerie)

        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = True
        Me.SupportOverlays = True
        Me.isOverlaysOnly = True
        Me.Description = "The Simple Moving Average is simply an average of values over a specified period of time."
        Me.UsingPRSTFEX = True
        Me.exceptUsing = False
        Me.isSignal = True
    End Sub

    ''' <summary>
    ''' Exceptions are caught and not rethrown, so a failed calculation raises nothing to the
    ''' caller.
    ''' </summary>
    Overloads Overrides Sub Calculate()
        Try
            Dim tDB As Database
            Dim tFieldSource As Field
            Dim tFieldResult As Field
            Dim tPeriods As Single
            Dim tShift As Single
            Dim tResult As Recordset
            Dim tRecordCount As Integer
            Dim tStartRecord As Integer
            Dim tEndRecord As Integer
            Dim tSMAV As Double
            Dim tTotalSMAV As Double
            Dim i As Integer
            Dim tValue As Double
            Dim ptValue As Double
            Dim z As Integer
            Dim tFieldResultSmooth As Field
            Dim tFieldnameCalculate As String

            If Me.FieldResult Is Nothing Then
                tFieldnameCalculate = SMAV_STRING
            Else
                tFieldnameCalculate = Me.FieldResult.Fieldname
            End If

            tDB = Db
            tPeriods = Parameters(0).Value
            tShift = Parameters(1).Value
            tFieldSource = FieldSource

            LineSeries(0).DisplayName = String.Format(".{0}({1},{2}) {3}", SMAV_STRING, GetStringShortSource(tFieldSource.Fieldname), tPeriods, getOptionalString)

            ' With a signal price in FutureMode, the result holds one record more than the source.
            If LastSignalPrice <> 0 AndAlso Me.SignalPriceMode = SignalPriceModes.FutureMode Then
                tRecordCount = tFieldSource.GetRecordCount + 1
            Else
                tRecordCount = tFieldSource.GetRecordCount
            End If

            tStartRecord = GetStartRecord(tFieldSource)

            'Calculate Shifting
            If tPeriods > 1 Then
                ' Periods 14 from a start of 0 gives record 13 as the first full window. Periods 1
                ' or less starts at the first record.
                tEndRecord = tStartRecord + tPeriods - 1
            Else
                tEndRecord = tStartRecord
            End If
            Dim tValueZero As Double
            tValueZero = 0
            ptValue = 0

            Dim t_selisih As Integer
            ' t_selisih is the last index the loop processes.
            If LastSignalPrice <> 0 AndAlso Me.SignalPriceMode = SignalPriceModes.FutureMode Then
                t_selisih = tRecordCount
            Else
                t_selisih = tRecordCount - 1
            End If

            'Create SMAV field
            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(tFieldnameCalculate) Then
                tFieldResult = CalculateFields(tFieldnameCalculate)
                ' A grown record count appends one null slot, and only the last index is then
                ' recomputed.
                If Not tRecordCount = tFieldResult.Items.Count Then
                    tFieldResult.Items.Add(ToString(NULL_VALUE))
                End If
                tEndRecord = t_selisih
            Else
                tFieldResult = New Field(tFieldnameCalculate, tRecordCount)
            End If
            tDB.SetPosition(tEndRecord)

            For z = tEndRecord To t_selisih
                tTotalSMAV = 0
                ' A null last source value with no signal price skips that record: nothing is
                ' written and the cursor does not move.
                If tFieldSource.GetValue(z) = NULL_VALUE AndAlso z = t_selisih AndAlso LastSignalPrice = 0 Then
                    ptValue = tFieldSource.GetValue(z)
                Else
                    For i = 1 To tPeriods
                        ' Only the first value read, which is the newest in the window, is
                        ' replaced, and only in the last window.
                        If LastSignalPrice <> 0 AndAlso i = 1 AndAlso z = t_selisih Then
                            ptValue = Convert.ToDouble(LastSignalPrice)
                        Else
                            ptValue = tFieldSource.GetValue(tDB.GetPosition)
                        End If

                        ' tValueZero is not reset between windows. Because reading goes backwards,
                        ' a null takes the value of a later record in the same window, or the last
                        ' one carried over. A null before any non-null value counts as 0.
                        If Not ptValue = NULL_VALUE Then
                            tValueZero = ptValue
                        Else
                            ptValue = tValueZero
                        End If
                        tTotalSMAV = tTotalSMAV + ptValue
                        ' The cursor stops at tStartRecord, so a window longer than the records
                        ' available repeats the value at the start.
                        If tDB.GetPosition > tStartRecord Then
                            tDB.MovePrevious()
                        End If
                    Next

                    If CalculateValues.ContainsKey("Recordcount") Then
                        CalculateValues("Recordcount") = tRecordCount
                    Else
                        CalculateValues.Add("Recordcount", tRecordCount)
                    End If

                    ' The cursor is put back on record z, which the window walk had moved behind.
                    tDB.SetPosition(z)

                    ' Worked: Periods 3 with 10, 11 and 15 gives 36 / 3 = 12.
                    tSMAV = tTotalSMAV / tPeriods

                    If tDB.GetPosition >= 0 AndAlso tDB.GetPosition <= t_selisih Then
                        If Me.IsNotNullResult = False AndAlso Not tSMAV = NULL_VALUE Then
                            Me.IsNotNullResult = True
                        End If
                        tFieldResult.SetValue(Me.Db.GetPosition, CDbl(tSMAV))
                    End If
                    ' The cursor moves to z + 1 so the next window begins at its own record.
                    tDB.MoveNext()
                End If
            Next

            If CalculateFields.ContainsKey(tFieldResult.Fieldname) Then
                CalculateFields.Item(tFieldResult.Fieldname) = tFieldResult
            Else
                CalculateFields.Add(tFieldResult.Fieldname, tFieldResult)
            End If

            tFieldResultSmooth = tFieldResult

            If Not tShift = 0 Then
                ReplaceShift(tFieldResultSmooth, tShift)
            End If

            If Not Result Is Nothing Then
                Result.Dispose()
                ' Result is cleared before it is rebuilt.
                Result = Nothing
            End If
            tResult = New Recordset
            tResult.AddField(tFieldResultSmooth)
            UpdateFiledInfo(tFieldResultSmooth)
            Result = tResult
        Catch ex As Exception
        End Try
    End Sub
End Class
