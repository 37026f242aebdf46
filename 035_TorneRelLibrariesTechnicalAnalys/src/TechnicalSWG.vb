''' <summary>
''' A SWG collection of price and/or volume technical indicators (and overlays) for the
''' knowledge of Trading/Investing and Computer Programming.
''' </summary>
Public Class TechnicalSWG
    Inherits Technical

    Public Const SWG_STRING As String = "SWG"

    ''' <summary>
    ''' The single limit move parameter divides the swing value in Calculate; a limit move of zero
    ''' gives a result of 0.
    ''' </summary>
    Public Sub New()
        Name = "Swing Index"
        Symbol = SWG_STRING
        Group = GroupTypes.Index

        Dim o As Parameter

        'LimitMove
        o = New Parameter("Limit Move Value", 14, 30000, 0.05, 0.05)
        Parameters.Add(o)

        Dim o2 As LineSerie
        o2 = New LineSerie(SWG_STRING, System.Drawing.Color.BurlyWood)
        LineSeries.Add(o2)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "The Swing Index (Wilder) is a popular indicator that shows comparative price strength within a single security by comparing the current open, high, low AndAlso close prices with previous prices."
        UsingPRSTFEX = True
    End Sub

    ''' <summary>
    ''' Computes a swing value for each record from the current open, high, low and close and from
    ''' the previous record's prices. It clamps the value to -100..100 and caches the field so
    ''' PartialRecords calls can extend it.
    ''' </summary>
    Public Overrides Sub Calculate()

        'function Variables
        Dim RangeHL As Decimal
        Dim distanceHiClosPrevious As Decimal
        Dim distanceLoClosPrevious As Decimal
        Dim distanceHiLo As Decimal
        Dim fieldClose As Decimal
        Dim fieldLow As Decimal
        Dim fieldHigh As Decimal
        Dim fieldOpen As Decimal
        Dim fieldCloseYesterDay As Decimal
        Dim fieldOpenYesterDay As Decimal
        Dim LimitMove As Single
        Dim T As Decimal
        Dim TAjust As Decimal
        Dim rsLocal As Recordset
        Dim pos As Integer
        Dim posTo As Integer
        Dim rsResult As Recordset
        Dim iÌndex As Integer
        Dim dbLocal As Database
        Dim d As Field
        Dim s As String

        '*** INITIALIZATIONS ***

        If FieldResult Is Nothing Then
            s = SWG_STRING
        Else
            s = FieldResult.Fieldname
        End If

        'Virtual DB
        dbLocal = Db
        rsLocal = Rs

        LimitMove = Parameters(0).Value

        LineSeries(0).DisplayName = String.Format(".{0} {1}", SWG_STRING, getOptionalString())

        posTo = dbLocal.GetRecordCount
        On Error GoTo ERR_Renamed
        '>>>>>>>>>>>>>>>>>>>

        'Init vars
        pos = 1

        d = Nothing

        'Existing Results
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(s) _
            AndAlso Not CalculateFields(s) Is Nothing Then

            'Existing field
            d = CalculateFields(s)

            'Items was added at live mode
            If posTo <> d.Items.Count Then
                d.Items.Add(NULL_VALUE)
            End If

            pos = posTo - 1

        Else
            'New result
            d = New Field(s, posTo)
        End If

        ' A full calculation starts at record 1 so that GetPosition - 1 is valid, which leaves
        ' record 0 unset; in partial mode only the newest record is computed.
        dbLocal.SetPosition(pos)

        For iÌndex = pos To posTo - 1

            ' The database cursor, not iÌndex, picks the record, and the MoveNext at the end of
            ' the loop keeps the two in step. Here fieldCloseYesterDay receives the previous Open
            ' and fieldOpenYesterDay the previous Close; the formulas below use them under those
            ' names.
            fieldCloseYesterDay = rsLocal.GetField("Open").GetValue(dbLocal.GetPosition - 1)
            fieldOpen = rsLocal.GetField("Open").GetValue(dbLocal.GetPosition)
            fieldHigh = rsLocal.GetField("High").GetValue(dbLocal.GetPosition)
            fieldLow = rsLocal.GetField("Low").GetValue(dbLocal.GetPosition)
            fieldOpenYesterDay = rsLocal.GetField("Close").GetValue(dbLocal.GetPosition - 1)
            fieldClose = rsLocal.GetField("Close").GetValue(dbLocal.GetPosition)

            ' RangeHL is the larger of the distances from today's high and from today's low to
            ' fieldOpenYesterDay, and it scales the final value.
            RangeHL = MaxVal(Math.Abs(fieldHigh - fieldOpenYesterDay), Math.Abs(fieldLow - fieldOpenYesterDay))
            distanceHiClosPrevious = Math.Abs(fieldHigh - fieldOpenYesterDay)
            distanceLoClosPrevious = Math.Abs(fieldLow - fieldOpenYesterDay)
            distanceHiLo = fieldHigh - fieldLow

            ' T depends on which of the three distances is largest, and the three conditions cover
            ' every ordering, so one branch always sets T. Example: fieldOpenYesterDay 100,
            ' fieldCloseYesterDay 98, High 105 and Low 99 give distances 5, 1 and 6, so the third
            ' branch yields T = 6 + 0.25 * 2 = 6.5.
            If distanceHiClosPrevious > distanceLoClosPrevious AndAlso distanceHiClosPrevious >= distanceHiLo Then
                T = CDec(Math.Abs(fieldHigh - fieldOpenYesterDay)) _
                        - (0.5 * CDec(Math.Abs(fieldLow - fieldOpenYesterDay))) + (0.25 * CDec(Math.Abs(fieldOpenYesterDay - fieldCloseYesterDay)))
            ElseIf distanceLoClosPrevious >= distanceHiClosPrevious AndAlso distanceLoClosPrevious >= distanceHiLo Then
                T = CDec(Math.Abs(fieldLow - fieldOpenYesterDay)) _
                        - (0.5 * CDec(Math.Abs(fieldHigh - fieldOpenYesterDay))) + (0.25 * CDec(Math.Abs(fieldOpenYesterDay - fieldCloseYesterDay)))
            ElseIf distanceHiLo > distanceHiClosPrevious AndAlso distanceHiLo >= distanceLoClosPrevious Then
                T = CDec(Math.Abs(fieldHigh - fieldLow)) _
                     + (0.25 * CDec(Math.Abs(fieldOpenYesterDay - fieldCloseYesterDay)))
            End If

            ' Continuing the example with Open 101, Close 104 and a limit move of 14: 50 * (4 +
            ' 1.5 + 0.5) / 6.5 * 5 / 14 is about 16.48. A zero T or a zero limit move gives 0
            ' instead of a division by zero.
            If T <> 0 AndAlso LimitMove <> 0 Then
                TAjust = 50 * (CDec(fieldClose - fieldOpenYesterDay) + (0.5 * CDec(fieldClose - fieldOpen)) _
                                        + (0.25 * (CDec(fieldOpenYesterDay - fieldCloseYesterDay)))) / T * RangeHL / LimitMove
            Else
                TAjust = 0
            End If

            'Not Null?
            If IsNotNullResult = False AndAlso CBool(TAjust <> NULL_VALUE) Then
                IsNotNullResult = True
            End If

            ' The value is clamped to the -100..100 band before it is stored.
            If TAjust < -100 Then
                TAjust = -100
            ElseIf TAjust > 100 Then
                TAjust = 100
            End If

            d.SetValue(dbLocal.GetPosition, CDbl(TAjust))
            dbLocal.MoveNext()
        Next

        'Dispose old results
        If Not Result Is Nothing Then Result.Dispose()

        'Add Result to recordset
        rsResult = New Recordset
        rsResult.AddField(d)

        'Add result to fields
        If CalculateFields.ContainsKey(d.Fieldname) Then
            ' Caching the field by name lets the next PartialRecords call append to it instead of
            ' rebuilding it.
            CalculateFields(d.Fieldname) = d
        Else
            CalculateFields.Add(d.Fieldname, d)
        End If

        Result = rsResult

        '<<<<<<<<<<<<<<<<<<<
        Exit Sub

ERR_Renamed:
        ' Any error in the calculation is reported as error 1105 with a generic message.
        Err.Raise(1105, "Index.SwingIndex.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
