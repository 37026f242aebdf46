' Exposes a rights-and-benefits data series that copies, record by record, the values of the
' source recordset's "PE" field into a new Field named RIGHT. Calculate reads the source Recordset
' and the record count. It reuses the field stored in CalculateFields in partial mode or builds a
' fresh one, fills it, and publishes it as the single field of Result.
Imports System.Drawing

Public Class TechnicalRIGHT
    Inherits Technical

    Public Const RIGHT_STRING As String = "RIGHT"

    Public Sub New()
        Me.Name = RIGHT_STRING
        Me.Symbol = RIGHT_STRING
        Me.Group = GroupTypes.Data
        Me.Source = SourceTypes.Symbol
        Me.SourceName = "{0}"

        ' Create the serie
        Dim serie As LineSerie
        serie = New LineSerie(RIGHT_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        serie.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(serie)

        Me.LineSize = LineSizes.Medium

        ' Unlike the other data series in these files, this one is created on both the default and
        ' the active panel.
        Me.CreateOnDefaultPanel = True
        Me.CreateOnActivePanel = True

        Me.DecimalPlaces = 2

        Me.Description = "Rights and Benefits."
        Me.UsingRIGHTS = True
    End Sub


    Public Overrides Sub Calculate()
        MyBase.Calculate()

        ' Update Parameter
        Dim var As String = RIGHT_STRING
        If var = "" Then var = RIGHT_STRING

        ' Check Error
        On Error GoTo errorHandler

        ' Get the serie to calculate
        Dim sourceDb As Database = Me.Db
        Dim sourceRs As Recordset = Me.Rs

        ' Get field that we used to calcul
        Dim rightField As Field = sourceRs.GetField("PE")

        ' Update the serie info
        LineSeries(0).DisplayName = String.Format(".{0} {1}", RIGHT_STRING, getOptionalString())


        ' Variables
        Dim t As Integer
        Dim n As Integer = sourceDb.GetRecordCount
        Dim item As Integer = 0
        Dim newField As Field = Nothing

        ' is partial calculated ?
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(var) Then
            ' recup last field
            newField = Me.CalculateFields(var)
            ' Appends at most one NULL_VALUE placeholder, so partial mode expects the record count
            ' to have grown by no more than one since the stored field was built.
            If n <> newField.Items.Count Then
                newField.Items.Add(Technical.NULL_VALUE)
            End If
            ' Only the newest record, index n - 1, is refreshed in partial mode.
            item = n - 1
        Else
            ' field creation
            newField = New Field(var, n)
        End If

        ' Calculate
        For t = item To n - 1
            ' Values pass through unchanged, NULL_VALUE included.
            Dim resultValue As Double = rightField.GetValue(t)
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
        Err.Raise(1105, "General.PE.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
