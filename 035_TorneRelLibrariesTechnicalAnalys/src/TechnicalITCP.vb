'================================================================================
' Title:       ITCP.vb
' Description: A class for calculating and holding the calculated ITCP data 
' Created:     03-20-2007
'================================================================================

Imports System.Drawing

''' <summary>
''' Computes, for each record, the intercept of the least-squares line fitted to the last Periods
''' values of the source field. The result goes into one field keyed by the ITCP symbol, which is
''' cached in CalculateFields so that a partial run can update only the newest record.
''' </summary>
Public Class TechnicalITCP
    Inherits Technical

    ''' <summary>
    ''' Used as the symbol, the line series name and the key of the result field in CalculateFields.
    ''' </summary>
    Public Const ITCP_STRING As String = "ITCP"

    Public Sub New()

        MyBase.New()

        Name = "LinearRegression Intercept"
        Symbol = ITCP_STRING
        Group = Technical.GroupTypes.Linear
        Source = Technical.SourceTypes.Close

        ' Calculate reads Periods as Parameters.Item(0), so this must stay the first parameter
        ' added.
        Dim Para As New Parameter("Periods", 14, 65500, 2, 1)
        Parameters.Add(Para)

        Dim FieldColor As Color = System.Drawing.Color.AliceBlue
        Dim Field As New LineSerie(ITCP_STRING, FieldColor)
        LineSeries.Add(Field)

        LineSize = Technical.LineSizes.Thin
        CreateOnDefaultPanel = False 'Create on the active Panel. Same as a Study
        Description = "Linear regression is a common statistical method used to forecast values using least squares fit."

        UsingPRSTFEX = True

    End Sub 'New

    Public Overrides Sub Calculate()


        Dim Intercept, b, c, R As Double
        Dim j, p As Integer
        Dim n As Integer
        Dim LinearRegressionResult As Recordset
        Dim o As Integer
        Dim H As Integer

        Dim FieldIntercept As Field
        Dim FieldName As String = ITCP_STRING
        Dim Records As Integer
        Dim Periods As Single
        Dim Year As Integer
        Dim val As Double
        Dim FieldSource As Field
        Dim Db As Database

        Db = MyBase.Db
        FieldSource = MyBase.FieldSource
        Periods = Parameters.Item(0).Value

        ' Errors raised while reading Db, FieldSource and the parameter happen before this handler
        ' is active and reach the caller unchanged.
        On Error GoTo Error_Handler

        LineSeries.Item(0).DisplayName = String.Format(".{0} {1}", ITCP_STRING, getOptionalString())

        Records = Db.GetRecordCount() 'Get the number of records

        ' This is the first record whose full window fits after the start record; with a start
        ' record of 0 and 14 periods, the first value written is at index 13.
        Year = GetStartRecord(FieldSource) + Periods - 1
        FieldIntercept = Nothing
        ' In partial mode the cached field is reused, grown by one null slot when a record has
        ' been added, and only the last record is recomputed.
        If MyBase.CalculateMode = CalculationModes.PartialRecords _
         AndAlso MyBase.CalculateFields.ContainsKey(FieldName) Then
            FieldIntercept = MyBase.CalculateFields.Item(FieldName)
            If Not Records = FieldIntercept.Items.Count Then
                FieldIntercept.Items.Add(MyBase.NULL_VALUE)
            End If
            Year = Math.Max(Year, Records - 1)
        Else
            FieldIntercept = New Field(FieldName, Records)
        End If

        For o = Year To Records - 1

            '-----------------------------------------------------
            '--- Name    : Linear regression.
            H = Periods

            ' Slots 1 to H hold the window, oldest first, so x runs from 1 to n; slot 0 and slot H
            ' + 1 stay zero.
            Dim arrData(H + 1) As Double 'array of input data
            'assign records in the array
            p = o
            ' The cursor walks forward from the window start. It is put back to o afterwards, and
            ' the MoveNext at the end of the loop leaves it one past o.
            Db.SetPosition(CInt(o - Periods + 1))
            For j = 1 To CInt(Periods)

                'Collect the data
                val = FieldSource.GetValue(Db.GetPosition)
                arrData(j) = val
                Db.MoveNext() 'Move to the next record
            Next j

            Db.SetPosition(p)
            'calculate and put into array and display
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

            ' The intercept is the window mean minus (n + 1) / 2 slopes, where (n + 1) / 2 is the
            ' mean of x = 1..n.
            n = H * 1

            ' Worked case, n = 3 with values 2, 4, 6: sum1 = 6, sum2 = 12, sum3 = 14 and sum5 =
            ' 28, so c = 4, b = 2, the slope is 2 and the intercept is 4 - 2 * 2 = 0.
            c = sum5 - sum1 * sum2 / n
            ' b equals n(n² - 1) / 12, the spread of x = 1..n, which is positive whenever n is at
            ' least 2.
            b = sum3 - sum1 * sum1 / n

            'Slope (m)
            R = c / b

            'Intercept (B or C)
            Intercept = 1 / n * sum2 - ((n + 1) / 2) * R

            'Display
            If o >= Periods - 1 Then
                ' The flag is raised once, at the first intercept that differs from NULL_VALUE.
                If Not IsNotNullResult AndAlso Intercept <> NULL_VALUE Then IsNotNullResult = True
                FieldIntercept.SetValue(o, CDbl(Intercept))
            End If

            Db.MoveNext()

        Next o

        '*************************************************************

        If Not MyBase.Result Is Nothing Then MyBase.Result.Dispose()
        LinearRegressionResult = New Recordset

        ' The recordset receives the same field object that is cached just below.
        LinearRegressionResult.AddField(FieldIntercept)

        If MyBase.CalculateFields.ContainsKey(FieldName) Then
            MyBase.CalculateFields.Item(FieldName) = FieldIntercept
        Else
            MyBase.CalculateFields.Add(FieldName, FieldIntercept)
        End If

        MyBase.Result = LinearRegressionResult

        Exit Sub

Error_Handler:
        ' Any runtime error after On Error surfaces as error 1105 in place of the original error.
        Err.Raise(1105, "LinearRegression.UnexpectedError", "An unexpected error has occured")

    End Sub

End Class
