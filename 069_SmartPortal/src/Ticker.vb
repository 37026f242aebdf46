' Hosts one ticker control in a portal window and keeps its layout and filters in the template
' parameters held by Controller. NewControl builds the control; assigning Controller then runs
' LoadTemplate for an authorised user, which applies a preset or restores stored values before
' AssignParameter and LoadControl. BackGroundProcess hands the control the shared symbol lists,
' and DataInText screens each incoming message against the active filters before the base ticker
' handler sees it. The properties dialog, opened from the context menu or the Setting button, is
' followed by UpdateTemplate. The methods share wcTickerSET1, Controller's parameter list and the
' _DialogCancelled flag.
Imports TorneRel.Windows.Forms

''' <summary>
''' Every method below works on the one wcTickerSET1 control and on Controller's parameter list,
''' which carries the layout and filters from one load of the template to the next. The control is
''' declared elsewhere as an event source, which is why the handlers near the end can use Handles on
''' it.
''' </summary>
Public Class Ticker
    Inherits SmartPortal.frmMainModule
    ''' <summary>
    ''' Created on first use by DisplayTickerProperties and kept for the life of this window.
    ''' </summary>
    Private frmPT As frmTickerProperties = Nothing

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' AssignParameter compares member names, not values, with permission parameter names via
    ''' ToString, so renaming a member changes the name that gets matched. TFEX_INTEREST_FORMAT is
    ''' read in NewControl through its literal string.
    ''' </summary>
    Public Enum ParameterString
        ''' <summary>
        ''' The numbers 0 to 2 play no part in matching. AssignParameter compares the ToString
        ''' result of each member, which is its name, so only the names have to stay in step with
        ''' the permission data; renumbering the members changes nothing there.
        ''' </summary>
        DISPLAY_BUYSELL = 0
        TFEX_INTEREST_FORMAT = 1
        DISPLAY_BUYSELL_COLOR = 2
    End Enum

    ''' <summary>
    ''' Only the base constructor runs here. The ticker control is built in NewControl, and several
    ''' methods below check wcTickerSET1 for Nothing before touching it.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' This text serves as both the menu caption and the key that the click handler matches on.
    ''' </summary>
    Dim strTempTickerProperties As String = "Ticker Properties"
    ''' <summary>
    ''' One button per window. DisplaySettingButton styles it, attaches tsmenuTickerTool_Click and
    ''' adds it to ListButtons when the form is first shown to an authorised user; until then the
    ''' instance exists but is not placed anywhere.
    ''' </summary>
    Dim ToolButton As New ButtonItem
#End Region

    ''' <summary>
    ''' Builds the ticker control in code, points it at MainConfig.WebService with the user ID as
    ''' KeyAuth, and then applies the symbol lists and the interest-rate format.
    ''' </summary>
    Overrides Sub NewControl()
        ' An exception outside the two inner Try blocks ends the whole setup at that point, so the
        ' steps after it, such as assigning RefControl, AddContextMenu and UseQueue, are skipped
        ' and the failure is only written to the log.
        Try
            With Me
                ' A fresh control is created on every call and replaces whatever wcTickerSET1
                ' referred to before; every setting below goes onto this new instance, and the
                ' event handlers at the end of the class are bound to it through the Handles
                ' clauses.
                .wcTickerSET1 = New TorneRel.Windows.Forms.Tickers.wcTickers

                '
                'wcTicker1
                '
                Me.wcTickerSET1.Name = "wcTicker1"
                ' The authentication key and the service address both come from the global
                ' MainConfig and are set before AddControl, ahead of the symbol lists and number
                ' format applied further down.
                wcTickerSET1.KeyAuth = MainConfig.UserID
                wcTickerSET1.URL = MainConfig.WebService
                Me.wcTickerSET1.Dock = System.Windows.Forms.DockStyle.Fill
                ' The control shares the form's own context menu object, so the separator and the
                ' Ticker Properties item that AddContextMenu adds to ContextMenuStrip1 also appear
                ' when the user right-clicks inside the ticker.
                Me.wcTickerSET1.ContextMenuStrip = Me.ContextMenuStrip1

                .AddControl(Me.wcTickerSET1)
                ' Each lookup has its own Catch, so a failed load leaves the control without
                ' that list but the rest of the setup still runs.
                Try
                    ' GetTFEXInterestRateSymbol is called first so that ListOfTFEXInterest is read
                    ' only after it returns. If that call throws, the assignment on the next line
                    ' is skipped, the control gets no interest list from this pass, and the
                    ' failure is logged.
                    GetTFEXInterestRateSymbol()
                    Me.wcTickerSET1.ListOfTFEXInterest = ListOfTFEXInterest
                Catch ex As Exception
                    ' Log entries have the form "<declaring type>, <method> : <message>, <line>".
                    ' The same pattern is used by every logging Catch in this class, and because
                    ' GetCurrentMethod is evaluated inside the method, each entry names the method
                    ' whose Catch wrote it.
                    AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                End Try
                Try
                    ' A failure in this lookup is swallowed without any log entry, unlike the
                    ' interest-rate lookup above, and setup carries on with the permission check
                    ' below.
                    GetSupportSymbolPrefixSector()
                Catch ex As Exception
                End Try
                ' The interest-rate format is set only when the user holds this permission;
                ' otherwise the control keeps its own format.
                If dictPermission.ContainsKey(FeatureType.DigitInerestRateFuture) Then
                    ' GetValuePermission is called twice with the same key: once here, so the
                    ' emptiness test is made on the raw stored value, and once on the next line,
                    ' where the value is passed through Decode before use.
                    If Not GetValuePermission(FeatureType.DigitInerestRateFuture, "TFEX_INTEREST_FORMAT") = "" Then

                        ' The decoded text becomes the control's number format for interest-rate
                        ' futures and is used exactly as Decode returns it.
                        wcTickerSET1.strTfexInterestFormat = Decode(GetValuePermission(FeatureType.DigitInerestRateFuture, "TFEX_INTEREST_FORMAT"))
                    Else
                        ' This is the fallback when the permission has no value: four decimals
                        ' with thousands separators, so 1234.5 shows as "1,234.5000".
                        wcTickerSET1.strTfexInterestFormat = "#,##0.0000"
                    End If
                End If

                ' RefControl is pointed at the control only after it has been configured and added
                ' to the form, and AddContextMenu then extends the shared menu that was assigned
                ' to the control above.
                RefControl = .wcTickerSET1
                AddContextMenu()
                UseQueue(1, False)
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    Public Overrides Property Controller() As ModuleController
        Get
            ' The getter adds nothing to the base property; only the setter carries extra
            ' behaviour.
            Return MyBase.Controller
        End Get
        Set(ByVal Value As ModuleController)
            ' The base controller is stored first, so LoadTemplate reads the parameters, caption
            ' and feature type of the controller just assigned rather than those of the previous
            ' one.
            MyBase.Controller = Value
            ' Assigning a controller loads the template straight away, but only for an authorised
            ' user; otherwise no layout or filter is applied here.
            If Authorize Then
                LoadTemplate()
            End If

        End Set
    End Property

    ''' <summary>
    ''' Pushes the module-wide symbol lists into the control, reapplies the ExcludeDW setting and
    ''' refreshes the caption. Calling it again after those lists are rebuilt brings the control,
    ''' and a properties dialog that has already been created, up to date with them.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        Try
            ' Inside this With block some lines use the leading dot and others name wcTickerSET1
            ' directly; both forms refer to the same control, and if it is Nothing the first
            ' assignment throws and the Catch logs it.
            With wcTickerSET1
                ' Hands the control the symbol lists that its market, index and instrument filters
                ' match against.
                .oClsTicker.oListMaiSymbol = arrListMaiSymbol
                .oClsTicker.oListSet50Symbol = arrListSet50Symbol
                .oClsTicker.oListSet100Symbol = arrListSet100Symbol
                .oClsTicker.oListTfexFutureSymbol = arrListTfexFutureSymbol
                .oClsTicker.oListTfexOptionSymbol = arrListTfexOptionSymbol
                ' WarrantSymbols is set on the control itself, while the other lists in this block
                ' go to its oClsTicker object.
                .WarrantSymbols = arrListWarrantSymbol
                .oClsTicker.oListSetHDSymbol = strListSETHD
                .oClsTicker.oListsSET = strListsSET
                .oClsTicker.oListSETCLMV = strListSETCLMV
                .oClsTicker.oListSETTHSI = strListSETTHSI
                .oClsTicker.oListSET50FF = strListSET50FF
                .oClsTicker.oListSET100FF = strListSET100FF
                .oClsTicker.oListSETWB = strListSETWB
                .oClsTicker.oListDR = arrListOfSymbolDR
                .oClsTicker.oListETF = arrListOfSymbolETF
                .oClsTicker.oListLIETF = arrListOfSymbolLIETF
                ' Only exactly "N" clears ExcludeDW; any other value, including an empty one, sets
                ' it.
                If MainGeneral.ExcludeDW = "N" Then
                    wcTickerSET1.ExcludeDW = False
                Else
                    wcTickerSET1.ExcludeDW = True
                End If

                ' The caption is refreshed here because the ExcludeDW suffix may have changed.
                SetFilterName()


                ' The properties dialog exists only after it has been opened once; until then
                ' there is nothing to refresh.
                If frmPT IsNot Nothing Then
                    frmPT.InitializeSymbolBgWorker()
                End If
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Collects gold futures from dicTFEXALL. InstrumentID must contain "GF" and UnderLying must
    ''' contain "GOLD", both compared case-insensitively. Each entry uses the symbol as both key and
    ''' value.
    ''' </summary>
    Private Sub InitialGoldFutureSymbol()
        Try
            ' The dictionary is created once and never cleared, so later calls only add symbols;
            ' the ContainsKey check skips duplicates.
            If wcTickerSET1.dictGoldFuture Is Nothing Then
                ' The dictionary lives on the control and is created only when missing, so gold
                ' symbols gathered on earlier LoadTemplate calls stay in it alongside those found
                ' now.
                wcTickerSET1.dictGoldFuture = New Dictionary(Of String, String)
            End If
            ' If dicTFEXALL is Nothing, reading its Values throws before the loop starts, and the
            ' Catch logs it with no symbols added on this call.
            For Each CLS As clsSymbolTFEX In dicTFEXALL.Values
                ' InStr returns the 1-based position of the match, or 0 when the text is absent,
                ' so "> 0" means "GF" occurs anywhere in the ID. For example an InstrumentID of
                ' "xgf1" matches at position 2 under the text comparison.
                If InStr(CLS.InstrumentID, "GF", CompareMethod.Text) > 0 Then

                    ' Both tests must pass: an instrument whose ID contains "GF" but whose
                    ' underlying is "SILVER" is skipped.
                    If InStr(CLS.UnderLying, "GOLD", CompareMethod.Text) > 0 Then
                        If wcTickerSET1.dictGoldFuture.ContainsKey(CLS.Symbol) = False Then
                            ' Key and value are the same symbol, so only the keys carry
                            ' information and the dictionary behaves as a set of gold future
                            ' symbols.
                            wcTickerSET1.dictGoldFuture.Add(CLS.Symbol, CLS.Symbol)
                        End If

                    End If


                End If

            Next
        Catch ex As Exception
            ' A failure part-way through keeps the symbols already added.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Lists of eight or fewer entries are rebuilt with a "False" inserted after the fourth entry
    ''' and every entry trimmed. Longer lists come back only trimmed, so a nine-entry list is never
    ''' widened twice. For example, "True;True;True;True;True;True;False;False" becomes
    ''' "True;True;True;True;False;True;True;False;False". Nothing comes back as Nothing, an empty
    ''' string comes back empty, and a list of fewer than four entries is only trimmed.
    ''' </summary>
    Private Function ReAddColumns(ByVal strRet As String) As String
        If strRet Is Nothing = False Then
            strRet = strRet.Trim()
            ' Split with a limit of -1 returns every piece. An empty string yields one empty
            ' piece, so the loop below runs once, builds ";", and the Substring then cuts that
            ' back to an empty string.
            Dim arrS() As String = Split(strRet, ";", -1, CompareMethod.Text)

            If arrS Is Nothing = False Then
                ' Worked cases: five entries "a;b;c;d;e" become "a;b;c;d;False;e", and exactly
                ' four entries "a;b;c;d" gain a trailing entry, giving "a;b;c;d;False".
                If arrS.Length <= 8 Then
                    strRet = ""
                    ' Each entry is trimmed on its own, so " True ; False" becomes "True;False";
                    ' with only two entries the index 3 is never reached and nothing is inserted.
                    For i As Integer = 0 To UBound(arrS)
                        strRet &= arrS(i).Trim & ";"
                        ' The insert goes after index 3, so the new entry is fifth and every entry
                        ' from the old fifth onward moves one place right.
                        If (i = 3) Then
                            strRet &= "False;"
                        End If
                    Next
                    ' Drops the trailing separator the loop leaves behind.
                    strRet = strRet.Substring(0, strRet.Length - 1)
                End If

            End If

        End If
        ' Lists longer than eight entries reach this line with only the outer Trim applied, so
        ' spaces around inner entries stay: "a; b;c;d;e;f;g;h;i" keeps " b" as its second entry.
        Return strRet
    End Function

    ''' <summary>
    ''' Applies layout and filters in one of three ways: built-in presets, a rows/columns dialog for
    ''' a new user module, or the stored parameters of a saved template. Gold futures, the
    ''' Board/Portfolio link, permissions and the caption are then handled the same way on every
    ''' path.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            ' The resource strings are parsed with CInt and CSng where they are used, so a
            ' resource that is not numeric throws, the Catch at the end logs it, and the rest of
            ' the load, including LoadControl and the caption update, is skipped.
            Dim lsRowsDefault, lsRowsMin, lsRowsMax, lsRowsExpandDefault, lsRowsExpandMin, lsRowsExpandMax As String
            Dim lsColDefault, lsColMin, lsColMax As String
            lsRowsDefault = My.Resources.resStrRowsColumn.TEXT_TICKER_DEFAULT_ROW
            lsRowsMin = My.Resources.resStrRowsColumn.TEXT_TICKER_MIN_ROW
            lsRowsMax = My.Resources.resStrRowsColumn.TEXT_TICKER_MAX_ROW
            lsRowsExpandDefault = My.Resources.resStrRowsColumn.TEXT_TICKER_EXPAND_DEFAULT_ROW
            lsRowsExpandMin = My.Resources.resStrRowsColumn.TEXT_TICKER_EXPAND_MIN_ROW
            lsRowsExpandMax = My.Resources.resStrRowsColumn.TEXT_TICKER_EXPAND_MAX_ROW
            lsColDefault = My.Resources.resStrRowsColumn.TEXT_TICKER_EXPAND_DEFAULT_COL
            lsColMin = My.Resources.resStrRowsColumn.TEXT_TICKER_EXPAND_MIN_COL
            lsColMax = My.Resources.resStrRowsColumn.TEXT_TICKER_EXPAND_MAX_COL


            ' Gold futures and the derivative warrant list are set up on every load, before any
            ' branch, so presets, dialog-driven new templates and restored templates all start
            ' with them.
            InitialGoldFutureSymbol()
            wcTickerSET1.DerivativeWarrantSymbols = arrListCoverWarrantSymbol

            ' An empty TEXT_ROWS marks a template that was never saved. Once it holds any value,
            ' the final Else branch restores every setting from the stored parameters instead of
            ' applying presets.
            If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_ROWS) = "" Then
                ' Built-in modules take their preset from InitialValue without asking the user.
                ' Other modules open the rows/columns dialog in the Else branch.
                If Controller.Builtin = True Then

                    ' Built-in modules take the default row count from resources and a single
                    ' column without showing the rows/columns dialog.
                    Controller.Parameters.Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_ROWS, lsRowsDefault))
                    Controller.Parameters.Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_COLUMN, "1"))

                    ' ColumnExpand is fixed at 1 for every built-in preset; only the two expand
                    ' feature types later take a column count from the dialog.
                    wcTickerSET1.ColumnExpand = 1
                    wcTickerSET1.Rows = CSng(lsRowsDefault)


                    ' The recognised presets are "", "Warrant", "Portfolio", "Options" and
                    ' "Future". Any other value leaves the filters at the control's current
                    ' values, and those values are still saved further down.
                    If Controller.InitialValue = "" Then
                        ' The default preset turns on SET, warrants, foreign, mai and derivative
                        ' warrants along with all three price directions, and leaves the index
                        ' lists, DR, ETF, LIETF, industry and both TFEX filters off.
                        wcTickerSET1.FilterType = TorneRel.Windows.Forms.Tickers.FilType.Filter
                        wcTickerSET1.FilterSymbol = ""
                        wcTickerSET1.FilterSet = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                        wcTickerSET1.FilterWarrant = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                        wcTickerSET1.FilterForeign = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                        wcTickerSET1.FilterUp = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                        wcTickerSET1.FilterNoChg = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                        wcTickerSET1.FilterDown = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                        wcTickerSET1.FilterSet50 = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterDR = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterETF = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterLIETF = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterDerivativeWarrant = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                        wcTickerSET1.FilterSETHD = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FiltersSET = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSETCLMV = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSETTHSI = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSet50 = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSet100 = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSETWB = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSet100 = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterMai = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                        wcTickerSET1.FilterTfexFuture = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterTfexOption = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterIndustry = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.BuySellStyle = TorneRel.Windows.Forms.Tickers.BSStyle.Text
                        ' This eight-entry preset becomes nine entries with the fifth column
                        ' hidden. The TFEX presets below differ only in having True as the last
                        ' entry.
                        wcTickerSET1.VisibleCol = ReAddColumns("True;True;True;True;True;True;False;False")
                        ' Every preset sets ModeDisplay to Expand, including the single-column
                        ' ones; the single or expanded layout is chosen after the branches through
                        ' TickerType.
                        wcTickerSET1.ModeDisplay = TorneRel.Windows.Forms.Tickers.TickerStyle.Expand

                    ElseIf Controller.InitialValue = "Warrant" Then
                        ' The Warrant preset differs from the default only by turning SET, foreign
                        ' and mai off, which leaves warrants and derivative warrants as the only
                        ' equity groups shown.
                        wcTickerSET1.FilterType = TorneRel.Windows.Forms.Tickers.FilType.Filter
                        wcTickerSET1.FilterSymbol = ""
                        wcTickerSET1.FilterSet = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterWarrant = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                        wcTickerSET1.FilterForeign = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterUp = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                        wcTickerSET1.FilterNoChg = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                        wcTickerSET1.FilterDown = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                        wcTickerSET1.FilterSet50 = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterDR = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterETF = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterLIETF = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterDerivativeWarrant = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                        wcTickerSET1.FilterSETHD = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FiltersSET = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSETCLMV = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSETTHSI = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSet50 = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSet100 = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSETWB = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSet100 = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterMai = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterTfexFuture = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterTfexOption = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterIndustry = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.BuySellStyle = TorneRel.Windows.Forms.Tickers.BSStyle.Text
                        wcTickerSET1.VisibleCol = ReAddColumns("True;True;True;True;True;True;False;False")
                        wcTickerSET1.ModeDisplay = TorneRel.Windows.Forms.Tickers.TickerStyle.Expand

                    ElseIf Controller.InitialValue = "Portfolio" Then
                        ' Portfolio mode gets its symbol list only when one of Link1 to Link4 is
                        ' set, which is checked after the branches.
                        wcTickerSET1.FilterType = TorneRel.Windows.Forms.Tickers.FilType.Portfolio
                        ' FilterSymbol is emptied in every preset, so a new ticker starts with no
                        ' symbol filter text whatever the control held before.
                        wcTickerSET1.FilterSymbol = ""
                        wcTickerSET1.FilterSet = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterWarrant = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterForeign = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterUp = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                        wcTickerSET1.FilterNoChg = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                        wcTickerSET1.FilterDown = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                        wcTickerSET1.FilterSet50 = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterDerivativeWarrant = TorneRel.Windows.Forms.Tickers.YesNo.No


                        wcTickerSET1.FilterDR = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterETF = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterLIETF = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSETHD = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FiltersSET = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSETCLMV = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSETTHSI = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSet50 = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSet100 = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSETWB = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSet100 = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterMai = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterTfexFuture = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterTfexOption = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterIndustry = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.BuySellStyle = TorneRel.Windows.Forms.Tickers.BSStyle.Text
                        wcTickerSET1.VisibleCol = ReAddColumns("True;True;True;True;True;True;False;False")
                        wcTickerSET1.ModeDisplay = TorneRel.Windows.Forms.Tickers.TickerStyle.Expand

                    ElseIf Controller.InitialValue = "Options" Then
                        ' The Options preset switches off every equity filter and leaves
                        ' FilterTfexOption as the only market filter on, with the three price
                        ' directions still enabled.
                        wcTickerSET1.FilterType = TorneRel.Windows.Forms.Tickers.FilType.Filter
                        wcTickerSET1.FilterSymbol = ""
                        wcTickerSET1.FilterSet = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterWarrant = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterForeign = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterUp = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                        wcTickerSET1.FilterNoChg = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                        wcTickerSET1.FilterDown = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                        wcTickerSET1.FilterSet50 = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterDerivativeWarrant = TorneRel.Windows.Forms.Tickers.YesNo.No

                        wcTickerSET1.FilterDR = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterETF = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterLIETF = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSETHD = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FiltersSET = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSETCLMV = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSETTHSI = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSet50 = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSet100 = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSETWB = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSet100 = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterMai = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterTfexFuture = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterTfexOption = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                        wcTickerSET1.FilterIndustry = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.BuySellStyle = TorneRel.Windows.Forms.Tickers.BSStyle.Text
                        wcTickerSET1.VisibleCol = ReAddColumns("True;True;True;True;True;True;False;True")
                        wcTickerSET1.ModeDisplay = TorneRel.Windows.Forms.Tickers.TickerStyle.Expand

                    ElseIf Controller.InitialValue = "Future" Then
                        ' The Future preset turns on TFEX futures and TFEX options together, not
                        ' futures alone.
                        wcTickerSET1.FilterType = TorneRel.Windows.Forms.Tickers.FilType.Filter
                        wcTickerSET1.FilterSymbol = ""
                        wcTickerSET1.FilterSet = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterWarrant = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterForeign = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterUp = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                        wcTickerSET1.FilterNoChg = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                        wcTickerSET1.FilterDown = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                        wcTickerSET1.FilterSet50 = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterDerivativeWarrant = TorneRel.Windows.Forms.Tickers.YesNo.No

                        wcTickerSET1.FilterDR = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterETF = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterLIETF = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSETHD = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FiltersSET = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSETCLMV = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSETTHSI = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSet50 = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSet100 = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSETWB = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterSet100 = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterMai = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.FilterTfexFuture = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                        wcTickerSET1.FilterTfexOption = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                        wcTickerSET1.FilterIndustry = TorneRel.Windows.Forms.Tickers.YesNo.No
                        wcTickerSET1.BuySellStyle = TorneRel.Windows.Forms.Tickers.BSStyle.Text
                        wcTickerSET1.VisibleCol = ReAddColumns("True;True;True;True;True;True;False;True")
                        wcTickerSET1.ModeDisplay = TorneRel.Windows.Forms.Tickers.TickerStyle.Expand

                    End If


                Else
                    ' Each feature type applies its own preset once the dialog closes. A cancelled
                    ' dialog leaves both the control and the parameters untouched.
                    If Controller.FeatureTypeId = FeatureType.TickerNormal Then


                        ' The result is read from _DialogCancelled and SetRows straight after this
                        ' call.
                        SetMatrixCollection(My.Resources.resStrRowsColumn.TEXT_TICKER, Controller.Caption, CInt(lsRowsDefault), CInt(lsRowsMin), CInt(lsRowsMax))
                        If _DialogCancelled = False Then
                            wcTickerSET1.ColumnExpand = 1
                            ' SetRows is the row count chosen in the dialog; ColumnExpand stays at
                            ' 1 because this is a single-column type.
                            wcTickerSET1.Rows = SetRows
                            wcTickerSET1.ModeDisplay = TorneRel.Windows.Forms.Tickers.TickerStyle.Expand

                            wcTickerSET1.VisibleCol = ReAddColumns("True;True;True;True;True;True;False;False")

                            wcTickerSET1.FilterType = TorneRel.Windows.Forms.Tickers.FilType.Filter
                            wcTickerSET1.FilterSymbol = ""
                            ' Unlike the built-in default preset, a new normal ticker also turns
                            ' on DR, ETF and LIETF.
                            wcTickerSET1.FilterSet = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterWarrant = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterForeign = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterUp = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterNoChg = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterDown = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterSet50 = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSet100 = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterDR = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterETF = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterLIETF = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterDerivativeWarrant = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterSETHD = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FiltersSET = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSETCLMV = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSETTHSI = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSet50 = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSet100 = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSETWB = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterMai = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterTfexFuture = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterTfexOption = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterIndustry = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.BuySellStyle = TorneRel.Windows.Forms.Tickers.BSStyle.Text
                            ' Saving TEXT_ROWS here is what sends the next load of this template
                            ' down the restore branch.
                            Controller.Parameters.Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_ROWS, CStr(wcTickerSET1.Rows)))
                            ' TEXT_COLUMN is fixed at "1" here, matching the ColumnExpand value
                            ' set above.
                            Controller.Parameters.Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_COLUMN, "1"))

                        End If
                    ElseIf Controller.FeatureTypeId = FeatureType.TickerBigLotBSSet Then
                        SetMatrixCollection(My.Resources.resStrRowsColumn.TEXT_TICKER, Controller.Caption, CInt(lsRowsDefault), CInt(lsRowsMin), CInt(lsRowsMax))
                        If _DialogCancelled = False Then
                            wcTickerSET1.ColumnExpand = 1
                            wcTickerSET1.Rows = SetRows
                            wcTickerSET1.ModeDisplay = TorneRel.Windows.Forms.Tickers.TickerStyle.Expand

                            ' This list already has nine entries, so ReAddColumns only trims it.
                            ' Unlike the eight-entry presets, the fifth column stays True here.
                            wcTickerSET1.VisibleCol = ReAddColumns("True;True;True;True;True;True;True;False;False")

                            wcTickerSET1.FilterType = TorneRel.Windows.Forms.Tickers.FilType.Filter
                            wcTickerSET1.FilterSymbol = ""
                            ' These equity filters match the new normal ticker preset; what sets
                            ' the big-lot type apart is the nine-entry column list and the value
                            ' filters assigned further down, plus SET50FF and SET100FF being
                            ' switched off explicitly.
                            wcTickerSET1.FilterSet = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterWarrant = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterForeign = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterUp = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterNoChg = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterDown = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterSet50 = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSet100 = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterDerivativeWarrant = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterSETHD = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FiltersSET = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSETCLMV = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSETWB = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSETTHSI = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSET50FF = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSET100FF = TorneRel.Windows.Forms.Tickers.YesNo.No

                            wcTickerSET1.FilterMai = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterTfexFuture = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterTfexOption = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterIndustry = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.BuySellStyle = TorneRel.Windows.Forms.Tickers.BSStyle.Text
                            wcTickerSET1.FilterDR = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterETF = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterLIETF = TorneRel.Windows.Forms.Tickers.YesNo.Yes

                            ' These are the big-lot defaults: the value filter is on for both
                            ' sides at ">= 1000000", and the volume filter is off. They go through
                            ' the same normalisation as the restore path, so a new template and a
                            ' reloaded one end up in the same shape. After normalisation the
                            ' volume flags are "false" with condition ">" and an empty number, and
                            ' the value flags are "true" with ">=" and "1000000".
                            Dim lsSVol As String = ""
                            Dim lsBVol As String = ""
                            Dim lsSVal As String = "true"
                            Dim lsBVal As String = "true"
                            Dim lsSVolCon As String = ""
                            Dim lsBVolCon As String = ""
                            Dim lsSValCon As String = ">="
                            Dim lsBValCon As String = ">="
                            Dim lsSVolNum As String = ""
                            Dim lsBVolNum As String = ""
                            Dim lsSValNum As String = "1000000"
                            Dim lsBValNum As String = "1000000"

                            If lsBVol Is Nothing Then lsBVol = ""
                            lsBVol = lsBVol.Trim
                            If lsBVol = "" Then
                                lsBVol = "false"
                            End If

                            If lsSVol Is Nothing Then lsSVol = ""
                            lsSVol = lsSVol.Trim
                            If lsSVol = "" Then
                                lsSVol = "false"
                            End If

                            If lsSVal Is Nothing Then lsSVal = ""
                            lsSVal = lsSVal.Trim
                            If lsSVal = "" Then
                                lsSVal = "false"
                            End If
                            If lsBVal Is Nothing Then lsBVal = ""
                            lsBVal = lsBVal.Trim
                            If lsBVal = "" Then
                                lsBVal = "false"
                            End If

                            If lsBVolCon Is Nothing Then lsBVolCon = ""
                            lsBVolCon = lsBVolCon.Trim
                            If lsBVolCon = "" Then lsBVolCon = ">"
                            If lsSVolCon Is Nothing Then lsSVolCon = ""
                            lsSVolCon = lsSVolCon.Trim
                            If lsSVolCon = "" Then lsSVolCon = ">"
                            If lsBValCon Is Nothing Then lsBValCon = ""
                            lsBValCon = lsBValCon.Trim
                            If lsBValCon = "" Then lsBValCon = ">"
                            If lsSValCon Is Nothing Then lsSValCon = ""
                            lsSValCon = lsSValCon.Trim
                            If lsSValCon = "" Then lsSValCon = ">"

                            If lsBVolNum Is Nothing Then lsBVolNum = ""
                            lsBVolNum = lsBVolNum.Trim
                            If lsSVolNum Is Nothing Then lsSVolNum = ""
                            lsSVolNum = lsSVolNum.Trim
                            If lsBValNum Is Nothing Then lsBValNum = ""
                            lsBValNum = lsBValNum.Trim
                            If lsSValNum Is Nothing Then lsSValNum = ""
                            lsSValNum = lsSValNum.Trim

                            ' CBool reads "true" and "false" without regard to case, so the
                            ' lowercase literals give True for both value flags and False for both
                            ' volume flags.
                            wcTickerSET1.FilterBuyVol = CBool(lsBVol)
                            wcTickerSET1.FilterSellVol = CBool(lsSVol)
                            wcTickerSET1.FilterBuyVal = CBool(lsBVal)
                            wcTickerSET1.FilterSellVal = CBool(lsSVal)
                            wcTickerSET1.FilterBuyVolCondition = lsBVolCon
                            wcTickerSET1.FilterSellVolCondition = lsSVolCon
                            wcTickerSET1.FilterBuyValCondition = lsBValCon
                            wcTickerSET1.FilterSellValCondition = lsSValCon
                            ' The numbers are stored on the control as text; the volume numbers
                            ' stay empty because both volume filters are off.
                            wcTickerSET1.FilterBuyVolNumber = lsBVolNum
                            wcTickerSET1.FilterSellVolNumber = lsSVolNum
                            wcTickerSET1.FilterBuyValNumber = lsBValNum
                            wcTickerSET1.FilterSellValNumber = lsSValNum
                            Controller.Parameters.Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_ROWS, CStr(wcTickerSET1.Rows)))
                            Controller.Parameters.Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_COLUMN, "1"))

                        End If

                    ElseIf Controller.FeatureTypeId = FeatureType.TickerBigLotBSTfex Then
                        SetMatrixCollection(My.Resources.resStrRowsColumn.TEXT_TICKER, Controller.Caption, CInt(lsRowsDefault), CInt(lsRowsMin), CInt(lsRowsMax))
                        If _DialogCancelled = False Then
                            wcTickerSET1.ColumnExpand = 1
                            wcTickerSET1.Rows = SetRows
                            wcTickerSET1.ModeDisplay = TorneRel.Windows.Forms.Tickers.TickerStyle.Expand
                            ' The TFEX big-lot type keeps only TFEX futures and options among the
                            ' market filters, while its value filters below are identical to the
                            ' SET big-lot type.
                            wcTickerSET1.FilterType = TorneRel.Windows.Forms.Tickers.FilType.Filter
                            wcTickerSET1.FilterSymbol = ""
                            wcTickerSET1.FilterSet = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterWarrant = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterForeign = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterUp = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterNoChg = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterDown = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterSet50 = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSet100 = TorneRel.Windows.Forms.Tickers.YesNo.No

                            wcTickerSET1.FilterDerivativeWarrant = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSETHD = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FiltersSET = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSETCLMV = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSETTHSI = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSET50FF = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSET100FF = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSETWB = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterMai = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterTfexFuture = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterTfexOption = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterIndustry = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.BuySellStyle = TorneRel.Windows.Forms.Tickers.BSStyle.Text

                            ' This is a nine-entry list, so it passes through unchanged. The fifth
                            ' column stays visible, and the last entry is True as in the other
                            ' TFEX presets.
                            wcTickerSET1.VisibleCol = ReAddColumns("True;True;True;True;True;True;True;False;True")

                            wcTickerSET1.FilterDR = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterETF = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterLIETF = TorneRel.Windows.Forms.Tickers.YesNo.No

                            ' These are the same big-lot defaults as in the SET branch: value at
                            ' ">= 1000000" on both sides, and volume off.
                            Dim lsSVol As String = ""
                            Dim lsBVol As String = ""
                            Dim lsSVal As String = "true"
                            Dim lsBVal As String = "true"
                            Dim lsSVolCon As String = ""
                            Dim lsBVolCon As String = ""
                            Dim lsSValCon As String = ">="
                            Dim lsBValCon As String = ">="
                            Dim lsSVolNum As String = ""
                            Dim lsBVolNum As String = ""
                            Dim lsSValNum As String = "1000000"
                            Dim lsBValNum As String = "1000000"


                            If lsBVol Is Nothing Then lsBVol = ""
                            lsBVol = lsBVol.Trim
                            If lsBVol = "" Then
                                lsBVol = "false"
                            End If

                            If lsSVol Is Nothing Then lsSVol = ""
                            lsSVol = lsSVol.Trim
                            If lsSVol = "" Then
                                lsSVol = "false"
                            End If

                            If lsSVal Is Nothing Then lsSVal = ""
                            lsSVal = lsSVal.Trim
                            If lsSVal = "" Then
                                lsSVal = "false"
                            End If
                            If lsBVal Is Nothing Then lsBVal = ""
                            lsBVal = lsBVal.Trim
                            If lsBVal = "" Then
                                lsBVal = "false"
                            End If

                            If lsBVolCon Is Nothing Then lsBVolCon = ""
                            lsBVolCon = lsBVolCon.Trim
                            If lsBVolCon = "" Then lsBVolCon = ">"
                            If lsSVolCon Is Nothing Then lsSVolCon = ""
                            lsSVolCon = lsSVolCon.Trim
                            If lsSVolCon = "" Then lsSVolCon = ">"
                            If lsBValCon Is Nothing Then lsBValCon = ""
                            lsBValCon = lsBValCon.Trim
                            If lsBValCon = "" Then lsBValCon = ">"
                            If lsSValCon Is Nothing Then lsSValCon = ""
                            lsSValCon = lsSValCon.Trim
                            If lsSValCon = "" Then lsSValCon = ">"

                            If lsBVolNum Is Nothing Then lsBVolNum = ""
                            lsBVolNum = lsBVolNum.Trim
                            If lsSVolNum Is Nothing Then lsSVolNum = ""
                            lsSVolNum = lsSVolNum.Trim
                            If lsBValNum Is Nothing Then lsBValNum = ""
                            lsBValNum = lsBValNum.Trim
                            If lsSValNum Is Nothing Then lsSValNum = ""
                            lsSValNum = lsSValNum.Trim

                            wcTickerSET1.FilterBuyVol = CBool(lsBVol)
                            wcTickerSET1.FilterSellVol = CBool(lsSVol)
                            wcTickerSET1.FilterBuyVal = CBool(lsBVal)
                            wcTickerSET1.FilterSellVal = CBool(lsSVal)
                            wcTickerSET1.FilterBuyVolCondition = lsBVolCon
                            wcTickerSET1.FilterSellVolCondition = lsSVolCon
                            wcTickerSET1.FilterBuyValCondition = lsBValCon
                            wcTickerSET1.FilterSellValCondition = lsSValCon
                            wcTickerSET1.FilterBuyVolNumber = lsBVolNum
                            wcTickerSET1.FilterSellVolNumber = lsSVolNum
                            wcTickerSET1.FilterBuyValNumber = lsBValNum
                            wcTickerSET1.FilterSellValNumber = lsSValNum
                            Controller.Parameters.Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_ROWS, CStr(wcTickerSET1.Rows)))
                            Controller.Parameters.Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_COLUMN, "1"))

                        End If

                    ElseIf Controller.FeatureTypeId = FeatureType.TickerExpand Then

                        ' Expand tickers also ask for a column count, bounded by the expand column
                        ' resources.
                        SetMatrixCollection(My.Resources.resStrRowsColumn.TEXT_TICKER_EXPAND, Controller.Caption, CInt(lsRowsExpandDefault), CInt(lsRowsExpandMin), CInt(lsRowsExpandMax), CInt(lsColDefault), CInt(lsColMin), CInt(lsColMax))
                        If _DialogCancelled = False Then

                            ' Only the expand types take the column count from the dialog; the
                            ' other types fix ColumnExpand at 1.
                            wcTickerSET1.ColumnExpand = SetColumns
                            ' With SetColumns taken from the dialog, the control's grid is SetRows
                            ' by SetColumns for this expand type.
                            wcTickerSET1.Rows = SetRows
                            wcTickerSET1.ModeDisplay = TorneRel.Windows.Forms.Tickers.TickerStyle.Expand
                            wcTickerSET1.FilterType = TorneRel.Windows.Forms.Tickers.FilType.Filter
                            wcTickerSET1.FilterSymbol = ""
                            ' The filters set here are the same as for a new normal ticker, with
                            ' SET50FF and SET100FF also switched off explicitly.
                            wcTickerSET1.FilterSet = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterWarrant = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterForeign = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterUp = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterNoChg = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterDown = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterSet50 = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSet100 = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterDerivativeWarrant = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterDR = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterETF = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterLIETF = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterSETHD = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FiltersSET = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSETCLMV = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSETTHSI = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSETWB = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSET50FF = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSET100FF = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterMai = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterTfexFuture = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterTfexOption = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterIndustry = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.BuySellStyle = TorneRel.Windows.Forms.Tickers.BSStyle.Text

                            wcTickerSET1.VisibleCol = ReAddColumns("True;True;True;True;True;True;False;False")
                            Controller.Parameters.Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_ROWS, CStr(wcTickerSET1.Rows)))
                            ' The column count chosen in the dialog is saved as text, for example
                            ' "3" when three columns were picked, whereas the single-column types
                            ' save "1".
                            Controller.Parameters.Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_COLUMN, CStr(wcTickerSET1.ColumnExpand)))

                        End If
                    ElseIf Controller.FeatureTypeId = FeatureType.TickerTFEX Then

                        SetMatrixCollection(My.Resources.resStrRowsColumn.TEXT_TICKER, Controller.Caption, CInt(lsRowsDefault), CInt(lsRowsMin), CInt(lsRowsMax))


                        If _DialogCancelled = False Then

                            ' A new single-column TFEX ticker turns every equity filter off and
                            ' TFEX futures and options on.
                            wcTickerSET1.ColumnExpand = 1
                            wcTickerSET1.Rows = SetRows
                            wcTickerSET1.ModeDisplay = TorneRel.Windows.Forms.Tickers.TickerStyle.Expand
                            wcTickerSET1.FilterType = TorneRel.Windows.Forms.Tickers.FilType.Filter
                            wcTickerSET1.FilterSymbol = ""
                            wcTickerSET1.FilterSet = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterWarrant = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterForeign = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterUp = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterNoChg = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterDown = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterSet50 = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSet100 = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterDR = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterETF = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterLIETF = TorneRel.Windows.Forms.Tickers.YesNo.No

                            wcTickerSET1.FilterDerivativeWarrant = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSETHD = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FiltersSET = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSETCLMV = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSETTHSI = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSET50FF = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSET100FF = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSETWB = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterMai = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterTfexFuture = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterTfexOption = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterIndustry = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.BuySellStyle = TorneRel.Windows.Forms.Tickers.BSStyle.Text
                            wcTickerSET1.VisibleCol = ReAddColumns("True;True;True;True;True;True;False;True")
                            Controller.Parameters.Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_ROWS, CStr(wcTickerSET1.Rows)))
                            Controller.Parameters.Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_COLUMN, "1"))

                        End If

                    ElseIf Controller.FeatureTypeId = FeatureType.TickerTFEXExpand Then

                        SetMatrixCollection(My.Resources.resStrRowsColumn.TEXT_TICKER_EXPAND, Controller.Caption, CInt(lsRowsExpandDefault), CInt(lsRowsExpandMin), CInt(lsRowsExpandMax), CInt(lsColDefault), CInt(lsColMin), CInt(lsColMax))


                        If _DialogCancelled = False Then

                            ' The TFEX expand type takes both rows and columns from the dialog and
                            ' applies the same filters as the single-column TFEX ticker.
                            wcTickerSET1.ColumnExpand = SetColumns
                            wcTickerSET1.Rows = SetRows
                            wcTickerSET1.ModeDisplay = TorneRel.Windows.Forms.Tickers.TickerStyle.Expand
                            wcTickerSET1.FilterType = TorneRel.Windows.Forms.Tickers.FilType.Filter
                            wcTickerSET1.FilterSymbol = ""
                            wcTickerSET1.FilterSet = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterWarrant = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterForeign = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterUp = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterNoChg = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterDown = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterSet50 = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSet100 = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterDR = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterETF = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterLIETF = TorneRel.Windows.Forms.Tickers.YesNo.No

                            wcTickerSET1.FilterDerivativeWarrant = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSETHD = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FiltersSET = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSETCLMV = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSETTHSI = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSET50FF = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSET100FF = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterSETWB = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterMai = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.FilterTfexFuture = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterTfexOption = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                            wcTickerSET1.FilterIndustry = TorneRel.Windows.Forms.Tickers.YesNo.No
                            wcTickerSET1.BuySellStyle = TorneRel.Windows.Forms.Tickers.BSStyle.Text

                            wcTickerSET1.VisibleCol = ReAddColumns("True;True;True;True;True;True;False;True")
                            Controller.Parameters.Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_ROWS, CStr(wcTickerSET1.Rows)))
                            Controller.Parameters.Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_COLUMN, CStr(wcTickerSET1.ColumnExpand)))

                        End If


                    End If

                End If


                ' This block persists the whole filter state. It is skipped when the dialog was
                ' cancelled. Keys written as string literals must match, character for character,
                ' the keys read back in the restore branch.
                If _DialogCancelled = False Then
                    ' On the built-in path no dialog is shown during this call, so whether this
                    ' block runs there depends on the _DialogCancelled value already held when
                    ' LoadTemplate started.
                    With Controller.Parameters
                        ' CStr on an enum writes its underlying number, which is what the CInt
                        ' reads in the restore branch expect. Writing the member name instead
                        ' would make those reads throw.
                        .Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_FILTER_TYPE, CStr(wcTickerSET1.FilterType)))
                        ' FilterSymbol and, below, VisibleCol and IndustrySymbol are already
                        ' strings and are saved without CStr.
                        .Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_FILTER_SYMBOL, wcTickerSET1.FilterSymbol))
                        .Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_FILTER_SET, CStr(wcTickerSET1.FilterSet)))
                        .Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_FILTER_WARRANT, CStr(wcTickerSET1.FilterWarrant)))
                        .Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_FILTER_FOREIGN, CStr(wcTickerSET1.FilterForeign)))
                        .Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_FILTER_UP, CStr(wcTickerSET1.FilterUp)))
                        .Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_FILTER_NOCHG, CStr(wcTickerSET1.FilterNoChg)))
                        .Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_FILTER_DOWN, CStr(wcTickerSET1.FilterDown)))
                        .Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_BUYSELL_STYLE, CStr(wcTickerSET1.BuySellStyle)))
                        ' TEXT_COLUMN is written here from ColumnExpand, after the branch above
                        ' may already have added a TEXT_COLUMN entry of its own.
                        .Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_COLUMN, CStr(wcTickerSET1.ColumnExpand)))
                        .Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_MODE_DISPLAY, CStr(wcTickerSET1.ModeDisplay)))
                        .Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_VISIBLE_COLUMN, wcTickerSET1.VisibleCol))
                        .Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_FILTER_SET50, CStr(wcTickerSET1.FilterSet50)))
                        .Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_FILTER_SET100, CStr(wcTickerSET1.FilterSet100)))
                        ' The big-lot flags are written as "True" or "False", which CBool reads
                        ' back on reload.
                        .Add(Controller.ParameterBuilder("FILTER_BUY_VOL", CStr(wcTickerSET1.FilterBuyVol)))
                        .Add(Controller.ParameterBuilder("FILTER_SELL_VOL", CStr(wcTickerSET1.FilterSellVol)))
                        .Add(Controller.ParameterBuilder("FILTER_BUY_VAL", CStr(wcTickerSET1.FilterBuyVal)))
                        .Add(Controller.ParameterBuilder("FILTER_SELL_VAL", CStr(wcTickerSET1.FilterSellVal)))

                        ' Conditions and numbers are saved as plain text and pass through the same
                        ' normalisation on reload, so an empty condition comes back as ">" and an
                        ' empty number stays empty.
                        .Add(Controller.ParameterBuilder("FILTER_BUY_VOL_CONDITION", wcTickerSET1.FilterBuyVolCondition))
                        .Add(Controller.ParameterBuilder("FILTER_SELL_VOL_CONDITION", wcTickerSET1.FilterSellVolCondition))
                        .Add(Controller.ParameterBuilder("FILTER_BUY_VAL_CONDITION", wcTickerSET1.FilterBuyValCondition))
                        .Add(Controller.ParameterBuilder("FILTER_SELL_VAL_CONDITION", wcTickerSET1.FilterSellValCondition))
                        .Add(Controller.ParameterBuilder("FILTER_BUY_VOL_NUMBER", wcTickerSET1.FilterBuyVolNumber))
                        .Add(Controller.ParameterBuilder("FILTER_SELL_VOL_NUMBER", wcTickerSET1.FilterSellVolNumber))
                        .Add(Controller.ParameterBuilder("FILTER_BUY_VAL_NUMBER", wcTickerSET1.FilterBuyValNumber))
                        .Add(Controller.ParameterBuilder("FILTER_SELL_VAL_NUMBER", wcTickerSET1.FilterSellValNumber))

                        ' These keys are string literals rather than resource names, and the
                        ' restore branch reads them back with the same literals.
                        .Add(Controller.ParameterBuilder("TEXT_FILTER_DERIVATIVEWARRANT", CStr(wcTickerSET1.FilterDerivativeWarrant)))
                        .Add(Controller.ParameterBuilder("TEXT_FILTER_DR", CStr(wcTickerSET1.FilterDR)))
                        .Add(Controller.ParameterBuilder("TEXT_FILTER_ETF", CStr(wcTickerSET1.FilterETF)))
                        .Add(Controller.ParameterBuilder("TEXT_FILTER_LIETF", CStr(wcTickerSET1.FilterLIETF)))
                        .Add(Controller.ParameterBuilder("TEXT_FILTER_SETHD", CStr(wcTickerSET1.FilterSETHD)))
                        ' DisplayBuySellStyle is stored under the key "BuySellColorStyle", which
                        ' the restore branch reads back without supplying any default.
                        .Add(Controller.ParameterBuilder("BuySellColorStyle", CStr(wcTickerSET1.DisplayBuySellStyle)))
                        .Add(Controller.ParameterBuilder("TEXT_FILTER_SSET", CStr(wcTickerSET1.FiltersSET)))
                        .Add(Controller.ParameterBuilder("TEXT_FILTER_SETCLMV", CStr(wcTickerSET1.FilterSETCLMV)))
                        .Add(Controller.ParameterBuilder("TEXT_FILTER_SETTHSI", CStr(wcTickerSET1.FilterSETTHSI)))
                        .Add(Controller.ParameterBuilder("TEXT_FILTER_SET50FF", CStr(wcTickerSET1.FilterSET50FF)))
                        .Add(Controller.ParameterBuilder("TEXT_FILTER_SET100FF", CStr(wcTickerSET1.FilterSET100FF)))
                        .Add(Controller.ParameterBuilder("TEXT_FILTER_SETWB", CStr(wcTickerSET1.FilterSETWB)))

                        .Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_FILTER_MAI, CStr(wcTickerSET1.FilterMai)))

                        .Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_FILTER_TFEX_FUTURE, CStr(wcTickerSET1.FilterTfexFuture)))
                        .Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_FILTER_TFEX_OPTIONS, CStr(wcTickerSET1.FilterTfexOption)))
                        .Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_FILTER_INDUSTRY, CStr(wcTickerSET1.FilterIndustry)))
                        ' No preset above assigns IndustrySymbol, so whatever the control already
                        ' holds is what gets saved.
                        .Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_INDUSTRY_SYMBOL, wcTickerSET1.IndustrySymbol))
                    End With
                End If
            Else

                ' A missing or non-numeric rows value falls back to the expand default, whatever
                ' the ticker type.
                If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_ROWS) <> "" Then
                    ' For example a stored "12" gives 12 rows, while a stored "abc" falls back to
                    ' the expand default even on a single-column ticker.
                    If IsNumeric(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_ROWS)) Then
                        wcTickerSET1.Rows = CSng(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_ROWS))
                    Else
                        wcTickerSET1.Rows = CSng(lsRowsExpandDefault)
                    End If
                Else
                    wcTickerSET1.Rows = CSng(lsRowsExpandDefault)
                End If


                ' A missing or non-numeric column value falls back to the expand column default.
                If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_COLUMN) <> "" Then
                    If IsNumeric(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_COLUMN)) Then
                        ' CInt rounds to the nearest whole number, sending halves to the even
                        ' neighbour, so a stored "2.5" gives 2 columns and "2.6" gives 3.
                        wcTickerSET1.ColumnExpand = CInt(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_COLUMN))
                    Else
                        wcTickerSET1.ColumnExpand = CInt(lsColDefault)
                    End If
                Else
                    wcTickerSET1.ColumnExpand = CInt(lsColDefault)
                End If


                ' Stored enum values are parsed with CInt and no IsNumeric check. A non-numeric
                ' value throws, the outer Catch logs it, and the rest of the load is skipped,
                ' LoadControl included.
                If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_TYPE) <> "" Then
                    ' The stored number is converted to FilType with no range check, so a number
                    ' that matches no member is kept as it is, and GetNameFilter then returns an
                    ' empty filter name for it.
                    wcTickerSET1.FilterType = CType(CInt(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_TYPE)), TorneRel.Windows.Forms.Tickers.FilType)
                Else
                    ' A missing filter type gives Filter, the type most presets use.
                    wcTickerSET1.FilterType = TorneRel.Windows.Forms.Tickers.FilType.Filter
                End If
                wcTickerSET1.FilterSymbol = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_SYMBOL)

                If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_SET) <> "" Then
                    ' The emptiness test uses the one-argument GetParameter, while the value
                    ' itself is read through the overload that also receives GetType(Byte); the
                    ' same pairing recurs for the YesNo flags below.
                    wcTickerSET1.FilterSet = CType(CInt(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_SET, GetType(Byte))), TorneRel.Windows.Forms.Tickers.YesNo)
                Else
                    ' A missing SET flag defaults to Yes, while the warrant and foreign flags
                    ' below default to No.
                    wcTickerSET1.FilterSet = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                End If
                If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_WARRANT) <> "" Then
                    wcTickerSET1.FilterWarrant = CType(CInt(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_WARRANT, GetType(Byte))), TorneRel.Windows.Forms.Tickers.YesNo)
                Else
                    wcTickerSET1.FilterWarrant = TorneRel.Windows.Forms.Tickers.YesNo.No
                End If
                ' Templates saved without this key inherit the warrant setting. The enum is tested
                ' as a Boolean, so a nonzero FilterWarrant is copied across and zero gives No.
                If Controller.GetParameter("TEXT_FILTER_DERIVATIVEWARRANT") <> "" Then
                    ' A stored value always wins here; the warrant inheritance in the Else branch
                    ' applies only to templates saved without this key.
                    wcTickerSET1.FilterDerivativeWarrant = CType(CInt(Controller.GetParameter("TEXT_FILTER_DERIVATIVEWARRANT", GetType(Byte))), TorneRel.Windows.Forms.Tickers.YesNo)
                Else
                    If wcTickerSET1.FilterWarrant Then
                        wcTickerSET1.FilterDerivativeWarrant = wcTickerSET1.FilterWarrant
                    Else
                        wcTickerSET1.FilterDerivativeWarrant = TorneRel.Windows.Forms.Tickers.YesNo.No
                    End If

                End If
                ' DR, ETF and LIETF each default to Yes when their key is absent.
                If Controller.GetParameter("TEXT_FILTER_DR") <> "" Then
                    wcTickerSET1.FilterDR = CType(CInt(Controller.GetParameter("TEXT_FILTER_DR", GetType(Byte))), TorneRel.Windows.Forms.Tickers.YesNo)
                Else
                    wcTickerSET1.FilterDR = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                End If
                If Controller.GetParameter("TEXT_FILTER_ETF") <> "" Then
                    wcTickerSET1.FilterETF = CType(CInt(Controller.GetParameter("TEXT_FILTER_ETF", GetType(Byte))), TorneRel.Windows.Forms.Tickers.YesNo)
                Else
                    wcTickerSET1.FilterETF = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                End If
                If Controller.GetParameter("TEXT_FILTER_LIETF") <> "" Then
                    wcTickerSET1.FilterLIETF = CType(CInt(Controller.GetParameter("TEXT_FILTER_LIETF", GetType(Byte))), TorneRel.Windows.Forms.Tickers.YesNo)
                Else
                    wcTickerSET1.FilterLIETF = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                End If
                If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_FOREIGN) <> "" Then
                    wcTickerSET1.FilterForeign = CType(CInt(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_FOREIGN, GetType(Byte))), TorneRel.Windows.Forms.Tickers.YesNo)
                Else
                    wcTickerSET1.FilterForeign = TorneRel.Windows.Forms.Tickers.YesNo.No
                End If
                If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_UP) <> "" Then
                    wcTickerSET1.FilterUp = CType(CInt(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_UP, GetType(Byte))), TorneRel.Windows.Forms.Tickers.YesNo)
                Else
                    ' The three price-direction flags default to Yes, so a template saved without
                    ' them keeps up, unchanged and down all enabled.
                    wcTickerSET1.FilterUp = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                End If
                If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_NOCHG) <> "" Then
                    wcTickerSET1.FilterNoChg = CType(CInt(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_NOCHG, GetType(Byte))), TorneRel.Windows.Forms.Tickers.YesNo)
                Else
                    wcTickerSET1.FilterNoChg = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                End If
                If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_DOWN) <> "" Then
                    wcTickerSET1.FilterDown = CType(CInt(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_DOWN, GetType(Byte))), TorneRel.Windows.Forms.Tickers.YesNo)
                Else
                    wcTickerSET1.FilterDown = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                End If

                ' There is no default here. Without a stored value, DisplayBuySellStyle keeps
                ' whatever the control already holds.
                If Controller.GetParameter("BuySellColorStyle") <> "" Then
                    wcTickerSET1.DisplayBuySellStyle = CType(CInt(Controller.GetParameter("BuySellColorStyle")), TorneRel.Windows.Forms.Tickers.YesNo)
                End If

                If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_BUYSELL_STYLE) <> "" Then
                    wcTickerSET1.BuySellStyle = CType(CInt(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_BUYSELL_STYLE)), TorneRel.Windows.Forms.Tickers.BSStyle)
                Else
                    ' A restored template without a stored style gets Number, whereas the new
                    ' presets above use Text.
                    wcTickerSET1.BuySellStyle = TorneRel.Windows.Forms.Tickers.BSStyle.Number
                End If

                If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_MODE_DISPLAY) <> "" Then
                    ' The stored number was written from ModeDisplay by the save block; without it
                    ' the restored mode is Expand, the same mode every preset uses.
                    wcTickerSET1.ModeDisplay = CType(CInt(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_MODE_DISPLAY)), TorneRel.Windows.Forms.Tickers.TickerStyle)
                Else
                    wcTickerSET1.ModeDisplay = TorneRel.Windows.Forms.Tickers.TickerStyle.Expand
                End If

                ' Every flag from here down to FilterTfexOption defaults to No when its key is
                ' missing, including FilterMai, which the default presets turn on.
                If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_SET50) <> "" Then
                    wcTickerSET1.FilterSet50 = CType(CInt(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_SET50, GetType(Byte))), TorneRel.Windows.Forms.Tickers.YesNo)
                Else
                    wcTickerSET1.FilterSet50 = TorneRel.Windows.Forms.Tickers.YesNo.No
                End If

                If Controller.GetParameter("TEXT_FILTER_SETHD") <> "" Then
                    wcTickerSET1.FilterSETHD = CType(CInt(Controller.GetParameter("TEXT_FILTER_SETHD", GetType(Byte))), TorneRel.Windows.Forms.Tickers.YesNo)
                Else
                    wcTickerSET1.FilterSETHD = TorneRel.Windows.Forms.Tickers.YesNo.No
                End If

                If Controller.GetParameter("TEXT_FILTER_SSET") <> "" Then
                    wcTickerSET1.FiltersSET = CType(CInt(Controller.GetParameter("TEXT_FILTER_SSET", GetType(Byte))), TorneRel.Windows.Forms.Tickers.YesNo)
                Else
                    wcTickerSET1.FiltersSET = TorneRel.Windows.Forms.Tickers.YesNo.No
                End If

                If Controller.GetParameter("TEXT_FILTER_SETCLMV") <> "" Then
                    wcTickerSET1.FilterSETCLMV = CType(CInt(Controller.GetParameter("TEXT_FILTER_SETCLMV", GetType(Byte))), TorneRel.Windows.Forms.Tickers.YesNo)
                Else
                    wcTickerSET1.FilterSETCLMV = TorneRel.Windows.Forms.Tickers.YesNo.No
                End If

                If Controller.GetParameter("TEXT_FILTER_SETTHSI") <> "" Then
                    wcTickerSET1.FilterSETTHSI = CType(CInt(Controller.GetParameter("TEXT_FILTER_SETTHSI", GetType(Byte))), TorneRel.Windows.Forms.Tickers.YesNo)
                Else
                    wcTickerSET1.FilterSETTHSI = TorneRel.Windows.Forms.Tickers.YesNo.No
                End If

                If Controller.GetParameter("TEXT_FILTER_SET50FF") <> "" Then
                    wcTickerSET1.FilterSET50FF = CType(CInt(Controller.GetParameter("TEXT_FILTER_SET50FF", GetType(Byte))), TorneRel.Windows.Forms.Tickers.YesNo)
                Else
                    wcTickerSET1.FilterSET50FF = TorneRel.Windows.Forms.Tickers.YesNo.No
                End If

                If Controller.GetParameter("TEXT_FILTER_SET100FF") <> "" Then
                    wcTickerSET1.FilterSET100FF = CType(CInt(Controller.GetParameter("TEXT_FILTER_SET100FF", GetType(Byte))), TorneRel.Windows.Forms.Tickers.YesNo)
                Else
                    wcTickerSET1.FilterSET100FF = TorneRel.Windows.Forms.Tickers.YesNo.No
                End If

                If Controller.GetParameter("TEXT_FILTER_SETWB") <> "" Then
                    wcTickerSET1.FilterSETWB = CType(CInt(Controller.GetParameter("TEXT_FILTER_SETWB", GetType(Byte))), TorneRel.Windows.Forms.Tickers.YesNo)
                Else
                    wcTickerSET1.FilterSETWB = TorneRel.Windows.Forms.Tickers.YesNo.No
                End If

                If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_SET100) <> "" Then
                    wcTickerSET1.FilterSet100 = CType(CInt(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_SET100, GetType(Byte))), TorneRel.Windows.Forms.Tickers.YesNo)

                Else
                    wcTickerSET1.FilterSet100 = TorneRel.Windows.Forms.Tickers.YesNo.No
                End If

                If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_MAI) <> "" Then
                    wcTickerSET1.FilterMai = CType(CInt(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_MAI, GetType(Byte))), TorneRel.Windows.Forms.Tickers.YesNo)
                Else
                    wcTickerSET1.FilterMai = TorneRel.Windows.Forms.Tickers.YesNo.No
                End If

                If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_TFEX_FUTURE) <> "" Then
                    wcTickerSET1.FilterTfexFuture = CType(CInt(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_TFEX_FUTURE, GetType(Byte))), TorneRel.Windows.Forms.Tickers.YesNo)
                Else
                    wcTickerSET1.FilterTfexFuture = TorneRel.Windows.Forms.Tickers.YesNo.No
                End If

                If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_TFEX_OPTIONS) <> "" Then
                    wcTickerSET1.FilterTfexOption = CType(CInt(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_TFEX_OPTIONS, GetType(Byte))), TorneRel.Windows.Forms.Tickers.YesNo)
                Else
                    wcTickerSET1.FilterTfexOption = TorneRel.Windows.Forms.Tickers.YesNo.No
                End If
                If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_VISIBLE_COLUMN) <> "" Then
                    ' Stored lists go through ReAddColumns too. An eight-entry list from an older
                    ' template is widened on load, and a nine-entry list is left as it is.
                    wcTickerSET1.VisibleCol = ReAddColumns(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_VISIBLE_COLUMN))
                Else
                    ' A template with no stored column list gets the standard eight-entry list,
                    ' which ReAddColumns widens to nine with the fifth column hidden.
                    wcTickerSET1.VisibleCol = ReAddColumns("True;True;True;True;True;True;False;False")
                End If
                If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_INDUSTRY) <> "" Then
                    wcTickerSET1.FilterIndustry = CType(CInt(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FILTER_INDUSTRY, GetType(Byte))), TorneRel.Windows.Forms.Tickers.YesNo)
                Else
                    wcTickerSET1.FilterIndustry = TorneRel.Windows.Forms.Tickers.YesNo.No
                End If
                ' The stored industry text is applied directly, like FilterSymbol above, with no
                ' default for an empty value.
                wcTickerSET1.IndustrySymbol = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_INDUSTRY_SYMBOL)

                ' GetParameter results are checked for Nothing below before Trim is called on
                ' them.
                Dim lsBVol As String = Controller.GetParameter("FILTER_BUY_VOL")
                Dim lsSVol As String = Controller.GetParameter("FILTER_SELL_VOL")
                Dim lsBVal As String = Controller.GetParameter("FILTER_BUY_VAL")
                Dim lsSVal As String = Controller.GetParameter("FILTER_SELL_VAL")
                Dim lsBVolCon As String = Controller.GetParameter("FILTER_BUY_VOL_CONDITION")
                Dim lsSVolCon As String = Controller.GetParameter("FILTER_SELL_VOL_CONDITION")
                Dim lsBValCon As String = Controller.GetParameter("FILTER_BUY_VAL_CONDITION")
                Dim lsSValCon As String = Controller.GetParameter("FILTER_SELL_VAL_CONDITION")
                Dim lsBVolNum As String = Controller.GetParameter("FILTER_BUY_VOL_NUMBER")
                Dim lsSVolNum As String = Controller.GetParameter("FILTER_SELL_VOL_NUMBER")
                Dim lsBValNum As String = Controller.GetParameter("FILTER_BUY_VAL_NUMBER")
                Dim lsSValNum As String = Controller.GetParameter("FILTER_SELL_VAL_NUMBER")


                ' Empty flags become "false" and empty conditions become ">". The numbers are only
                ' trimmed and may stay empty. CBool accepts "true", "false" or a number; any other
                ' text throws and ends the load in the outer Catch.
                If lsBVol Is Nothing Then lsBVol = ""
                lsBVol = lsBVol.Trim
                If lsBVol = "" Then
                    lsBVol = "false"
                End If

                If lsSVol Is Nothing Then lsSVol = ""
                lsSVol = lsSVol.Trim
                If lsSVol = "" Then
                    lsSVol = "false"
                End If

                If lsBVal Is Nothing Then lsBVal = ""
                lsBVal = lsBVal.Trim
                If lsBVal = "" Then
                    lsBVal = "false"
                End If
                If lsSVal Is Nothing Then lsSVal = ""
                lsSVal = lsSVal.Trim
                If lsSVal = "" Then
                    lsSVal = "false"
                End If

                If lsBVolCon Is Nothing Then lsBVolCon = ""
                lsBVolCon = lsBVolCon.Trim
                ' Example: a stored " >= " is trimmed to ">=" and kept, while a stored value of
                ' only spaces becomes ">".
                If lsBVolCon = "" Then lsBVolCon = ">"
                If lsSVolCon Is Nothing Then lsSVolCon = ""
                lsSVolCon = lsSVolCon.Trim
                If lsSVolCon = "" Then lsSVolCon = ">"
                If lsBValCon Is Nothing Then lsBValCon = ""
                lsBValCon = lsBValCon.Trim
                If lsBValCon = "" Then lsBValCon = ">"
                If lsSValCon Is Nothing Then lsSValCon = ""
                lsSValCon = lsSValCon.Trim
                If lsSValCon = "" Then lsSValCon = ">"

                If lsBVolNum Is Nothing Then lsBVolNum = ""
                ' Numbers get no default: an empty stored number stays empty and reaches the
                ' control as an empty string.
                lsBVolNum = lsBVolNum.Trim
                If lsSVolNum Is Nothing Then lsSVolNum = ""
                lsSVolNum = lsSVolNum.Trim
                If lsBValNum Is Nothing Then lsBValNum = ""
                lsBValNum = lsBValNum.Trim
                If lsSValNum Is Nothing Then lsSValNum = ""
                lsSValNum = lsSValNum.Trim


                ' A template saved by this class holds "True" or "False" in these keys, which
                ' CBool reads directly.
                wcTickerSET1.FilterBuyVol = CBool(lsBVol)
                wcTickerSET1.FilterSellVol = CBool(lsSVol)
                wcTickerSET1.FilterBuyVal = CBool(lsBVal)
                wcTickerSET1.FilterSellVal = CBool(lsSVal)

                wcTickerSET1.FilterBuyVolCondition = lsBVolCon
                wcTickerSET1.FilterSellVolCondition = lsSVolCon

                wcTickerSET1.FilterBuyValCondition = lsBValCon
                wcTickerSET1.FilterSellValCondition = lsSValCon

                wcTickerSET1.FilterBuyVolNumber = lsBVolNum
                wcTickerSET1.FilterSellVolNumber = lsSVolNum

                wcTickerSET1.FilterBuyValNumber = lsBValNum
                wcTickerSET1.FilterSellValNumber = lsSValNum


            End If


            ' The big-lot feature types match neither branch and keep the control's current
            ' TickerType.
            If FeatureTypeID = FeatureType.TickerNormal OrElse FeatureTypeID = FeatureType.TickerTFEX Then
                ' This test reads the window's own FeatureTypeID, while the preset branches above
                ' read Controller.FeatureTypeId.
                wcTickerSET1.TickerType = TorneRel.Windows.Forms.Tickers.TickerStyle.Single
            ElseIf FeatureTypeID = FeatureType.TickerExpand OrElse FeatureTypeID = FeatureType.TickerTFEXExpand Then
                wcTickerSET1.TickerType = TorneRel.Windows.Forms.Tickers.TickerStyle.Expand
            End If
            ' A value of -1 means no link. The first set link wins, checked from 1 to 4, and
            ' DataInText uses the same order.
            Dim lnLink As Integer = -1

            ' For example, with Link2 and Link3 both set, lnLink becomes 2 and list 2 is the one
            ' pushed below.
            If Controller.Link1 = True Then
                lnLink = 1
            ElseIf Controller.Link2 = True Then
                lnLink = 2
            ElseIf Controller.Link3 = True Then
                lnLink = 3
            ElseIf Controller.Link4 = True Then
                lnLink = 4
            End If
            ' Board and Portfolio filters get their symbol list from the active template for the
            ' chosen link. With no link, nothing is pushed here.
            If wcTickerSET1.FilterType = TorneRel.Windows.Forms.Tickers.FilType.Board Then
                If lnLink <> -1 Then
                    ' This runs once the filter type is final for this load, so a restored Board
                    ' template gets its symbol list now instead of only when the first message
                    ' arrives in DataInText.
                    TemplateList.ActiveTemplate.SetBoardSymbolListToTicker(lnLink)
                End If
            ElseIf wcTickerSET1.FilterType = TorneRel.Windows.Forms.Tickers.FilType.Portfolio Then
                If lnLink <> -1 Then
                    ' Portfolio mode uses the same link number but pushes the portfolio list
                    ' instead of the board list.
                    TemplateList.ActiveTemplate.SetPortfolioSetSymbolListToTicker(lnLink)
                End If
            End If
            ' AssignParameter sets the permission and buy/sell display flags before LoadControl
            ' runs. Both calls are skipped when the dialog was cancelled.
            If _DialogCancelled = False Then
                AssignParameter()


                wcTickerSET1.LoadControl()
            End If
            ' This runs even after a cancel, so the caption still names the filter type.
            SetFilterName()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the caption as "&lt;text before the first colon&gt; : &lt;filter name&gt;". For
    ''' example, " Ticker : Board" with filter type Filter becomes " Ticker : Filter", so repeated
    ''' calls replace the suffix instead of stacking it. A base caption that itself contains a colon
    ''' loses everything after that colon.
    ''' </summary>
    Public Sub SetFilterName()
        Try

            Dim strName As String = ""
            Dim strArr() As String
            ' Split always returns at least one element, so strArr(0) exists even when the caption
            ' has no colon.
            strArr = Controller.Caption.Split(":"c)
            If Not wcTickerSET1 Is Nothing Then
                strName = strArr(0).Trim & " : " & GetNameFilter()

            Else
                ' With no control yet, the caption is cut back to its base text with no filter
                ' suffix.
                strName = strArr(0).Trim

            End If

            ' Controller.Caption keeps a leading space, while the form text gets the name without
            ' it.
            Controller.Caption = " " & Trim(strName)

            ' SetTextForm receives the name without the leading space, for example "Ticker :
            ' Filter".
            SetTextForm(strName)


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' Turns the user's feature permissions into display flags on the control.
    ''' </summary>
    Private Sub AssignParameter()
        Try
            If Not wcTickerSET1 Is Nothing Then
                Dim clsP As clsPermission = Nothing
                Dim clsSet As clsPermission = Nothing

                ' All four flags start off, so a permission missing from dictPermission leaves its
                ' feature disabled.
                wcTickerSET1.DisplayBuySellTfex = False
                wcTickerSET1.DisplayBuySellSet = False
                wcTickerSET1.PermissionSET = False
                wcTickerSET1.PermissionTFEX = False
                ' The normal and big-lot types start from the TickerTFEX and TickerNormal
                ' permissions: clsP carries the TFEX settings and clsSet carries the SET settings.
                If Controller.FeatureTypeId = FeatureType.TickerNormal OrElse Controller.FeatureTypeId = FeatureType.TickerTFEX OrElse Controller.FeatureTypeId = FeatureType.TickerBigLotBSSet OrElse Controller.FeatureTypeId = FeatureType.TickerBigLotBSTfex Then

                    If dictPermission.ContainsKey(FeatureType.TickerTFEX) Then
                        clsP = dictPermission.Item(FeatureType.TickerTFEX)
                    End If
                    If dictPermission.ContainsKey(FeatureType.TickerNormal) Then
                        clsSet = dictPermission.Item(FeatureType.TickerNormal)
                    End If
                End If
                ' The big-lot types appear in both conditions. When the expand permissions exist
                ' they replace the normal ones picked up above; otherwise the normal ones stay.
                If Controller.FeatureTypeId = FeatureType.TickerExpand OrElse Controller.FeatureTypeId = FeatureType.TickerTFEXExpand OrElse Controller.FeatureTypeId = FeatureType.TickerBigLotBSSet OrElse Controller.FeatureTypeId = FeatureType.TickerBigLotBSTfex Then

                    ' Example: a TickerBigLotBSSet window whose user holds both TickerNormal and
                    ' TickerExpand ends with clsSet taken from TickerExpand, while one holding
                    ' only TickerNormal keeps the normal permission.
                    If dictPermission.ContainsKey(FeatureType.TickerTFEXExpand) Then
                        clsP = dictPermission.Item(FeatureType.TickerTFEXExpand)
                    End If
                    If dictPermission.ContainsKey(FeatureType.TickerExpand) Then
                        clsSet = dictPermission.Item(FeatureType.TickerExpand)
                    End If
                End If

                If clsP IsNot Nothing Then
                    ' Parameters are applied in list order, so if the same name appears twice the
                    ' later entry decides the flag.
                    For Each pm As clsParameters In clsP.ParamList
                        If pm IsNot Nothing Then
                            ' Names are upper-cased before being compared with the enum member
                            ' names, so name matching ignores case. Values are compared exactly as
                            ' given.
                            Dim ls As String = pm.Name.ToUpper
                            ' Only "N" turns the buy/sell display off; "Y", an empty value or
                            ' anything else turns it on.
                            If ls = Ticker.ParameterString.DISPLAY_BUYSELL.ToString Then
                                If pm.Value = "Y" Then
                                    wcTickerSET1.DisplayBuySellTfex = True
                                ElseIf pm.Value = "N" Then
                                    wcTickerSET1.DisplayBuySellTfex = False
                                Else
                                    wcTickerSET1.DisplayBuySellTfex = True
                                End If
                            ElseIf ls = Ticker.ParameterString.DISPLAY_BUYSELL_COLOR.ToString Then
                                ' Only an exact "Y" enables the buy/sell colour. This flag is not
                                ' reset before the loop, so a permission without this parameter
                                ' leaves the control's previous value in place.
                                If pm.Value = "Y" Then
                                    wcTickerSET1.SupportBuySellColorTfex = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                                Else
                                    wcTickerSET1.SupportBuySellColorTfex = TorneRel.Windows.Forms.Tickers.YesNo.No

                                End If


                            End If

                        End If
                    Next
                End If

                If clsSet IsNot Nothing Then
                    ' This loop applies the same rules to clsSet, writing DisplayBuySellSet and
                    ' SupportBuySellColorSet instead of the TFEX properties.
                    For Each pm As clsParameters In clsSet.ParamList
                        If pm IsNot Nothing Then
                            Dim ls As String = pm.Name.ToUpper
                            ' The SET display flag follows the same rule: only "N" turns it off.
                            If ls = Ticker.ParameterString.DISPLAY_BUYSELL.ToString Then
                                If pm IsNot Nothing Then
                                    If pm.Value = "Y" Then
                                        wcTickerSET1.DisplayBuySellSet = True
                                    ElseIf pm.Value = "N" Then
                                        wcTickerSET1.DisplayBuySellSet = False
                                    Else
                                        wcTickerSET1.DisplayBuySellSet = True
                                    End If
                                End If
                            ElseIf ls = Ticker.ParameterString.DISPLAY_BUYSELL_COLOR.ToString Then
                                ' As on the TFEX side, only an exact "Y" enables the SET buy/sell
                                ' colour; any other value, including an empty one, gives No.
                                If pm.Value = "Y" Then
                                    wcTickerSET1.SupportBuySellColorSet = TorneRel.Windows.Forms.Tickers.YesNo.Yes
                                Else
                                    wcTickerSET1.SupportBuySellColorSet = TorneRel.Windows.Forms.Tickers.YesNo.No

                                End If


                            End If

                        End If
                    Next
                End If
                ' PermissionSET and PermissionTFEX depend only on whether the key is present. The
                ' big-lot types are judged by the normal ticker keys, not the expand ones.
                Select Case Controller.FeatureTypeId
                    ' Example: for a TickerTFEXExpand window whose user holds only the
                    ' TickerTFEXExpand permission, PermissionTFEX becomes True and PermissionSET
                    ' stays False.
                    Case FeatureType.TickerExpand, FeatureType.TickerTFEXExpand

                        If dictPermission.ContainsKey(FeatureType.TickerExpand) Then
                            wcTickerSET1.PermissionSET = True
                        End If
                        If dictPermission.ContainsKey(FeatureType.TickerTFEXExpand) Then
                            wcTickerSET1.PermissionTFEX = True
                        End If

                    Case FeatureType.TickerNormal, FeatureType.TickerTFEX, FeatureType.TickerBigLotBSSet, FeatureType.TickerBigLotBSTfex
                        If dictPermission.ContainsKey(FeatureType.TickerNormal) Then
                            wcTickerSET1.PermissionSET = True
                        End If
                        If dictPermission.ContainsKey(FeatureType.TickerTFEX) Then
                            wcTickerSET1.PermissionTFEX = True
                        End If
                End Select

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' Ticks are handled only for messages that pass CheckMsg while the window is visible. The
    ''' early exits below drop a message when every filter related to it is off.
    ''' </summary>
    Public Overrides Sub DataInText(ByVal Text As String, ByVal MsgType As String, ByVal Symbol As String)
        Try
            ' Messages rejected by CheckMsg, or arriving while the window is hidden, are dropped
            ' without reaching the base handler, and this method keeps no copy of them.
            If CheckMsg(MsgType) AndAlso Me.Visible Then

                ' Without a control nothing is forwarded, not even to the base handler.
                If wcTickerSET1 IsNot Nothing Then
                    ' In Filter mode, a "3S" message is dropped when both TFEX filters are off.
                    If wcTickerSET1.FilterType = TorneRel.Windows.Forms.Tickers.FilType.Filter AndAlso MsgType = "3S" Then
                        ' Example: in Filter mode with FilterTfexFuture Yes and FilterTfexOption
                        ' No, a "3S" message still goes through.
                        If wcTickerSET1.FilterTfexFuture = TorneRel.Windows.Forms.Tickers.YesNo.No AndAlso wcTickerSET1.FilterTfexOption = TorneRel.Windows.Forms.Tickers.YesNo.No Then
                            Exit Sub
                        End If
                    End If
                    ' In Filter mode, an "LE" message is dropped only when every non-TFEX filter
                    ' is off. Any new equity filter must be added to this chain, otherwise its
                    ' ticks are dropped whenever it is the only filter enabled.
                    If wcTickerSET1.FilterType = TorneRel.Windows.Forms.Tickers.FilType.Filter AndAlso MsgType = "LE" Then
                        ' Example: for an "LE" message, turning on FilterDR alone is enough to
                        ' keep it.
                        If wcTickerSET1.FilterSet = TorneRel.Windows.Forms.Tickers.YesNo.No AndAlso wcTickerSET1.FilterSet50 = TorneRel.Windows.Forms.Tickers.YesNo.No AndAlso wcTickerSET1.FilterSet100 = TorneRel.Windows.Forms.Tickers.YesNo.No AndAlso wcTickerSET1.FilterSETHD = TorneRel.Windows.Forms.Tickers.YesNo.No AndAlso wcTickerSET1.FiltersSET = TorneRel.Windows.Forms.Tickers.YesNo.No AndAlso wcTickerSET1.FilterSETCLMV = TorneRel.Windows.Forms.Tickers.YesNo.No AndAlso wcTickerSET1.FilterSETTHSI = TorneRel.Windows.Forms.Tickers.YesNo.No AndAlso wcTickerSET1.FilterSET50FF = TorneRel.Windows.Forms.Tickers.YesNo.No AndAlso wcTickerSET1.FilterSET100FF = TorneRel.Windows.Forms.Tickers.YesNo.No AndAlso wcTickerSET1.FilterSETWB = TorneRel.Windows.Forms.Tickers.YesNo.No AndAlso wcTickerSET1.FilterMai = TorneRel.Windows.Forms.Tickers.YesNo.No AndAlso wcTickerSET1.FilterForeign = TorneRel.Windows.Forms.Tickers.YesNo.No AndAlso wcTickerSET1.FilterWarrant = TorneRel.Windows.Forms.Tickers.YesNo.No AndAlso wcTickerSET1.FilterDerivativeWarrant = TorneRel.Windows.Forms.Tickers.YesNo.No AndAlso _
                            wcTickerSET1.FilterIndustry = TorneRel.Windows.Forms.Tickers.YesNo.No AndAlso wcTickerSET1.FilterDR = TorneRel.Windows.Forms.Tickers.YesNo.No AndAlso wcTickerSET1.FilterETF = TorneRel.Windows.Forms.Tickers.YesNo.No AndAlso wcTickerSET1.FilterLIETF = TorneRel.Windows.Forms.Tickers.YesNo.No Then
                            Exit Sub
                        End If

                    End If
                    ' Message types other than "3S" and "LE", and the All and Symbol filter types,
                    ' skip every check above and below and go straight to the base handler.
                    If wcTickerSET1.FilterType = TorneRel.Windows.Forms.Tickers.FilType.Board OrElse wcTickerSET1.FilterType = TorneRel.Windows.Forms.Tickers.FilType.Portfolio Then
                        ' Board and Portfolio modes need a link to know which list to follow; with
                        ' no link, the message is dropped.
                        If Controller.Link1 = False AndAlso Controller.Link2 = False AndAlso Controller.Link3 = False AndAlso Controller.Link4 = False Then
                            ' A dropped message also skips the list refresh below, so the linked
                            ' list is not pushed while no link is set.
                            Exit Sub
                        End If
                        ' The linked list is pushed again before every message, so changes to the
                        ' linked board or portfolio reach the ticker without a template reload.
                        If wcTickerSET1.FilterType = TorneRel.Windows.Forms.Tickers.FilType.Board AndAlso Controller.Link1 = True Then
                            TemplateList.ActiveTemplate.SetBoardSymbolListToTicker(1)
                        ElseIf wcTickerSET1.FilterType = TorneRel.Windows.Forms.Tickers.FilType.Board AndAlso Controller.Link2 = True Then
                            TemplateList.ActiveTemplate.SetBoardSymbolListToTicker(2)
                        ElseIf wcTickerSET1.FilterType = TorneRel.Windows.Forms.Tickers.FilType.Board AndAlso Controller.Link3 = True Then
                            TemplateList.ActiveTemplate.SetBoardSymbolListToTicker(3)
                        ElseIf wcTickerSET1.FilterType = TorneRel.Windows.Forms.Tickers.FilType.Board AndAlso Controller.Link4 = True Then
                            TemplateList.ActiveTemplate.SetBoardSymbolListToTicker(4)

                        ElseIf wcTickerSET1.FilterType = TorneRel.Windows.Forms.Tickers.FilType.Portfolio AndAlso Controller.Link1 = True Then
                            TemplateList.ActiveTemplate.SetPortfolioSetSymbolListToTicker(1)
                        ElseIf wcTickerSET1.FilterType = TorneRel.Windows.Forms.Tickers.FilType.Portfolio AndAlso Controller.Link2 = True Then
                            TemplateList.ActiveTemplate.SetPortfolioSetSymbolListToTicker(2)
                        ElseIf wcTickerSET1.FilterType = TorneRel.Windows.Forms.Tickers.FilType.Portfolio AndAlso Controller.Link3 = True Then
                            TemplateList.ActiveTemplate.SetPortfolioSetSymbolListToTicker(3)
                        ElseIf wcTickerSET1.FilterType = TorneRel.Windows.Forms.Tickers.FilType.Portfolio AndAlso Controller.Link4 = True Then
                            TemplateList.ActiveTemplate.SetPortfolioSetSymbolListToTicker(4)
                        End If


                    End If
                    ' Messages that pass every check go on to the base handler.
                    MyBase.DataInTicker(Text, MsgType, Symbol)
                End If


            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Any filter type not listed returns "", which leaves the caption ending in a bare colon.
    ''' </summary>
    Function GetNameFilter() As String
        Dim strName As String = ""
        Dim strName1 As String = ""

        Try
            ' Only exactly "Y" adds the suffix, while BackGroundProcess sets ExcludeDW for every
            ' value except "N".
            If MainGeneral.ExcludeDW = "Y" Then
                strName1 = " (Exclude DW)"

            End If
            If Not wcTickerSET1 Is Nothing Then
                Select Case wcTickerSET1.FilterType
                    Case TorneRel.Windows.Forms.Tickers.FilType.All
                        strName = "All" & strName1
                    Case TorneRel.Windows.Forms.Tickers.FilType.Board
                        strName = "Board" & strName1
                    Case TorneRel.Windows.Forms.Tickers.FilType.Filter
                        strName = "Filter" & strName1
                    Case TorneRel.Windows.Forms.Tickers.FilType.Portfolio
                        strName = "Portfolio" & strName1
                    Case TorneRel.Windows.Forms.Tickers.FilType.Symbol
                        strName = "Symbol" & strName1
                End Select

            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            ' Both exits return strName, so a failure before the Select Case gives an empty name
            ' and the caption ends with the bare separator.
            Return strName
        End Try
        Return strName
    End Function
    Public Overrides Sub RefreshProperties()
        Try
            ' Colours arrive as HTML strings. FromHtml throws on text it cannot parse, which lands
            ' in the Catch and skips the font settings.
            If wcTickerSET1 Is Nothing Then Exit Sub
            ' UpdateDisplayVolume runs before the colour parsing, so the volume setting is still
            ' applied when a colour string throws.
            UpdateDisplayVolume()
            ' ColorTranslator.FromHtml reads forms such as "#RRGGBB" or a named colour; for
            ' example "#FF0000" gives red.
            wcTickerSET1.BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
            wcTickerSET1.GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)
            wcTickerSET1.FontSize = Controller.FontSize
            wcTickerSET1.FontName = Controller.FontName
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Overrides Sub UpdateDisplayVolume()

        If wcTickerSET1 IsNot Nothing Then

            ' Without a control the call does nothing, so it can run before NewControl without
            ' failing.
            wcTickerSET1.DisplayVolume = ConvertFlagOption(MainGeneral.DisplayVolume)
        End If
    End Sub
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        Try
            ' The base activation handling runs first, and the caption refresh follows it.
            MyBase.OnActivated(e)
            ' The caption is refreshed on every activation so it shows the current filter type and
            ' ExcludeDW suffix.
            SetFilterName()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' These empty overrides mean flash and auto-complete updates have no effect on this window.
    ''' </summary>
    Public Overrides Sub UpdateFlash()
    End Sub
    Public Overrides Sub UpdateAutoComplete()
    End Sub
    ''' <summary>
    ''' Applies the global palette. Unlike RefreshProperties, BgColor and GridColor here come from
    ''' MainColor rather than from the template.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            ' Without a control the palette is not applied and nothing is logged.
            If wcTickerSET1 Is Nothing Then Exit Sub
            With wcTickerSET1
                ' These come from the global MainColor palette, so background and grid colours
                ' applied from the template in RefreshProperties are replaced whenever this runs.
                .BgColor = MainColor.Bg
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .DownColor = MainColor.Down
                .CeilingColor = MainColor.Ceiling
                .FloorColor = MainColor.Floor
                .GridColor = MainColor.Grid
                .FontHeaderColor = MainColor.FontHeader
                .HeaderBgColor = MainColor.HeaderBg
                .BuyColor = MainColor.Buy
                .SellColor = MainColor.Sell
            End With

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub wcTickerSET1_Activated() Handles wcTickerSET1.Activated
        ' Activity inside the ticker control activates this window through Active.
        Active()
    End Sub
    Private Sub wcTickerSET1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcTickerSET1.Drag
        ' Dragging from the ticker passes the symbol and its colour up to the main application
        ' window.
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    Private Sub wcTickerSET1_OpenWith(ByVal Symbol As String) Handles wcTickerSET1.OpenWith
        ' The symbol is trimmed and upper-cased to match the dicSET keys. The three analysis items
        ' are enabled only for symbols found there.
        If dicSET.ContainsKey(Symbol.Trim.ToUpper) = False Then
            NetProfitToolStripMenuItem.Enabled = False
            DividendAnalysisToolStripMenuItem.Enabled = False
            FundamentalToolStripMenuItem.Enabled = False
        Else
            NetProfitToolStripMenuItem.Enabled = True
            DividendAnalysisToolStripMenuItem.Enabled = True
            FundamentalToolStripMenuItem.Enabled = True
        End If
        ' SetValue_OpenWith receives the symbol as it arrived, untrimmed and in its original case;
        ' only the dicSET lookup above uses the normalised form.
        SetValue_OpenWith(Symbol)
    End Sub


    Private Sub wcTickerSET1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcTickerSET1.MouseLeaveColumn
        If wcTickerSET1 IsNot Nothing Then
            ' The tooltip flag passes through unchanged to mdiPortal.
            mdiPortal.MouseLeaveColumn(bTooltimActive)
        End If
    End Sub

    Private Sub wcTickerSET1_MouseOverColumn(ByVal strColumn As String) Handles wcTickerSET1.MouseOverColumn
        If wcTickerSET1 IsNot Nothing Then
            ' The control's PictureBox is passed along with the column name.
            mdiPortal.MouseOverColumn(wcTickerSET1.PictureBox, strColumn)
        End If
    End Sub
    Private Sub wcTickerSET1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcTickerSET1.SendErrorMsg
        ' Errors raised inside the control are forwarded to SendErrorMsg rather than written to
        ' the log here.
        SendErrorMsg(SubName, ErrorMsg)
    End Sub
    ''' <summary>
    ''' The dialog is created once and reused, so it keeps its state between openings.
    ''' UpdateTemplate runs after every close, whether or not anything changed.
    ''' </summary>
    Private Sub DisplayTickerProperties()
        Try
            ' Both branches show the dialog modally and return focus to mdiPortal once it closes;
            ' the only difference is that the first opening also builds the dialog.
            If frmPT IsNot Nothing Then
                frmPT.ShowDialog()
                mdiPortal.Select()
            Else
                ' The dialog is given this window and the same wcTickerSET1 instance, so it works
                ' on the control this window displays.
                frmPT = New frmTickerProperties(wcTickerSET1, Me)
                ' The dialog is made fixed in size once, at creation, and keeps that setting for
                ' later openings.
                frmPT.userResizable = False
                frmPT.ShowDialog()
                mdiPortal.Select()
            End If

            ' UpdateTemplate runs after the modal dialog has closed, so it sees whatever the
            ' dialog changed on the control.
            Me.UpdateTemplate()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        Try
            ' The base handler runs first, so base menu items are handled before this override
            ' checks for its own item.
            MyBase.ContextMenuStrip1_ItemClicked(sender, e)

            Dim item As ToolStripItem = Nothing
            ' Items that do not match, such as the base menu items, are left alone by the rest of
            ' this override.
            item = e.ClickedItem
            ' The menu item is matched by its text, which comes from the same field used in
            ' AddContextMenu, so both must keep using strTempTickerProperties.
            If item.Text = strTempTickerProperties Then
                DisplayTickerProperties()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Protected Overrides Sub AddContextMenu()
        ' The base items are added first, so the separator and the Ticker Properties item come
        ' after them in the menu.
        MyBase.AddContextMenu()
        ' Adding the text "-" to a context menu creates a separator rather than a clickable item.
        Me.ContextMenuStrip1.Items.Add("-")
        ' The icon is taken by position from ImageList1, so the order of that list matters.
        Me.ContextMenuStrip1.Items.Add(strTempTickerProperties, ImageList1.Images(2))
    End Sub

    ''' <summary>
    ''' The caption and the Setting button are set up once the form is first shown.
    ''' </summary>
    Private Sub Ticker_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The caption is set here as well as in LoadTemplate, so the filter name also shows when
        ' the form first appears.
        SetFilterName()
        DisplaySettingButton()
    End Sub
    ''' <summary>
    ''' Adds the Setting button for authorised users only. It opens the same properties dialog as
    ''' the context menu.
    ''' </summary>
    Private Sub DisplaySettingButton()
        ' A failure while styling or adding the button is swallowed without any log entry.
        Try

            ' Users who are not authorised get no Setting button, while the context-menu item is
            ' added in NewControl for everyone.
            If Authorize = True Then
                With ToolButton
                    ' The button shows the Design resource icon beside the text "Setting", in
                    ' white on black with a grey border.
                    .myIconImage = My.Resources.Design
                    .Text = "Setting"
                    .IsDisplayIcon = True
                    .BackColor = Color.Black
                    .BorderColor = Color.DimGray
                    .FontOfText = New Font("arial", 8)
                    .ForeColor = Color.White
                End With

                ' The click handler is attached each time this method runs for an authorised user,
                ' and the button is then added to the window's ListButtons.
                AddHandler ToolButton.Click, AddressOf Me.tsmenuTickerTool_Click
                ListButtons.Add(ToolButton)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Sub tsmenuTickerTool_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Authorize is checked again when the button is clicked.
            If Authorize = True Then
                DisplayTickerProperties()
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Only FilterSymbol is written back to the parameters before the template is updated.
    ''' </summary>
    Private Sub wcTickerSET1_ChangeFilterType() Handles wcTickerSET1.ChangeFilterType
        ' Filter changes from a user who is not authorised update neither the caption nor the
        ' template.
        If Authorize = True Then
            SetFilterName()
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FILTER_SYMBOL, wcTickerSET1.FilterSymbol)
            ' UpdateTemplate follows the parameter write so the template picks up the new filter
            ' symbol.
            Me.UpdateTemplate()
        End If
    End Sub
End Class
