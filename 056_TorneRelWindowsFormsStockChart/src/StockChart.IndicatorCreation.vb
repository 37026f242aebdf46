' Builds and calculates technical indicators for the active chart and feeds signal-price values to
' the chart control. CreateIndicator fills in a Technical object step by step: it picks the
' database for the main panel's scale through GetDataIndicatorByScale, attaches overlay record
' sets, source fields, symbol details and per-symbol settings, calls Calculate, then passes the
' object to CreateIndicatorToOCX and raises CreateIndicatorsGraph. While this runs ControlState is
' CreatingIndicator, and it goes back to Idle on every exit. CreateSignalPrice reads the chart's
' indicators and writes the signal-price fields of the first indicator that supports and displays
' one.
Imports TorneRel.Libraries.TechnicalAnalysis

Partial Public Class StockChart
    Inherits System.Windows.Forms.UserControl

#Region "Variable"


#End Region

#Region "Function"

    ''' <summary>
    ''' The command text is looked up by the indicator symbol with a leading dot, so a symbol X is
    ''' looked up as ".X". Any exception goes to AddErrorToLog and stops creation without being
    ''' rethrown.
    ''' </summary>
    Sub CreateIndicator(ObjProp As Technical, Optional ObjIndicator As Indicator = Nothing)
        Dim CmdIsOptional As String = ""
        Dim Cmd As String = ""
        Dim o As Technical = Nothing
        Try
            Cmd = CommandList.GetCommand("." & ObjProp.IndicatorSymbol)
            If ObjProp Is Nothing Then Exit Sub
            CmdIsOptional = CommandList.GetIsOptional("." & ObjProp.IndicatorSymbol)

            ' The Finally block resets this to Idle on every path, including the early Exit Sub
            ' returns for a missing overlay symbol.
            ControlState = mdlGlobal.ControlStates.CreatingIndicator
            Dim I As Integer
            o = ObjProp
            ' The indicator calculates on the same data the first panel shows, whether plain,
            ' percent change or percent change by tick.
            o.Db = GetDataIndicatorByScale(ActiveChart.Panels(0).ScaleType)

            ' For an overlay indicator, each loaded overlay whose ActiveSymbol matches
            ' SymbolOverlay provides the record set at SymbolSourceIndex. It comes from the data
            ' array that matches the panel scale, the same choice GetDataIndicatorByScale makes
            ' for the main symbol. It is stored under the upper-case symbol, replacing an existing
            ' entry or adding a new one.
            If o.Symbol = "SYMBOL" Then
                If ActiveChartOverlay IsNot Nothing AndAlso ActiveChartOverlay.Count > 0 Then
                    For I = 0 To ActiveChartOverlay.Count - 1
                        If ActiveChartOverlay(I).ActiveSymbol = o.SymbolOverlay Then
                            If ActiveChart.Panels(0).ScaleType = Panel.UserScaleType.PChange Then
                                If o.RsOverlay.ContainsKey(o.SymbolOverlay.ToUpper) Then
                                    o.RsOverlay(o.SymbolOverlay.ToUpper) = ActiveChartOverlay(I).DataPChg(o.SymbolSourceIndex).GetRecordSet
                                Else
                                    o.RsOverlay.Add(o.SymbolOverlay.ToUpper, ActiveChartOverlay(I).DataPChg(o.SymbolSourceIndex).GetRecordSet)
                                End If
                            ElseIf ActiveChart.Panels(0).ScaleType = Panel.UserScaleType.PChangeByTic Then
                                If o.RsOverlay.ContainsKey(o.SymbolOverlay.ToUpper) Then
                                    o.RsOverlay(o.SymbolOverlay.ToUpper) = ActiveChartOverlay(I).DataPChgTic(o.SymbolSourceIndex).GetRecordSet
                                Else
                                    o.RsOverlay.Add(o.SymbolOverlay.ToUpper, ActiveChartOverlay(I).DataPChgTic(o.SymbolSourceIndex).GetRecordSet)
                                End If
                            Else
                                If o.RsOverlay.ContainsKey(o.SymbolOverlay.ToUpper) Then
                                    o.RsOverlay(o.SymbolOverlay.ToUpper) = ActiveChartOverlay(I).Data(o.SymbolSourceIndex).GetRecordSet
                                Else
                                    o.RsOverlay.Add(o.SymbolOverlay.ToUpper, ActiveChartOverlay(I).Data(o.SymbolSourceIndex).GetRecordSet)
                                End If
                            End If
                        End If
                    Next
                    ' With no overlay symbol the indicator is not created. Otherwise it takes the
                    ' overlay symbol as its name.
                    If o.SymbolOverlay = "" Then Exit Sub
                    o.Name = o.SymbolOverlay

                Else
                    ' Same rule when no overlays are loaded: an empty overlay symbol ends creation
                    ' here.
                    If o.SymbolOverlay = "" Then Exit Sub
                    o.Name = o.SymbolOverlay

                End If
            End If


            ' Non-user-defined sources are resolved to a chart field for the current scale.
            ' User-defined sources keep their existing CustomFieldSource.
            If Not o.SourceName = "" Then
                If o.Source <> Technical.SourceTypes.UserDefined Then
                    o.CustomFieldSource = ActiveChart.getFieldBySerieName(o.SourceName, ActiveChart.Panels(0).ScaleType)
                End If
                Dim tmp() As String = o.SourceName.Split(".")
                Dim fields As String = ""
                fields = tmp(0).Replace("{", "")
                fields = fields.Replace("}", "")

            End If

            ' The second source is resolved for every source type, unlike the first.
            If Not o.SourceName2 = "" Then
                o.CustomFieldSource2 = ActiveChart.getFieldBySerieName(o.SourceName2, ActiveChart.Panels(0).ScaleType)
            End If

            ' Copies the active chart's symbol type and board-lot settings so the calculation uses
            ' the same units as the chart.
            o.SymbolType = ActiveChart.ActiveSymbolType
            o.BoardLot = ActiveChart.BoardLot
            o.DisplayAsBoardLot = ActiveChart.DisplayAsBoardLot

            ' HasChanged stays True only for the Calculate call below and is cleared right after
            ' it.
            o.HasChanged = True
            o.IsNotNullResult = False
            ' The mode depends on the date of the last record. If that date is not the server
            ' date, or the current time is past the close time, the mode is Forecast. Example: a
            ' last bar on the server date with the time still before close gives Preview; a last
            ' bar from an earlier day gives Forecast.
            If o.SupportSignalPrice Then
                o.EnabledSignalPrice = ChartPermission.EnabledSignalPrice

                Dim tm As DateTime = o.Db.GetRecordSet.GetField("Date").Items(o.Db.GetRecordCount - 1)
                Dim strdate As String = tm.ToString("yyyy-MM-dd")
                If strdate <> ActiveChart.ServerDate OrElse GetDateValueSecondUnit(ActiveChart.CurrentTime) > GetDateValueSecondUnit(ActiveChart.CloseTime) Then
                    o.SignalPriceMode = Technical.SignalPriceModes.Forecast
                Else
                    o.SignalPriceMode = Technical.SignalPriceModes.Preview
                End If

            End If


            ' An indicator with no command is still calculated and passed on, but marked Disabled.
            If Cmd = "" Then
                o.Disabled = True
            End If

            ' News indicators never display null values and switch on the control-wide AllowNewsIR
            ' flag.
            If o.Symbol = "NEWS" Then
                o.DisplayAsNullValue = False
                AllowNewsIR = True
            End If
            o.CalculateMode = Technical.CalculationModes.Normal
            ' An error while copying the EPS value is ignored so that it cannot stop indicator
            ' creation.
            Try
                If o.Symbol = "PE" Then
                    o.ESP_Value = ActiveChart.EPS_Value
                End If


            Catch ex As Exception

            End Try

            Try
                If ActiveChart.ActiveSymbolType = Chart.SymbolTypes.SymbolFund Then

                    ' For fund symbols, only the listed fund-statistic indicators receive the
                    ' chart period as trimmed lower-case text.
                    Select Case o.Symbol.ToString.ToUpper.Trim
                        Case "ALPHA", "BETA", "DCT", "DD", "ER", "INFOR", "KTS", "MXD", "OMG",
                             "PI", "PR", "RSQ", "SD", "SHR", "SKN", "STR", "UCAP", "VAR"
                            o.ChartPeriod = ActiveChart.PeriodType.ToString.ToLower.Trim
                    End Select
                End If
            Catch ex As Exception

            End Try

            Try
                ' When an IC or IEC indicator has no formula yet, it is read from
                ' "<strBIName>.ini" under pathTrdescript or pathBackTest. A missing file leaves
                ' the formula empty. The casts require o to be the matching subtype, and any
                ' failure here is swallowed.
                If o.Symbol = "IC" Then
                    If o.strBIFormular = "" Then
                        Dim exist As Boolean = My.Computer.FileSystem.FileExists(pathTrdescript & "\" & o.strBIName & ".ini")
                        If exist = True Then
                            Dim str_file As String = ""
                            str_file = My.Computer.FileSystem.ReadAllText(pathTrdescript & "\" & o.strBIName & ".ini")
                            o.strBIFormular = str_file
                        End If
                    End If
                    CType(o, TechnicalIC).TS_OUTPUT = TS_OUTPUT
                ElseIf o.Symbol = "IEC" Then
                    If o.strBIFormular = "" Then
                        Dim exist As Boolean = My.Computer.FileSystem.FileExists(pathBackTest & "\" & o.strBIName & ".ini")
                        If exist = True Then
                            Dim str_file As String = ""
                            str_file = My.Computer.FileSystem.ReadAllText(pathBackTest & "\" & o.strBIName & ".ini")
                            o.strBIFormular = str_file
                        End If
                    End If
                    CType(o, TechnicalEC).TS_Backtest = TS_Backtest
                End If
            Catch ex As Exception
            End Try
            Try
                ' When an existing indicator is being rebuilt and its first series lies on panel
                ' 0, its own property object is flagged to be created on the active panel.
                If (Not ObjIndicator Is Nothing) Then
                    If (Not ObjIndicator.Series Is Nothing) AndAlso (ObjIndicator.Series.Count > 0) Then
                        If ObjIndicator.Series.Item(0).Panel.Index = 0 Then
                            CType(ObjIndicator.ObjProperty, Technical).CreateOnActivePanel = True
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try

            ' Calculate runs before the object is handed to the chart control, so the control
            ' receives computed results.
            o.Calculate()
            o.HasChanged = False
            CreateIndicatorToOCX(o, CmdIsOptional, ObjIndicator)


            ' The parameter values are joined with no separator. For values 14 and 3 this gives
            ' "PARAM 0:14PARAM 1:3".
            Dim par As String = ""
            For I = 0 To o.Parameters.Count - 1
                par = par & "PARAM " & I & ":" & o.Parameters.Item(I).Value
            Next
            RaiseEvent CreateIndicatorsGraph(ActiveChart.ActiveSymbol, ActiveChart.PeriodTypeString, o.Symbol, par)

        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & _
                                            System.Reflection.MethodBase.GetCurrentMethod().ToString & _
                                            " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        Finally
            ControlState = mdlGlobal.ControlStates.Idle
        End Try

    End Sub

    Private Sub AppendValueSerie()
    End Sub

    Private Sub AddSerieData()
    End Sub

    ''' <summary>
    ''' Does nothing unless signal prices are permitted. Every shown field is cleared first so that
    ''' values from an earlier call do not linger. The label is then set to "Symbol(p0,p1)", which
    ''' assumes the indicator has at least two parameters. For example, symbol X with parameters 5
    ''' and 10 gives "X(5,10)".
    ''' </summary>
    Private Sub CreateSignalPrice()
        Try
            If ChartPermission.EnabledSignalPrice Then
                Dim I As Integer = 0

                Dim sError As String = ""
                For Each v In ActiveChart.Indicators
                    Dim tech As Technical = CType(v.ObjProperty, Technical)
                    With AxStockChartX1
                        If tech.SupportSignalPrice AndAlso tech.DisplaySignalPrice Then
                            .SetPanelProp("FB_VALUE", 0, False, 0, 0, "")
                            .SetPanelProp("FS_VALUE", 0, False, 0, 0, "")
                            .SetPanelProp("PB_VALUE", 0, False, 0, 0, "")
                            .SetPanelProp("PS_VALUE", 0, False, 0, 0, "")
                            .SetPanelProp("NA_FORECAST", 0, False, 0, 0, "")
                            .SetPanelProp("IND_FORECAST", 0, False, 0, 0, "")
                            .SetPanelProp("IND_FORECAST", 0, False, 0, 0, tech.Symbol & "(" & tech.Parameters.Item(0).Value & "," & tech.Parameters.Item(1).Value & ")")

                            ' A positive last signal price goes into one of four fields: forecast
                            ' or preview, each split into buy or sell. Any flag other than "B"
                            ' counts as sell. A price of zero or below shows NA_FORECAST instead.
                            If tech.LastSignalPrice > 0 Then
                                If tech.NextBuySellFlag = "B" Then
                                    If tech.SignalPriceMode = Technical.SignalPriceModes.Forecast Then

                                        .SetPanelProp("FB_VALUE", 0, False, tech.LastSignalPrice, 0, "")
                                    Else
                                        .SetPanelProp("PB_VALUE", 0, False, tech.LastSignalPrice, 0, "")

                                    End If
                                Else
                                    If tech.SignalPriceMode = Technical.SignalPriceModes.Forecast Then

                                        .SetPanelProp("FS_VALUE", 0, False, tech.LastSignalPrice, 0, "")
                                    Else
                                        .SetPanelProp("PS_VALUE", 0, False, tech.LastSignalPrice, 0, "")

                                    End If
                                End If

                            Else
                                .SetPanelProp("NA_FORECAST", 0, True, 0, 0, "")
                            End If
                            ' Only the first indicator that supports and displays a signal price
                            ' is written.
                            Exit For
                        End If

                    End With
                Next
            End If


        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & _
                           System.Reflection.MethodBase.GetCurrentMethod().ToString & _
                           " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)

        End Try


    End Sub

    ''' <summary>
    ''' Returns the first element of the data array that matches the scale type, with plain Data for
    ''' any other scale. If access fails, the error is logged and Nothing is returned, so callers
    ''' receive no database.
    ''' </summary>
    Public Function GetDataIndicatorByScale(Type As Panel.UserScaleType) As Database
        Dim result As Database = Nothing
        Try
            If Type = Panel.UserScaleType.PChange Then
                result = ActiveChart.DataPChg(0)
            ElseIf Type = Panel.UserScaleType.PChangeByTic Then
                result = ActiveChart.DataPChgTic(0)
            Else
                result = ActiveChart.Data(0)
            End If

        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & _
                                       System.Reflection.MethodBase.GetCurrentMethod().ToString & _
                                       " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
        Return result
    End Function


#End Region

End Class
