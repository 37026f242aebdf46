' Shows the symbol's volume as a thin histogram coloured up or down by close price. Calculate
' reads the volume field from GetFieldSource(SourceTypes.Volume) and scales each value by BoardLot
' unless DisplayAsBoardLot is set. It writes the result into a Field named Vol, which is kept in
' CalculateFields for partial runs and published as the only field of Result.
Imports System.Drawing

Public Class TechnicalVolume
    Inherits Technical

    Public Const VOL_STRING As String = "Vol"

    Public Sub New()
        Me.Name = "Volume"
        Me.Symbol = VOL_STRING
        Me.Group = GroupTypes.Data
        Me.Source = SourceTypes.Symbol
        Me.SourceName = "{0}"

        ' Create the serie
        Dim serie As LineSerie
        serie = New LineSerie(VOL_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        serie.DisplayType = LineSerie.LineSerieTypes.Histogram
        LineSeries.Add(serie)

        Me.LineSize = LineSizes.Thin

        Me.CreateOnDefaultPanel = False

        Me.Description = "Volume of symbol."
        Me.TickVisibled = False

        Me.CreateOnActivePanel = False

        Me.DecimalPlaces = 0
        Me.UsingPRSTFEX = True

        ' Appearance
        Me.SupportDisplayUpDownColor = True
        Me.DisplayUpDownType = "DISPLAY_COLOR_BY_CLOSE_PRICE"
        Me.exceptUsing = False
    End Sub

    Public Overrides Sub Calculate()
        MyBase.Calculate()

        ' Update Parameter
        Dim var As String = VOL_STRING
        If var = "" Then var = VOL_STRING

        ' Check Error
        On Error GoTo errorHandler

        ' Get the serie to calculate
        Dim sourceDb As Database = Me.Db

        ' Get field that we used to calculate
        Dim volField As Field = GetFieldSource(SourceTypes.Volume)

        ' Update the serie info
        LineSeries(0).DisplayName = String.Format(".{0} {1}", VOL_STRING, getOptionalString())

        ' Variables
        Dim t As Integer, i As Integer
        Dim n As Integer = sourceDb.GetRecordCount
        Dim item As Integer = 0
        Dim newField As Field = Nothing

        ' is partial calculated ?
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(var) Then
            ' recup last field
            newField = Me.CalculateFields(var)
            ' Pads the stored field with NULL_VALUE until it has n items; for example, 48 stored
            ' with n = 50 adds two. When the field already has n or more items, the loop does not
            ' run.
            For i = 1 To n - newField.Items.Count
                newField.Items.Add(Technical.NULL_VALUE)
            Next
            ' Only index n - 1 is recomputed in partial mode.
            item = n - 1
        Else

            ' field creation
            newField = New Field(var, n)
        End If

        ' Calculate
        For t = item To n - 1
            Dim resultValue As Double = volField.GetValue(t)

            ' The non-null check uses the raw volume, before any board-lot scaling.
            If Me.IsNotNullResult = False Then
                If resultValue <> NULL_VALUE Then Me.IsNotNullResult = True
            End If

            ' When DisplayAsBoardLot is False, the raw value is multiplied by BoardLot; for
            ' example, 25 with BoardLot 100 stores 2500. When it is True, the raw value is stored.
            If Me.DisplayAsBoardLot = False Then
                resultValue = resultValue * BoardLot
            End If

            ' Set result serie
            newField.SetValue(t, resultValue)
        Next

        Dim newRs As New Recordset

        If Result IsNot Nothing Then
            Result.Dispose()
        End If

        newRs.AddField(newField)

        ' Info for displayUpDown Color
        UpdateFiledInfo(newField)

        ' Add field to list
        If Me.CalculateFields.ContainsKey(newField.Fieldname) Then
            Me.CalculateFields(newField.Fieldname) = newField
        Else
            Me.CalculateFields.Add(newField.Fieldname, newField)
        End If

        ' Update serie properties
        Me.SerieNameToDisplayUpDown = newField.Fieldname

        ' SerieNameToDisplayUpDown now names this Vol field, which ties the up/down colouring to
        ' it.
        Result = newRs
        Exit Sub
errorHandler:
        ' Any runtime error after On Error is raised again as error 1105 with a generic message.
        Err.Raise(1105, "General.Volume.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
