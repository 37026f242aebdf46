'================================================================================
' Title:       FORC.vb
' Description: A class for calculating and holding the calculated FORC data 
'
'              The Close of the calculated Trendline is used.
'              This class is derived from the class Technical.
'
' Created:     03-20-2007
'================================================================================

Imports System.Drawing

''' <summary>
''' Rolling least-squares forecast over the last Periods values of the source. Each output record
''' holds the fitted line of its window, extended one step past the window's end.
''' </summary>
Public Class TechnicalFORC
    Inherits Technical

    Public Const FORC_STRING As String = "FORC"

    '    Name: Class constructor with default values
    Public Sub New()
        MyBase.New()

        Name = "LinearRegression Forecast"
        Symbol = FORC_STRING
        Group = Technical.GroupTypes.Linear
        Source = Technical.SourceTypes.Close

        Dim Para As New Parameter("Periods", 14, 65500, 2, 1)
        Parameters.Add(Para)

        Dim FieldColor As Color = System.Drawing.Color.AliceBlue
        Dim Field As New LineSerie(FORC_STRING, FieldColor)
        LineSeries.Add(Field)

        LineSize = Technical.LineSizes.Thin
        CreateOnDefaultPanel = False 'Create on the active Panel. Same as a Study
        Description = "Linear regression is a common statistical method used to forecast values using least squares fit."

        UsingPRSTFEX = True

    End Sub 'New


    '    Name: Calculate the Technical
    Public Overrides Sub Calculate()
        ' Any runtime error below is replaced by error 1105, so callers never see the original
        ' error number or message.
        On Error GoTo Error_Handler

        Dim Db As Database = MyBase.Db

        Dim FieldSource As Field = MyBase.FieldSource
        Dim Periods As Single = Parameters(0).Value
        Dim FieldResult As Field = MyBase.FieldResult
        Dim FieldName As String

        ' This name is the key into CalculateFields, so a later partial run finds the same stored
        ' series.
        If FieldResult Is Nothing Then FieldName = FORC_STRING Else FieldName = FieldResult.Fieldname

        LineSeries.Item(0).DisplayName = String.Format(".{0} {1}", FORC_STRING, getOptionalString())

        Dim LinearRegressionField As Field

        Dim Forecast, Intercept, b, c, R As Decimal
        Dim j, p As Integer
        Dim n As Integer
        Dim LinearRegressionResult As Recordset
        Dim o As Integer
        Dim H As Integer

        Dim Records As Integer = Db.GetRecordCount 'Get the number of records
        Dim Year As Integer

        ' This is the first record with a full window. With start record 0 and Periods 14 it is
        ' record 13, whose window covers records 0 through 13.
        Year = (GetStartRecord(FieldSource) + Periods) - 1

        LinearRegressionField = Nothing
        ' Partial mode reuses the stored series. It appends one NULL_VALUE slot when the record
        ' count has changed and recomputes only the last record.
        If CalculateMode = CalculationModes.PartialRecords _
         AndAlso CalculateFields.ContainsKey(FieldName) Then
            LinearRegressionField = CalculateFields.Item(FieldName)
            If Not Records = LinearRegressionField.Items.Count Then
                LinearRegressionField.Items.Add(NULL_VALUE)
            End If
            Year = Math.Max(Year, Records - 1)
        Else
            LinearRegressionField = New Field(FieldName, Records)
        End If

        For o = Year To Records - 1

            '-----------------------------------------------------
            '--- Name    : Linear regression.
            H = Periods
            ' Slots 1 to H hold the window, oldest first. Slots 0 and H+1 are never filled.
            Dim arrData(H + 1) As Decimal 'array of input data
            'assign records in the array
            p = o
            Db.SetPosition(CInt(o - (Periods - 1)))
            For j = 1 To CInt(Periods)

                Dim val As Decimal = CDec(FieldSource.GetValue(Db.GetPosition))
                ' A NULL_VALUE reading leaves 0 in its slot, and that slot still counts toward n.
                If val <> NULL_VALUE Then arrData(j) = val
                Db.MoveNext() 'Move to the next record

            Next j

            Db.SetPosition(p)
            'calculate and put into array and display
            Dim sum1 As Decimal = 0
            Dim sum2 As Decimal = 0
            Dim sum3 As Decimal = 0
            Dim sum4 As Decimal = 0
            Dim sum5 As Decimal = 0

            For n = 1 To H
                sum1 += n
                sum2 += arrData(n)
                sum3 += n * n
                sum4 += arrData(n) * arrData(n)
                sum5 += arrData(n) * n
            Next n

            ' The intercept is the window mean minus (n + 1) / 2 slopes, the mean of x = 1..n, and
            ' the forecast adds n + 1 slopes to it, one step past the window.
            n = H * 1

            ' c and b are the centred cross and x sums over x = 1..n. For n = 14, sum1 = 105, sum3
            ' = 1015 and b = 1015 - 787.5 = 227.5.
            c = sum5 - sum1 * sum2 / n
            ' b is zero only when n is 1. In that case the slope is set to 1 instead of dividing a
            ' Decimal by zero.
            b = sum3 - sum1 * sum1 / n

            'Slope (m)
            If b = 0 Then R = 1 Else R = c / b

            'Intercept (B or C)
            Intercept = 1 / n * sum2 - sum1 / n * R

            'Forecast (next period)
            Forecast = (n + 1) * R + Intercept

            If o >= Periods - 1 Then
                If Not IsNotNullResult AndAlso Forecast <> NULL_VALUE Then IsNotNullResult = True
                LinearRegressionField.SetValue(o, CDbl(Forecast))
            End If
            Db.MoveNext()

        Next o

        '*************************************************************

        If Not MyBase.Result Is Nothing Then MyBase.Result.Dispose()
        LinearRegressionResult = New Recordset

        LinearRegressionResult.AddField(LinearRegressionField)

        ' The series is stored under FieldName so the next partial run can extend it.
        If CalculateFields.ContainsKey(FieldName) Then
            CalculateFields.Item(FieldName) = LinearRegressionField
        Else
            CalculateFields.Add(FieldName, LinearRegressionField)
        End If

        MyBase.Result = LinearRegressionResult

        Exit Sub

Error_Handler:
        Err.Raise(1105, "LinearRegression.UnexpectedError", "An unexpected error has occured")

    End Sub 'Calculate

End Class
