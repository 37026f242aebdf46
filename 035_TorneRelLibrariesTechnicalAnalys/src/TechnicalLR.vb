'================================================================================
' Title:       LR.vb
' Description: A class for calculating and holding the calculated LR data 
' Created:     03-20-2007
'================================================================================

Imports System.Drawing

''' <summary>
''' Computes slope, intercept, forecast and R-squared in one pass. It always recalculates every
''' record and stores nothing in CalculateFields, so no partial mode applies.
''' </summary>
Public Class TechnicalLR
    Inherits Technical

    Public Const LR_STRING As String = "LR"

    Public Sub New()

        MyBase.New()

        Name = "LinearRegression"
        Symbol = LR_STRING
        Group = Technical.GroupTypes.Linear
        Source = Technical.SourceTypes.Close

        Dim Para As New Parameter("Periods", 14, 65500, 2, 1)
        Parameters.Add(Para)

        Dim FieldColor As Color = System.Drawing.Color.AliceBlue
        Dim Field As New LineSerie(LR_STRING, FieldColor)
        LineSeries.Add(Field)

        LineSize = Technical.LineSizes.Thin
        CreateOnDefaultPanel = False 'Create on the active Panel. Same as a Study
        Description = "Linear regression is a common statistical method used to forecast values using least squares fit."

        UsingPRSTFEX = True

    End Sub 'New

    Public Overrides Sub Calculate()

        Dim LinearRegressionResult As Recordset
        Dim o As Integer
        Dim H As Integer

        Dim Records As Integer
        Dim Periods As Single
        Dim Year As Integer
        Dim n As Integer

        Dim LinField As Field
        Dim IntField As Field
        Dim ForField As Field
        Dim RsqField As Field
        Dim FieldValue As Field

        Dim j, p As Integer
        Dim c, b, d, R2 As Double
        Dim stdRes As Double
        Dim Slope As Double
        Dim Intercept As Double
        Dim Forecast As Double

        Dim Db As Database

        Db = MyBase.Db
        Periods = Parameters.Item(0).Value
        FieldValue = FieldSource

        ' Failures while reading Db, Parameters or FieldSource above keep their own error. From
        ' here on, errors become error 1105.
        On Error GoTo Error_Handler

        Records = Db.GetRecordCount  'Get the number of records
        LinField = New Field("SLOP") 'Create the field object and give it the name of the LinField.
        IntField = New Field("ITCP")
        ForField = New Field("FORC")
        RsqField = New Field("SQAR")

        ' Copy the values into the line field
        Year = (GetStartRecord(FieldValue) + Periods) - 1
        ' Each iteration moves to its own window start, so this position is replaced before any
        ' read.
        Db.SetPosition(GetStartRecord(FieldValue))

        ' The window for record o covers records o - Periods + 1 through o.
        For o = Year To Records - 1

            '-----------------------------------------------------
            '--- Name    : Linear regression.

            '*************************************************************
            H = Periods 'The number of periods used for calculation
            ' Slots 1 to H hold the window, oldest first.
            Dim arrData(H + 1) As Double 'array of input data
            'assign records in the array

            p = o
            Db.SetPosition(CInt(o - Periods + 1))
            For j = 1 To CInt(Periods)
                Dim val As Double = CDbl(FieldValue.GetValue(Db.GetPosition))
                arrData(j) = val
                Db.MoveNext() 'Move to the next record
            Next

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
            ' The intercept is the window mean minus (n + 1) / 2 slopes, and the forecast adds n
            ' slopes to it.
            n = H
            'calculation
            c = sum5 - sum1 * sum2 / n
            b = sum3 - sum1 * sum1 / n
            ' d is the centred sum of squares of the values. R-squared below is c * c / (b * d),
            ' set to 0 when b * d is 0, as in a window of equal values.
            d = sum4 - sum2 * sum2 / n

            'Slope
            Slope = c / b

            'Forecast (next period)
            Forecast = (n * 1) * Slope + (1 / n * sum2 - (n + 1) / 2 * Slope)

            'Intercept
            Intercept = 1 / n * sum2 - (n + 1) / 2 * Slope

            'R squared
            stdRes = b * d
            If stdRes <> 0 Then R2 = c * c / stdRes Else R2 = 0

            If o >= Periods - 1 Then

                LinField.SetValue(o, CDbl(Slope))
                IntField.SetValue(o, CDbl(Intercept))
                ForField.SetValue(o, CDbl(Forecast))
                RsqField.SetValue(o, CDbl(R2))

            End If

            Db.MoveNext() 'Move to the next record

        Next

        '*************************************************************

        If Not MyBase.Result Is Nothing Then MyBase.Result.Dispose()
        LinearRegressionResult = New Recordset

        'Add the field to the resulting recordset. The Add method will make a copy of the field
        LinearRegressionResult.AddField(LinField)
        LinearRegressionResult.AddField(IntField)
        LinearRegressionResult.AddField(ForField)
        LinearRegressionResult.AddField(RsqField)

        ' This is set True whatever values were written.
        IsNotNullResult = True

        ' Leaves the database cursor on the first record for whatever reads next.
        Db.MoveFirst()
        MyBase.Result = LinearRegressionResult

        Exit Sub

Error_Handler:
        Err.Raise(1105, "LinearRegression.UnexpectedError", "An unexpected error has occured")

    End Sub

End Class
