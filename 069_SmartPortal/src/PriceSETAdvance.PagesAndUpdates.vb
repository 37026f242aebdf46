' Manages the page buttons of a price and ranking view, and pushes settings, colours and symbol
' lists into the embedded control wcPriceSETAdvance1. Each controller page gets a checkable
' toolbar button, placed on ToolStripPrice or ToolStripSmartRanking according to the control's
' ControlType. A click switches pages. A double click swaps the button for TextBoxName so the page
' can be renamed, and Enter commits the new name. ReloadSymbol and EditPageMatrix fill and resize
' the current page's matrix rows with decoded symbols. All these paths share curPageName,
' curPageIndex, btnCurPage and TextBoxName, so each handler must leave them consistent with the
' checked button.
Imports System.ComponentModel
Imports TorneRel.Windows.Forms.PriceSETAdvance

Partial Public Class PriceSETAdvance
    Inherits SmartPortal.frmMainModule

#Region "Core"
    ''' <summary>
    ''' Puts a new symbol set on the current page and labels its button. The label comes from
    ''' strSymbolType or, when that is empty, from the combo box that matches the control type. For
    ''' example, with three symbols and a DefaultRowTemplate of ten, the matrix becomes ten rows:
    ''' rows 0 to 2 get the decoded symbols and rows 3 to 9 get an empty symbol entry.
    ''' </summary>
    Private Sub ReloadSymbol(ByVal arrSymbol As String(), Optional ByVal strSymbolType As String = "")
        Try
            Dim btn As ToolStripButton = Nothing
            btn = GetButtonIndexByPageIndex(curPageIndex)
            Dim strSS As String = ""
            If strSymbolType = "" Then
                If wcPriceSETAdvance1.ControlType = enumControlType.Price Then
                    strSS = ToolStripComboBox.SelectedItem.ToString.Trim
                Else
                    strSS = ToolStripComboBoxSelectGroupSmartRanking.SelectedItem.ToString.Trim
                End If
            Else
                strSS = strSymbolType
            End If

            btn.Text = strSS
            Controller.Pages(curPageIndex).TextName = strSS
            ' Resize first so the loop below walks exactly max(arrSymbol.Length,
            ' DefaultRowTemplate) rows.
            EditPageMatrix(arrSymbol.Length)
            Dim Index As Integer = 0
            For i As Integer = 0 To Controller.Pages(curPageIndex).Matrixs.Count - 1
                ' Rows beyond the supplied symbols are cleared explicitly, so stale symbols from
                ' an earlier, longer list do not survive.
                If Index >= arrSymbol.Length Then
                    Controller.SetPageMatrixParameter(curPageIndex, i, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, "")
                    Continue For
                End If
                Controller.SetPageMatrixParameter(curPageIndex, i, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, CStr(mdlMain.oEncryptDecrypt.Decode(arrSymbol(Index))))
                Index += 1
            Next
            ' The flag is set before LoadSymbolList, so the control sees it while loading.
            wcPriceSETAdvance1.bCheckIsSelectOpenSymbol = True
            wcPriceSETAdvance1.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
            UpdateController()
        Catch ex As Exception
            mdlFunctions.AddErrorToLog((System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex)))
        End Try
    End Sub
    ''' <summary>
    ''' Makes the current page's matrix hold max(newRow, DefaultRowTemplate) rows, growing or
    ''' shrinking it as needed. RowPerPage is then synced to the real row count. For example, with
    ''' DefaultRowTemplate 10, old count 12 and newRow 3, the target is 10 and RemoveRowsPageMatrixs
    ''' is called with 10. With newRow 15, five rows are added.
    ''' </summary>
    Private Sub EditPageMatrix(ByVal newRow As Integer)
        Dim oldRow As Integer = 0
        Dim Index As Integer = 0
        Dim newAddRow As Integer = 0
        Try
            oldRow = Controller.Pages(curPageIndex).Matrixs.Count
            Index = newRow
            If Index < DefaultRowTemplate Then
                Index = DefaultRowTemplate
            End If
            ' Nothing is added or removed when the count already matches; only RowPerPage is
            ' refreshed.
            If oldRow <> Index Then
                If Index > oldRow Then
                    newAddRow = Index - oldRow
                    Controller.AddRowsPageMatrixs(curPageIndex, newAddRow, {My.Resources.resModuleProperty.TEXT_SYMBOL_LIST})
                Else
                    Controller.RemoveRowsPageMatrixs(curPageIndex, Index)
                End If
            End If
            Controller.Pages(curPageIndex).RowPerPage = Controller.Pages(curPageIndex).Matrixs.Count
        Catch ex As Exception
            mdlFunctions.AddErrorToLog((System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex)))
        End Try
    End Sub
    ''' <summary>
    ''' Builds the toolbar button for a 1-based page position, so IndexPage - 1 indexes
    ''' Controller.Pages. A position past the end is clamped to the last page. Each call also
    ''' appends a separator after the button, on the strip chosen by the control type.
    ''' </summary>
    Private Sub CreatePageButton(ByVal IndexPage As Integer)
        Dim btn As ToolStripButton = New ToolStripButton
        Dim Separator As New ToolStripSeparator
        Try
            btn.DisplayStyle = ToolStripItemDisplayStyle.Text
            If IndexPage > Controller.Pages.Count Then
                IndexPage = Controller.Pages.Count
            End If
            btn.Name = Controller.Pages.Item(IndexPage - 1).Name
            btn.Size = New System.Drawing.Size(34, 22)
            btn.ToolTipText = "Double click for rename page"
            btn.CheckOnClick = True
            ' A page with no display name takes the page's internal Name, and that name is written
            ' back so the controller stays in step with the button text.
            If Controller.Pages.Item(IndexPage - 1).TextName = "" Then
                btn.Text = btn.Name
                Controller.Pages(IndexPage - 1).TextName = btn.Name
            Else
                btn.Text = Controller.Pages.Item(IndexPage - 1).TextName
            End If
            ' GetIndexOFPageCollectionByName is 0-based, hence the +1, so the button for the
            ' current page starts checked.
            If IndexPage = (Controller.GetIndexOFPageCollectionByName(curPageName) + 1) Then
                btn.Checked = True
                curPageName = btn.Name
                Me.TextBoxName.Name = "txtName"
                Me.TextBoxName.Size = New System.Drawing.Size(120, 20)
                ' Removing the handler before adding it keeps TxtKeyDown attached once, even
                ' though this branch can run for several page buttons.
                RemoveHandler TextBoxName.KeyDown, AddressOf TxtKeyDown
                AddHandler TextBoxName.KeyDown, AddressOf TxtKeyDown
                ' btnCurPage is only set when empty, so an existing current-button reference is
                ' kept.
                If btnCurPage Is Nothing Then
                    btnCurPage = btn
                End If
            End If
            btn.DoubleClickEnabled = True
            btn.Enabled = True
            AddHandler btn.DoubleClick, AddressOf DoubleClickButton
            AddHandler btn.Click, AddressOf ClickButton
            If wcPriceSETAdvance1.ControlType = enumControlType.Price Then
                Me.ToolStripPrice.Items.Add(btn)
                Me.ToolStripPrice.Items.Add(Separator)
            Else
                Me.ToolStripSmartRanking.Items.Add(btn)
                Me.ToolStripSmartRanking.Items.Add(Separator)
            End If

        Catch ex As Exception
            mdlFunctions.AddErrorToLog((System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex)))
        End Try
    End Sub
    ''' <summary>
    ''' Switches to the clicked page. Before doing so, it commits any rename in progress, checks
    ''' only the clicked button, and stores the page as TEXT_CURRENT_PAGE. The grid is reset only
    ''' when the page index actually changes.
    ''' </summary>
    Private Sub ClickButton(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If wcPriceSETAdvance1 Is Nothing AndAlso wcPriceSETAdvance1.bGetWs = False Then Exit Sub
            ' When bGetWs is False, the click is undone instead of switching pages. CheckOnClick
            ' has already toggled the button, so the checked state is restored to match
            ' curPageName and focus goes to the rename box.
            If wcPriceSETAdvance1.bGetWs = False Then
                If CType(sender, ToolStripButton).Name <> curPageName Then
                    CType(sender, ToolStripButton).Checked = False
                Else
                    CType(sender, ToolStripButton).Checked = True
                End If
                Me.TextBoxName.Focus()
                Return
            End If
            ' A hidden button marks a rename in progress (see DoubleClickButton). Simulating Enter
            ' commits that rename before the page changes.
            If wcPriceSETAdvance1.ControlType = enumControlType.Price Then
                For Each l As ToolStripItem In ToolStripPrice.Items
                    If l.GetType Is GetType(ToolStripButton) Then
                        If l.Visible = False Then
                            TxtKeyDown(Me, New KeyEventArgs(Keys.Enter))
                            CType(l, ToolStripButton).Checked = False
                            Exit For
                        End If
                    End If
                Next
            Else
                For Each l As ToolStripItem In ToolStripSmartRanking.Items
                    If l.GetType Is GetType(ToolStripButton) Then
                        If l.Visible = False Then
                            TxtKeyDown(Me, New KeyEventArgs(Keys.Enter))
                            CType(l, ToolStripButton).Checked = False
                            Exit For
                        End If
                    End If
                Next
            End If
            curPageName = CType(sender, ToolStripButton).Name
            If wcPriceSETAdvance1.ControlType = enumControlType.Price Then
                For Each l As ToolStripItem In ToolStripPrice.Items
                    If l.GetType Is GetType(ToolStripButton) Then
                        If l.Name = curPageName Then
                            CType(l, ToolStripButton).Checked = True
                        Else
                            CType(l, ToolStripButton).Checked = False
                        End If

                    End If
                Next
            Else
                For Each l As ToolStripItem In ToolStripSmartRanking.Items
                    If l.GetType Is GetType(ToolStripButton) Then
                        If l.Name = curPageName Then
                            CType(l, ToolStripButton).Checked = True
                        Else
                            CType(l, ToolStripButton).Checked = False
                        End If

                    End If
                Next
            End If
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
            ' Clicking the page that is already shown stops here, after the check marks and the
            ' current-page parameter have been refreshed.
            If curPageIndex = Controller.GetIndexOFPageCollectionByName(curPageName) Then
                Exit Sub
            End If
            curPageIndex = Controller.GetIndexOFPageCollectionByName(curPageName)
            If curPageIndex = -1 Then Return
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
            btnCurPage = CType(sender, ToolStripButton)
            ' An empty Tag marks a button whose page has not been opened in this way yet. If its
            ' stored symbol list holds anything besides ';' separators, the list is loaded and the
            ' method returns. Otherwise Tag is set to 1 and the method falls through to the grid
            ' reset. For example, ";;;" becomes "" after the Replace, so it counts as empty.
            If CType(sender, ToolStripButton).Tag = Nothing Then
                Dim sPageIndex = Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                If sPageIndex.Replace(";", "") <> "" Then
                    wcPriceSETAdvance1.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)
                    Return
                Else
                    btnCurPage.Tag = 1
                End If
            End If
            ' On a page change, sorting, scroll position and row selection are reset before the
            ' control is pointed at the new page index.
            wcPriceSETAdvance1.oGridList.UnSorted()
            wcPriceSETAdvance1.oGridList.SetDefaultScrollBar()
            wcPriceSETAdvance1.oGridList.CanSelectionRow = False
            wcPriceSETAdvance1.SetPageIndex(curPageIndex)
        Catch ex As Exception
            mdlFunctions.AddErrorToLog((System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex)))
        End Try
    End Sub
    ''' <summary>
    ''' Starts an inline rename. The button whose Name equals curPageName is hidden, and TextBoxName
    ''' is inserted at its position in the strip. The button itself is kept in TextBoxName.Tag so
    ''' TxtKeyDown can restore it. The click that precedes a double click has already set
    ''' curPageName to that button.
    ''' </summary>
    Private Sub DoubleClickButton(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If wcPriceSETAdvance1.bGetWs = False Then Exit Sub
            Dim toolStripName As ToolStrip = Nothing
            If wcPriceSETAdvance1.ControlType = enumControlType.Price Then
                toolStripName = ToolStripPrice
            Else
                toolStripName = ToolStripSmartRanking
            End If

            For Each ltr As ToolStripItem In toolStripName.Items
                If ltr.Name = curPageName Then
                    TextBoxName.Tag = toolStripName.Items(toolStripName.Items.IndexOf(ltr))
                    TextBoxName.Text = toolStripName.Items(toolStripName.Items.IndexOf(ltr)).Text
                    toolStripName.Items(toolStripName.Items.IndexOf(ltr)).Visible = False
                    ' IndexOf still finds the hidden button, because hiding keeps it in the Items
                    ' collection. The text box therefore takes the button's slot and pushes the
                    ' button one place to the right.
                    toolStripName.Items.Insert((toolStripName.Items.IndexOf(ltr)), TextBoxName)
                    TextBoxName.Focus()
                    Exit Sub
                End If
            Next

        Catch ex As Exception
            mdlFunctions.AddErrorToLog((System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex)))
        End Try
    End Sub
    ''' <summary>
    ''' Finishes a rename when Enter is pressed; ClickButton also calls it directly. The button held
    ''' in TextBoxName.Tag is accessed late-bound. An empty entry falls back to the page's existing
    ''' TextName. The new name is written to both the button and the controller page, and the
    ''' template is saved. Any exception is discarded by the empty Catch.
    ''' </summary>
    Private Sub TxtKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Try
            If e.KeyCode = Keys.Enter Then
                TextBoxName.Tag.Visible = True
                If TextBoxName.Text = "" Then
                    TextBoxName.Text = Controller.Pages(Controller.GetIndexOFPageCollectionByName(TextBoxName.Tag.Name)).TextName
                End If
                TextBoxName.Tag.Text = TextBoxName.Text
                TextBoxName.Tag.Checked = True
                Controller.Pages(Controller.GetIndexOFPageCollectionByName(TextBoxName.Tag.Name)).TextName = TextBoxName.Text
                curPageName = Controller.Pages(Controller.GetIndexOFPageCollectionByName(TextBoxName.Tag.Name)).Name
                ' The box is cleared before RemoveRenameBox, so the next rename starts empty.
                TextBoxName.Text = ""
                If wcPriceSETAdvance1.ControlType = enumControlType.Price Then
                    RemoveRenameBox(Me.ToolStripPrice, TextBoxName)

                Else
                    RemoveRenameBox(Me.ToolStripSmartRanking, TextBoxName)
                End If
                MyBase.UpdateTemplate()
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
            End If

        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Right"
    ''' <summary>
    ''' Fills arrRightBenefit from the semicolon list assigned on the next line, whatever strRet is
    ''' passed in. Each entry is trimmed and stripped of '&lt;' and '&gt;', so " &lt;XD&gt; "
    ''' becomes "XD". Entries are appended, not replaced, which is why BackGroundProcess only calls
    ''' this while the list is empty.
    ''' </summary>
    Private Sub RightBenefitReturnComplete(Optional ByVal strRet As String = "")
        strRet = "XD;XM;XR;XA;XC;XE;XI"
        Dim arrTemp() As String = Nothing
        Try
            ' A result containing the text "exception", in any case, is skipped entirely.
            If InStr(strRet.ToLower, "exception") <= 0 Then
                arrTemp = Split(strRet, ";", , CompareMethod.Text)
                Dim strTemp As String = ""
                Dim i As Integer
                For i = 0 To arrTemp.Length - 1
                    strTemp = Trim(arrTemp(i))
                    strTemp = Trim(strTemp.Replace("<", ""))
                    strTemp = Trim(strTemp.Replace(">", ""))
                    arrRightBenefit.Add(strTemp)
                    ' The same list reference is handed to the control on every pass, so the
                    ' control sees each entry as it is added.
                    wcPriceSETAdvance1.arrRightBenefit = arrRightBenefit
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub GetRightBenefit()
        RightBenefitReturnComplete()
    End Sub

#End Region

#Region "History"
    ''' <summary>
    ''' Loads the sign list through SignHistoryReturnComplete, which parses it on the same thread.
    ''' </summary>
    Private Sub GetHistories()
        SignHistoryReturnComplete()
    End Sub
    ''' <summary>
    ''' Same parsing as RightBenefitReturnComplete, but it fills arrSign from its own fixed list and
    ''' shares it with the control. Entries accumulate, so repeat calls would duplicate them.
    ''' </summary>
    Private Sub SignHistoryReturnComplete(Optional ByVal strRet As String = "")
        strRet = "SP;NP;NR;C;H"
        Try
            If InStr(strRet.ToLower, "exception") <= 0 Then
                Dim arrTemp() As String = Nothing
                arrTemp = Split(strRet, ";", , CompareMethod.Text)
                Dim strTemp As String = ""
                Dim i As Integer
                For i = 0 To arrTemp.Length - 1
                    strTemp = Trim(arrTemp(i))
                    strTemp = Trim(strTemp.Replace("<", ""))
                    strTemp = Trim(strTemp.Replace(">", ""))
                    arrSign.Add(strTemp)
                    wcPriceSETAdvance1.arrSign = arrSign
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region


#Region "Properties"
    ''' <summary>
    ''' Copies the display-volume option into the control after converting the stored flag with
    ''' ConvertFlagOption; it does nothing while the control is absent.
    ''' </summary>
    Public Overrides Sub UpdateDisplayVolume()
        If Not wcPriceSETAdvance1 Is Nothing Then
            wcPriceSETAdvance1.DisplayVolume = mdlFunctions.ConvertFlagOption(MainGeneral.DisplayVolume)
        End If
    End Sub
    ''' <summary>
    ''' The single Flash setting drives both the price flash and the bid/offer volume flash.
    ''' </summary>
    Public Overrides Sub UpdateFlash()
        If Not wcPriceSETAdvance1 Is Nothing Then
            wcPriceSETAdvance1.Flash = mdlFunctions.ConvertFlagOption(MainGeneral.Flash)
            wcPriceSETAdvance1.FlashBidOffVol = mdlFunctions.ConvertFlagOption(MainGeneral.Flash)
        End If
    End Sub
    Public Overrides Sub UpdateAutoComplete()
        If Not wcPriceSETAdvance1 Is Nothing Then

            wcPriceSETAdvance1.AutoComplete = mdlFunctions.ConvertFlagOption(MainGeneral.AutoComplete)

        End If
    End Sub
    ''' <summary>
    ''' Copies every colour of the shared palette into the control, then runs the base colour
    ''' update. When the control is Nothing, Exit Sub leaves before the base call. After a logged
    ''' exception, the base call still runs.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcPriceSETAdvance1 Is Nothing Then Exit Sub
            With wcPriceSETAdvance1
                .AvgColor = MainColor.Avg
                .BgColor = MainColor.Bg
                .BuyColor = MainColor.Buy
                .CeilingColor = MainColor.Ceiling
                .DateTimeColor = MainColor.DateTime
                .DownColor = MainColor.Down
                .FlashColor = MainColor.Flash
                .FloorColor = MainColor.Floor
                .GridColor = MainColor.Grid
                .NoChgColor = MainColor.NoChg
                .NormalColor = MainColor.Normal
                .PoColor = MainColor.POpen
                .PremiumColor = MainColor.Premium
                .PrevColor = MainColor.Prev
                .SellColor = MainColor.Sell
                .UpColor = MainColor.Up
                .ValueColor = MainColor.Value
                .VolumeColor = MainColor.Volume

                .HeaderBgColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .SortHeaderBgColor = MainColor.SortHeaderBg

                .POBgColor = MainColor.HilightPO

                .BidOffVolUpColor = mdlMain.BidOffVolUpColor
                .BidOffVolDownColor = mdlMain.BidOffVolDownColor
            End With
        Catch ex As Exception
            mdlFunctions.AddErrorToLog((System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex)))
        End Try
        MyBase.UpdateColor()
    End Sub
    ''' <summary>
    ''' Runs on the BackgroundWorker thread and uses Invoke to run ClearDataInPage synchronously on
    ''' the UI thread, because it touches controls.
    ''' </summary>
    Private Sub ClearBgWorker_DoWork(sender As Object, e As DoWorkEventArgs)
        Try
            Me.Invoke(New ClearBgWorkerCallBack(AddressOf ClearDataInPage))
        Catch ex As Exception
            mdlFunctions.AddErrorToLog((System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex)))
        End Try
    End Sub
    ''' <summary>
    ''' The worker disposes itself once its work completes.
    ''' </summary>
    Private Sub ClearBgWorker_Complate(sender As Object, e As RunWorkerCompletedEventArgs)
        Try
            CType(sender, BackgroundWorker).Dispose()
        Catch ex As Exception
            mdlFunctions.AddErrorToLog((System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex)))
        End Try
    End Sub
    ''' <summary>
    ''' Resets the page to its default size: the control's symbol list is cleared to
    ''' DefaultRowTemplate rows, and the page matrix is resized to match.
    ''' </summary>
    Private Sub ClearDataInPage()
        If Not wcPriceSETAdvance1 Is Nothing Then
            wcPriceSETAdvance1.ClearListOfSymbol(CType(DefaultRowTemplate, Integer))
            EditPageMatrix(CType(DefaultRowTemplate, Integer))
        End If
    End Sub
#End Region

#Region "Override"
    ''' <summary>
    ''' Setting the controller also loads the template, but only when Authorize is already True, so
    ''' Authorize must be set before Controller for the template to load.
    ''' </summary>
    Public Overrides Property Controller() As SmartPortal.ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As SmartPortal.ModuleController)
            MyBase.Controller = value
            If Authorize = True Then
                LoadTemplate()
            End If

        End Set
    End Property
    ''' <summary>
    ''' Rebuilds the symbol combo box from the user's permissions. Autocomplete uses the combined
    ''' SET-and-TFEX source, the SET source or the TFEX source; with neither permission, the old
    ''' source is left unchanged. SET symbols come from the full list only when ExcludeDW is "N",
    ''' and TFEX symbols are appended after them. Exceptions are discarded.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        Try
            If Not wcPriceSETAdvance1 Is Nothing Then
                wcPriceSETAdvance1.ComboBox.Items.Clear()
                If dictPermission.ContainsKey(FeatureType.PriceTFEXAdvance) AndAlso dictPermission.ContainsKey(FeatureType.PriceSETAdvance) Then
                    wcPriceSETAdvance1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceSetAndTFEX
                ElseIf dictPermission.ContainsKey(FeatureType.PriceSETAdvance) Then
                    wcPriceSETAdvance1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceSet
                ElseIf dictPermission.ContainsKey(FeatureType.PriceTFEXAdvance) Then
                    wcPriceSETAdvance1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceTFEX
                End If
                If dictPermission.ContainsKey(FeatureType.PriceSETAdvance) Then
                    If MainGeneral.ExcludeDW = "N" Then
                        wcPriceSETAdvance1.ComboBox.Items.AddRange(arrSymbolListSet.ToArray())
                    Else
                        wcPriceSETAdvance1.ComboBox.Items.AddRange(arrSymbolListSetMaiExcludeDW.ToArray())
                    End If
                End If
                If dictPermission.ContainsKey(FeatureType.PriceTFEXAdvance) Then
                    wcPriceSETAdvance1.ComboBox.Items.AddRange(arrSymbolListTfex.ToArray())
                End If
                ' Each code list is built only once, while it is still empty. Later calls just
                ' hand the existing list to the control, which avoids the duplicate entries that
                ' reparsing would append.
                If arrRightBenefit.Count = 0 Then
                    GetRightBenefit()
                Else
                    wcPriceSETAdvance1.arrRightBenefit = arrRightBenefit
                End If
                If arrSign.Count = 0 Then
                    GetHistories()
                Else
                    wcPriceSETAdvance1.arrSign = arrSign
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Forwards the control's Activated event to the base form's Active method.
    ''' </summary>
    Private Sub wcPriceSETAdvance1_Activated() Handles wcPriceSETAdvance1.Activated
        MyBase.Active()
    End Sub

End Class
