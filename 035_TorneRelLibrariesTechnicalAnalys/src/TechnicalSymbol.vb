' Overlays a second symbol's price bars by copying high, low, open and close from the overlay
' recordset held in RsOverlay under SymbolOverlay. Four bar-chart series are registered in a fixed
' order, and the LineSeries indices 0 to 3 used in Calculate rely on that order. Calculate
' prepares one Field per price, reusing stored ones in partial mode, and copies the overlay values
' when the overlay symbol is known. It then adds all four fields to Result and to CalculateFields.
Imports System.Drawing

Public Class TechnicalSymbol
    Inherits Technical

    ''' <summary>
    ''' These lowercase names are both the output field names and the column names read from the
    ''' overlay recordset, so they must match the overlay's columns.
    ''' </summary>
    Public Const HIGH_STRING As String = "high"
    Public Const LOW_STRING As String = "low"
    Public Const OPEN_STRING As String = "open"
    Public Const CLOSE_STRING As String = "close"

    Public Sub New()
        Me.Name = "SYMBOL"
        Me.Symbol = "SYMBOL"
        Me.Group = GroupTypes.Data
        Me.Source = SourceTypes.Symbol
        Me.SourceName = "{0}"

        ' Create the serie
        Dim serie As LineSerie
        ' Series are added high, low, open, close, and the DisplayName updates in Calculate index
        ' them in that order.
        serie = New LineSerie(HIGH_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        serie.DisplayType = LineSerie.LineSerieTypes.BarChart
        LineSeries.Add(serie)
        serie = New LineSerie(LOW_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        serie.DisplayType = LineSerie.LineSerieTypes.BarChart
        LineSeries.Add(serie)
        serie = New LineSerie(OPEN_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        serie.DisplayType = LineSerie.LineSerieTypes.BarChart
        LineSeries.Add(serie)
        serie = New LineSerie(CLOSE_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        serie.DisplayType = LineSerie.LineSerieTypes.BarChart
        LineSeries.Add(serie)

        Me.LineSize = LineSizes.Medium

        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = False
        Me.DecimalPlaces = 2

        Me.Description = "Overlay Symbol"
    End Sub

    Public Overrides Sub Calculate()
        MyBase.Calculate()

        ' Check Error
        On Error GoTo errorHandler

        ' Get the serie to calculate
        Dim sourceDb As Database = Me.Db

        ' Get field that we used to calculate
        Dim fHigh As Field = Nothing
        Dim fLow As Field = Nothing
        Dim fOpen As Field = Nothing
        Dim FClose As Field = Nothing

        ' Update the serie info
        LineSeries(0).DisplayName = String.Format(".{0} {1}", SymbolOverlay & "." + HIGH_STRING, getOptionalString())
        ' Each display name joins the overlay symbol and the price name. For example, overlay ABC
        ' gives ".ABC.low" followed by a space and the optional string.
        LineSeries(1).DisplayName = String.Format(".{0} {1}", SymbolOverlay & "." + LOW_STRING, getOptionalString())
        LineSeries(2).DisplayName = String.Format(".{0} {1}", SymbolOverlay & "." + OPEN_STRING, getOptionalString())
        LineSeries(3).DisplayName = String.Format(".{0} {1}", SymbolOverlay & "." + CLOSE_STRING, getOptionalString())

        ' Variables
        Dim t As Integer
        Dim n As Integer = sourceDb.GetRecordCount
        ' Start index for the copy loop. Any of the four partial branches below moves it to n - 1,
        ' so a partial run refreshes only the newest record.
        Dim itemStart As Integer = 0
        Dim symbolDb As Recordset = Nothing

        ' Create  new field
        If MyBase.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(HIGH_STRING) Then
            fHigh = Me.CalculateFields(HIGH_STRING)
            ' At most one NULL_VALUE placeholder is appended, so each stored field must be no more
            ' than one record short of n.
            If n <> fHigh.Items.Count Then
                fHigh.Items.Add(Technical.NULL_VALUE)
            End If
            itemStart = n - 1 ' Get the last item for the next step
        Else             ' Create  new field
            fHigh = New Field(HIGH_STRING, n)
        End If

        If MyBase.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(LOW_STRING) Then
            fLow = Me.CalculateFields(LOW_STRING)
            If n <> fLow.Items.Count Then
                fLow.Items.Add(Technical.NULL_VALUE)
            End If
            itemStart = n - 1 ' Get the last item for the next step
        Else             ' Create  new field
            fLow = New Field(LOW_STRING, n)
        End If

        If MyBase.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(OPEN_STRING) Then
            fOpen = Me.CalculateFields(OPEN_STRING)
            If n <> fOpen.Items.Count Then
                fOpen.Items.Add(Technical.NULL_VALUE)
            End If
            itemStart = n - 1 ' Get the last item for the next step
        Else             ' Create  new field
            fOpen = New Field(OPEN_STRING, n)
        End If

        If MyBase.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(CLOSE_STRING) Then
            FClose = Me.CalculateFields(CLOSE_STRING)
            If n <> FClose.Items.Count Then
                FClose.Items.Add(Technical.NULL_VALUE)
            End If
            itemStart = n - 1 ' Get the last item for the next step
        Else             ' Create  new field
            FClose = New Field(CLOSE_STRING, n)
        End If

        ' With no overlay symbol, or one absent from RsOverlay, no values are copied and the
        ' fields are published as created or as previously stored.
        If SymbolOverlay <> "" Then
            If RsOverlay.ContainsKey(SymbolOverlay) Then
                symbolDb = RsOverlay(SymbolOverlay)

                ' Unlike the other data series here, this loop never sets IsNotNullResult.
                For t = itemStart To n - 1
                    Dim high, low, open, close As Double
                    high = Convert.ToDouble(symbolDb.GetValue(HIGH_STRING, t))
                    low = Convert.ToDouble(symbolDb.GetValue(LOW_STRING, t))
                    open = Convert.ToDouble(symbolDb.GetValue(OPEN_STRING, t))
                    close = Convert.ToDouble(symbolDb.GetValue(CLOSE_STRING, t))
                    ' All four prices are written at the same index t, so the overlay values line
                    ' up with the main records by position.
                    fHigh.SetValue(t, high)
                    fLow.SetValue(t, low)
                    fOpen.SetValue(t, open)
                    FClose.SetValue(t, close)
                Next
            End If
        End If

        Dim newRs As New Recordset

        If Result IsNot Nothing Then
            Result.Dispose()
        End If

        ' Fields are added in the same high, low, open, close order as the series.
        newRs.AddField(fHigh)
        newRs.AddField(fLow)
        newRs.AddField(fOpen)
        newRs.AddField(FClose)

        ' Add field to list
        If Me.CalculateFields.ContainsKey(fHigh.Fieldname) Then
            ' Each field is stored under its own name, so the next partial run finds all four.
            Me.CalculateFields(fHigh.Fieldname) = fHigh
        Else
            Me.CalculateFields.Add(fHigh.Fieldname, fHigh)
        End If

        ' Add field to list
        If Me.CalculateFields.ContainsKey(fLow.Fieldname) Then
            Me.CalculateFields(fLow.Fieldname) = fLow
        Else
            Me.CalculateFields.Add(fLow.Fieldname, fLow)
        End If

        ' Add field to list
        If Me.CalculateFields.ContainsKey(fOpen.Fieldname) Then
            Me.CalculateFields(fOpen.Fieldname) = fOpen
        Else
            Me.CalculateFields.Add(fOpen.Fieldname, fOpen)
        End If


        ' Add field to list
        If Me.CalculateFields.ContainsKey(FClose.Fieldname) Then
            Me.CalculateFields(FClose.Fieldname) = FClose
        Else
            Me.CalculateFields.Add(FClose.Fieldname, FClose)
        End If

        Result = newRs
        Exit Sub
errorHandler:
        ' Any runtime error after On Error is raised again as error 1105 with a generic message.
        Err.Raise(1105, "General.PE.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
