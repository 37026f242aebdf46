''' <summary>
''' Builds a four-series chart indicator from a symbol's per-record volume data: total volume, buy
''' volume, sell volume, and the remainder left after buy and sell are subtracted from the total.
''' The constructor registers the series and display settings, and Calculate fills one Field per
''' series, scaling by board lot when DisplayAsBoardLot is off. In PartialRecords mode each series
''' reuses the Field cached in CalculateFields under its name and recomputes only the newest record.
''' Otherwise every record is computed afresh. The four fields are then published in series order as
''' Result and cached again for the next call.
''' </summary>
Public Class TechnicalBuySellVolume
    Inherits Technical
    
    ''' <summary>
    ''' Each name serves as the LineSerie name, the result Field name and the CalculateFields key,
    ''' so changing one changes which cached field a partial run picks up.
    ''' </summary>
    Public Const VOL_STRING As String = "Vol"
    Public Const BUY_STRING As String = "Buy Vol"
    Public Const SELL_STRING As String = "Sell Vol"
    Public Const ATO_STRING As String = "ATO/ATC"
    ''' <summary>
    ''' The four series are added in a fixed order, and Calculate addresses them as LineSeries(0) to
    ''' (3) and adds the result fields in the same order, so the two orders must stay aligned.
    ''' </summary>
    Public Sub New()
        Name = "Buy/Sell Volume Analysis"
        Symbol = "BS_Vol"
        Group = GroupTypes.Data
        Source = SourceTypes.Symbol
        SourceName = "{0}"

        Dim serie1 As New LineSerie(VOL_STRING, System.Drawing.ColorTranslator.FromHtml("#F0EDC8"))
        serie1.DisplayType = LineSerie.LineSerieTypes.Histogram
        Me.LineSeries.Add(serie1)

        Dim serie2 As New LineSerie(BUY_STRING, System.Drawing.ColorTranslator.FromHtml("#FAA500"))
        serie2.DisplayType = LineSerie.LineSerieTypes.HistogramCon
        Me.LineSeries.Add(serie2)

        Dim serie3 As New LineSerie(SELL_STRING, System.Drawing.ColorTranslator.FromHtml("#A48BE1"))
        serie3.DisplayType = LineSerie.LineSerieTypes.HistogramCon
        Me.LineSeries.Add(serie3)

        Dim serie4 As New LineSerie(ATO_STRING, System.Drawing.ColorTranslator.FromHtml("#FFFFFF"))
        serie4.DisplayType = LineSerie.LineSerieTypes.HistogramCon
        Me.LineSeries.Add(serie4)

        LineSize = LineSizes.Thickest1
        CreateOnDefaultPanel = False
        Description = "Buy/Sell Volume Analysis of symbol."
        TickVisibled = False
        CreateOnActivePanel = False
        SupportOverlays = False
        isOverlaysOnly = False
        Me.DecimalPlaces = 0
        Me.UsingPRSTFEX = True
        Me.SupportDisplayUpDownColor = True
        ' Up/down colouring follows the series named in SerieNameToDisplayUpDown, which Calculate
        ' sets to the volume field.
        Me.DisplayUpDownType = "DISPLAY_COLOR_BY_CLOSE_PRICE"

        'Not Use Default calculate mode
        Me.exceptUsing = False
        Me.usingBuySell = True
    End Sub


    Public Overrides Sub Calculate()
        MyBase.Calculate()
        Dim db As Database
        Dim dataField As Field
        Dim buyField As Field
        Dim sellField As Field 'modify add sellfield, date 06. April 2013
        Dim atoField As Field 'modify add ato field, date 06 April 2013

        Dim i As Integer
        Dim rsResult As Recordset

        Dim buyValue As Double
        Dim sellValue As Double
        Dim dataVal As Double

        Dim DataVolF As Field
        Dim BuyF As Field
        Dim SellF As Field

        Dim drReturn As DataRow

        Dim lstart_Vol As Integer = 0
        Dim lstart_Buy As Integer = 0
        Dim lstart_Sell As Integer = 0
        Dim lstart_Ato As Integer = 0

        Dim serieName As String = VOL_STRING

        If serieName = "" Then
            serieName = VOL_STRING
        End If
        ' From here any run-time error jumps to Exception_Handler, which replaces it with error
        ' 1105 and a generic message.
        On Error GoTo Exception_Handler
        db = Me.Db
        ' All three source fields are read by record index in the loops below, and the last loop
        ' reads all three again for each record.
        DataVolF = Me.GetFieldSource(SourceTypes.Volume) ' volume field
        BuyF = Me.GetFieldSource(SourceTypes.BuyVol) ' buyvol field
        SellF = Me.GetFieldSource(SourceTypes.SellVol) ' sellvol field

        LineSeries(0).DisplayName = String.Format(".{0} {1}", VOL_STRING, getOptionalString())
        LineSeries(1).DisplayName = String.Format(".{0} {1}", BUY_STRING, getOptionalString())
        LineSeries(2).DisplayName = String.Format(".{0} {1}", SELL_STRING, getOptionalString())
        LineSeries(3).DisplayName = String.Format(".{0} {1}", ATO_STRING, getOptionalString())

        Me.Recordcount = db.GetRecordCount

        'volume
        lstart_Vol = 0
        dataField = Nothing
        ' Partial mode needs a cached field from an earlier run; without one the whole series is
        ' rebuilt even in partial mode.
        If ((CalculateMode = CalculationModes.PartialRecords) AndAlso CalculateFields.ContainsKey(serieName)) Then
            dataField = CalculateFields.Item(serieName)
            ' Pads the cached field with NULL_VALUE up to Recordcount; when it already has that
            ' many items the loop does not run. For example, 98 cached items and 100 records add
            ' two slots, and since only the last index is recomputed below, index 98 stays
            ' NULL_VALUE.
            For idx As Integer = 1 To Me.Recordcount - dataField.Items.Count
                dataField.Items.Add(NULL_VALUE)
            Next idx
            lstart_Vol = Me.Recordcount - 1
        Else
            dataField = New Field(serieName, Me.Recordcount)
        End If
        ' Copies volume record by record; NULL_VALUE passes through unscaled because the multiply
        ' below is skipped for it.
        For i = lstart_Vol To Me.Recordcount - 1
            dataVal = DataVolF.GetValue(i)
            ' IsNotNullResult is only set, never cleared, in this method: the first non-null value
            ' in any of the four loops turns it on.
            If Not Me.IsNotNullResult AndAlso (dataVal <> NULL_VALUE) Then Me.IsNotNullResult = True
            ' With DisplayAsBoardLot off, values are shown in units: 5 lots with BoardLot 100
            ' become 500.
            If Not Me.DisplayAsBoardLot AndAlso dataVal <> NULL_VALUE Then dataVal *= Me.BoardLot
            dataField.SetValue(i, dataVal)
        Next
        ' end volume

        lstart_Buy = 0
        buyField = Nothing
        If CalculateMode = CalculationModes.PartialRecords _
        AndAlso CalculateFields.ContainsKey(BUY_STRING) Then
            buyField = CalculateFields.Item(BUY_STRING)
            For idx As Integer = 1 To Me.Recordcount - buyField.Items.Count
                buyField.Items.Add(NULL_VALUE)
            Next idx

            lstart_Buy = Me.Recordcount - 1
        Else
            buyField = New Field(BUY_STRING, Me.Recordcount)
        End If
        For i = lstart_Buy To Me.Recordcount - 1
            dataVal = BuyF.GetValue(i)
            If Not Me.IsNotNullResult AndAlso (dataVal <> NULL_VALUE) Then Me.IsNotNullResult = True
            ' Buy values get the same null handling and board lot scaling as volume, with
            ' NULL_VALUE written explicitly for missing records.
            If dataVal <> NULL_VALUE Then
                If Not Me.DisplayAsBoardLot Then dataVal *= Me.BoardLot
                buyField.SetValue(i, dataVal)
            Else
                buyField.SetValue(i, NULL_VALUE)
            End If
        Next
        ' end buy

        'modify add sell, date 06 April 2013
        lstart_Sell = 0
        sellField = Nothing
        If CalculateMode = CalculationModes.PartialRecords _
        AndAlso CalculateFields.ContainsKey(SELL_STRING) Then
            sellField = CalculateFields.Item(SELL_STRING)
            For idx As Integer = 1 To Me.Recordcount - sellField.Items.Count
                sellField.Items.Add(NULL_VALUE)
            Next idx

            lstart_Sell = Me.Recordcount - 1
        Else
            sellField = New Field(SELL_STRING, Me.Recordcount)
        End If
        For i = lstart_Sell To Me.Recordcount - 1
            dataVal = SellF.GetValue(i)
            If Not Me.IsNotNullResult AndAlso (dataVal <> NULL_VALUE) Then Me.IsNotNullResult = True
            If dataVal <> NULL_VALUE Then
                If Not Me.DisplayAsBoardLot Then dataVal *= Me.BoardLot
                sellField.SetValue(i, dataVal)
            Else
                sellField.SetValue(i, NULL_VALUE)
            End If
        Next
        ' end sell

        lstart_Ato = 0
        atoField = Nothing
        If CalculateMode = CalculationModes.PartialRecords _
        AndAlso CalculateFields.ContainsKey(ATO_STRING) Then
            atoField = CalculateFields.Item(ATO_STRING)
            For idx As Integer = 1 To Me.Recordcount - atoField.Items.Count
                atoField.Items.Add(NULL_VALUE)
            Next idx

            lstart_Ato = Me.Recordcount - 1
        Else
            atoField = New Field(ATO_STRING, Me.Recordcount)
        End If
        ' The ATO/ATC series is derived rather than read: total volume minus buy and sell volume
        ' for the same record.
        For i = lstart_Ato To Me.Recordcount - 1
            dataVal = DataVolF.GetValue(i)
            buyValue = BuyF.GetValue(i)
            sellValue = SellF.GetValue(i)

            If Not Me.IsNotNullResult AndAlso (dataVal <> NULL_VALUE) Then Me.IsNotNullResult = True
            If dataVal <> NULL_VALUE Then
                ' A missing buy or sell counts as 0, but a missing total volume leaves the whole
                ' record NULL_VALUE. For example, volume 1000, buy 600 and a null sell give 400.
                If buyValue = NULL_VALUE Then buyValue = 0
                If sellValue = NULL_VALUE Then sellValue = 0
                dataVal = dataVal - (buyValue + sellValue)
                ' Scaling after the subtraction gives the same result as scaling each part: (1000
                ' - 900) * 100 = 10000.
                If Not Me.DisplayAsBoardLot Then dataVal *= Me.BoardLot

                atoField.SetValue(i, dataVal)
            Else
                atoField.SetValue(i, NULL_VALUE)
            End If
        Next

        ' Creating the recordset
        rsResult = New Recordset

        If (Not Me.Result Is Nothing) Then Me.Result.Dispose()

        ' Fields are added in the same order as LineSeries, so index k of the result matches
        ' series k.
        rsResult.AddField(dataField)
        rsResult.AddField(buyField)
        rsResult.AddField(sellField) 'modify add, date 06 april 2013
        rsResult.AddField(atoField) ' modify add ato field, 06 April 2013

        Me.UpdateFiledInfo(dataField)
        Me.UpdateFiledInfo(buyField)
        Me.UpdateFiledInfo(sellField) 'date 06 April 2013
        Me.UpdateFiledInfo(atoField) 'date 06 April 2013

        ' Caching each field under its Fieldname lets the next PartialRecords run find it with
        ' ContainsKey and recompute only the last record.
        If Me.CalculateFields.ContainsKey(dataField.Fieldname) Then
            Me.CalculateFields.Item(dataField.Fieldname) = dataField
        Else
            Me.CalculateFields.Add(dataField.Fieldname, dataField)
        End If

        If Me.CalculateFields.ContainsKey(buyField.Fieldname) Then
            Me.CalculateFields.Item(buyField.Fieldname) = buyField
        Else
            Me.CalculateFields.Add(buyField.Fieldname, buyField)
        End If

        If Me.CalculateFields.ContainsKey(sellField.Fieldname) Then
            Me.CalculateFields.Item(sellField.Fieldname) = sellField
        Else
            Me.CalculateFields.Add(sellField.Fieldname, sellField)
        End If

        If Me.CalculateFields.ContainsKey(atoField.Fieldname) Then
            Me.CalculateFields.Item(atoField.Fieldname) = atoField
        Else
            Me.CalculateFields.Add(atoField.Fieldname, atoField)
        End If
        Me.SerieNameToDisplayUpDown = dataField.Fieldname 'modify date 29 oct 2013

        ' Result is assigned only after all four fields are computed and cached; the previous
        ' Result was disposed above.
        Me.Result = rsResult

        Exit Sub
Exception_Handler:
        Err.Raise(1105, "General.Volume.UnexpectedError", "An unexpected error has occured")

    End Sub
End Class
