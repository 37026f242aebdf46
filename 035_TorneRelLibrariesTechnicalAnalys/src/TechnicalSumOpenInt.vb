' Shows summary open interest as a histogram by copying each record's SummaryOpenInt value from
' the source recordset into a Field named SUM_OpenInt. The constructor turns on up/down colouring
' by value. Calculate builds the field, or extends the stored one in partial mode, writes the
' values, registers the field in CalculateFields and sets it as Result.
Imports System.Drawing

Public Class TechnicalSumOpenInt
    Inherits Technical

    ''' <summary>
    ''' The symbol, series name and output field name all use this constant, while the source column
    ''' read in Calculate is SummaryOpenInt.
    ''' </summary>
    Public Const AccumOpenInt_STRING As String = "SUM_OpenInt"

    Public Sub New()
        Me.Name = "Summary OpenInt"
        Me.Symbol = AccumOpenInt_STRING
        Me.Group = GroupTypes.Data
        Me.Source = SourceTypes.Symbol
        Me.SourceName = "{0}"

        ' Create the serie
        Dim serie As LineSerie
        serie = New LineSerie(AccumOpenInt_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        serie.DisplayType = LineSerie.LineSerieTypes.Histogram
        LineSeries.Add(serie)

        Me.LineSize = LineSizes.Medium

        Me.CreateOnDefaultPanel = False

        Me.DecimalPlaces = 3

        Me.Description = "SUMMARY Open Interest"
        Me.usingAccumOpentInt = True

        ' Appearance
        Me.SupportDisplayUpDownColor = True
        Me.EnabledDisplayUpDownColor = True
        ' Up/down colouring is enabled and chosen by value. Unlike Value and Volume, Calculate
        ' here neither sets SerieNameToDisplayUpDown nor calls UpdateFiledInfo.
        Me.DisplayUpDownType = "DISPLAY_COLOR_BY_VALUE"
    End Sub

    Public Overrides Sub Calculate()
        MyBase.Calculate()

        ' Update Parameter
        Dim var As String = AccumOpenInt_STRING
        If var = "" Then var = AccumOpenInt_STRING

        ' Check Error
        On Error GoTo errorHandler

        ' Get the serie to calculate
        Dim sourceDb As Database = Me.Db
        Dim sourceRs As Recordset = Me.Rs

        ' Get field that we used to calculate
        Dim sumOpenIntField As Field = sourceRs.GetField("SummaryOpenInt")

        ' Update the serie info
        LineSeries(0).DisplayName = String.Format(".{0} {1}", AccumOpenInt_STRING, getOptionalString())

        ' Variables
        Dim t As Integer
        Dim n As Integer = sourceDb.GetRecordCount
        Dim item As Integer = 0
        Dim newField As Field = Nothing

        ' is partial calculated ?
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(var) Then
            ' recup last field
            newField = Me.CalculateFields(var)
            ' Appends at most one NULL_VALUE placeholder, so the stored field must be no more than
            ' one record short of n.
            If n <> newField.Items.Count Then
                newField.Items.Add(Technical.NULL_VALUE)
            End If
            ' Partial runs rewrite only the last record.
            item = n - 1
        Else

            ' field creation
            newField = New Field(var, n)
        End If

        ' Calculate
        For t = item To n - 1
            ' The raw value, NULL_VALUE included, is copied without scaling.
            Dim resultValue As Double = sumOpenIntField.GetValue(t)

            If Me.IsNotNullResult = False Then
                If resultValue <> NULL_VALUE Then Me.IsNotNullResult = True

            End If

            newField.SetValue(t, resultValue)
        Next

        Dim newRs As New Recordset

        If Result IsNot Nothing Then
            Result.Dispose()
        End If

        newRs.AddField(newField)

        ' Add field to list
        If Me.CalculateFields.ContainsKey(newField.Fieldname) Then
            Me.CalculateFields(newField.Fieldname) = newField
        Else
            Me.CalculateFields.Add(newField.Fieldname, newField)
        End If

        Result = newRs
        Exit Sub

errorHandler:
        ' Any runtime error after On Error is raised again as error 1105 with a generic message.
        Err.Raise(1105, "General.ACCUM_OPENINT.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
