' Computes net volume (buy minus sell) per record and a running sum of that net value, drawn as a
' histogram series and a line series. Calculate reads BuyVol and SellVol from the price recordset
' and treats missing values as 0. It scales by board lot when DisplayAsBoardLot is off and
' publishes both fields as Result. Both fields are cached in CalculateFields, so a PartialRecords
' run continues the running sum from the cached value of the previous record.
Imports System.Math
Imports System.Drawing

Public Class TechnicalDiffBuySell
    Inherits Technical

    ''' <summary>
    ''' This is the name of the net series, its result field and its CalculateFields key.
    ''' </summary>
    Public Const SYMBOL_STRING As String = "NBSV"
    ''' <summary>
    ''' Net Buy Sell Accumulate
    ''' </summary>
    ''' <remarks></remarks>
    Public Const ACCUM_STRING As String = "ACCUM"
    Public Sub New()
        Me.Name = "Net Buy/Sell Volume"
        Me.Symbol = SYMBOL_STRING
        Me.Group = GroupTypes.Data
        Me.Source = SourceTypes.Symbol
        Me.SourceName = "{0}"

        ' Series order matters: the net histogram is index 0 and the accumulated line is index 1,
        ' matching the order in which fields are added to Result.
        Me.LineSeries.Add(New LineSerie(SYMBOL_STRING, System.Drawing.Color.Yellow) With {.DisplayType = LineSerie.LineSerieTypes.Histogram, .LineSize = LineSizes.Thick})

        Me.LineSeries.Add(New LineSerie(ACCUM_STRING, System.Drawing.Color.Aqua))

        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.Description = "Net Buy/Sell Volume Analysis of symbol."
        Me.TickVisibled = True
        Me.CreateOnActivePanel = False
        Me.SupportOverlays = False
        Me.isOverlaysOnly = False
        Me.DecimalPlaces = 0
        Me.SupportDisplayUpDownColor = True
        Me.EnabledDisplayUpDownColor = True
        Me.SupportDisplayUpDownColor = True
        ' Colouring is chosen by comparison with zero, since the net value is negative whenever
        ' sell exceeds buy.
        Me.DisplayUpDownType = "DISPLAY_COLOR_BY_ZERO"
    End Sub

    Public Overrides Sub Calculate()
        ' Any exception is caught and dropped at the end, so callers get no error from this
        ' method.
        Try
            MyBase.Calculate()
            Dim dbBuySell As Database
            Dim buyF As Field
            Dim sellValue As Decimal
            Dim diffValue As Decimal
            Dim accumValue As Decimal
            Dim diffField As Field
            Dim accumField As Field
            Dim rsResult As Recordset
            Dim i As Integer
            Dim recordTotal As Integer

            Dim sellF As Field
            Dim serieName As String = SYMBOL_STRING ' modify change 02 December 2013
            Dim lStart = 0

            If serieName = "" Then
                serieName = SYMBOL_STRING  ' modify change 02 December 2013
            End If
            dbBuySell = Me.Db
            buyF = Me.Rs.GetField("BuyVol")
            sellF = Rs.GetField("SellVol")

            LineSeries(0).DisplayName = String.Format(".{0} {1}", SYMBOL_STRING, getOptionalString()) ' modify change 02 December 2013

            recordTotal = dbBuySell.GetRecordCount
            lStart = 0

            diffField = Nothing
            accumField = Nothing

            ' The net and accumulated fields are looked up separately, and a cached entry for
            ' either one moves lStart to the last record.
            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(serieName) AndAlso CalculateFields(serieName) IsNot Nothing Then
                diffField = CalculateFields.Item(serieName)

                If recordTotal <> diffField.Items.Count Then
                    diffField.Items.Add(NULL_VALUE)
                End If
                lStart = recordTotal - 1
            Else
                diffField = New Field(serieName, recordTotal)
            End If

            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(ACCUM_STRING) AndAlso CalculateFields(ACCUM_STRING) IsNot Nothing Then
                accumField = CalculateFields.Item(ACCUM_STRING)
                If recordTotal <> accumField.Items.Count Then
                    accumField.Items.Add(NULL_VALUE)
                End If
                lStart = recordTotal - 1
            Else
                accumField = New Field(ACCUM_STRING, recordTotal)
            End If

            Dim dataVal As Decimal = 0
            Dim dataValBuy As Decimal = 0

            For i = lStart To recordTotal - 1

                ' dataVal holds the buy volume and dataValBuy the sell volume, both read straight
                ' from Items by index.
                dataVal = buyF.Items(i)
                dataValBuy = sellF.Items(i)
                ' At record 0 accumValue keeps its initial 0, so the sum starts from the first net
                ' value; later records continue from the stored accumulated value of the previous
                ' record.
                If i > 0 Then
                    accumValue = accumField.GetValue(i - 1)
                End If

                If dataVal = NULL_VALUE Then
                    dataVal = 0.0D
                End If

                If dataValBuy = NULL_VALUE Then
                    dataValBuy = 0.0D
                End If

                ' For example, buy 500, sell 200 and BoardLot 100 with DisplayAsBoardLot off give
                ' a net of 30000; with a previous accumulated value of 10000 the new sum is 40000.
                diffValue = (dataVal - dataValBuy)
                If Not Me.DisplayAsBoardLot Then diffValue *= Me.BoardLot
                accumValue += diffValue

                If Me.IsNotNullResult = False AndAlso diffValue <> NULL_VALUE Then
                    Me.IsNotNullResult = True
                End If

                diffField.SetValue(i, diffValue)
                accumField.SetValue(i, accumValue)
            Next

            ' Creating the recordset
            rsResult = New Recordset

            If (Not Me.Result Is Nothing) Then Me.Result.Dispose()

            rsResult.AddField(diffField)
            rsResult.AddField(accumField)

            If Me.CalculateFields.ContainsKey(diffField.Fieldname) Then
                Me.CalculateFields.Item(diffField.Fieldname) = diffField
            Else
                Me.CalculateFields.Add(diffField.Fieldname, diffField)
            End If

            If Me.CalculateFields.ContainsKey(accumField.Fieldname) Then
                Me.CalculateFields.Item(accumField.Fieldname) = accumField
            Else
                Me.CalculateFields.Add(accumField.Fieldname, accumField)
            End If

            Me.Result = rsResult


        Catch ex As Exception

        End Try
    End Sub
End Class
