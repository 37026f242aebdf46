' Arranges the market filter checkboxes into three docked panels and reads and writes four
' buy/sell volume and value filters. Each filter has a checkbox, a condition combo and a number
' text box, mirrored in oTicker. Load lays out the checkboxes, then runs the industry and symbol
' setup. LoadFilterCondition copies oTicker into the controls. Each change handler writes one
' oTicker field and sends it to ModuleController.Controller.SetParameter under a fixed key. The
' handlers return at once while bLoadFilterCondition is True, and LoadFilterCondition and the
' Shown handler reset it to False in their Finally blocks.
Partial Class frmTickerProperties
    Inherits MasterForm

    ''' <summary>
    ''' Reparents the checkboxes from the form into the left, middle and right panels, then docks
    ''' each one to the top. With DockStyle.Top, a control added later sits above those added before
    ''' it, so each list of Add calls runs from the bottom of the panel to the top (ckbSet is added
    ''' last and ends up first in the left panel). A checkbox that is removed here and not added
    ''' back is no longer on the form.
    ''' </summary>
    Private Sub InitialCheckBoxFilterCondition()
        Try
            Me.Controls.Remove(ckbSet)
            Me.Controls.Remove(ckbMai)
            Me.Controls.Remove(ckbSet50)
            Me.Controls.Remove(ckbSet100)
            Me.Controls.Remove(chksSET)
            Me.Controls.Remove(chkSETWB)
            Me.Controls.Remove(chkSETCLMV)
            Me.Controls.Remove(chkSETHD)
            Me.Controls.Remove(chkSETTHSI)
            Me.Controls.Remove(ckbWarrant)
            Me.Controls.Remove(ckbDerivativeWarrant)
            Me.Controls.Remove(ckbForeign)
            Me.Controls.Remove(ckbtfexfuture)
            Me.Controls.Remove(ckbTfexOption)
            Me.Controls.Remove(ckbIndustry)

            Me.Controls.Remove(chkSET50FF)
            Me.Controls.Remove(chkSET100FF)
            Me.Controls.Remove(chkDR)
            Me.Controls.Remove(chkETF)
            Me.Controls.Remove(chkLIETF)

            pnlConditionFilterLeft.Controls.Add(chkSETCLMV)
            pnlConditionFilterLeft.Controls.Add(chkSETWB)
            pnlConditionFilterLeft.Controls.Add(chksSET)
            pnlConditionFilterLeft.Controls.Add(ckbSet100)
            pnlConditionFilterLeft.Controls.Add(ckbSet50)
            pnlConditionFilterLeft.Controls.Add(ckbMai)
            pnlConditionFilterLeft.Controls.Add(ckbSet)

            ' Both free-float indexes are supported, so both boxes go in the middle panel and both
            ' TFEX boxes move to the right panel.
            If (bIsSupportSET50FF = True AndAlso bIsSupportSET100FF = True) Then
                pnlConditionFilterMiddle.Controls.Add(ckbForeign)
                pnlConditionFilterMiddle.Controls.Add(ckbDerivativeWarrant)
                pnlConditionFilterMiddle.Controls.Add(ckbWarrant)

                pnlConditionFilterMiddle.Controls.Add(chkSET100FF)
                pnlConditionFilterMiddle.Controls.Add(chkSET50FF)

                pnlConditionFilterMiddle.Controls.Add(chkSETTHSI)
                pnlConditionFilterMiddle.Controls.Add(chkSETHD)


                pnlConditionFilterRight.Controls.Add(chkLIETF)
                pnlConditionFilterRight.Controls.Add(chkETF)
                pnlConditionFilterRight.Controls.Add(chkDR)

                pnlConditionFilterRight.Controls.Add(ckbIndustry)
                pnlConditionFilterRight.Controls.Add(ckbTfexOption)
                pnlConditionFilterRight.Controls.Add(ckbtfexfuture)

            ElseIf (bIsSupportSET100FF = False AndAlso bIsSupportSET50FF = False) Then
                pnlConditionFilterMiddle.Controls.Add(ckbTfexOption)
                pnlConditionFilterMiddle.Controls.Add(ckbtfexfuture)
                pnlConditionFilterMiddle.Controls.Add(ckbForeign)
                pnlConditionFilterMiddle.Controls.Add(ckbDerivativeWarrant)
                pnlConditionFilterMiddle.Controls.Add(ckbWarrant)


                pnlConditionFilterMiddle.Controls.Add(chkSETTHSI)
                pnlConditionFilterMiddle.Controls.Add(chkSETHD)

                pnlConditionFilterRight.Controls.Add(chkLIETF)
                pnlConditionFilterRight.Controls.Add(chkETF)
                pnlConditionFilterRight.Controls.Add(chkDR)

                pnlConditionFilterRight.Controls.Add(ckbIndustry)
            Else
                pnlConditionFilterMiddle.Controls.Add(ckbtfexfuture)
                pnlConditionFilterMiddle.Controls.Add(ckbForeign)
                pnlConditionFilterMiddle.Controls.Add(ckbDerivativeWarrant)
                pnlConditionFilterMiddle.Controls.Add(ckbWarrant)

                If (bIsSupportSET50FF) Then
                    pnlConditionFilterMiddle.Controls.Add(chkSET50FF)
                Else
                    pnlConditionFilterMiddle.Controls.Add(chkSET100FF)
                End If

                pnlConditionFilterMiddle.Controls.Add(chkSETTHSI)
                pnlConditionFilterMiddle.Controls.Add(chkSETHD)


                pnlConditionFilterRight.Controls.Add(chkLIETF)
                pnlConditionFilterRight.Controls.Add(chkETF)
                pnlConditionFilterRight.Controls.Add(chkDR)

                pnlConditionFilterRight.Controls.Add(ckbIndustry)
                pnlConditionFilterRight.Controls.Add(ckbTfexOption)

            End If
            ' Styling runs after every Add, so each control now in a panel gets the docking and
            ' padding.
            Me.SetCheckBoxsPosition(pnlConditionFilterLeft)
            Me.SetCheckBoxsPosition(pnlConditionFilterMiddle)
            Me.SetCheckBoxsPosition(pnlConditionFilterRight)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Casts every control in the panel to CheckBox and docks it top with a transparent background
    ''' and 5px left, 2px vertical padding. A non-CheckBox control in the panel throws on the cast,
    ''' which is caught and logged, and the controls after it keep their old layout.
    ''' </summary>
    Private Sub SetCheckBoxsPosition(ByRef pnl As System.Windows.Forms.Panel)
        Try

            Dim chk As CheckBox
            For Each chk In pnl.Controls
                chk.Dock = DockStyle.Top
                chk.BackColor = Color.Transparent
                chk.Padding = (New System.Windows.Forms.Padding(5, 2, 0, 2))
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The panels are arranged before anything else, so the later visibility and text changes act
    ''' on controls already in their final parents.
    ''' </summary>
    Private Sub frmTickerProperties_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            InitialCheckBoxFilterCondition()

            ' Without SETWB support the box stays in its panel but is hidden.
            If (supportSETWB = False) Then
                chkSETWB.Visible = False
            End If

            ' Replaces the THSI caption with the configured name only when the rename flag is set.
            If (bIsSupportSETTHSIChangeName) Then
                chkSETTHSI.Text = strSETTHSIUseName
            End If

            ckbChgUp.ForeColor = MainColor.Up
            ckbChgDown.ForeColor = MainColor.Down
            ckbNoChg.ForeColor = MainColor.NoChg

            SetFilterType()
            LoadSymbolToListBox()
            SetIndustry()
            ' Nothing is passed here, while a tree click passes the clicked node's parent.
            Me.CheckSetParent(Nothing)

            SetExcludeDWInformation()
            ' Runs the SET-specific step only when the industry data has loaded and the SET box
            ' starts checked, so it never works on an empty industry tree.
            If (bLoadedIndustry AndAlso ckbSet.Checked = True) Then
                InCaseChkSet(True)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Puts all four filters into the off state: unchecked, with the combo and text box disabled
    ''' and the number text cleared. The combo text is left as it is, because LoadFilterCondition
    ''' overwrites it next.
    ''' </summary>
    Private Sub SetFilterConditionDefault()
        Try
            SetCheckboxChecked(chkFilterBuyVol, False)
            SetCheckboxChecked(chkFilterSellVol, False)
            SetCheckboxChecked(chkFilterBuyVal, False)
            SetCheckboxChecked(chkFilterSellVal, False)

            SetControlEnabled(cmbFilterBuyVol, False)
            SetControlEnabled(cmbFilterBuyVal, False)
            SetControlEnabled(cmbFilterSellVol, False)
            SetControlEnabled(cmbFilterSellVal, False)

            SetControlEnabled(txtFilterBuyVol, False)
            SetControlEnabled(txtFilterBuyVal, False)
            SetControlEnabled(txtFilterSellVol, False)
            SetControlEnabled(txtFilterSellVal, False)

            SetControlText(txtFilterBuyVol, "")
            SetControlText(txtFilterBuyVal, "")
            SetControlText(txtFilterSellVol, "")
            SetControlText(txtFilterSellVal, "")

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Resets every filter, then applies oTicker's flags, conditions and numbers. Each flag drives
    ''' its checkbox and the Enabled state of its combo and text box, so a filter that is off cannot
    ''' be edited. The change handlers write back to oTicker only if bLoadFilterCondition is False,
    ''' so the caller must set it beforehand to keep these assignments from being echoed to
    ''' SetParameter.
    ''' </summary>
    Private Sub LoadFilterCondition()
        Try
            SetFilterConditionDefault()

            SetCheckboxChecked(chkFilterBuyVol, oTicker.FilterBuyVol)
            SetCheckboxChecked(chkFilterSellVol, oTicker.FilterSellVol)
            SetCheckboxChecked(chkFilterBuyVal, oTicker.FilterBuyVal)
            SetCheckboxChecked(chkFilterSellVal, oTicker.FilterSellVal)

            SetControlEnabled(cmbFilterBuyVol, oTicker.FilterBuyVol)
            SetControlEnabled(cmbFilterSellVol, oTicker.FilterSellVol)
            SetControlEnabled(cmbFilterBuyVal, oTicker.FilterBuyVal)
            SetControlEnabled(cmbFilterSellVal, oTicker.FilterSellVal)

            SetControlEnabled(txtFilterBuyVol, oTicker.FilterBuyVol)
            SetControlEnabled(txtFilterSellVol, oTicker.FilterSellVol)
            SetControlEnabled(txtFilterBuyVal, oTicker.FilterBuyVal)
            SetControlEnabled(txtFilterSellVal, oTicker.FilterSellVal)

            SetControlText(cmbFilterBuyVol, oTicker.FilterBuyVolCondition)
            SetControlText(cmbFilterBuyVal, oTicker.FilterBuyValCondition)
            SetControlText(cmbFilterSellVol, oTicker.FilterSellVolCondition)
            SetControlText(cmbFilterSellVal, oTicker.FilterSellValCondition)

            ' Stored numbers are shown with thousands separators, e.g. "1500" is shown as "1,500".
            SetControlText(txtFilterBuyVol, SetFormatFilterConditionNumber(oTicker.FilterBuyVolNumber))
            SetControlText(txtFilterBuyVal, SetFormatFilterConditionNumber(oTicker.FilterBuyValNumber))
            SetControlText(txtFilterSellVol, SetFormatFilterConditionNumber(oTicker.FilterSellVolNumber))
            SetControlText(txtFilterSellVal, SetFormatFilterConditionNumber(oTicker.FilterSellValNumber))
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' Clearing the flag in Finally turns the change handlers back on even if loading threw
            ' partway.
            bLoadFilterCondition = False
        End Try
    End Sub

    ''' <summary>
    ''' Normalises a stored filter number for display. Nothing becomes an empty string, and the text
    ''' is trimmed. Numeric text is converted to Decimal and formatted with group separators and no
    ''' decimals, e.g. " 2500 " becomes "2,500". Text that is not numeric comes back trimmed but
    ''' otherwise unchanged. If the conversion throws, the error is logged and the trimmed input is
    ''' returned.
    ''' </summary>
    Private Function SetFormatFilterConditionNumber(ByVal strRet As String) As String
        Try
            If (strRet Is Nothing) Then strRet = ""

            strRet = strRet.Trim()
            If (strRet <> "" AndAlso IsNumeric(strRet)) Then
                strRet = CDec(strRet).ToString("#,##0")
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

        Return strRet

    End Function

    Private Sub TreeViewIndustry_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewIndustry.NodeMouseClick
        ' A root node has no parent, so clicking it passes Nothing, the same argument Load uses.
        Me.CheckSetParent(e.Node.Parent)
    End Sub

    ''' <summary>
    ''' This handler and the three below follow one pattern. The checkbox's state enables or
    ''' disables its combo and text box, is saved to oTicker, and is sent as "True" or "False" under
    ''' the matching FILTER_ key.
    ''' </summary>
    Private Sub chkFilterSellVol_CheckedChanged(sender As Object, e As EventArgs) Handles chkFilterSellVol.CheckedChanged
        If (bLoadFilterCondition) Then Return
        Try
            SetControlEnabled(cmbFilterSellVol, chkFilterSellVol.Checked)
            SetControlEnabled(txtFilterSellVol, chkFilterSellVol.Checked)

            oTicker.FilterSellVol = CType(sender, CheckBox).Checked
            ModuleController.Controller.SetParameter("FILTER_SELL_VOL", CStr(oTicker.FilterSellVol))

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub chkFilterBuyVol_CheckedChanged(sender As Object, e As EventArgs) Handles chkFilterBuyVol.CheckedChanged
        If (bLoadFilterCondition) Then Return
        Try
            SetControlEnabled(cmbFilterBuyVol, chkFilterBuyVol.Checked)
            SetControlEnabled(txtFilterBuyVol, chkFilterBuyVol.Checked)

            oTicker.FilterBuyVol = CType(sender, CheckBox).Checked
            ModuleController.Controller.SetParameter("FILTER_BUY_VOL", CStr(oTicker.FilterBuyVol))

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub chkFilterSellVal_CheckedChanged(sender As Object, e As EventArgs) Handles chkFilterSellVal.CheckedChanged
        If (bLoadFilterCondition) Then Return
        Try
            SetControlEnabled(cmbFilterSellVal, chkFilterSellVal.Checked)
            SetControlEnabled(txtFilterSellVal, chkFilterSellVal.Checked)

            oTicker.FilterSellVal = CType(sender, CheckBox).Checked
            ModuleController.Controller.SetParameter("FILTER_SELL_VAL", CStr(oTicker.FilterSellVal))

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub chkFilterBuyVal_CheckedChanged(sender As Object, e As EventArgs) Handles chkFilterBuyVal.CheckedChanged
        If (bLoadFilterCondition) Then Return
        Try
            SetControlEnabled(cmbFilterBuyVal, chkFilterBuyVal.Checked)
            SetControlEnabled(txtFilterBuyVal, chkFilterBuyVal.Checked)

            oTicker.FilterBuyVal = CType(sender, CheckBox).Checked
            ModuleController.Controller.SetParameter("FILTER_BUY_VAL", CStr(oTicker.FilterBuyVal))

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Accepts only the digits 0 to 9, Backspace and Enter, and marks every other key as handled so
    ''' it never reaches the box. Decimal points, minus signs and separators cannot be typed. Pasted
    ''' text does not pass through KeyPress, so the TextChanged handling still has to check
    ''' IsNumeric.
    ''' </summary>
    Private Sub txtFilterCondition_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFilterBuyVal.KeyPress, txtFilterSellVal.KeyPress, txtFilterBuyVol.KeyPress, txtFilterSellVol.KeyPress
        Try

            Dim ch As Char() = {"0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, Chr(Keys.Back), Chr(Keys.Return)}
            ' A key in the allowed list is left alone, and anything else is swallowed.
            If Array.IndexOf(ch, e.KeyChar) <> -1 Then
            Else
                e.Handled = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The Try block is empty, so the only effect is the Finally. Once the form is first displayed,
    ''' bLoadFilterCondition is False and the change handlers start recording edits.
    ''' </summary>
    Private Sub frmTickerProperties_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            bLoadFilterCondition = False
        End Try
    End Sub

    ''' <summary>
    ''' The selected item's trimmed text is saved as the condition and sent under the FILTER_ key of
    ''' the same name. If SelectedItem is Nothing, ToString throws, the error is logged, and oTicker
    ''' is left unchanged. The other three combo handlers work the same way.
    ''' </summary>
    Private Sub cmbFilterSellVol_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbFilterSellVol.SelectedValueChanged
        If (bLoadFilterCondition) Then Return
        Try
            oTicker.FilterSellVolCondition = CType(sender, ComboBox).SelectedItem.ToString().Trim()
            ModuleController.Controller.SetParameter("FILTER_SELL_VOL_CONDITION", oTicker.FilterSellVolCondition)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub cmbFilterSellVal_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbFilterSellVal.SelectedValueChanged
        If (bLoadFilterCondition) Then Return
        Try
            oTicker.FilterSellValCondition = CType(sender, ComboBox).SelectedItem.ToString().Trim()
            ModuleController.Controller.SetParameter("FILTER_SELL_VAL_CONDITION", oTicker.FilterSellValCondition)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub cmbFilterBuyVal_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbFilterBuyVal.SelectedValueChanged
        If (bLoadFilterCondition) Then Return
        Try
            oTicker.FilterBuyValCondition = CType(sender, ComboBox).SelectedItem.ToString().Trim()
            ModuleController.Controller.SetParameter("FILTER_BUY_VAL_CONDITION", oTicker.FilterBuyValCondition)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub cmbFilterBuyVol_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbFilterBuyVol.SelectedValueChanged
        If (bLoadFilterCondition) Then Return
        Try
            oTicker.FilterBuyVolCondition = CType(sender, ComboBox).SelectedItem.ToString().Trim()
            ModuleController.Controller.SetParameter("FILTER_BUY_VOL_CONDITION", oTicker.FilterBuyVolCondition)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Saves the typed buy-volume number, then rewrites the box with thousands separators. The
    ''' stored value and the parameter are cleared first, so empty or non-numeric text leaves both
    ''' as "". Numeric text is saved as the plain Decimal string. For example, after "1,234" the
    ''' user types 5, giving "1,2345". This is saved as "12345", and the box is rewritten as
    ''' "12,345".
    ''' </summary>
    Private Sub txtFilterBuyVol_TextChanged(sender As Object, e As EventArgs) Handles txtFilterBuyVol.TextChanged
        If (bLoadFilterCondition) Then Return
        Try
            Dim strtext As String = CType(sender, TextBox).Text.Trim()
            If (strtext Is Nothing) Then strtext = ""
            strtext = strtext.Trim()

            oTicker.FilterBuyVolNumber = ""
            ModuleController.Controller.SetParameter("FILTER_BUY_VOL_NUMBER", "")

            If (strtext <> "" AndAlso IsNumeric(strtext)) Then
                ' CDec accepts the separators the previous reformat put in, so the saved value has
                ' none.
                oTicker.FilterBuyVolNumber = CStr(CDec(strtext))
                ModuleController.Controller.SetParameter("FILTER_BUY_VOL_NUMBER", oTicker.FilterBuyVolNumber)

                strtext = CDec(strtext).ToString("#,##0")
                ' Assigning Text raises TextChanged again. The flag makes the nested call return
                ' at once, so the stored value keeps its fraction.
                bLoadFilterCondition = True
                CType(sender, TextBox).Text = strtext
                ' Setting False rather than the prior value is correct, because this line is
                ' reached only when the flag was False at entry.
                bLoadFilterCondition = False
                ' Rewriting the text would otherwise leave the caret where it was, so it is moved
                ' to the end of the new text. A start past the end is clamped to the end.
                CType(sender, TextBox).SelectionStart = strtext.Length + 1
                ' Focus stays on the box, so typing continues after the reformat.
                CType(sender, TextBox).Focus()
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
