' Divides one price field by another record by record, Close over Open by default through Source
' and Source2. A normal run starts at the earlier of the two fields' start records. When a cached
' result column is reused in PartialRecords mode, only the last record is computed. Any runtime
' error after the handler is armed becomes error 1105.
Imports System.Drawing

Public Class TechnicalCRS
    Inherits Technical

    Public Const CRS_STRING As String = "CRS"

    Public Sub New()
        Name = "Compare Relative Strength"
        Symbol = CRS_STRING
        Group = GroupTypes.Index

        Source = SourceTypes.Close
        Source2 = SourceTypes.Open

        Dim ls As New LineSerie(CRS_STRING, Color.BurlyWood)
        LineSeries.Add(ls)
        LineSize = LineSizes.Thin

        CreateOnDefaultPanel = False
        Description = "The Comparative Relative Strength index divides one price field by another price field."
        Me.UsingPRSTFEX = True
    End Sub

#Region "ICalculate Interface Implementation"

    Public Overrides Sub Calculate()
        Dim fieldResultName As String

        If Me.FieldResult Is Nothing Then
            fieldResultName = CRS_STRING
        Else
            fieldResultName = Me.FieldResult.Fieldname
        End If

        Dim currentDb As Database = Me.Db

        Dim fldSource As Field = Me.FieldSource
        Dim fldSource2 As Field = Me.FieldSource2

        Dim startPos As Integer = GetStartRecord(fldSource)
        Dim startPos2 As Integer = GetStartRecord(fldSource2)

        Dim start As Integer = 1
        ' The earlier of the two start records is used, so the loop begins as soon as either field
        ' has data.
        If startPos <= startPos2 Then
            start = startPos
        Else
            start = startPos2
        End If

        'get contents of the specified fields
        LineSeries(0).DisplayName = String.Format(".{0} {1}", CRS_STRING, getOptionalString())

        Dim numRecords As Integer = currentDb.GetRecordCount()
        On Error GoTo ErrorHandler

        Dim crsField As Field = Nothing

        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(fieldResultName) AndAlso CalculateFields(fieldResultName) IsNot Nothing Then
            crsField = CalculateFields(fieldResultName)

            ' One NULL_VALUE slot is appended when a record has arrived, keeping the column's
            ' indices in step with the database.
            If numRecords <> crsField.Items.Count Then
                crsField.Items.Add(NULL_VALUE)
            End If

            start = numRecords - 1
        Else
            crsField = New Field(fieldResultName, numRecords)
        End If

        Dim pos As Integer = 0

        Dim dvalue1 As Decimal = 0
        Dim dvalue2 As Decimal = 0

        For i As Integer = start To (numRecords - 1)
            pos = i

            ' The values are divided as Decimal. New Decimal throws for NaN or for values beyond
            ' the Decimal range, and the handler reports that as error 1105.
            dvalue1 = New Decimal(fldSource.GetValue(pos))
            dvalue2 = New Decimal(fldSource2.GetValue(pos))

            ' Records where either input is NULL_VALUE are left unwritten, and a zero divisor
            ' writes 0 instead of failing.
            If Convert.ToDouble(dvalue1) <> NULL_VALUE AndAlso Convert.ToDouble(dvalue2) <> NULL_VALUE Then
                Dim d As Double
                If dvalue2 <> Decimal.Zero Then
                    ' Example: a close of 105 over an open of 100 gives 1.05.
                    d = Convert.ToDouble(dvalue1 / dvalue2)
                    If Me.IsNotNullResult = False AndAlso d <> NULL_VALUE Then
                        Me.IsNotNullResult = True
                    End If
                Else
                    d = 0
                End If

                ' The ratio is written straight into Items in its string form, without going
                ' through SetValue.
                crsField.Items(pos) = CStr(d)
            End If

            pos += 1
        Next

        If Me.Result IsNot Nothing Then
            Me.Result.Dispose()
        End If

        'build a recost containing the new values
        Dim rsResult As New Recordset()

        rsResult.Fields.Add(crsField)

        ' Storing the column under its own field name lets the next PartialRecords call find and
        ' extend it.
        If Me.CalculateFields.ContainsKey(crsField.Fieldname) Then
            Me.CalculateFields(crsField.Fieldname) = crsField
        Else
            Me.CalculateFields.Add(crsField.Fieldname, crsField)
        End If

        Result = rsResult

        Exit Sub

ErrorHandler:
        Err.Raise(1105, "Index.ComparativeRelativeStrength.UnexpectedError",
                  "An unexpected error has occured", Nothing, Nothing)
    End Sub

#End Region
End Class
