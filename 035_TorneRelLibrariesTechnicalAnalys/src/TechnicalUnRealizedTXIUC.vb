''' <summary>
''' Republishes the UnRealizedTXIUC column of the base recordset, record by record, as a histogram
''' series named by RPTXIUC_STRING. Calculate runs the base calculation and copies the column into
''' an output field unless Disabled is set. It publishes the field in a new Result recordset and
''' caches it in CalculateFields. On a partial run the cached field is grown by one entry and only
''' the last record is copied.
''' </summary>
Public Class TechnicalUnRealizedTXIUC
    Inherits Technical

    Public Const RPTXIUC_STRING As String = "URP_TXIUC"

    Public Sub New()
        Me.Name = "UnRealized Profits TXIUC"
        Me.Symbol = TechnicalUnRealizedTXIUC.RPTXIUC_STRING
        Me.Group = Technical.GroupTypes.Data
        Me.Source = Technical.SourceTypes.Symbol
        Me.SourceName = "{0}"

        Dim line As LineSerie = New LineSerie(TechnicalUnRealizedTXIUC.RPTXIUC_STRING, System.Drawing.ColorTranslator.FromHtml("#F0EDC8"))
        ' Drawn as a histogram rather than a line.
        line.DisplayType = LineSerie.LineSerieTypes.Histogram
        Me.LineSeries.Add(line)

        Me.LineSize = Technical.LineSizes.Medium
        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = False
        Me.DecimalPlaces = 3
        Me.SupportOverlays = True
        Me.isOverlaysOnly = False
        ' Up/down colouring is both supported and switched on, and the DisplayUpDownType string
        ' selects its mode.
        Me.SupportDisplayUpDownColor = True
        Me.EnabledDisplayUpDownColor = True
        Me.DisplayUpDownType = "DISPLAY_COLOR_BY_ZERO"
        Me.Description = "UnRealized TXIUC"
        UsingCostAVGFundFlowTFEX = True
    End Sub

    Public Overrides Sub Calculate()

        ' Called before On Error, so base-calculation failures are not converted into error 1105.
        MyBase.Calculate()
        Dim LineName As String = RPTXIUC_STRING
        If LineName = "" Then
            LineName = RPTXIUC_STRING
        End If
        On Error GoTo Error_Handler

        Dim db As Database = Me.Db

        Dim rs As Recordset = Me.Rs

        Dim field_UnRealized_TXIUC As Field

        ' Me.Rs must carry an UnRealizedTXIUC field.
        field_UnRealized_TXIUC = rs.GetField("UnRealizedTXIUC")

        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", RPTXIUC_STRING, Me.getOptionalString)


        'check the count of the records
        Dim rec_count As Integer = db.GetRecordCount()
        Dim position As Integer

        Dim startRecord As Integer = 0
        Dim fieldSize As Field = Nothing
        ' Partial mode reuses the cached field and appends one NULL_VALUE if its count differs
        ' from rec_count. Example: 120 cached items and rec_count 121 give startRecord 120, so
        ' only record 120 is copied.
        If Not Me.CalculateMode = Technical.CalculationModes.PartialRecords OrElse Not Me.CalculateFields.ContainsKey(LineName) Then
            fieldSize = New Field(LineName, rec_count)
        Else
            fieldSize = Me.CalculateFields(LineName)
            If rec_count <> fieldSize.Items.Count Then
                fieldSize.Items.Add(Technical.NULL_VALUE)
            End If
            startRecord = rec_count - 1
        End If

        ' When disabled, no values are copied, but the field is still published and cached.
        If Not Me.Disabled Then

            For position = startRecord To rec_count - 1

                'Get the value of result
                Dim rowUnRealized_TXIUC As Double = field_UnRealized_TXIUC.GetValue(position)

                If Not Me.IsNotNullResult AndAlso rowUnRealized_TXIUC <> Technical.NULL_VALUE Then
                    Me.IsNotNullResult = True
                End If


                ' Values are copied as read, NULL_VALUE included.
                fieldSize.SetValue(position, rowUnRealized_TXIUC)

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
        ' Errors after On Error are re-raised as error 1105, and the original details are dropped.
        Err.Raise(1105, "General.UnRealizedTXIUC.UnexpectedError", "An unexpected error has occured", Nothing, Nothing)

    End Sub

End Class
