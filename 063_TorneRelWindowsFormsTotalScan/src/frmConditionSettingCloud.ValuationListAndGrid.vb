' Prepares the valuation part of the condition-setting form and manages its conditions grid.
' InitialIndicatorVal reads the compare mode of the selected valuation configuration to decide
' whether the condition compares against typed numbers, another indicator, or either. It then
' fills the indicator combo from the configurations that valuation references. GentDataGridView
' fixes the grid's column behaviour, and DeleteCondition drops one row. Every method logs its
' exceptions through AddErrorToLog and does not rethrow them.
Imports System.Linq
Imports TorneRel.Libraries.BroadcastMsg
Imports System.Xml.XPath
Imports System.Web
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports TorneRel.Libraries.WebService.WebService
Imports TorneRel.Libraries.EncryptCharacter

Partial Public Class frmConditionSettingCloud
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets the operator to its first entry and clears both value lists before rebuilding them,
    ''' so choices from an earlier valuation never carry over.
    ''' </summary>
    Private Sub InitialIndicatorVal()
        Try
            cmbOperatorVal.SelectedIndex = 0

            Dim ccValuation As clsConfiguration = cmbValuationValue.SelectedItem
            Dim cc As clsConfiguration
            Dim str As String

            dictIndicatorCompareValueFullNameVal.Clear()

            cmbValueVal.Items.Clear()
            cmbIndicatorDisplayPeriods3.Items.Clear()

            ' VALUEONLY allows only typed values, BOTH allows values or an indicator with
            ' indicator preselected, and any other mode allows only an indicator.
            If ccValuation.Mode = enumCompareMode.VALUEONLY Then
                rdbValue2.Checked = True
                rdbIndicator2.Checked = False

                rdbValue2.Enabled = True
                rdbIndicator2.Enabled = False

                cmbValueVal.Enabled = False
                cmbValueVal.BackColor = txtDisabled.BackColor

                cmbIndicatorDisplayPeriods3.Enabled = False
                cmbIndicatorDisplayPeriods3.BackColor = txtDisabled.BackColor

                ' Between and Not Between need a lower and an upper bound, so both text boxes
                ' open; any other operator takes a single value.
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

            ElseIf ccValuation.Mode = enumCompareMode.BOTH Then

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

            If ccValuation IsNot Nothing AndAlso ccValuation.Configurations.Count > 0 Then
                ' Each referenced name is looked up in the shared configuration table, and names
                ' not found there are skipped rather than raising an error.
                For Each str In ccValuation.Configurations.Values
                    If RefTotalScan.oConfigurations.Configurations.ContainsKey(str) Then
                        cc = RefTotalScan.oConfigurations.Configurations(str)
                        InitialIndicatorCompareValue(dictIndicatorCompareValueFullNameVal, cc)
                    End If
                Next
            End If

            If dictIndicatorCompareValueFullNameVal.Count > 0 Then
                Dim qq As clsDisplayIndicator

                cc = Nothing
                For Each qq In dictIndicatorCompareValueFullNameVal.Values
                    cmbValueVal.Items.Add(qq)
                Next qq
            End If

            ' When a BOTH valuation yields no comparable indicators, the indicator option is
            ' disabled and the form falls back to typed values.
            If dictIndicatorCompareValueFullNameVal.Count <= 0 Then
                If ccValuation.Mode = enumCompareMode.BOTH Then
                    rdbIndicator2.Enabled = False
                    cmbValueVal.Enabled = False
                    cmbValueVal.BackColor = txtDisabled.BackColor
                    rdbValue2.Checked = True
                End If
            End If

            ' doFlag stays False while the first indicator is selected and is set back to True
            ' afterwards.
            doFlag = False
            If cmbValueVal.Items.Count > 0 Then cmbValueVal.SelectedIndex = 0
            doFlag = True

            ccValuation = Nothing
            cc = Nothing

            ' Focus goes to the control the user must fill next: the period combo if enabled,
            ' otherwise the indicator combo, or the first value box in value mode.
            If rdbIndicator2.Checked Then
                If cmbIndicatorDisplayPeriods3.Enabled Then cmbIndicatorDisplayPeriods3.Focus() Else cmbValueVal.Focus()
            Else
                txtFields1.Focus()
            End If

        Catch exx As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), exx)
        End Try

    End Sub

    Private Sub GentDataGridView()
        Try
            Dim clmTmp As DataGridViewColumn

            For Each clmTmp In dgvConditions.Columns
                ' Columns cannot be sorted or resized by the user, so row order stays as the
                ' conditions were added.
                clmTmp.SortMode = DataGridViewColumnSortMode.NotSortable
                clmTmp.Resizable = DataGridViewTriState.[False]
            Next

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), ex)
        End Try
    End Sub

    Private Sub DeleteCondition(ByVal Index As Integer)
        Try
            ' An index outside the row range throws, and the catch below logs it, leaving the grid
            ' unchanged.
            dgvConditions.Rows.RemoveAt(Index)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), ex)
        End Try
    End Sub

End Class
