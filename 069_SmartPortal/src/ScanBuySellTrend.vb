' Hosts a wcScanBuySellTrend grid control inside a portal module window and connects it to the
' application's shared configuration, permissions and saved layout. NewControl builds the control
' and gives it connection settings and symbol group lists. Assigning an authorized Controller then
' runs LoadTemplate, which applies permission parameters, picks the symbol group from an initial
' value or from saved parameters, fills the sector and industry lists and loads the control. When
' the user changes a selection, the ItemChange handler writes the settings back to the Controller
' under the same keys LoadTemplate reads. RefreshProperties and UpdateColor push display settings
' and colors, and the other handlers pass the control's events to the base module or the main
' portal.
Imports TorneRel.Windows.Forms
Imports TorneRel.Windows.Forms.ScanBuySellTrend
Imports TorneRel.libraries


Public Class ScanBuySellTrend
    Inherits frmMainModule
    ''' <summary>
    ''' The hosted control. It is created in NewControl, and its events reach the handlers at the
    ''' end of the class through WithEvents.
    ''' </summary>
    Friend WithEvents wcScanBuySellTrend1 As wcScanBuySellTrend = Nothing

    ''' <summary>
    ''' Remark button added to the base module's button list. It stays Nothing until the first
    ''' LoadComplete that qualifies, and being set afterwards is what stops the button from being
    ''' added twice.
    ''' </summary>
    Private ToolButton As ButtonItem

    ''' <summary>
    ''' The member names are uppercased and compared with the uppercased permission parameter names
    ''' in SetParamPermission, so renaming a member changes which parameter it picks up.
    ''' </summary>
    Enum ParameterString
        DISPLAY_ADVANCE_MODE
        TEXT_DEFAULT_AVGVAL5
        LIST_OF_COMBO_SYMBOLTYPE
    End Enum
     
    ''' <summary>
    ''' Builds and wires the hosted control. Any exception is logged with the type, method, message
    ''' and line number, and the steps after the failing one are skipped, so the control can be left
    ''' partly configured.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            '09.
            Me.wcScanBuySellTrend1 = New wcScanBuySellTrend
            Me.wcScanBuySellTrend1.Name = "wcScanBuySellTrend1"
            ' Connection settings (user key, proxy, HTTP and SOAP versions, keep-alive, timeout
            ' and URL) are copied from MainConfig before the control is added, so its first
            ' web-service call uses them.
            wcScanBuySellTrend1.KeyAuth = MainConfig.UserID
            wcScanBuySellTrend1.SetIProxy = MainConfig.Myproxy
            wcScanBuySellTrend1.SetMyHttpVersion = MainConfig.ProtocalVersion
            wcScanBuySellTrend1.SetMyKeepAlive = MainConfig.KeepAlive
            wcScanBuySellTrend1.SetMySoapVersion = MainConfig.SoapVersion
            wcScanBuySellTrend1.SetMyTimeOut = MainConfig.TimeoutWS
            wcScanBuySellTrend1.Url = MainConfig.WebService
            wcScanBuySellTrend1.ContextMenuStrip = Me.ContextMenuStrip1
            ' AddControl and RefControl hand the control to the base module. LoadTemplate uses
            ' wcScanBuySellTrend1 without a null check, so this method must have run before an
            ' authorized Controller is assigned.
            Me.AddControl(wcScanBuySellTrend1)
            RefControl = wcScanBuySellTrend1
            wcScanBuySellTrend1.Dock = DockStyle.Fill
            '22.
            wcScanBuySellTrend1.oList.arrListSet50Symbol = mdlMain.arrListSet50Symbol
            wcScanBuySellTrend1.oList.arrListSet100Symbol = mdlMain.arrListSet100Symbol
            wcScanBuySellTrend1.oList.arrListWarrantSymbol = mdlMain.arrListWarrantSymbol
            wcScanBuySellTrend1.oList.arrListDRSymbol = mdlMain.arrListOfSymbolDR
            wcScanBuySellTrend1.oList.arrListDRxSymbol = mdlMain.arrListOfSymbolDRx
            '20150504-----------------------
            wcScanBuySellTrend1.IsSupportDRGroup = True
            '20150504-----------------------
            wcScanBuySellTrend1.oList.arrListETFSymbol = mdlMain.arrListOfSymbolETF
            '20140910-----------------------------
            wcScanBuySellTrend1.oList.arrListLAndIETFSymbol = mdlMain.arrListOfSymbolLIETF
            '20111005-------------------------------------
            wcScanBuySellTrend1.bIsSupportSETTHSIChangeName = mdlMain.bIsSupportSETTHSIChangeName
            wcScanBuySellTrend1.bIsSupportSET50FF = mdlMain.bIsSupportSET50FF
            wcScanBuySellTrend1.bIsSupportSET100FF = mdlMain.bIsSupportSET100FF

            wcScanBuySellTrend1.strSETTHSIUseName = mdlMain.strSETTHSIUseName
            wcScanBuySellTrend1.strSET50FFUseName = mdlMain.strSET50FFUseName
            wcScanBuySellTrend1.strSET100FFUseName = mdlMain.strSET100FFUseName

            wcScanBuySellTrend1.oList.arrListSET50FFSymbol = mdlMain.strListSET50FF
            wcScanBuySellTrend1.oList.arrListSET100FFSymbol = mdlMain.strListSET100FF
            '20140827------------------
            wcScanBuySellTrend1.oList.arrListsSETSymbol = mdlMain.strListsSET
            '----------------------------
            wcScanBuySellTrend1.oList.arrListSETHDSymbol = mdlMain.strListSETHD
            '20111005-------------------------------------
            wcScanBuySellTrend1.oList.arrListSETCLMVSyymbol = mdlMain.strListSETCLMV
            '20120910------------------------------------
            wcScanBuySellTrend1.oList.arrListSETTHSISymbol = mdlMain.strListSETTHSI
            '----------------------------------------
            wcScanBuySellTrend1.oList.arrListSETWBSymbol = mdlMain.strListSETWB

            '20111130---------------------------------
            AddContextMenu()
            '-------------------------
            MyBase.UseQueue(15, False)
            MyBase.AllowDrop = False
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Kept out of XML serialization. Setting the controller stores it in the base class and then,
    ''' only when the module is authorized, runs LoadTemplate. Assigning a controller therefore
    ''' reloads the whole module state.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            If Authorize Then
                LoadTemplate()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Reads this module's entry in dictPermission for FeatureTypeID and applies each known
    ''' parameter to the control. Nothing happens when the feature has no entry. Because the Try
    ''' wraps the whole loop, an exception on one parameter stops the parameters after it from being
    ''' applied.
    ''' </summary>
    Private Sub SetParamPermission()
        Dim clsParamTmp As clsParameters = Nothing
        Try
            If dictPermission.ContainsKey(FeatureTypeID) Then
                clsParamTmp = Nothing
                For i As Integer = 0 To dictPermission.Item(FeatureTypeID).ParamList.Count - 1
                    clsParamTmp = dictPermission.Item(FeatureTypeID).ParamList.Item(i)
                    Select Case clsParamTmp.Name.ToUpper
                        Case ParameterString.DISPLAY_ADVANCE_MODE.ToString.ToUpper
                            ' A value of 0 maps to Unverify and 1 maps to Verify. Any other value,
                            ' for example 2, falls through to Adavnce.
                            If clsParamTmp.Value = 0 Then
                                wcScanBuySellTrend1.DisplayAdvanceMode = enumPermission.Unverify
                            ElseIf clsParamTmp.Value = 1 Then
                                wcScanBuySellTrend1.DisplayAdvanceMode = enumPermission.Verify
                            Else
                                wcScanBuySellTrend1.DisplayAdvanceMode = enumPermission.Adavnce
                            End If
                        Case ParameterString.TEXT_DEFAULT_AVGVAL5.ToString.ToUpper
                            ' Only a numeric value replaces the control's default. For example
                            ' "20" becomes 20.0, while an empty or non-numeric value leaves the
                            ' previous default in place.
                            If IsNumeric(clsParamTmp.Value) Then
                                wcScanBuySellTrend1.DefaultAvgVal5 = CDbl(clsParamTmp.Value)
                            End If
                            'array of combobox type1 
                        Case ParameterString.LIST_OF_COMBO_SYMBOLTYPE.ToString.ToUpper
                            ' The stored list uses "&59" in place of ";", so "SET&59MAI" reaches
                            ' the control as "SET;MAI". An empty value selects "ALL".
                            If clsParamTmp.Value <> "" Then
                                '20160413-Database have same symbol type "~~"
                                wcScanBuySellTrend1.ParamSymbolType = clsParamTmp.Value.Replace("&59", ";")
                            Else
                                wcScanBuySellTrend1.ParamSymbolType = "ALL"
                            End If

                    End Select
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                    System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Restores the control's state and then loads it. Permissions are applied first so
    ''' DefaultAvgVal5 and DisplayAdvanceMode are already set when LoadControl runs. Symbol type and
    ''' sort type are held as strings of enum numbers and converted back with CInt when they are
    ''' assigned.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        SetParamPermission()
        Dim strSymbolType As String = ""
        Dim strIndustry As String = ""
        Dim strSector As String = ""
        Dim strSortType As String = ""
        Dim strAccVol As String = ""
        Dim strAccVal As String = ""
        Dim strAvgVal5 As String = ""
        Dim strAccVolType As String = ""
        Dim strInitialValue As String = ""
        Try
            ' Every saved setting is read from the Controller under the resource keys that the
            ' ItemChange handler writes. A missing setting gives an empty string here.
            strSymbolType = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_TYPE)
            strIndustry = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_INDUSTRY_SYMBOL)
            strSector = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SECTOR_SYMBOL)
            strSortType = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SORT_TYPE)
            strAccVol = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_ACCVOL_VALUE)
            strAccVal = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_ACCVAL_VALUE)
            strAvgVal5 = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_AVGVAL5_VALUE)
            strAccVolType = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_ACCVOL_TYPE)

            strInitialValue = Controller.InitialValue.ToUpper
            If Controller.InitialValue = "" Then
                ' An empty initial value together with no saved symbol type means a first load,
                ' which defaults to ALL sorted by Symbol. Otherwise the saved settings are kept
                ' and the saved accumulated volume is rescaled if the volume display mode has
                ' changed since it was saved.
                If strSymbolType = "" Then
                    wcScanBuySellTrend1.bFirstLoad = True
                    strSymbolType = CInt(enumSymbolType.ALL)
                    strSortType = CInt(enumSortType.Symbol)
                Else
                    strAccVol = SetVolumeToTextBox(strAccVolType, strAccVol)
                End If
            Else
                ' An initial value passed in from outside overrides the saved symbol type. Earlier
                ' cases win, so a configured display name equal to an earlier literal such as
                ' "SET50" never reaches its own case.
                Select Case strInitialValue.ToUpper.Trim
                    Case "SET"
                        strSymbolType = CInt(enumSymbolType.SET)
                    Case "SET50"
                        strSymbolType = CInt(enumSymbolType.Set50)
                    Case "SET100"
                        strSymbolType = CInt(enumSymbolType.Set100)
                    Case "MAI"
                        strSymbolType = CInt(enumSymbolType.MAI)
                    Case "SETHD"
                        strSymbolType = CInt(enumSymbolType.ST)
                    Case "DR"
                        strSymbolType = CInt(enumSymbolType.DR)
                    Case "DRX"
                        strSymbolType = CInt(enumSymbolType.DRx)
                    Case "ETF"
                        strSymbolType = CInt(enumSymbolType.ETF)
                        '20140910-------------------------------
                    Case "L&I ETF"
                        strSymbolType = CInt(enumSymbolType.LIETF)
                    Case "SSET"
                        strSymbolType = CInt(enumSymbolType.sSET)
                    Case "SETCLMV"
                        strSymbolType = CInt(enumSymbolType.SETCLMV)
                    ' The configured display names are compared as they are stored, against the
                    ' uppercased, trimmed input. They match only when they are already in that
                    ' form.
                    Case "SETTHSI", mdlMain.strSETTHSIUseName
                        strSymbolType = CInt(enumSymbolType.SETTHSI)
                        '20140703---------------------------------
                    Case mdlMain.strSET50FFUseName
                        strSymbolType = CInt(enumSymbolType.Set50FF)
                    Case mdlMain.strSET100FFUseName
                        strSymbolType = CInt(enumSymbolType.Set100FF)
                        '31.-----------------------------------------------------
                    Case "SETWB"
                        strSymbolType = CInt(enumSymbolType.SETWB)
                    Case Else
                        ' Any value that is not a known group is looked up as a sector and then as
                        ' an industry, using the uppercased but untrimmed value as the key. A
                        ' value that matches neither falls back to ALL.
                        If mdlMain.dicSector.ContainsKey(strInitialValue) Then
                            strSymbolType = CInt(enumSymbolType.Sector)
                            strSector = strInitialValue
                        ElseIf mdlMain.dicIndustry.ContainsKey(strInitialValue) Then
                            strSymbolType = CInt(enumSymbolType.Industry)
                            strIndustry = strInitialValue
                        Else
                            strSymbolType = CInt(enumSymbolType.ALL)
                        End If
                End Select

                ' The initial value is consumed here, so later reloads return to the saved
                ' parameters. Saved AccVol is used as stored on this path because
                ' SetVolumeToTextBox is not called.
                strSortType = CInt(enumSortType.Symbol)
                wcScanBuySellTrend1.bFirstLoad = True
                Controller.InitialValue = ""
            End If
            wcScanBuySellTrend1.SymbolType = CInt(strSymbolType)
            wcScanBuySellTrend1.Industry = strIndustry
            wcScanBuySellTrend1.Sector = strSector
            wcScanBuySellTrend1.SortType = CInt(strSortType)
            wcScanBuySellTrend1.AccVol = strAccVol
            wcScanBuySellTrend1.AccVal = strAccVal
            wcScanBuySellTrend1.AvgVal5 = strAvgVal5
            ' The sector and industry lists are rebuilt from mdlMain on every load, just before
            ' LoadControl, so the control sees the current dictionaries.
            SetSector()
            SetIndustry()
            wcScanBuySellTrend1.LoadControl()


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                    System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' Brings a saved accumulated volume into line with the current volume display mode and returns
    ''' it. An empty saved type is treated as the current mode, which means no conversion. The
    ''' result is read back from the control, so a non-numeric volume in a conversion branch returns
    ''' whatever AccVol the control already held.
    ''' </summary>
    Private Function SetVolumeToTextBox(ByVal _strAccVolType As String, ByVal _strAccVol As String) As String
        Try
            wcScanBuySellTrend1.DisplayVolume = ConvertFlagOption(MainGeneral.DisplayVolume)

            If _strAccVolType = "" Then
                _strAccVolType = ConvertFlagOption(MainGeneral.DisplayVolume)
            End If
            ' The conversion uses the control's DefaultBoardLot. With a lot of 100, a saved "True"
            ' with value "5" becomes 500 when the current mode differs, and a saved "False" with
            ' value "500" becomes 5. A type such as "true", which CBool accepts but is not exactly
            ' "True", keeps the raw value.
            If ConvertFlagOption(MainGeneral.DisplayVolume) = CBool(_strAccVolType) Then
                wcScanBuySellTrend1.AccVol = _strAccVol
            Else
                If _strAccVolType = "True" Then
                    If IsNumeric(_strAccVol) Then
                        wcScanBuySellTrend1.AccVol = CDbl(_strAccVol) * wcScanBuySellTrend1.DefaultBoardLot
                    End If
                ElseIf _strAccVolType = "False" Then
                    If IsNumeric(_strAccVol) Then
                        wcScanBuySellTrend1.AccVol = CDbl(_strAccVol) / wcScanBuySellTrend1.DefaultBoardLot
                    End If
                Else
                    wcScanBuySellTrend1.AccVol = _strAccVol
                End If
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                    System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
        Return wcScanBuySellTrend1.AccVol

    End Function
    ''' <summary>
    ''' Serializes every sector as "Name;Id" joined by "|" with the trailing separator removed. For
    ''' example, sectors A (1) and B (2) give "A;1|B;2". If there are no sectors, ListOfSector is
    ''' not assigned and keeps its earlier value.
    ''' </summary>
    Private Sub SetSector()
        Dim strSector As String = ""
        Dim clsSe As clsSector
        Try
            If Authorize = False OrElse wcScanBuySellTrend1 Is Nothing Then Exit Sub
            If mdlMain.dicSector IsNot Nothing Then
                For Each clsSe In mdlMain.dicSector.Values
                    strSector &= clsSe.Name & ";" & clsSe.Id & "|"
                Next
            End If
            If strSector <> "" Then
                strSector = strSector.Substring(0, strSector.Length - 1)
                wcScanBuySellTrend1.ListOfSector = strSector
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                  System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Same format as SetSector but built from the industry dictionary. The local variable named
    ''' strSector holds the industry list.
    ''' </summary>
    Private Sub SetIndustry()
        Dim strSector As String = ""
        Dim clsIn As clsIndustry
        Try
            If Authorize = False OrElse wcScanBuySellTrend1 Is Nothing Then Exit Sub
            If mdlMain.dicIndustry IsNot Nothing Then
                For Each clsIn In mdlMain.dicIndustry.Values
                    strSector &= clsIn.Name & ";" & clsIn.Id & "|"
                Next
            End If
            If strSector <> "" Then
                strSector = strSector.Substring(0, strSector.Length - 1)
                wcScanBuySellTrend1.ListOfIndustry = strSector
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                  System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Applies the Controller's per-module display settings. Colors are parsed from HTML strings
    ''' such as "#FFFFFF", so an unparsable value throws and the remaining steps, including the link
    ''' menu, are skipped.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcScanBuySellTrend1 Is Nothing Then Exit Sub
            UpdateDisplayVolume()
            UpdateFlash()
            ' UpdateColor also sets BgColor and GridColor from the global palette, so whichever of
            ' the two methods runs last decides these colors.
            wcScanBuySellTrend1.BgColor = System.Drawing.ColorTranslator.FromHtml(Me.Controller.BgColor)

            wcScanBuySellTrend1.GridColor = System.Drawing.ColorTranslator.FromHtml(Me.Controller.GridColor)
            wcScanBuySellTrend1.FontSize = CInt(Me.Controller.FontSize)
            wcScanBuySellTrend1.FontName = Me.Controller.FontName
            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4
            '20111201--------------------------
            For Each itmDropDown As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case itmDropDown.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink Then
                            itmDropDown.Image = ImageList1.Images(3)
                        Else
                            itmDropDown.Image = Nothing
                        End If

                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 Then
                            itmDropDown.Image = ImageList1.Images(3)
                        Else
                            itmDropDown.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 Then
                            itmDropDown.Image = ImageList1.Images(3)
                        Else
                            itmDropDown.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 Then
                            itmDropDown.Image = ImageList1.Images(3)
                        Else
                            itmDropDown.Image = Nothing
                        End If
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                  System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Copies the global color palette from mdlMain.MainColor onto the control. Nothing happens if
    ''' the control has not been created yet.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcScanBuySellTrend1 Is Nothing Then Exit Sub
            With wcScanBuySellTrend1
                .CeilingColor = mdlMain.MainColor.Ceiling
                .FloorColor = mdlMain.MainColor.Floor
                .UpColor = mdlMain.MainColor.Up
                .NoChgColor = mdlMain.MainColor.NoChg
                .DownColor = mdlMain.MainColor.Down
                .ValueColor = mdlMain.MainColor.Value
                .BgColor = mdlMain.MainColor.Bg
                .GridColor = mdlMain.MainColor.Grid
                .HeaderBgColor = mdlMain.MainColor.HeaderBg
                .SortHeaderBgColor = mdlMain.MainColor.SortHeaderBg
                .FontHeaderColor = mdlMain.MainColor.FontHeader
                .VolumeColor = mdlMain.MainColor.Volume
                .FlashColor = mdlMain.MainColor.Flash
                .BuyColor = mdlMain.MainColor.Buy
                .SellColor = mdlMain.MainColor.Sell
                .BgComboBoxColor = mdlMain.MainColor.BgColorComboBox
                .FontComboBoxColor = mdlMain.MainColor.FontColorComboBox
                .BgToolStripColor = mdlMain.MainColor.BgColorToolStrip
                .FontToolStripColor = mdlMain.MainColor.FontColorToolStrip
                .BgTextBoxColor = mdlMain.MainColor.BgColorTextBox
                .FontTextBoxColor = MainColor.FontColorTextBox
                .ToolStripRenderMode = mdlMain.MainColor.RenderModeClient
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub
    '20111130
    Protected Overloads Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub
    ''' <summary>
    ''' Called when the global volume display flag changes. SetVolumeToTextBox sets the same
    ''' property during LoadTemplate.
    ''' </summary>
    Public Overrides Sub UpdateDisplayVolume()
        If wcScanBuySellTrend1 IsNot Nothing Then
            wcScanBuySellTrend1.DisplayVolume = ConvertFlagOption(MainGeneral.DisplayVolume)
        End If
    End Sub
    Public Overrides Sub UpdateFlash()
        If wcScanBuySellTrend1 IsNot Nothing Then
            wcScanBuySellTrend1.Flash = ConvertFlagOption(MainGeneral.Flash)
        End If
    End Sub

    Public Overrides Sub UpdateAutoComplete()

    End Sub

    Private Sub wcScanBuySellTrend1_Active() Handles wcScanBuySellTrend1.Active
        MyBase.Active()
    End Sub

    ''' <summary>
    ''' Only non-empty symbols are handled. Column 2 opens the symbol's graph and column 3 sends the
    ''' symbol to linked modules, and other columns do nothing.
    ''' </summary>
    Private Sub wcScanBuySellTrend1_DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer) Handles wcScanBuySellTrend1.DoubleClickColumn
        If Symbol <> "" Then
            If Col = 2 Then
                mdiPortal.OpenGraph(Symbol)
            ElseIf Col = 3 Then
                ' The first enabled link, in order 1 to 4, is used. If none is enabled,
                ' LinkModuleNumber is -1 and nothing is sent.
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
                ' The worker receives "SET;" plus the trimmed symbol, so " PTT " becomes
                ' "SET;PTT". If the worker is busy, the click is dropped rather than queued.
                If LinkModuleNumber <> -1 AndAlso Not mdiPortal.bgWorkerSendSymbolLink.IsBusy Then
                    mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET;" & Symbol.Trim)
                End If
            End If
        End If
    End Sub

    Private Sub wcScanBuySellTrend1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcScanBuySellTrend1.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    ''' <summary>
    ''' Saves the user's current selections under the keys LoadTemplate reads back. The volume type
    ''' is stored as CStr of DisplayVolume, for example "True", which SetVolumeToTextBox compares
    ''' against on the next load.
    ''' </summary>
    Private Sub wcScanBuySellTrend1_ItemChange(ByVal SymbolType As enumSymbolType, ByVal Industry As String, ByVal Sector As String, ByVal SortType As enumSortType, ByVal AccVol As String, ByVal AccVal As String, ByVal AvgVal5 As String) Handles wcScanBuySellTrend1.ItemChange
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_TYPE, CInt(SymbolType))
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_INDUSTRY_SYMBOL, Industry)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SECTOR_SYMBOL, Sector)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SORT_TYPE, CInt(SortType))
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_ACCVOL_VALUE, AccVol)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_ACCVAL_VALUE, AccVal)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_AVGVAL5_VALUE, AvgVal5)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_ACCVOL_TYPE, CStr(wcScanBuySellTrend1.DisplayVolume))
    End Sub

    ''' <summary>
    ''' The base handler runs first. The remark button is created only once and not in Verify mode,
    ''' and its text takes AvgVal5 as it was at that moment, so later changes to AvgVal5 do not
    ''' update it.
    ''' </summary>
    Private Sub wcScanBuySellTrend1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcScanBuySellTrend1.LoadComplete
        MyBase.LoadComplete(Symbol, TypeSymbol)
        Try
            If ToolButton Is Nothing AndAlso wcScanBuySellTrend1.DisplayAdvanceMode <> enumPermission.Verify Then
                ToolButton = New ButtonItem
                With ToolButton
                    .Text = "* Remark : Excluding stock having average value 5 consecutive days < Bt " & wcScanBuySellTrend1.AvgVal5 & " Million."
                    .isCheckbox = True
                    .isTitleText = True
                    .BackColor = Nothing
                    .BorderColor = Nothing
                    .FontOfText = New Font("Arial", 8)
                    .ForeColor = MainColor.FontRemark
                End With
                MyBase.ListButtons.Add(ToolButton)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Passes the tooltip state to the main portal once the control exists.
    ''' </summary>
    Private Sub wcScanBuySellTrend1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcScanBuySellTrend1.MouseLeaveColumn
        Try
            If wcScanBuySellTrend1 Is Nothing Then Exit Sub
            mdiPortal.MouseLeaveColumn(bTooltimActive)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                    System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Passes the control's PictureBox and the hovered column name to the main portal.
    ''' </summary>
    Private Sub wcScanBuySellTrend1_MouseOverColumn(ByVal strColumn As String) Handles wcScanBuySellTrend1.MouseOverColumn
        Try
            If wcScanBuySellTrend1 Is Nothing Then Exit Sub
            mdiPortal.MouseOverColumn(wcScanBuySellTrend1.PictureBox, strColumn)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                    System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcScanBuySellTrend1_OpenWith(ByVal Symbol As String) Handles wcScanBuySellTrend1.OpenWith
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    Private Sub wcScanBuySellTrend1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcScanBuySellTrend1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub

    ''' <summary>
    ''' Forwards the control's request to start a web-service fetch to the base module's StartGetWs.
    ''' </summary>
    Private Sub wcScanBuySellTrend1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcScanBuySellTrend1.StartGetWs
        StartGetWs(Symbol, TypeSymbol)
    End Sub


End Class
