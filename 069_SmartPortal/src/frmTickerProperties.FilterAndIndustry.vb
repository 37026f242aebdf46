' Handles the filter, column and industry settings of a ticker properties form and writes each
' change to the ticker object (oTicker) and to ModuleController.Controller.SetParameter. Industry
' choices make a round trip: SetPropertyIndustry turns the checked tree nodes into IndustrySymbol,
' and SetIndustry splits that string back into arrListSectors to re-check the nodes. The shared
' flags bGetIndustry and bIsChkCol are cleared while the code itself changes checks, so code that
' tests them skips its work during those updates. Start-up work goes through a BackgroundWorker
' that marshals straight back to the UI thread and then runs SetExcludeDWProcess's steps in a
' fixed order.
Imports System.ComponentModel

Partial Public Class frmTickerProperties
    Inherits SmartPortal.MasterForm
#Region "Form Event"
    ''' <summary>
    ''' Sets every parent and child node in TreeViewIndustry to bChk, but only while bGetIndustry is
    ''' True. If SetIndustry has left the flag False, the call does nothing.
    ''' </summary>
    Private Sub InCaseChkSet(ByVal bChk As Boolean)
        Try
            TreeViewIndustry.ExpandAll()
            If bGetIndustry Then
                For Each TreeNodeParent As TreeNode In TreeViewIndustry.Nodes
                    ' The flag is cleared while this parent's nodes are being checked, so
                    ' SetPropertyIndustry skips work during the update, and is set again after the
                    ' children. An exception here leaves it False.
                    bGetIndustry = False

                    TreeNodeParent.Checked = bChk
                    TreeNodeParent.ExpandAll()

                    For Each TreeNodeChild As TreeNode In TreeNodeParent.Nodes
                        TreeNodeChild.Checked = bChk
                    Next
                    bGetIndustry = True
                Next
            End If
        Catch ex As Exception
            ' Logs the declaring type, method signature, message and line number, then swallows
            ' the error, so callers carry on as if the call succeeded. Every method in this file
            ' uses the same catch.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Serialises the tree as "Parent,child;child|Parent,|..." and stores it in
    ''' oTicker.IndustrySymbol. Every parent appears, even one with no checked children.
    ''' </summary>
    Private Sub SetPropertyIndustry()
        Try
            If bGetIndustry Then
                Dim bIsChkParent As Boolean
                Dim sIndustry As String = ""
                ' Trace: parent "A" with checked "X" and "Y", then parent "B" with nothing
                ' checked. This builds "A,X;Y;" and trims it to "A,X;Y|", then adds "B,|". The
                ' final trim gives "A,X;Y|B,".
                For Each TreeNodeParent As TreeNode In TreeViewIndustry.Nodes

                    sIndustry = sIndustry & TreeNodeParent.Text & ","

                    For Each TreeNodeChild As TreeNode In TreeNodeParent.Nodes

                        If TreeNodeChild.Checked Then
                            bIsChkParent = True
                            sIndustry = sIndustry & TreeNodeChild.Text & ";"
                        End If
                    Next
                    ' The trailing ";" is trimmed only when a child was checked. A parent with no
                    ' checked children keeps its trailing comma, which SetIndustry reads back as
                    ' an empty sector list.
                    If bIsChkParent Then
                        sIndustry = Mid(sIndustry, 1, sIndustry.Length - 1)
                        bIsChkParent = False
                    End If
                    sIndustry = sIndustry + "|"
                Next
                ' With an empty tree the string stays "", and IndustrySymbol is set to "" rather
                ' than being trimmed.
                If sIndustry <> "" Then
                    sIndustry = Mid(sIndustry, 1, sIndustry.Length - 1)
                    oTicker.IndustrySymbol = sIndustry

                Else
                    oTicker.IndustrySymbol = ""
                End If
                ModuleController.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_INDUSTRY_SYMBOL, oTicker.IndustrySymbol)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try


    End Sub

    ''' <summary>
    ''' Add and Remove need text in cmbSymbol, and Clear needs items in ListBoxSymbol. The second
    ''' block runs last, so an empty list disables Remove even when text is present.
    ''' </summary>
    Private Sub ChkBtnAction()
        Try
            If cmbSymbol.Text <> "" Then
                btnAdd.Enabled = True
                btnRemove.Enabled = True
            Else
                btnAdd.Enabled = False
                btnRemove.Enabled = False
            End If

            If ListBoxSymbol.Items.Count > 0 Then
                btnClear.Enabled = True
            Else
                btnClear.Enabled = False
                btnRemove.Enabled = False
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Each of the five ChkRdb methods checks exactly one radio button and shows only its matching
    ''' panel, hiding the other four. rdbStock pairs with pnlStock.
    ''' </summary>
    Private Sub ChkRdbAll()
        Try
            rdbAll.Checked = True
            rdbFilter.Checked = False
            rdbStock.Checked = False
            rdbBoard.Checked = False
            rdbPortfolio.Checked = False
            pnlAll.Visible = True
            pnlFilter.Visible = False
            pnlStock.Visible = False
            pnlBoard.Visible = False
            pnlPortfolio.Visible = False

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Selects filter mode: only rdbFilter is checked and only pnlFilter is shown.
    ''' </summary>
    Private Sub ChkRdbFilter()
        Try
            rdbAll.Checked = False
            rdbFilter.Checked = True
            rdbStock.Checked = False
            rdbBoard.Checked = False
            rdbPortfolio.Checked = False
            pnlAll.Visible = False
            pnlFilter.Visible = True
            pnlStock.Visible = False
            pnlBoard.Visible = False
            pnlPortfolio.Visible = False

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Selects single-symbol mode through rdbStock and pnlStock, not a control named after
    ''' "Symbol".
    ''' </summary>
    Private Sub ChkRdbSymbol()
        Try
            rdbAll.Checked = False
            rdbFilter.Checked = False
            rdbStock.Checked = True
            rdbBoard.Checked = False
            rdbPortfolio.Checked = False
            pnlAll.Visible = False
            pnlFilter.Visible = False
            pnlStock.Visible = True
            pnlBoard.Visible = False
            pnlPortfolio.Visible = False

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Selects board mode: only rdbBoard is checked and only pnlBoard is visible.
    ''' </summary>
    Private Sub ChkRdbBoard()
        Try
            rdbAll.Checked = False
            rdbFilter.Checked = False
            rdbStock.Checked = False
            rdbBoard.Checked = True
            rdbPortfolio.Checked = False
            pnlAll.Visible = False
            pnlFilter.Visible = False
            pnlStock.Visible = False
            pnlBoard.Visible = True
            pnlPortfolio.Visible = False

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Selects portfolio mode: only rdbPortfolio is checked and only pnlPortfolio is visible.
    ''' </summary>
    Private Sub ChkRdbPortfilio()
        Try
            rdbAll.Checked = False
            rdbFilter.Checked = False
            rdbStock.Checked = False
            rdbBoard.Checked = False
            rdbPortfolio.Checked = True
            pnlAll.Visible = False
            pnlFilter.Visible = False
            pnlStock.Visible = False
            pnlBoard.Visible = False
            pnlPortfolio.Visible = True

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Copies the cklbColumn checks into oTicker column visibility and then sends
    ''' oTicker.VisibleCol to the controller. bIsChkCol is False for the whole body, so a nested
    ''' call does nothing. An exception leaves the flag False and blocks all later calls.
    ''' </summary>
    Private Sub CheckedCol()
        Try
            If bIsChkCol Then
                bIsChkCol = False
                If Not oTicker Is Nothing Then

                    ' Item 0 is always forced on, so that column can't be unchecked here.
                    cklbColumn.SetItemChecked(0, True)

                    ' List positions don't match ticker columns one to one. Item 1 maps to column
                    ' 4, item 2 to 6, item 7 to 5, item 3 to 7, item 4 to 8, item 5 to 9 and item
                    ' 6 to 3. A checked item calls ShowColumn, and an unchecked one calls
                    ' VisibleColumn.
                    If cklbColumn.GetItemChecked(1) Then
                        oTicker.ShowColumn(4)
                    ElseIf Not cklbColumn.GetItemChecked(1) Then
                        oTicker.VisibleColumn(4)
                    End If

                    If cklbColumn.GetItemChecked(2) Then
                        oTicker.ShowColumn(6)
                    ElseIf Not cklbColumn.GetItemChecked(2) Then
                        oTicker.VisibleColumn(6)
                    End If


                    If cklbColumn.GetItemChecked(7) Then
                        oTicker.ShowColumn(5)
                    Else
                        oTicker.VisibleColumn(5)
                    End If


                    If cklbColumn.GetItemChecked(3) Then
                        oTicker.ShowColumn(7)
                    ElseIf Not cklbColumn.GetItemChecked(3) Then
                        oTicker.VisibleColumn(7)
                    End If

                    If cklbColumn.GetItemChecked(4) Then
                        oTicker.ShowColumn(8)
                    ElseIf Not cklbColumn.GetItemChecked(4) Then
                        oTicker.VisibleColumn(8)
                    End If

                    If cklbColumn.GetItemChecked(5) Then
                        oTicker.ShowColumn(9)
                    ElseIf Not cklbColumn.GetItemChecked(5) Then
                        oTicker.VisibleColumn(9)
                    End If

                    ' Item 6 also shows or hides the side and colour-style controls along with
                    ' column 3.
                    If cklbColumn.GetItemChecked(6) Then
                        cmbSide.Visible = True
                        lblColor.Visible = True
                        lblSideStyle.Visible = True
                        cmbColorStyle.Visible = True
                        oTicker.ShowColumn(3)
                    ElseIf Not cklbColumn.GetItemChecked(6) Then
                        cmbSide.Visible = False
                        lblColor.Visible = False
                        lblSideStyle.Visible = False
                        cmbColorStyle.Visible = False
                        oTicker.VisibleColumn(3)
                    End If

                    ModuleController.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_VISIBLE_COLUMN, oTicker.VisibleCol)
                End If
                bIsChkCol = True
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only for non-empty text that matches an entry in cmbSymbol's auto-complete
    ''' source. The match is exact and case-sensitive, so the upper-cased text from AddItems matches
    ''' only entries stored in upper case.
    ''' </summary>
    Private Function CheckInAutoComplete(ByVal text As String) As Boolean
        If text <> "" Then
            If cmbSymbol.AutoCompleteCustomSource.Contains(text) Then
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Adds the typed symbol to ListBoxSymbol only if it is non-empty, not numeric, rejected by
    ''' oTicker.CheckFilterSymbol and found in the auto-complete list. Every failing branch just
    ''' clears the text box and refreshes the buttons.
    ''' </summary>
    Private Sub AddItems()
        Try
            Dim sFilterSymbol As String
            sFilterSymbol = ""
            If cmbSymbol.Text <> "" Then
                If Not IsNumeric(cmbSymbol.Text.Trim) Then
                    If Not oTicker.CheckFilterSymbol(cmbSymbol.Text.ToUpper.Trim) Then
                        If CheckInAutoComplete(cmbSymbol.Text.ToUpper.Trim) Then
                            ListBoxSymbol.Items.Add(cmbSymbol.Text.ToUpper.Trim)

                            If ListBoxSymbol.Items.Count > 0 Then
                                ' Rebuilds the full filter string from the list rather than
                                ' appending. For example, items "AB" and "CD" give "AB;CD" after
                                ' the trailing ";" is trimmed.
                                For i As Byte = 0 To ListBoxSymbol.Items.Count - 1
                                    sFilterSymbol = sFilterSymbol + ListBoxSymbol.Items.Item(i).ToString + ";"
                                Next
                                sFilterSymbol = Mid(sFilterSymbol, 1, sFilterSymbol.Length - 1)

                            Else
                                sFilterSymbol = ""
                            End If
                            oTicker.FilterSymbol = sFilterSymbol
                            cmbSymbol.Text = ""
                            ChkBtnAction()
                            ' The controller receives the new filter only on a successful add.
                            ' Rejected input leaves both oTicker.FilterSymbol and the controller
                            ' unchanged.
                            ModuleController.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FILTER_SYMBOL, oTicker.FilterSymbol)
                        Else
                            cmbSymbol.Text = ""
                            ChkBtnAction()
                        End If
                    Else
                        cmbSymbol.Text = ""
                        ChkBtnAction()
                    End If
                Else
                    cmbSymbol.Text = ""
                    ChkBtnAction()
                End If
            Else
                cmbSymbol.Text = ""
                ChkBtnAction()
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' When ckbSet is checked, every sub-index box is forced on and locked, and the industry tree
    ''' is disabled. Otherwise each box is restored from its stored flag and unlocked, and then the
    ''' tree checks are reloaded.
    ''' </summary>
    Private Sub ChkCmbSet()
        Try
            If ckbSet.Checked Then
                ckbSet50.Checked = True
                ckbSet100.Checked = True
                ckbIndustry.Checked = True
                chkSETHD.Checked = True
                chksSET.Checked = True
                chkSETCLMV.Checked = True
                chkSETTHSI.Checked = True
                chkSET50FF.Checked = True
                chkSET100FF.Checked = True
                chkSETWB.Checked = True

                ckbSet50.Enabled = False
                ckbSet100.Enabled = False
                ckbIndustry.Enabled = False
                chkSETHD.Enabled = False
                chksSET.Enabled = False
                chkSETCLMV.Enabled = False
                chkSETTHSI.Enabled = False
                chkSET50FF.Enabled = False
                chkSET100FF.Enabled = False
                chkSETWB.Enabled = False
                TreeViewIndustry.Enabled = False
            Else
                ' Each b... field holds the user's own choice for the matching box, which the
                ' checked branch above overrides while ckbSet is on.
                If bSet50 = True Then
                    ckbSet50.Checked = True
                Else
                    ckbSet50.Checked = False
                End If

                If bSETWB = True Then
                    chkSETWB.Checked = True
                Else
                    chkSETWB.Checked = False
                End If

                If bSETHD = True Then
                    chkSETHD.Checked = True
                Else
                    chkSETHD.Checked = False
                End If

                If bsSET = True Then
                    chksSET.Checked = True
                Else
                    chksSET.Checked = False
                End If

                If bSETCLMV = True Then
                    chkSETCLMV.Checked = True
                Else
                    chkSETCLMV.Checked = False
                End If

                If bSETTHSI = True Then
                    chkSETTHSI.Checked = True
                Else
                    chkSETTHSI.Checked = False
                End If

                If bSET50FF = True Then
                    chkSET50FF.Checked = True
                Else
                    chkSET50FF.Checked = False
                End If

                If bSET100FF = True Then
                    chkSET100FF.Checked = True
                Else
                    chkSET100FF.Checked = False
                End If

                If bSet100 = True Then
                    ckbSet100.Checked = True
                Else
                    ckbSet100.Checked = False
                End If

                ' The tree is enabled only when bIndustry is True. This branch never disables it,
                ' so a tree disabled earlier stays disabled when bIndustry is False.
                If bIndustry = False Then
                    ckbIndustry.Checked = False
                Else
                    ckbIndustry.Checked = True
                    TreeViewIndustry.Enabled = True
                End If
                ckbIndustry.Enabled = True
                ckbSet50.Enabled = True
                ckbSet100.Enabled = True
                chkSETHD.Enabled = True
                chksSET.Enabled = True
                chkSETCLMV.Enabled = True
                chkSETTHSI.Enabled = True
                chkSET50FF.Enabled = True
                chkSET100FF.Enabled = True
                chkSETWB.Enabled = True
                ' SetIndustry re-checks the tree from IndustrySymbol before CheckSetParent runs,
                ' so parent state is worked out from the restored child checks.
                SetIndustry()
                CheckSetParent(Nothing)
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Tests a node caption against arrListSectors, first trimmed and exactly. If that fails and
    ''' SupportSymbolPrefixSector is set, it tests again with every occurrence of that prefix
    ''' removed from the untrimmed text.
    ''' </summary>
    Private Function CheckInIndustry(ByVal Text As String) As Boolean
        Dim isIn As Boolean = False
        Try
            If (arrListSectors.Contains(Trim(Text))) Then
                isIn = True
                Return isIn
            End If

            If SupportSymbolPrefixSector <> "" Then
                If (arrListSectors.Contains(Replace(Text, SupportSymbolPrefixSector, "", 1))) Then
                    isIn = True
                End If
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
        Return isIn
    End Function

    ''' <summary>
    ''' Parses oTicker.IndustrySymbol back into arrListSectors and checks the matching child nodes.
    ''' It only sets checks and never clears them. With an empty IndustrySymbol it leaves both the
    ''' list and the tree untouched.
    ''' </summary>
    Private Sub SetIndustry()
        Try
            Dim arrSplitIndustry() As String = Nothing
            Dim arrIndustry() As String = Nothing
            Dim arrSectors() As String = Nothing
            Dim i As Single
            bGetIndustry = False
            If oTicker.IndustrySymbol <> "" Then
                arrListSectors.Clear()
                arrSplitIndustry = Split(oTicker.IndustrySymbol, "|")
                For i = 0 To arrSplitIndustry.Length - 1
                    ' Segments without a comma are skipped. For "A,X;Y|B," the segment "A,X;Y"
                    ' adds X and Y, while "B," has an empty second field and adds nothing.
                    If InStr(arrSplitIndustry(CInt(i)), ",") > 0 Then
                        arrIndustry = Split(arrSplitIndustry(CInt(i)), ",")
                        If arrIndustry(1) <> "" Then
                            arrSectors = arrIndustry(1).Split(CChar(";"))
                            arrListSectors.AddRange(arrSectors)
                        End If
                    End If
                Next i

                TreeViewIndustry.ExpandAll()
                For Each TreeNodeParent As TreeNode In TreeViewIndustry.Nodes
                    TreeNodeParent.ExpandAll()
                    For Each TreeNodeChild As TreeNode In TreeNodeParent.Nodes
                        If CheckInIndustry(TreeNodeChild.Text) Then
                            TreeNodeChild.Checked = True
                        End If
                    Next
                Next
            End If

            ' The method ends with bGetIndustry False, so InCaseChkSet and SetPropertyIndustry do
            ' nothing until the flag is set True again.
            bGetIndustry = False
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Starts a fresh worker on each call. Its DoWork immediately marshals back to the UI thread,
    ''' so the actual work runs there.
    ''' </summary>
    Public Sub InitializeSymbolBgWorker()
        Try

            Dim bgInitializeSymbol As BackgroundWorker = New BackgroundWorker
            AddHandler bgInitializeSymbol.DoWork, AddressOf bgInitializeSymbol_DoWork
            AddHandler bgInitializeSymbol.RunWorkerCompleted, AddressOf bgInitializeSymbol_RunWorkerCompleted
            bgInitializeSymbol.RunWorkerAsync()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread. Errors are caught here, so RunWorkerCompleted never sees an
    ''' error in e.Error.
    ''' </summary>
    Private Sub bgInitializeSymbol_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try

            SetExcludeDW()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub bgInitializeSymbol_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            ' Disposes the worker that raised the event. Setting sender to Nothing only clears the
            ' local parameter.
            DirectCast(sender, BackgroundWorker).Dispose()
            sender = Nothing
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub SetExcludeDW()
        Try

            ' Control.Invoke blocks until SetExcludeDWProcess finishes on the UI thread. A call
            ' made on the UI thread runs it directly.
            If Me.InvokeRequired Then
                Me.Invoke(New SetExcludeDWHandler(AddressOf SetExcludeDWProcess))
                Exit Sub
            End If
            SetExcludeDWProcess()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Runs in a fixed order: DW labels, then index checkboxes and industry tree, then symbol
    ''' combo, permissions and filter. An exception in any step skips all the steps after it.
    ''' </summary>
    Private Sub SetExcludeDWProcess()
        Try
            ckbDerivativeWarrant.Enabled = True
            SetExcludeDWInformation()
            ChkCmbSet()
            InitializeSymbolToComboBox()
            ChkCheckBoxPermission()
            SetFilter()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Resets every label to its plain text first, so repeated calls never leave a stale "(Exclude
    ''' DW)". The suffix is added only when MainGeneral.ExcludeDW is exactly "Y".
    ''' </summary>
    Private Sub SetExcludeDWInformation()
        Try
            lblBoardExcludeDW.Text = ""
            lblAllSymbolExcludeDW.Text = ""
            ckbDerivativeWarrant.Text = "DW"
            lblStockExcludeDW.Text = ""
            lblPortfolioExcludeDW.Text = ""
            lbFilterDetail.Text = "Display symbol that matched conditions."

            If MainGeneral.ExcludeDW = "Y" Then

                lblBoardExcludeDW.Text = "(Exclude DW)"
                lblAllSymbolExcludeDW.Text = "(Exclude DW)"
                ckbDerivativeWarrant.Text = "DW (Exclude DW)"
                lblStockExcludeDW.Text = "(Exclude DW)"
                lblPortfolioExcludeDW.Text = "(Exclude DW)"
                lbFilterDetail.Text = "Display symbol that matched conditions (Exclude DW)."
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region
End Class
