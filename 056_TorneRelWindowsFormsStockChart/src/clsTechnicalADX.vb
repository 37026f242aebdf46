'**
'*   Welles Wilder's Directional Movement System is a combination of two systems of trend following.
'*   It consists of five indicators: ADX, DI+, DI-, DX, and ADXR. See the individual documentation 
'*   for each indicator for more information.
'*   <p>Created: 1-Mar-2004</p>
'*
'*   @version 1.0
'**
Public Class clsTechnicalADX
    Inherits Technical

    ''' <summary>
    ''' ADX_ADXF_STRING carries the same text as this constant, so both name the smoothed ADX
    ''' field.
    ''' </summary>
    Public Const ADX_STRING As String = "ADX"
    Public Const ADX_UpDMI_STRING As String = "ADX.UpDMI"
    Public Const ADX_DnDMI_STRING As String = "ADX.DnDMI"
    Public Const ADX_DIN_STRING As String = "DI-" 'DnDMI
    Public Const ADX_DIP_STRING As String = "DI+" 'UpDMI
    Public Const ADX_DX_STRING As String = "ADX.DX"
    Public Const ADX_ADXF_STRING As String = "ADX"
    Public Const ADX_ADXR_STRING As String = "ADX.ADXR"

    '*
    '*   Creates an instance of the Average Directional Movement Index class for the Technical Index.
    '**
    Public Sub New()
        Name = "Average Directional Movement Index"
        Symbol = "ADX"
        Group = GroupTypes.Oscillator

        ' Create all available Parameters for this technical
        Dim Prm As Parameter
        Prm = New Parameter("Periods", 14, 65500, 1, 1)
        Parameters.Add(Prm)

        ' Create all LineSeries for this technical
        Dim serie As LineSerie
        ' The line series order here (ADX, DI+, DI-) matches the field order of the Result
        ' recordset built at the end of Calculate.
        serie = New LineSerie("ADX", Color.BurlyWood)
        LineSeries.Add(serie)

        serie = New LineSerie(ADX_DIP_STRING, Color.BurlyWood)
        LineSeries.Add(serie)

        serie = New LineSerie(ADX_DIN_STRING, Color.BurlyWood)
        LineSeries.Add(serie)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False

        Description = "The Welles Wilder's Directional Movement System contains five indicators; ADX, " & _
                      "DI+, DI-, DX, and ADXR." & vbCrLf & "The ADX (Average Directional Movement Index) is an " & _
                      "indicator of how much the market is trending, either up or down: the higher the " & _
                      "ADX line, the more the market is trending and the more suitable it becomes for a " & _
                      "trend-following system. This indicator consists of two lines: DI+ and DI-, the " & _
                      "first one being a measure of uptrend and the second one a measure of downtrend." & _
                      "Detailed information about this indicator and formulas can be found in Welles Wilder's " & _
                      "book, New Concepts in Technical Trading Systems.The standard Directional Movement System " & _
                      "draws a 14 period DI+ and a 14 period DI- in the same chart panel. ADX is also sometimes " & _
                      "shown in the same chart panel."
    End Sub

    '***
    '**
    '**   Calculates the results of the technical indicator.<br>
    '**   This method must be called always before accessing the results (Result property).<br>
    '**
    '**   @see #result
    '*
    '*
    Public Overrides Sub Calculate()
        Dim ADX_UpDMI As String = ADX_UpDMI_STRING
        Dim ADX_DnDMI As String = ADX_DnDMI_STRING
        Dim ADX_DIN As String = ADX_DIN_STRING
        Dim ADX_DIP As String = ADX_DIP_STRING
        Dim ADX_DX As String = ADX_DX_STRING

        Dim ADX_ADXR As String = ADX_ADXR_STRING

        Dim RstAdx As New Recordset
        Dim NField As New Field
        Dim UpDMI As New Field
        Dim DnDMI As New Field

        Dim PdiF As New Field 'Negative Directional Indicator (DI-)
        Dim NdiF As New Field 'Positive Directional Indicator (DI+)
        Dim DxF As New Field 'Directional Movement Index
        Dim AdxF As New Field 'Average DX

        '** Validate the field result name
        Dim FieldName As String
        If (FieldNameResult.Length = 0) Then
            FieldName = ADX_STRING
        Else
            FieldName = FieldNameResult
        End If

        Dim Db As Database = Me.Db
        Dim Rs As Recordset = Me.Rs
        ' Read as Single and then assigned to the Integer CalcCount, so a fractional period is
        ' rounded to a whole number of records.
        Dim Periods As Single = Me.Parameters(0).Value

        Dim j As Integer

        Dim Temp As Object

        Dim PdiL As Object 'Smoothed Positive Directional Movement
        Dim NdiL As Object 'Smoothed Negative Directional Movement
        Dim DxL As Object 'Smoothed True Range
        Dim AdxL As Object 'Average DX

        Dim PdiC, NdiC, DxC As Object
        Dim Pdi, Ndi As Object

        Dim RecordCount As Integer 'clsDatabase recordset record count
        Dim CalcCount As Integer 'indicator calculation periods
        Dim AFC As Integer 'array count
        '** get record count from clsDatabase recordset
        RecordCount = Db.getRecordCount

        '** set calculation period to Long Datatype
        CalcCount = Periods

        '** initialize recordset fields
        UpDMI.initialize(RecordCount, ADX_UpDMI)
        DnDMI.initialize(RecordCount, ADX_DnDMI)
        ' PdiF carries the DI- name and receives the negative indicator; NdiF carries the DI+
        ' name and receives the positive one. Go by the field names, not the variable names.
        PdiF.initialize(RecordCount, ADX_DIN)
        NdiF.initialize(RecordCount, ADX_DIP)
        DxF.initialize(RecordCount, ADX_DX)
        NField.initialize(RecordCount, FieldName)
        '** add field to recordset
        RstAdx.addField(NField)

        AdxF.initialize(RecordCount, ADX_ADXR)
        '** calculate number of records in recordset
        '** if record count = 0 then exit sub
        If RecordCount = 0 Or RecordCount < CalcCount Then
            'no records, then exit
            Result = Nothing
            ' With no records, or fewer than Periods, Result is left as Nothing rather than an
            ' empty recordset, so callers must test for it.
            Exit Sub
        End If

        '** resize array to hold arrays of record count - 1
        Dim AdxArray(RecordCount - 2, 1) As Double
        ' Chg is how far the next high rose and NChg how far the next low fell. Record
        ' positions run from 1 to RecordCount.
        Dim Chg, NChg As Object

        '** set initial values
        PdiL = 0
        NdiL = 0
        DxL = 0

        '** loop through all records
        For j = 1 To RecordCount - 1

            Dim DMove As Object
            Dim HighNext, LowNext, Close, HighLow As Object

            '**
            '* Assign the data of the current record to the variables.
            '*
            Chg = Rs.getValue("High", j + 1) - Rs.getValue("High", j)
            NChg = Rs.getValue("Low", j) - Rs.getValue("Low", j + 1)

            ' Only the larger positive move counts, and its sign records the direction so one
            ' array column holds both. E.g. highs 10 to 12 and lows 8 to 7 give Chg 2, NChg 1
            ' and DMove +2; equal moves give 0.
            If Chg > NChg And Chg > 0 Then
                DMove = Chg
            ElseIf NChg > Chg And NChg > 0 Then
                DMove = -NChg
            Else
                DMove = 0
            End If

            Close = Rs.getValue("Close", j)
            HighNext = Rs.getValue("High", j + 1)

            LowNext = Rs.getValue("Low", j + 1)

            ' The next record's range is widened to include this record's close. E.g. Close
            ' 11, next High 10.5 and next Low 9 give 2 rather than 1.5.
            If Close >= HighNext Then
                HighNext = Close
            End If

            If Close <= LowNext Then
                LowNext = Close
            End If

            HighLow = HighNext - LowNext

            '** Assign the values to the Array
            AdxArray(j - 1, 0) = DMove
            ' Row j - 1 holds the move into record j + 1, so row r belongs to record r + 2.
            AdxArray(j - 1, 1) = HighLow
        Next

        '*
        '* Calculate the ADX values for each record and save the results to its corresponding fields.
        '*
        PdiL = 0
        NdiL = 0
        DxL = 0
        Dim CurAdx As Object
        CurAdx = 0

        ' The first CalcCount - 1 rows are skipped and the sums start from zero. The first
        ' output therefore rests on a single move, and the sums build up over the following
        ' rows.
        For j = CalcCount - 1 To UBound(AdxArray)

            If AdxArray(j, 0) > 0 Then
                Temp = AdxArray(j, 0)
            Else
                Temp = 0
            End If

            ' Wilder smoothing drops one Nth of the running sum and adds the new value. E.g. N
            ' 14, sum 28 and move 3 give 28 - 2 + 3 = 29.
            PdiC = PdiL - (PdiL / CalcCount) + Temp

            If AdxArray(j, 0) < 0 Then
                Temp = Math.Abs(AdxArray(j, 0))
            Else
                Temp = 0
            End If

            NdiC = NdiL - (NdiL / CalcCount) + Temp

            Temp = AdxArray(j, 1)
            DxC = DxL - (DxL / CalcCount) + Temp

            PdiL = PdiC
            NdiL = NdiC
            DxL = DxC

            '** Divide the smoothed directional movements by the smoothed true range.
            If DxC > 0 Then
                Pdi = PdiC / DxC * 100
                Ndi = NdiC / DxC * 100
            Else
                Pdi = 0
                Ndi = 0
            End If

            Dim Idx As Object
            '** Assign the values and results to its corresponding fields.
            NdiF.setValue(j + 2, Math.Round(Pdi, 2))
            PdiF.setValue(j + 2, Math.Round(Ndi, 2))

            ' When both sums are zero there is no directional movement, and DX is then taken
            ' as 0.
            If NdiC = 0 And PdiC = 0 Then
                Idx = 0
            Else
                ' The DxC terms cancel, leaving |P - N| / (P + N) * 100. E.g. sums 30 and 10
                ' give 50.
                Idx = Math.Abs(((PdiC / DxC) - (NdiC / DxC)) / ((PdiC / DxC) + (NdiC / DxC))) * 100
            End If

            '*
            '* Smooth the resulting ADX.
            '*
            AdxL = (CurAdx * (CalcCount - 1) + Idx) / CalcCount
            CurAdx = AdxL

            RstAdx.setValue(FieldName, j + 2, Math.Round(AdxL, 2))

            AdxF.setValue(j + 2, Math.Round(AdxL, 2))
        Next

        ' Zero is treated as no value. Positions not written above, and any result that rounds
        ' to exactly 0.00, are replaced with NULL_VALUE across positions 0 to RecordCount.
        For AFC = 0 To RecordCount
            If RstAdx.getField(FieldName).getValue(AFC) = 0 Then
                RstAdx.getField(FieldName).setValue(AFC, Technical.NULL_VALUE)
            End If
        Next

        For AFC = 0 To RecordCount
            If PdiF.getValue(AFC) = 0 Then
                PdiF.setValue(AFC, Technical.NULL_VALUE)
            End If
        Next

        For AFC = 0 To RecordCount
            If NdiF.getValue(AFC) = 0 Then
                NdiF.setValue(AFC, Technical.NULL_VALUE)
            End If
        Next
        '**
        '*   End of calculations
        '**

        Db.MoveFirst()
        ' The field order ADX, DI+, DI- follows the line series order set in New.
        Dim RstResult As New Recordset
        RstResult.addField(RstAdx.getField(FieldName))
        RstResult.addField(NdiF)
        RstResult.addField(PdiF)
        Result = RstResult
    End Sub
End Class
