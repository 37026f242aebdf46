' Computes the Awesome Oscillator. Each bar's midpoint, (High+Low)/2, is written to an
' intermediate field, and two TechnicalSMAV sub-indicators average it over the SMA1 and SMA2
' periods. Their difference becomes the AO field, returned with a VLINE field of zeros. The
' midpoint, AO and VLINE fields and both sub-indicators are cached, so a PartialRecords pass
' recomputes only the last bar. Any runtime error is raised again as error 1105 with a generic
' message.
Imports System.Drawing

Public Class TechnicalAO
    Inherits Technical

    Public Const AO_SMA_STRING As String = "AO_SMA"
    Public Const AO_STRING As String = "AO"
    Public Const VLINE_STRING As String = "VLINE"

    Public Sub New()
        MyBase.New()
        '-----------------------------------------------------------------------------
        ' default properties and parameters
        '-----------------------------------------------------------------------------
        Me.Name = "Awesome Oscillator"
        Me.Symbol = TechnicalAO.AO_STRING
        Me.Group = Technical.GroupTypes.Oscillator
        Dim par As Parameter
        ' Defaults of 5 and 34 are the fast and slow averaging periods that Calculate passes to
        ' the two sub-indicators.
        par = New Parameter("SMA1", 5, 65500, 1, 1)
        Me.Parameters.Add(par)
        par = New Parameter("SMA2", 34, 65500, 1, 1)
        Me.Parameters.Add(par)
        '-----------------------------------------------------------------------------
        '  default line and plot style
        '-----------------------------------------------------------------------------
        Dim ls As LineSerie
        ls = New LineSerie(TechnicalAO.AO_STRING, Color.Lime)
        ls.DisplayType = LineSerie.LineSerieTypes.Cloud
        Me.LineSeries.Add(ls)
        ls = New LineSerie(TechnicalAO.VLINE_STRING, Color.Red)
        ls.DisplayType = LineSerie.LineSerieTypes.Cloud
        Me.LineSeries.Add(ls)
        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.Description = "The Awesome Oscillator determines the market momentum on the last five bars, comparing them to the momentum of the last 34 bars. The oscillator is calculated as the difference between the 34-period and 5-period Moving Average at the mid price and is displayed as a histogram."
        Me.UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        On Error GoTo ERROR_HANDLER

        ' The midpoint field is named AO_SMA, or the caller's result field name with _AO_SMA
        ' appended. The AO output uses AO or the result field name itself, so the two get distinct
        ' cache keys.
        Dim resultSMA34Fld, resultSMA5Fld As String
        If Me.FieldResult Is Nothing Then
            resultSMA5Fld = TechnicalAO.AO_SMA_STRING
        Else
            resultSMA5Fld = Me.FieldResult.Fieldname & "_" & TechnicalAO.AO_SMA_STRING
        End If

        If Me.FieldResult Is Nothing Then
            resultSMA34Fld = TechnicalAO.AO_STRING
        Else
            resultSMA34Fld = Me.FieldResult.Fieldname
        End If

        Dim currentDb As Database = Me.Db
        Dim highField, lowField As Field
        ' High and Low are read directly from Me.Rs, not through getFieldSource.
        highField = Me.Rs.GetField("High")
        lowField = Me.Rs.GetField("Low")
        Dim sma5Period, sma34Period As Single
        sma5Period = Parameters(0).Value
        sma34Period = Parameters(1).Value
        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", TechnicalAO.AO_STRING, Me.getOptionalString())
        Me.LineSeries(1).DisplayName = String.Format(".{0} {1}", TechnicalAO.VLINE_STRING, Me.getOptionalString())
        Dim totalRecords As Integer = currentDb.GetRecordCount()
        Dim iRec As Integer
        Dim mid As Double
        ' A full run writes midpoints only from index SMA1-1 onward. Each partial branch below
        ' moves the start to the last record and appends a NULL_VALUE slot when a new bar has
        ' arrived.
        Dim startRecIdx As Integer = sma5Period - 1
        Dim midField As Field = Nothing
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(resultSMA5Fld) AndAlso Not Me.CalculateFields.Item(resultSMA5Fld) Is Nothing Then
            midField = Me.CalculateFields.Item(resultSMA5Fld)
            If totalRecords <> midField.Items.Count Then
                midField.Items.Add(NULL_VALUE)
            End If
            startRecIdx = totalRecords - 1
        Else
            midField = New Field(resultSMA5Fld, totalRecords)
        End If

        Dim sma34_src As Field = Nothing
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(resultSMA34Fld) AndAlso Not Me.CalculateFields.Item(resultSMA34Fld) Is Nothing Then
            sma34_src = Me.CalculateFields.Item(resultSMA34Fld)
            If totalRecords <> sma34_src.Items.Count Then
                sma34_src.Items.Add(NULL_VALUE)
            End If
            startRecIdx = totalRecords - 1
        Else
            sma34_src = New Field(resultSMA34Fld, totalRecords)
        End If

        Dim acc_src As Field = Nothing
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(VLINE_STRING) AndAlso Not Me.CalculateFields.Item(VLINE_STRING) Is Nothing Then
            acc_src = Me.CalculateFields.Item(VLINE_STRING)
            If totalRecords <> acc_src.Items.Count Then
                acc_src.Items.Add(NULL_VALUE)
            End If
            startRecIdx = totalRecords - 1
        Else
            acc_src = New Field(VLINE_STRING, totalRecords)
        End If

        For iRec = startRecIdx To totalRecords - 1
            ' Midpoint example: a high of 105 and a low of 101 give 103.
            mid = (CDbl(highField.Items(iRec)) + CDbl(lowField.Items(iRec))) / 2
            If Not Me.IsNotNullResult Then
                If mid <> Technical.NULL_VALUE Then
                    Me.IsNotNullResult = True
                End If
            End If
            midField.SetValue(iRec, mid)
        Next

        Dim tSMA5 As Technical
        ' A cached SMA technical is rerun in partial mode; otherwise a fresh one is built. Both
        ' read midField through CustomFieldSource, so the midpoint loop must run before them.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("SMA5") Then
            tSMA5 = Me.CalculateTechnicals.Item("SMA5")
            tSMA5.CalculateMode = CalculationModes.PartialRecords
        Else
            tSMA5 = New TechnicalSMAV()
        End If

        With tSMA5
            .Db = currentDb
            .CustomFieldSource = midField
            .Parameters(0).Value = sma5Period
            .Calculate()
        End With
        If Me.CalculateTechnicals.ContainsKey("SMA5") Then
            Me.CalculateTechnicals.Item("SMA5") = tSMA5
        Else
            Me.CalculateTechnicals.Add("SMA5", tSMA5)
        End If

        Dim tSMA34 As Technical
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("SMA34") Then
            tSMA34 = Me.CalculateTechnicals.Item("SMA34")
            tSMA34.CalculateMode = CalculationModes.PartialRecords
        Else
            tSMA34 = New TechnicalSMAV()
        End If

        With tSMA34
            .Db = currentDb
            .CustomFieldSource = midField
            .Parameters(0).Value = sma34Period
            .Calculate()
        End With
        If Me.CalculateTechnicals.ContainsKey("SMA34") Then
            Me.CalculateTechnicals.Item("SMA34") = tSMA34
        Else
            Me.CalculateTechnicals.Add("SMA34", tSMA34)
        End If

        Dim sma As Double
        For iRec = startRecIdx To totalRecords - 1
            sma = Technical.NULL_VALUE
            ' AO stays NULL_VALUE unless both averages are present; otherwise it is fast minus
            ' slow, e.g. 102.4 - 100.9 = 1.5. The averages are looked up by the fixed names SMA5
            ' and SMA34, whatever the period settings.
            If CDbl(tSMA5.Result.GetField("SMA5").Items(iRec)) <> Technical.NULL_VALUE AndAlso CDbl(tSMA34.Result.GetField("SMA34").Items(iRec)) <> Technical.NULL_VALUE Then
                sma = CDbl(tSMA5.Result.GetField("SMA5").Items(iRec)) - CDbl(tSMA34.Result.GetField("SMA34").Items(iRec))
            End If
            If Not Me.IsNotNullResult Then
                If sma <> Technical.NULL_VALUE Then
                    Me.IsNotNullResult = True
                End If
            End If
            sma34_src.SetValue(iRec, sma)
            ' VLINE gets 0 on every computed bar.
            acc_src.SetValue(iRec, 0)
        Next

        If Not Me.Result Is Nothing Then
            Me.Result.Dispose()
        End If

        ' Only AO and VLINE go into the result. The midpoint field is kept in CalculateFields so
        ' the next partial pass can extend it.
        Dim rs As New Recordset()
        rs.AddField((sma34_src))
        rs.AddField((acc_src))

        If Me.CalculateFields.ContainsKey(sma34_src.Fieldname) Then
            Me.CalculateFields.Item(sma34_src.Fieldname) = sma34_src
        Else
            Me.CalculateFields.Add(sma34_src.Fieldname, sma34_src)
        End If

        If Me.CalculateFields.ContainsKey(midField.Fieldname) Then
            Me.CalculateFields.Item(midField.Fieldname) = midField
        Else
            Me.CalculateFields.Add(midField.Fieldname, midField)
        End If

        If Me.CalculateFields.ContainsKey(acc_src.Fieldname) Then
            Me.CalculateFields.Item(acc_src.Fieldname) = acc_src
        Else
            Me.CalculateFields.Add(acc_src.Fieldname, acc_src)
        End If

        Me.Result = rs
        Exit Sub
' Any runtime error in Calculate lands here and is replaced by error 1105 with a generic message.
ERROR_HANDLER:
        Err.Raise(1000 + 105, "General.QSTICK_SMA.UnexpectedError", "An unexpected error has occured")

    End Sub

End Class
