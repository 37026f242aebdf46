''' <summary>
''' The Chande Momentum Oscillator (Chande) is an advanced momentum oscillator derived from linear regression.
''' </summary>
''' <remarks>
''' <b>Formula</b> (From investopedia.com) <br></br>
''' The technical momentum indicator differs from the plain "momentum indicator" described earlier, in that it 
''' is bounded between +100 and -100. The numerator and denominator of the formula are re-expressed, yielding 
''' true momentum which offers a way to compare the absolute strength of moves in either direction. <br></br>
''' <br></br>
''' CMO = 100 * (N - NP / D) where... <br></br>
''' CMO = current chande momentum oscillatorValue  <br></br>
''' N = total price gains over last ,i.e. 9 periods <br></br>
''' NP= total price losses over last, i.e. 9 periods <br></br>
''' D = total price movement: D = N + NP <br></br>
''' </remarks>
Public Class TechnicalCMO
    Inherits TorneRel.Windows.Forms.StockChart.Technical
#Region " Constructors "

    Public Sub New()
        MyBase.New()
        With Me
            .Name = "Chande Momentum Oscillator"
            .Symbol = CMO_STRING
            .Group = GroupTypes.Oscillator
            .Source = SourceTypes.Close

            Dim lp As Parameter
            Dim ls As LineSerie

            ' Params
            lp = New Parameter("Periods", 14, 65500, 1, 1)
            Parameters.Add(lp)

            ' Lines
            ls = New LineSerie(CMO_STRING, Color.Orange)
            LineSeries.Add(ls)

            LineSize = LineSizes.Thin
            .CreateOnDefaultPanel = False

            .Description = "The Chande Momentum Oscillator (Chande) is an advanced momentum oscillator derived from linear regression."

        End With


    End Sub

#End Region 'Constructors

#Region " Technical Strings Defined "

    Public Const CMO_STRING As String = "CMO"

#End Region 'Technical Strings Defined

#Region " Methods "

    Public Overrides Sub Calculate()
        Dim currentDb As Database
        Dim vNPS, vPS As Double
        Dim vCMO As Double
        Dim period As Single, shift As Integer
        Dim recordCount As Integer
        Dim i As Integer
        Dim fld As New Field
        Dim rsResult As New Recordset
        Dim fldSource As Field
        Dim lngStartRecord, lngStartCalculation As Integer
        Dim NextPrice, Price As Double
        Dim resultName As String

        If FieldNameResult.Length = 0 Then
            resultName = CMO_STRING
        Else
            resultName = FieldNameResult
        End If

        On Error GoTo ErrorHandler

        currentDb = Db
        fldSource = FieldSource
        period = Parameters(0).Value
        lngStartRecord = GetStartRecord(fldSource)
        recordCount = currentDb.getRecordCount
        fld.initialize(recordCount, resultName)


        ' With start record 1 and 14 periods, the first calculation is at record 16.
        lngStartCalculation = lngStartRecord + period + 1
        currentDb.setPosition(lngStartRecord)

        For shift = lngStartCalculation To recordCount + 1
            ' The cursor goes Periods bars back, and the inner loop walks forward to the current
            ' bar.
            currentDb.setPosition(shift - period)
            vPS = 0
            vNPS = 0

            For i = 1 To period
                ' Each pass reads the previous and the current bar, then ends one bar further on.
                currentDb.MovePrevious()
                NextPrice = fldSource.getValue(currentDb.getPosition)
                currentDb.MoveNext()
                Price = fldSource.getValue(currentDb.getPosition)
                ' Equal prices add to neither sum.
                If Price > NextPrice Then
                    vPS = vPS + Price - NextPrice
                ElseIf Price < NextPrice Then
                    vNPS = vNPS + NextPrice - Price
                End If
                currentDb.MoveNext()
            Next i

            ' Steps back onto the last bar compared, which is where the value is stored.
            currentDb.MovePrevious()
            ' Gains of 6 and losses of 2 give 100 * 4 / 8 = 50. A flat window gives 0 / 0, which
            ' for Double is NaN rather than an error.
            vCMO = 100 * (vPS - vNPS) / (vPS + vNPS)
            fld.setValue(currentDb.getPosition, vCMO)
            currentDb.MoveNext()
        Next shift
        currentDb.MoveFirst()

        rsResult.addField(fld)
        Result = rsResult
        Exit Sub

ErrorHandler:
        Err.Raise(1105, _
                    "Oscillator.CMO.UnexpectedError", _
                    "An unexpected error has occured")

    End Sub

#End Region  'Methods

End Class
