' Produces an overbought reference line: a field with one value per record, each equal to the
' Level parameter, named by the OBL symbol. A full run rebuilds the field for all records. In
' partial mode the field cached in CalculateFields is reused, given one null slot when a record
' was added, and only the last record is written. The field then goes into a fresh result
' recordset and is stored back in CalculateFields for the next call.
Imports System.Drawing

Public Class TechnicalOBL
    Inherits Technical

    Public Const OBL_STRING As String = "OBL"

    Public Sub New()
        MyBase.New()

        Name = "Overbought Level"
        Symbol = OBL_STRING
        Group = Technical.GroupTypes.Miscellaneous
        ' Level is read back as Parameters.Item(0); a value of 70 gives a flat line at 70 across
        ' the chart.
        Dim Para As New Parameter("Level", 70, 9999, -9999, 1)
        Parameters.Add(Para)

        Dim FieldColor As Color = System.Drawing.ColorTranslator.FromHtml("#FF8000")
        Dim Field As New LineSerie(OBL_STRING, FieldColor)
        Field.LineStyle = Technical.LineStyles.DashDot
        LineSeries.Add(Field)

        LineSize = Technical.LineSizes.Thin
        CreateOnDefaultPanel = False
        ' Unlike the regression technicals, this one also sets CreateOnActivePanel.
        CreateOnActivePanel = True
        Description = "Overbought line level."

    End Sub 'New


    ' Create the plot band

    Public Overrides Sub Calculate()
        '''''''''''''''''''''''''''''''''''''''''''''''''
        ' Create the overbought line calculation
        '''''''''''''''''''''''''''''''''''''''''''''''''

        Dim FieldName As String = OBL_STRING
        Dim i As Integer
        Dim Level As Single

        Dim Records As Integer 'The number of items in the db
        Dim OverBoughtLineField As Field

        Dim OverBoughtLineResult As Recordset

        Dim Db As Database
        Dim EndWhile As Integer

        If FieldName = "" Then FieldName = OBL_STRING

        On Error GoTo Error_Handler

        Db = MyBase.Db
        Level = Parameters.Item(0).Value

        LineSeries.Item(0).DisplayName = String.Format(".{0} {1}", OBL_STRING, getOptionalString())
        Records = Db.GetRecordCount  'Get the number of records
        EndWhile = 0

        OverBoughtLineField = Nothing
        If MyBase.CalculateMode = CalculationModes.PartialRecords _
         AndAlso MyBase.CalculateFields.ContainsKey(FieldName) Then
            OverBoughtLineField = MyBase.CalculateFields.Item(FieldName)
            If Not Records = OverBoughtLineField.Items.Count Then
                OverBoughtLineField.Items.Add(MyBase.NULL_VALUE)
            End If
            ' With EndWhile at Records - 1, the loop below runs once and writes only the newest
            ' record.
            EndWhile = Records - 1
        Else
            OverBoughtLineField = New Field(FieldName, Records)
        End If

        For i = EndWhile To Records - 1

            ' Raised on the first pass unless Level itself equals NULL_VALUE.
            If Not IsNotNullResult AndAlso Level <> NULL_VALUE Then IsNotNullResult = True
            OverBoughtLineField.SetValue(i, Level)

        Next

        If Not MyBase.Result Is Nothing Then MyBase.Result.Dispose()
        OverBoughtLineResult = New Recordset()

        OverBoughtLineResult.AddField(OverBoughtLineField)

        ' The key is the field's own name, which equals FieldName, so it matches the lookup done
        ' in partial mode.
        If CalculateFields.ContainsKey(OverBoughtLineField.Fieldname) Then
            CalculateFields.Item(OverBoughtLineField.Fieldname) = OverBoughtLineField
        Else
            CalculateFields.Add(OverBoughtLineField.Fieldname, OverBoughtLineField)
        End If

        MyBase.Result = OverBoughtLineResult

        Exit Sub

Error_Handler:
        Err.Raise(1105, "Level.OBL.UnexpectedError", "An unexpected error has occured")

    End Sub

End Class
