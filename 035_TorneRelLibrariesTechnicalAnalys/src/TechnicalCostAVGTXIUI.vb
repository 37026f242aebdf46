''' <summary>
''' Splits the CostAVGTXIUI column of the base recordset into a long line and a short line. The
''' choice depends on how each record's APTXIUI value compares with the previous record's cost
''' average. The constructor adds the long series (green) before the short series (red), so
''' LineSeries(0) and LineSeries(1) match fieldSizeLONG and fieldSizeSHORT. Calculate runs the base
''' calculation, fills both output fields record by record and publishes them together in one
''' recordset. Both fields are also cached in CalculateFields, so a partial run recomputes only the
''' last record.
''' </summary>
Public Class TechnicalCostAVGTXIUI
    Inherits Technical

    Public Const CATXIUI_STRING_LONG As String = "COSTAVG_TXIUI_L"
    Public Const CATXIUI_STRING_SHORT As String = "COSTAVG_TXIUI_S"

    Public Sub New()

        Me.Name = "Cost AVG TXIUI"
        Me.Symbol = "COSTAVG_TXIUI"
        Me.Group = Technical.GroupTypes.Data
        Me.Source = Technical.SourceTypes.Symbol
        Me.SourceName = "{0}"

        Dim line As LineSerie = New LineSerie(TechnicalCostAVGTXIUI.CATXIUI_STRING_LONG, System.Drawing.ColorTranslator.FromHtml("#80CA51"))
        line.DisplayType = LineSerie.LineSerieTypes.Line
        Me.LineSeries.Add(line)

        line = New LineSerie(TechnicalCostAVGTXIUI.CATXIUI_STRING_SHORT, System.Drawing.ColorTranslator.FromHtml("#F80028"))
        line.DisplayType = LineSerie.LineSerieTypes.Line
        Me.LineSeries.Add(line)

        Me.LineSize = Technical.LineSizes.Medium
        Me.CreateOnDefaultPanel = True
        Me.CreateOnActivePanel = False
        Me.DecimalPlaces = 3
        Me.Description = "Cost AVG TXIUI"
        UsingCostAVGFundFlowTFEX = True

    End Sub

    Public Overrides Sub Calculate()
        ' Runs before On Error is set, so a failure in the base calculation is not turned into
        ' error 1105.
        MyBase.Calculate()

        On Error GoTo Error_Handler

        Dim db As Database = Me.Db

        Dim rs As Recordset = Me.Rs
        Dim field_COSTAVG_TXIUI As Field = rs.GetField("CostAVGTXIUI")
        Dim field_AP_TXIUI As Field = rs.GetField("APTXIUI")

        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", TechnicalCostAVGTXIUI.CATXIUI_STRING_LONG, Me.getOptionalString)
        Me.LineSeries(1).DisplayName = String.Format(".{0} {1}", TechnicalCostAVGTXIUI.CATXIUI_STRING_SHORT, Me.getOptionalString)

        'check the count of the records
        Dim rec_count As Integer = db.GetRecordCount()
        Dim position As Integer

        Dim startRecord As Integer = 0
        Dim fieldSizeLONG As Field = Nothing
        ' In partial mode the cached field is reused, and one NULL_VALUE is appended when its
        ' count differs from rec_count. It therefore stays aligned only when exactly one record
        ' was added since the last run.
        If Not Me.CalculateMode = Technical.CalculationModes.PartialRecords OrElse Not Me.CalculateFields.ContainsKey(TechnicalCostAVGTXIUI.CATXIUI_STRING_LONG) Then
            fieldSizeLONG = New Field(TechnicalCostAVGTXIUI.CATXIUI_STRING_LONG, rec_count)
        Else
            fieldSizeLONG = Me.CalculateFields(TechnicalCostAVGTXIUI.CATXIUI_STRING_LONG)
            If rec_count <> fieldSizeLONG.Items.Count Then
                fieldSizeLONG.Items.Add(Technical.NULL_VALUE)
            End If
            startRecord = rec_count - 1
        End If

        Dim fieldSizeSHORT As Field = Nothing
        If Not Me.CalculateMode = Technical.CalculationModes.PartialRecords OrElse Not Me.CalculateFields.ContainsKey(TechnicalCostAVGTXIUI.CATXIUI_STRING_SHORT) Then
            fieldSizeSHORT = New Field(TechnicalCostAVGTXIUI.CATXIUI_STRING_SHORT, rec_count)
        Else
            fieldSizeSHORT = Me.CalculateFields(TechnicalCostAVGTXIUI.CATXIUI_STRING_SHORT)
            If rec_count <> fieldSizeSHORT.Items.Count Then
                fieldSizeSHORT.Items.Add(Technical.NULL_VALUE)
            End If
            ' If only one of the two fields was cached, the other is a fresh field that still gets
            ' only its last record written.
            startRecord = rec_count - 1
        End If

        For position = startRecord To rec_count - 1

            ' Get the value of Field
            Dim rowCOSTAVG_TXIUI As Double = field_COSTAVG_TXIUI.GetValue(position)

            ' The flag is tested on the raw cost average, so a non-null value at record 0 sets it
            ' even though both outputs there are NULL_VALUE.
            If Not Me.IsNotNullResult AndAlso rowCOSTAVG_TXIUI <> Technical.NULL_VALUE Then
                Me.IsNotNullResult = True
            End If

            ' Record 0 has no previous cost average to compare with, so both lines get NULL_VALUE.
            If position = 0 Then

                fieldSizeLONG.SetValue(position, Technical.NULL_VALUE)
                fieldSizeSHORT.SetValue(position, Technical.NULL_VALUE)
            Else

                ' A zero cost average nulls both lines for that record.
                If rowCOSTAVG_TXIUI = 0 Then

                    fieldSizeSHORT.SetValue(position, Technical.NULL_VALUE)
                    fieldSizeLONG.SetValue(position, Technical.NULL_VALUE)
                Else
                    ' Example with a previous cost average of 100: an AP of 101 puts the current
                    ' cost average on the long line, while 100 or 99 puts it on the short line,
                    ' because equality falls to short. A record never has values on both lines.
                    If Not field_AP_TXIUI.GetValue(position) > field_COSTAVG_TXIUI.GetValue(position - 1) Then

                        fieldSizeSHORT.SetValue(position, rowCOSTAVG_TXIUI)
                        fieldSizeLONG.SetValue(position, Technical.NULL_VALUE)
                    Else

                        fieldSizeLONG.SetValue(position, rowCOSTAVG_TXIUI)
                        fieldSizeSHORT.SetValue(position, Technical.NULL_VALUE)
                    End If
                End If
            End If
        Next

        Dim newRS As Recordset
        newRS = New Recordset()

        If Not Me.Result Is Nothing Then
            Me.Result.Dispose()
        End If

        newRS.AddField(fieldSizeLONG)
        newRS.AddField(fieldSizeSHORT)

        ' The Field objects placed in the result are also stored here for the next partial run.
        If Me.CalculateFields.ContainsKey(fieldSizeLONG.Fieldname) Then
            Me.CalculateFields(fieldSizeLONG.Fieldname) = fieldSizeLONG
        Else
            Me.CalculateFields.Add(fieldSizeLONG.Fieldname, fieldSizeLONG)
        End If

        If Me.CalculateFields.ContainsKey(fieldSizeSHORT.Fieldname) Then
            Me.CalculateFields(fieldSizeSHORT.Fieldname) = fieldSizeSHORT
        Else
            Me.CalculateFields.Add(fieldSizeSHORT.Fieldname, fieldSizeSHORT)
        End If

        Me.Result = newRS

        Exit Sub

Error_Handler:
        ' Any error after On Error becomes error 1105, and the original details are dropped.
        Err.Raise(1105, "General.COSTAVG_TXIUI.UnexpectedError", "An unexpected error has occured", Nothing, Nothing)
    End Sub

End Class
