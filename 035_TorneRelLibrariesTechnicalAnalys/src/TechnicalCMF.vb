' Computes Chaikin Money Flow: for each record, the money flow volume of the last Periods bars
' divided by their total volume. Prices and volume are read by column name ("High", "Close", "Low"
' and "Volume") from the Rs recordset, not through the source-field settings. The output column is
' cached in CalculateFields, so a PartialRecords call recomputes only the newest record. Any
' runtime error becomes error 1105.
Imports System.Drawing

Public Class TechnicalCMF
    Inherits Technical

    Public Const CMF_STRING As String = "CMF"

    Public Sub New()
        Name = "ChaikinMoney Flow"
        Symbol = CMF_STRING
        Group = GroupTypes.Index

        Dim p As New Parameter("Periods", 21, 65500, 1, 1)
        Parameters.Add(p)

        Dim ls As New LineSerie(CMF_STRING, Color.BurlyWood)
        LineSeries.Add(ls)

        LineSize = LineSizes.Thin

        CreateOnDefaultPanel = False
        Description = "The Chaikin Money Flow oscillator is a momentum indicator that spots buying AndAlso selling by calculating price AndAlso volume together. This indicator is based upon Chaikin Accumulation/Distribution, which is in turn based upon the premise that if a stock closes above its midpoint [(high+low)/2] for the day then there was accumulation that day, AndAlso if it closes below its midpoint, then there was distribution that day."
        Me.UsingPRSTFEX = True
    End Sub

#Region "ICalculate Interface Implementation"

    Public Overrides Sub Calculate()
        On Error GoTo ErrorHandler

        Dim fieldResultName As String

        If Me.FieldResult Is Nothing Then
            fieldResultName = CMF_STRING
        Else
            fieldResultName = Me.FieldResult.Fieldname
        End If

        Dim currentDb As Database = Me.Db
        Dim rsSource As Recordset = Me.Rs

        'get technical parameters
        Dim Periods As Single = Parameters(0).Value

        'get contents of the specified fields
        LineSeries(0).DisplayName = String.Format(".{0} {1}", CMF_STRING, getOptionalString())

        Dim numRecords As Integer = currentDb.GetRecordCount()

        Dim high As Double
        Dim close As Double
        Dim low As Double
        Dim volume As Double

        ' Starting at Periods-1 keeps the window index i-j at zero or above; records before that
        ' index are not written.
        Dim startPos As Integer = CInt(Periods - 1)

        Dim cmfField As Field = Nothing

        ' A reused column gains one NULL_VALUE slot when a record has been appended, so its last
        ' index matches the database.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(fieldResultName) AndAlso CalculateFields(fieldResultName) IsNot Nothing Then
            cmfField = CalculateFields(fieldResultName)

            If numRecords <> cmfField.Items.Count Then
                cmfField.Items.Add(NULL_VALUE)
            End If

            startPos = numRecords - 1
        Else
            cmfField = New Field(fieldResultName, numRecords)
        End If

        Dim mfvSum As Double
        Dim volSum As Double
        Dim cmfValue As Double

        For i As Integer = startPos To numRecords - 1
            mfvSum = 0
            volSum = 0

            ' The window walks backwards from record i over Periods bars, summing money flow
            ' volume and volume separately.
            For j As Integer = 0 To Periods - 1
                high = Convert.ToDouble(rsSource.GetValue("High", i - j))
                close = Convert.ToDouble(rsSource.GetValue("Close", i - j))
                low = Convert.ToDouble(rsSource.GetValue("Low", i - j))
                volume = Convert.ToDouble(rsSource.GetValue("Volume", i - j))

                ' A bar with no high-low range adds nothing to the money flow, but its volume
                ' still counts in the total. Example with Periods 2: H12 L10 C11.5 V1000 adds 500
                ' and a flat bar with V500 adds 0, so CMF = 500/1500 = 0.333.
                If high <> low Then
                    mfvSum += ((close - low) - (high - close)) / (high - low) * volume
                End If

                volSum += Convert.ToDouble(rsSource.GetValue("Volume", i - j))
            Next

            ' If the window's total volume is zero, the value is 0.
            If volSum <> 0 Then
                cmfValue = mfvSum / volSum
            Else
                cmfValue = 0
            End If

            If Me.IsNotNullResult = False AndAlso cmfValue <> NULL_VALUE Then
                Me.IsNotNullResult = True
            End If

            cmfField.SetValue(i, cmfValue)
        Next

        If Me.Result IsNot Nothing Then
            Me.Result.Dispose()
        End If

        'build a recost containing the new values
        Dim rsResult As New Recordset()
        rsResult.AddField(cmfField)

        If Me.CalculateFields.ContainsKey(cmfField.Fieldname) Then
            Me.CalculateFields(cmfField.Fieldname) = cmfField
        Else
            Me.CalculateFields.Add(cmfField.Fieldname, cmfField)
        End If

        Result = rsResult

        Exit Sub
ErrorHandler:
        Err.Raise(1105, "Index.ChaikinMoneyFlow.UnexpectedError",
                  "An unexpected error has occured", Nothing, Nothing)
    End Sub

#End Region
End Class
