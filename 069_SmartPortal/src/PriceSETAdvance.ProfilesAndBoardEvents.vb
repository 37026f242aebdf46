' Manages saved favorites-column profiles and handles the events raised by wcPriceSETAdvance1 for
' this price and smart-ranking form. Each profile is stored as an XML file in a user template
' folder. On load, these files fill the favorites combo box and the control's dictAllProfile. Add
' and remove events write or delete those files on short-lived BackgroundWorkers. The combo box is
' always changed through Me.Invoke, so it stays on the UI thread. The remaining handlers pass
' double-clicks, loading state, symbol-group selection, tooltips and bid/offer volume requests on
' to the portal or to other windows.
Imports TorneRel.Windows.Forms.PriceSETAdvance
Imports System.ComponentModel
Imports System.IO
Partial Public Class PriceSETAdvance
    Inherits SmartPortal.frmMainModule

#Region "Authorize"

    ''' <summary>
    ''' Turns each "&lt;" and "&gt;" into ";" and splits the result into tokens. For example,
    ''' "&lt;A&gt;B" becomes ";A;B", giving "", "A" and "B"; empty tokens are skipped. The first
    ''' loop opens the history page if any token is in arrSign, and the second opens the
    ''' right-benefit page if any token is in arrRightBenefit. One flag can open both pages, and
    ''' each page opens at most once.
    ''' </summary>
    Private Sub OpenStockFocus(ByVal Symbol As String, ByVal Flag As String, ByVal CommID As String)
        Dim url As String = ""
        Dim arrSplit() As String = Nothing
        Try
            Flag = Trim(Flag.Replace("<", ";"))
            Flag = Trim(Flag.Replace(">", ";"))
            arrSplit = Split(Flag, ";", -1, CompareMethod.Text)
            For i As Integer = 0 To arrSplit.Length - 1
                If Not arrSplit(i) = "" Then
                    If arrSign.Contains(arrSplit(i)) Then
                        ' The page is chosen by CommID and the user id; the Symbol parameter does
                        ' not take part in the URL.
                        url = String.Concat(New String() {MainConfig.MainWeb, "stockfocus/history.aspx?userid=", MainConfig.UserID, "&com_id=", CommID})
                        DetectOpenLinkUrl(url)
                        Exit For
                    End If
                End If
            Next

            For i As Integer = 0 To arrSplit.Length - 1
                If Not arrSplit(i) = "" Then
                    If arrRightBenefit.Contains(arrSplit(i)) Then
                        url = String.Concat(New String() {MainConfig.MainWeb, "stockfocus/right_benefit.aspx?userid=", MainConfig.UserID, "&com_id=", CommID})
                        DetectOpenLinkUrl(url)
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Receives the full file path as e.Argument. The existence check means an already-missing
    ''' profile file is not reported. Any other error is only logged, so RunWorkerCompleted sees a
    ''' normal finish.
    ''' </summary>
    Private Sub bgRemoveProfile_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            Dim strFileName As String = e.Argument
            If File.Exists(strFileName) Then
                My.Computer.FileSystem.DeleteFile(strFileName)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Returns at once. The worker's DoWork only marshals InitialProfileProcess back onto the UI
    ''' thread, and bgWorker_RunCompleted disposes the worker afterwards.
    ''' </summary>
    Public Sub InitialProfile()
        Try
            Dim bg As New BackgroundWorker()
            AddHandler bg.DoWork, AddressOf bgInitialProfile_DoWork
            AddHandler bg.RunWorkerCompleted, AddressOf bgWorker_RunCompleted
            bg.RunWorkerAsync()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when the form is authorized and the control is in SmartRanking mode. It rebuilds
    ''' the favorites combo box from scratch, with a placeholder at index 0 followed by one entry
    ''' per distinct profile name.
    ''' </summary>
    Private Sub InitialProfileProcess()
        Try
            If Authorize AndAlso Not wcPriceSETAdvance1 Is Nothing Then
                If wcPriceSETAdvance1.ControlType <> enumControlType.SmartRanking Then
                    Exit Sub
                End If

                Dim files As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = Nothing
                Dim strSplit() As String
                Dim strTemplateID As String
                Dim profileController As ModuleController = Nothing
                Dim Profile As clsProfile = Nothing
                Dim strProfileName As String = ""

                ToolStripComboBoxFavoritesColumn.Items.Clear()
                ToolStripComboBoxFavoritesColumn.Items.Add("Select Favorites Column")
                ' Only .xml files directly inside the smart-ranking template folder are read;
                ' subfolders are not searched.
                files = My.Computer.FileSystem.GetFiles(MainConfig.LocalTemplateUserSmartRankingPath, FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                For Each strFile As String In files
                    If InStr(strFile, "\") > 0 Then
                        strSplit = strFile.Split("\")
                        strTemplateID = strSplit(UBound(strSplit)).Replace(".xml", "")

                        profileController = New ModuleController
                        Profile = Nothing
                        strProfileName = ""

                        profileController = TorneRel.Libraries.Serialization.SerializeProvider.Load(strFile, GetType(ModuleController))
                        If profileController Is Nothing Then Continue For
                        ' Names are trimmed before use. VB's Trim turns a missing parameter into
                        ' "", so the name is never Nothing.
                        strProfileName = profileController.GetParameter("FavoritesName", Nothing)
                        strProfileName = Trim(strProfileName)
                        ' dictAllProfile is keyed by the trimmed name. The first file with a given
                        ' name wins, and later files with the same name leave the stored sort and
                        ' column settings unchanged.
                        If wcPriceSETAdvance1.dictAllProfile.ContainsKey(strProfileName) = False Then
                            Profile = New clsProfile
                            Profile.Name = strProfileName
                            Profile.SaveColumns = profileController.GetParameter(My.Resources.resModuleProperty.TEXT_COLUMN_LIST, Nothing)
                            Profile.CurrentSortType = profileController.GetParameter("CurrentSortType", Nothing)
                            Profile.CurrentSortColumn = profileController.GetParameter("CurrentSortColumn", Nothing)
                            wcPriceSETAdvance1.dictAllProfile.Add(Profile.Name, Profile)
                        End If

                        ' An empty name may still go into dictAllProfile but never into the combo
                        ' box. The Contains check keeps entries unique even if the dictionary
                        ' already held the name from an earlier load.
                        If Not strProfileName = "" Then
                            If Not ToolStripComboBoxFavoritesColumn.Items.Contains(strProfileName) Then
                                ToolStripComboBoxFavoritesColumn.Items.Add(strProfileName)
                            End If
                        End If
                    End If
                Next
                ' Ends with the placeholder selected, so no profile name is shown as chosen after
                ' a reload.
                ToolStripComboBoxFavoritesColumn.SelectedIndex = 0
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Me.Invoke blocks this worker thread until InitialProfileProcess has finished on the UI
    ''' thread.
    ''' </summary>
    Private Sub bgInitialProfile_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            Me.Invoke(New InitialProfileHandler(AddressOf InitialProfileProcess), New Object() {})
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Adds the name only if it is missing, so repeated add events leave one entry.
    ''' </summary>
    Private Sub AddFavoritesColumnProcess(ByVal strName As String)
        If ToolStripComboBoxFavoritesColumn.Items.Contains(strName) = False Then
            ToolStripComboBoxFavoritesColumn.Items.Add(strName)
        End If
    End Sub

    ''' <summary>
    ''' Can be called from any thread. Invoke runs the removal on the UI thread and waits for it to
    ''' finish.
    ''' </summary>
    Public Sub RemoveFavoritesColumn(ByVal strName As String)
        Me.Invoke(New RemoveFavoritesColumnHandler(AddressOf RemoveFavoritesColumnProcess), New Object() {strName})
    End Sub

    ''' <summary>
    ''' Same marshalling as RemoveFavoritesColumn. bgAddProfile_DoWork calls it from its worker
    ''' thread.
    ''' </summary>
    Public Sub AddFavoritesColumn(ByVal strName As String)
        Me.Invoke(New AddFavoritesColumnHandler(AddressOf AddFavoritesColumnProcess), New Object() {strName})
    End Sub

    ''' <summary>
    ''' Captures the selected item before removing it. If the removed name was selected (compared
    ''' after trimming both), the selection falls back to the placeholder at index 0. A Nothing
    ''' selection compares equal to "" in VB, so it skips the check.
    ''' </summary>
    Private Sub RemoveFavoritesColumnProcess(ByVal strName As String)
        If ToolStripComboBoxFavoritesColumn.Items.Contains(strName) = True Then
            Dim strSelected As String = ToolStripComboBoxFavoritesColumn.SelectedItem
            ToolStripComboBoxFavoritesColumn.Items.Remove(strName)

            If Not strSelected = "" Then
                If strSelected.Trim = strName.Trim Then
                    ToolStripComboBoxFavoritesColumn.SelectedIndex = 0
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the file path the same way the remove handler does, so the file it writes is the one
    ''' that handler deletes. It saves twice. The first Save writes this form's current pages and
    ''' parameters. The profile's name, sort settings and column list are then set and saved again,
    ''' so those entries sit on top of the copied parameters.
    ''' </summary>
    Private Sub bgAddProfile_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            Dim Profile As clsProfile = e.Argument
            Dim profileController As New ModuleController
            If wcPriceSETAdvance1.ControlType = enumControlType.SmartRanking Then
                profileController.Filename = MainConfig.LocalTemplateUserSmartRankingPath & "\" & Profile.Name & ".xml"
            Else
                profileController.Filename = MainConfig.LocalTemplateUserPriceAdvancePath & "\" & Profile.Name & ".xml"
            End If

            ' The combo entry is added through Invoke before either Save runs. If saving later
            ' fails, the name stays in the list and the error is only logged.
            AddFavoritesColumn(Profile.Name)
            profileController.Pages = Me.Controller.Pages
            profileController.Parameters = Me.Controller.Parameters
            profileController.Save()
            profileController.SetParameter("FavoritesName", Profile.Name)
            profileController.SetParameter("CurrentSortColumn", Profile.CurrentSortColumn)
            profileController.SetParameter("CurrentSortType", Profile.CurrentSortType)
            profileController.SetParameter(My.Resources.resModuleProperty.TEXT_COLUMN_LIST, Profile.SaveColumns)
            profileController.Save()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Shared completion handler for every worker started in this file; each worker is disposed
    ''' once its work ends.
    ''' </summary>
    Private Sub bgWorker_RunCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Dim bg As BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)
        bg.Dispose()
    End Sub

    ''' <summary>
    ''' The worker receives the profile as its argument. TemplateList is told about the new name
    ''' right away and does not wait for the file to be saved.
    ''' </summary>
    Private Sub wcPriceSETAdvance1_AddProfileEvent(ByVal oProfile As clsProfile) Handles wcPriceSETAdvance1.AddProfileEvent
        Try
            Dim bg As New BackgroundWorker()
            AddHandler bg.DoWork, AddressOf bgAddProfile_DoWork
            AddHandler bg.RunWorkerCompleted, AddressOf bgWorker_RunCompleted
            bg.RunWorkerAsync(oProfile)
            TemplateList.AddFavoritesColumnToOthersSmartRanking(oProfile.Name)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The combo entry is removed synchronously first, because RemoveFavoritesColumn invokes onto
    ''' the UI thread. The local file is then deleted in the background, and TemplateList is updated
    ''' without waiting for that deletion.
    ''' </summary>
    Private Sub wcPriceSETAdvance1_RemoveProfileEvent(ByVal oProfile As clsProfile) Handles wcPriceSETAdvance1.RemoveProfileEvent
        Try
            Dim strFileName As String = ""

            If wcPriceSETAdvance1.ControlType = enumControlType.SmartRanking Then
                strFileName = MainConfig.LocalTemplateUserSmartRankingPath & "\" & oProfile.Name & ".xml"
            Else
                strFileName = MainConfig.LocalTemplateUserPriceAdvancePath & "\" & oProfile.Name & ".xml"
            End If

            RemoveFavoritesColumn(oProfile.Name)
            Dim bg As New BackgroundWorker()
            AddHandler bg.DoWork, AddressOf bgRemoveProfile_DoWork
            AddHandler bg.RunWorkerCompleted, AddressOf bgWorker_RunCompleted
            bg.RunWorkerAsync(strFileName)
            TemplateList.RemoveFavoritesColumnToOthersSmartRanking(oProfile.Name)
            Try
                ' The server copy is deleted only with KeepTemplateServer permission, and always
                ' under the "SmartRanking\" path whatever the control type. Errors here are
                ' dropped so they do not reach the outer log.
                If dictPermission.ContainsKey(FeatureType.KeepTemplateServer) Then
                    DeleteTemplateFormServer("SmartRanking\" & oProfile.Name & ".xml")
                End If
            Catch ex As Exception
            End Try

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Paired with EnableLoading. Hiding the loading indicator sets bAction to True, and showing it
    ''' sets bAction back to False.
    ''' </summary>
    Private Sub wcPriceSETAdvance1_Disableloading() Handles wcPriceSETAdvance1.Disableloading
        If Not wcPriceSETAdvance1 Is Nothing Then
            Me.SetHideLoading()
            bAction = True
        End If
    End Sub

    Private Sub wcPriceSETAdvance1_DoubleClickColumn1(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer, ByVal Flag As String, ByVal CommID As String) Handles wcPriceSETAdvance1.DoubleClickColumn
        ' The column index selects the action, and an empty symbol does nothing. Only one branch
        ' runs per double-click.
        If Not Symbol = "" AndAlso Col = 45 Then
            My.Forms.mdiPortal.OpenSectorIndex(dicIndustry(Symbol).GetAllSector)
        ElseIf Not Symbol = "" AndAlso Col = 46 Then
            My.Forms.mdiPortal.OpenPrice(m_SET.GetIndexIndustryFormNameOfSector(Symbol))
        ElseIf Not Symbol = "" AndAlso Col = 3 Then
            My.Forms.mdiPortal.OpenGraph(Symbol)
        ElseIf Not Symbol = "" AndAlso Col = 4 Then
            ' The first link flag that is set wins. If none is set, LinkModuleNumber is -1.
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
            If Not LinkModuleNumber = -1 Then
                ' If the portal's link worker is still busy, this request is dropped rather than
                ' queued. The message sent is "SET;" followed by the trimmed symbol.
                If Not My.Forms.mdiPortal.bgWorkerSendSymbolLink.IsBusy Then
                    My.Forms.mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET;" & Symbol.Trim)
                End If
            End If
        ElseIf Not Symbol = "" AndAlso Col = 37 Then
            OpenStockFocus(Symbol, Flag, CommID)
        ElseIf Not Symbol = "" AndAlso Col = 42 Then
            ' The symbol is not passed on; the put-through summary form is created in the active
            ' template with fixed layout arguments.
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PutThroughSummary, 0, 0, 90.0, 90.0, False, "", False)
        End If
    End Sub

    Private Sub wcPriceSETAdvance1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcPriceSETAdvance1.Drag
        ' Passes the symbol and colour straight to the main application's drag handling.
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    Private Sub wcPriceSETAdvance1_EnableLoading() Handles wcPriceSETAdvance1.EnableLoading
        If Not wcPriceSETAdvance1 Is Nothing Then
            Me.SetShowLoading()
            bAction = False
        End If
    End Sub

    Private Sub wcPriceSETAdvance1_GetDateTimeServer() Handles wcPriceSETAdvance1.GetDateTimeServer
        ' When not authorized, the control keeps whatever time and market status it last had.
        If Authorize Then
            wcPriceSETAdvance1.TimeServer = MainConfig.DateTimeServer
            wcPriceSETAdvance1.CurMarketStatus = m_SET.CurMarketStatus
        End If
    End Sub

    Private Sub wcPriceSETAdvance1_GetSymbolListByGroup(ByVal strSymbolType As String, ByVal strSymbolGroup As String) Handles wcPriceSETAdvance1.GetSymbolListByGroup
        ' An empty type is ignored. For SECTOR, INDUSTRY or TFEX, the group name replaces the type
        ' both as the list to open and as the selection. For example, type "SECTOR" with group "G"
        ' opens "G" and selects "     G".
        If Not strSymbolType = "" Then
            Dim strCurrentSelected As String = strSymbolType.Trim
            strSymbolType = strSymbolType.Trim
            Select Case strSymbolType
                Case "SECTOR", "INDUSTRY", "TFEX"
                    strSymbolType = strSymbolGroup
                    strCurrentSelected = strSymbolGroup.Trim
            End Select

            OpenSetSymbol(strSymbolType)
            If wcPriceSETAdvance1.ControlType = enumControlType.Price Then
                ' The item is matched with a five-space prefix, so the combo items must be stored
                ' with that indent for the selection to take.
                ToolStripComboBox.SelectedItem = "     " & strCurrentSelected
            Else
                ToolStripComboBoxSelectGroupSmartRanking.SelectedItem = "     " & strCurrentSelected
            End If
            wcPriceSETAdvance1.CurrentSelected = strCurrentSelected
        End If
    End Sub

    ''' <summary>
    ''' Writes the symbol into TEXT_SYMBOL_LIST of the matrix at (Page, idxItem), but only if both
    ''' indexes fall inside the controller. For example, with 2 pages and one matrix on page 1, Page
    ''' 1 and idxItem 0 are stored, while Page 2 is ignored.
    ''' </summary>
    Private Sub wcPriceSETAdvance1_ItemChange1(ByVal Page As Single, ByVal Symbol As String, ByVal idxItem As Integer) Handles wcPriceSETAdvance1.ItemChange
        Try
            If Page <= Me.Controller.Pages.Count - 1 AndAlso idxItem <= Me.Controller.Pages(Page).Matrixs.Count - 1 Then
                Me.Controller.SetPageMatrixParameter(Page, idxItem, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Symbol)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcPriceSETAdvance1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcPriceSETAdvance1.LoadComplete
        Try
            Dim strSectorTitleName As String = Me.Controller.GetParameter("SectorTitleName", Nothing)

            ' With no symbol and a sector title, the title is appended to the caption once; the
            ' InStr check stops it being added again on later loads. In the other case the caption
            ' goes back to the plain window caption, but the form text is not updated.
            If Symbol = "" AndAlso Not strSectorTitleName = "" Then
                If InStr(Me.Controller.Caption, strSectorTitleName) = 0 Then
                    Me.Controller.Caption = GetWindowCaption(Me.FeatureTypeID) & " : " & strSectorTitleName
                End If
                Me.SetTextForm(Me.Controller.Caption)
            Else
                Me.Controller.Caption = GetWindowCaption(Me.FeatureTypeID)
            End If

            ' Re-enables the group selector that matches the control type, making it usable once a
            ' load finishes.
            If wcPriceSETAdvance1.ControlType = enumControlType.Price Then
                ToolStripComboBox.Enabled = True
            Else
                ToolStripComboBoxSelectGroupSmartRanking.Enabled = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            Me.LoadComplete("", TypeSymbol)
            If wcPriceSETAdvance1.ControlType = enumControlType.Price Then
                ToolStripPrice.Focus()
            Else
                ToolStripSmartRanking.Focus()
            End If
        End Try
    End Sub

    Private Sub wcPriceSETAdvance1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcPriceSETAdvance1.MouseLeaveColumn
        Try
            If Not wcPriceSETAdvance1 Is Nothing Then
                ' Passes the tooltip state on to the portal, which owns the tooltip shown for
                ' columns.
                My.Forms.mdiPortal.MouseLeaveColumn(bTooltimActive)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcPriceSETAdvance1_MouseOverColumn(ByVal strColumn As String) Handles wcPriceSETAdvance1.MouseOverColumn
        Try
            If Not wcPriceSETAdvance1 Is Nothing Then
                ' The control's PictureBox is passed as the tooltip's anchor.
                My.Forms.mdiPortal.MouseOverColumn(wcPriceSETAdvance1.PictureBox, strColumn)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcPriceSETAdvance1_OpenBidOffPVol(ByVal Symbol As String) Handles wcPriceSETAdvance1.OpenBidOffPVol
        Try
            ' Empty symbols do nothing. A symbol found in dicSET, with BidOfferVolume permission,
            ' takes the first branch. Any other symbol, or a user without that permission, falls
            ' to the TFEX branch, which needs BidOfferVolumeTFEX permission. If neither applies,
            ' nothing opens.
            If Not Symbol = "" Then
                Dim uniqid_bidvol As String = TemplateList.GetTemplateByName(Me.Controller.ParentTemplate).UniqID_BidVol


                If dicSET.ContainsKey(Symbol) AndAlso dictPermission.ContainsKey(FeatureType.BidOfferVolume) Then
                    ' With no bid/offer window id stored on the parent template, a new window is
                    ' created straight away.
                    If uniqid_bidvol = "" Then
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolume, 5, 5, 50, 50, False, Symbol & ":", False)
                        Exit Sub
                    Else
                        Try
                            ' Reuses the parent template's window whose FormID matches the stored
                            ' id, setting its symbol and activating it. If no window matches, or
                            ' the search throws, control falls through and a new window is
                            ' created.
                            For Each [cObj] As ModuleController In TemplateList.GetTemplateByName(Me.Controller.ParentTemplate).Windows
                                If [cObj].FormID = uniqid_bidvol Then
                                    CType([cObj].Form, BidOfferVol).wcBidOfferVol1.SymbolList = Symbol
                                    CType([cObj].Form, BidOfferVol).Active()
                                    Exit Sub
                                End If
                            Next
                        Catch ex As Exception

                        End Try
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolume, 5, 5, 50, 50, False, Symbol & ":", False)
                    End If

                ElseIf dictPermission.ContainsKey(FeatureType.BidOfferVolumeTFEX) Then
                    If uniqid_bidvol = "" Then
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolumeTFEX, 5, 5, 50, 50, False, Symbol & ":", False)
                        Exit Sub
                    Else
                        Try
                            ' Same reuse logic as the SET branch, and the matched form is cast to
                            ' BidOfferVol here as well.
                            For Each [cObj] As ModuleController In TemplateList.GetTemplateByName(Me.Controller.ParentTemplate).Windows
                                If [cObj].FormID = uniqid_bidvol Then
                                    CType([cObj].Form, BidOfferVol).wcBidOfferVol1.SymbolList = Symbol
                                    CType([cObj].Form, BidOfferVol).Active()
                                    Exit Sub
                                End If
                            Next
                        Catch ex As Exception

                        End Try
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolumeTFEX, 5, 5, 50, 50, False, Symbol & ":", False)
                    End If
                End If
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Only defers to the base implementation. The Handles clause also makes it the handler for the
    ''' control's OpenWith event.
    ''' </summary>
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcPriceSETAdvance1.OpenWith
        MyBase.SetValue_OpenWith(Symbol)
    End Sub
#End Region

End Class
