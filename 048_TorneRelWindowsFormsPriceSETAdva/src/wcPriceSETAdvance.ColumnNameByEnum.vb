' Maps the name of a ParamPriceSETAdvance member to the header text shown for that column in the
' wcPriceSETAdvance user control. GetNameColumnByEnum takes the name as a string rather than as
' the enum, compares it without regard to case, and returns a fixed label. A name that no Case
' matches comes back unchanged, so that column's header shows the raw name. Errors do not reach
' the caller as exceptions; they are reported through the control's SendErrorMsg event, and the
' input string is returned.
#Region "Option"
Option Explicit On
Option Strict On
#End Region

#Region "Imports"
Imports TorneRel.Libraries
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.Warrant
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.Compression
#End Region

Partial Public Class wcPriceSETAdvance
    Inherits System.Windows.Forms.UserControl

#Region "Function"

#Region "Function general"

    ''' <summary>
    ''' Callers pass the member name, for example a setting read back as text, and get the label for
    ''' that column. The labels carry units such as M฿, K฿ or Units only as text; no value is scaled
    ''' here, so a change to a unit label must match however the column data is filled.
    ''' </summary>
    Public Function GetNameColumnByEnum(ByVal strEnum As String) As String
        ' The Try wraps only the lookup. Whether a label is found or an error is caught, control
        ' reaches the single Return strEnum at the end unless a Case has already returned.
        Try
            ' Both sides are upper-cased, so "perchg", "PerChg" and "PERCHG" all match PerChg and
            ' return "%Chg". If strEnum is Nothing, ToUpper throws before any Case is tested, and
            ' the Catch below handles it.
            Select Case strEnum.ToUpper
                ' Each Case builds its key from the enum member's own name through ToString.
                ' Renaming an enum member therefore changes the text callers must send, and any
                ' names already stored would stop matching and fall through to the raw-name
                ' result.
                Case ParamPriceSETAdvance.DE.ToString.ToUpper
                    Return "D/E"
                Case ParamPriceSETAdvance.InvestmentCashFlow.ToString.ToUpper
                    Return "Investment Cash Flow(M฿)"
                Case ParamPriceSETAdvance.OperatingCashFlow.ToString.ToUpper
                    Return "Operating Cash Flow(M฿)"
                Case ParamPriceSETAdvance.InventoryTurnOver.ToString.ToUpper
                    Return "Inventory Turnover"
                Case ParamPriceSETAdvance.FixedAssetTurnOver.ToString.ToUpper
                    Return "Fixed Asset Turnover"
                Case ParamPriceSETAdvance.Asset.ToString.ToUpper
                    Return "Asset(M฿)"
                Case ParamPriceSETAdvance.TotalAssetTurnOver.ToString.ToUpper
                    Return "Total Asset Turnover"
                ' The order-book levels follow one pattern, with the digit in the member name
                ' carried into the label: Off3 becomes "Off/Ask3" and OffVol3 becomes
                ' "Off/AskVol3". Adding a deeper level needs both an enum member and a Case here,
                ' or its header shows the raw member name.
                Case ParamPriceSETAdvance.Off1.ToString.ToUpper
                    Return "Off/Ask1"
                Case ParamPriceSETAdvance.Off2.ToString.ToUpper
                    Return "Off/Ask2"
                Case ParamPriceSETAdvance.Off3.ToString.ToUpper
                    Return "Off/Ask3"
                Case ParamPriceSETAdvance.Off4.ToString.ToUpper
                    Return "Off/Ask4"
                Case ParamPriceSETAdvance.Off5.ToString.ToUpper
                    Return "Off/Ask5"
                Case ParamPriceSETAdvance.Off6.ToString.ToUpper
                    Return "Off/Ask6"
                Case ParamPriceSETAdvance.Off7.ToString.ToUpper
                    Return "Off/Ask7"
                Case ParamPriceSETAdvance.Off8.ToString.ToUpper
                    Return "Off/Ask8"
                Case ParamPriceSETAdvance.Off9.ToString.ToUpper
                    Return "Off/Ask9"
                Case ParamPriceSETAdvance.Off10.ToString.ToUpper
                    Return "Off/Ask10"
                Case ParamPriceSETAdvance.OffVol1.ToString.ToUpper
                    Return "Off/AskVol1"
                Case ParamPriceSETAdvance.OffVol2.ToString.ToUpper
                    Return "Off/AskVol2"
                Case ParamPriceSETAdvance.OffVol3.ToString.ToUpper
                    Return "Off/AskVol3"
                Case ParamPriceSETAdvance.OffVol4.ToString.ToUpper
                    Return "Off/AskVol4"
                Case ParamPriceSETAdvance.OffVol5.ToString.ToUpper
                    Return "Off/AskVol5"
                Case ParamPriceSETAdvance.OffVol6.ToString.ToUpper
                    Return "Off/AskVol6"
                Case ParamPriceSETAdvance.OffVol7.ToString.ToUpper
                    Return "Off/AskVol7"
                Case ParamPriceSETAdvance.OffVol8.ToString.ToUpper
                    Return "Off/AskVol8"
                Case ParamPriceSETAdvance.OffVol9.ToString.ToUpper
                    Return "Off/AskVol9"
                Case ParamPriceSETAdvance.OffVol10.ToString.ToUpper
                    Return "Off/AskVol10"
                ' These labels for price and statistics columns are short, and several use a %
                ' prefix, so a header such as "%Mkt" stays narrow in the grid.
                Case ParamPriceSETAdvance.POVolume.ToString.ToUpper
                    Return "POVol"
                Case ParamPriceSETAdvance.PerChg.ToString.ToUpper
                    Return "%Chg"
                Case ParamPriceSETAdvance.AccVal.ToString.ToUpper
                    Return "AccVal(K฿)"
                Case ParamPriceSETAdvance.PerMarket.ToString.ToUpper
                    Return "%Mkt"
                Case ParamPriceSETAdvance.PerBuyVol.ToString.ToUpper
                    Return "%BuyVol"
                Case ParamPriceSETAdvance.PerSellVol.ToString.ToUpper
                    Return "%SellVol"
                Case ParamPriceSETAdvance.PerPermium.ToString.ToUpper
                    Return "%Premium"
                Case ParamPriceSETAdvance.High52wk.ToString.ToUpper
                    Return "High 52 wk"
                Case ParamPriceSETAdvance.Low52wk.ToString.ToUpper
                    Return "Low 52 wk"
                Case ParamPriceSETAdvance.AtoCVol.ToString.ToUpper
                    Return "ATO/CVol"
                Case ParamPriceSETAdvance.PerAtoCVol.ToString.ToUpper
                    Return "%ATO/CVol"
                Case ParamPriceSETAdvance.PerYield.ToString.ToUpper
                    Return "Yield(%)"
                Case ParamPriceSETAdvance.MarketCap.ToString.ToUpper
                    Return "MktCap(Mil.)"
                Case ParamPriceSETAdvance.PerSwing.ToString.ToUpper
                    Return "%Swing"
                Case ParamPriceSETAdvance.PerCompare.ToString.ToUpper
                    Return "%CMPR"
                Case ParamPriceSETAdvance.PE.ToString.ToUpper
                    Return "P/E"
                Case ParamPriceSETAdvance.PBV.ToString.ToUpper
                    Return "P/BV"
                Case ParamPriceSETAdvance.EPS.ToString.ToUpper
                    Return "EPS(Baht)"
                Case ParamPriceSETAdvance.PerFluct.ToString.ToUpper
                    Return "%Fluct"
                ' Members whose names end in _W are the warrant columns. The _W suffix is part of
                ' the matched key but never appears in the label; for example, Delta_W returns
                ' "Delta".
                Case ParamPriceSETAdvance.ExpirDate_W.ToString.ToUpper
                    Return "Expiration Date"
                Case ParamPriceSETAdvance.ConverRatio_W.ToString.ToUpper
                    Return "Conversion Ratio(1:x)"
                Case ParamPriceSETAdvance.ExcercisePrice_W.ToString.ToUpper
                    Return "Excercise Price"
                Case ParamPriceSETAdvance.Turnover_W.ToString.ToUpper
                    Return "Turnover(Units)"
                Case ParamPriceSETAdvance.NoWarrant_W.ToString.ToUpper
                    Return "No.Warrant(Units)"
                Case ParamPriceSETAdvance.Period_W.ToString.ToUpper
                    Return "Period(Years)"
                Case ParamPriceSETAdvance.Volatility_W.ToString.ToUpper
                    Return "Volatility"
                Case ParamPriceSETAdvance.BlackScholes_W.ToString.ToUpper
                    Return "BlackScholes(BS)"
                Case ParamPriceSETAdvance.AllInPremium_W.ToString.ToUpper
                    Return "All in Premium(%)"
                Case ParamPriceSETAdvance.PremiumOnBS_W.ToString.ToUpper
                    Return "Premium on BS(%)"
                Case ParamPriceSETAdvance.GearingRatio_W.ToString.ToUpper
                    Return "Gearing Ratio"
                Case ParamPriceSETAdvance.Delta_W.ToString.ToUpper
                    Return "Delta"
                Case ParamPriceSETAdvance.DeltaElaticity_W.ToString.ToUpper
                    Return "Delta Elaticity"
                Case ParamPriceSETAdvance.InOutMoney_W.ToString.ToUpper
                    Return "In/Out Money"
                Case ParamPriceSETAdvance.DividentYield_W.ToString.ToUpper
                    Return "*Divident Yield(%)"
                Case ParamPriceSETAdvance.LastStkPrice_W.ToString.ToUpper
                    Return "Last Stk Price"
                ' DiscountPremium and PerDiscountPremium share wording and differ only by the "% "
                ' prefix on the percentage form.
                Case ParamPriceSETAdvance.DiscountPremium.ToString.ToUpper
                    Return "Discount(D)/Premium(P)"
                Case ParamPriceSETAdvance.PerDiscountPremium.ToString.ToUpper
                    Return "% Discount(D)/Premium(P)"
                Case ParamPriceSETAdvance.PriorSettle.ToString.ToUpper
            End Select
        Catch ex As Exception
            ' The error goes to subscribers of SendErrorMsg with this function's name as context.
            ' It is not rethrown, so the caller still gets a string back from the Return below.
            RaiseEvent SendErrorMsg("Function GetNameColumnByEnum ", ex.Message)
        End Try
        ' Reached when no Case returned, including after a caught error. The result is the
        ' caller's own string with its original case, not the upper-cased form used for matching;
        ' a Nothing input returns Nothing.
        Return strEnum
    End Function
#End Region

#End Region

#Region "Component Designer generated code"

#End Region

End Class
