' Builds a percentage basis series that compares each record's Close with its CloseUnderly value,
' drawn as a single line. The constructor registers the series and its display flags. Calculate
' fills one Field named by BASIS_STRING, stores it in CalculateFields so a later partial run can
' extend it, and publishes it as Result. In partial mode the stored field is padded to the current
' record count and only the newest record is recomputed.
Imports System.Drawing

Public Class TechnicalPBasis
    Inherits Technical

    ''' <summary>
    ''' Serves as the series name, the output field name and the CalculateFields key, so all three
    ''' must stay equal for a partial run to find the stored field.
    ''' </summary>
    Public Const BASIS_STRING As String = "%Basis"

    Public Sub New()
        Me.Name = "PBasis"
        Me.Symbol = "PBasis"
        Me.Group = GroupTypes.Data
        Me.Source = SourceTypes.Symbol
        Me.SourceName = "{0}"

        ' Create the serie
        Dim serie As LineSerie
        serie = New LineSerie(BASIS_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        serie.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(serie)

        Me.LineSize = LineSizes.Medium

        Me.CreateOnDefaultPanel = False

        Me.Description = "%Basis."
        Me.TickVisibled = False

        Me.CreateOnActivePanel = False

        Me.DecimalPlaces = 3
        Me.UsingPRSTFEX = True

        ' Appearance
        Me.SupportDisplayUpDownColor = False
        Me.DisplayUpDownType = ""
        Me.exceptUsing = False
        Me.usingUnderlyingSymbol = True
    End Sub

    Public Overrides Sub Calculate()
        ' The inherited Calculate runs before any source field is read here.
        MyBase.Calculate()

        ' Update Parameter
        Dim var As String = BASIS_STRING
        If var = "" Then var = BASIS_STRING

        Try

            ' Get the serie to calculate
            Dim sourceDb As Database = Me.Db
            Dim sourceRs As Recordset = Me.Rs

            ' Get field that we used to calculate
            Dim closeUnderField As Field = sourceRs.GetField("CloseUnderly")
            Dim closeField As Field = sourceRs.GetField("Close")

            ' Update the serie info
            LineSeries(0).DisplayName = String.Format(".{0} {1}", BASIS_STRING, getOptionalString())

            ' Variables
            Dim t As Integer, i As Integer
            Dim n As Integer = sourceDb.GetRecordCount
            Dim newField As Field = Nothing
            Dim item As Integer = 0

            ' is partial calculated ?
            If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(var) Then
                ' recup last field
                newField = Me.CalculateFields(var)
                ' Pads the stored field with NULL_VALUE until it holds n items, so the SetValue on
                ' index n - 1 below has a slot. For example, 97 stored items with n = 100 adds
                ' three.
                For i = 1 To n - newField.Items.Count
                    newField.Items.Add(Technical.NULL_VALUE)
                Next
                ' Only the last record is recomputed; earlier values are kept from the previous
                ' run.
                item = n - 1
            Else
                ' field creation
                newField = New Field(var, n)
            End If


            Dim resultValue As Double
            Dim closeUnder, close As Double

            ' Calculate
            For t = item To n - 1
                close = closeField.GetValue(t)
                closeUnder = closeUnderField.GetValue(t)

                ' Basis is the percent gap of Close over the underlying close: Close 105 and
                ' CloseUnderly 100 give (105 - 100) * 100 / 100 = 5.
                If close <> NULL_VALUE AndAlso closeUnder <> NULL_VALUE Then
                    resultValue = (close - closeUnder) * 100 / closeUnder
                ElseIf (close <> NULL_VALUE AndAlso CalculateValues.ContainsKey("LastUnderlying")) Then
                    closeUnder = CalculateValues("LastUnderlying")
                    resultValue = (close - closeUnder) * 100 / closeUnder
                Else
                    resultValue = NULL_VALUE
                End If

                ' IsNotNullResult only moves from False to True, once any record gives a real
                ' value.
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

            UpdateFiledInfo(newField)

            ' Add field to list
            If Me.CalculateFields.ContainsKey(newField.Fieldname) Then
                Me.CalculateFields(newField.Fieldname) = newField
            Else
                Me.CalculateFields.Add(newField.Fieldname, newField)
            End If

            Result = newRs
        Catch ex As Exception

        End Try
    End Sub
End Class
