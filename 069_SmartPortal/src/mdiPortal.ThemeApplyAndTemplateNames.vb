' Applies the active color theme to the main MDI window once a background worker finishes, then
' reloads each embedded web page with a theme query parameter so the web content matches the
' desktop colors. The completion handler colors the panels, menu bar and toolbars from MainColor
' and starts two more theme workers. It then walks either the legacy browser dictionary or the
' WebView2 dictionary, depending on bIsUseNewWebBrowser, and uses ReFreshQueryTheme to rebuild a
' query string. The same class also routes hotkey window messages and validates template names.
' CheckNameTemplate repeats a save dialog until CheckCondition accepts the name, then encodes it
' as "hotkeyIndex-name$detail". That encoding is why "-" and "$" are rejected in names and why "$"
' is rejected in details.
Imports System.ComponentModel
Imports tordanoTrade.CommandLine
Imports tordanoTrade.AppCenter
Imports TorneRel.SystemAdmin
Imports TorneRel.WebService
Imports TorneRel.JSON.clsJSON
Imports TorneRel.Windows.Forms.NewsBar
Imports System.Drawing.Text

Imports TorneRel.Windows.Forms.BetaView
Imports TorneRel.Windows.Forms.BetaViewBySector
Imports TorneRel.Windows.Forms.ThreeBestBidOffer
Imports prjBidOfferVol
Imports TorneRel.Windows.Forms.TradeLineOrder
Imports prjCompareAVGVol
Imports prjDividendAnalysis
Imports TorneRel.Windows.Forms.eInvestorChanel
Imports prjForeign
Imports TorneRel.Windows.Forms.Tickers


Imports TorneRel.Windows.Forms.ThreeBestBidOffer10
Imports prjBidOfferVol10Spread
Imports ComparativeRelativeStrength
Imports TorneRel.Windows.Forms.PePbvAvgAnalysis
Imports prjNews
Imports TorneRel.Windows.Forms.FundRanking
Imports TorneRel.Windows.Forms.PriceFundMultiPage
Imports TorneRel.Windows.Forms.FundScreener
Imports TorneRel.Windows.Forms.PriceFundAdvance
Imports FundamantalRanking
Imports prjFundamentalStatus
Imports prjReturnAnalysis
Imports prjIndustryIndex
Imports prjMarketInfo
Imports prjNetProfitAnalysis
Imports NVDRCostAvgAnalysis
Imports TorneRel.Windows.Forms.PE_PBVZoneAnalysis
Imports prjPercentNvdrTradeValueRanking
Imports TorneRel.Windows.Forms.PercentNetProfitMarginAnalysis
Imports prjPortfolioSet
Imports prjPriceHL
Imports TorneRel.Windows.Forms.PriceSetMultiPage
Imports TorneRel.Windows.Forms.PriceSETAdvance
Imports TorneRel.Windows.Forms.ProbabilityAnalysis
Imports prjImpactBySector
Imports TorneRel.Windows.Forms.ImpactStock
Imports TorneRel.Windows.Forms.QuickBar
Imports TorneRel.Windows.Forms.AlertPopup
Imports TorneRel.Windows.Forms.BarTrade
Imports TorneRel.Windows.Forms.StockChart
Imports System.Reflection
Imports TorneRel.Windows.Forms.AlertSettings
Imports TorneRel.Windows.Forms.IndexBoard
Imports TorneRel.Windows.Forms.Hotkey

Imports prjMostActiveByPeriod

Partial Public Class mdiPortal
    Inherits System.Windows.Forms.Form

#Region "Declare"

#End Region
    ''' <summary>
    ''' BackgroundWorker raises RunWorkerCompleted on the thread that started it, so the UI controls
    ''' can be touched directly here. The inner Try means that a failure while loading the panel
    ''' color, browser panels or menu image is logged, and the index board, client forms, later
    ''' workers, toolbars and browsers are still themed.
    ''' </summary>
    Private Sub BgSetThemeControl_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BgSetThemeControl.RunWorkerCompleted
        Try
            Try
                Me.PanelMdi.BackColor = MainColor.MdiBackgroundColor
                SetPanelBackColorWebBrowser()
                ' If ImageName is empty or the file is missing from LocalConfigPicTheme, the menu
                ' bar falls back to the built-in color_02 resource, so it always ends up with a
                ' stretched background image.
                If Not MainColor.ImageName = "" AndAlso My.Computer.FileSystem.FileExists(MainConfig.LocalConfigPicTheme & "\" & MainColor.ImageName) = True Then
                    Dim myFile1 As String = IO.Path.Combine(MainConfig.LocalConfigPicTheme, MainColor.ImageName)
                    Me.MenuBarPanel.BackgroundImage = Image.FromFile(myFile1)
                    Me.MenuBarPanel.BackgroundImageLayout = ImageLayout.Stretch
                Else
                    Me.MenuBarPanel.BackgroundImage = My.Resources.color_02
                    Me.MenuBarPanel.BackgroundImageLayout = ImageLayout.Stretch
                End If

                SetColorForms()
            Catch ex As Exception
                AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            End Try
            ' These calls sit outside the inner Try. An exception from any of them jumps to the
            ' outer Catch, and everything below (workers, toolbars, browser reloads) is skipped
            ' for this run.
            SetIndexBoardColor()

            SetColorFormClients()
            ' RunWorkerAsync throws InvalidOperationException if a worker is still busy from an
            ' earlier run; that exception would also land in the outer Catch and skip the rest of
            ' this handler.
            BgSetThemeControl2.RunWorkerAsync()
            BgSetThemeControl3.RunWorkerAsync()

            Me.ToolStripGraph1.BackColor = MainColor.ToolBarMainBackGroundColor
            Me.ToolStripMostActive.BackColor = MainColor.ToolBarMainBackGroundColor
            Me.ToolStripMostActiveTFEX.BackColor = MainColor.ToolBarMainBackGroundColor
            Me.ToolStripGraphRight.BackColor = MainColor.ToolBarMainBackGroundColor
            Me.PanelTop.BackColor = MainColor.ToolBarMainBackGroundColor

            Me.ToolStripGraph1.RenderMode = MainColor.RenderModeMain
            Me.ToolStripMostActive.RenderMode = MainColor.RenderModeMain
            Me.ToolStripMostActiveTFEX.RenderMode = MainColor.RenderModeMain
            Me.ToolStripGraphRight.RenderMode = MainColor.RenderModeMain
            Me.ToolStripToolBar.RenderMode = MainColor.RenderModeMain
            Me.ToolStripButtonBrowser.RenderMode = MainColor.RenderModeMain
            Me.ToolStripGroupBrowser.RenderMode = MainColor.RenderModeMain
            Me.ToolStripMenuSmall.RenderMode = MainColor.RenderModeMain
            '---- Browser ---
            Dim uriBrowse As System.Uri = Nothing
            ' Only one browser stack is refreshed. The legacy stack is the wcWebBrowserExtended
            ' controls in webBrowserSystemTrade, and the other is the WebView2 controls in
            ' oWebBrowserSystemTradeNew.
            If Not bIsUseNewWebBrowser Then
                If webBrowserSystemTrade IsNot Nothing AndAlso webBrowserSystemTrade.Count > 0 Then
                    For Each oWeb As TorneRel.Windows.Forms.WebBrowserExtend.wcWebBrowserExtended In webBrowserSystemTrade.Values
                        If oWeb.WebBrowser1.Tag IsNot Nothing Then
                            ' CheckStandardTheme decides what is sent. A standard theme passes its
                            ' own name as ?theme=, and any other theme sends theme=0.
                            If CType(CheckStandardTheme(MainColor.NameOfTheme), Boolean) = True Then
                                oWeb.WebBrowser1.ScriptErrorsSuppressed = True
                                oWeb.Navigate(CStr(oWeb.WebBrowser1.Tag).Replace("PATH_TORDANO", MainConfig.MainWeb.Split("/"c)(2)) & "?theme=" & MainColor.NameOfTheme)
                            Else
                                oWeb.WebBrowser1.ScriptErrorsSuppressed = True
                                oWeb.Navigate(CStr(oWeb.WebBrowser1.Tag).Replace("PATH_TORDANO", MainConfig.MainWeb.Split("/"c)(2)) & "?theme=0")
                            End If
                        Else
                            ' With no Tag, the URL comes from the loaded document. There are three
                            ' cases: a query that mentions THEME is rebuilt by ReFreshQueryTheme;
                            ' another query gets "&theme=X" appended; no query gets "?theme=X".
                            ' Any exception, such as a document not yet loaded, skips this browser
                            ' silently.
                            Try
                                Dim strNavigate As String = ""
                                If InStr(oWeb.WebBrowser1.Document.Url.OriginalString, "?") > 0 Then
                                    ' The test is a substring match on the whole upper-cased URL,
                                    ' not on parameter names, so a path containing "theme" also
                                    ' takes the rebuild branch.
                                    If InStr(oWeb.WebBrowser1.Document.Url.OriginalString.ToUpper, "THEME", CompareMethod.Text) > 0 Then
                                        strNavigate = oWeb.WebBrowser1.Url.OriginalString.Split("?"c)(0) & ReFreshQueryTheme(oWeb)
                                    Else
                                        strNavigate = oWeb.WebBrowser1.Document.Url.OriginalString & "&theme=" & MainColor.NameOfTheme
                                    End If
                                Else
                                    strNavigate = oWeb.WebBrowser1.Document.Url.OriginalString & "?theme=" & MainColor.NameOfTheme
                                End If
                                oWeb.WebBrowser1.ScriptErrorsSuppressed = True
                                oWeb.Navigate(strNavigate)
                            Catch ex As Exception
                            End Try
                        End If

                        ' This pass is nested inside the per-browser loop, so every template
                        ' window of FeatureType.tordaNoTrade is renavigated once for each entry in
                        ' webBrowserSystemTrade.
                        Try
                            For Each oTemplate As Template In TemplateList.Templates
                                Try
                                    For Each oModuleController As ModuleController In oTemplate.Windows
                                        If oModuleController.FeatureTypeId = FeatureType.tordaNoTrade Then
                                            Dim wcweb As TorneRel.Windows.Forms.WebBrowserExtend.wcWebBrowserExtended = oModuleController.Form.RefControl
                                            wcweb.WebBrowser1.ScriptErrorsSuppressed = True
                                            ' The new address keeps only the scheme, host and
                                            ' local path, followed by the rebuilt query from
                                            ' ReFreshQueryTheme.
                                            wcweb.Navigate(wcweb.WebBrowser1.Url.Scheme & "://" & wcweb.WebBrowser1.Url.Host & wcweb.WebBrowser1.Url.LocalPath & ReFreshQueryTheme(wcweb))
                                        End If
                                    Next
                                Catch ex As Exception
                                End Try
                            Next
                        Catch ex As Exception
                        End Try
                    Next
                End If

            Else

                ' The WebView2 branch mirrors the legacy Tag and no-Tag logic but reads the
                ' control's Url string. It has no template-window pass.
                Dim strURI As String = ""
                If oWebBrowserSystemTradeNew IsNot Nothing AndAlso oWebBrowserSystemTradeNew.Count > 0 Then
                    Dim uri As Uri
                    For Each oViewweb As tordanoTools.Utillities.WebBrowser.ucWebBrowserWebView2 In oWebBrowserSystemTradeNew.Values
                        If oViewweb.WebView2.Tag IsNot Nothing Then
                            If CType(CheckStandardTheme(MainColor.NameOfTheme), Boolean) = True Then
                                oViewweb.AreScriptErrorsSuspended = True
                                strURI = CStr(oViewweb.WebView2.Tag).Replace("PATH_TORDANO", MainConfig.MainWeb.Split("/"c)(2)) & "?theme=" & MainColor.NameOfTheme
                                oViewweb.Navigate(strURI)
                            Else
                                oViewweb.AreScriptErrorsSuspended = True
                                strURI = CStr(oViewweb.WebView2.Tag).Replace("PATH_TORDANO", MainConfig.MainWeb.Split("/"c)(2)) & "?theme=0"
                                oViewweb.Navigate(strURI)
                            End If
                        Else
                            Try
                                ' New Uri throws on an empty or relative Url string; the Catch
                                ' then skips only this control, and the loop continues with the
                                ' next one.
                                uri = New System.Uri(oViewweb.Url)
                                Dim strNavigate As String = ""
                                If InStr(uri.OriginalString, "?", CompareMethod.Text) > 0 Then
                                    If InStr(uri.OriginalString.ToUpper, "THEME", CompareMethod.Text) > 0 Then
                                        strNavigate = uri.OriginalString.Split("?"c)(0) & ReFreshQueryTheme(oViewweb)
                                    Else
                                        strNavigate = uri.OriginalString & "&theme=" & MainColor.NameOfTheme
                                    End If
                                Else
                                    strNavigate = uri.OriginalString & "?theme=" & MainColor.NameOfTheme
                                End If
                                oViewweb.AreScriptErrorsSuspended = True
                                oViewweb.Navigate(strNavigate)
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' Returns a query string beginning with "?" that keeps the existing parameters in order and
    ''' sets theme. For example, "?id=5&amp;theme=Old" with standard theme "Dark" gives
    ''' "?id=5&amp;theme=Dark", and with a non-standard theme gives "?id=5&amp;theme=0". On an
    ''' exception the text built so far is returned.
    ''' </summary>
    Private Function ReFreshQueryTheme(ByVal ObjWeb As Object) As String
        Dim strResult As String = "?"
        Try
            Dim uri As Uri = Nothing
            Dim strUrl As String = ""
            If Not bIsUseNewWebBrowser Then
                ' The legacy control exposes Url.Query directly, including its leading "?". The
                ' WebView2 control's Url string must be parsed into a Uri first.
                strUrl = CType(ObjWeb, TorneRel.Windows.Forms.WebBrowserExtend.wcWebBrowserExtended).WebBrowser1.Url.Query
            Else
                uri = New System.Uri(CType(ObjWeb, tordanoTools.Utillities.WebBrowser.ucWebBrowserWebView2).Url)
                strUrl = uri.Query
            End If
            ' Replace removes every "?", not just the leading one, before the parameters are split
            ' on "&".
            strUrl = strUrl.Replace("?", "")
            Dim spArray As String() = strUrl.Split("&"c)
            ' Split always returns at least one element, so this test always passes. An empty
            ' query yields {""}, which hits Exit For, and the result becomes "?&theme=" plus the
            ' theme name.
            If spArray.Length > 0 Then
                For i As Integer = 0 To spArray.Length - 1
                    Dim spSub As String() = spArray(i).Split("="c)
                    ' The "&" is added before the part is examined. If the loop then exits on a
                    ' part without "=", the result keeps a trailing "&".
                    If Not strResult = "?" Then
                        strResult &= "&"
                    End If
                    ' The parameter name is matched case-insensitively, but its original spelling
                    ' is kept in the output.
                    If spSub(0).ToUpper = "THEME" Then
                        If CType(CheckStandardTheme(MainColor.NameOfTheme), Boolean) = True Then
                            strResult &= spSub(0) & "=" & MainColor.NameOfTheme
                        Else
                            strResult &= spSub(0) & "=0"
                        End If
                    Else
                        ' A part with no "=" stops the loop, and every later parameter is dropped.
                        ' For a value that contains "=", only the text up to the second "=" is
                        ' kept.
                        If spSub.Length > 1 Then
                            strResult &= spSub(0) & "=" & spSub(1)
                        Else
                            Exit For
                        End If
                    End If
                Next
                ' When the query had no theme parameter, one is appended with the raw theme name,
                ' without the CheckStandardTheme test used above.
                If InStr(strResult.ToUpper, "THEME", CompareMethod.Text) = 0 Then
                    strResult &= "&theme=" & MainColor.NameOfTheme
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return strResult
    End Function

#Region "check Template"

    ''' <summary>
    ''' Returning while bIsRestartApplication is set bypasses MyBase.WndProc, so the form processes
    ''' no messages during a restart.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Try
            If bIsRestartApplication Then Exit Sub
            If Not MainVar.FormClosingStatus Then
                ' &H312 is the Windows WM_HOTKEY message, and WParam carries the id of the
                ' registered hotkey that was pressed, which PressHotKey dispatches.
                If m.Msg = &H312 Then
                    PressHotKey(m.WParam)
                End If
                MyBase.WndProc(m)
            Else
                ' Once FormClosingStatus is set, every incoming message calls Application.Exit
                ' instead of being processed. An exception has the same result if closing is under
                ' way.
                Application.Exit()
            End If
        Catch ex As Exception
            If MainVar.FormClosingStatus Then
                Application.Exit()
            End If
        End Try

    End Sub
    ''' <summary>
    ''' The checks run in order; the first failing rule shows its warning and returns False, so the
    ''' user sees only one problem at a time. "-" and "$" are rejected because CheckNameTemplate
    ''' uses them as separators. An exception is logged and also returns False.
    ''' </summary>
    Function CheckCondition(ByVal NameString As String) As Boolean
        Try
            If NameString = "" Then
                MsgBox("Do not set a value name emty in the name of Template.", MsgBoxStyle.Exclamation, "Warning !")
                Return False
            ElseIf InStr(NameString, "@") > 0 Then
                MsgBox("Do not enter the '@' character in the name of Template.", MsgBoxStyle.Exclamation, "Warning !")
                Return False
            ElseIf InStr(NameString, "#") > 0 Then
                MsgBox("Do not enter the '#' character in the name of Template.", MsgBoxStyle.Exclamation, "Warning !")
                Return False
            ElseIf InStr(NameString, "$") > 0 Then
                MsgBox("Do not enter the '$' character in the name of Template.", MsgBoxStyle.Exclamation, "Warning !")
                Return False
            ElseIf InStr(NameString, "฿") > 0 Then
                MsgBox("Do not enter the '฿' character in the name of Template.", MsgBoxStyle.Exclamation, "Warning !")
                Return False
            ElseIf InStr(NameString, "-") > 0 Then
                MsgBox("Do not enter the '-' character in the name of Template.", MsgBoxStyle.Exclamation, "Warning !")
                Return False
            ElseIf InStr(NameString, ">") > 0 OrElse InStr(NameString, "<") > 0 Then
                MsgBox("Do not enter the '>' or '<' character in the name of Template.", MsgBoxStyle.Exclamation, "Warning !")
                Return False
            ElseIf InStr(NameString, "\") > 0 Then
                MsgBox("Do not enter the '\' character in the name of Template.", MsgBoxStyle.Exclamation, "Warning !")
                Return False
            ElseIf InStr(NameString, "/") > 0 Then
                MsgBox("Do not enter the '/' character in the name of Template.", MsgBoxStyle.Exclamation, "Warning !")
                Return False
            ElseIf InStr(NameString, ":") > 0 Then
                MsgBox("Do not enter the ':' character in the name of Template.", MsgBoxStyle.Exclamation, "Warning !")
                Return False
            ElseIf InStr(NameString, "*") > 0 Then
                MsgBox("Do not enter the '*' character in the name of Template.", MsgBoxStyle.Exclamation, "Warning !")
                Return False
            ElseIf InStr(NameString, "?") > 0 Then
                MsgBox("Do not enter the '?' character in the name of Template.", MsgBoxStyle.Exclamation, "Warning !")
                Return False
            ElseIf InStr(NameString, """") > 0 Then
                MsgBox("Do not enter the '""' character in the name of Template.", MsgBoxStyle.Exclamation, "Warning !")
                Return False
            ElseIf InStr(NameString, "|") > 0 Then
                MsgBox("Do not enter the '|' character in the name of Template.", MsgBoxStyle.Exclamation, "Warning !")
                Return False
            ElseIf InStr(NameString, "_") > 0 Then
                MsgBox("Do not enter the '_' character in the name of Template.", MsgBoxStyle.Exclamation, "Warning !")
                Return False
            ElseIf NameString.Trim.ToLower = "_Blank".Trim.ToLower Then
                MsgBox("Do not set a value name 'blank' in the name of Template.", MsgBoxStyle.Exclamation, "Warning !")
                Return False
            ElseIf ContainTemplateName(NameString) = True Then
                MsgBox("Template '" & NameString & "' with a duplicate name exists on the system.", MsgBoxStyle.Exclamation, "Warning !")
                Return False
            End If
            Return True

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Returns "" when the user cancels the dialog. Otherwise it returns the encoded template
    ''' string that combines the name, an optional hotkey prefix and optional detail.
    ''' </summary>
    Function CheckNameTemplate(ByVal NameString As String) As String
        Dim FlagCheck As Boolean = True
        ' One dialog instance is reused across retries, so its fields still hold the user's
        ' previous entries when it reopens after a rejection.
        Dim ofrm As New frmSaveTemplate
        Dim strComboBox As String = ""
        Dim strResult As String = ""
        Try
            Do
                If ofrm IsNot Nothing Then
                    ofrm.ShowDialog()
                    ofrm.Select()
                    ' KeysPress false means the dialog was dismissed without confirming. Both
                    ' outputs are then cleared and the loop ends, so the later steps add nothing.
                    If ofrm.KeysPress Then
                        NameString = ofrm.TemplateName
                        ' Combo index 0 means no hotkey; any other selection's text is later
                        ' matched to a hotkey index.
                        If Not ofrm.ComboBox1.SelectedIndex = 0 Then
                            strComboBox = ofrm.ComboBox1.Text
                        End If
                        FlagCheck = CheckCondition(NameString)
                        strResult = ofrm.DetialTemplate
                        If Not strResult = "" Then
                            ' InStr returns a position, and a nonzero position converts to True.
                            ' Any "$" in the detail is rejected, because "$" divides the name from
                            ' the detail.
                            If InStr(strResult, "$") Then
                                MsgBox("Do not enter the '$' character in the detial of Template.", MsgBoxStyle.Exclamation, "Warning !")
                                FlagCheck = False
                            End If
                        End If
                    Else
                        NameString = ""
                        strResult = ""
                        Exit Do
                    End If
                End If
            Loop While FlagCheck = False
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

        ' Prefixes the index of the hotkey whose display name matches the combo text. For example,
        ' hotkey 3 named "F3" with name "Morning" gives "3-Morning". dictHotKeysName is used when
        ' populated; otherwise the position in HotKeyModule._HotKeyName is used.
        Try
            If Not NameString = "" Then
                If Not strComboBox = "" Then
                    If dictHotKeysName IsNot Nothing AndAlso dictHotKeysName.Count > 0 Then
                        For Each strHotKeyName As String In dictHotKeysName.Keys
                            If dictHotKeysName(CInt(strHotKeyName)) = strComboBox Then
                                NameString = strHotKeyName & "-" & NameString
                                Exit For
                            End If
                        Next
                    Else
                        For i As Integer = 0 To HotKeyModule._HotKeyName.Length - 1
                            If Not HotKeyModule._HotKeyName(i) = "" Then
                                If HotKeyModule._HotKeyName(i) = strComboBox Then
                                    NameString = i & "-" & NameString
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                End If
            End If

            ' Detail is appended only to a non-empty name, e.g. "3-Morning" with detail "watch
            ' list" becomes "3-Morning$watch list".
            If Not NameString = "" Then
                If Not strResult = "" Then
                    NameString = NameString & "$" & strResult
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return NameString
    End Function
    ''' <summary>
    ''' Returns True when the name matches a template key ignoring case, and False when
    ''' dictTemplateInfoDetail is Nothing. It tries the fast exact-key lookup first; Exit Try skips
    ''' the case-insensitive scan when that lookup already matched.
    ''' </summary>
    Private Function ContainTemplateName(ByVal Name As String) As Boolean
        Dim result As Boolean = False
        Try
            If dictTemplateInfoDetail IsNot Nothing AndAlso dictTemplateInfoDetail.ContainsKey(Name) = True Then
                result = True
                Exit Try
            End If

            If dictTemplateInfoDetail IsNot Nothing Then
                For Each strName As String In dictTemplateInfoDetail.Keys
                    If strName.ToLower = Name.ToLower Then
                        result = True
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return result
    End Function

#End Region

End Class
