' Manages the page tabs and display settings of the fund price window. Each page in
' Controller.Pages has a ToolStripButton on ToolStripPrice, in the same order and followed by a
' separator. curPageName and curPageIndex hold the selected page and are shared by the click,
' rename and reload paths. ReloadSymbol spreads a symbol list over the current and following
' pages, adding pages up to MaxP; pages it fills other than the current one load into wcPriceFund1
' on their first click. Double click opens an inline rename box that Enter commits, and the
' remaining overrides copy global options and colors to wcPriceFund1 or clear it through a
' background worker.
Imports TorneRel.Windows.Forms.PriceFundMultiPage
Partial Public Class wcFundPriceNormal
    Inherits frmMainModule

    ''' <summary>
    ''' Maps a zero-based page index to its tab button by counting only ToolStripButton items, so
    ''' separators and the inserted rename textbox do not shift the count. This relies on the
    ''' buttons appearing in the same order as Controller.Pages. Returns Nothing when the index is
    ''' past the last button or when the conversion fails, because the error is swallowed.
    ''' </summary>
    Private Function GetButtonIndexByPageIndex(ByVal strPageIndex As String) As ToolStripButton
        Dim i As Double = 0
        Try
            For Each item In ToolStripPrice.Items
                If TypeOf (item) Is ToolStripButton Then
                    ' E.g. with items [button, separator, button, separator], index 1 matches the
                    ' second button, which is item 2 of the strip.
                    If CDbl(strPageIndex) = i Then
                        Return CType(item, ToolStripButton)
                    End If
                    i = i + 1
                End If
            Next
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The name of a group's countpage-th page, as LoadTemplate names the pages of a linked group:
    ''' a broker by its first four characters, an asset heading by its name without dashes cut to
    ''' four, any other group by its text before ":"; e.g. "ABCD(1)", "ABCD(2)".
    ''' </summary>
    Private Function GetDisplayText(ByVal selectedItem As Object, ByVal countpage As Integer, ByVal strCate As String, ByVal selectedItem_bro As Object) As String
        Dim strName As String = selectedItem.ToString.Trim.ToUpper
        If strCate = "BROKER" OrElse InStr(strName, "----") > 0 Then
            If strCate <> "BROKER" Then strName = Trim(strName.Replace("-", ""))
            ' Names of three characters or fewer are kept whole, so "AB" becomes "AB(1)"; longer
            ' names are cut to four characters.
            If strName.Length > 3 Then strName = Trim(strName.Substring(0, 4))
        Else
            ' For other categories "XYZ: details" yields "XYZ"; text without a colon is used
            ' whole.
            strName = strName.Split(":"c)(0).Trim
        End If
        Return strName & "(" & countpage & ")"
    End Function

    ''' <summary>
    ''' Places arrSymbol into consecutive pages starting at curPageIndex, one symbol per matrix
    ''' slot, and uses page 0's slot count as the capacity of every page. It adds pages when the
    ''' current and following pages are too few, never past MaxP, and names each filled page after
    ''' the combo selection with a running number.
    ''' </summary>
    Private Sub ReloadSymbol(ByVal arrSymbol As String(), ByVal cmb As System.Windows.Forms.ToolStripComboBox, ByVal strCate As String, Optional ByVal cmb_bro As System.Windows.Forms.ToolStripComboBox = Nothing)
        Dim PageNum As Integer = 0
        Dim FirstPage As Integer = 0
        Dim Addpage As Integer = 0
        Dim MaxAddPage As Integer = 0
        Dim addPageafter As Integer = 0
        Dim TotalPage As Integer = 0
        Dim temp As String = ""
        Dim numPage As String = ""
        Try
            TotalPage = Controller.Pages.Count
            ' Ceiling of symbols over slots per page: 25 symbols and 10 slots give 3 pages.
            PageNum = Math.Ceiling(arrSymbol.Length / Controller.Pages(0).Matrixs.Count)

            ' Worked example: MaxP 6, 4 pages and curPageIndex 2 give MaxAddPage 2, FirstPage 2
            ' (pages 2 and 3 are usable) and addPageafter 1, so one page is added.
            MaxAddPage = MaxP - Controller.Pages.Count
            FirstPage = Controller.Pages.Count - curPageIndex
            addPageafter = PageNum - FirstPage
            ' Addpage becomes the smaller of the shortfall and the remaining room. It stays 0 when
            ' no pages are needed or no room is left, and then symbols beyond the existing pages
            ' are not placed.
            If addPageafter > 0 AndAlso addPageafter >= MaxAddPage Then
                Addpage = MaxAddPage
            ElseIf addPageafter > 0 AndAlso addPageafter < MaxAddPage Then
                Addpage = addPageafter
            End If
            ' AddButton_Click is invoked once for each missing page, as if the add button had been
            ' pressed.
            For i As Integer = 1 To Addpage
                AddButton_Click(Me, New EventArgs())
            Next
            Dim indexend As Integer = 0
            Dim countpage As Integer = 1
            Dim symbol_count As Integer = 0
            ' With pages added, the range runs to the new last page: 2 + 2 - 1 + 1 = 4 in the
            ' example. Otherwise it covers PageNum pages from the current one, e.g. 2 - 1 + 2 = 3
            ' when two pages suffice.
            If Addpage > 0 Then
                indexend = curPageIndex + FirstPage - 1 + Addpage
            Else
                indexend = curPageIndex - 1 + PageNum
            End If
            ' Clamp so the loop never addresses a page index at or above MaxP.
            If indexend > CDbl(MaxP) - 1 Then
                indexend = CDbl(MaxP) - 1
            End If
            For index As Integer = curPageIndex To indexend
                Dim btn As ToolStripButton = GetButtonIndexByPageIndex(index)
                Dim strdisplaytext As String = GetDisplayText(cmb.SelectedItem, countpage, strCate, cmb_bro)

                btn.Text = strdisplaytext
                ' Clearing Tag on the other pages makes ClickButton load their symbols into the
                ' grid the first time each one is selected. The current page keeps its Tag because
                ' its list is loaded below.
                If index <> curPageIndex Then
                    btn.Tag = Nothing
                End If

                Controller.Pages(index).TextName = GetDisplayText(cmb.SelectedItem, countpage, strCate, cmb_bro)
                ' Once the symbols run out, the remaining slots of the page are written empty, so
                ' symbols from an earlier list do not linger. Each symbol is stored after
                ' oEncryptDecrypt.Decode.
                For count As Integer = 0 To Controller.Pages(0).Matrixs.Count - 1
                    If symbol_count >= arrSymbol.Length Then
                        Controller.SetPageMatrixParameter(index, count, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, "")
                        If count = Controller.Pages(0).Matrixs.Count - 1 Then
                            Exit For
                        Else
                            Continue For
                        End If
                    End If
                    Controller.SetPageMatrixParameter(index, count, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, oEncryptDecrypt.Decode(arrSymbol(symbol_count)))
                    symbol_count = symbol_count + 1
                Next
                countpage = countpage + 1
                ' Stops after the computed range or when the next index would pass the last
                ' existing page. This also covers an indexend beyond the page count when no pages
                ' could be added.
                If (countpage > indexend - curPageIndex + 1) OrElse (index + 1 > Controller.Pages.Count - 1) Then
                    Exit For
                End If
            Next
            ' Only the current page is loaded into wcPriceFund1 here; the other pages wait for
            ' their first click.
            wcPriceFund1.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
            UpdateController()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
#Region "Function RegisterForm"
    ''' <summary>
    ''' Appends one tab button and a separator for the page at 1-based IndexPage; values above the
    ''' page count are clamped to the last page. The button's Name is the page's Name, the key used
    ''' by ClickButton and GetIndexOFPageCollectionByName, while Text shows TextName.
    ''' </summary>
    Private Sub CreatePageButton(ByVal IndexPage As Integer)
        Dim btnPageName As New ToolStripButton()
        Dim sep As New ToolStripSeparator()
        Try

            btnPageName.DisplayStyle = ToolStripItemDisplayStyle.Text
            If IndexPage > Controller.Pages.Count Then
                IndexPage = Controller.Pages.Count
            End If
            btnPageName.Name = Controller.Pages(IndexPage - 1).Name
            btnPageName.Size = New Size(34, 22)
            btnPageName.ToolTipText = "Double click for rename page"
            btnPageName.CheckOnClick = True
            ' A page without a display name takes its Name, and that name is written back, so
            ' TextName is not left empty once the button exists.
            If Controller.Pages(IndexPage - 1).TextName = "" Then
                btnPageName.Text = btnPageName.Name
                Controller.Pages(IndexPage - 1).TextName = btnPageName.Name
            Else
                btnPageName.Text = Controller.Pages(IndexPage - 1).TextName
            End If
            ' The current page's button starts checked with Tag 1, which marks its symbols as
            ' already loaded so ClickButton does not reload them.
            If IndexPage = Controller.GetIndexOFPageCollectionByName(curPageName) + 1 Then
                btnPageName.Checked = True
                btnPageName.Tag = 1
                curPageName = btnPageName.Name
                TextBoxName.Name = "txtName"
                TextBoxName.Size = New Size(40, 20)
                ' Removing the handler before adding it keeps a single KeyDown subscription when
                ' this runs more than once.
                RemoveHandler TextBoxName.KeyDown, AddressOf TxtKeyDown
                AddHandler TextBoxName.KeyDown, AddressOf TxtKeyDown
            End If
            btnPageName.DoubleClickEnabled = True
            btnPageName.Enabled = True
            AddHandler btnPageName.DoubleClick, AddressOf DoubleClickButton
            AddHandler btnPageName.Click, AddressOf ClickButton
            ToolStripPrice.Items.Add(btnPageName)
            ToolStripPrice.Items.Add(sep)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Selects a page tab. While wcPriceFund1.FlagGetWs is False, clicks are refused: CheckOnClick
    ''' has already toggled the button, so its state is reset to match curPageName.
    ''' </summary>
    Private Sub ClickButton(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Not wcPriceFund1.FlagGetWs Then
                If CType(sender, ToolStripButton).Name <> curPageName Then
                    CType(sender, ToolStripButton).Checked = False
                Else
                    CType(sender, ToolStripButton).Checked = True
                End If
                TextBoxName.Focus()
                Exit Sub
            End If
            ' A hidden button means a rename is open, because DoubleClickButton hides the button.
            ' The rename is committed with a synthetic Enter before switching, and the button is
            ' then unchecked.
            For Each item As ToolStripItem In ToolStripPrice.Items
                If item.GetType Is GetType(ToolStripButton) Then
                    If item.Visible = False Then
                        TxtKeyDown(Me, New KeyEventArgs(Keys.Enter))
                        CType(item, ToolStripButton).Checked = False
                        Exit For
                    End If
                End If
            Next
            curPageName = CType(sender, ToolStripButton).Name
            ' Only the clicked button stays checked, which makes the strip behave like a set of
            ' radio buttons.
            For Each item As ToolStripItem In ToolStripPrice.Items
                If item.GetType Is GetType(ToolStripButton) Then

                    If item.Name = curPageName Then
                        CType(item, ToolStripButton).Checked = True
                    Else
                        CType(item, ToolStripButton).Checked = False
                    End If
                End If
            Next
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
            ' Clicking the page that is already selected stops here, so the grid is not reloaded.
            If curPageIndex = Controller.GetIndexOFPageCollectionByName(curPageName) Then
                Exit Sub
            End If

            curPageIndex = Controller.GetIndexOFPageCollectionByName(curPageName)
            If curPageIndex = -1 Then
                Exit Sub
            End If
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
            ' Tag Nothing marks a page whose symbols have not yet reached the grid since
            ' ReloadSymbol; the first click loads them and sets Tag to 1. A list made only of ";"
            ' separators counts as empty and falls through to SetPageIndex.
            If CType(sender, ToolStripButton).Tag = Nothing Then
                CType(sender, ToolStripButton).Tag = 1
                Dim strSymbolList As String = Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                If strSymbolList.Replace(";", "") <> "" Then
                    wcPriceFund1.ClearAllGridList()
                    wcPriceFund1.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)
                    Exit Sub
                End If
            End If
            wcPriceFund1.SetPageIndex(curPageIndex)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Starts an inline rename of the current page, which the first click of the double click has
    ''' already selected. The button is hidden, and TextBoxName, holding the button in its Tag and a
    ''' copy of its text, takes its place. Ignored while FlagGetWs is False.
    ''' </summary>
    Private Sub DoubleClickButton(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Not wcPriceFund1.FlagGetWs Then
                Exit Sub
            End If
            For Each item As ToolStripItem In ToolStripPrice.Items
                If item.Name = curPageName Then
                    TextBoxName.Tag = ToolStripPrice.Items(ToolStripPrice.Items.IndexOf(item))
                    TextBoxName.Text = ToolStripPrice.Items(ToolStripPrice.Items.IndexOf(item)).Text
                    ToolStripPrice.Items(ToolStripPrice.Items.IndexOf(item)).Visible = False
                    ' Inserting at the button's index puts the textbox just before the hidden
                    ' button, so it appears where the button was.
                    ToolStripPrice.Items.Insert(ToolStripPrice.Items.IndexOf(item), TextBoxName)
                    TextBoxName.Focus()
                    Exit For
                End If
            Next

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Commits a rename on Enter and is also called by ClickButton with a synthetic Enter. Tag is
    ''' used late-bound as the hidden button, and an empty entry keeps the page's existing TextName.
    ''' Exceptions are ignored without logging.
    ''' </summary>
    Private Sub TxtKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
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
                TextBoxName.Text = ""
                RemoveRenameBox(ToolStripPrice, TextBoxName)
                ' The page's TextName and curPageName are updated before MyBase.UpdateTemplate is
                ' called.
                MyBase.UpdateTemplate()
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Refills the symbol drop-down from arrSymbolListFund and sets its autocomplete source.
    ''' Clearing the items first keeps repeated runs from duplicating entries.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        Try
            If Not wcPriceFund1 Is Nothing Then
                wcPriceFund1.ComboBox.Items.Clear()
                wcPriceFund1.ComboBox.Items.AddRange(arrSymbolListFund.ToArray())
                wcPriceFund1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceFund
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

#Region "DisplayVolume"
    ''' <summary>
    ''' Each of these overrides copies one global option, converted by ConvertFlagOption, to
    ''' wcPriceFund1, and does nothing before that control exists.
    ''' </summary>
    Public Overrides Sub UpdateDisplayVolume()
        If Not wcPriceFund1 Is Nothing Then
            wcPriceFund1.DisplayVolume = ConvertFlagOption(MainGeneral.DisplayVolume)
        End If
    End Sub
#End Region

#Region "Flash"
    Public Overrides Sub UpdateFlash()
        If Not wcPriceFund1 Is Nothing Then
            wcPriceFund1.Flash = ConvertFlagOption(MainGeneral.Flash)
            ' One Flash setting drives both price flashing and bid/offer volume flashing.
            wcPriceFund1.FlashBidOffVol = ConvertFlagOption(MainGeneral.Flash)
        End If
    End Sub
#End Region

#Region "AutoComplete"
    Public Overrides Sub UpdateAutoComplete()
        If Not wcPriceFund1 Is Nothing Then
            wcPriceFund1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
        End If
    End Sub
#End Region

#Region "Color"
    ''' <summary>
    ''' Copies the MainColor palette to the grid. The bid/offer volume colors come from this class's
    ''' BidOffVolUpColor and BidOffVolDownColor instead of MainColor. Exit Sub leaves the whole
    ''' method, so MyBase.UpdateColor runs only when wcPriceFund1 exists, and it still runs after an
    ''' assignment error has been logged.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcPriceFund1 Is Nothing Then
                Exit Sub
            End If
            With wcPriceFund1
                .UpColor = MainColor.Up
                .DownColor = MainColor.Down
                .NoChgColor = MainColor.NoChg
                .NormalColor = MainColor.Normal
                .DateTimeColor = MainColor.DateTime
                .PoColor = MainColor.POpen
                .VolumeColor = MainColor.Volume
                .ValueColor = MainColor.Value
                .CeilingColor = MainColor.Ceiling
                .FloorColor = MainColor.Floor
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .FlashColor = MainColor.Flash
                .HeaderBgColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .BidOffVolUpColor = BidOffVolUpColor
                .BidOffVolDownColor = BidOffVolDownColor
            End With
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
        MyBase.UpdateColor()
    End Sub

#End Region

#Region "Background process"
    Private Delegate Sub ClearBgWorkerCallBack()
    ''' <summary>
    ''' Runs on the worker thread, so ClearDataInPage is marshalled to the UI thread with Invoke,
    ''' which waits until the clear has finished.
    ''' </summary>
    Private Sub ClearBgWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            Me.Invoke(New ClearBgWorkerCallBack(AddressOf ClearDataInPage))
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Disposes the BackgroundWorker that raised the completion event once its run is over.
    ''' </summary>
    Private Sub ClearBgWorker_Complate(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            CType(sender, System.ComponentModel.BackgroundWorker).Dispose()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub ClearDataInPage()
        If Not wcPriceFund1 Is Nothing Then
            wcPriceFund1.ClearListOfSymbol()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Setting the property stores the controller in the base class first and then calls
    ''' LoadTemplate only when Authorize is True. Reading it returns the base value unchanged.
    ''' </summary>
    Public Overrides Property Controller() As ModuleController
        Set(ByVal value As ModuleController)

            MyBase.Controller = value
            If Authorize = True Then
                Me.LoadTemplate()
            End If

        End Set
        Get
            Return MyBase.Controller
        End Get
    End Property
End Class
