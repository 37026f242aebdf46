' Computes a weighted moving average of the source field. The newest value in each window weighs
' period, the oldest weighs 1, and the weighted sum is divided by the total of the weights.
' Calculate stores the series in CalculateFields so a partial run can recompute only the last
' record, applies a nonzero Shifts value through ReplaceShift, and returns the field as the single
' field of Result. Any runtime error jumps to cleanup and is raised again as error 1105.
Imports System.Drawing

Public Class TechnicalWMAV
  Inherits Technical

  Public Const WMAV_STRING As String = "WMAV"

  Public Sub New()
    MyBase.New()
    Name = "Weighted Moving Average"
    Symbol = WMAV_STRING
    Group = GroupTypes.MovingAverage
    Source = SourceTypes.Close

    Dim objParam As Parameter

    objParam = New Parameter("Periods", 14, 65500, 1, 1)
    Parameters.Add(objParam)
    objParam = New Parameter("Shifts", 0, 65500, -65500, 1)
    Parameters.Add(objParam)

    Dim objLineSerie As LineSerie
    objLineSerie = New LineSerie(WMAV_STRING, Color.AliceBlue)
    LineSeries.Add(objLineSerie)

    LineSize = LineSizes.Thin
    CreateOnDefaultPanel = False
    CreateOnActivePanel = True

    SupportOverlays = True
    isOverlaysOnly = True

    Description = "A weighted moving average is designed to put more weight on recent data AndAlso less weight on past data. A weighted moving average is calculated by multiplying each of the previous day's data by a weight."
    UsingPRSTFEX = True
    exceptUsing = False

    isSignal = True
  End Sub

  Public Overrides Sub Calculate()
    Dim objDb As Database
    Dim dblTotalWeight As Double
    Dim i As Integer
    Dim period As Single
    Dim perioload As Single
    Dim MAField As Field, srcField As Field, objField As Field
    Dim r As Double
    Dim Recs As Recordset
    Dim startRecord As Integer, totalRecords As Integer
    Dim intPeriods As Integer, intShift As Integer, intCounter As Integer
    Dim fieldResultName As String

    If FieldResult Is Nothing Then
      fieldResultName = WMAV_STRING
    Else
      fieldResultName = FieldResult.Fieldname
    End If

    On Error GoTo cleanup

    objDb = Db
    srcField = FieldSource
    period = Parameters(0).Value
    perioload = Parameters(1).Value

    LineSeries(0).DisplayName = String.Format(".{0}({1},{2}) {3}", WMAV_STRING, GetStringShortSource(srcField.Fieldname), period, getOptionalString())

    totalRecords = objDb.GetRecordCount
    startRecord = GetStartRecord(srcField)

    ' The weight total is 1 + 2 + ... + period; for period 3 it is 6.
    For i = 1 To period
      dblTotalWeight += i
    Next

    ' intPeriods is the first record with a full window, counted from the start given by
    ' GetStartRecord. With a start of 0 and period 14, it is 13.
    intPeriods = period + startRecord - 1
    MAField = Nothing

    If (CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(fieldResultName)) Then
      MAField = CalculateFields.Item(fieldResultName)
      If totalRecords <> MAField.Items.Count Then
        MAField.Items.Add(TechnicalAnalysis.Technical.NULL_VALUE)
      End If
      startRecord = totalRecords - 1
    Else
      MAField = New Field(fieldResultName, totalRecords)
    End If

    objDb.SetPosition(startRecord)

    ' Example with period 3 and values 10, 20, 30 ending at intCounter: r = 3*30 + 2*20 + 1*10 =
    ' 140, and 140 / 6 is about 23.33. A NULL_VALUE in the window adds nothing, but the divisor
    ' stays the full weight total. In partial mode intPeriods keeps its earlier start, so the last
    ' record is computed only once it lies past the first full window.
    For intCounter = Math.Max(startRecord, intPeriods) To totalRecords - 1
      r = 0
      For intShift = 0 To period - 1
        If srcField.GetValue(intCounter - intShift) <> TechnicalAnalysis.Technical.NULL_VALUE Then _
          r += (period - intShift) * srcField.GetValue(intCounter - intShift)
      Next
      objDb.SetPosition(intCounter)
      r = r / dblTotalWeight
      If objDb.GetPosition >= 0 AndAlso objDb.GetPosition <= totalRecords Then
        If Not IsNotNullResult AndAlso r <> TechnicalAnalysis.Technical.NULL_VALUE Then
          IsNotNullResult = True
        End If
        MAField.SetValue(intCounter, r)
      End If

      If (objDb.GetPosition < totalRecords) Then objDb.MoveNext()
    Next

    If CalculateFields.ContainsKey(fieldResultName) Then
      CalculateFields.Item(fieldResultName) = MAField
    Else
      CalculateFields.Add(fieldResultName, MAField)
    End If

    objField = MAField
    ' The shift is applied after CalculateFields has already been updated with MAField.
    If perioload <> 0 Then
      ReplaceShift(objField, perioload)
    End If

    If Not Result Is Nothing Then Result.Dispose()
    Recs = New Recordset
    Recs.AddField(objField)
    UpdateFiledInfo(objField)
    Result = Recs

    Exit Sub
cleanup:
    Err.Raise(1105, "MovingAverage.WeightedMovingAverage.UnexpectedError", "An unexpected error has occured")
  End Sub
End Class
