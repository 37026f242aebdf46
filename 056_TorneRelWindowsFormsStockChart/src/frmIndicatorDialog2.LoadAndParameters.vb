' Drives the indicator dialog: on load it wires the parameter, list, source and line-size
' controls, gathers the numbered controls into position-indexed lists, and builds one tab per
' chart panel after a first tab that lists every indicator. Choosing an indicator in ListBox1
' makes it the chart's selected indicator and loads its Technical properties into objProp, which
' the parameter, color and add handlers then edit. FormStatus decides whether an edit reaches the
' chart at once (Update) or stays in objProp until OnClickAdd creates the indicator (AddNew).
' ListBox1 rows and oListTempIndy are kept parallel, so a row index maps back to the chart's own
' indicator index.
Imports System.Collections.Generic
Imports AxSTOCKCHARTXLib
Imports TorneRel.Libraries.TechnicalAnalysis
Imports Technical = TorneRel.Libraries.TechnicalAnalysis.Technical
Imports TorneRel.Serialization
Imports System.Drawing

Partial Public Class frmIndicatorDialog2
    Inherits MasterForm

    ''' <summary>
    ''' Combo positions are one lower than MATypes values, so a value of 1 selects the first entry;
    ''' the label and combo are made visible as well.
    ''' </summary>
    Private Sub ShowMAType(ByVal MAType As Technical.MATypes)
        If cmbMAType.SelectedIndex <> MAType - 1 Then
            cmbMAType.SelectedIndex = MAType - 1
        End If
        If Not lblMaType.Visible Then lblMaType.Visible = True
        If Not cmbMAType.Visible Then cmbMAType.Visible = True
    End Sub
    ''' <summary>
    ''' Same as ShowMAType but for the second moving-average combo and its label.
    ''' </summary>
    Private Sub ShowMAType2(ByVal MAType As Technical.MATypes)
        If cmbMAType2.SelectedIndex <> MAType - 1 Then
            cmbMAType2.SelectedIndex = MAType - 1
        End If
        If Not lblMaType2.Visible Then lblMaType2.Visible = True
        If Not cmbMAType2.Visible Then cmbMAType2.Visible = True
    End Sub
    ''' <summary>
    ''' Selects in cmbSource (index 1) or cmbSource2 (index 2) the Serie whose Name matches
    ''' SourceName regardless of letter case, then shows that combo and its label.
    ''' </summary>
    Private Sub ShowSourceByName(ByVal SourceIndex As Integer, ByVal SourceName As String)
        Try
            Dim i As Integer
            Dim cmbSelectedSource As ComboBox
            i = 0
            cmbSelectedSource = Nothing
            Dim currLabelSource As Label = Nothing
            ' Only 1 and 2 are handled; any other index leaves the combo Nothing and the Catch
            ' ends the method with nothing shown.
            If SourceIndex = 1 Then
                cmbSelectedSource = cmbSource
                currLabelSource = lblSource
            ElseIf SourceIndex = 2 Then
                cmbSelectedSource = cmbSource2
                currLabelSource = lblSource2
            End If
            ' Cleared first so that a name with no match leaves the combo empty instead of keeping
            ' an earlier selection.
            cmbSelectedSource.SelectedIndex = -1
            For Each objSerie As Serie In cmbSelectedSource.Items
                If UCase(objSerie.Name) = UCase(SourceName) Then
                    cmbSelectedSource.SelectedIndex = i
                    Exit For
                End If
                ' i tracks the position of objSerie because For Each gives no index; example: a
                ' match on the third item sets SelectedIndex to 2.
                i += 1
            Next
            If Not cmbSelectedSource.Visible Then
                cmbSelectedSource.Visible = True
            End If
            If Not currLabelSource.Visible Then
                currLabelSource.Visible = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub HideAllControl()
        ' for empty chart
    End Sub

    Private Sub frmIndicatorDialog_Leave(sender As Object, e As EventArgs) Handles Me.Leave

    End Sub

    Private Sub frmIndicatorDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.userResizable = False
        ' -1 means no indicator chosen yet, so RefreshIndicatorList below does not overwrite the
        ' chart's own selection.
        SelectedIndicatorIndex = -1
        LoadMovingAverageType()

        ' The six parameter boxes share one handler per event; each handler finds which box raised
        ' it by its position in txtParams.
        AddHandler txtParam1.Click, AddressOf OnClickTextParam
        AddHandler txtParam2.Click, AddressOf OnClickTextParam
        AddHandler txtParam3.Click, AddressOf OnClickTextParam
        AddHandler txtParam4.Click, AddressOf OnClickTextParam
        AddHandler txtParam5.Click, AddressOf OnClickTextParam
        AddHandler txtParam6.Click, AddressOf OnClickTextParam

        AddHandler txtParam1.TextChanged, AddressOf OnTextChangedParam
        AddHandler txtParam2.TextChanged, AddressOf OnTextChangedParam
        AddHandler txtParam3.TextChanged, AddressOf OnTextChangedParam
        AddHandler txtParam4.TextChanged, AddressOf OnTextChangedParam
        AddHandler txtParam5.TextChanged, AddressOf OnTextChangedParam
        AddHandler txtParam6.TextChanged, AddressOf OnTextChangedParam

        AddHandler txtParam1.KeyDown, AddressOf OnTextKeyDownParam
        AddHandler txtParam2.KeyDown, AddressOf OnTextKeyDownParam
        AddHandler txtParam3.KeyDown, AddressOf OnTextKeyDownParam
        AddHandler txtParam4.KeyDown, AddressOf OnTextKeyDownParam
        AddHandler txtParam5.KeyDown, AddressOf OnTextKeyDownParam
        AddHandler txtParam6.KeyDown, AddressOf OnTextKeyDownParam

        ' Both add buttons share OnClickAdd, which tells them apart by sender to set
        ' CreateOnActivePanel.
        AddHandler btnAdd.Click, AddressOf OnClickAdd
        AddHandler btnAddNew.Click, AddressOf OnClickAdd
        AddHandler btnRemove.Click, AddressOf OnClickRemove

        ' ListBox1 reacts to both Click and SelectedIndexChanged, so a click on the row already
        ' selected still reloads its properties.
        AddHandler ListBox1.Click, AddressOf OnChangeListBox
        AddHandler ListBox1.SelectedIndexChanged, AddressOf OnChangeListBox
        AddHandler cmbSource.SelectedIndexChanged, AddressOf SelectSourceChanged
        AddHandler cmbSource.TextChanged, AddressOf SelectSourceChanged
        AddHandler cmbSource2.SelectedIndexChanged, AddressOf SelectSourceChanged
        AddHandler cmbSource2.TextChanged, AddressOf SelectSourceChanged
        AddHandler cmbLineSize1.SelectedIndexChanged, AddressOf SelectLineSizeChanged
        AddHandler cmbLineSize2.SelectedIndexChanged, AddressOf SelectLineSizeChanged
        AddHandler cmbLineSize3.SelectedIndexChanged, AddressOf SelectLineSizeChanged
        AddHandler cmbLineSize4.SelectedIndexChanged, AddressOf SelectLineSizeChanged
        AddHandler cmbLineSize5.SelectedIndexChanged, AddressOf SelectLineSizeChanged
        AddHandler cmbLineSize6.SelectedIndexChanged, AddressOf SelectLineSizeChanged
        AddHandler cmbLineSize7.SelectedIndexChanged, AddressOf SelectLineSizeChanged
        AddHandler cmbDecimal.SelectedIndexChanged, AddressOf SelectDecimalChanged


        ' Order matters: a control's position in these lists is the index into objProp.Parameters
        ' (text boxes, labels, + and - buttons) or objProp.LineSeries (color buttons), so
        ' txtParam1 goes with Parameters(0).
        txtParams.Add(txtParam1)
        txtParams.Add(txtParam2)
        txtParams.Add(txtParam3)
        txtParams.Add(txtParam4)
        txtParams.Add(txtParam5)
        txtParams.Add(txtParam6)

        lblParams.Add(lblParam1)
        lblParams.Add(lblParam2)
        lblParams.Add(lblParam3)
        lblParams.Add(lblParam4)
        lblParams.Add(lblParam5)
        lblParams.Add(lblParam6)

        btnIncParams.Add(btnInc1)
        btnIncParams.Add(btnInc2)
        btnIncParams.Add(btnInc3)
        btnIncParams.Add(btnInc4)
        btnIncParams.Add(btnInc5)
        btnIncParams.Add(btnInc6)

        btnDecParams.Add(btnDec1)
        btnDecParams.Add(btnDec2)
        btnDecParams.Add(btnDec3)
        btnDecParams.Add(btnDec4)
        btnDecParams.Add(btnDec5)
        btnDecParams.Add(btnDec6)

        ' Seven color buttons against six parameter rows, matching ShowColor1 to ShowColor7.
        btnColorParams.Add(btnColor1)
        btnColorParams.Add(btnColor2)
        btnColorParams.Add(btnColor3)
        btnColorParams.Add(btnColor4)
        btnColorParams.Add(btnColor5)
        btnColorParams.Add(btnColor6)
        btnColorParams.Add(btnColor7)

        ' Runs before any panel tab exists, so the list is built for the first tab, which shows
        ' indicators of every panel.
        RefreshIndicatorList()

        Try
            Dim oTab As TabPage
            ' Tab k+1 stands for panel k; example: with three panels, tabs "Panel 0" to "Panel 2"
            ' land at tab indexes 1 to 3 after the first tab.
            For i As Integer = 0 To MainChart.ActiveChart.Panels.Count - 1
                oTab = New TabPage
                oTab.Name = i
                oTab.Text = "Panel " & i
                TabControl1.TabPages.Add(oTab)
            Next
            ' For active panel 0 the dialog stays on the first tab listing all indicators;
            ' otherwise it opens on that panel's tab.
            If MainChart.ActiveChart.ActivePanelIndex <> 0 Then
                TabControl1.SelectedIndex = MainChart.ActiveChart.ActivePanelIndex + 1
            End If
        Catch ex As Exception

        End Try
        b_load = True
    End Sub

    ''' <summary>
    ''' Loads the indicator picked in the list into the form and switches the form to editing mode.
    ''' </summary>
    Private Sub OnChangeListBox(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim iListBox As ListBox = CType(sender, ListBox)
            If iListBox.SelectedIndex <> -1 Then
                ' While FormStatus is Ready, parameter text set during ShowProperties skips the
                ' chart refresh in OnTextChangedParam, which acts only in Update; Update is set
                ' once loading ends.
                FormStatus = PropertiesState.Ready
                ' The list may be filtered to one panel, so the row index is turned into the
                ' chart's indicator index through oListTempIndy; example: row 0 on a panel tab may
                ' be chart indicator 3.
                MainChart.ActiveChart.SelectedIndicatorIndex = MainChart.ActiveChart.Indicators.IndexOf(oListTempIndy(iListBox.SelectedIndex))
                SelectedIndicatorIndex = MainChart.ActiveChart.SelectedIndicatorIndex
                objProp = CType(MainChart.ActiveChart.Indicators(MainChart.ActiveChart.SelectedIndicatorIndex).ObjProperty, Technical)
                LoadSourceType()
                ShowProperties()
                ' An existing indicator is edited in place, so adding is turned off and removing
                ' on.
                btnAdd.Enabled = False
                btnAddNew.Enabled = False
                btnRemove.Enabled = True
                FormStatus = PropertiesState.Update
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Selects the whole text when a parameter box is clicked so typing replaces the old value.
    ''' </summary>
    Private Sub OnClickTextParam(ByVal sender As Object, ByVal e As EventArgs)
        Dim txtParam As TextBox = CType(sender, TextBox)
        If txtParam.Text.Length > 0 Then
            txtParam.SelectionStart = 0
            txtParam.SelectionLength = txtParam.Text.Length + 1
        End If
    End Sub

    ''' <summary>
    ''' Removes the selected row's indicator from the chart, rebuilds the list and selects a
    ''' neighbouring row.
    ''' </summary>
    Private Sub OnClickRemove(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim ListBox As ListBox = ListBox1
            ' Captured before removal, since the list is rebuilt afterwards.
            Dim iSelectOne As Integer = ListBox.SelectedIndex

            If ListBox.SelectedIndex <> -1 Then
                MainChart.ActiveChart.SelectedIndicatorIndex = MainChart.ActiveChart.Indicators.IndexOf(oListTempIndy(ListBox.SelectedIndex))
                SelectedIndicatorIndex = MainChart.ActiveChart.SelectedIndicatorIndex
                MainChart.RemoveIndicator(SelectedIndicatorIndex)
                ListBox.Items.RemoveAt(ListBox.SelectedIndex)
                MainChart.RecycleIndicator()
                ' Reset so RefreshIndicatorList does not write the removed indicator's index back
                ' into the chart's selection.
                SelectedIndicatorIndex = -1
                RefreshIndicatorList()
            End If

            ' Selects the row above the removed one, or the new first row when the first was
            ' removed; example: removing row 2 selects row 1, removing row 0 selects row 0.
            ' Setting SelectedIndex raises OnChangeListBox, which loads that indicator.
            If ListBox.Items.Count > 0 Then
                iSelectOne = iSelectOne - 1
                If iSelectOne >= 0 Then
                    ListBox.SelectedIndex = iSelectOne
                Else
                    ListBox.SelectedIndex = 0
                End If
            Else
                HideAllControl()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Creates a chart indicator from objProp; acts only when FormStatus is AddNew, so clicks while
    ''' editing an existing indicator do nothing beyond recording Symbol and Submitted.
    ''' </summary>
    Private Sub OnClickAdd(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Symbol = objProp.Symbol
            Submitted = True
            If FormStatus = PropertiesState.AddNew Then

                ' Tab index minus one is the panel index; the first tab, which shows all panels,
                ' maps to panel 0.
                If TabControl1.SelectedIndex <> 0 Then
                    MainChart.ActiveChart.ActivePanelIndex = TabControl1.SelectedIndex - 1
                Else
                    MainChart.ActiveChart.ActivePanelIndex = 0
                End If
                Try
                    ' btnAdd asks for creation on the active panel and btnAddNew does not; what
                    ' the chart does with the flag is decided in CreateIndicator.
                    If sender Is btnAdd Then
                        objProp.CreateOnActivePanel = True
                    Else
                        objProp.CreateOnActivePanel = False
                    End If
                Catch ex As Exception

                End Try
                ' CreateIndicator logs its own errors and then adds nothing, so the last indicator
                ' below would be an older one; that failure is told here instead.
                Dim nIndicators As Integer = MainChart.ActiveChart.Indicators.Count
                MainChart.CreateIndicator(objProp, Nothing)
                If MainChart.ActiveChart.Indicators.Count = nIndicators Then
                    Submitted = False
                    MessageBox.Show("The indicator could not be created.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                ' Adds tabs for any panels the new indicator brought; example: with the first tab
                ' plus "Panel 0" and "Panel 1" (3 tabs) and now 3 panels, 2 < 3 and the loop adds
                ' "Panel 2".
                If TabControl1.TabPages.Count - 1 < MainChart.ActiveChart.Panels.Count Then
                    For i As Integer = TabControl1.TabPages.Count - 1 To MainChart.ActiveChart.Panels.Count - 1
                        Dim oTab As TabPage = New TabPage
                        oTab.Name = i
                        oTab.Text = "Panel " & i
                        TabControl1.TabPages.Add(oTab)
                    Next
                End If
                ' Jumps to the tab of the panel holding the new indicator's first series, unless
                ' the first tab is showing, which already lists every panel.
                If MainChart.ActiveChart.Indicators(MainChart.ActiveChart.Indicators.Count - 1).Series(0).Panel.Index + 1 <> TabControl1.SelectedIndex Then
                    If TabControl1.SelectedIndex <> 0 Then
                        TabControl1.SelectedIndex = MainChart.ActiveChart.Indicators(MainChart.ActiveChart.Indicators.Count - 1).Series(0).Panel.Index + 1
                    End If
                End If
                ' change activeindicatorgroup
                MainChart.ActiveChart.SelectedIndicatorIndex = MainChart.ActiveChart.Indicators.Count - 1
                ' The new indicator is last in the chart's list, so Count - 1 selects it in both
                ' the chart and the form before the list is rebuilt.
                SelectedIndicatorIndex = MainChart.ActiveChart.Indicators.Count - 1
                RefreshIndicatorList()
                LoadSourceType()
                ShowProperties()
                ' Disables whichever add button was clicked, so a second click on it cannot create
                ' the same objProp again.
                sender.Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OnClickClose(ByVal sender As Object, ByVal e As EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Steps the parameter whose + or - button was clicked by its StepIncDec and writes the result
    ''' to the text box, whose TextChanged handler then validates it and updates objProp.
    ''' </summary>
    Private Sub OnClickIncDec(ByVal sender As Object, ByVal e As EventArgs)
        Dim iSelectBtn As Button
        Dim i As Int16 = -1
        Dim iStep As Single
        Dim iNewValue As Single = 0
        Dim MinX As Single = 0
        Dim iMaxX As Single = 0
        Dim brsParams As List(Of Button) = Nothing

        ' The button caption picks the list to search; the button's position in that list is the
        ' parameter index.
        If CType(sender, Button).Text = "+" Then
            brsParams = btnIncParams
        Else
            brsParams = btnDecParams
        End If

        For Each iSelectBtn In brsParams

            i = i + 1
            If iSelectBtn Is sender Then
                ' An empty box counts as 0 so the step starts from zero.
                If txtParams(i).Text = "" Then
                    txtParams(i).Text = 0
                End If
                If Not IsNumeric(txtParams(i).Text) Then
                    MessageBox.Show("Invalid parameter value.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    txtParams(i).Focus()
                    Exit Sub
                End If

                Dim iCurrentValue As Decimal
                iCurrentValue = CDec(txtParams(i).Text)

                iStep = objProp.Parameters(i).StepIncDec

                If iSelectBtn.Text = "+" Then
                    ' Example: value 14 with step 1 gives 15 for "+" and 13 for "-"; the result is
                    ' held as Single.
                    iNewValue = Decimal.Add(iCurrentValue, iStep)
                Else
                    iNewValue = Decimal.Subtract(iCurrentValue, iStep)
                End If

                MinX = objProp.Parameters(i).Min
                iMaxX = objProp.Parameters(i).Max

                ' A value outside Min..Max is still written, but with a range message;
                ' OnTextChangedParam then leaves objProp unchanged for it.
                If iNewValue >= MinX AndAlso iNewValue <= iMaxX Then
                    txtParams(i).Text = iNewValue.ToString
                    lblParamDetail.Text = ""
                Else
                    txtParams(i).Text = iNewValue
                    lblParamDetail.Text = String.Format("Value is out of range ({0}-{1}).", objProp.Parameters(i).Min, objProp.Parameters(i).Max)
                End If

                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Opens the color picker for the clicked color button, whose list position is the line series
    ''' index, and applies a changed color to that series.
    ''' </summary>
    Private Sub OnClickColor(ByVal Sender As Object, ByVal e As EventArgs)
        Dim idColor As Button
        Dim i As Int16 = -1
        For Each idColor In btnColorParams
            i += 1
            If idColor Is Sender Then
                idColor.Enabled = False
                ' Starting from the button's color means a cancelled dialog returns that same
                ' color, so nothing changes when the button already shows the series color.
                ColorDialog1.Color = idColor.BackColor
                ColorDialog1.ShowDialog()
                ' Buttons beyond the indicator's line series count are ignored.
                If i <= objProp.LineSeries.Count - 1 AndAlso ColorDialog1.Color <> objProp.LineSeries(i).LineColor Then
                    idColor.BackColor = ColorDialog1.Color
                    objProp.LineSeries(i).LineColor = idColor.BackColor
                    objProp.PropertyChanged = True

                    ' In Update mode the existing chart indicator is redrawn at once; in AddNew
                    ' the color waits in objProp for OnClickAdd.
                    If FormStatus = PropertiesState.Update Then
                        RefreshIndicatorList()
                        MainChart.RefreshActiveIndicator(True)
                    End If
                End If
                idColor.Enabled = True
                Exit For
            End If
        Next
    End Sub

    Private Sub OnTextKeyDownParam(ByVal sender As Object, ByVal e As KeyEventArgs)
        e.SuppressKeyPress = False
    End Sub

    ''' <summary>
    ''' Enables - only above Min and + only below Max; example: with Min 1 and Max 100, text "1"
    ''' disables - and keeps + enabled, "100" the reverse. Empty text counts as 0.
    ''' </summary>
    Private Sub UpdateIncDecButtonStatus(ByVal index As Integer, ByVal text As String)
        Dim x As Decimal
        If text = "" Then
            x = 0
        Else
            x = CDec(text)
        End If

        btnDecParams(index).Enabled = x > Decimal.Parse(objProp.Parameters(index).Min)
        btnIncParams(index).Enabled = x < Decimal.Parse(objProp.Parameters(index).Max)
    End Sub

    ''' <summary>
    ''' Validates the edited parameter box against its Min and Max and, when in range and different,
    ''' stores it in objProp.Parameters at the box's position.
    ''' </summary>
    Private Sub OnTextChangedParam(ByVal sender As Object, ByVal e As EventArgs)

        Dim t As TextBox
        Dim i As Int16 = -1

        For Each t In txtParams
            i = i + 1
            If t Is sender Then
                ' Only boxes that have a matching parameter are checked in this branch.
                If t.Text.Length > 0 AndAlso i <= objProp.Parameters.Count - 1 Then
                    If IsNumeric(t.Text) Then
                        If Decimal.Parse(t.Text) < Decimal.Parse(objProp.Parameters(i).Min) OrElse Decimal.Parse(t.Text) > Decimal.Parse(objProp.Parameters(i).Max) Then
                            lblParamDetail.Text = String.Format("Value is out of range ({0}-{1}).", objProp.Parameters(i).Min, objProp.Parameters(i).Max)
                        Else
                            lblParamDetail.Text = ""
                            ' Compared as Single so retyping the same value, or filling the box
                            ' from the stored value, does not mark the indicator changed.
                            If objProp.Parameters(i).Value <> CSng(t.Text) Then
                                objProp.Parameters(i).Value = CSng(t.Text)
                                objProp.PropertyChanged = True

                                ' Only an existing indicator is refreshed live; the list row is
                                ' rewritten with the indicator's Name so it follows the new
                                ' parameter.
                                If FormStatus = PropertiesState.Update Then
                                    MainChart.RefreshActiveIndicator(True)
                                    If ListBox1.SelectedIndex >= 0 Then
                                        ListBox1.Items(ListBox1.SelectedIndex) = MainChart.ActiveChart.Indicators(MainChart.ActiveChart.SelectedIndicatorIndex).Name
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else
                    ' Empty text is reported as out of range.
                    If t.Text = "" OrElse Val(t.Text) < objProp.Parameters(i).Min OrElse Val(t.Text) > objProp.Parameters(i).Max Then
                        lblParamDetail.Text = String.Format("Value is out of range ({0}-{1}).", objProp.Parameters(i).Min, objProp.Parameters(i).Max)
                    Else
                        lblParamDetail.Text = ""
                    End If
                End If

                ' Button states follow only numeric text, so for other text they keep their last
                ' state.
                If IsNumeric(t.Text) Then
                    UpdateIncDecButtonStatus(i, t.Text)
                End If
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Shows the first parameter row with its caption and value; ShowParameter2 to ShowParameter6
    ''' do the same for their rows. Setting the text raises OnTextChangedParam for that box.
    ''' </summary>
    Private Sub ShowParameter1(ByVal caption As String, ByVal value As Single)
        lblParam1.Text = caption
        txtParam1.Text = value
        lblParam1.Visible = True : txtParam1.Visible = True : btnDec1.Visible = True : btnInc1.Visible = True
    End Sub

    Private Sub ShowParameter2(ByVal caption As String, ByVal value As Single)
        lblParam2.Text = caption
        txtParam2.Text = value
        lblParam2.Visible = True : txtParam2.Visible = True : btnDec2.Visible = True : btnInc2.Visible = True
    End Sub

    Private Sub ShowParameter3(ByVal caption As String, ByVal value As Single)
        lblParam3.Text = caption
        txtParam3.Text = value
        lblParam3.Visible = True : txtParam3.Visible = True : btnDec3.Visible = True : btnInc3.Visible = True
    End Sub

    Private Sub ShowParameter4(ByVal caption As String, ByVal value As Single)
        lblParam4.Text = caption
        txtParam4.Text = value
        lblParam4.Visible = True : txtParam4.Visible = True : btnDec4.Visible = True : btnInc4.Visible = True
    End Sub

    Private Sub ShowParameter5(ByVal caption As String, ByVal value As Single)
        lblParam5.Text = caption
        txtParam5.Text = value
        lblParam5.Visible = True : txtParam5.Visible = True : btnDec5.Visible = True : btnInc5.Visible = True
    End Sub

    Private Sub ShowParameter6(ByVal caption As String, ByVal value As Single)
        lblParam6.Text = caption
        txtParam6.Text = value
        lblParam6.Visible = True : txtParam6.Visible = True : btnDec6.Visible = True : btnInc6.Visible = True
    End Sub

    ''' <summary>
    ''' Shows the first color button with its caption and color; ShowColor2 to ShowColor7 do the
    ''' same for theirs.
    ''' </summary>
    Private Sub ShowColor1(ByVal Caption As String, ByVal value As Color)
        btnColor1.Text = Caption
        btnColor1.BackColor = value
        btnColor1.Visible = True
    End Sub

    Private Sub ShowColor2(ByVal Caption As String, ByVal value As Color)
        btnColor2.Text = Caption
        btnColor2.BackColor = value
        btnColor2.Visible = True
    End Sub

    Private Sub ShowColor3(ByVal Caption As String, ByVal value As Color)
        btnColor3.Text = Caption
        btnColor3.BackColor = value
        btnColor3.Visible = True
    End Sub

    Private Sub ShowColor4(ByVal Caption As String, ByVal value As Color)
        btnColor4.Text = Caption
        btnColor4.BackColor = value
        btnColor4.Visible = True
    End Sub

    Private Sub ShowColor5(ByVal Caption As String, ByVal value As Color)
        btnColor5.Text = Caption
        btnColor5.BackColor = value
        btnColor5.Visible = True
    End Sub

    Private Sub ShowColor6(ByVal Caption As String, ByVal value As Color)
        btnColor6.Text = Caption
        btnColor6.BackColor = value
        btnColor6.Visible = True
    End Sub

    Private Sub ShowColor7(ByVal Caption As String, ByVal value As Color)
        btnColor7.Text = Caption
        btnColor7.BackColor = value
        btnColor7.Visible = True
    End Sub

    ''' <summary>
    ''' Rebuilds ListBox1 and oListTempIndy in step, places the list on the selected tab and
    ''' restores the selection.
    ''' </summary>
    Public Sub RefreshIndicatorList()
        Dim i As Integer
        Try
            ListBox1.BeginUpdate()
            ListBox1.Items.Clear()
            oListTempIndy.Clear()
            For i = 0 To MainChart.ActiveChart.Indicators.Count - 1
                ' The first tab lists every indicator; tab k+1 lists only those whose first series
                ' is on panel k.
                If TabControl1.SelectedIndex = 0 OrElse MainChart.ActiveChart.Indicators(i).Series(0).Panel.Index + 1 = TabControl1.SelectedIndex Then
                    ' Each indicator's Name is reset from its Technical properties' ToString so
                    ' the row text matches the current settings.
                    MainChart.ActiveChart.Indicators(i).Name = MainChart.ActiveChart.Indicators(i).ObjProperty.ToString()
                    ListBox1.Items.Add(MainChart.ActiveChart.Indicators(i).Name)
                    oListTempIndy.Add(MainChart.ActiveChart.Indicators(i))
                End If
            Next

            ListBox1.EndUpdate()
            ' One ListBox1 is shared by all tabs and moved into the selected one each time.
            ListBox1.Parent.Controls.Remove(ListBox1)
            TabControl1.SelectedTab.Controls.Add(ListBox1)

            If MainChart.ActiveChart.SelectedIndicatorIndex >= 0 Then
                ' The form's own choice, when set, overrides the chart's selection; an indicator
                ' not on this tab gives IndexOf -1 and leaves no row selected. Changing the row
                ' raises OnChangeListBox.
                If SelectedIndicatorIndex <> -1 Then MainChart.ActiveChart.SelectedIndicatorIndex = SelectedIndicatorIndex
                ListBox1.SelectedIndex = oListTempIndy.IndexOf(MainChart.ActiveChart.Indicators(MainChart.ActiveChart.SelectedIndicatorIndex))
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Fills both moving-average combos with the same names; the order must follow MATypes values
    ''' from 1 upward, since ShowMAType and ShowMAType2 select index MAType - 1.
    ''' </summary>
    Private Sub LoadMovingAverageType()
        With cmbMAType
            .BeginUpdate()
            .Items.Clear()
            .Items.Add(Technical.MATypes.MAType_SMA.ToString)
            .Items.Add(Technical.MATypes.MAType_EMA.ToString)
            .Items.Add(Technical.MATypes.MAType_SMMA.ToString)
            .Items.Add(Technical.MATypes.MAType_LWMA.ToString)
            .Items.Add(Technical.MATypes.MAType_LSMA.ToString)
            .Items.Add(Technical.MATypes.MAType_ADAP.ToString)
            .Items.Add(Technical.MATypes.MAType_T3.ToString)
            .Items.Add(Technical.MATypes.MAType_VAMA.ToString)
            .Items.Add(Technical.MATypes.MAType_Prc_SMA.ToString)
            .EndUpdate()
        End With
        With cmbMAType2
            .BeginUpdate()
            .Items.Clear()
            .Items.Add(Technical.MATypes.MAType_SMA.ToString)
            .Items.Add(Technical.MATypes.MAType_EMA.ToString)
            .Items.Add(Technical.MATypes.MAType_SMMA.ToString)
            .Items.Add(Technical.MATypes.MAType_LWMA.ToString)
            .Items.Add(Technical.MATypes.MAType_LSMA.ToString)
            .Items.Add(Technical.MATypes.MAType_ADAP.ToString)
            .Items.Add(Technical.MATypes.MAType_T3.ToString)
            .Items.Add(Technical.MATypes.MAType_VAMA.ToString)
            .Items.Add(Technical.MATypes.MAType_Prc_SMA.ToString)
            .EndUpdate()
        End With
    End Sub
End Class
