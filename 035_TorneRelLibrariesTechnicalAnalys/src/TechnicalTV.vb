''' <summary>
''' A TV collection of price and/or volume technical indicators (and overlays) for the
''' knowledge of Trading/Investing and Computer Programming.
''' </summary>
Public Class TechnicalTV
    Inherits Technical

    Public Const TV_STRING As String = "TV"

    ''' <summary>
    ''' Takes the close as its price source, plus one parameter: the minimum tick value, a
    ''' price-change threshold.
    ''' </summary>
    Public Sub New()
        Name = "Trade Volume"
        Symbol = TV_STRING
        Group = GroupTypes.Index
        Source = SourceTypes.Close

        Dim o As Parameter

        'TickValue
        o = New Parameter("Minimum Tick Value", 0.1F, 100, 0.01F, 0.1F)
        Parameters.Add(o)

        Dim o2 As LineSerie
        o2 = New LineSerie(TV_STRING, System.Drawing.Color.AliceBlue)
        LineSeries.Add(o2)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "The Trade Volume index shows whether a security is being accumulated OrElse distribute (similar to the Accumulation/Distribution index)."
        UsingPRSTFEX = True
    End Sub

    ''' <summary>
    ''' Keeps volume as a running total. Volume is added while the close rises by more than the tick
    ''' value, subtracted while it falls by more, and carried in the last direction for smaller
    ''' moves. The running total and direction are stored in CalculateValues so PartialRecords calls
    ''' can continue from them.
    ''' </summary>
    Public Overrides Sub Calculate()

        'function variables
        Dim currVolume As Double
        Dim currDirection As Integer
        Dim TickValue As Double
        Dim diff As Double
        Dim Index As Integer
        Dim direction As Integer
        Dim dbLocal As Database
        Dim fieldPriceClose As Field
        Dim I As Integer
        Dim iÌndex As Integer
        Dim fieldVolume As Field
        Dim rsResult As Recordset
        Dim lastIÌndex As Integer
        Dim nextIÌndex As Integer
        Dim d As Field
        Dim s As String

        '*** INITIALIZATIONS ***

        If FieldResult Is Nothing Then
            s = TV_STRING
        Else
            s = FieldResult.Fieldname
        End If

        'Virtual DB
        dbLocal = Db

        'Get close
        fieldPriceClose = FieldSource

        'Get Volume
        fieldVolume = GetFieldSource(SourceTypes.Volume)

        'Assign entry vars
        TickValue = Parameters(0).Value

        LineSeries(0).DisplayName = String.Format(".{0} {1}", TV_STRING, getOptionalString())

        nextIÌndex = dbLocal.GetRecordCount
        On Error GoTo ERR_Renamed
        '>>>>>>>>>>>>>>>>>>>

        'Init vars
        lastIÌndex = GetStartRecord(fieldPriceClose)
        currVolume = 0
        Index = 0
        ' Starting one past the start record keeps Index - 1 valid for the first price difference.
        I = lastIÌndex + 1

        d = Nothing

        'Existing Results
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(s) _
            AndAlso Not CalculateFields(s) Is Nothing Then

            'Existing field
            d = CalculateFields(s)

            'Items was added at live mode
            If nextIÌndex <> d.Items.Count Then
                ' For a new live record, the totals saved after the previous last record become
                ' the base, and they also become the Prev values for later live updates of this
                ' same record.
                d.Items.Add(NULL_VALUE)
                currVolume = CalculateValues("LastValue")
                currDirection = CalculateValues("LastDirection")
                CalculateValues("PrevValue") = CalculateValues("LastValue")
                CalculateValues("PrevDirection") = CalculateValues("LastDirection")
            Else
                ' When the same last record is updated live, the calculation restarts from the
                ' totals before it, so its volume is not counted twice.
                currVolume = CalculateValues("PrevValue")
                currDirection = CalculateValues("PrevDirection")
            End If

            ' Partial mode recomputes only the newest record.
            I = nextIÌndex - 1

        Else
            'New result
            d = New Field(s, nextIÌndex)
        End If

        Index = I
        For iÌndex = I To nextIÌndex - 1

            'Get diffrence
            If fieldPriceClose.GetValue(Index) <> NULL_VALUE AndAlso fieldPriceClose.GetValue(Index - 1) <> NULL_VALUE Then
                ' A NULL_VALUE price on either side gives a difference of 0, which keeps the
                ' previous direction.
                diff = fieldPriceClose.GetValue(Index) - fieldPriceClose.GetValue(Index - 1)
            Else
                diff = 0
            End If

            'Get direction
            If diff > TickValue Then
                direction = 1
            ElseIf diff < -TickValue Then
                direction = -1
            Else
                direction = 0
            End If

            'Keep previous direction
            If diff <= TickValue AndAlso diff >= -TickValue Then
                ' Moves within ±TickValue keep the previous direction, so direction is 0 only
                ' while no move beyond the tick value has happened yet. Example: with a tick of
                ' 0.1, a close of 10.00 followed by 10.05 keeps the prior direction.
                direction = currDirection
            End If

            currDirection = direction

            'Accumulate or distribute the volume
            If fieldVolume.GetValue(Index) <> NULL_VALUE Then

                ' Direction 0 resets the total to this record's volume rather than accumulating
                ' it. A NULL_VALUE volume leaves the total unchanged.
                If direction = 1 Then
                    currVolume = currVolume + fieldVolume.GetValue(Index)
                ElseIf direction = -1 Then
                    currVolume = currVolume - fieldVolume.GetValue(Index)
                ElseIf direction = 0 Then
                    currVolume = fieldVolume.GetValue(Index)
                End If

            End If

            'Not Null?
            If IsNotNullResult = False AndAlso CBool(currVolume <> NULL_VALUE) Then
                IsNotNullResult = True
            End If

            d.Items(Index) = currVolume.ToString()
            Index = Index + 1

            ' Totals after every record except the last are saved as PrevValue/PrevDirection, and
            ' totals after the last record as LastValue/LastDirection; the live-mode branches
            ' above read these keys on the next partial call.
            If iÌndex <> nextIÌndex - 1 Then
                If CalculateValues.ContainsKey("PrevValue") Then
                    CalculateValues("PrevValue") = currVolume
                Else
                    CalculateValues.Add("PrevValue", currVolume)
                End If
                If CalculateValues.ContainsKey("PrevDirection") Then
                    CalculateValues("PrevDirection") = CDbl(currDirection)
                Else
                    CalculateValues.Add("PrevDirection", CDbl(currDirection))
                End If
            Else
                If CalculateValues.ContainsKey("LastValue") Then
                    CalculateValues("LastValue") = currVolume
                Else
                    CalculateValues.Add("LastValue", currVolume)
                End If
                If CalculateValues.ContainsKey("LastDirection") Then
                    CalculateValues("LastDirection") = CDbl(currDirection)
                Else
                    CalculateValues.Add("LastDirection", CDbl(currDirection))
                End If
            End If

        Next

        'Dispose old results
        If Not Result Is Nothing Then Result.Dispose()

        'Add Result to recordset
        rsResult = New Recordset
        rsResult.Fields.Add(d)

        'Add result to fields
        If CalculateFields.ContainsKey(d.Fieldname) Then
            CalculateFields(d.Fieldname) = d
        Else
            CalculateFields.Add(d.Fieldname, d)
        End If

        Result = rsResult

        '<<<<<<<<<<<<<<<<<<<
        Exit Sub

ERR_Renamed:
        ' Any error in the calculation is reported as error 1105 with a generic message.
        Err.Raise(1105, "Index.TradeVolumeIndex.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class
