' Provides the symbol's traded value as a thin histogram whose bars are coloured up or down by
' close price. Calculate takes the source field from GetFieldSource(SourceTypes.Value) and copies
' it into a Field named Val, reusing the stored one in partial mode. It passes that field to
' UpdateFiledInfo, stores it in CalculateFields and points SerieNameToDisplayUpDown at it before
' publishing it as Result.
Imports System.Drawing

Public Class TechnicalValue
    Inherits Technical

    Public Const VAL_STRING As String = "Val"

    Public Sub New()
        Me.Name = "Value"
        Me.Symbol = VAL_STRING
        Me.Group = GroupTypes.Data
        Me.Source = SourceTypes.Symbol
        Me.SourceName = "{0}"

        ' Create the serie
        Dim serie As LineSerie
        serie = New LineSerie(VAL_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        serie.DisplayType = LineSerie.LineSerieTypes.Histogram
        LineSeries.Add(serie)

        Me.LineSize = LineSizes.Thin

        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = False
        Me.DecimalPlaces = 3

        Me.Description = "Value of symbol."
        Me.UsingPRSTFEX = True

        ' Appearance
        Me.SupportDisplayUpDownColor = True
        ' Each bar's colour follows the close price, and the series it applies to is named at the
        ' end of Calculate.
        Me.DisplayUpDownType = "DISPLAY_COLOR_BY_CLOSE_PRICE"
        Me.exceptUsing = False
    End Sub

    Public Overrides Sub Calculate()
        MyBase.Calculate()

        ' Update Parameter
        Dim var As String = VAL_STRING
        If var = "" Then var = VAL_STRING

        ' Check Error
        On Error GoTo errorHandler

        ' Get the serie to calculate
        Dim sourceDb As Database = Me.Db

        ' Get field that we used to calculate
        Dim valField As Field = GetFieldSource(SourceTypes.Value)

        ' Update the serie info
        LineSeries(0).DisplayName = String.Format(".{0} {1}", VAL_STRING, getOptionalString())

        ' Variables
        Dim t As Integer
        Dim n As Integer = sourceDb.GetRecordCount
        Dim item As Integer = 0
        Dim newField As Field = Nothing

        ' is partial calculated ?
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(var) Then
            ' recup last field
            newField = Me.CalculateFields(var)
            ' Appends at most one NULL_VALUE placeholder, so partial mode assumes at most one new
            ' record since the field was stored.
            If n <> newField.Items.Count Then
                newField.Items.Add(Technical.NULL_VALUE)
            End If
            ' Only index n - 1 is recomputed; earlier values stay as stored.
            item = n - 1
        Else

            ' field creation
            newField = New Field(var, n)
        End If

        ' Calculate
        For t = item To n - 1
            ' The value is copied as is; NULL_VALUE passes through unchanged.
            Dim resultValue As Double = valField.GetValue(t)

            If Me.IsNotNullResult = False Then
                If resultValue <> NULL_VALUE Then Me.IsNotNullResult = True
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

        ' SerieNameToDisplayUpDown has just been set to Val, which matches the only field in this
        ' Result.
        Result = newRs
        Exit Sub
errorHandler:
        ' Any runtime error after On Error is raised again as error 1105 with a generic message.
        Err.Raise(1105, "General.Volume.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
