' Opens trade and analysis widgets from the portal's menus and toolbar by calling CreateClientForm
' on the active template with a FeatureType, position and size arguments, and an optional string
' argument. The trade handlers share a login gate: when bBarTradeIsLogin is false they show the
' login dialog through frmMainAppRef and stop unless the flag is true once it returns. BarTrade1
' event handlers pass account, stock, logout and session-lock changes on to BarTradeMain and the
' active template. Two requests from the standard template are deferred through one-shot WinForms
' timers, so the real work runs on a later message-loop tick. Most handlers catch exceptions and
' log the declaring type, method, message and error line instead of letting them propagate.
Imports System.Reflection
Imports System.Xml.Serialization
Imports nsoftware.IPWorksSSL
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Windows.Forms.StockChart
Imports TorneRel.Libraries.WebService
Imports System.Threading
Imports TorneRel.Windows.Forms.FundScreener
Imports TorneRel.Windows.Forms
Imports Microsoft.Web.WebView2.Core


Partial Public Class mdiPortal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Records a usage stat, then acts only if the trade-line terms check passes. It copies this
    ''' item's image, tooltip and tag onto ToolStripSplitButton2 and then shows the order form
    ''' modally.
    ''' </summary>
    Private Sub OrderLineToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Try
            SendTrueHitsStat("Click Menu Order Line", False)
            If CheckUserAcceptTradeLineOrdersTermsAndConditions() Then
                ToolStripSplitButton2.Image = OrderLineToolStripMenuItem.Image
                ToolStripSplitButton2.ToolTipText = OrderLineToolStripMenuItem.Text
                ToolStripSplitButton2.Tag = OrderLineToolStripMenuItem.Tag

                ' The form is built on the first click and reused afterward. A form closed after
                ' ShowDialog is hidden, not disposed, so the cached instance can be shown again.
                If frmTradeLineOrderTransection Is Nothing Then
                    frmTradeLineOrderTransection = New TorneRel.Windows.Forms.TradeLineOrder.frmTradeLineOrderTransectionF
                End If
                frmTradeLineOrderTransection.ShowDialog()
            End If
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub TermsAndConditionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TermsAndConditionToolStripMenuItem.Click
        Try
            SendTrueHitsStat("Click View Terms And Conditions", False)
            ' A fresh terms form is built on each click. It is disposed explicitly because closing
            ' a modal dialog does not dispose it.
            Dim frm = New frmAcceptTradeLineOrderTermsAndConditionsF
            frm.bDisplayAcceptTermsOnly = True
            frm.ShowDialog()
            frm.Dispose()
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Cycles intTempCountTestNumber through 1 to 4 and opens one of four analysis widgets with the
    ''' same placement on each click. For example, a value of 4 opens DefensiveStrength, the counter
    ''' rises to 5, and it wraps back to 1. If the counter holds 0 or another value outside 1 to 4,
    ''' that click opens nothing but still increments it.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs)
        If intTempCountTestNumber = 1 Then
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.OffensiveStrength, 5, 0, 55, 55, False, "", False)
        ElseIf intTempCountTestNumber = 2 Then
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.ForeignInvestment, 5, 0, 55, 55, False, "", False)
        ElseIf intTempCountTestNumber = 3 Then
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.CPIVsInterestRate, 5, 0, 55, 55, False, "", False)
        ElseIf intTempCountTestNumber = 4 Then
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.DefensiveStrength, 5, 0, 55, 55, False, "", False)
        End If
        intTempCountTestNumber += 1
        If intTempCountTestNumber >= 5 Then
            intTempCountTestNumber = 1
        End If
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs)
    End Sub
    Private Sub BarTradeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BarTradeToolStripMenuItem.Click
        Try
            ' Saved coordinates are cleared before a login is shown. Only a value stored while the
            ' login step runs can then reach the placement below.
            If Not bBarTradeIsLogin Then
                dblTempYBarTradeMain = -1
                dblTempXBarTradeMain = -1

                frmMainAppRef.DisplayefinBarTradeLogin("", True)
                ' If the flag is still false after the login dialog returns, no widget is opened.
                If Not bBarTradeIsLogin Then
                    Exit Sub
                End If
            End If
            ' The widget defaults to position (20, 0). Any saved coordinate above -1 replaces its
            ' default on its own axis. For example, a saved X of 300 with Y at -1 gives (300, 0).
            Dim dblPositionX As Double = 20
            Dim dblPositionY As Double = 0
            If dblTempXBarTradeMain <= -1 Then
            Else
                dblPositionX = dblTempXBarTradeMain
            End If

            If dblTempYBarTradeMain <= -1 Then
            Else
                dblPositionY = dblTempYBarTradeMain
            End If
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.tordanoTradeBuySellWidget, dblPositionX, dblPositionY, 28, 98, False, "", False)
            ' Both coordinates are reset after use, so a saved position affects only one widget
            ' creation.
            dblTempXBarTradeMain = -1
            dblTempYBarTradeMain = -1
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same login gate as the other trade items. After a successful login, the widget
    ''' opens only when bIsSupportAutoTrade is true; otherwise the click does nothing more.
    ''' </summary>
    Private Sub AutoTradeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AutoTradeToolStripMenuItem.Click
        Try
            If Not bBarTradeIsLogin Then
                frmMainAppRef.DisplayefinBarTradeLogin("", True)
                If Not bBarTradeIsLogin Then
                    Exit Sub
                End If
            End If
            If bIsSupportAutoTrade Then
                CreateClientForm(TemplateList.ActiveTemplate, FeatureType.valsaTecWindowInfo, 5, 0, 60, 98, False, "", False)
            End If
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same login gate, then opens the order widget. The log item below uses identical
    ''' position and size arguments.
    ''' </summary>
    Private Sub TradeLineOrderToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TradeLineOrderToolStripMenuItem.Click
        Try
            If Not bBarTradeIsLogin Then
                frmMainAppRef.DisplayefinBarTradeLogin("", True)
                If Not bBarTradeIsLogin Then
                    Exit Sub
                End If
            End If
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.TradeLineOrder, 5, 5, 50, 50, False, "", False)
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub TradeLineOrderLogToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TradeLineOrderLogToolStripMenuItem.Click
        Try
            If Not bBarTradeIsLogin Then
                frmMainAppRef.DisplayefinBarTradeLogin("", True)
                If Not bBarTradeIsLogin Then
                    Exit Sub
                End If
            End If
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.TradeLineOrderLog, 5, 5, 50, 50, False, "", False)
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    Private Sub tsbtnTradeLine_Click(sender As Object, e As EventArgs) Handles tsbtnTradeLine.Click
        Try
            ' The label reset, the panel hide and the button check all run before the terms check.
            ' They take effect even when the terms are not accepted or no template is active.
            SetControlText(lblTimeOutReadyDrawingTradeLine, "")
            SetControlVisible(pnlDrawInformationTradeLineOrder, False)

            ' The sender must be a ToolStripButton. Any other type makes DirectCast throw, and the
            ' exception is caught and logged, which skips everything after this line.
            DirectCast(sender, ToolStripButton).Checked = True

            SendTrueHitsStat("Click Menu Trade Line", False)
            If CheckUserAcceptTradeLineOrdersTermsAndConditions() Then
                ' With no active template there is nothing to draw a study on. Returning here also
                ' leaves the split button's appearance unchanged.
                If TemplateList.ActiveTemplate Is Nothing Then
                    Exit Sub
                End If

                ToolStripSplitButton2.Image = BuyHorLineMenuItem2.Image
                ToolStripSplitButton2.ToolTipText = BuyHorLineMenuItem2.Text
                ToolStripSplitButton2.Tag = BuyHorLineMenuItem2.Tag

                ' The clicked button is passed through to the template along with the TradeLine
                ' study kind. SetControlPosition then runs with the current
                ' bClickButtonTradeLineOrderAction value.
                TemplateList.ActiveTemplate.CreateTradeLineStudy(sender, LineStudy.TradeLine)
                SetControlPosition(bClickButtonTradeLineOrderAction)
            End If
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Account changes are ignored until BarTradeMain exists.
    ''' </summary>
    Private Sub BarTrade1_OnAccountChanged(account As String, accountType As String)
        Try
            If BarTradeMain IsNot Nothing Then
                BarTradeMain.SwitchAccount(account, accountType)
            End If
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Debounces login events. An event within 1000 ms of the previous one is dropped. For example,
    ''' a previous stamp of 10:00:00.200 and a current time of 10:00:00.900 give 700 ms, so the
    ''' handler exits.
    ''' </summary>
    Private Sub BarTrade1_OnLogin()
        Dim strTempNow As String = ""
        Dim nScreenshotTordanoBarTrade As IntPtr
        Try
            nScreenshotTordanoBarTrade = Nothing
            ' This call runs before the debounce check, so it happens even for events that are
            ' then dropped.
            Call CheckVisibleStandardTemplate("", nScreenshotTordanoBarTrade)
            If _strLatestClickLoginTimestamp <> "" AndAlso IsDate(_strLatestClickLoginTimestamp) Then
                Dim dtmDatetime As New TimeSpan
                strTempNow = Now.ToString("yyyy-MM-dd HH:mm:ss.fff")
                ' Both times go through strings: "now" is formatted with milliseconds and parsed
                ' back so it can be subtracted from the stored stamp.
                dtmDatetime = CType(strTempNow, DateTime) - CType(_strLatestClickLoginTimestamp, DateTime)
                If dtmDatetime.TotalMilliseconds <= 1000 Then
                    Exit Sub
                End If
            End If

            ' When the user is not logged in, the saved widget coordinates are cleared and the
            ' login dialog is shown. If the flag stays false, the handler stops.
            If Not bBarTradeIsLogin Then
                dblTempYBarTradeMain = -1
                dblTempXBarTradeMain = -1

                frmMainAppRef.DisplayefinBarTradeLogin("", True)
                If Not bBarTradeIsLogin Then
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' The stamp is refreshed on every path, including a debounced exit or a caught error.
            ' Events keep being suppressed as long as each one arrives within a second of the
            ' last.
            strTempNow = Now.ToString("yyyy-MM-dd HH:mm:ss.fff")
            _strLatestClickLoginTimestamp = strTempNow
        End Try
    End Sub

    Private Sub BarTrade1_OnLogout()
        Try
            If BarTradeMain IsNot Nothing Then
                BarTradeMain.SetLogout()
            End If
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' All lock handling is delegated. The third argument is always False from this source.
    ''' </summary>
    Private Sub BarTrade1_OnSessionLock(isLock As Boolean, message As String)
        Try
            tordanoBarTradeOnSessionLock(isLock, message, False)
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub BarTrade1_OnStockChanged(stock As String)
        Try
            ' Nothing happens until BarTradeMain exists. If ActiveTemplate is Nothing,
            ' BarTradeMain is already updated before the exception is caught and logged.
            If BarTradeMain IsNot Nothing Then
                BarTradeMain.SetCurrentStock(stock)
                ' Focus and the template's active window are cleared and BarTrade1 is recorded
                ' before the symbol link is sent. The template receives the symbol with no window
                ' selected and this BarTrade as the active one.
                Me.ActiveControl = Nothing
                TemplateList.ActiveTemplate.ActiveWindow = Nothing
                oActiveBarTrade1 = BarTrade1
                TemplateList.ActiveTemplate.SendSymbolSETLink(stock, True)
            End If
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub TabControlQBTemplate_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControlQBTemplate.SelectedIndexChanged
        Try
            ' Index 0 loads the standard set, and any other index loads the customize set. A tab
            ' whose Tag is already non-empty is not reloaded.
            Dim intSelectedIndex As Integer = TabControlQBTemplate.SelectedIndex
            If intSelectedIndex = 0 Then
                If tpStandardTemplate.Tag Is Nothing OrElse tpStandardTemplate.Tag = "" Then
                    LoadTemplateSetToPanel("standard")
                End If
            Else
                If tpCustomizeTemplate.Tag Is Nothing OrElse tpCustomizeTemplate.Tag = "" Then
                    SetButtonStyleAZ()
                    LoadTemplateSetToPanel("customize")
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Defers the purchase request. A 1 ms timer carries the URL in its Tag, so RequestBuyPackage
    ''' runs after this event handler has returned. Each request gets its own timer.
    ''' </summary>
    Private Sub frmStandardTemplate_RequestBuyPackage(strUrl As String)
        Dim nScreenshotTordanoBarTrade As IntPtr
        Try
            nScreenshotTordanoBarTrade = Nothing
            Call CheckVisibleStandardTemplate("", nScreenshotTordanoBarTrade)
            Dim oTimer As New System.Windows.Forms.Timer()
            oTimer.Interval = 1
            oTimer.Tag = strUrl
            AddHandler oTimer.Tick, AddressOf tmRequestBuyPackage_Tick
            oTimer.Start()
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub tmRequestBuyPackage_Tick(sender As Object, e As EventArgs)
        Try
            ' Stopping first makes the timer fire once. Setting sender to Nothing clears only the
            ' local parameter.
            DirectCast(sender, System.Windows.Forms.Timer).Stop()
            RequestBuyPackage(DirectCast(sender, System.Windows.Forms.Timer).Tag)
            sender = Nothing
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Same deferral as the buy-package path, but with a one-second delay and no payload.
    ''' </summary>
    Public Sub frmStandardTemplate_RequestRestartApplication()
        Dim nScreenshotTordanoBarTrade As IntPtr
        Try
            nScreenshotTordanoBarTrade = Nothing
            Call CheckVisibleStandardTemplate("", nScreenshotTordanoBarTrade)
            Dim oTimer As New System.Windows.Forms.Timer()
            oTimer.Interval = 1000
            AddHandler oTimer.Tick, AddressOf tmRequestRestartApplication_Tick
            oTimer.Start()
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub tmRequestRestartApplication_Tick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' The timer is stopped before the restart call. It cannot tick again even if the
            ' restart path pumps messages, for example by showing a dialog.
            DirectCast(sender, System.Windows.Forms.Timer).Stop()
            sender = Nothing
            RequestRestartApplication()
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' These four analysis items pass the same arguments as the matching cases in Button3_Click, so
    ''' both paths open identical windows for a given feature.
    ''' </summary>
    Private Sub OffensiveStrengthToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OffensiveStrengthToolStripMenuItem.Click
        Try
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.OffensiveStrength, 5, 0, 55, 55, False, "", False)
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub ForeignInvestmentToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ForeignInvestmentToolStripMenuItem.Click
        Try
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.ForeignInvestment, 5, 0, 55, 55, False, "", False)
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub CPIVsInterestRateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CPIVsInterestRateToolStripMenuItem.Click
        Try
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.CPIVsInterestRate, 5, 0, 55, 55, False, "", False)
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub DefensiveStrengthToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DefensiveStrengthToolStripMenuItem.Click
        Try
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.DefensiveStrength, 5, 0, 55, 55, False, "", False)
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub StockAnalysisToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StockAnalysisToolStripMenuItem.Click
        Try
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.StockAnalysisWeb, 0, 0, 93, 95, False, "", False)
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Calls the menu handler directly with the menu item and Nothing as arguments. This works
    ''' because the handler reads neither argument.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs)
        Try
            StockAnalysisToolStripMenuItem_Click(StockAnalysisToolStripMenuItem, Nothing)
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Opens the PriceNormal board for the DR symbol list. The ETF handler below uses the same
    ''' feature and placement, so only the string argument tells the two apart.
    ''' </summary>
    Public Sub DRToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DRToolStripMenuItem.Click
        Try
            ' The extra argument is "DR#" followed by the symbols, encoded as the board decodes
            ' them, joined with ";"; an empty list gives "DR#".
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceNormal, 5, 5, 72, 70, False, "DR#" & EncodeSymbols(arrListOfSymbolDR), False)
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Sub ETFToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ETFToolStripMenuItem.Click
        Try
            ' Builds the same kind of argument as the DR item, but the prefix before "#" comes
            ' from str1L_ETFName and the symbols come from arrListOfSymbolETF.
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceNormal, 5, 5, 72, 70, False, str1L_ETFName & "#" & EncodeSymbols(arrListOfSymbolETF), False)
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' One handler serves fifteen ranking menu items. The clicked item's Text is the string
    ''' argument, so a menu caption decides which ranking opens, and renaming a caption changes what
    ''' is requested. There is no Try block, so exceptions reach the caller.
    ''' </summary>
    Private Sub DRToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles MAISmartRankingToolStripMenuItem1.Click, SET50SmartRankingToolStripMenuItem.Click, SET100SmartRankingToolStripMenuItem.Click, sSETSmartRankingToolStripMenuItem1.Click, SETWSSmartRankingToolStripMenuItem1.Click, SETCLMVSmartRankingToolStripMenuItem1.Click, SETHDSmartRankingToolStripMenuItem1.Click, SETTHSISmartRankingToolStripMenuItem1.Click, WarrantSmartRankingToolStripMenuItem1.Click, DerivativeSmartRankingWarrantCallToolStripMenuItem.Click, DerivativeSmartRankingWarrantPutToolStripMenuItem.Click, SET50FFSmartRankingToolStripMenuItem1.Click, SET100FFSmartRankingToolStripMenuItem1.Click, DRToolStripMenuItem1.Click, ETFToolStripMenuItem1.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.SmartRankingSET, 5, 5, 80, 50, False, CType(sender, ToolStripItem).Text, False)
    End Sub
    ''' <summary>
    ''' Has the same body as the handler above, but no Handles clause attaches it to an event.
    ''' </summary>
    Private Sub DRxToolStripMenuItem1_Click(sender As Object, e As EventArgs)
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.SmartRankingSET, 5, 5, 80, 50, False, CType(sender, ToolStripItem).Text, False)
    End Sub
    ''' <summary>
    ''' Opens the DR volume board with an empty string argument. There is no Try block, so errors
    ''' propagate.
    ''' </summary>
    Private Sub VolumeToolStripMenuItem_Click_1(sender As Object, e As EventArgs) Handles VolumeToolStripMenuItem.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.MostActiveDRBoardVolume, 5, 5, 80, 50, False, "", False)
    End Sub
End Class
