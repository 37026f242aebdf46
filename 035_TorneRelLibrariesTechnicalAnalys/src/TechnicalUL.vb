''' <summary>
''' A collection of price and/or volume technical indicators (and overlays) for the
''' knowledge of Trading/Investing and Computer Programming.
''' </summary>
Public Class TechnicalUL
    Inherits Technical

    Public Const UL_STRING As String = "UL"

    Public Sub New()

        Name = "Ulcer Index"
        Symbol = UL_STRING
        ' The single Periods parameter sets both the window for the highest price and the
        ' averaging window; the output is drawn as a histogram.
        Group = GroupTypes.General
        Source = SourceTypes.Close

        Dim o As Parameter
        Dim o2 As LineSerie

        'Periods
        o = New Parameter("Periods", 14, 65500, 1, 1)
        Parameters.Add(o)

        o2 = New LineSerie(UL_STRING, System.Drawing.Color.BurlyWood)
        o2.DisplayType = LineSerie.LineSerieTypes.Histogram
        LineSeries.Add(o2)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "Developed by Peter Martin and Byron McCann in 1987, the Ulcer Index is a volatility indicator that measures downside risk. The Ulcer Index was first introduced in their 1989 book, The Investors Guide to Fidelity Funds. Originally, the index was designed with mutual funds in mind, which is why it is only focused on downside risk. Mutual funds are designed to make money by increasing in value. The only risk, therefore, is the drawdown or downside. As it's name implies, the Ulcer Index measures the drawdown investors can expect to stomach on any given security. Many consider the Ulcer Index superior to the standard deviation and other measures of risk."
        UsingPRSTFEX = True
    End Sub

    ''' <summary>
    ''' Computes the Ulcer Index in three passes. First it finds the highest source price over each
    ''' Periods window, then the squared percentage drawdown of each price from that high, and
    ''' finally the square root of the mean of Periods squared drawdowns. Only the index is returned
    ''' in Result; the highest and drawdown fields are kept in CalculateFields.
    ''' </summary>
    Public Overrides Sub Calculate()
        Dim fieldPriceSource As Field
        Dim fieldHighest As Field
        Dim fieldUlcerIndex As Field
        Dim fieldDailyDrawdown As Field
        Dim dbLocal As Database
        Dim Highest As Double
        Dim Drawdown As Double
        Dim RecordNumber As Double
        Dim DrawdownSquared As Double
        Dim Periods As Single
        Dim drawdownSum As Double
        Dim LastRecordAvaible As Integer
        Dim ResultRecordSet As Recordset
        Dim I As Integer
        Dim iÌndex As Integer
        Dim CalcRecNumber As Decimal
        Dim lastIndex As Integer
        Dim s As String

        ' Set Fieldname
        If FieldResult Is Nothing Then
            s = UL_STRING
        Else
            s = FieldResult.Fieldname
        End If

        'Set virtual database
        dbLocal = Db

        'set price source
        fieldPriceSource = FieldSource

        'set parameters
        Periods = Parameters(0).Value

        LineSeries(0).DisplayName = String.Format(".{0} {1}", UL_STRING, getOptionalString())

        LastRecordAvaible = dbLocal.GetRecordCount

        ' Forcing AllRecords means the PartialRecords branches below are not taken, so every call
        ' recomputes all records from the start.
        CalculateMode = CalculationModes.AllRecords

        ' The first full window ends at index Periods - 1, so earlier records get no highest
        ' value.
        lastIndex = Periods - 1

        'Get Highest price used on the period
        'Existing results
        fieldHighest = Nothing
        If CalculateMode = CalculationModes.PartialRecords _
            AndAlso CalculateFields.ContainsKey(s) AndAlso Not CalculateFields(s) Is Nothing Then

            'Existing field
            fieldHighest = CalculateFields(s)

            'Items was added at live mode
            If LastRecordAvaible <> fieldHighest.Items.Count Then
                fieldHighest.Items.Add(NULL_VALUE)
            End If
            lastIndex = LastRecordAvaible - 1
        Else
            'New result
            fieldHighest = New Field(s, LastRecordAvaible)
        End If

        For iÌndex = lastIndex To LastRecordAvaible - 1
            ' Highest starts at the current price and scans back over Periods records, including
            ' the current one. Example: Periods 3 and prices 100, 105, 102 give 105 at the third
            ' record.
            Highest = fieldPriceSource.GetValue(iÌndex)

            For I = 0 To Periods - 1
                RecordNumber = fieldPriceSource.GetValue(iÌndex - I)
                If RecordNumber > Highest Then
                    Highest = RecordNumber
                End If
            Next I

            'Not Null?
            If IsNotNullResult = False AndAlso CBool(Highest <> NULL_VALUE) Then
                IsNotNullResult = True
            End If

            fieldHighest.SetValue(iÌndex, Highest)
        Next

        If CalculateFields.ContainsKey(fieldHighest.Fieldname) Then
            CalculateFields(fieldHighest.Fieldname) = fieldHighest
        Else
            CalculateFields.Add(fieldHighest.Fieldname, fieldHighest)
        End If

        ' Drawdowns start at the first record that has a highest value.
        lastIndex = Periods - 1

        'Existing results
        fieldUlcerIndex = Nothing
        fieldDailyDrawdown = Nothing
        If CalculateMode = CalculationModes.PartialRecords _
            AndAlso CalculateFields.ContainsKey(UL_STRING) AndAlso Not CalculateFields(UL_STRING) Is Nothing Then

            'Existing field
            fieldUlcerIndex = CalculateFields(UL_STRING)
            fieldDailyDrawdown = CalculateFields("DR")

            'Items was added at live mode
            If LastRecordAvaible <> fieldUlcerIndex.Items.Count Then
                fieldUlcerIndex.Items.Add(NULL_VALUE)
                fieldDailyDrawdown.Items.Add(NULL_VALUE)
            End If
            lastIndex = LastRecordAvaible - 1
        Else
            'New result
            fieldUlcerIndex = New Field(UL_STRING, LastRecordAvaible)
            fieldDailyDrawdown = New Field("DR", LastRecordAvaible)
        End If

        drawdownSum = 0
        Drawdown = 0
        DrawdownSquared = 0
        CalcRecNumber = 0
        Highest = 0

        'Calculate daily drawdown % and its square.
        For iÌndex = lastIndex To LastRecordAvaible - 1
            ' Drawdown is a percentage of the rolling highest price and is never positive. Example: price
            ' 90 and highest 100 give (90 - 100) / 100 * 100 = -10, stored squared as 100.
            Drawdown = ((fieldPriceSource.GetValue(iÌndex) - fieldHighest.GetValue(iÌndex)) / fieldHighest.GetValue(iÌndex)) * 100
            'Not Null?
            If IsNotNullResult = False AndAlso CBool(Drawdown <> NULL_VALUE) Then
                IsNotNullResult = True
            End If
            ' Only the squared drawdown is stored in DR, so its sign is dropped here.
            DrawdownSquared = CDbl(Drawdown * Drawdown)
            fieldDailyDrawdown.SetValue(iÌndex, DrawdownSquared)
        Next

        'Calculate sum of squared drawdown and average drawdown squared
        For iÌndex = lastIndex To LastRecordAvaible - 1
            ' Each pass averages Periods squared drawdowns from iÌndex forward and writes the
            ' result at the window's last record, so every value is a trailing average ending at
            ' that record. The check skips windows that would run past the last record. The first
            ' value lands at 2 * (Periods - 1), which is index 26 for Periods 14.
            If iÌndex + Periods - 1 <= LastRecordAvaible - 1 Then
                drawdownSum = 0
                For I = 0 To Periods - 1
                    drawdownSum = drawdownSum + fieldDailyDrawdown.GetValue(iÌndex + I)
                Next

                'Calculate the Ulcer Index
                drawdownSum = drawdownSum / Periods
                ' Example: Periods 3 with squared drawdowns 100, 0 and 25 gives the square root of
                ' 125 / 3, about 6.45.
                CalcRecNumber = CDec(Math.Sqrt(drawdownSum))

                fieldUlcerIndex.SetValue(iÌndex + Periods - 1, CDbl(CalcRecNumber))
            End If
        Next

        'Dispose old results
        If Not Result Is Nothing Then Result.Dispose()

        'Add Result to recordset
        ResultRecordSet = New Recordset
        ' Only the Ulcer Index goes into Result; the drawdown field is kept only in
        ' CalculateFields.
        ResultRecordSet.AddField(fieldUlcerIndex)

        'Add resultes to fields
        If CalculateFields.ContainsKey(fieldUlcerIndex.Fieldname) Then
            CalculateFields(fieldUlcerIndex.Fieldname) = fieldUlcerIndex
        Else
            CalculateFields.Add(fieldUlcerIndex.Fieldname, fieldUlcerIndex)
        End If
        If CalculateFields.ContainsKey(fieldDailyDrawdown.Fieldname) Then
            CalculateFields(fieldDailyDrawdown.Fieldname) = fieldDailyDrawdown
        Else
            CalculateFields.Add(fieldDailyDrawdown.Fieldname, fieldDailyDrawdown)
        End If

        'set result
        Result = ResultRecordSet
    End Sub
End Class
