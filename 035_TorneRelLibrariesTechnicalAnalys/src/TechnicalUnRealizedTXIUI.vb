''' <summary>
''' Republishes the UnRealizedTXIUI column of the base recordset as a histogram series named
''' URP_TXIUI. Calculate runs the base calculation and copies the column into an output field unless
''' the indicator is disabled. It then wraps that field in a new Result recordset and caches it in
''' CalculateFields. A partial run grows the cached field by one entry and copies just the last
''' record.
''' </summary>
Public Class TechnicalUnRealizedTXIUI
    Inherits Technical

    Public Const URPTXIUI_STRING As String = "URP_TXIUI"

    Public Sub New()
        Me.Name = "UnRealized Profits TXIUI"
        Me.Symbol = TechnicalUnRealizedTXIUI.URPTXIUI_STRING
        Me.Group = Technical.GroupTypes.Data
        Me.Source = Technical.SourceTypes.Symbol
        Me.SourceName = "{0}"

        Dim line As LineSerie = New LineSerie(TechnicalUnRealizedTXIUI.URPTXIUI_STRING, System.Drawing.ColorTranslator.FromHtml("#F0EDC8"))
        ' Drawn as a histogram rather than a line.
        line.DisplayType = LineSerie.LineSerieTypes.Histogram
        Me.LineSeries.Add(line)

        Me.LineSize = Technical.LineSizes.Medium
        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = False
        Me.DecimalPlaces = 3
        Me.SupportOverlays = True
        Me.isOverlaysOnly = False
        ' Up/down colouring is both supported and switched on, with the mode given by the
        ' DisplayUpDownType string.
        Me.SupportDisplayUpDownColor = True
        Me.EnabledDisplayUpDownColor = True
        Me.DisplayUpDownType = "DISPLAY_COLOR_BY_ZERO"
        Me.Description = "UnRealized Profits TXIUI"
        UsingCostAVGFundFlowTFEX = True
    End Sub

    Public Overrides Sub Calculate()

        ' Called before On Error, so failures in the base calculation are not turned into error
        ' 1105.
        MyBase.Calculate()
        Dim LineName As String = TechnicalUnRealizedTXIUI.URPTXIUI_STRING
        If LineName = "" Then
            LineName = TechnicalUnRealizedTXIUI.URPTXIUI_STRING
        End If
        On Error GoTo Error_Handler

        Dim db As Database = Me.Db

        Dim rs As Recordset = Me.Rs

        Dim field_UnRealized_TXIUI As Field

        ' Me.Rs must contain an UnRealizedTXIUI field for the copy below.
        field_UnRealized_TXIUI = rs.GetField("UnRealizedTXIUI")

        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", TechnicalUnRealizedTXIUI.URPTXIUI_STRING, Me.getOptionalString)


        'check the count of the records
        Dim rec_count As Integer = db.GetRecordCount()
        Dim position As Integer

        Dim startRecord As Integer = 0
        Dim fieldSize As Field = Nothing
        ' Partial mode reuses the cached field and appends one NULL_VALUE if its count is not
        ' rec_count. Example: 40 cached items and rec_count 41 give startRecord 40 and a single
        ' copied value.
        If Not Me.CalculateMode = Technical.CalculationModes.PartialRecords OrElse Not Me.CalculateFields.ContainsKey(LineName) Then
            fieldSize = New Field(LineName, rec_count)
        Else
            fieldSize = Me.CalculateFields(LineName)
            If rec_count <> fieldSize.Items.Count Then
                fieldSize.Items.Add(Technical.NULL_VALUE)
            End If
            startRecord = rec_count - 1
        End If

        ' Even when disabled, the field is still published and cached, just without values from
        ' this pass.
        If Not Me.Disabled Then

            For position = startRecord To rec_count - 1

                'Get the value of result
                Dim rowUnRealized_TXIUI As Double = field_UnRealized_TXIUI.GetValue(position)

                If Not Me.IsNotNullResult AndAlso rowUnRealized_TXIUI <> Technical.NULL_VALUE Then
                    Me.IsNotNullResult = True
                End If


                ' Values are copied as read, NULL_VALUE included.
                fieldSize.SetValue(position, rowUnRealized_TXIUI)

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
        ' Errors after On Error are re-raised as error 1105, and the original error's details are
        ' lost.
        Err.Raise(1105, "General.URPTXIUI_STRING.UnexpectedError", "An unexpected error has occured", Nothing, Nothing)

    End Sub

End Class
