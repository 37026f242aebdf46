' Computes a channel index from the typical price: each record's distance from its moving average,
' divided by a scaled mean absolute deviation over the same window. Calculate chains two helpers
' on the same cursor. TechnicalTYP produces the "TYP" field, which is passed as the custom source
' of a TechnicalSMAV using the same period count to produce "SMAV". The main loop then reads both
' recordsets by absolute position. It starts at record periods so that the look-back window never
' goes below record 1.
Imports System.Math

Public Class TechnicalCCI
    Inherits Technical

#Region "Local Const(s)"
    Public Const CCI_STRING = "CCI"

#End Region

#Region "Constructors"

    Public Sub New()
        Name = "Commodity Channel Index"
        Symbol = CCI_STRING
        Group = GroupTypes.Index
        Dim param1 As Parameter = New Parameter("Periods", 10, 65500, 1, 1)
        Parameters.Add(param1)
        Dim serie1 As LineSerie = New LineSerie(CCI_STRING, Drawing.Color.BurlyWood)
        LineSeries.Add(serie1)
        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "The CCI was developed by Donald Lambert. The purpose of this indicator is to identify cyclical turns in commodities. "
    End Sub

#End Region

#Region "Calculate Implementation"

    Public Overrides Sub Calculate()

        Dim dbMain As Database
        Dim fieldCCI As New Field
        Dim SMAVTLA As New TechnicalSMAV
        Dim MeanDeviation As Double
        Dim currentter As Double
        Dim periods As Single
        Dim i As Integer
        Dim rsMain As Recordset
        Dim records As Integer
        Dim intMD As Integer
        Dim rstResult As Recordset
        Dim smavRst As Recordset
        Dim fieldNameSMAV As String = "SMAV"
        Dim fieldNameTYP As String = "TYP"

        Dim fieldNameCCI As String
        Dim typValue As Double
        Dim typby As Double
        Dim smavValue As Double
        Dim typToSmavRst As Recordset
        Dim TYPTLA As New TechnicalTYP

        If FieldNameResult.Length = 0 Then
            fieldNameCCI = CCI_STRING
        Else
            fieldNameCCI = FieldNameResult
        End If

        dbMain = Db
        rsMain = Rs
        periods = Parameters.Item(0).Value
        records = dbMain.getRecordCount
        fieldCCI.initialize(records, fieldNameCCI)

        ' From here on, failures in either helper or in the loop are reported as error 1105.
        On Error GoTo EH

        TYPTLA.Db = dbMain
        TYPTLA.Calculate()

        typToSmavRst = TYPTLA.Result

        SMAVTLA.Db = dbMain
        ' Passing the TYP field as the custom source makes the moving average run over typical
        ' prices, so both series come from the same input.
        SMAVTLA.CustomFieldSource = typToSmavRst.getField(fieldNameTYP)
        SMAVTLA.Parameters.Item(0).Value = periods
        SMAVTLA.Calculate()
        smavRst = SMAVTLA.Result

        ' Starting at periods keeps i - periods + 1 at 1 or above; with 10 periods, i = 10 covers
        ' records 1 through 10.
        For i = periods To records

            smavValue = smavRst.getValue(fieldNameSMAV, i)
            typby = typToSmavRst.getValue(fieldNameTYP, i)

            MeanDeviation = 0

            ' Walks the window backwards from i. It sums each typical price's absolute distance
            ' from the current record's average, not from each record's own average.
            For intMD = i To i - periods + 1 Step -1

                typValue = typToSmavRst.getValue(fieldNameTYP, intMD)
                MeanDeviation = MeanDeviation + Abs(smavValue - typValue)

            Next intMD
            MeanDeviation = MeanDeviation / periods

            ' A flat window gives zero deviation, so the output is 0 instead of a division by
            ' zero.
            If MeanDeviation <> 0 Then
                ' With the 0.015 scale: TYP 105, SMAV 100 and mean deviation 2 give 5 / 0.03,
                ' about 166.7.
                currentter = (typby - smavValue) / (0.015 * MeanDeviation)
            Else
                currentter = 0
            End If

            fieldCCI.setValue(i, currentter)
        Next
        dbMain.MoveFirst()

        rstResult = New Recordset
        rstResult.addField(fieldCCI)
        Me.Result = rstResult

        Exit Sub

EH:
        Err.Raise(1105, "Index.CommodityChannelIndex.UnexpectedError", "An unexpected error has occured")

    End Sub

#End Region

End Class
