''' <summary>
''' Republishes the RealizedTXIUC column of the base recordset, record by record, as one line series
''' named RP_TXIUC. Calculate runs the base calculation and, unless the indicator is disabled,
''' copies the column into an output field. It stores that field both in a new Result recordset and
''' in CalculateFields. The cached field lets a partial run extend it by one record and copy only
''' the last value.
''' </summary>
Public Class TechnicalRealizedProfitTXIUC
    Inherits Technical


    Public Const RPTXIUC_STRING As String = "RP_TXIUC"

    Public Sub New()
        Me.Name = "Realized Profits TXIUC"
        Me.Symbol = TechnicalRealizedProfitTXIUC.RPTXIUC_STRING
        Me.Group = Technical.GroupTypes.Data
        Me.Source = Technical.SourceTypes.Symbol
        Me.SourceName = "{0}"

        Dim line As LineSerie = New LineSerie(TechnicalRealizedProfitTXIUC.RPTXIUC_STRING, System.Drawing.ColorTranslator.FromHtml("#F0EDC8"))
        line.DisplayType = LineSerie.LineSerieTypes.Line
        Me.LineSeries.Add(line)

        Me.LineSize = Technical.LineSizes.Medium
        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = False
        Me.DecimalPlaces = 3
        Me.SupportOverlays = True
        Me.isOverlaysOnly = False
        Me.Description = "Realized Profits RP_TXIUC"
        ' This class sets UsingCostAVGFundFlow, while the other Realized, UnRealized and CostAVG
        ' TXIU classes here set UsingCostAVGFundFlowTFEX.
        UsingCostAVGFundFlow = True
    End Sub

    Public Overrides Sub Calculate()

        ' Called before On Error, so failures in the base calculation surface unchanged rather
        ' than as error 1105.
        MyBase.Calculate()
        Dim LineName As String = RPTXIUC_STRING
        If LineName = "" Then
            LineName = RPTXIUC_STRING
        End If
        On Error GoTo Error_Handler

        Dim db As Database = Me.Db

        Dim rs As Recordset = Me.Rs

        Dim field_RP_TXIUC As Field

        ' Me.Rs must contain a RealizedTXIUC field for the copy below.
        field_RP_TXIUC = rs.GetField("RealizedTXIUC")

        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", TechnicalRealizedProfitTXIUC.RPTXIUC_STRING, Me.getOptionalString)


        'check the count of the records
        Dim rec_count As Integer = db.GetRecordCount()
        Dim position As Integer

        Dim startRecord As Integer = 0
        Dim fieldSize As Field = Nothing
        ' Partial mode reuses the cached field and appends one NULL_VALUE when its count differs
        ' from rec_count. Example: 100 cached items and rec_count 101 give one append and
        ' startRecord 100, so only record 100 is copied.
        If Not Me.CalculateMode = Technical.CalculationModes.PartialRecords OrElse Not Me.CalculateFields.ContainsKey(LineName) Then
            fieldSize = New Field(LineName, rec_count)
        Else
            fieldSize = Me.CalculateFields(LineName)
            If rec_count <> fieldSize.Items.Count Then
                fieldSize.Items.Add(Technical.NULL_VALUE)
            End If
            startRecord = rec_count - 1
        End If

        ' When disabled nothing is copied, but the field, cached or new, is still published and
        ' cached below.
        If Not Me.Disabled Then

            For position = startRecord To rec_count - 1

                'Get the value of result
                Dim rowRP_TXIUC As Double = field_RP_TXIUC.GetValue(position)

                If Not Me.IsNotNullResult AndAlso rowRP_TXIUC <> Technical.NULL_VALUE Then
                    Me.IsNotNullResult = True
                End If


                fieldSize.SetValue(position, rowRP_TXIUC)

            Next

        End If
        Dim newRS As Recordset
        newRS = New Recordset()

        If Not Me.Result Is Nothing Then
            Me.Result.Dispose()
        End If

        newRS.AddField(fieldSize)

        If Me.CalculateFields.ContainsKey(fieldSize.Fieldname) Then
            Me.CalculateFields(fieldSize.Fieldname) = fieldSize
        Else
            Me.CalculateFields.Add(fieldSize.Fieldname, fieldSize)
        End If

        Me.Result = newRS

        Exit Sub

Error_Handler:
        ' Any error after On Error is re-raised as error 1105 without the original error's
        ' details.
        Err.Raise(1105, "General.RPTXIUC_STRING.UnexpectedError", "An unexpected error has occured", Nothing, Nothing)

    End Sub


End Class
