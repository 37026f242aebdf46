' Provides helpers for the main application: choosing a " Pro" suffix from the package code,
' mapping each feature window type to the broadcast message codes it receives, building portal
' URLs from the main config, and spreading trade line order changes across open chart windows. The
' trade line methods walk the templates' windows, keep only Graph and GraphF7 modules, cast each
' module's form to StockChart and call the matching chart method, usually skipping the chart that
' raised the change. All methods except GetWindowReceiveMsg catch exceptions and log them instead
' of rethrowing. A failing function then returns its default, usually "", and a failure inside a
' loop ends that loop, so later charts are left untouched.
Imports System.Runtime.InteropServices
Imports System.Reflection

Imports nsoftware

Imports TorneRel.Libraries.Serialization
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.WebServiceAPI

Imports TorneRel.Windows.Forms.TradeLineOrder
Imports TorneRel.Windows.Forms.QuickBar
Imports TorneRel.Windows.Forms.StockChart
Imports TorneRel.Windows.Forms.WebBrowserExtend

Partial Module mdlFunctions

    ''' <summary>
    ''' Win32 hot key binding. The public one-argument RegisterHotKey sub below shares this name,
    ''' but VB picks between them by argument count, and that sub forwards to the main form rather
    ''' than calling this declaration.
    ''' </summary>
    Private Declare Function RegisterHotKey Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal id As Integer, ByVal fsModifier As Integer, ByVal vk As Integer) As Integer

#Region "Constraint Function and Sub"

    ''' <summary>
    ''' Returns " Pro" when the package code, trimmed and compared in lower case, is silver, gold or
    ''' platinum, and "" for any other value. For example "  Gold " becomes "gold" and yields "
    ''' Pro". The result carries its own leading space, so appending it to a name gives e.g. "Name
    ''' Pro".
    ''' </summary>
    Public Function GetApplicationSpecialName() As String
        Dim outputString As String = ""
        Try
            ' VB treats Nothing as equal to "" here, so an unset package code skips the checks and
            ' returns "" without touching Trim.
            If Not strPackageCode = "" Then
                If strPackageCode.Trim.ToLower = "silver" OrElse _
                   strPackageCode.Trim.ToLower = "gold" OrElse _
                   strPackageCode.Trim.ToLower = "platinum" Then
                    outputString = " Pro"
                End If
            End If
        Catch ex As Exception
            ' The log entry is built as declaring type, method signature, " : ", exception
            ' message, then the line number from GetErrorLineNumber. The same pattern appears in
            ' every catch block of this module.
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return outputString
    End Function

    ''' <summary>
    ''' Returns the message codes a window of the given feature type receives, formatted as
    ''' single-quoted, comma-separated items such as "'LE','3S'". Select Case stops at the first
    ''' matching Case. PortfolioSET appears both in its own Case and in the large most-active group
    ''' further down, so it always gets "'LE','SS'" from the earlier Case.
    ''' </summary>
    Public Function GetWindowReceiveMsg(ByVal FeatureTypeId As FeatureType) As String
        Dim strReceiveMsg As String = ""
        Select Case FeatureTypeId
            ' None matches but assigns nothing, so it returns the initial "", the same result as
            ' Case Else gives for any type not listed.
            Case FeatureType.None
            Case FeatureType.SectorIndex
                strReceiveMsg = "'SI','SIV'"
            Case FeatureType.IndustryIndex
                strReceiveMsg = "'IV','IVV','IM','IVM'"
            ' All six ticker variants, SET and TFEX, normal, expanded and big lot, share the same
            ' two codes.
            Case FeatureType.TickerNormal, FeatureType.TickerExpand, _
                 FeatureType.TickerTFEX, FeatureType.TickerTFEXExpand, _
                 FeatureType.TickerBigLotBSSet, FeatureType.TickerBigLotBSTfex
                strReceiveMsg = "'LE','3S'"
            Case FeatureType.News
                strReceiveMsg = "'NH'"
            Case FeatureType.ThreeBestBidOffer, FeatureType.ThreeBestBidOfferTFEX, _
                 FeatureType.CustomPage, FeatureType.BidOffer10Spread
                ' This is the widest subscription of the simple quote windows. The bid/offer,
                ' custom page and 10-spread windows all receive the same 23 codes.
                strReceiveMsg = "'LE','TPS','TPB','TP','AP','DC','PD','SS','PO','3S','5P','3I','3P','3N','3H','IS','COMMOD','3G','36','NV','SC','3X','3M'"
            Case FeatureType.BidOfferVolume, FeatureType.BidOfferVolumeTFEX, FeatureType.BidOfferVol10Spread
                strReceiveMsg = "'LE','TPS','TPB','TP','3S','3P','5P','3I','3N','SC','3X','SS'"
            ' Every Price index variant (SET50, SET100, MAI, sector, warrant and so on) shares one
            ' list, so a code added here reaches all of them at once.
            Case FeatureType.PriceNormal, FeatureType.PriceSET50, FeatureType.PriceSET100,
            FeatureType.PriceMAI, FeatureType.PriceSector, FeatureType.PriceWarrant, FeatureType.PriceSETHD,
            FeatureType.PricesSET, FeatureType.PriceSETCLMV, FeatureType.PriceSETTHSI, FeatureType.PriceSETWB,
            FeatureType.PriceSET50FF, FeatureType.PriceSET100FF
                strReceiveMsg = "'LE','TPS','TPB','TP','AP','PO','SC','SS'"
            Case FeatureType.PriceHighLow
                strReceiveMsg = "'LE','FRIDX','FOREX','COMMOD','IU','MIU','IS','IV','SI','SS'"
            Case FeatureType.MarketInfo
                strReceiveMsg = "'IU','MIU','IS'"
            Case FeatureType.Warrant
                strReceiveMsg = "'LE','IS'"
            Case FeatureType.PortfolioSET
                strReceiveMsg = "'LE','SS'"
            Case FeatureType.StockInfoAnalysis
                strReceiveMsg = "'LE','AP'"
            Case FeatureType.VolumeAnalysis, FeatureType.VolumeAnalysisTFEX
                strReceiveMsg = "'LE','3S','3N','3X','SS'"
            Case FeatureType.SpreadPriceAnalysis
                strReceiveMsg = "'LE'"
            Case FeatureType.AccumulateNVDRRanking, FeatureType.NVDRCostAverage, FeatureType.PercentNVDRTradeRanking
                strReceiveMsg = "'LE'"
            Case FeatureType.ComparativeRelativeStrength
                strReceiveMsg = "'LE','IU','MIU','IS','IV','SI'"
            Case FeatureType.ImpactStock
                strReceiveMsg = "'LE','SS'"
            ' Each most-active and most-swing ranking board, across main board, foreign, MAI,
            ' derivative, DR and ETF, receives only 'LE'.
            Case FeatureType.MostActiveMainBoardGainer, FeatureType.MostActiveMainBoardLoser,
                FeatureType.MostActiveMainBoardValue, FeatureType.MostActiveMainBoardVolume,
                FeatureType.MostActiveForeignGainer, FeatureType.MostActiveForeignLoser, _
                FeatureType.MostActiveForeignValue, FeatureType.MostActiveForeignVolume, _
                FeatureType.ImpactGainer, FeatureType.ImpactLoser, FeatureType.PortfolioSET,
                FeatureType.MostActiveMAIGainer, FeatureType.MostActiveMAILoser,
                FeatureType.MostActiveMAIValue, FeatureType.MostActiveMAIVolume,
                FeatureType.MostSwingMainboard, FeatureType.MostSwingForeign, FeatureType.MostSwingMAI,
                FeatureType.MostActiveDerivativeBoardGainer, FeatureType.MostActiveDerivativeBoardLoser,
                FeatureType.MostActiveDerivativeBoardValue, FeatureType.MostActiveDerivativeBoardVolume,
                FeatureType.MostActiveDRBoardGainer, FeatureType.MostActiveDRBoardLoser, _
                FeatureType.MostActiveDRBoardVolume, FeatureType.MostActiveDRBoardValue, _
                FeatureType.MostActiveETFBoardGainer, FeatureType.MostActiveETFBoardLoser, _
                FeatureType.MostActiveETFBoardValue, FeatureType.MostActiveETFBoardVolume
                strReceiveMsg = "'LE'"
            Case FeatureType.MostActivePeriodTrade, FeatureType.MostActivePeriodValue,
                FeatureType.MostActivePeriodVolume
                strReceiveMsg = "'LE'"
            Case FeatureType.PePbvAvgAnalysis, FeatureType.FundamentalStatus, _
                 FeatureType.PePbvZoneAnalysis
                strReceiveMsg = "'LE'"
            ' The TFEX ranking boards, futures, options and single stock, use '3S','3N' instead of
            ' 'LE', unlike the equity ranking boards above.
            Case FeatureType.MostActiveValueTFEX, FeatureType.MostActiveVolumeTFEX,
                 FeatureType.MostActiveGainerTFEX, FeatureType.MostActiveLoserTFEX, _
                 FeatureType.MostActiveOpenIntTFEX, FeatureType.MostActiveValueTFEXOption, _
                 FeatureType.MostActiveVolumeTFEXOption, FeatureType.MostActiveGainerTFEXOption, _
                 FeatureType.MostActiveLoserTFEXOption, FeatureType.MostActiveOpenIntTFEXOption, _
                 FeatureType.MostActiveGainerTfexSingleStk, FeatureType.MostActiveLoserTfexSingleStk,
                 FeatureType.MostActiveOpenIntTfexSingleStk, FeatureType.MostActiveValueTfexSingleStk,
                 FeatureType.MostActiveVolumeTfexSingleStk
                strReceiveMsg = "'3S','3N'"
            Case FeatureType.ProjectOpenGainer, FeatureType.ProjectOpenLoser
                strReceiveMsg = "'PO'"
            Case FeatureType.CompareAvgVol5Horizontal, FeatureType.CompareAvgVol5Vertical
                strReceiveMsg = "'LE'"
            Case FeatureType.SectorSummary
                strReceiveMsg = "'IU','IS'"
            Case FeatureType.PriceTFEX
                strReceiveMsg = "'3S','3P','3N','5P','3I','3H','3X'"
            Case FeatureType.ForeignExchange, FeatureType.ForeignIndex, FeatureType.Commodities
                strReceiveMsg = "'FRIDX','FOREX','COMMOD','IU'"
            Case FeatureType.Fundamental, FeatureType.Forecast
                strReceiveMsg = "'LE','NH'"
            Case FeatureType.BlockTradeSummary
                strReceiveMsg = "'3G','36'"
            Case FeatureType.PortfolioTFEX
                strReceiveMsg = "'3S'"
            Case FeatureType.OptionQuoteTFEX
                strReceiveMsg = "'3S','3P','5P','3I','3N'"
            Case FeatureType.ReturnAnalysis
                strReceiveMsg = "'LE','SI'"
            Case FeatureType.Graph
                ' The Graph window subscribes to the broadest mix, covering equity, index,
                ' foreign, commodity, TFEX and news codes, so one chart can display any of those
                ' instruments.
                strReceiveMsg = "'LE','IU','MIU','SI','IV','FRIDX','FOREX','COMMOD','IS','3S','3N','IVV','SIV','NH','IM','IVM','TPB','TPS','3P'"
            Case FeatureType.BetaViewBySymbol
                strReceiveMsg = "'LE','MIU','IV','SI','IU','IS'"
            Case FeatureType.TradeLog, FeatureType.TradLogTFEX
                strReceiveMsg = "'LE','3S'"
            Case FeatureType.PriceANDFundamental
                strReceiveMsg = "'LE','AP','SI','SIV','IV','IVV','MIU','IU','IS','SS','IM','IVM'"
            Case FeatureType.Top30PE
                strReceiveMsg = "'LE'"
            Case FeatureType.ScanBuySellTrend
                strReceiveMsg = "'LE'"
            Case FeatureType.CombinationSeries
                strReceiveMsg = "'3Q','3C','3X'"
            Case FeatureType.BetaViewBySector
                strReceiveMsg = "'SI','LE','IU'"
            Case FeatureType.PriceSETAdvance, FeatureType.PriceTFEXAdvance, FeatureType.SmartRankingSET, FeatureType.SmartRankingTFEX
                ' The advanced price and smart ranking screens for both SET and TFEX share one
                ' combined list that covers both markets' codes.
                strReceiveMsg = "'LE','TPS','TPB','TP','AP','PO','SS','DC','PD','3S','3P','5P','3I','3N','3H','3G','36','SC','3X','IS'"
            Case FeatureType.ScanTopFundamental
                strReceiveMsg = "'LE'"
            Case FeatureType.FuturesAnalysis
                strReceiveMsg = "'IS','3S','LE'"
            Case FeatureType.PutThroughSummary, FeatureType.DealSummary
                strReceiveMsg = "'PD','DC'"
            Case FeatureType.MarketInfoTFEX
                strReceiveMsg = "'38','3I'"
            Case FeatureType.TradeReportSummary
                strReceiveMsg = "'PD','DC'"
            ' Any feature type without its own Case, including ones added to the enum later, gets
            ' "", meaning no message codes.
            Case Else
                strReceiveMsg = ""
        End Select
        Return strReceiveMsg
    End Function

    ''' <summary>
    ''' Builds the disclaimer page URL from MainConfig.MainWeb, the trimmed lower-case user id, the
    ''' application version and a new GUID. The GUID makes each generated URL distinct, so a cached
    ''' copy of the page is not reused. On any exception, such as an unset UserID, it returns "".
    ''' </summary>
    Public Function InitialDisclaimerMorningStarUrl() As String
        Dim urlOutput As String = ""
        Dim strVersionPara As String
        Dim strUserIdPara As String
        Dim strDomainUrl As String = ""
        Try
            strUserIdPara = "user_id=" & MainConfig.UserID.Trim.ToLower
            strVersionPara = "version=" & GetVersionApplication()
            strDomainUrl = ""
            strDomainUrl = MainConfig.MainWeb
            urlOutput = CheckMergeDomainBackslash(strDomainUrl & "/html5/STP/Disclaimer/DisclaimerMS.asp?" & strUserIdPara & "&" & strVersionPara & "&t=" & Guid.NewGuid.ToString)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return urlOutput
    End Function

    ''' <summary>
    ''' Builds the what's-new page URL the same way as the disclaimer URL, but without the GUID
    ''' parameter. Repeated calls with the same user and version therefore produce the same string.
    ''' </summary>
    Public Function InitialWhatsNewUrl() As String
        Dim urlOutput As String = ""
        Dim strVersionPara As String
        Dim strUserIdPara As String
        Dim strDomainUrl As String = ""
        Try
            strUserIdPara = "user_id=" & MainConfig.UserID.Trim.ToLower
            strVersionPara = "version=" & GetVersionApplication()
            strDomainUrl = ""
            strDomainUrl = MainConfig.MainWeb
            ' The merge step here fixes any doubled slash where MainWeb meets "/SmartPortal".
            urlOutput = CheckMergeDomainBackslash(strDomainUrl & "/SmartPortal/DescUpdateSmartPortal.asp?" & strUserIdPara & "&" & strVersionPara)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return urlOutput
    End Function

    Public Function CheckMergeDomainBackslash(ByVal strDomain As String) As String
        Dim strDomainOutput As String = ""
        Dim SplitDomain As String()
        SplitDomain = Nothing
        strDomainOutput = strDomain
        Try
            If InStr(strDomain, "///", CompareMethod.Text) > 0 Then
                strDomainOutput = strDomainOutput.Replace("///", "/")
            End If
            ' Splitting on "://" before collapsing protects the scheme's own double slash, which a
            ' plain Replace("//","/") over the whole string would reduce to ":/".
            If InStr(strDomainOutput, "://", CompareMethod.Text) > 0 Then
                SplitDomain = Split(strDomainOutput, "://", , CompareMethod.Text)
                strDomainOutput = SplitDomain(0).Trim & "://" & Trim(SplitDomain(1).Replace("//", "/"))
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

        Return strDomainOutput
    End Function

    ''' <summary>
    ''' Pushes an edited trade line order to every Graph/GraphF7 chart in all templates, not only
    ''' the active one. It skips the chart wc by reference equality. Each target receives the item's
    ''' current symbol, price, volume, side and line study id, plus the previous price and volume
    ''' and the move flag.
    ''' </summary>
    Public Sub EditTradeLineOrderToAllOtherChart(ByVal oitem As TradeLineOrderItem, ByVal OldPrice As Double, ByVal OldVol As Decimal, ByVal strActive As String, ByVal bIsMovePricePosition As Boolean, wc As StockChart)
        Try
            For Each templateObj As Template In TemplateList.Templates
                For Each moduleObj As ModuleController In templateObj.Windows
                    If moduleObj.FeatureTypeId = Enums.FeatureType.Graph OrElse moduleObj.FeatureTypeId = Enums.FeatureType.GraphF7 Then
                        ' DirectCast throws if a Graph module's form is not a StockChart, and that
                        ' exception ends the whole loop through the catch block.
                        If Not wc.Equals(DirectCast(moduleObj.Form, StockChart)) Then
                            DirectCast(moduleObj.Form, StockChart).EditTradeLineOrderFromOtherChart(oitem.symbol, oitem.price, oitem.vol, oitem.side, OldPrice, OldVol, strActive, oitem.line_study_id, bIsMovePricePosition)
                        End If

                    End If
                Next
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Cancels an in-progress trade line drawing on every other chart, limited to the active
    ''' template's windows. Each null check guards the chained access, so a missing template list,
    ''' active template or window list simply does nothing.
    ''' </summary>
    Public Sub CalcelDrawTradeLineOrderFromAllChart(wc As StockChart)
        Try
            If Not TemplateList Is Nothing AndAlso Not TemplateList.ActiveTemplate Is Nothing Then
                If Not TemplateList.ActiveTemplate.Windows Is Nothing Then
                    For Each moduleObj As ModuleController In TemplateList.ActiveTemplate.Windows
                        If moduleObj.FeatureTypeId = Enums.FeatureType.Graph OrElse moduleObj.FeatureTypeId = Enums.FeatureType.GraphF7 Then
                            ' Unlike the Edit method, charts are compared by MyGuId here, so a
                            ' different form object carrying the same id would also be skipped.
                            If wc.MyGuId <> DirectCast(moduleObj.Form, StockChart).MyGuId Then
                                DirectCast(moduleObj.Form, StockChart).wcStockChart1.CancelDrawTradeLineOrder()
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Asks charts in every template to reload the trade line orders for strSymbol, passing
    ''' bClearAll through. When wc is omitted, every chart reloads. Otherwise the chart whose MyGuId
    ''' matches wc is skipped, because it is the one that already holds the change.
    ''' </summary>
    Public Sub LoadTradeLineOrderToAllOtherChart(strSymbol As String, Optional wc As StockChart = Nothing, Optional ByVal bClearAll As Boolean = False)
        Try
            For Each templateObj As Template In TemplateList.Templates
                For Each moduleObj As ModuleController In templateObj.Windows
                    If moduleObj.FeatureTypeId = Enums.FeatureType.Graph OrElse moduleObj.FeatureTypeId = Enums.FeatureType.GraphF7 Then
                        If wc Is Nothing Then
                            DirectCast(moduleObj.Form, StockChart).LoadTradeLineOrderToThisChart(strSymbol, bClearAll)
                        Else
                            If wc.MyGuId <> DirectCast(moduleObj.Form, StockChart).MyGuId Then
                                DirectCast(moduleObj.Form, StockChart).LoadTradeLineOrderToThisChart(strSymbol, bClearAll)
                            End If
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Sends the removal to every Graph/GraphF7 chart with no exclusion, including the one the
    ''' order came from. The target finds the line by symbol, price, volume, side and line study id.
    ''' </summary>
    Public Sub RemoveTradeLineOrderToAllOtherChart(ByVal oitem As TradeLineOrderItem)
        Try
            For Each templateObj As Template In TemplateList.Templates
                For Each moduleObj As ModuleController In templateObj.Windows
                    If moduleObj.FeatureTypeId = Enums.FeatureType.Graph OrElse moduleObj.FeatureTypeId = Enums.FeatureType.GraphF7 Then
                        DirectCast(moduleObj.Form, StockChart).RemoveTradeLineOrderFromOtherChart(oitem.symbol, oitem.price, oitem.vol, oitem.side, oitem.line_study_id)
                    End If
                Next
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Reuses the chart edit call to apply an enable/disable change through strActive. The
    ''' move-price flag is always False, and every chart is updated, including the originating one.
    ''' </summary>
    Public Sub EnabledTradeLineOrderToAllOtherChart(ByVal oitem As TradeLineOrderItem, ByVal OldPrice As Double, ByVal OldVol As Decimal, ByVal strActive As String)
        Try
            For Each templateObj As Template In TemplateList.Templates
                For Each moduleObj As ModuleController In templateObj.Windows
                    If moduleObj.FeatureTypeId = Enums.FeatureType.Graph OrElse moduleObj.FeatureTypeId = Enums.FeatureType.GraphF7 Then
                        DirectCast(moduleObj.Form, StockChart).EditTradeLineOrderFromOtherChart(oitem.symbol, oitem.price, oitem.vol, oitem.side, OldPrice, OldVol, strActive, oitem.line_study_id, False)
                    End If
                Next
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Adds a new trade line order to charts in all templates, passing its condition id, active
    ''' state, account and ref along with the price data. As in the load method, a Nothing wc sends
    ''' it to every chart, while a given wc is excluded by MyGuId.
    ''' </summary>
    Public Sub AddTradeLineOrderToAllOtherChart(ByVal oitem As TradeLineOrderItem, wc As StockChart)
        Try
            For Each templateObj As Template In TemplateList.Templates
                For Each moduleObj As ModuleController In templateObj.Windows
                    If moduleObj.FeatureTypeId = Enums.FeatureType.Graph OrElse moduleObj.FeatureTypeId = Enums.FeatureType.GraphF7 Then
                        If wc Is Nothing Then
                            DirectCast(moduleObj.Form, StockChart).AddTradeLineOrderFromOtherChart(oitem.symbol, oitem.price, oitem.vol, oitem.side, oitem.trade_line_condition_id, oitem.active, oitem.account_id, oitem.ref)
                        Else
                            If DirectCast(moduleObj.Form, StockChart).MyGuId <> wc.MyGuId Then
                                DirectCast(moduleObj.Form, StockChart).AddTradeLineOrderFromOtherChart(oitem.symbol, oitem.price, oitem.vol, oitem.side, oitem.trade_line_condition_id, oitem.active, oitem.account_id, oitem.ref)
                            End If
                        End If

                    End If
                Next
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Hands the window handle to the main form's RegisterHotKeyApp. Any exception there, including
    ''' one caused by an unset main form reference, is logged rather than raised to the caller.
    ''' </summary>
    Public Sub RegisterHotKey(hWnd As IntPtr)
        Try
            frmMainAppRef.RegisterHotKeyApp(hWnd)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

End Module
