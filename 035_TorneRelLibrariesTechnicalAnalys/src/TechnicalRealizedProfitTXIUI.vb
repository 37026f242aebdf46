''' <summary>
''' Republishes the RealizedTXIUI column of the base recordset as one line series named RP_TXIUI.
''' Calculate runs the base calculation and, unless disabled, copies each record into an output
''' field. It then puts that field into a new Result recordset and caches it in CalculateFields. A
''' partial run reuses the cached field, grows it by one entry and copies only the last record.
''' </summary>
Public Class TechnicalRealizedProfitTXIUI
    Inherits Technical


    Public Const RPTXIUI_STRING As String = "RP_TXIUI"

    Public Sub New()
        Me.Name = "Realized Profits TXIUI"
        Me.Symbol = TechnicalRealizedProfitTXIUI.RPTXIUI_STRING
        Me.Group = Technical.GroupTypes.Data
        Me.Source = Technical.SourceTypes.Symbol
        Me.SourceName = "{0}"

        Dim line As LineSerie = New LineSerie(TechnicalRealizedProfitTXIUI.RPTXIUI_STRING, System.Drawing.ColorTranslator.FromHtml("#F0EDC8"))
        line.DisplayType = LineSerie.LineSerieTypes.Line
        Me.LineSeries.Add(line)

        Me.LineSize = Technical.LineSizes.Medium
        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = False
        Me.DecimalPlaces = 3
        Me.SupportOverlays = True
        Me.isOverlaysOnly = False
        Me.Description = "Realized Profits TXIUI"
        UsingCostAVGFundFlowTFEX = True
    End Sub

    Public Overrides Sub Calculate()

        ' Runs before On Error is set, so base-calculation errors propagate as they are.
        MyBase.Calculate()
        Dim LineName As String = TechnicalRealizedProfitTXIUI.RPTXIUI_STRING
        If LineName = "" Then
            LineName = TechnicalRealizedProfitTXIUI.RPTXIUI_STRING
        End If
        On Error GoTo Error_Handler

        Dim db As Database = Me.Db

        Dim rs As Recordset = Me.Rs

        Dim field_RP_TXIUI As Field

        ' Me.Rs must contain a RealizedTXIUI field for the loop below.
        field_RP_TXIUI = rs.GetField("RealizedTXIUI")

        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", TechnicalRealizedProfitTXIUI.RPTXIUI_STRING, Me.getOptionalString)


        'check the count of the records
        Dim rec_count As Integer = db.GetRecordCount()
        Dim position As Integer

        Dim startRecord As Integer = 0
        Dim fieldSize As Field = Nothing
        ' A cached field is reused only in partial mode, and one NULL_VALUE is appended when its
        ' count is not rec_count. Example: 80 cached items with rec_count 81 give startRecord 80
        ' and one copied value; alignment holds only if a single record was added.
        If Not Me.CalculateMode = Technical.CalculationModes.PartialRecords OrElse Not Me.CalculateFields.ContainsKey(LineName) Then
            fieldSize = New Field(LineName, rec_count)
        Else
            fieldSize = Me.CalculateFields(LineName)
            If rec_count <> fieldSize.Items.Count Then
                fieldSize.Items.Add(Technical.NULL_VALUE)
            End If
            startRecord = rec_count - 1
        End If

        ' Even when disabled, the field is still published and cached below, just without values
        ' from this pass.
        If Not Me.Disabled Then

            For position = startRecord To rec_count - 1

                'Get the value of result
                Dim rowRP_TXIUI As Double = field_RP_TXIUI.GetValue(position)

                If Not Me.IsNotNullResult AndAlso rowRP_TXIUI <> Technical.NULL_VALUE Then
                    Me.IsNotNullResult = True
                End If


                ' Values are copied unchanged, NULL_VALUE included.
                fieldSize.SetValue(position, rowRP_TXIUI)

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
        ' Any error after On Error becomes error 1105, with no trace of the original error.
        Err.Raise(1105, "General.RPTXIUI_STRING.UnexpectedError", "An unexpected error has occured", Nothing, Nothing)

    End Sub


End Class
