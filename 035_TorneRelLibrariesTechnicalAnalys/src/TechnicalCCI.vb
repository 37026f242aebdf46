' Computes the Commodity Channel Index from the typical price. A TechnicalTYP instance cached
' under "TYP" supplies the "TYP" column. A simple moving average of that column over Periods,
' cached under "Moving", supplies the average read from its "SMAV" column. For each record, the
' mean absolute deviation of the last Periods typical prices from that average is computed. The
' index is the typical price's distance from the average divided by 0.015 times that deviation. In
' PartialRecords mode both helpers are recalculated and only the last record is recomputed.
Imports System.Drawing

Public Class TechnicalCCI
    Inherits Technical

    Public Const CCI_STRING As String = "CCI"

    Public Sub New()
        Name = "Commodity Channel Index"
        Symbol = CCI_STRING
        Group = GroupTypes.Index

        Dim p As New Parameter("Periods", 10, 65500, 2, 1)
        Parameters.Add(p)
        Dim ls As New LineSerie(CCI_STRING, Color.BurlyWood)
        LineSeries.Add(ls)

        LineSize = LineSizes.Thin

        CreateOnDefaultPanel = False
        Description = "The CCI was developed by Donald Lambert. The purpose of this indicator is to identify cyclical turns in commodities. "
        Me.UsingPRSTFEX = True
    End Sub

#Region "ICalculate Interface Implementation"

    Public Overrides Sub Calculate()
        Dim SMAV As String = "SMAV"
        Dim TYP As String = "TYP"
        Dim fieldResultName As String

        If Me.FieldResult Is Nothing Then
            fieldResultName = CCI_STRING
        Else
            fieldResultName = Me.FieldResult.Fieldname
        End If

        Dim currentDb As Database = Me.Db

        'get technical parameters
        Dim Periods As Single = Parameters(0).Value

        'get contents of the specified fields
        LineSeries(0).DisplayName = String.Format(".{0} {1}", CCI_STRING, getOptionalString())

        Dim numRecords As Integer = currentDb.GetRecordCount()
        On Error GoTo ErrorHandler

        Dim tech As Technical = Nothing

        ' The typical-price technical is recalculated against the current database every time,
        ' whether cached or new, and is then cached again.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("TYP") Then
            tech = CalculateTechnicals("TYP")
            tech.CalculateMode = CalculationModes.PartialRecords
        Else
            tech = New TechnicalTYP()
        End If

        tech.Db = Db
        tech.Calculate()

        If CalculateTechnicals.ContainsKey("TYP") Then
            CalculateTechnicals("TYP") = tech
        Else
            CalculateTechnicals.Add("TYP", tech)
        End If

        Dim rstechTYP As Recordset = tech.Result

        ' get moving average of the Typical Price
        Dim tech_ma As Technical = Nothing

        ' A cached average is re-pointed at the fresh TYP column before recalculation, while a new
        ' one always runs over all records.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("Moving") Then
            tech_ma = CalculateTechnicals("Moving")
            tech_ma.CalculateMode = CalculationModes.PartialRecords
            tech_ma.CustomFieldSource = rstechTYP.GetField(TYP)
            tech_ma.Calculate()
        Else
            tech_ma = GetMovingTechnical(MovingAverageType.Simple, currentDb, rstechTYP.GetField(TYP), Periods, 0,
                                         New Field("MA", numRecords), Decimal.Zero, CalculationModes.AllRecords, False, False, 0)

            If CalculateTechnicals.ContainsKey("Moving") Then
                CalculateTechnicals("Moving") = tech_ma
            Else
                CalculateTechnicals.Add("Moving", tech_ma)
            End If
        End If

        Dim rstechMA As Recordset = tech_ma.Result

        Dim mean As Double
        ' Starting at Periods-1 gives the first window exactly Periods records, indices 0 to
        ' Periods-1, so j never drops below zero.
        Dim startPos As Integer = CInt(Periods - 1)

        Dim cciField As Field = Nothing

        If CalculateMode = CalculationModes.PartialRecords AndAlso
            CalculateFields.ContainsKey(fieldResultName) AndAlso CalculateFields(fieldResultName) IsNot Nothing Then
            cciField = CalculateFields(fieldResultName)

            If numRecords <> cciField.Items.Count Then
                cciField.Items.Add(NULL_VALUE)
            End If

            startPos = numRecords - 1
        Else
            cciField = New Field(fieldResultName, numRecords)
        End If


        Dim avg As Double
        Dim pr As Double
        Dim currentCCIValue As Double

        For i As Integer = startPos To numRecords - 1
            avg = Convert.ToDouble(rstechMA.GetValue(SMAV, i))
            pr = Convert.ToDouble(rstechTYP.GetValue(TYP, i))

            mean = 0

            ' Every deviation in the window is measured from the average at record i, not from
            ' each record's own average.
            For j As Integer = i To (i - Periods + 1) Step -1
                Dim typValue As Double = Convert.ToDouble(rstechTYP.GetValue("TYP", j))
                mean += Math.Abs(avg - typValue)
            Next

            mean /= Periods

            ' A zero deviation, which occurs when all typical prices in the window are equal,
            ' would divide by zero, so the value is set to 0. Example: Periods 3, typical prices
            ' 10, 12 and 14, and average 12 give a deviation of (2+0+2)/3 = 1.333, so CCI =
            ' (14-12)/(0.015*1.333) = 100.
            If mean <> 0 Then
                currentCCIValue = (pr - avg) / (0.015 * mean)
            Else
                currentCCIValue = 0
            End If

            If Me.IsNotNullResult = False AndAlso currentCCIValue <> NULL_VALUE Then
                Me.IsNotNullResult = True
            End If

            cciField.SetValue(i, currentCCIValue)
        Next

        If Me.Result IsNot Nothing Then
            Me.Result.Dispose()
        End If

        'build a recost containing the new values
        Dim rsResult As New Recordset()
        rsResult.AddField(cciField)

        If Me.CalculateFields.ContainsKey(cciField.Fieldname) Then
            Me.CalculateFields(cciField.Fieldname) = cciField
        Else
            Me.CalculateFields.Add(cciField.Fieldname, cciField)
        End If

        Result = rsResult

        ' The typical-price technical is disposed once its column has been read and the result
        ' built.
        tech.Dispose()
        tech = Nothing

        Exit Sub
ErrorHandler:
        Err.Raise(1105, "Index.CommodityChannelIndex.UnexpectedError",
                  "An unexpected error has occured", Nothing, Nothing)
    End Sub

#End Region
End Class
