''' <summary>
''' Computes a volume-weighted money-flow ratio over a fixed look-back window. For each record after
''' the first window, Calculate multiplies each day's close-location value by its volume and sums
''' these. It divides that sum by the total volume of the same days. High, Low, Close and Volume are
''' read straight from the source recordset by absolute position. The single output field takes
''' FieldNameResult or the class symbol, and the cursor is rewound at the end.
''' </summary>
Public Class TechnicalCMF
    Inherits Technical

#Region "Local Const(s)"
    Public Const CMF_STRING = "CMF"

#End Region

#Region "Constructors"

    Public Sub New()
        Name = "ChaikinMoney Flow"
        Symbol = CMF_STRING
        Group = GroupTypes.Index
        Dim param1 As Parameter = New Parameter("Periods", 14, 65500, 1, 1)
        Parameters.Add(param1)
        Dim serie1 As LineSerie = New LineSerie(CMF_STRING, Drawing.Color.BurlyWood)
        LineSeries.Add(serie1)
        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "The Chaikin Money Flow oscillator is a momentum indicator that spots buying and selling by calculating price and volume together. This indicator is based upon Chaikin Accumulation/Distribution, which is in turn based upon the premise that if a stock closes above its midpoint [(high+low)/2] for the day then there was accumulation that day, and if it closes below its midpoint, then there was distribution that day."
    End Sub

#End Region

#Region "Calculate Implementation"

    Public Overrides Sub Calculate()

        Dim dbMain As Database
        Dim fieldCMF As New Field

        ' Because this is set first, any runtime error in the setup below or in the loop is
        ' reported as error 1105.
        On Error GoTo EH

        Dim days As Integer

        Dim tHigh As Double
        Dim tClose As Double
        Dim tLow As Double
        Dim tVolume As Double
        Dim currAccumVol As Double
        Dim totAccumVol As Double
        Dim chaikinMoneyFlow As Double
        Dim threshold As Single
        Dim i As Integer
        Dim rsMain As Recordset
        Dim records As Integer
        Dim rstResult As Recordset
        Dim fieldNameCMF As String

        If FieldNameResult.Length = 0 Then
            fieldNameCMF = CMF_STRING
        Else
            fieldNameCMF = FieldNameResult
        End If

        dbMain = Db
        rsMain = Rs
        threshold = Parameters.Item(0).Value
        records = dbMain.getRecordCount
        fieldCMF.initialize(records, fieldNameCMF)
        ' Starting at threshold + 1 keeps i - days at 2 or above. With 14 periods, the first
        ' output is record 15 and covers records 15 down to 2.
        For i = threshold + 1 To records
            currAccumVol = 0
            totAccumVol = 0
            For days = 0 To threshold - 1
                tHigh = rsMain.getValue("High", i - days)
                tClose = rsMain.getValue("Close", i - days)
                tLow = rsMain.getValue("Low", i - days)
                tVolume = rsMain.getValue("Volume", i - days)
                ' A zero-range day adds nothing to the weighted sum, but its volume still counts
                ' toward the total below.
                If tHigh <> tLow Then
                    ' The close-location value lies between -1 and 1. For example, High 12, Low
                    ' 10, Close 11.5 and Volume 100 give (1.5 - 0.5) / 2 * 100 = 50.
                    currAccumVol = currAccumVol + (tClose - tLow - (tHigh - tClose)) / (tHigh - tLow) * tVolume
                End If
                totAccumVol = totAccumVol + rsMain.getValue("Volume", i - days)
            Next days
            ' With zero total volume in the window, the ratio is set to 1 instead of dividing by
            ' zero.
            If totAccumVol <> 0 Then
                chaikinMoneyFlow = currAccumVol / totAccumVol
            Else
                chaikinMoneyFlow = 1
            End If
            fieldCMF.setValue(i, chaikinMoneyFlow)
        Next
        dbMain.MoveFirst()

        rstResult = New Recordset
        rstResult.addField(fieldCMF)
        Me.Result = rstResult

        Exit Sub

EH:
        Err.Raise(1105, "Index.ChaikinMoneyFlow.UnexpectedError", "An unexpected error has occured")

    End Sub

#End Region

End Class
