''' <summary>
''' The Chaikin Volatility Oscillator is a moving average derivative of the Accumulation/Distribution index.
''' </summary>
''' <remarks>
''' <b>Formula</b> from investopedia.com <br></br>
''' <i>
''' The Chaikin volatility expressed as a percentage, will tend to have a very negative value when a security's 
''' price is in a downtrend, and the Chaikin volatility oscillator will tend to have a very positive value when 
''' a security's price is in an uptrend, The greater the positive value, the greater the role that demand is 
''' playing in driving a security's price higher. The greater the negative value, the greater the role that 
''' selling is playing in driving a security's price lower.
''' </i><br></br>
''' <br></br>
''' Chaikin volatility is computed in two steps. As a first step, the difference between each day's high and low 
''' prices is calculated. This amount is then smoothed, using an exponential moving average (EMA). The formula 
''' can be expressed as: Smoothed value = (Today¡¦s High-Low Difference - Yesterday's Smoothed Value) * multiplier + yesterday's smoothed value.     <br></br>
''' The next step is to determine the percentage change in the smoothed value over a specific period of time: 
''' usually 10 days, but this can vary with each trader. The formula for Chaikin volatility is: Chaikin Volatility = 
''' (Smoothed value - Smoothed value "x" periods ago) / Smoothed value "x" periods ago * 100 
''' </remarks>
Public Class TechnicalCVO
    Inherits TorneRel.Windows.Forms.StockChart.Technical
#Region " Constructors "

    ''' <summary>
    ''' MAType defaults to Simple. Calculate reads Periods at index 0 and Rate of Change at index 1.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        With Me
            .Name = "Chaikin Volatility Oscillator"
            .Symbol = CVO_STRING
            .Group = GroupTypes.Oscillator
            .MAType = MATypes.Simple

            Dim lp As Parameter
            Dim ls As LineSerie

            ' Params
            lp = New Parameter("Periods", 12, 65500, 1, 1)
            Parameters.Add(lp)
            lp = New Parameter("Rate of Change", 2, 65500, 1, 1)
            Parameters.Add(lp)

            ' Lines
            ls = New LineSerie(CVO_STRING, Color.BurlyWood)
            LineSeries.Add(ls)

            LineSize = LineSizes.Thin
            .CreateOnDefaultPanel = False

            .Description = "The Chaikin Volatility Oscillator is a moving average derivative of the " & _
                                "Accumulation/Distribution index."
        End With
    End Sub

#End Region 'Constructors

#Region " Technical Strings Defined "

    Public Const CVO_STRING As String = "CVO"

#End Region 'Technical Strings Defined

#Region " Methods "

    Public Overrides Sub Calculate()
        Dim currentDb As Database
        Dim fld As New Field
        Dim fldHL As New Field
        Dim rsTech As New Recordset
        Dim t As Technical
        Dim rsMA As New Recordset
        Dim pVal, sVal As Double
        Dim vCVO As Double
        Dim period As Single
        Dim rocPeriod As Single
        Dim period2 As Int32
        Dim shift As Integer
        Dim rsHL2 As Recordset
        Dim resultName As String

        On Error GoTo ErrorHandler

        If FieldNameResult.Length = 0 Then
            resultName = CVO_STRING
        Else
            resultName = FieldNameResult
        End If

        currentDb = Db
        rsHL2 = Rs
        period = Parameters(0).Value
        rocPeriod = Parameters(1).Value


        period2 = currentDb.getRecordCount
        fld.initialize(period2, resultName)
        fldHL.initialize(period2, "HL")

        ' Calculate the high price minus the low price for every bar
        currentDb.MoveFirst()

        ' The cursor starts at the first record and moves with the loop, so each high minus low
        ' lands on its own record.
        For shift = 1 To period2
            fldHL.setValue( _
              currentDb.getPosition(), _
              rsHL2.getField("High").getValue(currentDb.getPosition) - _
              rsHL2.getField("Low").getValue(currentDb.getPosition()) _
              )
            currentDb.MoveNext()
        Next shift

        t = Nothing

        ' An MAType with no case leaves t as Nothing, and the With block below then fails into the
        ' error handler.
        Select Case MAType
            Case MATypes.Simple : t = New TechnicalSMAV
            Case MATypes.Exponential : t = New TechnicalEMAV
            Case MATypes.TimeSeries : t = New TechnicalTSMAV
            Case MATypes.Triangular : t = New TechnicalTAMAV
            Case MATypes.Variable : t = New TechnicalVMAV
            Case MATypes.Weighted : t = New TechnicalWMAV
            Case MATypes.VIDYA : t = New TechnicalVIDYA
            Case MATypes.Modified : t = New TechnicalMMAV
        End Select

        With t
            .Db = Db
            .CustomFieldSource = fldHL
            ' The average is named HLMA and read back by that name.
            .FieldNameResult = "HLMA"
            .Parameters(0).Value = period
            .Calculate()
            rsMA = .Result
        End With

        'Find the starting point
        Dim tempstart As Int32 = GetStartRecord(rsMA.getField("HLMA"))
        ' Starting rocPeriod bars after the first valid average keeps the look-back inside valid
        ' data. A first valid record of 12 and a rate of 2 give 14.
        Dim start As Int32 = CInt(tempstart + rocPeriod)

        'Now put it on the chart
        currentDb.setPosition(start)
        ' The cursor and shift both begin at start and advance together.
        For shift = start To period2
            pVal = rsMA.getField("HLMA").getValue(currentDb.getPosition - rocPeriod)
            sVal = rsMA.getField("HLMA").getValue(currentDb.getPosition)
            ' If either average is zero, the previous vCVO (initially 0) is written again.
            If pVal <> 0 And sVal <> 0 Then
                ' This equals (sVal - pVal) / pVal * 100. An average of 2 followed by 2.5 gives
                ' 25.
                vCVO = (pVal - sVal) / pVal * -100
            End If
            fld.setValue(shift, vCVO)
            currentDb.MoveNext()
        Next shift

        currentDb.MoveFirst()
        rsTech.addField(fld)
        Result = rsTech
        Exit Sub

ErrorHandler:
        Err.Raise(1105, _
                    "Oscillator.ChaikinVolitlity.UnexpectedError", _
                    "An unexpected error has occured")
    End Sub

#End Region  'Methods

End Class
