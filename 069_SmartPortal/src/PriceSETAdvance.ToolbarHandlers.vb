' Event handlers for the price board form, relaying events from wcPriceSETAdvance1 into Controller
' parameters, toolbar state and mdiPortal, and handling the toolbar page commands. Add, remove and
' clear keep three things in step: Controller.Pages, the pages inside wcPriceSETAdvance1 and the
' page buttons on the toolbar. ControlType decides whether ToolStripPrice and ToolStripComboBox
' (PricePlus) or ToolStripSmartRanking and its group combo are used. Most page actions do nothing
' while bGetWs is False, and they first commit any open rename by feeding an Enter key to
' TxtKeyDown. Favorites profiles are loaded when the form is shown and once more when
' tmReInitialProfile fires.
Imports System.ComponentModel
Imports System.Resources
Imports TorneRel.Libraries.Serialization.Common


Partial Public Class PriceSETAdvance
    Inherits frmMainModule



#Region "Handle Control"

    ''' <summary>
    ''' Stores the new sort in Controller and shows it on tslCurrentSortColumn, but only for
    ''' SmartRanking; the Unsorted button is refreshed in every case.
    ''' </summary>
    Private Sub wcPriceSETAdvance1_SaveSortColumn(ByVal strSaveColumn As String, ByVal strSortType As String) Handles wcPriceSETAdvance1.SaveSortColumn
        If Not wcPriceSETAdvance1 Is Nothing AndAlso _
        wcPriceSETAdvance1.ControlType = TorneRel.Windows.Forms.PriceSETAdvance.enumControlType.SmartRanking Then
            'Save Sort Column
            If strSaveColumn <> "" Then
                ' Both values are trimmed before saving, so a padded column or type such as " 1 "
                ' is stored as "1".
                strSaveColumn = strSaveColumn.Trim
            End If
            If strSortType <> "" Then
                strSortType = strSortType.Trim
            End If
            Controller.SetParameter("CurrentSortColumn", strSaveColumn)
            Controller.SetParameter("CurrentSortType", strSortType)
            ' show image sort in button
            If strSaveColumn = "" OrElse strSaveColumn Is Nothing OrElse strSaveColumn = "Unsorted" Then
                tslCurrentSortColumn.Text = "Unsorted"
                tslCurrentSortColumn.Image = Nothing
            Else
                ' A sort type of 1 shows the decreasing icon, and any other number shows the
                ' increasing one.
                If CDbl(strSortType) = 1 Then
                    tslCurrentSortColumn.Image = My.Resources.sort_decrease
                Else
                    tslCurrentSortColumn.Image = My.Resources.sort_incr
                End If
                ' The label shows the column's display name from the control, not the raw stored
                ' key.
                tslCurrentSortColumn.Text = wcPriceSETAdvance1.GetNameColumnByEnum(strSaveColumn)
            End If
        End If
        SetDisableUnsorted()
    End Sub


    ''' <summary>
    ''' The Unsorted button is disabled only when the control exists and its grid has no current
    ''' sort column; when the control is Nothing the button stays enabled.
    ''' </summary>
    Private Sub SetDisableUnsorted()
        If ToolStripButtonUnsorted Is Nothing Then Exit Sub
        If Not wcPriceSETAdvance1 Is Nothing AndAlso wcPriceSETAdvance1.oGridList.CurrentColumnSort Is Nothing Then
            ToolStripButtonUnsorted.Enabled = False
        Else
            ToolStripButtonUnsorted.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' Hands a symbol with its value and type to the trade window, skipping empty symbols; failures
    ''' are logged and not rethrown.
    ''' </summary>
    Private Sub wcPriceSETAdvance1_SendBidOff(ByVal Symbol As String, ByVal Value As String, ByVal Type As String) Handles wcPriceSETAdvance1.SendBidOff
        Try
            If Symbol <> "" Then
                mdiPortal.SetValueToKETrade(Symbol, Value, Type)
            End If
        Catch ex As Exception
            ' Log entries take the form "declaring type, method : message, line", the same pattern
            ' used by every handler in this class.
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    Private Sub wcPriceSETAdvance1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcPriceSETAdvance1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub


    ''' <summary>
    ''' Counts consecutive load failures on the active page. A success resets the count to 0 and
    ''' sets btnCurPage.Tag to 1. Failures only add to the count until it reaches 5: the fourth
    ''' failure leaves Tag alone, and the fifth sets it to 1.
    ''' </summary>
    Private Sub wcPriceSETAdvance1_SetLoadPageStatus(ByVal bAction As Boolean) Handles wcPriceSETAdvance1.SetLoadPageStatus
        Try
            If Not bAction Then
                wcPriceSETAdvance1.oPages.ActivePage.FailNumber += 1
            Else
                wcPriceSETAdvance1.oPages.ActivePage.FailNumber = 0
            End If
            If Not btnCurPage Is Nothing AndAlso (bAction OrElse wcPriceSETAdvance1.oPages.ActivePage.FailNumber >= 5) Then
                btnCurPage.Tag = 1
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' A non-empty symbol clears the sector title first, then the lookup starts, the group combo of
    ''' the current mode is disabled, and the IR link follows the symbol.
    ''' </summary>
    Private Sub wcPriceSETAdvance1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcPriceSETAdvance1.StartGetWs
        Try
            If Symbol <> "" Then
                Controller.SetParameter("SectorTitleName", "")
            End If
            StartGetWs(Symbol, TypeSymbol)
            If wcPriceSETAdvance1.ControlType = TorneRel.Windows.Forms.PriceSETAdvance.enumControlType.PricePlus Then
                ToolStripComboBox.Enabled = False
            Else
                ToolStripComboBoxSelectGroupSmartRanking.Enabled = False
            End If
            mdiPortal.SetLinkIR(Symbol)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Adds a page only while the Controller holds fewer than MaxP pages. It is added to the
    ''' Controller first and then to the control, so both lists end with the same new last page.
    ''' </summary>
    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click, ToolStripButtonAddSmartRanking.Click
        Try
            If wcPriceSETAdvance1.bGetWs = False Then Exit Sub


            ' Commits a rename still being typed, so the old page keeps its name before a new page
            ' is created.
            If TextBoxName.Visible Then
                TxtKeyDown(Me, New KeyEventArgs(Keys.Enter))
            End If

            If Controller.Pages.Count < MaxP Then

                Controller.AddPageAdvance(DefaultRowTemplate, New String() {My.Resources.resModuleProperty.TEXT_SYMBOL_LIST})
                wcPriceSETAdvance1.AddPage(DefaultRowTemplate)

                ' The value passed is one more than the page count, which already includes the new
                ' page.
                Call CreatePageButton((Controller.Pages.Count + 1))

                UpdateTemplate()
                ' The new page is the last one in Controller.Pages, and its toolbar button is read
                ' as the item two from the end of the mode's toolbar.
                Controller.Pages(Controller.Pages.Count - 1).TextName = "New Page"
                If wcPriceSETAdvance1.ControlType = TorneRel.Windows.Forms.PriceSETAdvance.enumControlType.PricePlus Then
                    ToolStripPrice.Items(ToolStripPrice.Items.Count - 2).Text = "New Page"
                Else
                    Me.ToolStripSmartRanking.Items(Me.ToolStripSmartRanking.Items.Count - 2).Text = "New Page"
                End If


            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Removes the current page after a Yes/No prompt. It refuses when only one page is left or
    ''' while bGetWs is False, then picks the next toolbar page as the active one.
    ''' </summary>
    Private Sub RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonRemoveSmartRanking.Click, RemoveButton.Click

        Try
            If Controller.Pages.Count <= 1 OrElse wcPriceSETAdvance1.bGetWs = False Then Exit Sub


            If TextBoxName.Visible Then
                TxtKeyDown(Me, New KeyEventArgs(Keys.Enter))
            End If


            Dim pageName As String = Controller.Pages(Controller.GetIndexOFPageCollectionByName(curPageName)).TextName

            If MsgBox("Do you want to remove page '" & pageName & "' ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm") <> MsgBoxResult.Yes Then Exit Sub


            ' The page is removed by name from the Controller and by index from the control;
            ' curPageName and curPageIndex must still describe the removed page here.
            Controller.RemovePageByName(curPageName)
            wcPriceSETAdvance1.RemovePage(curPageIndex)

            Dim sSymbolList As String = ""
            Dim ToolStripPriceTmp As ToolStrip = Nothing
            If wcPriceSETAdvance1.ControlType = TorneRel.Windows.Forms.PriceSETAdvance.enumControlType.PricePlus Then
                ToolStripPriceTmp = ToolStripPrice
            Else
                ToolStripPriceTmp = ToolStripSmartRanking
            End If

            ' Finds the button whose Name equals the current page name.
            For Each t As ToolStripItem In ToolStripPriceTmp.Items
                If t.Name = curPageName Then
                    Dim i As Integer = 0
                    i = ToolStripPriceTmp.Items.IndexOf(t)
                    ' The item after the button is removed first, because removing index i first
                    ' would shift that item down to i.
                    ToolStripPriceTmp.Items.RemoveAt(i + 1)
                    ToolStripPriceTmp.Items.RemoveAt(i)
                    ' set active next page
                    Try
                        ' After the pair is gone, Items(i) is whatever followed them. If it is not
                        ' a ToolStripButton, the CType throws and the Catch block below picks a
                        ' fixed button instead.
                        If ToolStripPriceTmp.Items.Count > 0 Then
                            CType(ToolStripPriceTmp.Items(i), System.Windows.Forms.ToolStripButton).Checked = True
                            curPageIndex = Controller.GetIndexOFPageCollectionByName(CType(ToolStripPriceTmp.Items(i), System.Windows.Forms.ToolStripButton).Name)
                            curPageName = ToolStripPriceTmp.Items(i).Name
                            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
                            ' A button with no Tag is loaded from its saved symbol list. Loading
                            ' is skipped when the list holds only separators: ";;" strips to ""
                            ' and leaves sSymbolList non-empty for the check after the loop.
                            If ToolStripPriceTmp.Items(i).Tag Is Nothing Then
                                btnCurPage = ToolStripPriceTmp.Items(i)
                                sSymbolList = Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                                If sSymbolList.Replace(";", "") <> "" Then
                                    wcPriceSETAdvance1.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)
                                End If
                            Else
                                ' A button with a Tag only switches the control's page index, and
                                ' sSymbolList is cleared so no reload is flagged.
                                btnCurPage = ToolStripPriceTmp.Items(i)
                                sSymbolList = ""
                                wcPriceSETAdvance1.SetPageIndex(curPageIndex)
                            End If
                        End If
                    Catch ex As Exception
                        ' Fallback: the first page button is taken to be item 2 on ToolStripPrice
                        ' or item 5 on ToolStripSmartRanking, and the page index is reset to 0.
                        If ToolStripPriceTmp.Items.Count > 0 Then
                            Dim btn As System.Windows.Forms.ToolStripButton = Nothing
                            If wcPriceSETAdvance1.ControlType = TorneRel.Windows.Forms.PriceSETAdvance.enumControlType.PricePlus Then
                                CType(ToolStripPriceTmp.Items(2), System.Windows.Forms.ToolStripButton).Checked = True
                                curPageName = ToolStripPriceTmp.Items(2).Name
                                btn = ToolStripPriceTmp.Items(2)
                            Else
                                CType(Me.ToolStripSmartRanking.Items(5), System.Windows.Forms.ToolStripButton).Checked = True
                                curPageName = Me.ToolStripSmartRanking.Items(5).Name
                                btn = ToolStripSmartRanking.Items(5)
                            End If
                            curPageIndex = 0
                            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
                            If btn.Tag Is Nothing Then
                                btnCurPage = btn
                                sSymbolList = Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                                If sSymbolList.Replace(";", "") <> "" Then
                                    wcPriceSETAdvance1.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)
                                End If
                            Else
                                btnCurPage = btn
                                sSymbolList = ""
                                wcPriceSETAdvance1.SetPageIndex(0)
                            End If
                        End If
                    End Try
                    Exit For
                End If
            Next

            ' The flag is True only for a list made entirely of semicolons. For example, ";;;"
            ' gives True, while "" and "PTT;" give False.
            Dim bNeedLoadsymbol As Boolean = False
            If sSymbolList <> "" AndAlso sSymbolList.Replace(";", "") = "" Then
                bNeedLoadsymbol = True
            End If
            wcPriceSETAdvance1.SetNewPageIndex(curPageIndex, bNeedLoadsymbol)

            ' The template is saved only after the Controller, the control and the toolbar all
            ' reflect the removal.
            UpdateTemplate()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' After a rename is committed and the user confirms, the current page's data is cleared on a
    ''' BackgroundWorker. ClearBgWorker_DoWork runs off the UI thread and ClearBgWorker_Complate
    ''' runs when it ends.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click, ToolStripButtonClearSmartRanking.Click
        If wcPriceSETAdvance1.bGetWs = False Then Exit Sub


        If TextBoxName.Visible Then
            TxtKeyDown(Me, New KeyEventArgs(Keys.Enter))
        End If

        ' clear list symbol for page current

        Dim pageName As String = Controller.Pages(Controller.GetIndexOFPageCollectionByName(curPageName)).TextName
        If wcPriceSETAdvance1.bGetWs AndAlso MsgBox("Do you want to clear data of page '" & pageName & "' ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then
            Dim thClean As New System.ComponentModel.BackgroundWorker
            AddHandler thClean.DoWork, AddressOf ClearBgWorker_DoWork
            AddHandler thClean.RunWorkerCompleted, AddressOf ClearBgWorker_Complate
            thClean.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>
    ''' A click anywhere on either toolbar calls Active.
    ''' </summary>
    Private Sub ToolStrip2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStrip2.Click, ToolStripPrice.Click

        Active()

    End Sub


#Region "Set symbol"

    ''' <summary>
    ''' Pressing Enter in either group combo opens symbol setup, but only for an authorized user.
    ''' </summary>
    Private Sub ToolStripComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripComboBox.KeyDown, ToolStripComboBoxSelectGroupSmartRanking.KeyDown
        If Authorize Then
            If e.KeyCode = Keys.Enter Then
                OpenSetSymbol("")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Picking the "Select Group" placeholder in the combo of the current mode does nothing. Any
    ''' other choice opens symbol setup once the control has loaded, then returns focus to its
    ''' picture box.
    ''' </summary>
    Private Sub ToolStripComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripComboBox.SelectedIndexChanged, ToolStripComboBoxSelectGroupSmartRanking.SelectedIndexChanged
        If (wcPriceSETAdvance1.ControlType = TorneRel.Windows.Forms.PriceSETAdvance.enumControlType.PricePlus AndAlso Me.ToolStripComboBox.SelectedItem <> "Select Group") OrElse _
        (wcPriceSETAdvance1.ControlType = TorneRel.Windows.Forms.PriceSETAdvance.enumControlType.SmartRanking AndAlso Me.ToolStripComboBoxSelectGroupSmartRanking.SelectedItem <> "Select Group") Then
            If wcPriceSETAdvance1.bLoaded Then
                OpenSetSymbol("")
                wcPriceSETAdvance1.PictureBox.Focus()
            End If
        End If
    End Sub

#End Region

#Region "Public Function"

    ''' <summary>
    ''' Opens the column customizer only when the user is authorized, the control exists and bGetWs
    ''' is True.
    ''' </summary>
    Private Sub tsbtnCustomizeColumn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripCustomize.Click, ToolStripButtonSetting.Click
        If Authorize AndAlso Not wcPriceSETAdvance1 Is Nothing AndAlso wcPriceSETAdvance1.bGetWs Then
            wcPriceSETAdvance1.ShowCustomize()
        End If
    End Sub


#End Region

#Region "Handlers joined"

    ''' <summary>
    ''' The favorites profiles are read when the window shows, and once more through
    ''' tmReInitialProfile, as on the fund board.
    ''' </summary>
    Private Sub PriceSETAdvance_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Unauthorized users get neither the first load nor the timer.
        If Not Authorize Then Exit Sub
        InitialProfile()
        ' The timer may already be Nothing after its single run has disposed it.
        If tmReInitialProfile IsNot Nothing Then tmReInitialProfile.Start()
    End Sub

    ''' <summary>
    ''' Runs once: the Finally block disposes the timer and sets it to Nothing even when
    ''' InitialProfile throws, so no further reload happens.
    ''' </summary>
    Private Sub tmReInitialProfile_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmReInitialProfile.Elapsed
        Try
            If Authorize Then InitialProfile()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            tmReInitialProfile.Dispose()
            tmReInitialProfile = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing for unauthorized users or when the grid has no current sort column, which
    ''' matches the rule that enables this button.
    ''' </summary>
    Private Sub ToolStripButtonUnsorted_Click(sender As Object, e As EventArgs) Handles ToolStripButtonUnsorted.Click
        If Not Authorize Then Exit Sub
        If wcPriceSETAdvance1.oGridList.CurrentColumnSort Is Nothing Then Exit Sub
        wcPriceSETAdvance1.Unsorted()
    End Sub

    ''' <summary>
    ''' A picked favorites profile gives the board its columns and sort.
    ''' </summary>
    Private Sub ToolStripComboBoxFavoritesColumn_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBoxFavoritesColumn.SelectedIndexChanged
        Try
            Dim strName As String = CStr(ToolStripComboBoxFavoritesColumn.SelectedItem)
            ' SelectedItem is Nothing when nothing is picked, and names that are not in
            ' dictAllProfile are ignored.
            If strName Is Nothing OrElse Not wcPriceSETAdvance1.dictAllProfile.ContainsKey(strName) Then Exit Sub
            Dim oProfile As TorneRel.Windows.Forms.PriceSETAdvance.clsProfile = wcPriceSETAdvance1.dictAllProfile(strName)
            ' The profile's saved columns are assigned before LoadFavoritesColumn is called with
            ' the profile's sort column and type.
            wcPriceSETAdvance1.SaveColumn = oProfile.SaveColumns
            wcPriceSETAdvance1.LoadFavoritesColumn(oProfile.CurrentSortColumn, oProfile.CurrentSortType)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

End Class
