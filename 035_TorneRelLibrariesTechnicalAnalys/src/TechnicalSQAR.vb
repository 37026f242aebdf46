'================================================================================
' Title:       SQAR.vb
' Description: A class for calculating and holding the calculated SQAR data 
'
'              The Close of the calculated Trendline is used.
'              This class is derived from the class Technical.
'
' Created:     03-20-2007
'================================================================================

Imports System.Drawing


''' <summary>
''' Rolling R-squared of a least-squares fit over the last Periods values of the source.
''' </summary>
Public Class TechnicalSQAR
    Inherits Technical

    Public Const SQAR_STRING As String = "SQAR"

    Public Sub New()
        MyBase.New()

        Name = "LinearRegression RSquared"
        Symbol = SQAR_STRING
        Group = Technical.GroupTypes.Linear
        Source = Technical.SourceTypes.Close

        Dim Para As New Parameter("Periods", 14, 65500, 2, 1)
        Parameters.Add(Para)

        Dim FieldColor As Color = Color.AliceBlue
        Dim Field As New LineSerie(SQAR_STRING, FieldColor)
        LineSeries.Add(Field)

        LineSize = Technical.LineSizes.Thin
        CreateOnDefaultPanel = False 'Create on the active Panel. Same as a Study
        Description = "Linear regression is a common statistical method used to forecast values using least squares fit."

        UsingPRSTFEX = True

    End Sub 'New


    '    Name: Calculate the Technical
    Public Overrides Sub Calculate()
        Dim FieldName As String = SQAR_STRING

        ' The FieldResult name takes precedence over SQAR_STRING when FieldResult is set.
        If FieldResult Is Nothing Then FieldName = SQAR_STRING Else FieldName = FieldResult.Fieldname

        Dim Db As Database = MyBase.Db
        Dim FieldSource As Field = MyBase.FieldSource
        Dim Periods As Single = Parameters.Item(0).Value

        ' Failures while reading Db, FieldSource or Periods above keep their own error. From here
        ' on, errors become error 1105.
        On Error GoTo Error_Handler

        LineSeries.Item(0).DisplayName = String.Format(".{0} {1}", SQAR_STRING, getOptionalString())

        Dim LinearRegressionField As Field

        Dim c, b, d, R As Double
        Dim i, j, p As Integer
        Dim n As Integer
        Dim LinearRegressionResult As Recordset
        Dim Records As Integer
        Dim Year As Integer
        Dim Closes As Double

        ' Copy the values into the line field
        Records = Db.GetRecordCount 'Get the number of records
        ' This is the first record with a full window. For example, start record 0 and Periods 14
        ' give record 13.
        Year = GetStartRecord(FieldSource) + Periods - 1
        LinearRegressionField = Nothing
        ' Partial mode reuses the stored series. It appends one NULL_VALUE slot when the record
        ' count has changed and recomputes only the last record.
        If MyBase.CalculateMode = CalculationModes.PartialRecords _
         AndAlso MyBase.CalculateFields.ContainsKey(FieldName) Then
            LinearRegressionField = MyBase.CalculateFields.Item(FieldName)
            If Not Records = LinearRegressionField.Items.Count Then
                LinearRegressionField.Items.Add(MyBase.NULL_VALUE)
            End If
            Year = Math.Max(Year, Records - 1)
        Else
            LinearRegressionField = New Field(FieldName, Records)
        End If


        For i = Year To Records - 1


            '-----------------------------------------------------
            '--- Name    : R Square

            '*************************************************************
            Dim H As Integer = CInt(Periods)
            ' Slots 1 to H hold the window, oldest first.
            Dim arrData(H + 1) As Double 'array of input data

            'assign records in the array

            p = i 'Store the current position
            'Go back the number of periods to start from
            Db.SetPosition(CInt(i - (Periods - 1)))
            For j = 1 To CInt(Periods)
                'Add records to the array
                Closes = FieldSource.GetValue(Db.GetPosition)
                ' NULL_VALUE readings are copied unchanged and enter the sums like any other
                ' value.
                arrData(j) = Closes
                Db.MoveNext() 'Move to the next record
            Next j

            Db.SetPosition(p)
            ' calculate and put into array and display
            Dim sum1 As Double = 0
            Dim sum2 As Double = 0
            Dim sum3 As Double = 0
            Dim sum4 As Double = 0
            Dim sum5 As Double = 0

            For n = 1 To H
                sum1 += n
                sum2 += arrData(n)
                sum3 += n * n
                sum4 += arrData(n) * arrData(n)
                sum5 += arrData(n) * n
            Next n
            n = H

            c = sum5 - sum1 * sum2 / n
            b = sum3 - sum1 * sum1 / n
            ' R-squared is c * c / (b * d) and lies between 0 and 1. Example: values 1, 2, 3 give
            ' c = 2, b = 2 and d = 14 - 12 = 2, so R = 4 / 4 = 1.
            d = sum4 - sum2 * sum2 / n

            'Rsquared
            Dim stdRes As Double = b * d
            ' A window of equal values makes d zero. The result is then 0 instead of a division by
            ' zero.
            If stdRes <> 0 Then R = c * c / stdRes Else R = 0

            If i >= Periods - 1 Then
                If Not IsNotNullResult AndAlso R <> NULL_VALUE Then IsNotNullResult = True
                LinearRegressionField.SetValue(i, CDbl(R))
            End If
            Db.MoveNext()

        Next

        '*************************************************************

        If Not MyBase.Result Is Nothing Then MyBase.Result.Dispose()
        LinearRegressionResult = New Recordset

        LinearRegressionResult.AddField(LinearRegressionField)

        ' The series is stored under FieldName so a partial run can find and extend it.
        If MyBase.CalculateFields.ContainsKey(FieldName) Then
            MyBase.CalculateFields.Item(FieldName) = LinearRegressionField
        Else
            MyBase.CalculateFields.Add(FieldName, LinearRegressionField)
        End If

        ' Leaves the database cursor on the first record for whatever reads next.
        Db.MoveFirst()
        MyBase.Result = LinearRegressionResult

        Exit Sub

Error_Handler:
        Err.Raise(1105, "LinearRegression.UnexpectedError", "An unexpected error has occured")

    End Sub

End Class
