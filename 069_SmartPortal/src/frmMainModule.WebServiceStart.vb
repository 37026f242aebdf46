' Sends a chosen symbol to the other module windows of the active template that share this form's
' link group. When the caller gives no market type, the code infers SET or TFEX, shows a loading
' or wait text, and pushes nothing if the active template's CurLinkSymbol already equals the
' symbol. A call from a worker thread is re-entered on the UI thread. There, a visible form with a
' link flag does one of two things. If docked, it hands "TYPE;SYMBOL" to the mdiPortal background
' worker. If top-level, it walks the active template's windows itself and sets the symbol on each
' matching feature type. The lookups dicSET, strListMarket_Symbol and dicTFEXALL and the shared
' TemplateList are read, the form field LinkModuleNumber is rewritten on each push, and every call
' ends by setting doGetWS and clearing Q.
Imports nsoftware.IPWorksSSL
Imports TorneRel.Libraries.WebService.Module.Auth
Imports TorneRel.Windows.Forms.WebBrowserExtend
Imports PopupNotifier
Imports StockChartX_ActiveX

Partial Public Class frmMainModule
    Inherits MasterForm
    Implements IFormModule
    ''' <summary>
    ''' Pushes Symbol to the windows of the active template that share this form's link group.
    ''' TypeSymbol is "FUND", "SET" or "TFEX". An empty TypeSymbol is inferred below. Any other
    ''' value changes only the status text. The method can be called from a worker thread, because
    ''' the window work is marshalled with Invoke.
    ''' </summary>
    Protected Sub StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Implements IFormModule.StartGetWs
        ' One Try covers inference, status text and the whole push, so even an exception thrown
        ' before the Select is logged rather than escaping, and the Finally at the end still runs.
        Try
            ' Inference runs only for an empty TypeSymbol. A type given by the caller is used as
            ' passed and is never checked against the lookups, so "FUND" or a type that matches no
            ' Case goes straight to the Select below.
            If TypeSymbol = "" Then
                ' SET is checked before TFEX, so a symbol found in both is treated as SET. The
                ' lookups use upper case, but Symbol itself is left as passed. If neither lookup
                ' matches, TypeSymbol stays empty, no Case below matches, and only the status text
                ' and the Finally take effect.
                If dicSET.ContainsKey(Symbol.ToUpper) OrElse strListMarket_Symbol.Contains(Symbol.ToUpper) Then
                    ' TypeSymbol is passed ByVal, so this assignment changes only the local copy
                    ' and the caller's argument stays empty. A symbol missing from dicSET but
                    ' present in strListMarket_Symbol still resolves to SET here.
                    TypeSymbol = "SET"
                ElseIf dicTFEXALL.ContainsKey(Symbol.ToUpper) Then
                    ' Reached only when neither SET source matched. dicTFEXALL is consulted by key
                    ' only, so for example "ABC" found solely among its values would leave
                    ' TypeSymbol empty.
                    TypeSymbol = "TFEX"
                End If
            End If

            ' With an empty Symbol, only the wait text is shown, because both Cases below require
            ' a non-empty Symbol.
            If Symbol <> "" Then
                ' The symbol is shown untrimmed and as cased by the caller, so " abc" appears as "
                ' Loading . .   abc".
                SetTextForm(" Loading . .  " + Symbol)
            Else
                ' An empty Symbol still reaches the template check and the Finally, so doGetWS is
                ' set and Q is cleared even for a call that only shows this text.
                SetTextForm(" Please Wait . . ")
            End If

            ' This comparison is exact, untrimmed and case-sensitive. CurLinkSymbol "ABC" does not
            ' skip a Symbol of "abc" or "ABC ". Without an active template, nothing is pushed and
            ' only the status text and the Finally take effect.
            If TemplateList.ActiveTemplate IsNot Nothing AndAlso TemplateList.ActiveTemplate.CurLinkSymbol <> Symbol Then
                ' FUND is never produced by the inference above, so this Case runs only when a
                ' caller passes "FUND" explicitly, while SET and TFEX can come from either the
                ' caller or the lookups.
                Select Case TypeSymbol
                    Case "FUND"
                        ' An empty Symbol passes the CurLinkSymbol test above whenever the active
                        ' template holds a non-empty link symbol, so this guard is what keeps a
                        ' blank symbol from being pushed.
                        If Symbol <> "" Then
                            ' InvokeRequired is True when the caller runs on a thread other than
                            ' the one that created this form's handle, which is where a
                            ' worker-thread caller lands.
                            If Me.InvokeRequired Then
                                ' Re-enters this method on the UI thread with the type already
                                ' resolved, so the inference at the top is skipped there. The
                                ' status text was already set before marshalling and is set again.
                                ' Invoke blocks until the inner call ends; then this call's
                                ' Finally runs too, so doGetWS and the clear of Q happen twice.
                                Me.Invoke(New SendSymbolLinkHandler(AddressOf StartGetWs), Symbol, TypeSymbol)
                            Else
                                ' Visible is read only on the UI thread, after marshalling, so a
                                ' form hidden while the call waited for Invoke pushes nothing.
                                If Visible Then
                                    ' The lowest set flag wins. With FormLink2 and FormLink3 both
                                    ' true, the group is 2. If no flag is set, LinkModuleNumber is
                                    ' -1 and nothing is pushed.
                                    If FormLink Then
                                        ' LinkModuleNumber is a form field, not a local, so it
                                        ' keeps the group of the most recent push after this
                                        ' method returns and is recomputed from the flags on every
                                        ' call.
                                        LinkModuleNumber = 1
                                    ElseIf FormLink2 Then
                                        LinkModuleNumber = 2
                                    ElseIf FormLink3 Then
                                        LinkModuleNumber = 3
                                    ElseIf FormLink4 Then
                                        LinkModuleNumber = 4
                                    Else
                                        LinkModuleNumber = -1
                                    End If

                                    If LinkModuleNumber <> -1 Then
                                        ' TopLevel False means the form is hosted inside another
                                        ' container. In that case the mdiPortal worker does the
                                        ' push and this method only starts it. TopLevel True means
                                        ' the form walks the templates itself below.
                                        If TopLevel = False Then
                                            ' When docked, the whole push goes to the mdiPortal
                                            ' worker as "TYPE;SYMBOL", for example "FUND;ABC". If
                                            ' the worker is busy, this symbol is not sent, and
                                            ' nothing here queues or retries it.
                                            If mdiPortal.bgWorkerSendSymbolLink.IsBusy = False Then mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync(TypeSymbol & ";" & Symbol.Trim)
                                        Else
                                            ' This Try guards the whole walk. An error thrown
                                            ' while enumerating templates or windows lands in its
                                            ' Catch rather than the per-window one.
                                            Try
                                                ' val is declared once outside both loops and
                                                ' reused, so the reset at the top of each window
                                                ' iteration is what keeps one window's symbol from
                                                ' leaking into the next.
                                                Dim val As String = ""
                                                ' All templates are walked, but only the one equal
                                                ' to ActiveTemplate is touched. ActiveTemplate is
                                                ' re-read on every iteration.
                                                For Each objTemplate As Template In TemplateList.Templates
                                                    ' The template is chosen by Equals against
                                                    ' ActiveTemplate, not by CurLinkSymbol. Windows of
                                                    ' every inactive template are left as they are, even
                                                    ' if they share the link group.
                                                    If TemplateList.ActiveTemplate IsNot Nothing _
                                                            AndAlso TemplateList.ActiveTemplate.Equals(objTemplate) Then

                                                        ' Each window is judged on its own symbol, feature
                                                        ' type and link flag, so windows that already show
                                                        ' the symbol are passed over while the others in the
                                                        ' same template are still updated.
                                                        For Each window As ModuleController In objTemplate.Windows
                                                            ' Reset for each window. A window whose SymbolList
                                                            ' read throws is left with an empty value, so the
                                                            ' comparison below treats it as showing a different
                                                            ' symbol.
                                                            val = ""
                                                            ' A window without a RefControl keeps val empty and
                                                            ' so passes the filter below. The exception is a
                                                            ' Symbol made only of spaces, for example "  ",
                                                            ' which trims to "" and is then skipped as equal.
                                                            If window.Form.RefControl IsNot Nothing Then
                                                                Try
                                                                    ' The read sits in its own Try with an empty Catch,
                                                                    ' so a throwing SymbolList getter is neither logged
                                                                    ' nor allowed to reach the per-window Catch. Only
                                                                    ' val stays empty.
                                                                    val = window.Form.RefControl.SymbolList
                                                                Catch ex As Exception

                                                                End Try
                                                            End If
                                                            ' Trimmed and case-insensitive, so a window already
                                                            ' showing "abc" is skipped for "ABC". The checks
                                                            ' further in are case-sensitive, so this is the
                                                            ' broader of the two filters.
                                                            If val.Trim.ToUpper <> Symbol.Trim.ToUpper Then
                                                                ' Per-window guard. A failure in one window is
                                                                ' logged and the loop moves on to the next window.
                                                                Try
                                                                    If TypeSymbol = "FUND" Then
                                                                        ' For a fund symbol, only Graph and FundInfo windows
                                                                        ' are updated. Every other feature type is left
                                                                        ' unchanged.
                                                                        Select Case window.FeatureTypeId
                                                                            ' Graph windows take the fund symbol through
                                                                            ' SymbolList like the other plain windows. FundInfo
                                                                            ' windows go through the wcFundInfoF cast and
                                                                            ' ChangeSymbol instead.
                                                                            Case FeatureType.Graph, FeatureType.FundInfo
                                                                                ' A window is updated only when its own link flag
                                                                                ' matches this form's group: Link1 for group 1,
                                                                                ' Link2 for 2, and so on. The four group branches
                                                                                ' differ only in that flag, so any change must be
                                                                                ' made in all four.
                                                                                If LinkModuleNumber = 1 Then
                                                                                    ' Link1 is the window's own membership flag for
                                                                                    ' group 1. A window not in this form's group is
                                                                                    ' skipped silently, with nothing logged.
                                                                                    If window.Link1 Then
                                                                                        ' The FeatureTypeId test decides between the two
                                                                                        ' write paths. The CType to wcFundInfoF is made only
                                                                                        ' for FundInfo windows, so a Graph window is never
                                                                                        ' cast to that type.
                                                                                        If window.FeatureTypeId = FeatureType.FundInfo Then
                                                                                            ' FundInfo windows change through ChangeSymbol with
                                                                                            ' the upper-cased symbol. The comparison with
                                                                                            ' GetSaveSymbol uses the trimmed symbol without
                                                                                            ' upper-casing, so "abc" still calls ChangeSymbol
                                                                                            ' when "ABC" is already saved.
                                                                                            If window.Form IsNot Nothing AndAlso CType(window.Form, wcFundInfoF).GetSaveSymbol <> Symbol.Trim Then CType(window.Form, wcFundInfoF).ChangeSymbol(Symbol.Trim.ToUpper)
                                                                                        Else
                                                                                            ' Other windows get the trimmed symbol through
                                                                                            ' SymbolList, as typed, without upper-casing.
                                                                                            If window.Form.RefControl IsNot Nothing AndAlso window.Form.RefControl.SymbolList <> Symbol.Trim Then
                                                                                                ' For example, Symbol " abc " is written as "abc",
                                                                                                ' and a window already holding "abc" is left alone
                                                                                                ' by the comparison on the line above.
                                                                                                window.Form.RefControl.SymbolList = Symbol.Trim
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                Else
                                                                                    If LinkModuleNumber = 2 Then
                                                                                        ' Group 2 writes only to windows whose Link2 flag is
                                                                                        ' set. Otherwise the steps are the ones described
                                                                                        ' for group 1.
                                                                                        If window.Link2 Then
                                                                                            If window.FeatureTypeId = FeatureType.FundInfo Then
                                                                                                If window.Form IsNot Nothing AndAlso CType(window.Form, wcFundInfoF).GetSaveSymbol <> Symbol.Trim Then CType(window.Form, wcFundInfoF).ChangeSymbol(Symbol.Trim.ToUpper)
                                                                                            Else
                                                                                                If window.Form.RefControl IsNot Nothing AndAlso window.Form.RefControl.SymbolList <> Symbol.Trim Then
                                                                                                    window.Form.RefControl.SymbolList = Symbol.Trim
                                                                                                End If
                                                                                            End If
                                                                                        End If
                                                                                    Else
                                                                                        If LinkModuleNumber = 3 Then
                                                                                            ' Group 3 follows the same steps, gated by Link3.
                                                                                            If window.Link3 Then
                                                                                                If window.FeatureTypeId = FeatureType.FundInfo Then
                                                                                                    If window.Form IsNot Nothing AndAlso CType(window.Form, wcFundInfoF).GetSaveSymbol <> Symbol.Trim Then CType(window.Form, wcFundInfoF).ChangeSymbol(Symbol.Trim.ToUpper)
                                                                                                Else
                                                                                                    If window.Form.RefControl IsNot Nothing AndAlso window.Form.RefControl.SymbolList <> Symbol.Trim Then
                                                                                                        window.Form.RefControl.SymbolList = Symbol.Trim
                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                        Else
                                                                                            If LinkModuleNumber = 4 Then
                                                                                                ' Group 4 follows the same steps, gated by Link4,
                                                                                                ' which is the last group a link flag can select.
                                                                                                If window.Link4 Then
                                                                                                    If window.FeatureTypeId = FeatureType.FundInfo Then
                                                                                                        If window.Form IsNot Nothing AndAlso CType(window.Form, wcFundInfoF).GetSaveSymbol <> Symbol.Trim Then CType(window.Form, wcFundInfoF).ChangeSymbol(Symbol.Trim.ToUpper)
                                                                                                    Else
                                                                                                        If window.Form.RefControl IsNot Nothing AndAlso window.Form.RefControl.SymbolList <> Symbol.Trim Then
                                                                                                            window.Form.RefControl.SymbolList = Symbol.Trim
                                                                                                        End If
                                                                                                    End If
                                                                                                End If
                                                                                            ElseIf LinkModuleNumber = -1 Then
                                                                                                If window.FeatureTypeId = FeatureType.FundInfo Then
                                                                                                    If window.Form IsNot Nothing AndAlso CType(window.Form, wcFundInfoF).GetSaveSymbol <> Symbol.Trim Then CType(window.Form, wcFundInfoF).ChangeSymbol(Symbol.Trim.ToUpper)
                                                                                                Else
                                                                                                    If window.Form.RefControl IsNot Nothing AndAlso window.Form.RefControl.SymbolList <> Symbol.Trim Then
                                                                                                        window.Form.RefControl.SymbolList = Symbol.Trim
                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                        End If
                                                                                    End If

                                                                                End If
                                                                            ' Windows of any feature type other than Graph and
                                                                            ' FundInfo fall through here and keep their current
                                                                            ' symbol without any error being raised.
                                                                            Case Else
                                                                        End Select
                                                                    End If
                                                                Catch ex As Exception
                                                                    ' The log entry holds the declaring type, the method
                                                                    ' signature, the exception message and the line from
                                                                    ' GetErrorLineNumber.
                                                                    AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                                                                End Try
                                                            End If
                                                        Next
                                                    End If
                                                Next objTemplate
                                            Catch ex As Exception
                                                ' An exception outside the per-window guard ends the
                                                ' walk, so the remaining windows are not updated for
                                                ' this symbol.
                                                AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                                            End Try
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    ' SET and TFEX share the guard, marshalling, visibility, link-group and
                    ' docking steps. They part only inside the per-window step, where each type
                    ' has its own feature list.
                    Case "SET", "TFEX"
                        ' As in the FUND case, this blocks a blank symbol that slipped past the
                        ' CurLinkSymbol test because the template's link symbol was non-empty.
                        If Symbol <> "" Then
                            If Me.InvokeRequired Then
                                ' The marshalled call carries the resolved TypeSymbol, so an
                                ' inferred "SET" or "TFEX" reaches the UI thread as if the caller
                                ' had passed it, and the lookups are not repeated there.
                                Me.Invoke(New SendSymbolLinkHandler(AddressOf StartGetWs), Symbol, TypeSymbol)
                            Else
                                ' A hidden form pushes nothing, although the status text has
                                ' already changed.
                                If Visible Then
                                    ' The group is recomputed after marshalling, on the UI thread,
                                    ' so link flags changed while Invoke was pending are honoured.
                                    If FormLink Then
                                        LinkModuleNumber = 1
                                    ElseIf FormLink2 Then
                                        LinkModuleNumber = 2
                                    ElseIf FormLink3 Then
                                        LinkModuleNumber = 3
                                    ElseIf FormLink4 Then
                                        LinkModuleNumber = 4
                                    Else
                                        LinkModuleNumber = -1
                                    End If

                                    If LinkModuleNumber <> -1 Then
                                        ' The docked hand-off depends only on TopLevel, not on the
                                        ' feature types below. A docked form therefore sends SET
                                        ' and TFEX symbols without this method checking which
                                        ' windows would accept them.
                                        If TopLevel = False Then
                                            ' Same docked hand-off as for funds. The payload keeps
                                            ' the resolved type, for example "TFEX;ABC", and is
                                            ' dropped while the worker is busy.
                                            If mdiPortal.bgWorkerSendSymbolLink.IsBusy = False Then mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync(TypeSymbol & ";" & Symbol.Trim)
                                        Else
                                            ' The top-level walk follows the same order as the
                                            ' FUND path: only the active template, each window
                                            ' reset to an empty val, and one guard per window.
                                            Try
                                                Dim val As String = ""
                                                For Each objTemplate As Template In TemplateList.Templates
                                                    If TemplateList.ActiveTemplate IsNot Nothing _
                                                            AndAlso TemplateList.ActiveTemplate.Equals(objTemplate) Then

                                                        For Each window As ModuleController In objTemplate.Windows
                                                            val = ""
                                                            ' As in the FUND walk, a missing RefControl leaves
                                                            ' val empty, so such a window is still offered the
                                                            ' symbol and then judged by the feature-type lists
                                                            ' below.
                                                            If window.Form.RefControl IsNot Nothing Then
                                                                Try
                                                                    ' A SymbolList getter that throws is swallowed here
                                                                    ' without logging, just as in the FUND walk.
                                                                    val = window.Form.RefControl.SymbolList
                                                                Catch ex As Exception

                                                                End Try
                                                            End If
                                                            ' For example, a window showing " ABC" is skipped
                                                            ' for Symbol "abc ", because both sides are trimmed
                                                            ' and upper-cased before the comparison.
                                                            If val.Trim.ToUpper <> Symbol.Trim.ToUpper Then
                                                                Try
                                                                    ' The SET and TFEX branches use different feature
                                                                    ' lists, so which windows receive the symbol depends
                                                                    ' on the type resolved or passed at the top.
                                                                    If TypeSymbol = "SET" Then
                                                                        Select Case window.FeatureTypeId
                                                                            ' This list also contains TFEX-side windows such as
                                                                            ' ThreeBestBidOfferTFEX and TradLogTFEX, so a SET
                                                                            ' symbol reaches them too. A new feature type
                                                                            ' receives SET symbols only after it is added here.
                                                                            Case FeatureType.ThreeBestBidOffer, FeatureType.BidOffer10Spread, FeatureType.ThreeBestBidOfferTFEX, FeatureType.BidOfferVolume, FeatureType.BidOfferVolumeTFEX, FeatureType.BidOfferVol10Spread, FeatureType.Form246_2, FeatureType.Forecast, FeatureType.Fundamental, FeatureType.CancleAnalysis, FeatureType.VolumeAnalysis, FeatureType.VolumeAnalysisTFEX, FeatureType.PriceANDFundamental, FeatureType.BigVolumeAnalysis, FeatureType.DividendAnalysis, FeatureType.NetProfileAnalysis, FeatureType.Graph, FeatureType.TradeLog, FeatureType.TradLogTFEX, FeatureType.News, FeatureType.ShortFinancialAnalysis, FeatureType.BetaViewBySymbol, FeatureType.BetaViewBySector, FeatureType.PePbvAvgAnalysis, FeatureType.FundamentalStatus, FeatureType.PePbvZoneAnalysis, FeatureType.StockAnalysisWeb
                                                                                ' The link-group selection matches the FUND path. A
                                                                                ' listed window still needs its own LinkN flag for
                                                                                ' this form's group before anything is written.
                                                                                If LinkModuleNumber = 1 Then
                                                                                    ' For a SET symbol the Authorize flag is not
                                                                                    ' consulted, unlike the TFEX branch, so an
                                                                                    ' unauthorized window in the list still has its
                                                                                    ' symbol changed.
                                                                                    If window.Link1 Then
                                                                                        ' StockAnalysisWeb windows change through
                                                                                        ' ChangeSymbol with the upper-cased symbol, like
                                                                                        ' FundInfo windows for funds. All other listed
                                                                                        ' windows are set through SymbolList.
                                                                                        If window.FeatureTypeId = FeatureType.StockAnalysisWeb Then
                                                                                            ' The frmStockAnalysisWebF cast is reached only for
                                                                                            ' StockAnalysisWeb windows. The saved-symbol
                                                                                            ' comparison uses the trimmed symbol as typed, so
                                                                                            ' "abc" against a saved "ABC" still calls
                                                                                            ' ChangeSymbol, which then receives "ABC".
                                                                                            If window.Form IsNot Nothing AndAlso CType(window.Form, frmStockAnalysisWebF).GetSaveSymbol <> Symbol.Trim Then CType(window.Form, frmStockAnalysisWebF).ChangeSymbol(Symbol.Trim.ToUpper)
                                                                                        Else
                                                                                            If window.Form.RefControl IsNot Nothing AndAlso window.Form.RefControl.SymbolList <> Symbol.Trim Then
                                                                                                ' Graph windows receive SET symbols through this
                                                                                                ' write, as they receive fund symbols on the FUND
                                                                                                ' path.
                                                                                                window.Form.RefControl.SymbolList = Symbol.Trim
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                Else
                                                                                    If LinkModuleNumber = 2 Then
                                                                                        ' Group 2 repeats the group 1 steps, gated by Link2.
                                                                                        If window.Link2 Then
                                                                                            If window.FeatureTypeId = FeatureType.StockAnalysisWeb Then
                                                                                                If window.Form IsNot Nothing AndAlso CType(window.Form, frmStockAnalysisWebF).GetSaveSymbol <> Symbol.Trim Then CType(window.Form, frmStockAnalysisWebF).ChangeSymbol(Symbol.Trim.ToUpper)
                                                                                            Else
                                                                                                If window.Form.RefControl IsNot Nothing AndAlso window.Form.RefControl.SymbolList <> Symbol.Trim Then
                                                                                                    window.Form.RefControl.SymbolList = Symbol.Trim
                                                                                                End If
                                                                                            End If
                                                                                        End If
                                                                                    Else
                                                                                        If LinkModuleNumber = 3 Then
                                                                                            ' Group 3 repeats the same steps, gated by Link3.
                                                                                            If window.Link3 Then
                                                                                                If window.FeatureTypeId = FeatureType.StockAnalysisWeb Then
                                                                                                    If window.Form IsNot Nothing AndAlso CType(window.Form, frmStockAnalysisWebF).GetSaveSymbol <> Symbol.Trim Then CType(window.Form, frmStockAnalysisWebF).ChangeSymbol(Symbol.Trim.ToUpper)
                                                                                                Else
                                                                                                    If window.Form.RefControl IsNot Nothing AndAlso window.Form.RefControl.SymbolList <> Symbol.Trim Then
                                                                                                        window.Form.RefControl.SymbolList = Symbol.Trim
                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                        Else
                                                                                            If LinkModuleNumber = 4 Then
                                                                                                ' Group 4 repeats the same steps, gated by Link4.
                                                                                                If window.Link4 Then
                                                                                                    If window.FeatureTypeId = FeatureType.StockAnalysisWeb Then
                                                                                                        If window.Form IsNot Nothing AndAlso CType(window.Form, frmStockAnalysisWebF).GetSaveSymbol <> Symbol.Trim Then CType(window.Form, frmStockAnalysisWebF).ChangeSymbol(Symbol.Trim.ToUpper)
                                                                                                    Else
                                                                                                        If window.Form.RefControl IsNot Nothing AndAlso window.Form.RefControl.SymbolList <> Symbol.Trim Then
                                                                                                            window.Form.RefControl.SymbolList = Symbol.Trim
                                                                                                        End If
                                                                                                    End If
                                                                                                End If
                                                                                            ElseIf LinkModuleNumber = -1 Then
                                                                                                If window.FeatureTypeId = FeatureType.StockAnalysisWeb Then
                                                                                                    If window.Form IsNot Nothing AndAlso CType(window.Form, frmStockAnalysisWebF).GetSaveSymbol <> Symbol.Trim Then CType(window.Form, frmStockAnalysisWebF).ChangeSymbol(Symbol.Trim.ToUpper)
                                                                                                Else
                                                                                                    If window.Form.RefControl IsNot Nothing AndAlso window.Form.RefControl.SymbolList <> Symbol.Trim Then
                                                                                                        window.Form.RefControl.SymbolList = Symbol.Trim
                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                        End If
                                                                                    End If

                                                                                End If
                                                                            ' Windows outside the SET list, OptionQuoteTFEX and
                                                                            ' CombinationSeries among them, keep their current
                                                                            ' symbol when a SET symbol is pushed.
                                                                            Case Else
                                                                        End Select
                                                                    ElseIf TypeSymbol = "TFEX" Then
                                                                        ' Reached only when TypeSymbol is exactly "TFEX".
                                                                        ' With the outer Case limited to SET and TFEX, no
                                                                        ' other value gets this far.
                                                                        Select Case window.FeatureTypeId
                                                                            ' This list also contains SET-side windows such as
                                                                            ' ThreeBestBidOffer and TradeLog. OptionQuoteTFEX
                                                                            ' and CombinationSeries receive symbols only on this
                                                                            ' path.
                                                                            Case FeatureType.ThreeBestBidOfferTFEX, FeatureType.ThreeBestBidOffer, FeatureType.BidOffer10Spread, FeatureType.VolumeAnalysisTFEX, FeatureType.VolumeAnalysis, FeatureType.TradLogTFEX, FeatureType.TradeLog, FeatureType.BidOfferVolume, FeatureType.BidOfferVolumeTFEX, FeatureType.BidOfferVol10Spread, FeatureType.Graph, FeatureType.OptionQuoteTFEX, FeatureType.News, FeatureType.CombinationSeries
                                                                                ' Same link-group matching as the FUND and SET
                                                                                ' paths, but this path has no ChangeSymbol windows.
                                                                                If LinkModuleNumber = 1 Then
                                                                                    ' Link1 gates group 1 here as on the other paths.
                                                                                    ' Group 4 is the last one handled on this path.
                                                                                    If window.Link1 Then
                                                                                        ' On the TFEX path, only authorized windows are
                                                                                        ' written, and the write does not compare against
                                                                                        ' the current value. The trimmed, case-insensitive
                                                                                        ' check above is the only duplicate filter here.
                                                                                        If window.Form.Authorize Then
                                                                                            ' An option quote window takes the symbol as its
                                                                                            ' Series, not its SymbolList.
                                                                                            If window.FeatureTypeId = FeatureType.OptionQuoteTFEX Then
                                                                                                ' Unlike the SET and FUND paths, RefControl is not
                                                                                                ' tested for null before this write. A window with
                                                                                                ' none raises an exception here, which the
                                                                                                ' per-window Catch logs before the loop goes on.
                                                                                                window.Form.RefControl.Series = Symbol.Trim
                                                                                            Else
                                                                                                ' The symbol is written trimmed but with its case
                                                                                                ' unchanged. For example, "abc " becomes "abc" even
                                                                                                ' when the window's list uses upper case.
                                                                                                window.Form.RefControl.SymbolList = Symbol.Trim
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                Else
                                                                                    If LinkModuleNumber = 2 Then
                                                                                        ' Group 2 applies the same Authorize check and the
                                                                                        ' same Series or SymbolList choice, gated by Link2.
                                                                                        If window.Link2 Then
                                                                                            If window.Form.Authorize Then
                                                                                                If window.FeatureTypeId = FeatureType.OptionQuoteTFEX Then
                                                                                                    window.Form.RefControl.Series = Symbol.Trim
                                                                                                Else
                                                                                                    window.Form.RefControl.SymbolList = Symbol.Trim
                                                                                                End If
                                                                                            End If
                                                                                        End If
                                                                                    Else
                                                                                        If LinkModuleNumber = 3 Then
                                                                                            ' Group 3 repeats the same steps, gated by Link3.
                                                                                            If window.Link3 Then
                                                                                                If window.Form.Authorize Then
                                                                                                    If window.FeatureTypeId = FeatureType.OptionQuoteTFEX Then
                                                                                                        window.Form.RefControl.Series = Symbol.Trim
                                                                                                    Else
                                                                                                        window.Form.RefControl.SymbolList = Symbol.Trim
                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                        Else
                                                                                            If LinkModuleNumber = 4 Then
                                                                                                ' Group 4 repeats the same steps, gated by Link4.
                                                                                                If window.Link4 Then
                                                                                                    If window.Form.Authorize Then
                                                                                                        If window.FeatureTypeId = FeatureType.OptionQuoteTFEX Then
                                                                                                            window.Form.RefControl.Series = Symbol.Trim
                                                                                                        Else
                                                                                                            window.Form.RefControl.SymbolList = Symbol.Trim
                                                                                                        End If
                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                End If
                                                                            ' Windows outside the TFEX list, such as Fundamental
                                                                            ' or StockAnalysisWeb, keep their current symbol
                                                                            ' when a TFEX symbol is pushed.
                                                                            Case Else
                                                                        End Select
                                                                    End If
                                                                Catch ex As Exception
                                                                    ' A failure in one window is logged here and the
                                                                    ' loop moves on to the next window in the active
                                                                    ' template.
                                                                    AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                                                                End Try
                                                            End If
                                                        Next
                                                    End If
                                                Next objTemplate
                                            Catch ex As Exception
                                                ' Reached for errors outside the per-window guard,
                                                ' such as one raised while enumerating templates or
                                                ' windows. The walk stops at that point.
                                                AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                                            End Try
                                        End If
                                    End If
                                End If
                            End If
                        End If
                End Select
            End If

        Catch ex As Exception
            ' Anything not caught further in is logged here and not rethrown, so callers get no
            ' exception from this method.
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' Runs after every call, including calls that were skipped, pushed nothing, failed or
            ' were marshalled, so doGetWS is True and Q has been cleared whenever this method
            ' returns.
            doGetWS = True
            ' Q is cleared only when it is already set. A null Q stays null and is not created
            ' here. In a marshalled call this Finally runs on the calling thread after Invoke
            ' returns, in addition to the run on the UI thread.
            If Q IsNot Nothing Then Q.Clear()
        End Try
    End Sub

End Class
