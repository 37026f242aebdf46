' Event handlers for the ticker properties form turn each control change into a setting on oTicker
' and then pass that value to ModuleController.Controller.SetParameter under a key, which is
' usually a resource string. Every handler that touches the ticker runs inside Try/Catch, and any
' exception is logged with AddErrorToLog instead of being raised. The symbol filter keeps its
' working list in ListBoxSymbol and rebuilds oTicker.FilterSymbol from that list as one
' semicolon-joined string. The industry filter uses TreeViewIndustry, and the shared flag
' bGetIndustry stops the handler from re-entering itself while it checks child nodes in code. The
' shared flags bSet and bLoaded decide whether some changes are recorded or sent at all.
Imports TorneRel.Windows.Forms
Imports TorneRel.Windows.Forms.Tickers
Partial Public Class frmTickerProperties
    Inherits MasterForm

#Region "Private variables"

#End Region

#Region "Form Controls"

    ''' <summary>
    ''' A checked box with a ticker present sets the filter to Yes, and bSet50 records the choice
    ''' only while bSet is False. The Else branch handles both an unchecked box and a missing
    ''' ticker.
    ''' </summary>
    Private Sub ckbSet50_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbSet50.CheckedChanged
        Try
            If ckbSet50.Checked AndAlso oTicker IsNot Nothing Then
                oTicker.FilterSet50 = Tickers.YesNo.Yes
                If Not bSet Then
                    bSet50 = True
                Else
                    bSet50 = False
                End If
            Else
                oTicker.FilterSet50 = Tickers.YesNo.No
                bSet50 = False
            End If
            ' The value is sent after either branch, so the controller receives the current
            ' FilterSet50 even when it did not change.
            ModuleController.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FILTER_SET50, oTicker.FilterSet50)
        Catch ex As Exception
            ' The log entry joins the declaring type, the method signature, the exception message
            ' and the result of GetErrorLineNumber, separated by commas and a colon.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern as the SET50 handler, applied to FilterSet100 and the bSet100 flag.
    ''' </summary>
    Private Sub ckbSet100_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbSet100.CheckedChanged
        Try
            If ckbSet100.Checked AndAlso oTicker IsNot Nothing Then
                oTicker.FilterSet100 = Tickers.YesNo.Yes
                If Not bSet Then
                    bSet100 = True
                Else
                    bSet100 = False
                End If
            Else
                oTicker.FilterSet100 = Tickers.YesNo.No
                bSet100 = False
            End If
            ModuleController.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FILTER_SET100, oTicker.FilterSet100)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Unlike SET50 and SET100, this filter keeps no extra flag and only maps the check state to
    ''' Yes or No before sending it.
    ''' </summary>
    Private Sub ckbMai_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbMai.CheckedChanged
        Try
            If ckbMai.Checked AndAlso oTicker IsNot Nothing Then
                oTicker.FilterMai = Tickers.YesNo.Yes
            Else
                oTicker.FilterMai = Tickers.YesNo.No
            End If
            ModuleController.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FILTER_MAI, oTicker.FilterMai)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Maps the check state to FilterTfexFuture and sends it under the TFEX future key.
    ''' </summary>
    Private Sub ckbtfexfuture_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbtfexfuture.CheckedChanged
        Try
            If ckbtfexfuture.Checked AndAlso oTicker IsNot Nothing Then
                oTicker.FilterTfexFuture = Tickers.YesNo.Yes
            Else
                oTicker.FilterTfexFuture = Tickers.YesNo.No
            End If
            ModuleController.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FILTER_TFEX_FUTURE, oTicker.FilterTfexFuture)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Maps the check state to FilterTfexOption and sends it under the TFEX options key.
    ''' </summary>
    Private Sub ckbTfexOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbTfexOption.CheckedChanged
        Try
            If ckbTfexOption.Checked AndAlso oTicker IsNot Nothing Then
                oTicker.FilterTfexOption = Tickers.YesNo.Yes
            Else
                oTicker.FilterTfexOption = Tickers.YesNo.No
            End If
            ModuleController.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FILTER_TFEX_OPTIONS, oTicker.FilterTfexOption)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Only the exact texts "Replace" and "Waterfall" change ModeDisplay. Any other text leaves it
    ''' as it was, but the existing value is still sent.
    ''' </summary>
    Private Sub cmbStyle_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbStyle.SelectedValueChanged
        Try
            If oTicker IsNot Nothing AndAlso cmbStyle.Text = "Replace" Then
                oTicker.ModeDisplay = Tickers.TickerStyle.Replace
            ElseIf oTicker IsNot Nothing AndAlso cmbStyle.Text = "Waterfall" Then
                oTicker.ModeDisplay = Tickers.TickerStyle.Waterfall
            End If
            ModuleController.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MODE_DISPLAY, oTicker.ModeDisplay)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Changes are ignored until bLoaded is True, so a value written to updRow before then is
    ''' neither stored nor sent.
    ''' </summary>
    Private Sub nupdRow_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles updRow.ValueChanged
        Try
            If bLoaded AndAlso oTicker IsNot Nothing Then
                ' The NumericUpDown value is a Decimal and is converted to Single, so 12 becomes
                ' 12.0 on oTicker.Rows.
                oTicker.Rows = Convert.ToSingle(updRow.Value)
                ModuleController.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_ROWS, oTicker.Rows)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' The item at index 0 is checked again on every double-click, so these handlers keep it from
    ''' staying unchecked. CheckedCol then runs with that item included.
    ''' </summary>
    Private Sub cklbColumn_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cklbColumn.DoubleClick
        cklbColumn.SetItemChecked(0, True)
        CheckedCol()
    End Sub
    ''' <summary>
    ''' This handler only re-checks item 0 and does not call CheckedCol. The SelectedValueChanged
    ''' handler below does both.
    ''' </summary>
    Private Sub cklbColumn_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cklbColumn.SelectedIndexChanged
        cklbColumn.SetItemChecked(0, True)
    End Sub
    Private Sub cklbColumn_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cklbColumn.SelectedValueChanged
        cklbColumn.SetItemChecked(0, True)
        CheckedCol()
    End Sub
    Private Sub cklbIndustry_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' The text "None" turns the buy/sell colouring off, and any other text turns it on. The key
    ''' here is the literal "BuySellColorStyle" and not a resource string.
    ''' </summary>
    Private Sub cmbColorStyle_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbColorStyle.SelectedValueChanged
        Try
            If oTicker IsNot Nothing Then
                If cmbColorStyle.Text = "None" Then
                    oTicker.DisplayBuySellStyle = Tickers.YesNo.No
                Else
                    oTicker.DisplayBuySellStyle = Tickers.YesNo.Yes
                End If
                ModuleController.Controller.SetParameter("BuySellColorStyle", oTicker.DisplayBuySellStyle)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' "+/-" selects Side_Minus_Plus, while "B/S" and "B(L)/S" both select Sell_Buy. Any other text
    ''' leaves BuySellStyle unchanged, and the current value is sent either way.
    ''' </summary>
    Private Sub cmbSide_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSide.SelectedValueChanged
        Try
            If oTicker IsNot Nothing AndAlso cmbSide.Text = "+/-" Then
                oTicker.BuySellStyle = BSStyle.Side_Minus_Plus
            ElseIf oTicker IsNot Nothing Then
                If cmbSide.Text = "B/S" OrElse cmbSide.Text = "B(L)/S" Then
                    oTicker.BuySellStyle = BSStyle.Sell_Buy
                End If
            End If
            ModuleController.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_BUYSELL_STYLE, oTicker.BuySellStyle)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

#Region "Filter Industry"
    ''' <summary>
    ''' bGetIndustry works as a re-entry guard. Setting ChildNode.Checked raises AfterCheck again
    ''' for each child, and clearing the flag first makes those nested calls do nothing.
    ''' SetPropertyIndustry therefore runs once after the loop instead of once per child. Nodes
    ''' whose Name matches neither resource string are ignored.
    ''' </summary>
    Private Sub TreeView1_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TreeViewIndustry.AfterCheck
        Try
            If bGetIndustry = True Then
                ' A sector node only refreshes the industry property, because it has no children
                ' to update here.
                If e.Node.Name = My.Resources.resTypeSymbol.TEXT_SECTOR Then
                    SetPropertyIndustry()
                ElseIf e.Node.Name = My.Resources.resTypeSymbol.TEXT_INDUSTRY Then
                    ' The flag must be set back to True after the loop, or every later check in
                    ' the tree would be ignored.
                    bGetIndustry = False
                    For Each ChildNode As TreeNode In e.Node.Nodes
                        ChildNode.Checked = e.Node.Checked
                    Next
                    bGetIndustry = True
                    SetPropertyIndustry()
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

#Region "Filter Symbols"
    ''' <summary>
    ''' Asks for confirmation and removes the selected symbols, then rebuilds FilterSymbol from
    ''' whatever remains in the list and sends it. With no selection, the filter is still rebuilt
    ''' from all items without a prompt.
    ''' </summary>
    Private Sub RemoveItems()
        Try
            Dim strSymbols, strSelectedList As String
            Dim sb As System.Text.StringBuilder
            Dim lst As List(Of String)
            strSymbols = ""
            strSelectedList = ""
            sb = New System.Text.StringBuilder
            If ListBoxSymbol.Items.Count >= 1 Then
                lst = New List(Of String)
                If ListBoxSymbol.SelectedItems.Count > 0 Then
                    ' Selected items are copied into lst first, because removing from Items while
                    ' looping over SelectedItems would change the collection being enumerated.
                    For Each item As String In ListBoxSymbol.SelectedItems
                        lst.Add(item)
                        With sb
                            .Append(" '")
                            .Append(item)
                            .Append("',")
                        End With
                    Next

                    ' Example: selecting A and B builds " 'A', 'B',". The last character is cut to
                    ' give " 'A', 'B'", and Trim removes the leading space in the message.
                    strSelectedList = sb.ToString
                    If strSelectedList <> "" Then strSelectedList = strSelectedList.Substring(0, strSelectedList.Length - 1)

                    ' Answering No exits before anything is removed, so the list, FilterSymbol and
                    ' the controller are left as they were.
                    If MsgBox("Do you want to remove selected symbols ? " + vbCrLf + " - " + strSelectedList.Trim + "", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.No Then Exit Sub

                    For Each str As String In lst
                        ListBoxSymbol.Items.Remove(str)
                    Next

                End If
                If ListBoxSymbol.Items.Count > 0 Then
                    ' Example: if PTT and AOT remain, the loop builds "PTT;AOT;" and Mid keeps all
                    ' but the last character, giving "PTT;AOT".
                    For i As Integer = 0 To ListBoxSymbol.Items.Count - 1
                        strSymbols = strSymbols & ListBoxSymbol.Items(i).ToString & ";"
                    Next

                    strSymbols = Mid(strSymbols, 1, strSymbols.Length - 1)
                Else
                    strSymbols = ""
                End If
            End If


            ' If the list was empty on entry, strSymbols is still "" at this point, so the filter
            ' is cleared and sent.
            oTicker.FilterSymbol = strSymbols
            cmbSymbol.Text = ""

            ChkBtnAction()
            ' The selection is gone after removal, so btnRemove is disabled until
            ' ListBoxSymbol_SelectedValueChanged enables it again.
            btnRemove.Enabled = False
            ModuleController.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FILTER_SYMBOL, oTicker.FilterSymbol)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try

    End Sub
    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Try
            RemoveItems()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try

    End Sub
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click

        AddItems()

    End Sub
    ''' <summary>
    ''' Keeps cmbSymbol in step with the list selection and allows Remove only while an item is
    ''' selected. btnAdd is disabled on every selection change, whichever branch ran.
    ''' </summary>
    Private Sub ListBoxSymbol_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBoxSymbol.SelectedValueChanged
        Try
            If ListBoxSymbol.Items.Count > 0 AndAlso Not ListBoxSymbol.SelectedItem Is Nothing Then
                btnRemove.Enabled = True

                cmbSymbol.SelectedItem = ListBoxSymbol.SelectedItem

            Else
                btnRemove.Enabled = False

                cmbSymbol.SelectedItem = Nothing

            End If

            btnAdd.Enabled = False
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Pressing Enter in the symbol box does the same as clicking Add. The handler is called
    ''' directly with Nothing for both arguments.
    ''' </summary>
    Private Sub cmbSymbol_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbSymbol.KeyDown
        If e.KeyCode = Keys.Enter Then
            btnAdd_Click(Nothing, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Typing a symbol also selects the matching list entry, which in turn raises
    ''' ListBoxSymbol_SelectedValueChanged. An empty text leaves the list selection alone.
    ''' </summary>
    Private Sub cmbSymbol_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSymbol.TextChanged
        ChkBtnAction()
        If cmbSymbol.Text <> "" Then
            ListBoxSymbol.SelectedItem = cmbSymbol.Text
        End If
    End Sub

    ''' <summary>
    ''' An empty list skips the prompt, and the list and filter are cleared only on Yes.
    ''' ChkBtnAction runs in every case.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClear.Click
        Try
            If ListBoxSymbol.Items.Count > 0 Then
                If MsgBox("Do you want to clear all symbols ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then
                    ListBoxSymbol.Items.Clear()
                    cmbSymbol.Text = ""
                    oTicker.FilterSymbol = ""
                    ModuleController.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FILTER_SYMBOL, oTicker.FilterSymbol)
                End If
            End If

            ChkBtnAction()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Checking the box sets FilterIndustry to Yes. While bSet is False it also records bIndustry
    ''' and enables the tree, and otherwise the tree is disabled. Unchecking always clears bIndustry
    ''' and the filter, but disables the tree only while bSet is False.
    ''' </summary>
    Private Sub ckbIndustry_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbIndustry.CheckedChanged
        Try
            If oTicker IsNot Nothing AndAlso ckbIndustry.Checked Then
                oTicker.FilterIndustry = Tickers.YesNo.Yes
                If Not bSet Then
                    bIndustry = True
                    TreeViewIndustry.Enabled = True
                Else
                    TreeViewIndustry.Enabled = False
                End If
            ElseIf oTicker IsNot Nothing AndAlso Not ckbIndustry.Checked Then
                bIndustry = False
                oTicker.FilterIndustry = Tickers.YesNo.No
                If Not bSet Then
                    TreeViewIndustry.Enabled = False
                End If
            End If
            ModuleController.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FILTER_INDUSTRY, oTicker.FilterIndustry)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
End Class
