' Publishes the symbol's settlement price as a line series by copying the source recordset's
' Settle field into a new Field, with zero prices turned into NULL_VALUE. The field is kept in
' CalculateFields under the Settle name. A partial run can then append to it and recompute only
' the last record, and the field becomes the sole field of Result.
Imports System.Drawing

Public Class TechnicalSettle
    Inherits Technical

    ''' <summary>
    ''' Serves as the series name, the output field name and the CalculateFields key. Name is set to
    ''' a different text, and that text is not used as a key here.
    ''' </summary>
    Public Const SETTLE_STRING As String = "Settle"

    Public Sub New()
        Me.Name = "Settle Price"
        Me.Symbol = SETTLE_STRING
        Me.Group = GroupTypes.Data
        Me.Source = SourceTypes.Symbol
        Me.SourceName = "{0}"

        ' Create the serie
        Dim serie As LineSerie
        serie = New LineSerie(SETTLE_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        LineSeries.Add(serie)

        Me.LineSize = LineSizes.Medium

        Me.CreateOnDefaultPanel = False
        Me.Description = "Settlement price of symbol."
        Me.UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        MyBase.Calculate()

        ' Update Parameter
        Dim var As String = SETTLE_STRING
        If var = "" Then var = SETTLE_STRING

        ' Check Error
        On Error GoTo errorHandler

        ' Get the serie to calculate
        Dim sourceDb As Database = Me.Db
        Dim sourceRs As Recordset = Me.Rs

        ' Get field that we used to calculate
        Dim settleField As Field = sourceRs.GetField(SETTLE_STRING)

        ' Update the serie info
        Dim n As Integer = sourceDb.GetRecordCount
        LineSeries(0).DisplayName = String.Format(".{0} {1}", SETTLE_STRING, getOptionalString())

        ' Variables
        Dim t As Integer
        Dim item As Integer = 0
        Dim newField As Field = Nothing

        ' is partial calculated ?
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(var) Then
            ' recup last field
            newField = Me.CalculateFields(var)
            ' At most one NULL_VALUE is appended, so a partial run assumes at most one new record
            ' since the last run.
            If n <> newField.Items.Count Then
                newField.Items.Add(Technical.NULL_VALUE)
            End If
            ' From here the loop covers only index n - 1.
            item = n - 1
        Else

            ' field creation
            newField = New Field(var, n)
        End If

        ' Calculate
        For t = item To n - 1
            Dim resultValue As Double = settleField.GetValue(t)
            If Me.IsNotNullResult = False Then
                If resultValue <> NULL_VALUE Then Me.IsNotNullResult = True
            End If

            ' Set result serie
            If resultValue = 0 Then resultValue = NULL_VALUE
            ' A settlement of 0 has just been replaced by NULL_VALUE, so zero prices are stored as
            ' missing values rather than as 0.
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
        Err.Raise(1105, "General.Volume.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
