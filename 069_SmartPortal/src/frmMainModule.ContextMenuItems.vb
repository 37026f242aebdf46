' Handles this module form's context-menu commands. Appearance items open a color or font dialog
' seeded from RefControl's current value, then write the choice to the controller and call
' RefreshProperties and UpdateTemplate. Link items turn on at most one of four link groups, on
' both the form and the controller, and rebuild the form title. The color-print,
' black-and-white-print and copy items only set booBW and booprint and start TimerPrinting, so
' both flags are in place before the timer first ticks. The remaining items open client forms for
' OpenWithSymbol through CreateClientForm, or pass the click on to the main application form.
Imports System.Threading
Imports System.Drawing.Printing
Imports TorneRel.Windows.Forms.StockChart

Partial Public Class frmMainModule
    Inherits MasterForm
    Implements IFormModule

#Region "Private Member Variables "
#End Region

    ''' <summary>
    ''' The methods in this file reach the controller through the Controller property, never through
    ''' this field.
    ''' </summary>
    Private WithEvents _Controller As ModuleController
    ''' <summary>
    ''' Created on first use by the print and copy handlers and then reused. Because it is declared
    ''' WithEvents, assigning it wires up any Handles clauses for its events.
    ''' </summary>
    Private WithEvents TimerPrinting As System.Windows.Forms.Timer

    Public Delegate Sub CloneCallBack()
    Public Delegate Sub SetTextCallBack(ByVal [text] As String)
    Public Delegate Sub ResizeChangedEventHandler()
    Public Delegate Sub SendSymbolLinkHandler(ByVal Symbol As String, ByVal TypeSymbol As String)

    Private Delegate Sub RegisterHotKeyHandler(ByVal hWnd As IntPtr)
    Private Delegate Sub SetControlFocusHandler()
    Private Delegate Sub DataInProcessHandler(ByVal strRet As String)

    ''' <summary>
    ''' Dispatch is on the clicked item's text, so item text must equal the resContextMenu constants
    ''' exactly. Any other text is ignored, and any exception is written to the error log.
    ''' </summary>
    Public Sub AppearanceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Any failure in a branch, including a failed cast of sender, is caught and logged.
        Try
            ' CType throws InvalidCastException when sender is not a ToolStripItem. The Catch
            ' below then logs it.
            Dim frmSenderMenuItem As ToolStripItem = CType(sender, ToolStripItem)
            Select Case frmSenderMenuItem.Text
                Case resContextMenu.TEXT_STRICKPRICE_BG_COLOR
                    ' The menu is closed before the modal dialog opens, so it does not stay open
                    ' behind the dialog.
                    ContextMenuStrip1.Close()
                    Dim bgColorDialog As New ColorDialog()
                    ' The dialog opens on the current color, so pressing OK without changing
                    ' anything stores the same value again.
                    bgColorDialog.Color = RefControl.StrickPriceBgColor
                    If bgColorDialog.ShowDialog() = DialogResult.OK Then
                        ' ToHtml gives a known color's name, such as "Red", and otherwise a hex
                        ' string: Color.FromArgb(255, 128, 0) becomes "#FF8000".
                        Controller.SetParameter(resModuleProperty.TEXT_STRICK_PRICE_BG_COLOR, ColorTranslator.ToHtml(bgColorDialog.Color))
                        ' This runs only after OK. Cancel leaves the controller and the template
                        ' untouched.
                        RefreshProperties()
                        UpdateTemplate()
                    End If
                    bgColorDialog.Dispose()
                Case resContextMenu.TEXT_ITMB_BG_COLOR
                    ContextMenuStrip1.Close()
                    Dim colorDialog1 As New ColorDialog()
                    colorDialog1.Color = RefControl.ITMBgColor
                    If colorDialog1.ShowDialog() = DialogResult.OK Then
                        Controller.SetParameter(resModuleProperty.TEXT_ITMB_BG_COLOR, ColorTranslator.ToHtml(colorDialog1.Color))
                        RefreshProperties()
                        UpdateTemplate()
                    End If
                    colorDialog1.Dispose()
                Case resContextMenu.TEXT_ATMLine_BG_COLOR
                    ContextMenuStrip1.Close()
                    ' The type is inferred as ColorDialog. The same name is declared again in the
                    ' next Case without conflict, because each Case block is its own scope.
                    Dim ATMColorDialog = New ColorDialog()
                    ATMColorDialog.Color = RefControl.ATMLineColor
                    If ATMColorDialog.ShowDialog() = DialogResult.OK Then
                        Controller.SetParameter(resModuleProperty.TEXT_ATM_LINE_BG_COLOR, ColorTranslator.ToHtml(ATMColorDialog.Color))
                        RefreshProperties()
                        UpdateTemplate()
                    End If
                    ATMColorDialog.Dispose()

                Case resContextMenu.TEXT_ATMCELL_BG_COLOR
                    ContextMenuStrip1.Close()
                    Dim ATMColorDialog = New ColorDialog()
                    ATMColorDialog.Color = RefControl.ATMCellColor
                    If ATMColorDialog.ShowDialog() = DialogResult.OK Then
                        Controller.SetParameter(resModuleProperty.TEXT_ATM_CELL_BG_COLOR, ColorTranslator.ToHtml(ATMColorDialog.Color))
                        RefreshProperties()
                        UpdateTemplate()
                    End If
                    ATMColorDialog.Dispose()

                Case resContextMenu.TEXT_STRICKPRICE_FONT_COLOR
                    ContextMenuStrip1.Close()
                    Dim colorDialog2 As New ColorDialog()
                    colorDialog2.Color = RefControl.StrickPriceFontColor
                    If colorDialog2.ShowDialog() = DialogResult.OK Then
                        Controller.SetParameter(resModuleProperty.TEXT_STRICK_PRICE_FONT_COLOR, ColorTranslator.ToHtml(colorDialog2.Color))
                        RefreshProperties()
                        UpdateTemplate()
                    End If
                Case resContextMenu.TEXT_NOTRADE_FONT_COLOR
                    ContextMenuStrip1.Close()
                    Dim noTradeColorDialog As New ColorDialog()
                    noTradeColorDialog.Color = RefControl.NoTradeColor
                    If noTradeColorDialog.ShowDialog() = DialogResult.OK Then
                        Controller.SetParameter(resModuleProperty.TEXT_NO_TRADE_COLOR, ColorTranslator.ToHtml(noTradeColorDialog.Color))
                        RefreshProperties()
                        UpdateTemplate()
                    End If
                ' Unlike the branches above, this one and the font, background and grid branches
                ' write through dedicated Controller properties rather than SetParameter. They
                ' also select mdiPortal before updating.
                Case resContextMenu.TEXT_HOTNEWS_COLOR
                    ContextMenuStrip1.Close()
                    Dim colorDialog3 As ColorDialog
                    colorDialog3 = New ColorDialog()
                    colorDialog3.Color = RefControl.HotNewsColor
                    If colorDialog3.ShowDialog() = DialogResult.OK Then
                        mdiPortal.Select()
                        Controller.HotnewsColor = ColorTranslator.ToHtml(colorDialog3.Color)
                        RefreshProperties()
                        UpdateTemplate()
                    End If
                    colorDialog3 = Nothing
                Case resContextMenu.TEXT_MENU_FONT_COLOR
                    ContextMenuStrip1.Close()
                    Dim colorDialog4 As ColorDialog
                    colorDialog4 = New ColorDialog()
                    colorDialog4.Color = RefControl.Fontcolor
                    If colorDialog4.ShowDialog() = DialogResult.OK Then
                        mdiPortal.Select()
                        Controller.FontColor = ColorTranslator.ToHtml(colorDialog4.Color)
                        RefreshProperties()
                        UpdateTemplate()
                    End If
                    colorDialog4 = Nothing
                Case resContextMenu.TEXT_MENU_BG_COLOR
                    ContextMenuStrip1.Close()
                    Dim colorDialog5 As ColorDialog
                    colorDialog5 = New ColorDialog()
                    colorDialog5.Color = RefControl.BgColor
                    If colorDialog5.ShowDialog = DialogResult.OK Then
                        mdiPortal.Select()
                        Controller.BgColor = ColorTranslator.ToHtml(colorDialog5.Color)
                        RefreshProperties()
                        UpdateTemplate()
                    End If
                    colorDialog5.Dispose()
                    colorDialog5 = Nothing
                Case resContextMenu.TEXT_MENU_FONT
                    ContextMenuStrip1.Close()
                    ' The font dialog is given this form and its starting font through properties
                    ' before ShowDialog is called.
                    frmSetFontDialog.Form = Me
                    Dim ofont As Font
                    ' For eFinTrade the font object is taken straight from RefControl. Other
                    ' features build a new Font from FontName and FontSize, where CInt rounds half
                    ' to even, so a size of 8.5 becomes 8 and 9.75 becomes 10.
                    If Me.FeatureTypeID = FeatureType.eFinTrade Then
                        ofont = RefControl.FontToDisplay
                    Else
                        ofont = New Font(CStr(RefControl.FontName), CInt(RefControl.FontSize))
                    End If
                    frmSetFontDialog.isGraph = False
                    frmSetFontDialog.FontName = ofont.Name
                    ' Fractional sizes are rounded the same way, so an 8.5 pt font opens the
                    ' dialog at 8.
                    frmSetFontDialog.FontSize = CInt(ofont.Size)
                    ' Only the Font created above is disposed. The eFinTrade font belongs to
                    ' RefControl, which keeps using it.
                    If Me.FeatureTypeID <> FeatureType.eFinTrade Then ofont.Dispose()

                    If frmSetFontDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        mdiPortal.Select()
                        Controller.FontName = frmSetFontDialog.FontName
                        ' The controller holds the font size as a string, for example "10".
                        Controller.FontSize = CStr(frmSetFontDialog.FontSize)
                        RefreshProperties()
                        UpdateTemplate()
                    End If
                Case resContextMenu.TEXT_MENU_GRID_COLOR
                    ContextMenuStrip1.Close()
                    Dim colorDialog6 As ColorDialog
                    colorDialog6 = New ColorDialog()
                    colorDialog6.Color = RefControl.GridColor
                    If colorDialog6.ShowDialog() = DialogResult.OK Then
                        mdiPortal.Select()
                        Controller.GridColor = ColorTranslator.ToHtml(colorDialog6.Color)
                        RefreshProperties()
                        UpdateTemplate()
                    End If
                    colorDialog6 = Nothing
            End Select
        Catch ex As Exception
            ' Each log entry reads declaring type, method signature, exception message, then
            ' whatever GetErrorLineNumber returns, all joined with ", " and " : ".
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Toggles one of four link groups, chosen by the clicked item's text. Turning a group on
    ''' clears the other three on both the form and the controller, so at most one group is active.
    ''' Clicking the active group again leaves no group active. Exceptions are discarded by the
    ''' empty Catch.
    ''' </summary>
    Public Sub LinkToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' Clearing every dropdown image first means the marker image can only end up on the
            ' item just clicked. This also happens when the text matches no case.
            For Each item As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                item.Image = Nothing
            Next

            Dim mnuCurrent As ToolStripItem = CType(sender, ToolStripItem)
            Select Case mnuCurrent.Text
                Case resContextMenu.TEXT_MENU_LINK_1
                    ' Example: with link 2 active, clicking link 1 finds FormLink False and takes
                    ' the Else path, setting Link1 True and Link2 to Link4 False. A second click
                    ' on link 1 finds FormLink True and clears it.
                    If Me.FormLink Then
                        mnuCurrent.Image = Nothing
                        Me.FormLink = False
                        Me.Controller.Link1 = False
                    Else
                        If Not Me.FormLink Then
                            ' The fifth image in ImageList1 (index 4) is used as the marker for
                            ' the active link.
                            mnuCurrent.Image = Me.ImageList1.Images.Item(3)
                            Me.FormLink = True
                            Me.Controller.Link1 = True

                            Me.FormLink2 = False
                            Me.Controller.Link2 = False

                            Me.FormLink3 = False
                            Me.Controller.Link3 = False

                            Me.FormLink4 = False
                            Me.Controller.Link4 = False
                        End If
                    End If

                    ' The title is the caption and full name joined with no separator, after a
                    ' leading space. For the two bid/offer feature types, Controller.Form is cast
                    ' to append strStatusTfex. If the form is not of the expected type, the cast
                    ' throws and the title stays unchanged.
                    If Me.FeatureTypeID = FeatureType.ThreeBestBidOffer Then
                        Me.SetTextForm(" " & Controller.Caption & Controller.FullName & DirectCast(Controller.Form, BidOfferSET).strStatusTfex)
                    ElseIf FeatureTypeID = FeatureType.ThreeBestBidOfferTFEX Then
                        Me.SetTextForm(" " & Controller.Caption & Controller.FullName & DirectCast(Controller.Form, BidOfferTFEX).strStatusTfex)
                    Else
                        Me.SetTextForm(" " & Controller.Caption & Controller.FullName)
                    End If
                    ' Exit Select only leaves the Select block early. VB cases never fall through,
                    ' so behavior would be the same without it.
                    Exit Select
                Case resContextMenu.TEXT_MENU_LINK_2
                    If Me.FormLink2 Then
                        mnuCurrent.Image = Nothing
                        Me.FormLink2 = False
                        Me.Controller.Link2 = False
                    Else
                        If Not Me.FormLink2 Then
                            mnuCurrent.Image = Me.ImageList1.Images.Item(3)
                            Me.FormLink = False
                            Me.Controller.Link1 = False

                            Me.FormLink2 = True
                            Me.Controller.Link2 = True

                            Me.FormLink3 = False
                            Me.Controller.Link3 = False

                            Me.FormLink4 = False
                            Me.Controller.Link4 = False
                        End If
                    End If


                    If Me.FeatureTypeID = FeatureType.ThreeBestBidOffer Then
                        Me.SetTextForm(" " & Controller.Caption & Controller.FullName & DirectCast(Controller.Form, BidOfferSET).strStatusTfex)
                    ElseIf FeatureTypeID = FeatureType.ThreeBestBidOfferTFEX Then
                        Me.SetTextForm(" " & Controller.Caption & Controller.FullName & DirectCast(Controller.Form, BidOfferTFEX).strStatusTfex)
                    Else
                        Me.SetTextForm(" " & Controller.Caption & Controller.FullName)
                    End If
                    Exit Select

                Case resContextMenu.TEXT_MENU_LINK_3
                    If Me.FormLink3 Then
                        mnuCurrent.Image = Nothing
                        Me.FormLink3 = False
                        Me.Controller.Link3 = False
                    Else
                        If Not Me.FormLink3 Then
                            mnuCurrent.Image = Me.ImageList1.Images.Item(3)
                            Me.FormLink = False
                            Me.Controller.Link1 = False

                            Me.FormLink2 = False
                            Me.Controller.Link2 = False

                            Me.FormLink3 = True
                            Me.Controller.Link3 = True

                            Me.FormLink4 = False
                            Me.Controller.Link4 = False
                        End If
                    End If

                    If Me.FeatureTypeID = FeatureType.ThreeBestBidOffer Then
                        Me.SetTextForm(" " & Controller.Caption & Controller.FullName & DirectCast(Controller.Form, BidOfferSET).strStatusTfex)
                    ElseIf FeatureTypeID = FeatureType.ThreeBestBidOfferTFEX Then
                        Me.SetTextForm(" " & Controller.Caption & Controller.FullName & DirectCast(Controller.Form, BidOfferTFEX).strStatusTfex)
                    Else
                        Me.SetTextForm(" " & Controller.Caption & Controller.FullName)
                    End If
                    Exit Select
                Case resContextMenu.TEXT_MENU_LINK_4
                    If Me.FormLink4 Then
                        mnuCurrent.Image = Nothing
                        Me.FormLink4 = False
                        Me.Controller.Link4 = False
                    Else
                        If Not Me.FormLink4 Then
                            mnuCurrent.Image = Me.ImageList1.Images.Item(3)
                            Me.FormLink = False
                            Me.Controller.Link1 = False

                            Me.FormLink2 = False
                            Me.Controller.Link2 = False

                            Me.FormLink3 = False
                            Me.Controller.Link3 = False

                            Me.FormLink4 = True
                            Me.Controller.Link4 = True
                        End If
                    End If

                    If Me.FeatureTypeID = FeatureType.ThreeBestBidOffer Then
                        Me.SetTextForm(" " & Controller.Caption & Controller.FullName & DirectCast(Controller.Form, BidOfferSET).strStatusTfex)
                    ElseIf FeatureTypeID = FeatureType.ThreeBestBidOfferTFEX Then
                        Me.SetTextForm(" " & Controller.Caption & Controller.FullName & DirectCast(Controller.Form, BidOfferTFEX).strStatusTfex)
                    Else
                        Me.SetTextForm(" " & Controller.Caption & Controller.FullName)
                    End If

                    Exit Select
                ' Unrecognized text changes no link state, but the images were already cleared by
                ' the loop above.
                Case Else
                    Exit Select
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Color print: booBW False, booprint True. The menu is hidden first, and the timer starts
    ''' after a delay of 300 ms.
    ''' </summary>
    Private Sub ColorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ColorToolStripMenuItem.Click
        Try
            ContextMenuStrip1.Hide()
            ' A single timer instance is shared by the three print/copy handlers. Each click
            ' restarts it with new flag values, so clicks in quick succession leave only the
            ' latest flags in effect.
            If TimerPrinting Is Nothing Then
                TimerPrinting = New System.Windows.Forms.Timer
            End If
            Me.booBW = False
            booprint = True
            ' Setting Enabled to True and calling Start both start the timer. The Interval set
            ' between them gives a 300 ms period.
            TimerPrinting.Enabled = True
            TimerPrinting.Interval = 300
            TimerPrinting.Start()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Black-and-white print: booBW True and booprint True. Otherwise it matches the color-print
    ''' handler.
    ''' </summary>
    Private Sub BlackWhiteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BlackWhiteToolStripMenuItem.Click
        Try
            ContextMenuStrip1.Hide()
            If TimerPrinting Is Nothing Then
                TimerPrinting = New System.Windows.Forms.Timer
            End If
            Me.booBW = True
            booprint = True
            TimerPrinting.Enabled = True
            TimerPrinting.Interval = 300
            TimerPrinting.Start()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copy uses the same timer path but with booprint False, which is what tells it apart from the
    ''' two print items. booBW is True, as for black-and-white.
    ''' </summary>
    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click
        Try
            ContextMenuStrip1.Hide()
            If TimerPrinting Is Nothing Then
                TimerPrinting = New System.Windows.Forms.Timer
            End If
            Me.booBW = True
            booprint = False
            TimerPrinting.Enabled = True
            TimerPrinting.Interval = 300
            TimerPrinting.Start()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Opens only when a symbol is present and dicSET contains it. The symbol is passed through
    ''' oEncryptDecrypt.Encode, unlike the fundamental items below, which pass it unchanged.
    ''' </summary>
    Private Sub PEPBVZoneAnalysisToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PEPBVZoneAnalysisToolStripMenuItem.Click
        If Not Me.OpenWithSymbol = "" Then
            If dicSET.ContainsKey(Me.OpenWithSymbol) Then
                CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PePbvZoneAnalysis, 5, 5, 65, 50, False, oEncryptDecrypt.Encode(Me.OpenWithSymbol), False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same guard and encoding as the PE/PBV item. Only the feature type differs; the numeric
    ''' arguments are the same.
    ''' </summary>
    Private Sub FScoreGScoreAnalysisToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FScoreGScoreAnalysisToolStripMenuItem.Click
        If Not Me.OpenWithSymbol = "" Then
            If dicSET.ContainsKey(Me.OpenWithSymbol) Then
                CreateClientForm(TemplateList.ActiveTemplate, FeatureType.FScoreGScoreAnalysis, 5, 5, 65, 50, False, oEncryptDecrypt.Encode(Me.OpenWithSymbol), False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Needs only a non-empty symbol. No dicSET lookup is made, and the symbol is passed unencoded.
    ''' </summary>
    Private Sub FundamentalStatusToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FundamentalStatusToolStripMenuItem.Click
        If Not Me.OpenWithSymbol = "" Then
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.FundamentalStatus, 5, 5, 70, 80, False, Me.OpenWithSymbol, False)
        End If
    End Sub

    ''' <summary>
    ''' Same as Fundamental Status, apart from the feature type and its numeric arguments.
    ''' </summary>
    Private Sub FundamentalRankingToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FundamentalRankingToolStripMenuItem.Click
        If Not Me.OpenWithSymbol = "" Then
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.FundamentalRanking, 5, 5, 80, 70, False, Me.OpenWithSymbol, False)
        End If
    End Sub

    ''' <summary>
    ''' The menu item's Tag must hold a SymbolFundItem. A null sender or Tag does nothing, and a Tag
    ''' of another type throws InvalidCastException, which is logged.
    ''' </summary>
    Private Sub FactSheetFundToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FactSheetFundToolStripMenuItem.Click
        Try
            If sender IsNot Nothing AndAlso TypeOf sender Is ToolStripMenuItem AndAlso DirectCast(sender, ToolStripMenuItem).Tag IsNot Nothing Then
                Dim foundItem = DirectCast(DirectCast(sender, ToolStripMenuItem).Tag, SymbolFundItem)
                ' The fund's symbol and fact-sheet URL are handed to the main application form to
                ' perform the download.
                mdlMain.frmMainAppRef.DownloadFundFactSheet(foundItem.Symbol, foundItem.FactSheetUrl)
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' There is no empty-symbol check and no Try here, so OpenWithSymbol goes to CreateClientForm
    ''' as it is, even when empty.
    ''' </summary>
    Private Sub Best10BidOfferToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Best10BidOfferToolStripMenuItem.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOffer10Spread, 5, 5, 50, 70, False, Me.OpenWithSymbol, False)
    End Sub

    ''' <summary>
    ''' Like Best 10 Bid/Offer, this passes OpenWithSymbol unchecked, only with BidOfferVol10Spread
    ''' and different numeric arguments.
    ''' </summary>
    Private Sub Vol10SpreadToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Vol10SpreadToolStripMenuItem.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVol10Spread, 5, 5, 50, 50, False, Me.OpenWithSymbol, False)
    End Sub

    ''' <summary>
    ''' This and the four handlers below forward the click to the matching handler on the main
    ''' application form. They keep the original sender and pass Nothing for the event arguments.
    ''' </summary>
    Private Sub PriceETFToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PriceETFToolStripMenuItem.Click
        mdlMain.frmMainAppRef.ETFToolStripMenuItem_Click(sender, Nothing)
    End Sub

    Private Sub PriceDRToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PriceDRToolStripMenuItem.Click
        mdlMain.frmMainAppRef.DRToolStripMenuItem_Click(sender, Nothing)
    End Sub

    Private Sub PriceByLeveagedETFToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PriceByLeveagedETFToolStripMenuItem.Click
        mdlMain.frmMainAppRef.LeverageETFToolStripMenuItem_Click(sender, Nothing)
    End Sub

    Private Sub PriceByInverseETFToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PriceByInverseETFToolStripMenuItem.Click
        mdlMain.frmMainAppRef.InverseETFToolStripMenuItem_Click(sender, Nothing)
    End Sub

    Private Sub PriceByLeverageInverseETFToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PriceByLeverageInverseETFToolStripMenuItem.Click
        mdlMain.frmMainAppRef.LeveragedInverseETFToolStripMenuItem_Click(sender, Nothing)
    End Sub

End Class
