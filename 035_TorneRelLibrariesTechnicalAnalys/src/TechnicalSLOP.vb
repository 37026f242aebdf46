'================================================================================
' Title:       SLOP.vb
' Description: A class for calculating and holding the calculated SLOP data 
'
'              The Close of the calculated Trendline is used.
'              This class is derived from the class Technical.
'
' Created:     03-20-2007
'================================================================================

Imports System.Drawing

''' <summary>
''' Rolling least-squares slope over the last Periods values of the source.
''' </summary>
Public Class TechnicalSLOP
    Inherits Technical

    Public Const SLOP_STRING As String = "SLOP"

    Public Sub New()
        MyBase.New()
        Name = "LinearRegression Slope"
        Symbol = SLOP_STRING
        Group = Technical.GroupTypes.Linear
        Source = Technical.SourceTypes.Close

        Dim Para As New Parameter("Periods", 14, 65500, 2, 1)
        Parameters.Add(Para)

        Dim FieldColor As Color = System.Drawing.Color.AliceBlue
        Dim Field As New LineSerie(SLOP_STRING, FieldColor)
        LineSeries.Add(Field)

        LineSize = Technical.LineSizes.Thin
        CreateOnDefaultPanel = False 'Create on the active Panel. Same as a Study
        Description = "Linear regression is a common statistical method used to forecast values using least squares fit."

        UsingPRSTFEX = True

    End Sub 'New


    '    Name: Calculate the Technical
    Public Overrides Sub Calculate()
        Dim Db As Database = MyBase.Db
        Dim FieldSource As Field = MyBase.FieldSource
        Dim Periods As Single = Parameters.Item(0).Value
        Dim FieldResult As Field = MyBase.FieldResult
        Dim FieldName As String

        If FieldResult Is Nothing Then FieldName = SLOP_STRING Else FieldName = FieldResult.Fieldname

        ' Failures while reading Db, FieldSource, Parameters or FieldResult above keep their own
        ' error. From here on, errors become error 1105.
        On Error GoTo Error_Handler

        LineSeries.Item(0).DisplayName = String.Format(".{0} {1}", SLOP_STRING, getOptionalString())

        Dim j, p As Integer
        Dim n As Integer
        Dim c, b, d, R As Double
        Dim LinearRegressionResult As Recordset
        Dim o As Integer
        Dim H As Integer
        Dim Records As Integer
        Dim LinField As Field
        Dim Year As Integer
        Dim val As Double
        '*************************************************************

        ' Copy the values into the line field

        Records = Db.GetRecordCount() 'Get the number of records
        ' This is the first record with a full window. For example, start record 0 and Periods 14
        ' give record 13.
        Year = GetStartRecord(FieldSource) + Periods - 1 'Use to set the current record
        LinField = Nothing
        ' Partial mode reuses the stored series. It appends one NULL_VALUE slot when the record
        ' count has changed and recomputes only the last record.
        If MyBase.CalculateMode = CalculationModes.PartialRecords _
         AndAlso MyBase.CalculateFields.ContainsKey(FieldName) Then
            LinField = MyBase.CalculateFields.Item(FieldName)
            If Not Records = LinField.Items.Count Then
                LinField.Items.Add(MyBase.NULL_VALUE)
            End If
            Year = Math.Max(Year, Records - 1)
        Else
            LinField = New Field(FieldName, Records) 'Create the field object and give it the name of the LinField.
        End If

        For o = Year To Records - 1

            '-----------------------------------------------------
            '--- Name    : Slope

            '*************************************************************
            H = Periods
            ' Slots 1 to H hold the window, oldest first.
            Dim arrData(H + 1) As Double 'array of input data


            'assign records in the array

            p = o 'Store the current position
            'Go back the number of periods to start from
            Db.SetPosition(CInt(o - Periods + 1))
            ' NULL_VALUE readings are skipped, which leaves 0 in their slots. Those slots still
            ' count toward n.
            For j = 1 To CInt(Periods)
                'Add records to the array
                If FieldSource.GetValue(Db.GetPosition) <> NULL_VALUE Then
                    val = CDbl(FieldSource.GetValue(Db.GetPosition))
                    arrData(j) = val
                End If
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

            ' The slope is c / b with x = 1..n. Example: values 1, 2, 3 give sum1 = 6, sum2 = 6,
            ' sum3 = 14, sum5 = 14, so c = 2, b = 2 and the slope is 1.
            c = sum5 - sum1 * sum2 / n
            b = sum3 - sum1 * sum1 / n
            d = sum4 - sum2 * sum2 / n

            'Slope
            R = c / b

            ' Only records with a full window behind them are written.
            If o >= Periods - 1 Then
                If Not IsNotNullResult AndAlso R <> NULL_VALUE Then IsNotNullResult = True
                LinField.SetValue(o, R)
            End If

            Db.MoveNext() 'Move to the next record

        Next

        '*************************************************************

        If Not MyBase.Result Is Nothing Then MyBase.Result.Dispose()
        LinearRegressionResult = New Recordset
        LinearRegressionResult.AddField(LinField)

        ' The series is stored under FieldName so a partial run can find and extend it.
        If MyBase.CalculateFields.ContainsKey(FieldName) Then
            MyBase.CalculateFields.Item(FieldName) = LinField
        Else
            MyBase.CalculateFields.Add(FieldName, LinField)
        End If

        ' Leaves the database cursor on the first record for whatever reads next.
        MyBase.Db.MoveFirst()
        MyBase.Result = LinearRegressionResult

        Exit Sub

Error_Handler:
        Err.Raise(1105, "LinearRegression.UnexpectedError", "An unexpected error has occured")

    End Sub

End Class
