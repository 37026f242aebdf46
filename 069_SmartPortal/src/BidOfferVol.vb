' Hosts a wcBidOfferVol control in a frmMainModule window, fills it from global configuration,
' symbol lists and permissions, and passes its events on to the portal. NewControl builds and
' configures the control. The Controller setter then runs LoadTemplate when Authorize is set;
' LoadTemplate chooses a saved symbol or a SET/TFEX type and calls LoadControl. Events raised by
' the control feed back into this class: GetParameter reaches AssignParameter, ItemChange saves
' the choice to the Controller, and LoadComplete sets FeatureTypeId. LoadTemplate and several
' handlers use wcBidOfferVol1 without a Nothing check, so they rely on NewControl having run
' first.
Imports SmartPortal.Constant
Imports prjBidOfferVol
Public Class BidOfferVol
    Inherits frmMainModule

    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind to this control once NewControl assigns it.
    ''' Until then it is Nothing, which is why several members return early when it is unset.
    ''' </summary>
    Friend WithEvents wcBidOfferVol1 As wcBidOfferVol

    ''' <summary>
    ''' Pushes encoded timing and display settings into the control. Each value is decoded and
    ''' applied only when its source returned a non-empty string, so a missing setting leaves the
    ''' control's own default in place.
    ''' </summary>
    Private Sub SetToGetAtoAtcTime()
        Dim strATOATCTimeEncode As String = ""
        Dim strMPTimeEncode As String = ""
        Try
            ' Needed because NewControl calls this method, and it must do so only after it has
            ' created the control.
            If wcBidOfferVol1 Is Nothing Then Exit Sub
            strATOATCTimeEncode = GetATOATCTIME()
            If strATOATCTimeEncode <> "" Then
                wcBidOfferVol1.SetAtoAtcTime(Decode(strATOATCTimeEncode))
            End If
            strMPTimeEncode = GetMPTIME()
            If strMPTimeEncode <> "" Then
                wcBidOfferVol1.SetTradingHours(Decode(strMPTimeEncode))
            End If
            strATOATCTimeEncode = ""
            ' The same variable is reused here for a second, unrelated value: the ATO_ATC display
            ' text read from the ATO_ATC_TIME permission.
            strATOATCTimeEncode = GetValuePermission(FeatureType.ATO_ATC_TIME, "TEXT_DISPLAY_ATO_ATC")
            If strATOATCTimeEncode <> "" Then
                strATOATCTimeEncode = Decode(strATOATCTimeEncode)
                wcBidOfferVol1.InitialDisplayATOATC(strATOATCTimeEncode)
            End If
            ' Seeds the control with the shared market status. wcBidOfferVol1_GetDateTimeServer
            ' refreshes it later, and wcBidOfferVol1_LoadComplete copies it back for SET symbols.
            wcBidOfferVol1.CurMarketStatus = m_SET.CurMarketStatus
            Dim MPDefaultValue As String = "P1;MP|P2;MP|PN;MP|PT;MP"
            ' The permission value replaces the literal assigned on the line above.
            ' InitialDisplayMP is then called only when the permission value is non-empty.
            MPDefaultValue = GetValuePermission(FeatureType.MP_TIME, "TEXT_DISPLAY_MP")
            If MPDefaultValue <> "" Then
                wcBidOfferVol1.InitialDisplayMP(Decode(MPDefaultValue))
            End If
        Catch ex As Exception
            ' Writes the declaring type, method, message and error line number to the log and
            ' swallows the exception, so the caller carries on. The same pattern closes most
            ' methods in this class.
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Builds the hosted control, and the order of steps matters here. The control must exist
    ''' before SetToGetAtoAtcTime runs, and RefControl must be set before MyBase.AddContextMenu.
    ''' Every exception in this method is logged rather than raised, so a failure can leave the
    ''' window without a working control.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                .wcBidOfferVol1 = New wcBidOfferVol()
                .wcBidOfferVol1.Name = "wcBidOfferVol1"
                .wcBidOfferVol1.KeyAuth = MainConfig.UserID

                ' Called here, after the control is created on the line above; otherwise its
                ' Nothing check would make it do nothing.
                SetToGetAtoAtcTime()

                ' Passes the web-service connection settings (proxy, timeout, SOAP and HTTP
                ' versions, keep-alive, URL) from MainConfig to the control.
                .wcBidOfferVol1.SetIProxy = MainConfig.Myproxy
                .wcBidOfferVol1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcBidOfferVol1.SetMySoapVersion = MainConfig.SoapVersion
                .wcBidOfferVol1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcBidOfferVol1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcBidOfferVol1.URL = MainConfig.WebService
                .wcBidOfferVol1.SymbolListSet = arrSymbolListSet
                .wcBidOfferVol1.SymbolListTfex = arrSymbolListTfex

                .wcBidOfferVol1.ContextMenuStrip = ContextMenuStrip1
                .wcBidOfferVol1.Dock = DockStyle.Fill
                ' The control fills the module window. Assigning RefControl right after adding it
                ' lets the base class reach the hosted control when it builds the context menu.
                .AddControl(.wcBidOfferVol1)
                RefControl = .wcBidOfferVol1
                MyBase.AddContextMenu()
                .wcBidOfferVol1.TimeServer = MainConfig.DateTimeServer
                .wcBidOfferVol1.oListOfSymbolDRx = arrListOfSymbolDRx
                .wcBidOfferVol1.dictSymbolSecnum = dictSymbolSecnum
                ' Order-book-state support is read once here. It changes only if NewControl runs
                ' again.
                .wcBidOfferVol1.SupportOrderBookState = GetFlagSupportOrderBookState()
                UseQueue(1, False)
                'generate new setcolor
                AddSetColorControls()
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    'tracking 2015-179
    Private Sub AddSetColorControls()
        Try
            If Not Authorize Then Exit Sub
            ControlComboBoxs = New List(Of ComboBox)
            ControlComboBoxs.Add(wcBidOfferVol1.ComBoBox)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' Filters incoming messages before the base class handles them. A message is dropped if
    ''' CheckMsg rejects its type, or if it names a symbol other than the one shown. A message with
    ''' an empty Symbol always passes through to the base.
    ''' </summary>
    Public Overrides Sub DataInText(Text As String, MsgType As String, Symbol As String)
        '2006-036
        Try
            If Not CheckMsg(MsgType) Then Exit Sub
            If Symbol <> "" AndAlso wcBidOfferVol1.SymbolList <> Symbol Then Exit Sub
            MyBase.DataInText(Text, MsgType, Symbol)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the symbol combo box from the current permissions. The Items list is cleared first
    ''' so repeated calls do not add duplicates. Without either BidOfferVolume permission the list
    ''' stays empty and the autocomplete source is left as it was.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        Try
            If wcBidOfferVol1 Is Nothing Then Exit Sub
            wcBidOfferVol1.ComBoBox.Items.Clear()
            ' Chooses the autocomplete source by the pair of permissions held: both features give
            ' the combined SET and TFEX source, and a single feature gives its own source.
            If dictPermission.ContainsKey(FeatureType.BidOfferVolume) AndAlso dictPermission.ContainsKey(FeatureType.BidOfferVolumeTFEX) Then
                wcBidOfferVol1.ComBoBox.AutoCompleteCustomSource = AutoCPCustomSourceSetAndTFEX
            ElseIf dictPermission.ContainsKey(FeatureType.BidOfferVolume) Then
                wcBidOfferVol1.ComBoBox.AutoCompleteCustomSource = AutoCPCustomSourceSet
            ElseIf dictPermission.ContainsKey(FeatureType.BidOfferVolumeTFEX) Then
                wcBidOfferVol1.ComBoBox.AutoCompleteCustomSource = AutoCPCustomSourceTFEX
            End If
            If dictPermission.ContainsKey(FeatureType.BidOfferVolume) Then
                ' Only the exact value "N" gives the full SET list; any other ExcludeDW value uses
                ' the list with DW symbols excluded.
                If MainGeneral.ExcludeDW = "N" Then
                    wcBidOfferVol1.ComBoBox.Items.AddRange(arrSymbolListSet.ToArray)
                Else
                    wcBidOfferVol1.ComBoBox.Items.AddRange(arrSymbolListSetMaiExcludeDW.ToArray)
                End If
            End If
            ' With TFEX permission, future symbols are added and then option symbols, after any
            ' SET symbols.
            If dictPermission.ContainsKey(FeatureType.BidOfferVolumeTFEX) Then
                wcBidOfferVol1.ComBoBox.Items.AddRange(arrListTfexFutureSymbol.ToArray)
                wcBidOfferVol1.ComBoBox.Items.AddRange(arrListTfexOptionSymbol.ToArray)
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Kept out of XML serialization. Setting the controller is what triggers template loading, and
    ''' only for authorized modules.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore>
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(value As ModuleController)
            MyBase.Controller = value
            If Authorize Then
                LoadTemplate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decides what the control shows when a template is loaded. A saved symbol is kept only if it
    ''' appears in a known list and the matching permission is held. Otherwise the InitialValue is
    ''' used. When there is still no symbol, the window falls back to a SET or TFEX type.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            Dim Symbol As String = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Nothing)
            ' Example: a saved SET symbol without BidOfferVolume permission is cleared here. The
            ' same happens to a symbol found in neither the SET list nor the TFEX future and
            ' option lists.
            If arrSymbolListSet.Contains(Symbol) Then
                If Not dictPermission.ContainsKey(FeatureType.BidOfferVolume) Then Symbol = ""
            ElseIf arrListTfexFutureSymbol.Contains(Symbol) OrElse arrListTfexOptionSymbol.Contains(Symbol) Then
                If Not dictPermission.ContainsKey(FeatureType.BidOfferVolumeTFEX) Then Symbol = ""
            Else
                Symbol = ""
            End If

            ' InitialValue is used only when no valid saved symbol exists. Given "ABC:1", the part
            ' before the first colon ("ABC") becomes the symbol, and this form's FormID is
            ' recorded as the template's UniqID_BidVol. That record lets
            ' wcBidOfferVol1_OpenBidOffPVol reuse this window later. A value without a colon is
            ' used whole.
            If Symbol = "" AndAlso Controller.InitialValue <> "" Then
                If InStr(Controller.InitialValue, ":") > 0 Then
                    TemplateList.ActiveTemplate.UniqID_BidVol = Controller.FormID
                    Symbol = Controller.InitialValue.Split(":"c)(0)
                Else
                    Symbol = Controller.InitialValue
                End If
            End If

            If Symbol <> "" Then
                wcBidOfferVol1.SymbolList = Symbol
            Else
                ' The saved type is an integer string, written by the lines just below and by
                ' wcBidOfferVol1_ItemChange. It is converted back to the enum here. With no saved
                ' type, the Controller's FeatureTypeId decides. If neither matches, the control's
                ' current type is kept.
                Dim BidOfferVolType As String = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_BIDOFFERVOL_TYPE, Nothing)
                If BidOfferVolType <> "" Then
                    wcBidOfferVol1.BidOfferVolType = CType(CInt(BidOfferVolType), prjBidOfferVol.enumBidOfferVolType)
                ElseIf Controller.FeatureTypeId = FeatureType.BidOfferVolume Then
                    wcBidOfferVol1.BidOfferVolType = prjBidOfferVol.enumBidOfferVolType.en_BidOfferVol_SET
                ElseIf Controller.FeatureTypeId = FeatureType.BidOfferVolumeTFEX Then
                    wcBidOfferVol1.BidOfferVolType = prjBidOfferVol.enumBidOfferVolType.en_BidOfferVol_TFEX
                End If
                ' Saves the chosen type and clears the saved symbol, so the next load takes the
                ' same type-only path. AssignParameter("") then selects the permission by type
                ' rather than by symbol.
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_BIDOFFERVOL_TYPE, CStr(CInt(wcBidOfferVol1.BidOfferVolType)))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, "")
                AssignParameter("")
            End If
            wcBidOfferVol1.dictIPO = dictIPO

            ' LoadControl runs last, after the symbol or type and the IPO dictionary have been
            ' set.
            wcBidOfferVol1.LoadControl()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Protected Overrides Sub ContextMenuStrip1_ItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub

    ''' <summary>
    ''' Each Update method maps a MainGeneral flag through ConvertFlagOption and does nothing while
    ''' the control has not been created.
    ''' </summary>
    Public Overrides Sub UpdateDisplayVolume()
        If wcBidOfferVol1 IsNot Nothing Then wcBidOfferVol1.DisplayVolume = ConvertFlagOption(MainGeneral.DisplayVolume)
    End Sub
    Public Overrides Sub UpdateFlash()
        If wcBidOfferVol1 IsNot Nothing Then
            wcBidOfferVol1.Flash = ConvertFlagOption(MainGeneral.Flash)
            wcBidOfferVol1.FlashBidOffVol = ConvertFlagOption(MainGeneral.Flash)
        End If

    End Sub
    Public Overrides Sub UpdateAutoComplete()
        If wcBidOfferVol1 IsNot Nothing Then wcBidOfferVol1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
    End Sub
    ''' <summary>
    ''' Copies the Controller's saved appearance into the control. BgColor and GridColor are HTML
    ''' colour strings, and FontSize must convert to an integer, or the rest of the refresh is
    ''' skipped and the error is logged.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcBidOfferVol1 Is Nothing Then Exit Sub

            UpdateDisplayVolume()
            wcBidOfferVol1.BgColor = Drawing.ColorTranslator.FromHtml(Controller.BgColor)
            wcBidOfferVol1.GridColor = Drawing.ColorTranslator.FromHtml(Controller.GridColor)
            wcBidOfferVol1.FontSize = CInt(Controller.FontSize)
            wcBidOfferVol1.FontName = Controller.FontName

            wcBidOfferVol1.BidOffVolUpColor = BidOffVolUpColor
            wcBidOfferVol1.BidOffVolDownColor = BidOffVolDownColor

            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4
            ' Link menu items are matched by their display text from resources. Image 3 of
            ' ImageList1 marks each link that is switched on, and an item for a switched-off link
            ' has its image removed. Items whose text matches none of the four links are left
            ' alone.
            For Each mnu As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Dim MenuText As String = mnu.Text
                If MenuText = My.Resources.resContextMenu.TEXT_MENU_LINK_1 Then
                    If FormLink Then
                        mnu.Image = ImageList1.Images(3)
                    Else
                        mnu.Image = Nothing
                    End If
                ElseIf MenuText = My.Resources.resContextMenu.TEXT_MENU_LINK_2 Then
                    If FormLink2 Then
                        mnu.Image = ImageList1.Images(3)
                    Else
                        mnu.Image = Nothing
                    End If
                ElseIf MenuText = My.Resources.resContextMenu.TEXT_MENU_LINK_3 Then
                    If FormLink3 Then
                        mnu.Image = ImageList1.Images(3)
                    Else
                        mnu.Image = Nothing
                    End If
                ElseIf MenuText = My.Resources.resContextMenu.TEXT_MENU_LINK_4 Then
                    If FormLink4 Then
                        mnu.Image = ImageList1.Images(3)
                    Else
                        mnu.Image = Nothing
                    End If
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Sets the control's Parameter from the BBO_NUM entry of the relevant permission. With a
    ''' symbol, the permission is chosen by the list containing that symbol; with no symbol, it is
    ''' chosen by the control's SET/TFEX type.
    ''' </summary>
    Private Sub AssignParameter(Optional Symbol As String = "")
        Try
            Dim oPermission As clsPermission = Nothing
            Dim IsBBO As Boolean = False
            If Symbol <> "" Then
                If arrSymbolListSet.Contains(Symbol) Then
                    If dictPermission.ContainsKey(FeatureType.BidOfferVolume) Then oPermission = dictPermission.Item(FeatureType.BidOfferVolume)
                ElseIf arrSymbolListTfex.Contains(Symbol) Then
                    If dictPermission.ContainsKey(FeatureType.BidOfferVolumeTFEX) Then oPermission = dictPermission.Item(FeatureType.BidOfferVolumeTFEX)
                End If
            Else
                If wcBidOfferVol1.BidOfferVolType = prjBidOfferVol.enumBidOfferVolType.en_BidOfferVol_SET Then
                    If dictPermission.ContainsKey(FeatureType.BidOfferVolume) Then oPermission = dictPermission.Item(FeatureType.BidOfferVolume)
                ElseIf wcBidOfferVol1.BidOfferVolType = prjBidOfferVol.enumBidOfferVolType.en_BidOfferVol_TFEX Then
                    If dictPermission.ContainsKey(FeatureType.BidOfferVolumeTFEX) Then oPermission = dictPermission.Item(FeatureType.BidOfferVolumeTFEX)
                End If
            End If

            If oPermission IsNot Nothing Then
                Dim i As Integer = 0
                ' Names are compared in upper case, so "bbo_num" with value "10" gives Parameter =
                ' 10. If more than one numeric BBO_NUM entry exists, the last one wins.
                ' Non-numeric values are skipped.
                For i = 0 To oPermission.ParamList.Count - 1
                    If oPermission.ParamList(i).Name.ToUpper = "BBO_NUM" AndAlso IsNumeric(oPermission.ParamList(i).Value) Then
                        wcBidOfferVol1.Parameter = CInt(oPermission.ParamList(i).Value)
                        IsBBO = True
                    End If
                Next
            End If

            ' The fallback of 5 applies whenever no permission was found or no numeric BBO_NUM
            ' entry exists, including when the symbol is in neither list.
            If Not IsBBO Then wcBidOfferVol1.Parameter = 5

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Applies the shared MainColor palette and the bid/offer volume colours to the control.
    ''' MyBase.UpdateColor sits outside the Try, so it still runs if setting the control's colours
    ''' fails.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcBidOfferVol1 Is Nothing Then Exit Sub
            With wcBidOfferVol1
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .DownColor = MainColor.Down
                .VolumeColor = MainColor.Volume
                .CeilingColor = MainColor.Ceiling
                .FloorColor = MainColor.Floor
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .FontHeaderColor = MainColor.FontHeader
                .BidOffVolUpColor = BidOffVolUpColor
                .BidOffVolDownColor = BidOffVolDownColor
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        MyBase.UpdateColor()
    End Sub
    Private Sub wcBidOfferVol1_Activated() Handles wcBidOfferVol1.Activated
        MyBase.Active()
    End Sub


    Private Sub wcBidOfferVol1_DoubleClickColumn(Symbol As String, Row As Byte, Col As Byte) Handles wcBidOfferVol1.DoubleClickColumn
        ' Only a double-click on row 2, column 2 with a non-empty symbol opens the graph. Every
        ' other cell is ignored here.
        If Symbol <> "" AndAlso Col = 2 AndAlso Row = 2 Then
            mdiPortal.OpenGraph(Symbol)
        End If
    End Sub

    Private Sub wcBidOfferVol1_Drag(Symbol As String, Color As System.Drawing.Color) Handles wcBidOfferVol1.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    ''' <summary>
    ''' Answers the control's request for current server time and market status. Does nothing while
    ''' the module is not authorized.
    ''' </summary>
    Private Sub wcBidOfferVol1_GetDateTimeServer() Handles wcBidOfferVol1.GetDateTimeServer
        If Not Authorize Then Exit Sub
        wcBidOfferVol1.TimeServer = MainConfig.DateTimeServer
        wcBidOfferVol1.CurMarketStatus = m_SET.CurMarketStatus
    End Sub

    ''' <summary>
    ''' A symbol found in dicSET takes its Title, and otherwise its SerieName from dicTFEXALL. SET
    ''' wins if the symbol appears in both. An empty or unknown symbol clears the name.
    ''' </summary>
    Private Sub wcBidOfferVol1_GetFullName(Symbol As String) Handles wcBidOfferVol1.GetFullName
        Try
            If Symbol = "" Then
                wcBidOfferVol1.FullName = ""
                Exit Sub
            End If

            If dicSET.ContainsKey(Symbol) Then
                wcBidOfferVol1.FullName = dicSET(Symbol).Title
            ElseIf dicTFEXALL.ContainsKey(Symbol) Then
                wcBidOfferVol1.FullName = dicTFEXALL(Symbol).SerieName

            Else
                wcBidOfferVol1.FullName = ""
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    Private Sub wcBidOfferVol1_GetParameter(Symbol As String) Handles wcBidOfferVol1.GetParameter
        AssignParameter(Symbol)
    End Sub

    ''' <summary>
    ''' Saves the new symbol, plus the type as an integer string, so LoadTemplate can restore them.
    ''' The type is read from the control, not from the event argument.
    ''' </summary>
    Private Sub wcBidOfferVol1_ItemChange(Symbol As String, BidOfferVolType As prjBidOfferVol.enumBidOfferVolType) Handles wcBidOfferVol1.ItemChange
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Symbol)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_BIDOFFERVOL_TYPE, CStr(CInt(wcBidOfferVol1.BidOfferVolType)))
    End Sub

    ''' <summary>
    ''' The base LoadComplete receives the symbol unchanged. The trimmed, upper-cased copy only
    ''' decides whether to update FeatureTypeId. Any TypeSymbol other than "SET" counts as TFEX, and
    ''' only a SET load copies the control's market status back to the shared m_SET.
    ''' </summary>
    Private Sub wcBidOfferVol1_LoadComplete(Symbol As String, TypeSymbol As String) Handles wcBidOfferVol1.LoadComplete
        LoadComplete(Symbol, TypeSymbol)
        Symbol = Symbol.Trim.ToUpper
        If Symbol <> "" Then

            If TypeSymbol.Trim() = "SET" Then
                Controller.FeatureTypeId = FeatureType.BidOfferVolume
                m_SET.CurMarketStatus = wcBidOfferVol1.CurMarketStatus
            Else
                Controller.FeatureTypeId = FeatureType.BidOfferVolumeTFEX
            End If

        End If
    End Sub
    Private Sub wcBidOfferVol1_MouseLeaveColumn(bTooltimActive As Boolean) Handles wcBidOfferVol1.MouseLeaveColumn
        Try
            If wcBidOfferVol1 Is Nothing Then Exit Sub
            mdiPortal.MouseLeaveColumn(bTooltimActive)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcBidOfferVol1_MouseOverColumn(strColumn As String, obj As Object) Handles wcBidOfferVol1.MouseOverColumn
        Try
            If wcBidOfferVol1 Is Nothing Then Exit Sub
            ' Column identifiers that are numeric produce no tooltip. When the control supplies no
            ' object, its PictureBox is used as the tooltip's anchor.
            If IsNumeric(strColumn) Then Exit Sub
            If obj Is Nothing Then
                mdiPortal.MouseOverColumn(wcBidOfferVol1.PictureBox, strColumn)
            Else
                mdiPortal.MouseOverColumn(obj, strColumn)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Shows a symbol in another bid/offer window. The window whose FormID matches the parent
    ''' template's UniqID_BidVol is reused when it is found; otherwise a new form is created. A SET
    ''' symbol needs both a dicSET entry and BidOfferVolume permission; any other symbol goes to the
    ''' TFEX branch when TFEX permission is held.
    ''' </summary>
    Private Sub wcBidOfferVol1_OpenBidOffPVol(Symbol As String) Handles wcBidOfferVol1.OpenBidOffPVol
        Try
            If Symbol = "" Then Exit Sub
            Dim uniqID As String = TemplateList.GetTemplateByName(Controller.ParentTemplate).UniqID_BidVol
            If dicSET.ContainsKey(Symbol) AndAlso dictPermission.ContainsKey(FeatureType.BidOfferVolume) Then
                If uniqID = "" Then
                    ' The new form receives the symbol followed by ":", the same shape
                    ' LoadTemplate looks for in InitialValue when it records UniqID_BidVol.
                    CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolume, 5, 5, 50, 50, False, Symbol & ":", False)
                Else
                    Try
                        ' The cast assumes the matching window is a BidOfferVol. Any exception
                        ' here is swallowed, and the code falls through to create a new form.
                        For Each WindowsList As ModuleController In TemplateList.GetTemplateByName(Controller.ParentTemplate).Windows
                            If WindowsList.FormID = uniqID Then
                                CType(WindowsList.Form, BidOfferVol).wcBidOfferVol1.SymbolList = Symbol
                                CType(WindowsList.Form, BidOfferVol).Active()
                                Exit Sub
                            End If
                        Next
                    Catch ex As Exception
                    End Try
                    CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolume, 5, 5, 50, 50, False, Symbol & ":", False)
                End If
            ElseIf dictPermission.ContainsKey(FeatureType.BidOfferVolumeTFEX) Then
                If uniqID = "" Then
                    CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolumeTFEX, 5, 5, 50, 50, False, Symbol & ":", False)
                Else
                    Try
                        For Each WindowsList As ModuleController In TemplateList.GetTemplateByName(Controller.ParentTemplate).Windows
                            If WindowsList.FormID = uniqID Then
                                CType(WindowsList.Form, BidOfferVol).wcBidOfferVol1.SymbolList = Symbol
                                CType(WindowsList.Form, BidOfferVol).Active()
                                Exit Sub
                            End If
                        Next
                    Catch ex As Exception
                    End Try
                    CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolumeTFEX, 5, 5, 50, 50, False, Symbol & ":", False)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' The net profit, dividend and fundamental menu items are enabled only for symbols found in
    ''' dicSET after trimming and upper-casing. The symbol is then passed on to SetValue_OpenWith
    ''' unchanged.
    ''' </summary>
    Private Sub wcBidOfferVol1_OpenWith(Symbol As String) Handles wcBidOfferVol1.OpenWith
        If Not dicSET.ContainsKey(Symbol.Trim.ToUpper) Then
            NetProfitToolStripMenuItem.Enabled = False
            DividendAnalysisToolStripMenuItem.Enabled = False
            FundamentalToolStripMenuItem.Enabled = False
        Else
            NetProfitToolStripMenuItem.Enabled = True
            DividendAnalysisToolStripMenuItem.Enabled = True
            FundamentalToolStripMenuItem.Enabled = True
        End If

        SetValue_OpenWith(Symbol)
    End Sub

    Private Sub wcBidOfferVol1_SendBidOff(Symbol As String, Value As String, Type As String) Handles wcBidOfferVol1.SendBidOff
        Try
            ' Only a non-empty symbol is passed on to the portal together with the clicked value
            ' and its type.
            If Symbol <> "" Then
                mdiPortal.SetValueToKETrade(Symbol, Value, Type)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    Private Sub wcBidOfferVol1_SendErrorMsg(SubName As String, ErrorMsg As String) Handles wcBidOfferVol1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub

    Private Sub wcBidOfferVol1_StartGetWs(Symbol As String, TypeSymbol As String) Handles wcBidOfferVol1.StartGetWs
        StartGetWs(Symbol, TypeSymbol)
    End Sub
    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub

    ''' <summary>
    ''' When the form is shown, the caption is set from the control's type: SET gives the SET
    ''' caption, and every other type gives the TFEX caption. LoadComplete is then called with an
    ''' empty symbol in both branches, whether or not the control already holds a symbol. Nothing
    ''' happens when the control was never created.
    ''' </summary>
    Private Sub BidOfferVol_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Dim strTypeSymbol As String = ""
            If wcBidOfferVol1 IsNot Nothing AndAlso wcBidOfferVol1.SymbolList = "" Then
                If wcBidOfferVol1.BidOfferVolType = prjBidOfferVol.enumBidOfferVolType.en_BidOfferVol_SET Then
                    strTypeSymbol = "SET"
                    Controller.Caption = My.Resources.resWindow.TEXT_WND_BIDOFFER_PVOL
                Else
                    strTypeSymbol = "TFEX"
                    Controller.Caption = My.Resources.resWindow.TEXT_WND_BIDOFFER_PVOL_TFEX
                End If
                LoadComplete("", strTypeSymbol)
            ElseIf wcBidOfferVol1 IsNot Nothing AndAlso wcBidOfferVol1.SymbolList <> "" Then
                If wcBidOfferVol1.BidOfferVolType = prjBidOfferVol.enumBidOfferVolType.en_BidOfferVol_SET Then
                    strTypeSymbol = "SET"
                    Controller.Caption = My.Resources.resWindow.TEXT_WND_BIDOFFER_PVOL
                Else
                    strTypeSymbol = "TFEX"
                    Controller.Caption = My.Resources.resWindow.TEXT_WND_BIDOFFER_PVOL_TFEX
                End If
                LoadComplete("", strTypeSymbol)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
End Class
