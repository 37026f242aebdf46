' Builds a money-flow series from high, low, close and volume. Each record first gets a money flow
' volume: the close's position within the high-low range, times volume. Each output point is then
' the sum of those values over the last Periods records. The per-record values go into a working
' column kept as "field1", and the sums go into a result column named after FieldResult or
' ACCD_STRING, which becomes Result. Both columns stay in CalculateFields, so a later
' PartialRecords call can pick them up, grow them by one slot when a record has arrived, and reuse
' them.
Imports System.Drawing

Public Class TechnicalACCDL
    Inherits Technical

    Public Const ACCD_STRING As String = "ACCDL"

    Public Sub New()
        Name = "Accumulation Distribution Line"
        Symbol = ACCD_STRING
        Group = GroupTypes.Index

        Dim p As New Parameter("Periods", 10, 30000, 0.05, 0.05)
        Parameters.Add(p)
        Dim ls As New LineSerie(ACCD_STRING, Color.CadetBlue)
        LineSeries.Add(ls)

        LineSize = LineSizes.Medium
        Source = SourceTypes.Close

        CreateOnDefaultPanel = False
        Description = "Developed by Marc Chaikin, the Accumulation Distribution Line is a volume-based indicator designed to measure the cumulative flow of money into and out of a security. Chaikin originally referred to the indicator as the Cumulative Money Flow Line. As with cumulative indicators, the Accumulation Distribution Line is a running total of each period's Money Flow Volume. First, a multiplier is calculated based on the relationship of the close to the high-low range. Second, the Money Flow Multiplier is multiplied by the period's volume to come up with a Money Flow Volume. A running total of the Money Flow Volume forms the Accumulation Distribution Line. Chartists can use this indicator to affirm a security's underlying trend or anticipate reversals when the indicator diverges from the security price."
        Me.UsingPRSTFEX = True
    End Sub

#Region "ICalculate Interface Implementation"

    Public Overrides Sub Calculate()
        Dim fieldResultName As String

        If Me.FieldResult Is Nothing Then
            fieldResultName = ACCD_STRING
        Else
            fieldResultName = Me.FieldResult.Fieldname
        End If

        Dim currentDb As Database = Me.Db

        LineSeries(0).DisplayName = String.Format(".{0} {1}", ACCD_STRING, getOptionalString())

        'get technical parameters
        Dim Periods As Single = Parameters(0).Value

        'get contents of the specified fields
        Dim fldSource As Field = Me.FieldSource

        ' High, low and volume always come from their own fields, while the close side comes from
        ' FieldSource, so changing Source alters only the close input.
        Dim fldHigh As Field = GetFieldSource(SourceTypes.High)
        Dim fldLow As Field = GetFieldSource(SourceTypes.Low)
        Dim fldVolume As Field = GetFieldSource(SourceTypes.Volume)

        Dim numRecords As Integer = currentDb.GetRecordCount()
        Dim startPos As Integer = GetStartRecord(fldSource)

        ' Now, it is the number of the record after the last one in which
        ' we encountered an error
        Dim start As Integer = startPos + 1

        Dim mfvField As Field = Nothing
        Dim prevMFV As Double

        ' In PartialRecords mode the cached MFV column is reused. When its item count differs from
        ' the record count, a record has been appended, so one NULL_VALUE slot is added to keep
        ' its indices aligned with the database.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey("field1") Then
            mfvField = CalculateFields("field1")

            If numRecords <> mfvField.Items.Count Then
                mfvField.Items.Add(NULL_VALUE)
            End If

            start = numRecords - 1

            prevMFV = mfvField.GetValue(numRecords - 2)
        Else
            ' Otherwise a fresh column sized to the record count is created and filled below.
            mfvField = New Field("field1", numRecords) 'MultiplierMFV
        End If


        Dim adlField As Field = Nothing
        ' The result column follows the same reuse rule, but it is keyed by the result field name
        ' instead of "field1".
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(fieldResultName) Then
            adlField = CalculateFields(fieldResultName)

            If numRecords <> adlField.Items.Count Then
                adlField.Items.Add(NULL_VALUE)
            End If

            start = numRecords - 1

            prevMFV = adlField.GetValue(numRecords - 2)
        Else
            adlField = New Field(fieldResultName, numRecords)
        End If


        Dim High As Double
        Dim Low As Double
        Dim Close As Double

        Dim Volume As Long
        Dim dvResult As Integer


        ' The MFV pass covers every record on each call in both modes, so the windows below always
        ' sum current values.
        For n As Integer = 0 To numRecords - 1
            High = fldHigh.GetValue(n)
            Low = fldLow.GetValue(n)
            Close = fldSource.GetValue(n)

            ' CLng rounds fractional volume to the nearest whole number, and a volume beyond
            ' the Long range raises an overflow.
            Volume = CLng(fldVolume.GetValue(n))

            'true range
            Dim k As Double = 0
            ' A bar with no range would divide by zero, so the divisor becomes 1. When the close
            ' equals that single price, the numerator is 0 and so is the MFV.
            If (High - Low) = 0 Then
                k = 1
            Else
                k = (High - Low)
            End If

            ' Example: H=12, L=10, C=11.5 and volume 1000 give ((1.5)-(0.5))/2*1000 = 500. A close
            ' at the high yields +volume, and a close at the low yields -volume.
            prevMFV = (((Close - Low) - (High - Close)) / k) * Volume

            'store in a column
            mfvField.SetValue(n, prevMFV)
        Next

        Dim sum As Double = 0


        ' Each k selects Periods values starting at k and writes their sum at the window's last
        ' index, k+Periods-1. With Periods 10 and 12 records, k runs 0 to 2 and fills indices 9,
        ' 10 and 11. Indices below Periods-1 are not written, and the loop does not run at all
        ' when there are fewer records than Periods.
        For k As Integer = 0 To (numRecords - Periods)
            For j As Integer = 0 To Periods - 1
                sum += mfvField.GetValue(k + j)
            Next

            adlField.SetValue((k + Periods - 1), sum)

            dvResult = 0
            ' Resetting the sum makes each window start from zero instead of carrying the previous
            ' window's total.
            sum = 0
        Next


        If Me.Result IsNot Nothing Then
            Me.Result.Dispose()
        End If

        'build a recost containing the new values
        Dim rsResult As New Recordset()

        rsResult.Fields.Add(adlField)

        ' Both columns are stored back under their keys so that the next PartialRecords call finds
        ' them.
        If Me.CalculateFields.ContainsKey(fieldResultName) Then
            Me.CalculateFields(fieldResultName) = adlField
        Else
            Me.CalculateFields.Add(fieldResultName, adlField)
        End If

        'this is a hack to fix lost of atotal fields
        If Me.CalculateFields.ContainsKey("field1") Then
            Me.CalculateFields("field1") = mfvField
        Else
            Me.CalculateFields.Add("field1", mfvField)
        End If

        Result = rsResult
    End Sub

#End Region
End Class
