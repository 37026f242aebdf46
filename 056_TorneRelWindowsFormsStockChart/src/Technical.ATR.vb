''' <summary>
''' The Average True Range (Wilder) measures market volatility.
''' </summary>
''' <remarks>
''' <b>Formula</b> (From Metastock's User Guide) <br></br>
''' </remarks>
Public Class TechnicalATR
    Inherits TorneRel.Windows.Forms.StockChart.Technical
#Region " Constructors "

    Public Sub New()
        MyBase.New()

        With Me
            .Name = "Average TrueRange"
            .Symbol = ATR_STRING
            .Group = GroupTypes.Oscillator

            Dim lp As Parameter
            Dim ls As LineSerie

            ' Params
            lp = New Parameter("Periods", 14, 65500, 1, 1)
            Parameters.Add(lp)

            ' Lines
            ls = New LineSerie(ATR_STRING, System.Drawing.Color.BurlyWood)
            LineSeries.Add(ls)

            LineSize = LineSizes.Thin
            .CreateOnDefaultPanel = False

            .Description = "The Average True Range (Wilder) measures market volatility."

        End With

    End Sub

#End Region 'Constructors
#Region " Technical Strings Defined "

    Public Const ATR_STRING As String = "ATR"

#End Region 'Technical Strings Defined

#Region " Methods "

    ''' <summary>
    ''' Computes the ATR in two stages on the same Db: TechnicalTR first builds a true-range field,
    ''' then TechnicalSMAV averages that field over the Periods value, and the averaged field
    ''' becomes the only field of Result.
    ''' </summary>
    Public Overrides Sub Calculate()

        Dim currentDb As Database
        Dim fldA As New Field
        Dim SMMA As New TechnicalSMAV
        Dim rsSMMA As New Recordset
        Dim tRange As Single
        Dim period As Integer
        Dim shift As Integer
        Dim resultName As String
        Dim rsHLC As Recordset

        ' Any failure in either stage is re-raised as error 1105 with a generic message, so the
        ' original error text is not passed on.
        On Error GoTo ErrorHandler

        ' Calculate TR average
        ' --------------------------------------
        If FieldNameResult.Length = 0 Then
            resultName = ATR_STRING
        Else
            resultName = FieldNameResult
        End If

        currentDb = Db
        rsHLC = Rs
        tRange = Parameters(0).Value
        period = currentDb.getRecordCount


        Dim TR As New TechnicalTR

        With TR
            .Db = currentDb
            ' This name must match the getField("TR") lookup below, or the average would get no
            ' source field.
            .FieldNameResult = "TR"
            .Calculate()
        End With

        Dim rsTr As Recordset = TR.Result
        Dim fldTr As Field = rsTr.getField("TR")

        ' Calculate Smooth Moving Average
        With SMMA
            .Db = currentDb
            .CustomFieldSource = fldTr
            .Parameters(0).Value = tRange
            ' The name "A" must match the getField("A") lookup that follows.
            .FieldNameResult = "A"
            .Calculate()
        End With
        rsSMMA = SMMA.Result
        fldA = rsSMMA.getField("A")
        fldA.setName(resultName)

        ' Zeros in the leading warm-up bars become NULL_VALUE so they read as "no value" rather
        ' than 0. With Periods 14, indexes 0 to 14 are checked; later zeros are kept.
        For shift = 0 To tRange
            If fldA.getValue(shift) = 0 Then
                fldA.setValue(shift, NULL_VALUE)
            End If
        Next shift

        ' Puts the shared Db cursor back at the first record after the sub-calculations.
        currentDb.MoveFirst()
        Dim rsResult As New Recordset
        rsResult.addField(fldA)
        Result = rsResult
        Exit Sub

ErrorHandler:
        Err.Raise(1105, _
                    "Oscillator.AverageTrueRange.UnexpectedError", _
                    "An unexpected error has occured")

    End Sub

#End Region  'Methods

End Class
