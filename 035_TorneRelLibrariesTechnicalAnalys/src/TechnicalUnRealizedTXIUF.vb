''' <summary>
''' Republishes the UnRealizedTXIUF column of the base recordset as a histogram series named
''' URP_TXIUF. Calculate runs the base calculation and, unless Disabled is set, copies the column
''' value for each record into an output field. The field is then published in a new Result
''' recordset and cached in CalculateFields under the same name. A partial run reuses that cache,
''' grows it by one entry and copies only the last record.
''' </summary>
Public Class TechnicalUnRealizedTXIUF
    Inherits Technical

    Public Const URPTXIUF_STRING As String = "URP_TXIUF"

    Public Sub New()
        Me.Name = "UnRealized Profits TXIUF"
        Me.Symbol = TechnicalUnRealizedTXIUF.URPTXIUF_STRING
        Me.Group = Technical.GroupTypes.Data
        Me.Source = Technical.SourceTypes.Symbol
        Me.SourceName = "{0}"

        Dim line As LineSerie = New LineSerie(TechnicalUnRealizedTXIUF.URPTXIUF_STRING, System.Drawing.ColorTranslator.FromHtml("#F0EDC8"))
        ' Drawn as a histogram rather than a line.
        line.DisplayType = LineSerie.LineSerieTypes.Histogram
        Me.LineSeries.Add(line)

        Me.LineSize = Technical.LineSizes.Medium
        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = False
        Me.DecimalPlaces = 3
        Me.SupportOverlays = True
        Me.isOverlaysOnly = False
        ' Up/down colouring is supported and enabled, and the DisplayUpDownType string chooses the
        ' mode.
        Me.SupportDisplayUpDownColor = True
        Me.EnabledDisplayUpDownColor = True
        Me.DisplayUpDownType = "DISPLAY_COLOR_BY_ZERO"
        Me.Description = "UnRealized Profits TXIUF"
        UsingCostAVGFundFlowTFEX = True
    End Sub

    Public Overrides Sub Calculate()

        ' Runs before On Error is set, so errors from the base calculation surface unchanged.
        MyBase.Calculate()
        Dim LineName As String = TechnicalUnRealizedTXIUF.URPTXIUF_STRING
        If LineName = "" Then
            LineName = TechnicalUnRealizedTXIUF.URPTXIUF_STRING
        End If
        On Error GoTo Error_Handler

        Dim db As Database = Me.Db

        Dim rs As Recordset = Me.Rs

        Dim field_UnRealized_TXIUF As Field

        ' Me.Rs must provide an UnRealizedTXIUF field.
        field_UnRealized_TXIUF = rs.GetField("UnRealizedTXIUF")

        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", TechnicalUnRealizedTXIUF.URPTXIUF_STRING, Me.getOptionalString)


        'check the count of the records
        Dim rec_count As Integer = db.GetRecordCount()
        Dim position As Integer

        Dim startRecord As Integer = 0
        Dim fieldSize As Field = Nothing
        ' With a cached field in partial mode, one NULL_VALUE is appended when the count differs
        ' from rec_count. Example: 60 cached items with rec_count 61 give startRecord 60; a jump
        ' of more than one record would leave the field short.
        If Not Me.CalculateMode = Technical.CalculationModes.PartialRecords OrElse Not Me.CalculateFields.ContainsKey(LineName) Then
            fieldSize = New Field(LineName, rec_count)
        Else
            fieldSize = Me.CalculateFields(LineName)
            If rec_count <> fieldSize.Items.Count Then
                fieldSize.Items.Add(Technical.NULL_VALUE)
            End If
            startRecord = rec_count - 1
        End If

        ' A disabled indicator skips the copy but still publishes and caches the field.
        If Not Me.Disabled Then

            For position = startRecord To rec_count - 1

                'Get the value of result
                Dim rowUnRealized_TXIUF As Double = field_UnRealized_TXIUF.GetValue(position)

                If Not Me.IsNotNullResult AndAlso rowUnRealized_TXIUF <> Technical.NULL_VALUE Then
                    Me.IsNotNullResult = True
                End If


                ' Values are copied unchanged, NULL_VALUE included.
                fieldSize.SetValue(position, rowUnRealized_TXIUF)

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
        ' Any error after On Error becomes error 1105 without the original message.
        Err.Raise(1105, "General.URPTXIUF_STRING.UnexpectedError", "An unexpected error has occured", Nothing, Nothing)

    End Sub

End Class
