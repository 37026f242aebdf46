' Partial StockChart form code that forwards chart commands, trade-line orders, zoom, tool and
' dialog requests to the embedded wcStockChart1 control, and builds the chart when the form loads.
' LoadTemplate reads permissions and the Controller state, then sends control either to
' LoadTemplateProcess or to NewChartProcess. NewChartProcess either restores a saved default
' layout or creates a fresh chart for the requested symbol or compare list. Trade-line orders
' raised on another chart pass through CheckThisChartEnableTradeLineOrder before reaching this
' chart. A one-shot timer redraws a pending buy or sell trade line on the UI thread. LastToolLine
' and oCurLineType are shared between line-study creation, cancelling and that redraw.
Imports System.ComponentModel
Imports System.Security.Cryptography.X509Certificates
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.CompilerServices
Imports TorneRel
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Windows.Forms.StockChart
Imports TorneRel.Windows.Forms.StockChart.Chart
Imports STOCKCHARTXLib

Partial Public Class StockChart
    Inherits frmMainModule

#Region "Variable"

    ''' <summary>
    ''' Removes a trade-line order raised on another chart from this chart, keyed by symbol, price,
    ''' volume, side and line-study id; any failure is logged and not rethrown.
    ''' </summary>
    Public Sub RemoveTradeLineOrderFromOtherChart(ByVal strSymbol As String, ByVal Price As Double, ByVal Vol As Decimal, ByVal strSide As String, ByVal strLineStudyId As String)
        Try
            wcStockChart1.RemoveTradeLineOrderFromOtherChart(strSymbol, Price, Vol, strSide, strLineStudyId)
        Catch ex As Exception
            ' Every handler in this class logs the same way: declaring type, method signature,
            ' exception message and the line number taken from the exception.
            Call AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Moves or resizes an existing trade-line order to match an edit made on another chart;
    ''' OldPrice and OldVol identify the line before the change.
    ''' </summary>
    Public Sub EditTradeLineOrderFromOtherChart(ByVal strSymbol As String, ByVal Price As Double, ByVal Vol As Decimal, ByVal strSide As String, ByVal OldPrice As Double, ByVal OldVol As Decimal _
                                          , ByVal strActive As String _
                                          , ByVal strLineStudyId As String _
                                          , ByVal bIsMovePricePosition As Boolean)
        Try
            wcStockChart1.EditTradeLineOrderFromOtherChart(strSymbol, Price, Vol, strSide, OldPrice, OldVol, strActive, strLineStudyId, bIsMovePricePosition)
        Catch ex As Exception
            Call AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors a trade-line order created on another chart onto this one.
    ''' </summary>
    Public Sub AddTradeLineOrderFromOtherChart(ByVal Symbol As String, ByVal Price As Double, ByVal Vol As Decimal, ByVal Side As String _
                 , ByVal TradeLineOrderConditionId As Boolean _
                                                  , ByVal Active As String _
                 , ByVal AccountId As String _
                 , ByVal Pincode As String)
        Try
            ' Nothing is drawn unless the TRADE_LINE_ORDER_LINK parameter enables linking for this
            ' chart.
            If Not CheckThisChartEnableTradeLineOrder() Then Exit Sub
            ' Only a single-symbol chart takes the order; a chart holding compare symbols (Count >
            ' 1) ignores it.
            If wcStockChart1.ActiveChart.Symbols.Count = 1 Then
                wcStockChart1.AddTradeLineOrderFromOtherChart(Symbol, Price, Vol, Side, TradeLineOrderConditionId, Active, AccountId, "", False, True)
            End If
        Catch ex As Exception
            Call AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the TRADE_LINE_ORDER_LINK parameter, after trimming and upper-casing,
    ''' equals "Y", so " y " also enables it. A missing parameter or any exception gives False.
    ''' </summary>
    Private Function CheckThisChartEnableTradeLineOrder() As Boolean
        Dim bEnableTradeLine As Boolean = False
        Try
            Dim strValue As String = ""
            strValue = Controller.GetParameter("TRADE_LINE_ORDER_LINK", Nothing)
            ' GetParameter can return Nothing, and Trim on Nothing would throw, so it is replaced
            ' with an empty string first.
            If strValue Is Nothing Then
                strValue = ""
            End If
            strValue = strValue.Trim.ToUpper
            If strValue = "Y" Then bEnableTradeLine = True
        Catch ex As Exception
            Call AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return bEnableTradeLine
    End Function

    ''' <summary>
    ''' Loads per-symbol-type price formats from the SYMBOLTYPE_FIX_STYLE permission. Entries are
    ''' separated by "|" and fields by ";" as type;style[;decimals]. For example, "3;2;4" adds style
    ''' 2 for type 3 to SymbolTypeFixStyle and gives type "3" 4 decimal places. "3;2" only adds the
    ''' style.
    ''' </summary>
    Private Sub SetSymbolTypeFix()
        Try
            Dim SymbolTypeFix As String = GetValuePermission(FeatureType.Graph, "SYMBOLTYPE_FIX_STYLE")
            ' An empty permission value leaves all formats unchanged.
            If SymbolTypeFix <> "" Then
                Dim arr() As String = Decode(SymbolTypeFix).Split("|")
                For i = 0 To arr.Length - 1
                    Dim arr2() As String = arr(i).Split(";")
                    ' GetUpperBound(0) >= 1 means at least two fields; entries with one field are
                    ' skipped.
                    If arr2.GetUpperBound(0) >= 1 Then
                        wcStockChart1.ChartPermission.SymbolTypeFixStyle.Add(CInt(arr2(0)), CInt(arr2(1)))
                    End If
                    If arr2.GetUpperBound(0) >= 2 Then
                        ' The formatted-type dictionary is keyed by the type text, not by the
                        ' integer, so "3" and "03" are separate keys.
                        If wcStockChart1.ActiveChart.dictSymbolTypeFormatted.ContainsKey(arr2(0)) Then
                            ' For a type already present, only the decimal places change and its
                            ' existing FixPriceStyle is kept.
                            wcStockChart1.ActiveChart.dictSymbolTypeFormatted(arr2(0)).DecimalPlace = CInt(arr2(2))
                        Else
                            Dim sbtfTemp As New SymbolTypeFormat
                            With sbtfTemp
                                .FixPriceStyle = CInt(arr2(1))
                                .DecimalPlace = CInt(arr2(2))
                            End With
                            wcStockChart1.ActiveChart.dictSymbolTypeFormatted.Add(arr2(0), sbtfTemp)
                        End If

                    End If
                Next
            End If
        Catch ex As Exception
            Call AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Builds the chart when the Controller carries no saved symbols. It either loads the cached
    ''' default.xml layout or creates a fresh chart from Controller.InitialValue.
    ''' </summary>
    Private Sub NewChartProcess()
        Try
            ' The control may not exist yet when this runs from LoadTemplate, so the designer
            ' components are created first.
            If wcStockChart1 Is Nothing Then
                InitializeComponent()
            End If

            Dim bFound As Boolean = False
            bFound = My.Computer.FileSystem.FileExists(MainConfig.LocalCacheChart & "\default.xml")

            ' The saved default layout is used only for a plain single symbol or an empty value.
            ' "F7", "F11" and comma-separated compare lists always go through the fresh-chart
            ' branch below.
            If bFound AndAlso Controller.InitialValue <> "F7" AndAlso Controller.InitialValue <> "F11" AndAlso InStr(Controller.InitialValue, ",") = 0 Then
                Dim oMain As frmMainModule = Controller.Form
                ' The deserialized controller is only a source of settings. Its chart, parameters
                ' and fonts are copied into the live Controller, and its form is set to the
                ' current main form.
                Dim oController As ModuleController = CType(SerializeProvider.Load(MainConfig.LocalCacheChart & "\default.xml", GetType(ModuleController)), ModuleController)
                oController.Form = oMain
                ' Link flags and Builtin are cleared so the default layout does not join a link
                ' group or count as a built-in template.
                oController.Link1 = False
                oController.Link2 = False
                oController.Link3 = False
                oController.Link4 = False
                oController.Builtin = False
                doPassdefaultxml = True
                If Controller.InitialValue <> "" Then
                    ' The requested symbol replaces only the first symbol of the saved layout; any
                    ' other symbols are kept.
                    oController.Chart.Symbols(0) = Controller.InitialValue
                End If
                wcStockChart1.PointLineLinked = False
                oController.Chart.ClearAllTool()
                Controller.Chart = oController.Chart
                Controller.Parameters = oController.Parameters
                Controller.FontName = oController.FontName
                Controller.FontSize = oController.FontSize
                ' Records how many windows the active template had when the default layout was
                ' loaded.
                Controller.indexRemoveGraph = TemplateList.ActiveTemplate.Windows.Count
                ChartMode = ChartModes.LoadTemplate
                If Controller.InitialValue <> "" AndAlso SupportFundData = True AndAlso dictSymbolFund.ContainsKey(Controller.InitialValue) = True Then
                    wcStockChart1.CreateDefaultValueForFunds = True
                End If
                LoadTemplateProcess()
            Else
                Dim strNewSymbol As String = ""
                ' Both an empty value and "F7" open the chart on "SET". "F11" does the same but
                ' also sets isF11 so a command runs after Start.
                If Controller.InitialValue = "" OrElse Controller.InitialValue = "F7" Then
                    strNewSymbol = "SET"
                ElseIf Controller.InitialValue = "F11" Then
                    strNewSymbol = "SET"
                    isF11 = True
                Else
                    ' A comma list is a compare request. For example, "ptt,abc,xyz", where only
                    ' PTT and XYZ are in the combo's auto-complete list, becomes "PTT,XYZ".
                    ' Unknown symbols are dropped and the trailing comma is removed.
                    If InStr(Controller.InitialValue, ",") > 0 Then
                        ' Any failure while filtering the list is swallowed, so compare mode is
                        ' still switched on below.
                        Try
                            Dim arrayList() As String = Controller.InitialValue.Split(",")
                            Controller.InitialValue = ""
                            For i As Integer = 0 To arrayList.Length - 1
                                If wcStockChart1.ComboBox.AutoCompleteCustomSource.Contains(arrayList(i).ToUpper) Then
                                    Controller.InitialValue &= arrayList(i).ToUpper & ","
                                End If
                            Next
                            Controller.InitialValue = Controller.InitialValue.Substring(0, Controller.InitialValue.Length - 1)
                        Catch ex As Exception

                        End Try
                        Controller.doCompare = True
                        wcStockChart1.NewWindowForCompare = False
                    End If
                    strNewSymbol = Controller.InitialValue
                End If

                ' Fund-specific defaults are turned on only when fund data is permitted and the
                ' chosen symbol is a known fund.
                If Controller.InitialValue <> "" AndAlso SupportFundData = True AndAlso dictSymbolFund.ContainsKey(Controller.InitialValue) = True Then
                    wcStockChart1.CreateDefaultValueForFunds = True
                End If
                ' Period settings must be in place before AddSymbol and Start, which load data for
                ' them.
                wcStockChart1.InitialPeriodConfig()
                CreatePeriodConfig()
                With wcStockChart1
                    .AddSymbol(strNewSymbol)
                    ' Without chart-specific settings, the application-wide color scheme and both
                    ' grids are applied.
                    If Not UseChartSetting Then
                        .UpColor = MainColor.Up
                        .DownColor = MainColor.Down
                        .ChartForeColor = MainColor.Normal
                        .ChartBgColor = MainColor.Bg
                        .GridColor = MainColor.Grid
                        .XGrid = True
                        .YGrid = True
                        .VolumeColor = MainColor.Volume
                        .ThreeDStyle = False
                        .AlwayDisplayDefaultRecord = True
                    End If

                    ' Compare mode drops the default volume panel and the default record count,
                    ' and shows the three months up to the server date instead.
                    If Controller.doCompare Then
                        .CreateVolumeDefault = False
                        Controller.doAwayDefaultRecords = False
                        wcStockChart1.AlwayDisplayDefaultRecord = False
                        .ChangeChartPeriod(CDate(MainConfig.DateTimeServer).AddMonths(-3), CDate(MainConfig.DateTimeServer))
                    Else
                        .CreateVolumeDefault = True
                    End If
                    ' Symbol-type formats must be set before Start draws prices, or the first
                    ' drawing uses default decimals.
                    SetSymbolTypeFix()
                    .Start()
                    If isF11 Then .EnterCommand(60, False)
                    CheckPermissionFormular()
                End With
            End If
            ' Both branches end in Normal mode unless an exception skips this line; the template
            ' branch sets LoadTemplate mode above before calling LoadTemplateProcess.
            ChartMode = ChartModes.Normal
        Catch ex As Exception
            Call AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Writes the chart's properties to a text file named by the current time to the millisecond,
    ''' so repeated calls create separate files.
    ''' </summary>
    Public Sub TestWriteFile()
        Try
            wcStockChart1.WritePropertyToTextFile("D:\Test Write File Stock Chart\" & Now.ToString("yyyy-MM-dd HH.mm.ss.fff", oGlobalCulture) & ".txt")
        Catch ex As Exception
            Call AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the chart from permissions and the Controller, then starts it in load-template or
    ''' new-chart mode.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            If dictPermission.ContainsKey(FeatureType.Graph) Then

                ' MAX_COMPARE limits the number of compare symbols. SUPPORT_FUND_DATA can only
                ' switch SupportFundData on here, never off.
                For Each oParam As clsParameters In dictPermission(FeatureTypeID).ParamList
                    If oParam.Name.ToUpper = PermissionString.MAX_COMPARE.ToString.ToUpper Then
                        wcStockChart1.MaxCompareSymbol = oParam.Value
                    ElseIf oParam.Name.ToUpper = PermissionString.SUPPORT_FUND_DATA.ToString.ToUpper Then
                        If oParam.Value.ToUpper = "Y" Then
                            SupportFundData = True
                        End If

                    End If
                Next
            End If
            ' The trade-line link flag is reread on every template load, so a parameter change
            ' takes effect on the next load.
            If CheckThisChartEnableTradeLineOrder() Then
                wcStockChart1.bTradeLineOrderLink = True
            Else
                wcStockChart1.bTradeLineOrderLink = False
            End If
            wcStockChart1.bBarTradeIsLogin = bBarTradeIsLogin
            wcStockChart1.bSupportefinBarTradeAndTradeLineOrder = bSupportefinBarTradeAndTradeLineOrder
            wcStockChart1.SupportFundData = SupportFundData

            ' The fund symbol dictionary is handed to the chart only when fund data is supported.
            If SupportFundData Then wcStockChart1.dictFundSymbols = dictSymbolFund
            '14/04/2022 added for TFEX product
            GetTFEXInterestRateSymbol()
            wcStockChart1.oListOfTFEXInterest = ListOfTFEXInterest


            Dim strIndicatorIDList As String = ""
            ' 99 is the value CancelLineStudy treats as "no line study in progress", so loading a
            ' template cancels nothing.
            LastToolLine = 99
            ' A Controller with saved symbols is a template to restore; with none, a new chart is
            ' built. Either process runs only after initialization is complete, otherwise only
            ' ChartMode is set.
            If Controller.Chart.Symbols.Count > 0 Then
                ChartMode = ChartModes.LoadTemplate
                If InitialCompleted Then
                    LoadTemplateProcess()
                End If
            Else
                ChartMode = ChartModes.NewChart
                If InitialCompleted Then
                    NewChartProcess()
                End If
            End If

        Catch ex As Exception
            Call AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Starts drawing a line study. LastToolLine is set before the Try, so it changes even if
    ''' drawing fails.
    ''' </summary>
    Public Overrides Sub CreateLineStudy(ByVal Type As LineStudy)
        LastToolLine = Type
        Try
            ' For non-trade-line tools, the trade-line drawing label on the portal is cleared. For
            ' buy or sell trade lines, the type is kept in oCurLineType for the delayed redraw.
            If Type <> LineStudy.lnTradeLineBuyOrder AndAlso Type <> LineStudy.lnTradeLineSellOrder Then
                mdiPortal.SetControlText(mdiPortal.lblTimeOutReadyDrawingTradeLine, "")
            Else
                oCurLineType = Type
            End If

            wcStockChart1.CreateLineStudy(Type)
            ' Stores the chart's current vertical-line display state as a module parameter so it
            ' is saved with the layout.
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_POINTLINE_GRAPH, CStr(wcStockChart1.AxStockChart.DisplayVerticalLine))

        Catch ex As Exception
            Call AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' An explicit period overrides the default record count, so that mode is turned off in both
    ''' the Controller and the chart before the period changes.
    ''' </summary>
    Public Overrides Sub ChangeChartPeriod(ByVal StartDate As Date, ByVal EndDate As Date)
        Try

            Controller.doAwayDefaultRecords = False
            wcStockChart1.AlwayDisplayDefaultRecord = False
            ' Only the start date is saved, formatted as yyyy/MM/dd.
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_START_DATE, StartDate.ToString("yyyy/MM/dd"))
            wcStockChart1.ChangeChartPeriod(StartDate, EndDate)
        Catch ex As Exception
            Call AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub RemoveToolGraph()
        wcStockChart1.RemoveTool()
    End Sub

    Public Overrides Sub ChangeChartType(ByVal Type As Chart.ChartViewStyleType)
        wcStockChart1.ChangeChartType(Type)
    End Sub

    Public Overrides Sub ShowIndicatorDialog()
        wcStockChart1.ShowIndicatorDialog()
    End Sub
    ''' <summary>
    ''' Opens the settings dialog modally on this chart and form; Using disposes the dialog after it
    ''' closes.
    ''' </summary>
    Public Overrides Sub ShowChartPropertiesDialog()
        Try
            Using oFrm As New frmChartSettings
                oFrm.MainChart = wcStockChart1
                oFrm.FrmGraph = Me
                oFrm.ShowDialog()
            End Using
        Catch ex As Exception
            Call AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Overrides Sub ZoomIn()
        wcStockChart1.ZoomIn()
    End Sub
    Public Overrides Sub ZoomOut()
        wcStockChart1.ZoomOut()
    End Sub
    Public Overrides Sub ResetZoom()
        wcStockChart1.ResetZoom()
    End Sub
    Public Overrides Sub ZoomManual()
        wcStockChart1.ZoomManual()
    End Sub

    ''' <summary>
    ''' The LineType argument is ignored. Cancelling only happens when a line study has been started
    ''' since the last template load.
    ''' </summary>
    Public Overrides Sub CancelLineStudy(Optional ByVal LineType As LineStudy = LineStudy.lnNone)
        If LastToolLine <> 99 Then
            wcStockChart1.CancelLineStudy()
        End If
    End Sub
    Public Overrides Sub RemoveTool(Optional ByVal All As Boolean = False)
        If All Then
            wcStockChart1.RemoveAllTool()
        Else
            wcStockChart1.RemoveTool()
        End If
    End Sub

    Public Overrides Sub ShowChartRemoveIndicator(ByVal x As Integer, ByVal y As Integer)
        wcStockChart1.ShowRemoveIndicatorContext(x, y)
    End Sub

    Public Overrides Sub ShowCompareDialog()
        wcStockChart1.ShowCompareDialog()
    End Sub


    ''' <summary>
    ''' Copies the four link flags from the Controller. Only the first set flag, in order 1 to 4,
    ''' selects the chart's link window, and with none set the chart is not relinked.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcStockChart1 Is Nothing Then Exit Sub
            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4
            If FormLink Then
                wcStockChart1.SetLinkWindow(1)
            ElseIf FormLink2 Then
                wcStockChart1.SetLinkWindow(2)
            ElseIf FormLink3 Then
                wcStockChart1.SetLinkWindow(3)
            ElseIf FormLink4 Then
                wcStockChart1.SetLinkWindow(4)
            End If
            ' Built-in templates whose parent name starts with "@" are saved again so they keep
            ' the new link state.
            If Mid(Controller.ParentTemplate, 1, 1) = "@" AndAlso Controller.Builtin Then
                UpdateTemplate()
            End If
        Catch ex As Exception
            Call AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


#End Region


    ''' <summary>
    ''' Applies the global auto-complete option once the chart control exists.
    ''' </summary>
    Public Overrides Sub UpdateAutoComplete()
        If wcStockChart1 Is Nothing = False Then
            wcStockChart1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
        End If
    End Sub

    Public Overrides Sub UpdateFlash()

    End Sub

    ''' <summary>
    ''' Reapplies the global color scheme to the chart. SetChartProperties(Nothing) redraws it, and
    ''' the base class then updates its own colors.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcStockChart1 Is Nothing Then Exit Sub
            With wcStockChart1
                .UpColor = MainColor.Up
                .DownColor = MainColor.Down
                .VolumeColor = MainColor.Volume
                .BackColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .ChartBgColor = MainColor.Bg
                .ChartBuyColor = MainColor.Buy
                .ChartSellColor = MainColor.Sell
                .SetChartProperties(Nothing)
            End With
            ' Controller is checked here because color updates can arrive before a Controller is
            ' assigned.
            If Controller IsNot Nothing AndAlso Mid(Controller.ParentTemplate, 1, 1) = "@" AndAlso Controller.Builtin Then
                UpdateTemplate()
            End If
            MyBase.UpdateColor()
        Catch ex As Exception
            Call AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Timer callback for the delayed trade-line redraw. The timer is stopped on its first tick so
    ''' it fires once.
    ''' </summary>
    Private Sub tmReDrawingTradeLineOrderForUserClickOtherChart_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Try
            CType(sender, System.Timers.Timer).Stop()
            sender = Nothing
            ' Timers.Timer raises Elapsed on a pool thread, so drawing is marshalled to the form's
            ' thread through Invoke.
            If Me.InvokeRequired Then
                Me.Invoke(New ReDrawingTradeLineOrderForUserClickOtherChartHandler(AddressOf ReDrawingTradeLineOrderForUserClickOtherChartProcess))
            Else
                ReDrawingTradeLineOrderForUserClickOtherChartProcess()
            End If
        Catch ex As Exception
            Call AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Restarts the remembered trade-line study on the active template's current form, then draws a
    ''' buy or sell line on this chart. Other line types only restart the study.
    ''' </summary>
    Private Sub ReDrawingTradeLineOrderForUserClickOtherChartProcess()
        Try
            TemplateList.ActiveTemplate.CurrentForm.Form.CreateLineStudy(oCurLineType)
            If oCurLineType = LineStudy.lnTradeLineBuyOrder Then
                wcStockChart1.DrawBuyLine()
            ElseIf oCurLineType = LineStudy.lnTradeLineSellOrder Then
                wcStockChart1.DrawSellLine()
            End If
        Catch ex As Exception
            Call AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Schedules the redraw about 10 ms later on a new timer, so the current click handling
    ''' finishes before the trade line is drawn again.
    ''' </summary>
    Private Sub ReDrawingTradeLineOrderForUserClickOtherChart()
        Try
            Dim tmReDraw As New System.Timers.Timer
            tmReDraw.Interval = 10
            AddHandler tmReDraw.Elapsed, AddressOf tmReDrawingTradeLineOrderForUserClickOtherChart_Elapsed
            tmReDraw.Start()
        Catch ex As Exception
            Call AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
End Class
