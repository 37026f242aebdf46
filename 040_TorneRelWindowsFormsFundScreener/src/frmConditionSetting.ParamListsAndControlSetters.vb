' Fills the condition-setting form's combo boxes and changes label, text box, combo box, group box
' and button properties, from whichever thread calls. Each wrapper checks InvokeRequired. Off the
' UI thread it hands the matching ...Process method to Invoke through a delegate and blocks until
' it finishes; on the UI thread it calls that method directly. List data comes from the frmMainApp
' dictionaries (fund categories, tax allowances, brokers) and from the groups in mdlMain.oParams.
' Each second-level parameter combo is built from the group selected in its first-level combo, so
' the 01 fill must run before the matching 02 fill. Exceptions inside the method bodies go to
' DetectErrorMsg with the type and method name instead of being rethrown.
Imports TorneRel.Libraries.WebServiceAPI

Partial Public Class frmConditionSetting
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds cmbFundType in a fixed order. A placeholder goes at index 0. Each asset category with
    ''' at least one fund adds a dashed header row followed by its funds. Then comes the fixed
    ''' tax-allowance header, followed by every tax-allowance item. lastIndex records the position
    ''' of whatever matches the remembered FundTypeId. It stays 0, the placeholder, when nothing
    ''' matches.
    ''' </summary>
    Private Sub InitialFundTypeProcess()
        Dim strLastFundId As String = ""
        Dim lastIndex As Integer = 0
        Try
            Me.cmbFundType.Items.Clear()

            ' A missing id becomes "" and is upper-cased. The exact comparisons against sAIMCID
            ' and tax_type further down therefore succeed only for values stored in upper case.
            strLastFundId = Me.frmMainApp.FundTypeId
            If strLastFundId Is Nothing Then strLastFundId = ""
            strLastFundId = strLastFundId.Trim.ToUpper

            Me.cmbFundType.Items.Add("Select Fund Type")

            Dim strAMC As String = ""
            For Each pkvCate As System.Collections.Generic.KeyValuePair(Of String, System.Collections.Generic.Dictionary(Of String, clsFundCategoryItem)) In Me.frmMainApp.dictFundCategoryByAsset
                ' Categories with no funds are skipped, so a header row never appears without
                ' funds under it.
                If pkvCate.Value.Count > 0 Then
                    strAMC = "- - - - - - - - - - - - - - - - - - " & pkvCate.Key & " - - - - - - - - - - - - - - - - - -"
                    Me.cmbFundType.Items.Add(strAMC)

                    ' A category header can itself be the remembered choice. Both sides are
                    ' lower-cased and hyphens are removed from the stored id only. For example, a
                    ' stored "MONEY-MARKET" becomes "moneymarket" and matches a category key
                    ' "MoneyMarket", while a key that itself contains a hyphen can never match.
                    If pkvCate.Key.Trim.ToLower = Trim(strLastFundId.Trim.ToLower.Replace("-", "")) Then
                        lastIndex = Me.cmbFundType.Items.Count - 1
                    End If

                    For Each pkvFund As System.Collections.Generic.KeyValuePair(Of String, clsFundCategoryItem) In pkvCate.Value
                        ' The fund object itself is added, so the combo displays whatever its
                        ' ToString returns.
                        Me.cmbFundType.Items.Add(pkvFund.Value)

                        ' A later match overwrites an earlier one, so if the id appears more than
                        ' once, the last occurrence is selected.
                        If pkvFund.Value.sAIMCID = strLastFundId Then
                            lastIndex = Me.cmbFundType.Items.Count - 1
                        End If
                    Next
                End If
            Next

            ' The tax-allowance header is a plain string, like the category headers. Matching
            ' against it ignores case but, unlike the category check, keeps hyphens.
            strAMC = strFixFundTaxAllowance
            Me.cmbFundType.Items.Add(strAMC)
            If mdlMain.strFixFundTaxAllowance.Trim.ToLower = strLastFundId.Trim.ToLower Then
                lastIndex = Me.cmbFundType.Items.Count - 1
            End If

            Dim otax As clsFundTaxAllowanceItem
            ' Tax-allowance items are added after every category, so a match here overrides any
            ' earlier fund or header match.
            For Each otax In Me.frmMainApp.dictFundTaxAllowance.Values
                Me.cmbFundType.Items.Add(otax)

                If otax.tax_type = strLastFundId Then
                    lastIndex = Me.cmbFundType.Items.Count - 1
                End If
            Next

            ' This selection raises the combo's SelectedIndexChanged event when the index changes.
            Me.cmbFundType.SelectedIndex = lastIndex
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                    System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Routes InitialBrokerProcess onto the UI thread. The handler delegate takes no arguments, so
    ''' Invoke passes none.
    ''' </summary>
    Private Sub InitialBroker()
        Try
            If Me.InvokeRequired Then
                Invoke(New InitialBrokerHandler(AddressOf InitialBrokerProcess))
            Else
                InitialBrokerProcess()
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                    System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lists every broker after a "Select Asset Management" placeholder, then tries to restore the
    ''' broker remembered in frmMainApp.BrokerId.
    ''' </summary>
    Private Sub InitialBrokerProcess()
        Dim strLastBrokerId As String = ""
        Try
            Me.cmbBroker.Items.Clear()

            strLastBrokerId = Me.frmMainApp.BrokerId
            If strLastBrokerId Is Nothing Then strLastBrokerId = ""
            ' The id is upper-cased before the dictionary lookup. The restore succeeds only if
            ' dictFundBroker's key comparison finds that upper-case form.
            strLastBrokerId = strLastBrokerId.Trim.ToUpper

            Me.cmbBroker.Items.Add("Select Asset Management")
            ' The dictionary values themselves are added. Assigning SelectedItem later works
            ' because it passes back one of these same object references.
            For Each obroker As clsFundBrokerItem In Me.frmMainApp.dictFundBroker.Values
                Me.cmbBroker.Items.Add(obroker)
            Next
            ' An empty id or one absent from the dictionary falls back to the placeholder at index
            ' 0.
            If strLastBrokerId = "" OrElse Not Me.frmMainApp.dictFundBroker.ContainsKey(strLastBrokerId) Then
                Me.cmbBroker.SelectedIndex = 0
            Else
                ' The id is present in dictFundBroker here, so the previous choice is restored.
                Me.cmbBroker.SelectedItem = Me.frmMainApp.dictFundBroker(strLastBrokerId)
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                        System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Routes InitialOperatorProcess onto the UI thread in the same way as the other no-argument
    ''' wrappers.
    ''' </summary>
    Private Sub InitialOperator()
        Try
            If Me.InvokeRequired Then
                Invoke(New InitialOperatorHandler(AddressOf InitialOperatorProcess))
            Else
                InitialOperatorProcess()
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                    System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates one OperatorSignItem per enumOperators name, in the order Enum.GetNames returns the
    ''' names. Each item goes into all four operator combos, and each combo then selects its first
    ''' operator. The name list is read outside the Try block.
    ''' </summary>
    Private Sub InitialOperatorProcess()
        Dim oaryOperator() As String = System.Enum.GetNames(GetType(enumOperators))

        Try
            Me.cmbValuationOperator.Items.Clear()
            Me.cmbFundamentalOperator.Items.Clear()
            Me.cmbPerformanceOperator.Items.Clear()
            Me.cmbChargeFeeOperator.Items.Clear()

            Dim orgOperator As OperatorSignItem
            For intPos As Integer = 0 To UBound(oaryOperator)
                orgOperator = New OperatorSignItem
                ' The same OperatorSignItem instance is added to all four combos. A change to one
                ' item's sign is therefore seen in every operator combo.
                With orgOperator
                    ' Enum.Parse turns the name back into its enum value, returned as Object, so
                    ' sign holds the member rather than its name.
                    .sign = [Enum].Parse(GetType(enumOperators), oaryOperator(intPos))
                End With

                Me.cmbValuationOperator.Items.Add(orgOperator)
                Me.cmbFundamentalOperator.Items.Add(orgOperator)
                Me.cmbPerformanceOperator.Items.Add(orgOperator)
                Me.cmbChargeFeeOperator.Items.Add(orgOperator)
            Next

            ' If enumOperators had no members, the lists would be empty and this line would throw.
            ' The Catch below would report it.
            Me.cmbValuationOperator.SelectedIndex = 0
            Me.cmbFundamentalOperator.SelectedIndex = 0
            Me.cmbPerformanceOperator.SelectedIndex = 0
            Me.cmbChargeFeeOperator.SelectedIndex = 0
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                    System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the first-level fundamental combo on the UI thread. Run it before
    ''' InitialFundamentalParams02, which reads this combo's selection.
    ''' </summary>
    Private Sub InitialFundamentalParams01()
        Try
            If Me.InvokeRequired Then
                Invoke(New InitialFundamentalParamsHandler01(AddressOf InitialFundamentalParamsProcess01))
            Else
                InitialFundamentalParamsProcess01()
            End If

        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                    System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the second-level fundamental combo from the group currently selected in
    ''' cmbFundamentalValue01.
    ''' </summary>
    Private Sub InitialFundamentalParams02()
        Try
            If Me.InvokeRequired Then
                Invoke(New InitialFundamentalParamsHandler02(AddressOf InitialFundamentalParamsProcess02))
            Else
                InitialFundamentalParamsProcess02()
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                    System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the first-level performance combo on the UI thread. Run it before
    ''' InitialPerformanceParams02.
    ''' </summary>
    Private Sub InitialPerformanceParams01()
        Try
            If Me.InvokeRequired Then
                Invoke(New InitialPerformanceParamsHandler01(AddressOf InitialPerformanceParamsProcess01))
            Else
                InitialPerformanceParamsProcess01()
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                    System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles only Label, TextBox and ComboBox. Any other object, including Nothing, passes every
    ''' TypeOf test and is ignored without error.
    ''' </summary>
    Private Sub SetControlForeColorProcess(ByVal oitem As Object, ByVal oColor As System.Drawing.Color)
        Try

            If TypeOf oitem Is Label Then
                CType(oitem, Label).ForeColor = oColor
            ElseIf TypeOf oitem Is TextBox Then
                CType(oitem, TextBox).ForeColor = oColor
            ElseIf TypeOf oitem Is ComboBox Then
                CType(oitem, ComboBox).ForeColor = oColor
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                        System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Sub SetControlForeColor(ByVal oitem As Object, ByVal oColor As System.Drawing.Color)
        Try
            If Me.InvokeRequired Then
                ' The object array supplies the delegate's two parameters in order: the control
                ' first, then the colour.
                Invoke(New SetControlForeColorHandler(AddressOf SetControlForeColorProcess), New Object() {oitem, oColor})
            Else
                SetControlForeColorProcess(oitem, oColor)
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                    System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Thread-safe entry point for SetControlVisibleProcess. The control and flag are packed in the
    ''' order that method declares them.
    ''' </summary>
    Private Sub SetControlVisible(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If Me.InvokeRequired Then
                Invoke(New SetControlVisibleHandler(AddressOf SetControlVisibleProcess), New Object() {oitem, bRet})
            Else
                SetControlVisibleProcess(oitem, bRet)
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                    System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only Label, TextBox and ComboBox are shown or hidden. Buttons and group boxes passed here
    ''' are left unchanged.
    ''' </summary>
    Private Sub SetControlVisibleProcess(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If TypeOf oitem Is Label Then
                CType(oitem, Label).Visible = bRet
            ElseIf TypeOf oitem Is TextBox Then
                CType(oitem, TextBox).Visible = bRet
            ElseIf TypeOf oitem Is ComboBox Then
                CType(oitem, ComboBox).Visible = bRet
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                    System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same type dispatch as the fore-colour setter: Label, TextBox and ComboBox only, with
    ''' anything else ignored.
    ''' </summary>
    Private Sub SetControlBackColorProcess(ByVal oitem As Object, ByVal oColor As System.Drawing.Color)
        Try
            If TypeOf oitem Is Label Then
                CType(oitem, Label).BackColor = oColor
            ElseIf TypeOf oitem Is TextBox Then
                CType(oitem, TextBox).BackColor = oColor
            ElseIf TypeOf oitem Is ComboBox Then
                CType(oitem, ComboBox).BackColor = oColor
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                        System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Sub SetControlBackColor(ByVal oitem As Object, ByVal oColor As System.Drawing.Color)
        Try
            If Me.InvokeRequired Then
                Invoke(New SetControlBackColorHandler(AddressOf SetControlBackColorProcess), New Object() {oitem, oColor})
            Else
                SetControlBackColorProcess(oitem, oColor)
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                    System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Nothing is turned into "" and surrounding spaces are trimmed, so "  Equity " is shown as
    ''' "Equity". GroupBox is supported here as well, unlike in the colour and visibility setters.
    ''' </summary>
    Private Sub SetControlTextProcess(ByVal oitem As Object, ByVal strRet As String)
        Try
            If strRet Is Nothing Then strRet = ""
            strRet = strRet.Trim
            If TypeOf oitem Is Label Then
                CType(oitem, Label).Text = strRet
            ElseIf TypeOf oitem Is TextBox Then
                CType(oitem, TextBox).Text = strRet
            ElseIf TypeOf oitem Is ComboBox Then
                CType(oitem, ComboBox).Text = strRet
            ElseIf TypeOf oitem Is GroupBox Then
                CType(oitem, GroupBox).Text = strRet
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                    System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Thread-safe entry point for SetControlTextProcess. Passing Nothing is allowed because the
    ''' worker converts it to "".
    ''' </summary>
    Private Sub SetControlText(ByVal oitem As Object, ByVal strRet As String)
        Try
            If Me.InvokeRequired Then
                Invoke(New SetControlTextHandler(AddressOf SetControlTextProcess), New Object() {oitem, strRet})
            Else
                SetControlTextProcess(oitem, strRet)
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                    System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Enabled is set only for TextBox, Button and ComboBox. A Label passed here is ignored.
    ''' </summary>
    Private Sub SetControlEnabledProcess(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If TypeOf oitem Is TextBox Then
                CType(oitem, TextBox).Enabled = bRet
            ElseIf TypeOf oitem Is Button Then
                CType(oitem, Button).Enabled = bRet
            ElseIf TypeOf oitem Is ComboBox Then
                CType(oitem, ComboBox).Enabled = bRet
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                    System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Thread-safe entry point for SetControlEnabledProcess, with the control and flag packed in
    ''' that order.
    ''' </summary>
    Private Sub SetControlEnabled(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If Me.InvokeRequired Then
                Invoke(New SetControlEnabledHandler(AddressOf SetControlEnabledProcess), New Object() {oitem, bRet})
            Else
                SetControlEnabledProcess(oitem, bRet)
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                    System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the second-level performance combo from the group currently selected in
    ''' cmbPerformanceValue01.
    ''' </summary>
    Private Sub InitialPerformanceParams02()
        Try
            If Me.InvokeRequired Then
                Invoke(New InitialPerformanceParamsHandler02(AddressOf InitialPerformanceParamsProcess02))
            Else
                InitialPerformanceParamsProcess02()
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                    System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lists every fundamental ParamGroup and selects the first one. If the collection is empty,
    ''' setting SelectedIndex to 0 throws, the error is reported, and the combo stays empty.
    ''' </summary>
    Private Sub InitialFundamentalParamsProcess01()
        Dim oparam As ParamGroup

        Try
            Me.cmbFundamentalValue01.Items.Clear()

            ' The groups appear in the order the fundamentals collection enumerates its values.
            For Each oparam In mdlMain.oParams.fundamentals.Values
                Me.cmbFundamentalValue01.Items.Add(oparam)
            Next
            Me.cmbFundamentalValue01.SelectedIndex = 0

        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                    System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the fundamental fill, using oParams.performances.
    ''' </summary>
    Private Sub InitialPerformanceParamsProcess01()
        Dim oparam As ParamGroup

        Try
            Me.cmbPerformanceValue01.Items.Clear()

            For Each oparam In mdlMain.oParams.performances.Values
                Me.cmbPerformanceValue01.Items.Add(oparam)
            Next

            Me.cmbPerformanceValue01.SelectedIndex = 0
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                      System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lists the Param entries of the group selected in cmbPerformanceValue01. For example, a
    ''' selected group holding three params gives three items, and the first is selected.
    ''' </summary>
    Private Sub InitialPerformanceParamsProcess02()
        Dim oparam01 As ParamGroup = Nothing
        Dim oparam02 As Param

        Try
            Me.cmbPerformanceValue02.Items.Clear()

            oparam01 = Me.cmbPerformanceValue01.SelectedItem
            ' With no first-level selection the combo stays empty. Setting SelectedIndex to 0
            ' below then throws, and the Catch reports it.
            If oparam01 IsNot Nothing Then
                For Each oparam02 In oparam01.params.Values
                    Me.cmbPerformanceValue02.Items.Add(oparam02)
                Next
            End If

            Me.cmbPerformanceValue02.SelectedIndex = 0

        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                   System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the performance 02 fill for fundamentals and depends on cmbFundamentalValue01 having
    ''' a selection.
    ''' </summary>
    Private Sub InitialFundamentalParamsProcess02()
        Dim oparam01 As ParamGroup = Nothing
        Dim oparam02 As Param

        Try
            Me.cmbFundamentalValue02.Items.Clear()

            ' SelectedItem is assigned straight to a ParamGroup variable, so the first-level combo
            ' must contain only ParamGroup objects.
            oparam01 = Me.cmbFundamentalValue01.SelectedItem
            If oparam01 IsNot Nothing Then
                For Each oparam02 In oparam01.params.Values
                    Me.cmbFundamentalValue02.Items.Add(oparam02)
                Next
            End If

            Me.cmbFundamentalValue02.SelectedIndex = 0

        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                   System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the first-level valuation combo on the UI thread. Run it before
    ''' InitialValuationParams02.
    ''' </summary>
    Private Sub InitialValuationParams01()
        Try
            If Me.InvokeRequired Then
                Invoke(New InitialValuationParamsHandler01(AddressOf InitialValuationParamsProcess01))
            Else
                InitialValuationParamsProcess01()
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                    System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the second-level valuation combo from the current cmbValuationValue01 selection.
    ''' </summary>
    Private Sub InitialValuationParams02()
        Try
            If Me.InvokeRequired Then
                Invoke(New InitialValuationParamsHandler02(AddressOf InitialValuationParamsProcess02))
            Else
                InitialValuationParamsProcess02()
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                    System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lists every valuation ParamGroup from oParams.valuations and selects the first. An empty
    ''' collection leads to a reported error and an empty combo.
    ''' </summary>
    Private Sub InitialValuationParamsProcess01()
        Dim oparam As ParamGroup

        Try
            Me.cmbValuationValue01.Items.Clear()

            For Each oparam In mdlMain.oParams.valuations.Values
                Me.cmbValuationValue01.Items.Add(oparam)
            Next

            Me.cmbValuationValue01.SelectedIndex = 0
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                      System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try

    End Sub


    ''' <summary>
    ''' Rebuilds the valuation parameter list from the selected valuation group. A new first-level
    ''' choice needs this called again to refresh the second combo.
    ''' </summary>
    Private Sub InitialValuationParamsProcess02()
        Dim oparam01 As ParamGroup = Nothing
        Dim oparam02 As Param

        Try
            Me.cmbValuationValue02.Items.Clear()

            oparam01 = Me.cmbValuationValue01.SelectedItem
            If oparam01 IsNot Nothing Then
                For Each oparam02 In oparam01.params.Values
                    Me.cmbValuationValue02.Items.Add(oparam02)
                Next
            End If

            Me.cmbValuationValue02.SelectedIndex = 0

        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                   System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Routes the first-level charge-fee fill onto the UI thread, following the same pattern as the
    ''' other parameter wrappers.
    ''' </summary>
    Private Sub InitialChargeFeeParams01()
        Try
            If Me.InvokeRequired Then
                Invoke(New InitialChargeFeeParamsHandler01(AddressOf InitialChargeFeeParamsProcess01))
            Else
                InitialChargeFeeParamsProcess01()
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                    System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Routes the second-level charge-fee fill onto the UI thread. By the same pairing, call it
    ''' after InitialChargeFeeParams01.
    ''' </summary>
    Private Sub InitialChargeFeeParams02()
        Try
            If Me.InvokeRequired Then
                Invoke(New InitialChargeFeeParamsHandler02(AddressOf InitialChargeFeeParamsProcess02))
            Else
                InitialChargeFeeParamsProcess02()
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & _
                    System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

End Class
