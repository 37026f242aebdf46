''' <summary>
''' Republishes the RealizedTXIUF column of the base recordset, unchanged, as one line series named
''' RP_TXIUF. Calculate runs the base calculation and copies the column into an output field unless
''' Disabled is set. It then stores the field in a fresh Result recordset and caches it in
''' CalculateFields under the same name. On a partial run the cached field is grown by one record
''' and only that last value is copied.
''' </summary>
Public Class TechnicalRealizedProfitTXIUF
    Inherits Technical


    Public Const RPTXIUF_STRING As String = "RP_TXIUF"

    Public Sub New()
        Me.Name = "Realized Profits TXIUF"
        Me.Symbol = TechnicalRealizedProfitTXIUF.RPTXIUF_STRING
        Me.Group = Technical.GroupTypes.Data
        Me.Source = Technical.SourceTypes.Symbol
        Me.SourceName = "{0}"

        Dim line As LineSerie = New LineSerie(TechnicalRealizedProfitTXIUF.RPTXIUF_STRING, System.Drawing.ColorTranslator.FromHtml("#F0EDC8"))
        line.DisplayType = LineSerie.LineSerieTypes.Line
        Me.LineSeries.Add(line)

        Me.LineSize = Technical.LineSizes.Medium
        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = False
        Me.DecimalPlaces = 3
        Me.SupportOverlays = True
        Me.isOverlaysOnly = False
        Me.Description = "Realized Profits TXIUF"
        UsingCostAVGFundFlowTFEX = True
    End Sub

    Public Overrides Sub Calculate()

        ' Called before On Error, so errors raised by the base calculation are not converted into
        ' error 1105.
        MyBase.Calculate()
        Dim LineName As String = TechnicalRealizedProfitTXIUF.RPTXIUF_STRING
        If LineName = "" Then
            LineName = TechnicalRealizedProfitTXIUF.RPTXIUF_STRING
        End If
        On Error GoTo Error_Handler

        Dim db As Database = Me.Db

        Dim rs As Recordset = Me.Rs

        Dim field_RP_TXIUF As Field

        ' Me.Rs must provide a RealizedTXIUF field.
        field_RP_TXIUF = rs.GetField("RealizedTXIUF")

        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", TechnicalRealizedProfitTXIUF.RPTXIUF_STRING, Me.getOptionalString)


        'check the count of the records
        Dim rec_count As Integer = db.GetRecordCount()
        Dim position As Integer

        Dim startRecord As Integer = 0
        Dim fieldSize As Field = Nothing
        ' On a partial run with a cached field, one NULL_VALUE is appended when the count differs
        ' from rec_count. Example: 250 cached items and rec_count 251 give startRecord 250, so
        ' only the newest record is copied; a gap larger than one record would leave the field
        ' short.
        If Not Me.CalculateMode = Technical.CalculationModes.PartialRecords OrElse Not Me.CalculateFields.ContainsKey(LineName) Then
            fieldSize = New Field(LineName, rec_count)
        Else
            fieldSize = Me.CalculateFields(LineName)
            If rec_count <> fieldSize.Items.Count Then
                fieldSize.Items.Add(Technical.NULL_VALUE)
            End If
            startRecord = rec_count - 1
        End If

        ' A disabled indicator still publishes and caches the field, only without copying any
        ' values.
        If Not Me.Disabled Then

            For position = startRecord To rec_count - 1

                'Get the value of result
                Dim rowRP_TXIUF As Double = field_RP_TXIUF.GetValue(position)

                If Not Me.IsNotNullResult AndAlso rowRP_TXIUF <> Technical.NULL_VALUE Then
                    Me.IsNotNullResult = True
                End If


                ' Values are copied as read, NULL_VALUE included.
                fieldSize.SetValue(position, rowRP_TXIUF)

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
        ' Errors after On Error are re-raised as error 1105, and the original message is lost.
        Err.Raise(1105, "General.RPF_TXIUF_STRING.UnexpectedError", "An unexpected error has occured", Nothing, Nothing)

    End Sub


End Class
