' Builds the form's top toolbar and relays events from the embedded wcPriceFund1 fund-price
' control to the portal, the main application, the module controller and the base class. The
' toolbar has two strips. ToolStripPrice carries a "Page :" label followed by one
' button-and-separator pair per page. ToolStrip2, docked right, holds two drop-down lists and the
' Search, Add, Remove and Clear buttons. Adding or removing a page has to change three things
' together: Controller.Pages, the pages inside wcPriceFund1 and the button pairs in
' ToolStripPrice. A load begins with StartGetWs, which clears the stored sector title and disables
' ComboBoxFundType, and ends with LoadComplete, which sets the caption and re-enables
' ToolStripComboBox.
Imports nsoftware.IPWorksSSL
Imports TorneRel.Libraries.WebService
Partial Public Class wcFundPriceNormal
    Inherits frmMainModule

#Region "Custom Variable Declarations"
#End Region

#Region "Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(wcFundPriceNormal))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ToolStripPrice = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparatorPriceSET = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripComboBox6 = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator22 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TStripBtnSearch = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.AddButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparatorPriceSetM3 = New System.Windows.Forms.ToolStripSeparator()
        Me.RemoveButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ClearButton = New System.Windows.Forms.ToolStripButton()
        Me.Panel1.SuspendLayout()
        Me.ToolStripPrice.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.ToolStripPrice)
        Me.Panel1.Controls.Add(Me.ToolStrip2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(818, 25)
        Me.Panel1.TabIndex = 7
        '
        'ToolStripPrice
        '
        Me.ToolStripPrice.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripPrice.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStripPrice.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.ToolStripSeparatorPriceSET})
        Me.ToolStripPrice.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStripPrice.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripPrice.Name = "ToolStripPrice"
        Me.ToolStripPrice.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStripPrice.Size = New System.Drawing.Size(0, 25)
        Me.ToolStripPrice.Stretch = True
        Me.ToolStripPrice.TabIndex = 60
        Me.ToolStripPrice.Text = "ToolStrip1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(63, 21)
        Me.ToolStripLabel1.Text = "Page :"
        '
        'ToolStripSeparatorPriceSET
        '
        Me.ToolStripSeparatorPriceSET.Name = "ToolStripSeparatorPriceSET"
        Me.ToolStripSeparatorPriceSET.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.Right
        Me.ToolStrip2.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripComboBox6, Me.ToolStripSeparator22, Me.ToolStripComboBox, Me.ToolStripSeparator1, Me.TStripBtnSearch, Me.ToolStripSeparator10, Me.ToolStripSeparator4, Me.ToolStripSeparator14, Me.AddButton, Me.ToolStripSeparatorPriceSetM3, Me.RemoveButton, Me.ToolStripButton3, Me.ClearButton})
        Me.ToolStrip2.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStrip2.Location = New System.Drawing.Point(-217, 0)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip2.Size = New System.Drawing.Size(1035, 25)
        Me.ToolStrip2.Stretch = True
        Me.ToolStrip2.TabIndex = 50
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'ToolStripComboBox6
        '
        Me.ToolStripComboBox6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboBox6.Name = "ToolStripComboBox6"
        Me.ToolStripComboBox6.Size = New System.Drawing.Size(300, 25)
        '
        'ToolStripSeparator22
        '
        Me.ToolStripSeparator22.Name = "ToolStripSeparator22"
        Me.ToolStripSeparator22.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripComboBox
        '
        Me.ToolStripComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboBox.Name = "ToolStripComboBox"
        Me.ToolStripComboBox.Size = New System.Drawing.Size(330, 25)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'TStripBtnSearch
        '
        Me.TStripBtnSearch.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.TStripBtnSearch.Image = My.Resources.Resources.search
        Me.TStripBtnSearch.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TStripBtnSearch.Margin = New System.Windows.Forms.Padding(0, 1, 1, 2)
        Me.TStripBtnSearch.Name = "TStripBtnSearch"
        Me.TStripBtnSearch.Size = New System.Drawing.Size(92, 22)
        Me.TStripBtnSearch.Text = "Search"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Overflow = System.Windows.Forms.ToolStripItemOverflow.Always
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Margin = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(6, 25)
        '
        'AddButton
        '
        Me.AddButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.AddButton.Image = CType(resources.GetObject("AddButton.Image"), System.Drawing.Image)
        Me.AddButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(68, 22)
        Me.AddButton.Text = "Add"
        '
        'ToolStripSeparatorPriceSetM3
        '
        Me.ToolStripSeparatorPriceSetM3.Name = "ToolStripSeparatorPriceSetM3"
        Me.ToolStripSeparatorPriceSetM3.Size = New System.Drawing.Size(6, 25)
        '
        'RemoveButton
        '
        Me.RemoveButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.RemoveButton.Image = CType(resources.GetObject("RemoveButton.Image"), System.Drawing.Image)
        Me.RemoveButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RemoveButton.Name = "RemoveButton"
        Me.RemoveButton.Size = New System.Drawing.Size(103, 22)
        Me.RemoveButton.Text = "Remove"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(6, 25)
        '
        'ClearButton
        '
        Me.ClearButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ClearButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ClearButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.Size = New System.Drawing.Size(57, 22)
        Me.ClearButton.Text = "Clear"
        '
        'wcFundPriceNormal
        '
        Me.ClientSize = New System.Drawing.Size(828, 568)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.AddControl(Me.Panel1)
        Me.Name = "wcFundPriceNormal"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ToolStripPrice.ResumeLayout(False)
        Me.ToolStripPrice.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region

#Region "Form Event"

    ''' <summary>
    ''' Activation of the price control is handed to the base class, so the whole form is treated as
    ''' active.
    ''' </summary>
    Private Sub wcPriceFund1_Activated() Handles wcPriceFund1.Activated
        MyBase.Active()
    End Sub

    ''' <summary>
    ''' Only two columns react. Column 4 opens a graph for the symbol, and column 5 sends the symbol
    ''' to a linked module. Any other column, or an empty symbol, does nothing.
    ''' </summary>
    Private Sub wcPriceFund1_DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer) Handles wcPriceFund1.DoubleClickColumn
        Try
            If Col = 4 Then
                If Not Symbol = "" Then
                    mdiPortal.OpenGraph(Symbol)
                End If
            ElseIf Col = 5 Then
                If Not Symbol = "" Then
                    ' The first link flag that is set wins, in the order 1 to 4. If none is set,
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
                    If LinkModuleNumber <> -1 Then
                        ' A link request made while the worker is still busy is dropped rather
                        ' than queued. The message carries only the trimmed symbol after a fixed
                        ' prefix, so " ABC " becomes "FUND;ABC".
                        If mdiPortal.bgWorkerSendSymbolLink.IsBusy <> True Then
                            Dim args As String = "FUND;" + Symbol.Trim()
                            mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync(args)
                        End If
                    End If

                End If
            End If
        Catch ex As Exception
            ' The log entry joins the declaring type, the method signature, the exception message
            ' and the line number that GetErrorLineNumber extracts.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + _
                        " : " & ex.Message + ", " + mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The drag is passed up unchanged so the main application can handle the drop of the symbol
    ''' and its colour.
    ''' </summary>
    Private Sub wcPriceFund1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcPriceFund1.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    ''' <summary>
    ''' When Authorize is False the control's TimeServer is not touched and keeps whatever value it
    ''' held before.
    ''' </summary>
    Private Sub wcPriceFund1_GetDateTimeServer() Handles wcPriceFund1.GetDateTimeServer
        If Authorize = True Then
            wcPriceFund1.TimeServer = MainConfig.DateTimeServer
        End If
    End Sub

    ''' <summary>
    ''' Saves the edited cell's symbol into the controller's page matrix. CInt rounds the Single
    ''' page number to the nearest integer, and Row, being a Byte, is limited to 0–255.
    ''' </summary>
    Private Sub wcPriceFund1_ItemChange(ByVal Page As Single, ByVal Symbol As String, ByVal Row As Byte) Handles wcPriceFund1.ItemChange
        Try
            Controller.SetPageMatrixParameter(CInt(Page), Row, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Symbol)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + _
                        " : " & ex.Message + ", " + mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' With no symbol and a stored sector title, the caption becomes the window caption plus the
    ''' title, for example "X : Energy". The InStr check skips the rewrite when the title already
    ''' appears. Only this branch calls SetTextForm; the other branch resets Controller.Caption
    ''' alone.
    ''' </summary>
    Private Sub wcPriceFund1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcPriceFund1.LoadComplete
        Try
            Dim SectorTitle As String = Controller.GetParameter("SectorTitleName")
            If Symbol = "" AndAlso SectorTitle <> "" Then
                If InStr(Controller.Caption, SectorTitle) = 0 Then
                    Controller.Caption = GetWindowCaption(FeatureTypeID) & " : " & SectorTitle
                End If
                SetTextForm(Controller.Caption)
            Else
                Controller.Caption = GetWindowCaption(FeatureTypeID)
            End If
            ToolStripComboBox.Enabled = True
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + _
                        " : " & ex.Message + ", " + mdlFunctions.GetErrorLineNumber(ex))
        Finally
            ' Finally makes the base LoadComplete run, always with an empty symbol, and moves
            ' focus to the page strip even when setting the caption fails.
            LoadComplete("", TypeSymbol)
            ToolStripPrice.Focus()
        End Try
    End Sub

    Private Sub wcPriceFund1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcPriceFund1.MouseLeaveColumn
        Try
            If wcPriceFund1 IsNot Nothing Then
                mdiPortal.MouseLeaveColumn(bTooltimActive)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + _
                        " : " & ex.Message + ", " + mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcPriceFund1_MouseOverColumn(ByVal strColumn As String) Handles wcPriceFund1.MouseOverColumn
        Try
            ' Shows the tooltip for the hovered column, anchored on the control's PictureBox.
            If wcPriceFund1 IsNot Nothing Then
                mdiPortal.MouseOverColumn(wcPriceFund1.PictureBox, strColumn)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + _
                        " : " & ex.Message + ", " + mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Opens a bid/offer volume view for the symbol. SET symbols use it when BidOfferVolume is
    ''' permitted; otherwise the TFEX feature is used if permitted. With neither permission, nothing
    ''' opens. FormID names the template's existing view. If that view is found, it gets the new
    ''' symbol and is activated. If it is not found, or the lookup throws, a new view is created
    ''' with the argument "symbol:", for example "ABC:".
    ''' </summary>
    Private Sub wcPriceFund1_OpenBidOffPVol(ByVal Symbol As String) Handles wcPriceFund1.OpenBidOffPVol
        Try
            If Not Symbol = "" Then
                Dim FormID As String = TemplateList.GetTemplateByName(Controller.ParentTemplate).UniqID_BidVol
                'ถ้า set มี bid offer vol ให้ใช้ 
                If dicSET.ContainsKey(Symbol) AndAlso dictPermission.ContainsKey(FeatureType.BidOfferVolume) Then
                    If FormID = "" Then
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolume, 5, 5, 50, 50, False, Symbol + ":")
                        Exit Sub
                    Else
                        Try
                            ' A failed cast or lookup inside this loop is caught locally, so
                            ' control falls through to creating a new view instead of leaving the
                            ' handler.
                            For Each pkg As ModuleController In TemplateList.GetTemplateByName(Controller.ParentTemplate).Windows
                                If pkg.FormID = FormID Then
                                    CType(pkg.Form, BidOfferVol).wcBidOfferVol1.SymbolList = Symbol
                                    CType(pkg.Form, BidOfferVol).Active()
                                    Exit Sub
                                End If
                            Next
                        Catch ex As System.Exception
                        End Try
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolume, 5, 5, 50, 50, False, Symbol + ":")
                        Exit Sub
                    End If
                    'ถ้าเป็น option bid offer vol ให้ใช้
                ElseIf dictPermission.ContainsKey(FeatureType.BidOfferVolumeTFEX) Then
                    If FormID = "" Then
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolumeTFEX, 5, 5, 50, 50, False, Symbol + ":")
                        Exit Sub
                    Else
                        Try
                            ' This branch casts to BidOfferVol as well, so a match is handled the
                            ' same way as in the SET branch.
                            For Each pkg As ModuleController In TemplateList.GetTemplateByName(Controller.ParentTemplate).Windows
                                If pkg.FormID = FormID Then
                                    CType(pkg.Form, BidOfferVol).wcBidOfferVol1.SymbolList = Symbol
                                    CType(pkg.Form, BidOfferVol).Active()
                                    Exit Sub
                                End If
                            Next
                        Catch ex As System.Exception
                        End Try
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolumeTFEX, 5, 5, 50, 50, False, Symbol + ":")
                        Exit Sub
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + _
                            " : " & ex.Message + ", " + mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' A missing URL is treated as empty. After trimming, an empty string or "-" means there is no
    ''' fact sheet, so no download starts.
    ''' </summary>
    Private Sub wcPriceFund1_OpenFactSheetUrl(ByVal strSymbol As String, ByVal strUrl As String) Handles wcPriceFund1.OpenFactSheetUrl
        Try
            If strUrl Is Nothing Then
                strUrl = ""
            End If
            strUrl = strUrl.Trim()
            If strUrl <> "" AndAlso strUrl <> "-" Then
                frmMainAppRef.DownloadFundFactSheet(strSymbol, strUrl)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + _
                        " : " & ex.Message + ", " + mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The override both replaces the base member and handles the control's OpenWith event, which
    ''' sends the symbol to the base implementation.
    ''' </summary>
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcPriceFund1.OpenWith
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    ''' <summary>
    ''' Pushes the clicked price and its type to the trading screen, for a non-empty symbol only.
    ''' </summary>
    Private Sub wcPriceFund1_SendBidOff(ByVal Symbol As String, ByVal Value As String, ByVal Type As String) Handles wcPriceFund1.SendBidOff
        Try
            If Not Symbol = "" Then
                mdiPortal.SetValueToKETrade(Symbol, Value, Type)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + _
                        " : " & ex.Message + ", " + mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcPriceFund1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcPriceFund1.SendErrorMsg
        Call SendErrorMsg(SubName, ErrorMsg)
    End Sub

    ''' <summary>
    ''' Clearing the sector title when a specific symbol is requested stops the following
    ''' LoadComplete from reusing a stale title. Exceptions here are discarded without logging.
    ''' </summary>
    Private Sub wcPriceFund1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcPriceFund1.StartGetWs
        Try
            If Symbol <> "" Then
                Controller.SetParameter("SectorTitleName", "")
            End If
            Call StartGetWs(Symbol, TypeSymbol)
            ComboBoxFundType.Enabled = False
            mdiPortal.SetLinkIR(Symbol)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A pending page rename is first committed by simulating Enter. Nothing happens once MaxP
    ''' pages exist. AddPage has already counted the new page when CreatePageButton is called. The
    ''' new page's button sits at Items.Count - 2 because its separator is the last item.
    ''' </summary>
    Private Sub AddButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddButton.Click
        Try
            If TextBoxName.Visible = True Then TxtKeyDown(Me, New KeyEventArgs(Keys.Enter))
            If Controller.Pages.Count < MaxP Then
                Controller.AddPage(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                wcPriceFund1.AddPage()
                CreatePageButton(Controller.Pages.Count + 1)
                UpdateTemplate()
                Controller.Pages(Controller.Pages.Count - 1).TextName = "New Page"        'Update Matrix
                ToolStripPrice.Items(ToolStripPrice.Items.Count - 2).Text = "New Page"    'update Label
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveButton.Click
        Try
            ' The last page stays, and no page goes while a request is pending.
            If Controller.Pages.Count <= 1 OrElse Not wcPriceFund1.FlagGetWs Then Exit Sub
            If TextBoxName.Visible Then TxtKeyDown(Me, New KeyEventArgs(Keys.Enter))
            ' The page index in the controller and the item index in the strip are different
            ' numbers, because the strip also holds the label, separators and other buttons.
            Dim nPage As Integer = Controller.GetIndexOFPageCollectionByName(curPageName)
            If MsgBox("Do you want to remove page '" & Controller.Pages(nPage).TextName & "' ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm") <> MsgBoxResult.Yes Then Exit Sub
            Dim nItem As Integer = ToolStripPrice.Items.IndexOf(ToolStripPrice.Items(curPageName))
            Controller.RemovePageByName(curPageName)
            wcPriceFund1.RemovePage(nPage)
            ' The button goes with the separator that CreatePageButton put after it.
            ToolStripPrice.Items.RemoveAt(nItem + 1)
            ToolStripPrice.Items.RemoveAt(nItem)
            ' The page that took its place, or the new last one, opens as a click on its button opens it.
            curPageIndex = -1
            ' The page to show is clamped to the last page. With 3 pages, removing index 2 shows
            ' index 1. Removing index 0 shows the new index 0, which is the page that came after
            ' it.
            ClickButton(GetButtonIndexByPageIndex(Math.Min(nPage, Controller.Pages.Count - 1)), EventArgs.Empty)
            UpdateTemplate()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Clears the current page only if the control reports FlagGetWs and the user confirms. Each
    ''' confirmed clear creates its own BackgroundWorker, and the clearing happens in
    ''' ClearBgWorker_DoWork and ClearBgWorker_Complate.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClearButton.Click
        If TextBoxName.Visible Then TxtKeyDown(Me, New KeyEventArgs(Keys.Enter))
        If wcPriceFund1.FlagGetWs AndAlso MsgBox("Do you want to clear data of page '" & Controller.Pages(Controller.GetIndexOFPageCollectionByName(curPageName)).TextName & "' ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then
            Dim ClearBgWorker As New System.ComponentModel.BackgroundWorker
            AddHandler ClearBgWorker.DoWork, AddressOf ClearBgWorker_DoWork
            AddHandler ClearBgWorker.RunWorkerCompleted, AddressOf ClearBgWorker_Complate
            ClearBgWorker.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>
    ''' A click on either strip activates the form.
    ''' </summary>
    Private Sub ToolStrip2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStrip2.Click, ToolStripPrice.Click
        Active()
    End Sub

    ''' <summary>
    ''' The fund type picked is searched, else the asset management company picked.
    ''' </summary>
    Private Sub TStripBtnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TStripBtnSearch.Click
        ' Index 0 of the fund type list counts as no choice, so any real fund type wins over the
        ' company list.
        OpenSetSymbol(If(ToolStripComboBox.SelectedIndex > 0, ToolStripComboBox.SelectedItem, ToolStripComboBox6.SelectedItem))
    End Sub

    Private Sub ToolStripComboBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ToolStripComboBox.KeyDown, ToolStripComboBox6.KeyDown
        ' Enter reruns the search with the list that has focus, not with the priority order the
        ' Search button uses.
        If e.KeyCode = Keys.Enter Then OpenSetSymbol(DirectCast(sender, ToolStripComboBox).SelectedItem)
    End Sub

    ''' <summary>
    ''' The placeholder opens nothing: OpenSetSymbol finds no symbols in it.
    ''' </summary>
    Private Sub ToolStripComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripComboBox.SelectedIndexChanged, ToolStripComboBox6.SelectedIndexChanged
        ' In WinForms this event also fires when SelectedIndex is changed by code, so filling or
        ' resetting either list in code triggers OpenSetSymbol too.
        OpenSetSymbol(DirectCast(sender, ToolStripComboBox).SelectedItem)
    End Sub
#End Region

End Class
