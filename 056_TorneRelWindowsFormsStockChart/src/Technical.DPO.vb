''' <summary>
''' The Detrended Price Oscillator is used when long-term trends or outliers must be removed from prices or index indicators.
''' </summary>
''' <remarks>
''' <b>Formula</b> (From "Technical Analysis of Stocks & Commodities" magazine) <br></br>
''' <br></br>
''' DPO = Vect - (SMA(SMA(price, N/2 + 1), N) <br></br>
''' <br></br>
''' Where <b>Price</b> is (high + low) / 2. <br></br>
''' Vect is a vector that starts out with the <b>Price</b> value of the bar nearest in time to 
''' (N / 2 + 1) bars from the current bar. At each subsequent evaluation, the 
''' vector advances one bar. The SMA is computed by starting its calculation period 
''' with the bar nearest to N bars ago. N is the number of periods on which you want to 
''' base the indicator.
''' </remarks>
Public Class TechnicalDPO
    Inherits TorneRel.Windows.Forms.StockChart.Technical

#Region " Constructors "

    Public Sub New()
        MyBase.New()
        With Me
            .Name = "Detrended Price Oscillator"
            .Symbol = DPO_STRING
            .Group = GroupTypes.Oscillator
            .MAType = MATypes.Simple
            .Source = SourceTypes.Close

            Dim lp As Parameter
            Dim ls As LineSerie

            ' Params
            lp = New Parameter("Periods", 14, 65500, 1, 1)
            Parameters.Add(lp)

            ' Lines
            ls = New LineSerie(DPO_STRING, Color.BurlyWood)
            LineSeries.Add(ls)

            LineSize = LineSizes.Thin
            .CreateOnDefaultPanel = False

            .Description = "The Detrended Price Oscillator is used when long-term trends or outliers must " & _
                                "be removed from prices or index indicators."
        End With
    End Sub

#End Region 'Constructors

#Region " Technical Strings Defined "

    Public Const DPO_STRING As String = "DPO"

#End Region 'Technical Strings Defined

#Region " Methods "

    Public Overrides Sub Calculate()
        Dim currentDb As Database
        Dim shift As Int32
        Dim rsMA As Recordset = Nothing
        Dim lngStartRecord As Int32
        Dim lngStartCalculation As Int32
        Dim fld As New Field

        On Error GoTo ErrorHandler

        Dim t As Technical
        Dim period As Single
        Dim period2 As Int32
        Dim fldSource As Field
        Dim resultName As String

        If FieldNameResult.Length = 0 Then
            resultName = DPO_STRING
        Else
            resultName = FieldNameResult
        End If
        currentDb = Db
        period = Parameters(0).Value
        fldSource = FieldSource
        period2 = currentDb.getRecordCount
        fld.initialize(period2, resultName)


        t = Nothing

        ' An MAType with no case leaves t as Nothing, and the With block then fails into the error
        ' handler.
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
            .Db = currentDb
            .CustomFieldSource = fldSource
            .FieldNameResult = "MA"
            .Parameters(0).Value = period
            .Calculate()
            rsMA = .Result
        End With


        'Find the starting point
        lngStartRecord = GetStartRecord(fldSource)
        ' The first output comes Periods bars after the source's first valid record.
        lngStartCalculation = CInt(lngStartRecord + period)

        'Now put it on the chart
        ' -----------------------
        currentDb.setPosition(lngStartCalculation)

        'First get rid of the NaN values
        For shift = 0 To period2
            ' Negative averages on positions 0 to the record count become 0 before use.
            If rsMA.getValue("MA", shift) < 0 Then
                rsMA.setValue("MA", shift, 0)
            End If
        Next shift

        ' The cursor was set to lngStartCalculation, so it and shift advance together.
        For shift = lngStartCalculation To period2
            ' Subtracts the average from Periods / 2 + 1 bars earlier. With 14 periods, bar 30
            ' uses the average at bar 22.
            fld.setValue(currentDb.getPosition(), fldSource.getValue(currentDb.getPosition) - rsMA.getValue("MA", currentDb.getPosition - (period / 2 + 1)))
            currentDb.MoveNext()
        Next shift
        ' The cursor is reset to the first record for later users of the database.
        currentDb.MoveFirst()

        Dim rsOsc As New Recordset
        rsOsc.addField(fld)
        Result = rsOsc
        Exit Sub

ErrorHandler:
        Err.Raise(1105, _
                    "Oscillator.DetrendedPriceOscillator.UnexpectedError", _
                    "An unexpected error has occured")
    End Sub

#End Region  'Methods


End Class
