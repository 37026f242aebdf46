' Hosts a net profit margin analysis control inside a module window and connects it to the
' application's web service settings, colours and symbol lists. Setting Controller calls
' LoadTemplate. LoadTemplate either restores the control from parameters already saved on the
' controller or, on first use, takes the symbol from the controller's initial value and writes a
' starting set of parameters. Control events such as LoadComplete, ItemChange and ShowFiscal write
' the current state back to the controller, so the next LoadTemplate can restore it. NewControl
' must create the control field first; several later members check it for Nothing, but
' LoadTemplate and the event handlers do not.
Option Strict Off
Option Explicit On

Imports TorneRel.Windows.Forms.PercentNetProfitMarginAnalysis
Public Class PerNetProfitMarginAnalysis
	Inherits frmMainModule

	''' <summary>
	''' Created in NewControl rather than at declaration, so it stays Nothing until NewControl runs;
	''' the WithEvents binding attaches the Handles clauses below once the field is assigned.
	''' </summary>
	Friend WithEvents wcPercentNetProfitMarginAnalysis1 As wcPercentNetProfitMarginAnalysis
	Public Overrides Sub NewControl()
		Try
			With Me
				.wcPercentNetProfitMarginAnalysis1 = New wcPercentNetProfitMarginAnalysis()
				.wcPercentNetProfitMarginAnalysis1.Name = "wcPercentNetProfitMarginAnalysis1"
				' The web service settings are copied onto the control before it is added and
				' shown, so its first request already uses the configured proxy, HTTP and SOAP
				' versions, keep-alive and timeout.
				.wcPercentNetProfitMarginAnalysis1.KeyAuth = MainConfig.UserID
				.wcPercentNetProfitMarginAnalysis1.SetIProxy = MainConfig.Myproxy
				.wcPercentNetProfitMarginAnalysis1.SetMyHttpVersion = MainConfig.ProtocalVersion
				.wcPercentNetProfitMarginAnalysis1.SetMyKeepAlive = MainConfig.KeepAlive
				.wcPercentNetProfitMarginAnalysis1.SetMySoapVersion = MainConfig.SoapVersion
				.wcPercentNetProfitMarginAnalysis1.SetMyTimeOut = MainConfig.TimeoutWS
				.wcPercentNetProfitMarginAnalysis1.URL = MainConfig.WebService
				.wcPercentNetProfitMarginAnalysis1.bIsBuddhistDate = booBudistDate
				.wcPercentNetProfitMarginAnalysis1.ContextMenuStrip = Me.ContextMenuStrip1
				.AddControl(.wcPercentNetProfitMarginAnalysis1)
				' RefControl exposes the same instance to the base class, which works through that
				' reference rather than through this field.
				RefControl = .wcPercentNetProfitMarginAnalysis1
				.wcPercentNetProfitMarginAnalysis1.Dock = DockStyle.Fill
				' The context menu is attached after the control has been added and docked, and
				' after ContextMenuStrip1 was assigned to it.
				MyBase.AddContextMenu()
				UseQueue(1, False)
				AddSetColorControls()
			End With
		Catch ex As Exception
			AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub

	''' <summary>
	''' Registers the symbol combo box in ControlComboBoxs only when Authorize is true; otherwise
	''' the list is not replaced.
	''' </summary>
	Private Sub AddSetColorControls()
		Try
			If Authorize Then
				Me.ControlComboBoxs = New List(Of ComboBox)
				Me.ControlComboBoxs.Add(wcPercentNetProfitMarginAnalysis1.ComboBox)
			End If
		Catch ex As Exception
			AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub
	''' <summary>
	''' Drops a message when CheckMsg rejects its type, or when it names a symbol other than the
	''' control's SymbolList; for example, with SymbolList "ABC" a message for "XYZ" is ignored. A
	''' message with an empty symbol is passed to the base class regardless of the symbol being
	''' shown.
	''' </summary>
	Public Overrides Sub DataInText(ByVal Text As String, ByVal MsgType As String, ByVal Symbol As String)
		Try
			If Not Me.CheckMsg(MsgType) Then Exit Sub
			If Not Symbol = "" Then If Not (wcPercentNetProfitMarginAnalysis1.SymbolList = Symbol) Then Exit Sub
			MyBase.DataInText(Text, MsgType, Symbol)
		Catch ex As Exception
			AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub
	''' <summary>
	''' Rebuilds the combo box items from scratch on each call, so repeated calls do not add
	''' duplicates.
	''' </summary>
	Public Overrides Sub BackGroundProcess()
		Try
			If Not wcPercentNetProfitMarginAnalysis1 Is Nothing Then
				wcPercentNetProfitMarginAnalysis1.ComboBox.Items.Clear()
				' Only the exact value "N" selects the full symbol set; any other ExcludeDW value
				' selects the set that excludes DW symbols. The autocomplete source is the same in
				' both cases.
				If MainGeneral.ExcludeDW = "N" Then
					wcPercentNetProfitMarginAnalysis1.ComboBox.Items.AddRange(arrSymbolListSet.ToArray)
				Else
					wcPercentNetProfitMarginAnalysis1.ComboBox.Items.AddRange(arrSymbolListSetMaiExcludeDW.ToArray)
				End If
				wcPercentNetProfitMarginAnalysis1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceSet
			End If
		Catch ex As Exception
			AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub
	<System.Xml.Serialization.XmlIgnore()>
	Public Overrides Property Controller() As ModuleController
		Get
			Return MyBase.Controller
		End Get
		Set(ByVal value As ModuleController)
			' The base property is set first because LoadTemplate and GetInitialParameter read
			' Controller. UnderConstruction is cleared only for an authorised user, after the
			' template has loaded.
			MyBase.Controller = value
			If Me.Authorize Then
				LoadTemplate()
				Controller.UnderConstruction = False
			End If
		End Set
	End Property
	''' <summary>
	''' Sets MaxDataYear on the control to 5, then overrides it from a DISPLAY_YEAR_RECORD
	''' permission parameter when the feature has one; for example, a value of "10" gives 10. A
	''' value that CInt cannot convert throws, and the catch below logs it.
	''' </summary>
	Private Function GetInitialParameter() As String
		Dim strParam As String = ""
		Try
			wcPercentNetProfitMarginAnalysis1.MaxDataYear = 5
			If dictPermission.ContainsKey(Controller.FeatureTypeId) Then
				Dim KeyInfo As clsPermission = dictPermission(Controller.FeatureTypeId)
				If Not KeyInfo Is Nothing Then
					For Each param As clsParameters In KeyInfo.ParamList
						Dim strName As String = param.Name
						Select Case strName
							Case "DISPLAY_YEAR_RECORD"
								wcPercentNetProfitMarginAnalysis1.MaxDataYear = CInt(param.Value)
						End Select
					Next
				End If
				If strParam <> "" Then
					strParam = strParam.Substring(0, strParam.Length - 1)
					strParam = strParam
				End If
			End If
		Catch ex As Exception
			AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
		Return strParam
	End Function
	''' <summary>
	''' Chooses its branch by whether a symbol list is saved on the controller. When one is saved,
	''' the control is restored from the saved parameters. When none is saved, this is treated as
	''' first use: the parameters are seeded and the control is reset to defaults. LoadControl runs
	''' at the end of both branches.
	''' </summary>
	Public Overrides Sub LoadTemplate()
		Try
			Dim s = GetInitialParameter()

			' An empty value is treated as false. A non-empty value must convert with CType to
			' Boolean, such as the "True" or "False" written by the ShowFiscal handler.
			If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SHOW_FISCAL_YEAR_END, Nothing) <> "" Then
				Me.wcPercentNetProfitMarginAnalysis1.ShowFiscalYearEnd = CType(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SHOW_FISCAL_YEAR_END, Nothing), Boolean)
			Else
				Me.wcPercentNetProfitMarginAnalysis1.ShowFiscalYearEnd = False
			End If

			If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Nothing) <> "" Then
				Me.wcPercentNetProfitMarginAnalysis1.SymbolList = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Nothing)
				Me.wcPercentNetProfitMarginAnalysis1.FromYear = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FROM_YEAR, Nothing)
				Me.wcPercentNetProfitMarginAnalysis1.ToYear = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_TO_YEAR, Nothing)
				' Non-numeric or empty saved text falls back to Cons. Numeric text such as "2" is
				' cast straight to the DisplayValue enum without checking that the value is
				' defined.
				If IsNumeric(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_TYPE_VALUE, Nothing)) Then
					wcPercentNetProfitMarginAnalysis1.TypeValue = CType(CInt(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_TYPE_VALUE, Nothing)), DisplayValue)
				Else
					wcPercentNetProfitMarginAnalysis1.TypeValue = DisplayValue.Cons
				End If
				If IsNumeric(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_TYPE_COMPARE, Nothing)) Then
					Me.wcPercentNetProfitMarginAnalysis1.TypeCompare = CType(CInt(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_TYPE_COMPARE, Nothing)), CompareBy)
				Else
					Me.wcPercentNetProfitMarginAnalysis1.TypeCompare = CompareBy.Quarter
				End If
				' Only the exact text "True" turns 3D mode on; any other value, including an empty
				' one, leaves it off.
				If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_MODE_DISPLAY, Nothing) = "True" Then
					Me.wcPercentNetProfitMarginAnalysis1.DisplayMode3D = True
				Else
					Me.wcPercentNetProfitMarginAnalysis1.DisplayMode3D = False
				End If
				' When the saved colour mode is empty, DisplayModeColor is not assigned here and
				' keeps whatever value the control already has.
				If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_MODE_COLOR, Nothing) <> "" Then
					Me.wcPercentNetProfitMarginAnalysis1.DisplayModeColor = CType(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_MODE_COLOR, Nothing), Byte)
				End If
			Else
				' The symbol is taken from the controller's initial value, passed through
				' oEncryptDecrypt.Decode, and stored both as SymbolList and as TempSymbolList.
				If Controller.InitialValue <> "" Then
					Me.wcPercentNetProfitMarginAnalysis1.SymbolList = CStr(oEncryptDecrypt.Decode(Controller.InitialValue))
					Me.wcPercentNetProfitMarginAnalysis1.TempSymbolList = CStr(oEncryptDecrypt.Decode(Controller.InitialValue))
				End If
				' The control's current values are saved before the defaults below are applied, so
				' the stored type, compare and display parameters are the ones the control held
				' before this reset.
				Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Me.wcPercentNetProfitMarginAnalysis1.SymbolList)
				Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FROM_YEAR, Me.wcPercentNetProfitMarginAnalysis1.FromYear)
				Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TO_YEAR, Me.wcPercentNetProfitMarginAnalysis1.ToYear)
				Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TYPE_VALUE, CStr(Me.wcPercentNetProfitMarginAnalysis1.TypeValue))
				Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TYPE_COMPARE, CStr(Me.wcPercentNetProfitMarginAnalysis1.TypeCompare))
				Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MODE_DISPLAY, Me.wcPercentNetProfitMarginAnalysis1.DisplayMode3D.ToString())
				Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MODE_COLOR, Me.wcPercentNetProfitMarginAnalysis1.DisplayModeColor.ToString())
				Me.wcPercentNetProfitMarginAnalysis1.TypeValue = DisplayValue.Cons
				Me.wcPercentNetProfitMarginAnalysis1.TypeCompare = CompareBy.Quarter
				Me.wcPercentNetProfitMarginAnalysis1.DisplayMode3D = False
				Me.wcPercentNetProfitMarginAnalysis1.DisplayModeColor = CByte(0)
			End If
			' Runs after every property above has been assigned, so the control loads with the
			' final settings from either branch.
			Me.wcPercentNetProfitMarginAnalysis1.LoadControl()
		Catch ex As Exception
			AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub
	Public Overrides Sub UpdateFlash()

	End Sub
	Public Overrides Sub UpdateAutoComplete()
		If wcPercentNetProfitMarginAnalysis1 IsNot Nothing Then wcPercentNetProfitMarginAnalysis1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
	End Sub
	Public Overrides Sub RefreshProperties()
		Try
			' Colours and links come from the controller as HTML colour strings and flags.
			' ColorTranslator.FromHtml throws on text it cannot parse, and the catch below logs
			' it.
			If wcPercentNetProfitMarginAnalysis1 Is Nothing Then Exit Sub
			wcPercentNetProfitMarginAnalysis1.BgColor = ColorTranslator.FromHtml(Controller.BgColor)
			wcPercentNetProfitMarginAnalysis1.GridColor = ColorTranslator.FromHtml(Controller.GridColor)
			wcPercentNetProfitMarginAnalysis1.FontSize = CInt(Controller.FontSize)
			wcPercentNetProfitMarginAnalysis1.FontName = Controller.FontName
			FormLink = Controller.Link1
			FormLink2 = Controller.Link2
			FormLink3 = Controller.Link3
			FormLink4 = Controller.Link4
			Dim item As ToolStripItem
			' Link menu items are matched by their display text, and image 3 of ImageList1 marks
			' each link flag that is set.
			For Each item In Me.LinkToolStripMenuItem.DropDownItems
				Select Case item.Text
					Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
						If FormLink Then
							item.Image = ImageList1.Images(3)
						Else
							item.Image = Nothing
						End If
					Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
						If FormLink2 Then
							item.Image = ImageList1.Images(3)
						Else
							item.Image = Nothing
						End If
					Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
						If FormLink3 Then
							item.Image = ImageList1.Images(3)
						Else
							item.Image = Nothing
						End If
					Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
						If FormLink4 Then
							item.Image = ImageList1.Images(3)
						Else
							item.Image = Nothing
						End If
				End Select
			Next
		Catch ex As Exception
			AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
	End Sub
	Public Overrides Sub UpdateColor()
		Try
			If wcPercentNetProfitMarginAnalysis1 Is Nothing Then Exit Sub
			With wcPercentNetProfitMarginAnalysis1
				.UpColor = MainColor.Up
				.NoChgColor = MainColor.NoChg
				.DownColor = MainColor.Down
				.BgColor = MainColor.Bg
				.GridColor = MainColor.Grid
				.HeaderBgColor = MainColor.HeaderBg
				.SubHeaderBgColor = MainColor.SubHeaderBg
				.FontHeaderColor = MainColor.FontHeader
				.HighLightColor = MainColor.HighLight
				.NormalColor = MainColor.Normal
				.BgComboBoxColor = MainColor.BgColorComboBox
				.FontComboBoxColor = MainColor.FontColorComboBox
				.BgToolStripColor = MainColor.BgColorToolStrip
				.FontToolStripColor = MainColor.FontColorToolStrip
			End With
		Catch ex As Exception
			AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
		End Try
		' Called outside the try block, so the base colours are still updated if copying the
		' colours onto the control throws.
		MyBase.UpdateColor()
	End Sub

	Private Sub wcPercentNetProfitMarginAnalysis1_Activated() Handles wcPercentNetProfitMarginAnalysis1.Activated
		Active()
	End Sub


    Protected Overrides Sub SetValue_OpenWith(Symbol As String) Handles wcPercentNetProfitMarginAnalysis1.OpenWith
		MyBase.SetValue_OpenWith(Symbol)
	End Sub

    ''' <summary>
    ''' Saves only the newly chosen symbol; the other parameters are saved when LoadComplete fires.
    ''' </summary>
    Private Sub wcPercentNetProfitMarginAnalysis1_ItemChange(ByVal Symbol As String) Handles wcPercentNetProfitMarginAnalysis1.ItemChange
		Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Symbol)
	End Sub
	Private Sub wcPercentNetProfitMarginAnalysis1_SendErrorMsg(SubName As String, ErrorMsg As String) Handles wcPercentNetProfitMarginAnalysis1.SendErrorMsg
		SendErrorMsg(SubName, ErrorMsg)
	End Sub
	Private Sub wcPercentNetProfitMarginAnalysis1_StartGetWs(Symbol As String, TypeSymbol As String) Handles wcPercentNetProfitMarginAnalysis1.StartGetWs
		StartGetWs(Symbol, TypeSymbol)
	End Sub
	''' <summary>
	''' After each finished load, the base class is notified and the full control state is written
	''' to the controller. The first branch of LoadTemplate reads these values back when the module
	''' is restored.
	''' </summary>
	Private Sub wcPercentNetProfitMarginAnalysis1_LoadComplete(Symbol As String, TypeSymbol As String) Handles wcPercentNetProfitMarginAnalysis1.LoadComplete
		LoadComplete(Symbol, TypeSymbol)
		Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Symbol)
		Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FROM_YEAR, Me.wcPercentNetProfitMarginAnalysis1.FromYear)
		Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TO_YEAR, Me.wcPercentNetProfitMarginAnalysis1.ToYear)
		Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TYPE_VALUE, CStr(Me.wcPercentNetProfitMarginAnalysis1.TypeValue))
		Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TYPE_COMPARE, CStr(Me.wcPercentNetProfitMarginAnalysis1.TypeCompare))
		Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MODE_DISPLAY, Me.wcPercentNetProfitMarginAnalysis1.DisplayMode3D.ToString())
		Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MODE_COLOR, Me.wcPercentNetProfitMarginAnalysis1.DisplayModeColor.ToString())
	End Sub
	Protected Overrides Sub AddContextMenu()
		MyBase.AddContextMenu()
	End Sub
	Private Sub wcPercentNetProfitMarginAnalysis1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcPercentNetProfitMarginAnalysis1.Drag
		frmMainAppRef.Drag(Symbol, Color)
	End Sub
	Private Sub wcPercentNetProfitMarginAnalysis1_EnableLoading() Handles wcPercentNetProfitMarginAnalysis1.EnableLoading
		' The control can raise loading events while this field is still Nothing, so the show and
		' hide calls are skipped in that case.
		If Not wcPercentNetProfitMarginAnalysis1 Is Nothing Then SetShowLoading()
	End Sub
	Private Sub wcPercentNetProfitMarginAnalysis1_Disableloading() Handles wcPercentNetProfitMarginAnalysis1.Disableloading
		If Not wcPercentNetProfitMarginAnalysis1 Is Nothing Then SetHideLoading()
	End Sub
	Private Sub wcPercentNetProfitMarginAnalysis1_MouseLeaveColumn(
		bTooltimActive As Boolean) Handles wcPercentNetProfitMarginAnalysis1.MouseLeaveColumn
		If Not wcPercentNetProfitMarginAnalysis1 Is Nothing Then
			My.Forms.mdiPortal.MouseLeaveColumn(bTooltimActive)
		End If
	End Sub

	''' <summary>
	''' Passes the control's PictureBox to the portal window together with the column name, so the
	''' portal can work relative to the chart surface.
	''' </summary>
	Private Sub wcPercentNetProfitMarginAnalysis1_MouseOverColumn(strColumn As String) Handles wcPercentNetProfitMarginAnalysis1.MouseOverColumn
		If Not wcPercentNetProfitMarginAnalysis1 Is Nothing Then
			My.Forms.mdiPortal.MouseOverColumn(wcPercentNetProfitMarginAnalysis1.PictureBox, strColumn)
		End If
	End Sub

	Private Sub wcPercentNetProfitMarginAnalysis1_ShowFiscal(bShowFiscal As Boolean) Handles wcPercentNetProfitMarginAnalysis1.ShowFiscal
		' CStr of a Boolean gives "True" or "False", which the CType conversion in LoadTemplate
		' reads back.
		Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SHOW_FISCAL_YEAR_END, CStr(bShowFiscal))
	End Sub
End Class
