' Computes Welles Wilder smoothing of the source field. The mean of the first period values seeds
' the record that ends that window, and each later record becomes (previous * (period - 1) +
' value) / period. Calculate keeps the running value in CalculateValues under PrevValue and
' LastValue so partial runs can continue from it. It also stores the series in CalculateFields,
' applies a nonzero Shifts value through ReplaceShift, and returns the field as Result. A runtime
' error is raised again as error 1105.
Imports System.Drawing

Public Class TechnicalWWS
  Inherits Technical

  Public Const WWS_STRING As String = "WWS"

  Public Sub New()
    MyBase.New()
    Name = "WellesWilder Smoothing"
    Symbol = WWS_STRING
    Group = GroupTypes.MovingAverage
    Source = SourceTypes.Close

    Dim objParam As Parameter

    objParam = New Parameter("Periods", 14, 65500, 2, 1)
    Parameters.Add(objParam)
    objParam = New Parameter("Shifts", 0, 65500, -65500, 1)
    Parameters.Add(objParam)

    Dim objLineSerie As LineSerie
    objLineSerie = New LineSerie(WWS_STRING, Color.AliceBlue)
    LineSeries.Add(objLineSerie)

    LineSize = LineSizes.Thin
    CreateOnDefaultPanel = False
    CreateOnActivePanel = True

    SupportOverlays = True
    isOverlaysOnly = True

    Description = "The Welles Wilder's Smoothing indicator is similar to an exponential moving average. The indicator does not use the standard exponential moving average formula. Welles Wilder described 1/14 of today's data + 13/14 of yesterday's average as a 14-day exponential moving average."
    UsingPRSTFEX = True
    exceptUsing = False

    isSignal = True
  End Sub

  Public Overrides Sub Calculate()
    Dim pv As Double
    Dim period As Single
    Dim perioload As Single
    Dim MAField As Field, srcField As Field, fieldShift As Field
    Dim r As Double
    Dim Recs As Recordset
    Dim startRecord As Integer, totalRecords As Integer
    Dim intPeriods As Integer, intShift As Integer, intCounter As Integer
    Dim fieldResultName As String

    If FieldResult Is Nothing Then
      fieldResultName = WWS_STRING
    Else
      fieldResultName = FieldResult.Fieldname
    End If

    On Error GoTo cleanup

    srcField = FieldSource
    period = Parameters(0).Value
    perioload = Parameters(1).Value

    LineSeries(0).DisplayName = String.Format(".{0}({1},{2}) {3}", WWS_STRING, GetStringShortSource(srcField.Fieldname), period, getOptionalString())

    totalRecords = srcField.GetRecordCount
    startRecord = GetStartRecord(srcField)

    intShift = 0
    ' intPeriods is the index of the last seed record; with a start of 0 and period 14, it is 13.
    intPeriods = period + startRecord - 1
    ' NULL_VALUE entries add nothing to the seed sum, but it is still divided by the full period.
    ' Example: period 3 with values 10, 20 and 30 gives r = 20.
    For intCounter = startRecord To period + startRecord - 1
      If srcField.GetValue(intCounter) <> TechnicalAnalysis.Technical.NULL_VALUE Then
        pv += srcField.GetValue(intCounter)
      End If
    Next
    r = pv / period

    MAField = Nothing
    ' Partial mode recomputes only the newest record. On a new record, last run's final value
    ' becomes PrevValue and the new record smooths from it. On the same count, it smooths again
    ' from the stored PrevValue, so repeated updates of one bar do not compound.
    ' Until the last record is past the seed record no value is stored yet, so the run is full.
    If (CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(fieldResultName) AndAlso totalRecords - 1 > intPeriods) Then
      MAField = CalculateFields.Item(fieldResultName)
      If totalRecords <> MAField.Items.Count Then
        MAField.Items.Add(TechnicalAnalysis.Technical.NULL_VALUE)
        r = CalculateValues("LastValue")
        CalculateValues("PrevValue") = CalculateValues("LastValue")
      Else
        r = CalculateValues("PrevValue")
      End If
      startRecord = totalRecords - 1
      pv = r
    Else
      MAField = New Field(fieldResultName, totalRecords)
      ' A full run starts writing at the record that ends the seed window; records before it are
      ' not written here.
      startRecord = intPeriods
    End If

    For intCounter = startRecord To totalRecords - 1
      ' The record that ends the seed window takes the seed unchanged. A partial run starts past
      ' it, so its last record is always smoothed.
      If intCounter = intPeriods Then
        pv = r
      Else
        If srcField.GetValue(intCounter) <> TechnicalAnalysis.Technical.NULL_VALUE Then
          ' Continuing the example with period 3 and r = 20, a value of 26 gives (20 * 2 + 26) / 3
          ' = 22. A NULL_VALUE leaves pv at the previous smoothed value.
          pv = ((r * (period - 1)) + srcField.GetValue(intCounter)) / period
        End If
      End If
      If intCounter >= 0 AndAlso intCounter <= totalRecords Then
        If Not IsNotNullResult AndAlso pv <> TechnicalAnalysis.Technical.NULL_VALUE Then
          IsNotNullResult = True
        End If
        MAField.SetValue(intCounter, pv)
      End If
      r = pv
      ' Every record except the last writes PrevValue, and the last writes LastValue. After a full
      ' run, PrevValue therefore holds the second-to-last record's value, which the partial branch
      ' restarts from when the same last bar is updated again.
      If intCounter <> totalRecords - 1 Then
        If CalculateValues.ContainsKey("PrevValue") Then
          CalculateValues("PrevValue") = r
        Else
          CalculateValues.Add("PrevValue", r)
        End If
      Else
        If CalculateValues.ContainsKey("LastValue") Then
          CalculateValues("LastValue") = r
        Else
          CalculateValues.Add("LastValue", r)
        End If
      End If
    Next

    If CalculateFields.ContainsKey(fieldResultName) Then
      CalculateFields(fieldResultName) = MAField
    Else
      CalculateFields.Add(fieldResultName, MAField)
    End If

    fieldShift = MAField

    ' ReplaceShift acts on MAField after CalculateFields already holds it under fieldResultName.
    If perioload <> 0 Then
      ReplaceShift(MAField, perioload)
    End If

    If Not Result Is Nothing Then Result.Dispose()
    Recs = New Recordset
    Recs.AddField(MAField)
    UpdateFiledInfo(MAField)
    Result = Recs

    Exit Sub
cleanup:
    Err.Raise(1105, "MovingAverage.WellesWilderSmoothing.UnexpectedError", "An unexpected error has occured")
  End Sub
End Class
