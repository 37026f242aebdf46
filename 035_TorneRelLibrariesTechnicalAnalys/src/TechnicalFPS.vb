' Computes two forecast price bands from each bar's close. The upper band adds the close-scaled
' moving average of the percent gap between the high and the previous close, plus a
' standard-deviation term on the closes; the lower band uses the low-side percent and subtracts
' its own deviation term. Calculate builds PHPC and PLPC child technicals, smooths each with a
' TechnicalSMAV, computes two TechnicalSTD series on Close, and then combines them bar by bar.
' Children are cached in CalculateTechnicals under fixed keys and result fields in
' CalculateFields, so a later partial-records call reuses them and recomputes only the newest bar.
Imports System.Drawing

Public Class TechnicalFPS
    Inherits Technical

    Public Const FPSH_STRING As String = "FPSH"
    Public Const FPSL_STRING As String = "FPSL"

    Public Sub New()
        Name = "Forecast Price Swing"
        Symbol = "FPS"
        Group = GroupTypes.eFin

        Dim tPrm As Parameter
        Dim lsTmp As LineSerie

        ' Calculate reads parameters by index 0 to 3 in this order. A parameter inserted before
        ' these would shift which value drives each child.
        tPrm = New Parameter("High Periods", 3, 65500, 1, 1)
        Parameters.Add(tPrm)

        tPrm = New Parameter("Low Periods", 3, 65500, 1, 1)
        Parameters.Add(tPrm)

        ' Each STD parameter is passed unchanged as the second parameter of the matching
        ' TechnicalSTD child; each period parameter is its first parameter and also the SMA
        ' length.
        tPrm = New Parameter("High STD ", 0.1, 100, -100, 0.01)
        Parameters.Add(tPrm)

        tPrm = New Parameter("Low STD ", 0.1, 100, -100, 0.01)
        Parameters.Add(tPrm)


        ' Order matters here: Calculate renames item 0 as the high band and item 1 as the low
        ' band, and the result recordset adds its fields in the same order.
        lsTmp = New LineSerie(FPSH_STRING, Color.Green)
        LineSeries.Add(lsTmp)

        lsTmp = New LineSerie(FPSL_STRING, Color.Red)
        LineSeries.Add(lsTmp)

        LineSize = TechnicalAnalysis.Technical.LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "Forecast Price High/Low with standard deviation"
        UsingPRSTFEX = True
    End Sub


    Public Overrides Sub Calculate()
        Dim dResult1, dResult2 As Decimal
        Dim dbSource As Database
        Dim fdResult1, fdResult2 As Field
        Dim rsSource As Recordset
        Dim rsT As Recordset

        Dim dClose, dPHighPrevClose, dPLowPrevClose, dSMAHigh, DSMALow, DSTDHigh, DSTDLow As Decimal
        Dim i, iLen As Integer
        Dim pHighPrm, pLowPrm, pHighSTDPrm, pLowSTDPrm As Single
        Dim tPHighPrevClose, tPLowPrevClose As Technical
        Dim tSMAHigh, tSMALow As Technical
        Dim tSTDHigh, tSTDLow As Technical
        Dim fdInd As Integer
        Dim sLineName1, sLineName2 As String

        sLineName1 = FPSH_STRING
        sLineName2 = FPSL_STRING


        ' The period values are written back into the child technicals on every call, so a changed
        ' parameter also affects reused children.
        pHighPrm = Parameters(0).Value
        pLowPrm = Parameters(1).Value
        pHighSTDPrm = Parameters(2).Value
        pLowSTDPrm = Parameters(3).Value

        dbSource = Db
        rsSource = Rs


        LineSeries.Item(0).DisplayName = String.Format(".{0} {1}", FPSH_STRING, getOptionalString())
        LineSeries.Item(1).DisplayName = String.Format(".{0} {1}", FPSL_STRING, getOptionalString())

        ' The bar count sizes new result fields and bounds the final loop.
        iLen = dbSource.GetRecordCount

        '===== Arithmetic start Here =======
        fdInd = 0


        ' Check for existing field name
        fdResult1 = Nothing

        ' A cached field is reused only in PartialRecords mode and only when a non-null field is
        ' stored. It grows by one NULL_VALUE slot if a bar was appended, and the loop narrows to
        ' the last bar. Otherwise a fresh field of iLen items is built and every bar from index 0
        ' is computed.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(sLineName1) AndAlso CalculateFields.Item(sLineName1) IsNot Nothing Then
            'Partial records

            fdResult1 = CalculateFields.Item(sLineName1)

            If iLen <> fdResult1.Items.Count Then
                'New record has been added
                fdResult1.Items.Add(Technical.NULL_VALUE)
            End If

            fdInd = iLen - 1
        Else
            'new field value
            fdResult1 = New Field(sLineName1, iLen)

        End If


        ' Check for existing field name
        fdResult2 = Nothing

        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(sLineName2) AndAlso CalculateFields.Item(sLineName2) IsNot Nothing Then
            'Partial records

            fdResult2 = CalculateFields.Item(sLineName2)

            If iLen <> fdResult2.Items.Count Then
                'New record has been added
                fdResult2.Items.Add(Technical.NULL_VALUE)
            End If

            ' The high and low branches set the same start index, so in partial mode the loop
            ' covers only the last bar, and in full mode it stays 0.
            fdInd = iLen - 1
        Else
            'new field value
            fdResult2 = New Field(sLineName2, iLen)

        End If

        ''========================================Start now nah

        ' Finding PHIGH from last close
        If CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("PHPC") Then
            ' A cached child is recalculated in its own partial mode, so only its newest value
            ' changes. In the other branch a new child is computed in full and stored under "PHPC"
            ' for later calls.
            tPHighPrevClose = CalculateTechnicals.Item("PHPC")
            tPHighPrevClose.CalculateMode = CalculationModes.PartialRecords
            tPHighPrevClose.Db = Db
            tPHighPrevClose.Calculate()
        Else
            tPHighPrevClose = New TechnicalPHPC
            tPHighPrevClose.Db = dbSource
            tPHighPrevClose.Calculate()
            If CalculateTechnicals.ContainsKey("PHPC") Then
                CalculateTechnicals.Item("PHPC") = tPHighPrevClose
            Else
                CalculateTechnicals.Add("PHPC", tPHighPrevClose)
            End If

        End If

        ' Finding PLow from last close
        If CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("PLPC") Then
            tPLowPrevClose = CalculateTechnicals.Item("PLPC")
            tPLowPrevClose.CalculateMode = CalculationModes.PartialRecords
            tPLowPrevClose.Db = Db
            tPLowPrevClose.Calculate()
        Else
            tPLowPrevClose = New TechnicalPLPC
            tPLowPrevClose.Db = dbSource
            tPLowPrevClose.Calculate()
            If CalculateTechnicals.ContainsKey("PLPC") Then
                CalculateTechnicals.Item("PLPC") = tPLowPrevClose
            Else
                CalculateTechnicals.Add("PLPC", tPLowPrevClose)
            End If

        End If
        ' End available

        'SMAHigh
        tSMAHigh = Nothing
        ' The SMA children read field 0 of the PHPC and PLPC results through CustomFieldSource, so
        ' those children must already have been calculated above.
        If CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("SMA_PHPC") Then
            tSMAHigh = CalculateTechnicals.Item("SMA_PHPC")
            tSMAHigh.CalculateMode = CalculationModes.PartialRecords
        Else
            tSMAHigh = New TechnicalSMAV
        End If

        With tSMAHigh
            .Db = dbSource
            .CustomFieldSource = tPHighPrevClose.Result.Fields(0)
            ' The period is reassigned before each calculation, so a reused child still follows
            ' the current High Periods value.
            .Parameters(0).Value = pHighPrm
            .Calculate()
        End With

        If CalculateTechnicals.ContainsKey("SMA_PHPC") Then
            CalculateTechnicals.Item("SMA_PHPC") = tSMAHigh

        Else
            CalculateTechnicals.Add("SMA_PHPC", tSMAHigh)
        End If

        'SMALow
        tSMALow = Nothing
        If CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("SMA_PLPC") Then
            tSMALow = CalculateTechnicals.Item("SMA_PLPC")
            tSMALow.CalculateMode = CalculationModes.PartialRecords
        Else
            tSMALow = New TechnicalSMAV
        End If

        With tSMALow
            .Db = dbSource
            .CustomFieldSource = tPLowPrevClose.Result.Fields(0)
            .Parameters(0).Value = pLowPrm
            .Calculate()
        End With

        If CalculateTechnicals.ContainsKey("SMA_PLPC") Then
            CalculateTechnicals.Item("SMA_PLPC") = tSMALow
        Else
            CalculateTechnicals.Add("SMA_PLPC", tSMALow)
        End If

        'STD High
        If CalculateTechnicals.ContainsKey("STD_High") Then
            ' Unlike the other children, the STD children are reused whenever cached, in either
            ' mode, and their mode simply follows this technical's current mode.
            tSTDHigh = CalculateTechnicals("STD_High")
        Else
            tSTDHigh = New TechnicalSTD
        End If

        tSTDHigh.Db = Db
        ' Both deviation series are computed on the Close field, not on the percent series.
        tSTDHigh.CustomFieldSource = rsSource.GetField("Close")
        tSTDHigh.Parameters(0).Value = pHighPrm
        tSTDHigh.Parameters(1).Value = pHighSTDPrm
        tSTDHigh.CalculateMode = CalculateMode
        tSTDHigh.Calculate()


        If CalculateTechnicals.ContainsKey("STD_High") Then
            CalculateTechnicals.Item("STD_High") = tSTDHigh
        Else
            CalculateTechnicals.Add("STD_High", tSTDHigh)
        End If

        If CalculateTechnicals.ContainsKey("STD_Low") Then
            tSTDLow = CalculateTechnicals("STD_Low")
        Else
            tSTDLow = New TechnicalSTD
        End If

        tSTDLow.Db = Db
        tSTDLow.CustomFieldSource = rsSource.GetField("Close")
        tSTDLow.Parameters(0).Value = pLowPrm
        tSTDLow.Parameters(1).Value = pLowSTDPrm
        tSTDLow.CalculateMode = CalculateMode
        tSTDLow.Calculate()


        If CalculateTechnicals.ContainsKey("STD_Low") Then
            CalculateTechnicals.Item("STD_Low") = tSTDLow
        Else
            CalculateTechnicals.Add("STD_Low", tSTDLow)
        End If


        ' In full mode every bar from 0 to iLen - 1 is visited; in partial mode only the last bar
        ' is.
        For i = fdInd To iLen - 1

            dClose = rsSource.GetField("Close").Items(i)

            dSMAHigh = tSMAHigh.Result.Fields(0).GetValue(i)
            DSTDHigh = tSTDHigh.Result.Fields(0).GetValue(i)


            ' A band value is written only when both its SMA and STD inputs are non-null at that
            ' bar. Otherwise the slot keeps its existing content.
            If dSMAHigh <> NULL_VALUE AndAlso DSTDHigh <> NULL_VALUE Then

                ' The averaged value is a percentage, so it becomes a price offset of the close.
                ' Example: close 100, average PHPC 2 and STD 1.5 give 100 + 2 + 1.5 = 103.5.
                dResult1 = dClose + (dSMAHigh / 100 * dClose) + DSTDHigh

                ' This flag is only ever switched on here, so it records that at least one band
                ' value was produced.
                If Not IsNotNullResult AndAlso dResult1 <> NULL_VALUE Then
                    IsNotNullResult = True
                End If

                fdResult1.SetValue(i, dResult1)

            End If

            DSMALow = tSMALow.Result.Fields(0).GetValue(i)
            DSTDLow = tSTDLow.Result.Fields(0).GetValue(i)


            If DSMALow <> NULL_VALUE AndAlso DSTDLow <> NULL_VALUE Then

                ' The low side subtracts its deviation. Example: close 100, average PLPC -2 and
                ' STD 1.5 give 100 - 2 - 1.5 = 96.5.
                dResult2 = dClose + (DSMALow / 100 * dClose) - DSTDLow

                If Not IsNotNullResult AndAlso dResult2 <> NULL_VALUE Then
                    IsNotNullResult = True
                End If

                fdResult2.SetValue(i, dResult2)

            End If


        Next

        'append
        If Not Result Is Nothing Then
            Result.Dispose()
        End If

        ' The new recordset holds the same Field objects that are stored in CalculateFields, so
        ' the next partial call continues filling them.
        rsT = New Recordset

        rsT.AddField(fdResult1)
        rsT.AddField(fdResult2)

        ' Fields are cached under their Fieldname, which equals the line-name keys checked at the
        ' start, so a partial call finds them again.
        If CalculateFields.ContainsKey(fdResult1.Fieldname) Then
            CalculateFields.Item(fdResult1.Fieldname) = fdResult1
        Else
            CalculateFields.Add(fdResult1.Fieldname, fdResult1)
        End If

        If CalculateFields.ContainsKey(fdResult2.Fieldname) Then
            CalculateFields.Item(fdResult2.Fieldname) = fdResult2
        Else
            CalculateFields.Add(fdResult2.Fieldname, fdResult2)
        End If


        Result = rsT

    End Sub

End Class
