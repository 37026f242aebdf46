' Keeps three numeric filter thresholds (buy value, sell value and sell volume) in step with their
' text boxes: each edit is saved to oTicker and to the controller parameter store, then the box is
' redisplayed with thousands grouping. All three handlers share the bLoadFilterCondition flag,
' which makes them return at once while it is set, whether during their own reformatting or
' whenever other code sets it. The delegate types at the end give signatures for callbacks that
' set a control's checked, enabled or text state.
Imports TorneRel.Windows.Forms
Imports TorneRel.Windows.Forms.PriceSetMultiPage
Imports TorneRel.Windows.Forms.PercentNetProfitMarginAnalysis
Imports TorneRel.Windows.Forms.PriceFundMultiPage
Imports TorneRel.Libraries.WebService

Imports prjPriceHL
Imports prjIndustryIndex
Imports AccumulateNvdrRanking
Partial Public Class frmTickerProperties
    Inherits MasterForm

    ''' <summary>
    ''' Saves the buy-value filter to oTicker.FilterBuyValNumber and to parameter
    ''' FILTER_BUY_VAL_NUMBER, then rewrites the box in grouped form.
    ''' </summary>
    Private Sub txtFilterBuyVal_TextChanged(sender As Object, e As EventArgs) Handles txtFilterBuyVal.TextChanged
        If bLoadFilterCondition Then Exit Sub
        Dim aval As String
        Try
            aval = DirectCast(sender, TextBox).Text.Trim
            If aval Is Nothing Then aval = ""
            aval = aval.Trim
            ' Both stores are cleared first, so empty or non-numeric text leaves them empty rather
            ' than holding the previous number.
            oTicker.FilterBuyValNumber = ""
            ModuleController.Controller.SetParameter("FILTER_BUY_VAL_NUMBER", "")
            If aval <> "" Then
                If IsNumeric(aval) Then
                    ' The stored value keeps full precision while only the display is rounded,
                    ' e.g. typing 1234.6 stores "1234.6" and shows "1,235".
                    oTicker.FilterBuyValNumber = CStr(CDec(aval))
                    ModuleController.Controller.SetParameter("FILTER_BUY_VAL_NUMBER", oTicker.FilterBuyValNumber)
                    aval = CDec(aval).ToString("#,##0")

                    ' Assigning Text raises TextChanged again. The flag makes the nested call return
                    ' at once, so the stored value keeps its fraction.
                    bLoadFilterCondition = True
                    DirectCast(sender, TextBox).Text = aval
                    bLoadFilterCondition = False
                    ' The text is rewritten, so the caret is moved to the end; a value one past
                    ' the length still lands at the end.
                    DirectCast(sender, TextBox).SelectionStart = aval.Length + 1
                    DirectCast(sender, TextBox).Focus()
                End If

            End If

        Catch ex As Exception
            ' Any failure is logged with the declaring type, method signature, message and line
            ' number, and the previous box text stays as typed.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Same steps as the buy-value handler, but for oTicker.FilterSellValNumber and parameter
    ''' FILTER_SELL_VAL_NUMBER.
    ''' </summary>
    Private Sub txtFilterSellVal_TextChanged(sender As Object, e As EventArgs) Handles txtFilterSellVal.TextChanged
        If bLoadFilterCondition Then Exit Sub
        Dim aval As String
        Try
            aval = DirectCast(sender, TextBox).Text.Trim
            If aval Is Nothing Then aval = ""
            aval = aval.Trim
            oTicker.FilterSellValNumber = ""
            ModuleController.Controller.SetParameter("FILTER_SELL_VAL_NUMBER", "")
            If aval <> "" Then
                If IsNumeric(aval) Then
                    oTicker.FilterSellValNumber = CStr(CDec(aval))
                    ModuleController.Controller.SetParameter("FILTER_SELL_VAL_NUMBER", oTicker.FilterSellValNumber)
                    aval = CDec(aval).ToString("#,##0")

                    ' Prevents the reassignment of Text below from re-entering this handler and
                    ' re-storing the rounded display value.
                    bLoadFilterCondition = True
                    DirectCast(sender, TextBox).Text = aval
                    bLoadFilterCondition = False
                    DirectCast(sender, TextBox).SelectionStart = aval.Length + 1
                    DirectCast(sender, TextBox).Focus()
                End If

            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as the buy-value handler, but for oTicker.FilterSellVolNumber and parameter
    ''' FILTER_SELL_VOL_NUMBER.
    ''' </summary>
    Private Sub txtFilterSellVol_TextChanged(sender As Object, e As EventArgs) Handles txtFilterSellVol.TextChanged
        If bLoadFilterCondition Then Exit Sub
        Dim aval As String
        Try
            aval = DirectCast(sender, TextBox).Text.Trim
            If aval Is Nothing Then aval = ""
            aval = aval.Trim
            oTicker.FilterSellVolNumber = ""
            ModuleController.Controller.SetParameter("FILTER_SELL_VOL_NUMBER", "")
            If aval <> "" Then
                If IsNumeric(aval) Then
                    oTicker.FilterSellVolNumber = CStr(CDec(aval))
                    ModuleController.Controller.SetParameter("FILTER_SELL_VOL_NUMBER", oTicker.FilterSellVolNumber)
                    aval = CDec(aval).ToString("#,##0")

                    bLoadFilterCondition = True
                    DirectCast(sender, TextBox).Text = aval
                    bLoadFilterCondition = False
                    DirectCast(sender, TextBox).SelectionStart = aval.Length + 1
                    DirectCast(sender, TextBox).Focus()
                End If

            End If


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Callback signature taking a check box and the Boolean value to apply to it.
    ''' </summary>
    Private Delegate Sub SetCheckboxCheckedHandler(ByVal oitem As CheckBox, ByVal bRet As Boolean)

    ''' <summary>
    ''' These take the target as Object, so one signature serves any control type.
    ''' </summary>
    Private Delegate Sub SetControlEnabledHandler(ByVal oitem As Object, ByVal bRet As Boolean)
    Private Delegate Sub SetControlTextHandler(ByVal oitem As Object, ByVal strRet As String)
    Private Delegate Sub SetExcludeDWHandler()


    ''' <summary>
    ''' Public parameterless callback signatures, unlike the private setters above.
    ''' </summary>
    Public Delegate Sub ThreadLoadHandler()
    Public Delegate Sub ThreadAddSymbolHandler()


End Class
