' Fills the comparison controls of the condition-setting form from the configuration chosen in a
' combo box, and sets up the conditions grid. Two parallel paths exist: the technical one reads
' cmbIndicatorTechnicalPeriods1 and fills cmbValueTech through dictIndicatorCompareValueFullName,
' and the valuation one reads cmbValuationValue and fills cmbValueVal through
' dictIndicatorCompareValueFullNameVal. Both resolve names against RefTotalScan.oConfigurations
' and expand each match with InitialIndicatorCompareValue. The selected configuration's compare
' mode decides which radio buttons and combos are enabled, and enabled or greyed backgrounds are
' copied from txtEnabled and txtDisabled. Each method catches its exceptions and passes them to
' AddErrorToLog instead of rethrowing.
Partial Public Class frmConditionSetting
    Inherits System.Windows.Forms.Form

#Region "Declare variable"
#Region "Properties"

#End Region
#End Region

#Region "Procedures"

    ''' <summary>
    ''' Rebuilds the technical comparison choices. If nothing is selected in
    ''' cmbIndicatorTechnicalPeriods1, Mode is read before the Nothing test further down, so the
    ''' exception goes to the catch and is logged, leaving the lists cleared.
    ''' </summary>
    Private Sub InitialIndicatorFullNameValue()
        Try
            Dim oConfigurationDisplay As clsConfiguration
            Dim oConfigurationReference As clsConfiguration
            Dim sIndicatorName As String
            Dim oDisplayIndicator As clsDisplayIndicator

            cmbValueTech.Items.Clear()
            dictIndicatorCompareValueFullName.Clear()
            cmbIndicatorTechnicalPeriods2.Items.Clear()
            txtValueIndicator.Text = ""
            oConfigurationDisplay = CType(cmbIndicatorTechnicalPeriods1.SelectedItem, clsConfiguration)
            ' Value-only mode forces the value radio, greys both indicator combos and moves the
            ' cursor to the typed value box.
            If oConfigurationDisplay.Mode = enumCompareMode.VALUEONLY Then
                rdbValue1.Checked = True
                rdbIndicator1.Enabled = False
                rdbValue1.Enabled = True
                cmbValueTech.Enabled = False
                cmbIndicatorTechnicalPeriods2.Enabled = False
                cmbIndicatorTechnicalPeriods2.BackColor = txtDisabled.BackColor
                cmbValueTech.BackColor = txtDisabled.BackColor
                txtValueIndicator.Focus()
            ElseIf oConfigurationDisplay.Mode = enumCompareMode.BOTH Then
                ' BOTH only sets the radio buttons and leaves the enabled state and colours of the
                ' two combos as a previous mode left them.
                rdbIndicator1.Checked = True
                rdbValue1.Checked = False
                rdbIndicator1.Enabled = True
                rdbValue1.Enabled = True
            ElseIf oConfigurationDisplay.Mode = enumCompareMode.INDICATORONLY Then
                rdbIndicator1.Enabled = True
                rdbValue1.Enabled = False
                cmbValueTech.Enabled = True
                rdbIndicator1.Enabled = True
                rdbValue1.Checked = False
                rdbIndicator1.Checked = True
                cmbIndicatorTechnicalPeriods2.Enabled = True
                cmbIndicatorTechnicalPeriods2.BackColor = txtEnabled.BackColor
                cmbValueTech.BackColor = txtEnabled.BackColor
            End If
            ' Each mapped name is kept only if it exists in the global configurations and is
            ' TECHNICAL or VALUATION. For example, if the display maps to "A" and "B" and only "A"
            ' exists globally, only "A" adds entries.
            If Not oConfigurationDisplay Is Nothing AndAlso oConfigurationDisplay.Configurations.Count > 0 Then
                For Each sIndicatorName In oConfigurationDisplay.Configurations.Values
                    If RefTotalScan.oConfigurations.Configurations.ContainsKey(sIndicatorName) Then
                        oConfigurationReference = RefTotalScan.oConfigurations.Configurations(sIndicatorName)
                        If oConfigurationReference.Type = enumConditionType.TECHNICAL OrElse oConfigurationReference.Type = enumConditionType.VALUATION Then
                            InitialIndicatorCompareValue(dictIndicatorCompareValueFullName, oConfigurationReference)
                        End If
                    End If
                Next
            End If

            ' Items are added in the dictionary's enumeration order, so index 0 below is the first
            ' entry that InitialIndicatorCompareValue stored.
            If dictIndicatorCompareValueFullName.Count > 0 Then
                oConfigurationReference = Nothing
                For Each oDisplayIndicator In dictIndicatorCompareValueFullName.Values
                    cmbValueTech.Items.Add(oDisplayIndicator)
                Next
            End If

            ' For the value-only and BOTH modes, any period text typed in the second combo is
            ' cleared. INDICATORONLY keeps it.
            If oConfigurationDisplay.Mode = enumCompareMode.VALUEONLY OrElse oConfigurationDisplay.Mode = enumCompareMode.BOTH Then
                cmbIndicatorTechnicalPeriods2.Text = ""
            End If

            oConfigurationDisplay = Nothing
            oConfigurationReference = Nothing

            ' doFlag is False only while the first compare item is selected programmatically and
            ' is set back to True right after.
            doFlag = False

            If cmbValueTech.Items.Count > 0 Then
                cmbValueTech.SelectedIndex = 0
            End If

            doFlag = True
            cmbIndicatorTechnicalPeriods2.Focus()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Fills cmbPeriod in priority order: the configuration's SpecialPeriods, else the global
    ''' dictPeriodTechnical, else the single entry "Day".
    ''' </summary>
    Private Sub InitialIndicatorTech()
        Try
            Dim oConfiguration As clsConfiguration
            oConfiguration = CType(cmbIndicatorTechnicalPeriods1.SelectedItem, clsConfiguration)
            cmbPeriod.Items.Clear()
            If Not oConfiguration Is Nothing AndAlso oConfiguration.SpecialPeriods.Count > 0 Then
                For Each Period As String In oConfiguration.SpecialPeriods.Values
                    cmbPeriod.Items.Add(Period)
                Next

            Else

                If Not RefTotalScan.dictPeriodTechnical Is Nothing Then
                    ' If enumerating dictPeriodTechnical throws partway, any periods already added
                    ' stay and "Day" is appended after them.
                    Try
                        For Each Period As String In RefTotalScan.dictPeriodTechnical.Values
                            cmbPeriod.Items.Add(Period)
                        Next

                    Catch ex As Exception
                        cmbPeriod.Items.Add("Day")
                    End Try

                Else
                    cmbPeriod.Items.Add("Day")
                End If
            End If


            ' When dictPeriodTechnical exists but is empty, the list is empty and this index
            ' raises an exception, which the outer catch logs.
            cmbPeriod.SelectedIndex = 0
            ' The ROP labels are only ever made visible here. Choosing another configuration
            ' afterwards does not hide them in this method.
            If Not oConfiguration Is Nothing AndAlso oConfiguration.Name = "ROP" Then
                lblRopPeriods.Visible = True
                lblROPOnly.Visible = True
            End If
            oConfiguration = Nothing
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Valuation counterpart of InitialIndicatorFullNameValue. Unlike that method, it expands every
    ''' mapped name that exists, with no condition-type filter.
    ''' </summary>
    Private Sub InitialIndicatorVal()
        Try
            Dim oConfigurationDisplay As clsConfiguration
            Dim oConfigurationReference As clsConfiguration
            Dim sIndicatorName As String
            Dim oDisplayIndicator As clsDisplayIndicator

            ' The operator is reset before the mode check, so the Between test below always sees
            ' the first operator in the list.
            cmbOperatorVal.SelectedIndex = 0

            oConfigurationDisplay = CType(cmbValuationValue.SelectedItem, clsConfiguration)
            dictIndicatorCompareValueFullNameVal.Clear()
            cmbValueVal.Items.Clear()
            cmbIndicatorDisplayPeriods3.Items.Clear()
            If oConfigurationDisplay.Mode = enumCompareMode.VALUEONLY Then
                rdbValue2.Checked = True
                rdbIndicator2.Checked = False
                rdbValue2.Enabled = True
                rdbIndicator2.Enabled = False
                cmbValueVal.Enabled = False
                cmbValueVal.BackColor = txtDisabled.BackColor
                cmbIndicatorDisplayPeriods3.Enabled = False
                cmbIndicatorDisplayPeriods3.BackColor = txtDisabled.BackColor
                ' Between and Not Between need a lower and an upper bound, so both fields are
                ' enabled. Any other operator uses only txtFields1.
                If cmbOperatorVal.SelectedItem = "Between" OrElse cmbOperatorVal.SelectedItem = "Not Between" Then
                    txtFields1.Enabled = True
                    txtFields2.Enabled = True
                    txtFields1.BackColor = txtEnabled.BackColor
                    txtFields2.BackColor = txtEnabled.BackColor
                Else
                    txtFields1.Enabled = True
                    txtFields2.Enabled = False
                    txtFields1.BackColor = txtEnabled.BackColor
                    txtFields2.BackColor = txtDisabled.BackColor
                End If
            ElseIf oConfigurationDisplay.Mode = enumCompareMode.BOTH Then
                rdbValue2.Checked = False
                rdbIndicator2.Checked = True
                rdbValue2.Enabled = True
                rdbIndicator2.Enabled = True
                cmbValueVal.Enabled = True
                cmbValueVal.BackColor = txtEnabled.BackColor
                cmbIndicatorDisplayPeriods3.Enabled = True
                cmbIndicatorDisplayPeriods3.BackColor = txtEnabled.BackColor
            Else
                rdbValue2.Checked = False
                rdbIndicator2.Checked = True
                rdbValue2.Enabled = False
                rdbIndicator2.Enabled = True
            End If
            If Not oConfigurationDisplay Is Nothing AndAlso oConfigurationDisplay.Configurations.Count > 0 Then
                For Each sIndicatorName In oConfigurationDisplay.Configurations.Values
                    If RefTotalScan.oConfigurations.Configurations.ContainsKey(sIndicatorName) Then
                        oConfigurationReference = RefTotalScan.oConfigurations.Configurations(sIndicatorName)
                        InitialIndicatorCompareValue(dictIndicatorCompareValueFullNameVal, oConfigurationReference)
                    End If
                Next
            End If

            If dictIndicatorCompareValueFullNameVal.Count > 0 Then
                oConfigurationReference = Nothing
                For Each oDisplayIndicator In dictIndicatorCompareValueFullNameVal.Values
                    cmbValueVal.Items.Add(oDisplayIndicator)
                Next
            End If

            ' In BOTH mode with no comparable indicators found, the form falls back to value entry
            ' by disabling the indicator choice and checking the value radio.
            If dictIndicatorCompareValueFullNameVal.Count <= 0 AndAlso oConfigurationDisplay.Mode = enumCompareMode.BOTH Then
                rdbIndicator2.Enabled = False
                cmbValueVal.Enabled = False
                cmbValueVal.BackColor = txtDisabled.BackColor
                rdbValue2.Checked = True
            End If

            ' As in the technical path, doFlag is cleared only around the programmatic default
            ' selection.
            doFlag = False
            If cmbValueVal.Items.Count > 0 Then
                cmbValueVal.SelectedIndex = 0
            End If
            doFlag = True
            oConfigurationDisplay = Nothing
            oConfigurationReference = Nothing

            ' Focus goes to the first control the chosen radio expects: the period combo if
            ' enabled, otherwise the indicator combo, or the first value field.
            If rdbIndicator2.Checked = True Then
                If cmbIndicatorDisplayPeriods3.Enabled Then
                    cmbIndicatorDisplayPeriods3.Focus()
                Else
                    cmbValueVal.Focus()
                End If
            Else
                txtFields1.Focus()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Makes every current column of dgvConditions unsortable and fixed-width. Columns added after
    ''' this call keep their own settings.
    ''' </summary>
    Private Sub GentDataGridView()
        Try
            Dim dgcCol As DataGridViewColumn

            For Each dgcCol In dgvConditions.Columns
                dgcCol.SortMode = DataGridViewColumnSortMode.NotSortable
                dgcCol.Resizable = DataGridViewTriState.False
            Next

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the grid row at Index. An out-of-range index raises an exception that is logged, and
    ''' the grid is left unchanged.
    ''' </summary>
    Private Sub DeleteCondition(ByVal Index As Integer)
        Try
            dgvConditions.Rows.RemoveAt(Index)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

#End Region

End Class
