' Maps grid column captions to ParamPriceSETAdvance enum member names and works out minimum column
' widths from sample text. SetArrTextColumn fills arrTextColumn with template strings, and
' SetMinColumnWidth measures each template in the control's font and stores the pixel width in
' arrMinWidthColumn, so the templates must be set before measuring or the widths come from
' whatever arrTextColumn holds then. Each method reports exceptions through the SendErrorMsg event
' instead of letting them propagate.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebService

Partial Public Class wcPriceSETAdvance
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns the enum member name for a header caption by comparing it with each literal in turn
    ''' and calling ToString on the matching member, e.g. "D/E" gives "DE" and "%Chg" gives
    ''' "PerChg". A caption with no case falls out of the Select and is returned unchanged, e.g.
    ''' "Symbol" returns "Symbol", so callers always receive a string.
    ''' </summary>
    Public Function GetNameEnumByColumn( _
              ByVal strCol As String) As String
        Try
            ' Each caption must match the literal character for character, including the Baht
            ' sign, unit suffixes, spaces, spellings such as "Excercise" and "Elaticity", and the
            ' leading asterisk on "*Divident Yield(%)".
            Select Case strCol
                Case "D/E"
                    Return ParamPriceSETAdvance.DE.ToString
                Case "Investment Cash Flow(M฿)"
                    Return ParamPriceSETAdvance.InvestmentCashFlow.ToString
                Case "Operating Cash Flow(M฿)"
                    Return ParamPriceSETAdvance.OperatingCashFlow.ToString
                Case "Inventory Turnover"
                    Return ParamPriceSETAdvance.InventoryTurnOver.ToString
                Case "Fixed Asset Turnover"
                    Return ParamPriceSETAdvance.FixedAssetTurnOver.ToString
                Case "Asset(M฿)"
                    Return ParamPriceSETAdvance.Asset.ToString
                Case "Total Asset Turnover"
                    Return ParamPriceSETAdvance.TotalAssetTurnOver.ToString
                ' Ten price levels "Off/Ask1" to "Off/Ask10" map to Off1 to Off10 by number, and
                ' their volumes below map the same way to OffVol1 to OffVol10.
                Case "Off/Ask1"
                    Return ParamPriceSETAdvance.Off1.ToString
                Case "Off/Ask2"
                    Return ParamPriceSETAdvance.Off2.ToString
                Case "Off/Ask3"
                    Return ParamPriceSETAdvance.Off3.ToString
                Case "Off/Ask4"
                    Return ParamPriceSETAdvance.Off4.ToString
                Case "Off/Ask5"
                    Return ParamPriceSETAdvance.Off5.ToString
                Case "Off/Ask6"
                    Return ParamPriceSETAdvance.Off6.ToString
                Case "Off/Ask7"
                    Return ParamPriceSETAdvance.Off7.ToString
                Case "Off/Ask8"
                    Return ParamPriceSETAdvance.Off8.ToString
                Case "Off/Ask9"
                    Return ParamPriceSETAdvance.Off9.ToString
                Case "Off/Ask10"
                    Return ParamPriceSETAdvance.Off10.ToString
                Case "Off/AskVol1"
                    Return ParamPriceSETAdvance.OffVol1.ToString
                Case "Off/AskVol2"
                    Return ParamPriceSETAdvance.OffVol2.ToString
                Case "Off/AskVol3"
                    Return ParamPriceSETAdvance.OffVol3.ToString
                Case "Off/AskVol4"
                    Return ParamPriceSETAdvance.OffVol4.ToString
                Case "Off/AskVol5"
                    Return ParamPriceSETAdvance.OffVol5.ToString
                Case "Off/AskVol6"
                    Return ParamPriceSETAdvance.OffVol6.ToString
                Case "Off/AskVol7"
                    Return ParamPriceSETAdvance.OffVol7.ToString
                Case "Off/AskVol8"
                    Return ParamPriceSETAdvance.OffVol8.ToString
                Case "Off/AskVol9"
                    Return ParamPriceSETAdvance.OffVol9.ToString
                Case "Off/AskVol10"
                    Return ParamPriceSETAdvance.OffVol10.ToString
                ' Some pairs differ in more than punctuation, e.g. "PO/C" gives "PO" and "PO/CVol"
                ' gives "POVolume", so the name can't be derived from the caption by stripping
                ' characters.
                Case "PO/C"
                    Return ParamPriceSETAdvance.PO.ToString()
                Case "PO/CVol"
                    Return ParamPriceSETAdvance.POVolume.ToString()
                Case "%Chg"
                    Return ParamPriceSETAdvance.PerChg.ToString
                Case "AccVal(K฿)"
                    Return ParamPriceSETAdvance.AccVal.ToString
                Case "%Mkt"
                    Return ParamPriceSETAdvance.PerMarket.ToString
                Case "%BuyVol"
                    Return ParamPriceSETAdvance.PerBuyVol.ToString
                Case "%SellVol"
                    Return ParamPriceSETAdvance.PerSellVol.ToString
                Case "%Premium"
                    Return ParamPriceSETAdvance.PerPermium.ToString
                Case "High 52 wk"
                    Return ParamPriceSETAdvance.High52wk.ToString
                Case "Low 52 wk"
                    Return ParamPriceSETAdvance.Low52wk.ToString
                Case "ATO/CVol"
                    Return ParamPriceSETAdvance.AtoCVol.ToString
                Case "%ATO/CVol"
                    Return ParamPriceSETAdvance.PerAtoCVol.ToString
                Case "Yield(%)"
                    Return ParamPriceSETAdvance.PerYield.ToString
                Case "MktCap(Mil.)"
                    Return ParamPriceSETAdvance.MarketCap.ToString
                Case "%Swing"
                    Return ParamPriceSETAdvance.PerSwing.ToString
                Case "%CMPR"
                    Return ParamPriceSETAdvance.PerCompare.ToString
                Case "P/E"
                    Return ParamPriceSETAdvance.PE.ToString()
                Case "P/BV"
                    Return ParamPriceSETAdvance.PBV.ToString()
                Case "EPS(Baht)"
                    Return ParamPriceSETAdvance.EPS.ToString()
                Case "%Fluct"
                    Return ParamPriceSETAdvance.PerFluct.ToString()

                ' These captions map to members ending in _W, except the two Discount/Premium
                ' cases at the end, which map to members without that suffix.
                Case "Expiration Date"
                    Return ParamPriceSETAdvance.ExpirDate_W.ToString()
                Case "Conversion Ratio(1:x)"
                    Return ParamPriceSETAdvance.ConverRatio_W.ToString()
                Case "Excercise Price"
                    Return ParamPriceSETAdvance.ExcercisePrice_W.ToString()
                Case "Turnover(Units)"
                    Return ParamPriceSETAdvance.Turnover_W.ToString()
                Case "No.Warrant(Units)"
                    Return ParamPriceSETAdvance.NoWarrant_W.ToString()
                Case "Period(Years)"
                    Return ParamPriceSETAdvance.Period_W.ToString()
                Case "Volatility"
                    Return ParamPriceSETAdvance.Volatility_W.ToString()
                Case "BlackScholes(BS)"
                    Return ParamPriceSETAdvance.BlackScholes_W.ToString()
                Case "All in Premium(%)"
                    Return ParamPriceSETAdvance.AllInPremium_W.ToString()
                Case "Premium on BS(%)"
                    Return ParamPriceSETAdvance.PremiumOnBS_W.ToString()
                Case "Gearing Ratio"
                    Return ParamPriceSETAdvance.GearingRatio_W.ToString()
                Case "Delta"
                    Return ParamPriceSETAdvance.Delta_W.ToString()
                Case "Delta Elaticity"
                    Return ParamPriceSETAdvance.DeltaElaticity_W.ToString()
                Case "In/Out Money"
                    Return ParamPriceSETAdvance.InOutMoney_W.ToString()
                Case "*Divident Yield(%)"
                    Return ParamPriceSETAdvance.DividentYield_W.ToString()
                Case "Last Stk Price"
                    Return ParamPriceSETAdvance.LastStkPrice_W.ToString()
                Case "Discount(D)/Premium(P)"
                    Return ParamPriceSETAdvance.DiscountPremium.ToString()
                Case "% Discount(D)/Premium(P)"
                    Return ParamPriceSETAdvance.PerDiscountPremium.ToString()

            End Select
        Catch ex As Exception
            ' After the error is reported, control continues to the final Return, so the caller
            ' still gets the caption back.
            RaiseEvent SendErrorMsg(
            "Function GetNameEnumByColumn ",
            ex.Message)

        End Try

        ' Reached for every unmatched caption and after any caught exception.
        Return strCol

    End Function

    ''' <summary>
    ''' Writes the 17 template strings at indices 0 to 16 that SetMinColumnWidth measures. If
    ''' arrTextColumn is shorter, the first out-of-range write throws, the entries already written
    ''' stay set, and the error is reported.
    ''' </summary>
    Private Sub SetArrTextColumn()
        Try
            ' The x characters are measured along with the sample, so they widen the result on
            ' both sides. Index 0 holds a symbol placeholder, indices 1 to 15 number patterns of
            ' different magnitudes, and index 16 a time pattern.
            arrTextColumn(0) = "xxSymbolxx"
            arrTextColumn(1) = "x0,000.00x"
            arrTextColumn(2) = "x000.00x"
            arrTextColumn(3) = "x000.00x"
            arrTextColumn(4) = "x000.00x"
            arrTextColumn(5) = "x000.00x"
            arrTextColumn(6) = "x0,000.00x"
            arrTextColumn(7) = "x0,000.00x"
            arrTextColumn(8) = "x0,000.00x"
            arrTextColumn(9) = "x0,000.00x"
            arrTextColumn(10) = "x0,000.00x"
            arrTextColumn(11) = "x000,000.00x"
            arrTextColumn(12) = "x000.00x"
            arrTextColumn(13) = "x0,000.00x"
            arrTextColumn(14) = "x0,000.00x"
            arrTextColumn(15) = "x0,000.00x"
            arrTextColumn(16) = "xx00:00:00xx"


        Catch ex As Exception
            RaiseEvent SendErrorMsg(
            "Sub SetArrTextColumn ",
            ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Measures each template in the current font and stores its width as the column's minimum. It
    ''' should be rerun after m_FontName or m_FontSize changes, because widths are not updated
    ''' otherwise.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Dim g As Graphics = Nothing
        Try
            Dim tSize As New System.Drawing.SizeF

            ' Measuring on PictureBox1's handle means the widths reflect that window's device;
            ' reading Handle creates the window handle if it doesn't exist yet.
            g = Graphics.FromHwnd(PictureBox1.Handle)
            Dim ft As System.Drawing.Font = Nothing
            ft = New Font(m_FontName, m_FontSize)

            ' The loop bound comes from arrMinWidthColumn, so arrTextColumn needs at least as many
            ' elements; otherwise the index throws, the loop stops and the widths already set are
            ' kept.
            For i As Integer = 0 To UBound(arrMinWidthColumn)

                tSize = g.MeasureString(arrTextColumn(i), ft)
                ' CLng rounds the measured float to the nearest whole number, e.g. a width of 63.6
                ' becomes 64.
                arrMinWidthColumn(i) = CLng(tSize.Width)
            Next
            ft.Dispose()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetMinColumnWidth", ex.Message)
        Finally
            ' Disposing in Finally releases the Graphics object whether measuring succeeded or
            ' threw.
            If g IsNot Nothing Then g.Dispose()
        End Try
    End Sub


End Class
