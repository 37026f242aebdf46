Imports System.Drawing

''' <summary>
''' Exposes the symbol's "PE" field as a line series. Only the last record can fall back to the
''' close price divided by ESP_Value when PE is missing.
''' </summary>
Public Class TechnicalPE
    Inherits Technical

    Public Const PE_STRING As String = "PE"

    Public Sub New()
        Me.Name = PE_STRING
        Me.Symbol = PE_STRING
        Me.Group = GroupTypes.Data
        Me.Source = SourceTypes.Symbol
        Me.SourceName = "{0}"

        ' Create the serie
        Dim serie As LineSerie
        serie = New LineSerie(PE_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        serie.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(serie)

        Me.LineSize = LineSizes.Medium

        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = False

        Me.DecimalPlaces = 3

        Me.Description = "Price/ Earning Per Share."
        Me.UsingPSIMS = True
    End Sub


    Public Overrides Sub Calculate()
        MyBase.Calculate()

        ' Update Parameter
        Dim var As String = PE_STRING
        If var = "" Then var = PE_STRING

        ' Check Error
        On Error GoTo errorHandler

        ' Get the serie to calculate
        Dim sourceDb As Database = Me.Db
        Dim sourceRs As Recordset = Me.Rs

        ' Get field that we used to calcul
        Dim peField As Field = sourceRs.GetField(PE_STRING)

        ' Update the serie info
        LineSeries(0).DisplayName = String.Format(".{0} {1}", PE_STRING, getOptionalString())


        ' Variables
        Dim t As Integer
        Dim n As Integer = sourceDb.GetRecordCount
        Dim item As Integer = 0
        Dim newField As Field = Nothing

        ' is partial calculated ?
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(var) Then
            ' recup last field
            newField = Me.CalculateFields(var)
            ' Partial mode appends at most one NULL_VALUE slot, so the field length matches the
            ' record count only when exactly one record was added since the last run.
            If n <> newField.Items.Count Then
                newField.Items.Add(Technical.NULL_VALUE)
            End If
            ' Partial mode recalculates only the last record, index n - 1.
            item = n - 1
        Else
            ' field creation
            newField = New Field(var, n)
        End If

        ' Calculate
        For t = item To n - 1
            Dim resultValue As Double = peField.GetValue(t)

            'if last PE value is not exist then find lastest PE value calculate by ESP and last price
            If (t = n - 1) Then
                ' The fallback applies only to the last record. Earlier missing PE values stay
                ' NULL_VALUE.
                If (resultValue = NULL_VALUE) Then
                    ' An empty or "0" ESP_Value is skipped, so this never divides by zero. For
                    ' example, a close of 25 with ESP_Value "2.5" gives 10.
                    If ESP_Value <> "" Then
                        If ESP_Value <> "0" Then
                            'get last closed price
                            resultValue = CDbl(sourceRs.GetField("Close").Items(t)) / CDbl(ESP_Value)
                        End If
                    End If
                End If
            End If

            If Me.IsNotNullResult = False Then
                If resultValue <> NULL_VALUE Then Me.IsNotNullResult = True
            End If

            'set current value
            newField.SetValue(t, resultValue)
        Next

        Dim newRs As New Recordset

        ' The previous result is disposed before the new recordset replaces it.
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
        Err.Raise(1105, "General.PE.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
