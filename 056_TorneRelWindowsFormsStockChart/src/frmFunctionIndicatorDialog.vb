' A Windows Forms dialog for choosing a technical indicator and editing its settings:
' moving-average types, one or two data sources, and up to six numeric parameters. The user picks
' an indicator from one of three trees: grouped indicators, signal-type overlays, or search
' results. Clicking a node fetches a Technical template through GlobalTechnical.GetTechnical,
' LoadSourceType fills the source combo boxes, and ShowProperties shows only the controls that
' template uses. Every later edit is written straight into objProp. FormStatus is shared by all
' handlers: only in Update, which is set after an existing chart indicator is chosen in a list
' box, do edits redraw the chart through MainChart.RefreshActiveIndicator. MainChart must be
' assigned before the form loads, and closing without Submitted set to True discards objProp.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Windows.Forms

Imports System.Linq
Imports System.Drawing



Imports TorneRel.Libraries.TechnicalAnalysis

Partial Public Class frmFunctionIndicatorDialog
    Inherits MasterForm
    ''' <summary>
    ''' The settings object being edited. Each tree or list selection replaces it, and FormClosing
    ''' sets it to Nothing unless Submitted is True. After a list-box selection it is the chart
    ''' indicator's own property object, so edits change that indicator directly.
    ''' </summary>
    Public objProp As Technical = Nothing
    Public Symbol As String
    ''' <summary>
    ''' Read by FormClosing to decide whether objProp survives the close. FormClosed sets it back to
    ''' False so a reused instance starts unsubmitted.
    ''' </summary>
    Private Submitted As Boolean
    ''' <summary>
    ''' Loading and Ready bracket tree building. AddNew means objProp is a fresh template that is
    ''' not yet on the chart. Update means objProp belongs to a chart indicator, and every edit
    ''' handler checks for this value before refreshing the chart.
    ''' </summary>
    Private Enum PropertiesState
        Loading = 0
        Ready = 1
        AddNew = 2
        Update = 3
    End Enum
    ''' <summary>
    ''' Starts as AddNew, so edits made before any list-box selection never redraw the chart.
    ''' </summary>
    Private FormStatus As PropertiesState = PropertiesState.AddNew
    ''' <summary>
    ''' These parallel lists are filled in Load in slot order 1 to 6. The shared handlers find the
    ''' sender's position in a list and use that same position as the index into objProp.Parameters.
    ''' </summary>
    Private txtParams As New List(Of TextBox)
    Private lblParams As New List(Of Label)
    Private btnIncParams As New List(Of Button)
    Private btnDecParams As New List(Of Button)
    ''' <summary>
    ''' OnClickColor uses a button's position in this list as the index into objProp.LineSeries.
    ''' </summary>
    Private btnColorParams As New List(Of Button)
    Private _MainChart As StockChart

    Public Property MainChart() As StockChart
        Get
            Return _MainChart
        End Get
        Set(value As StockChart)
            _MainChart = value
        End Set
    End Property
    ''' <summary>
    ''' FormClosed runs after FormClosing, so resetting Submitted here cannot affect the objProp
    ''' decision. Returning focus needs _MainChart to be set.
    ''' </summary>
    Private Sub frmIndicatorDialog_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Submitted = False
        _MainChart.Select()
    End Sub
    ''' <summary>
    ''' Unless a submit flagged the result, objProp is dropped so a caller reading it after a cancel
    ''' gets Nothing.
    ''' </summary>
    Private Sub frmIndicatorDialog_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not Submitted Then
            objProp = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Builds two trees from MainChart.TAGlobal.TechnicalGroups. Group nodes are keyed by their
    ''' 1-based position and indicator nodes by IndicatorSymbol; the node-click handlers later
    ''' prefix that key with "." to look up the template. Indicators with no entry in CommandList
    ''' are greyed, suffixed "(Optional)" and tagged "Disabled", and the click handlers ignore any
    ''' node whose Tag is not empty. The outer Try swallows every error, so a failure leaves the
    ''' trees partly built with updates still suspended.
    ''' </summary>
    Public Sub LoadIndicatorGroup()
        Try
            FormStatus = PropertiesState.Loading
            Dim objIndyNode As TreeNode
            TreeViewIndicator.BeginUpdate()
            ' Counts from 1 to build the group keys but reads the zero-based collection with i -
            ' 1.
            For i As Integer = 1 To MainChart.TAGlobal.TechnicalGroups.Count
                Dim objIndyGroup As IndicatorGroupProperty = MainChart.TAGlobal.TechnicalGroups(i - 1)

                Dim objIndyGroupNode As TreeNode = TreeViewIndicator.Nodes.Add(CStr(i), objIndyGroup.IndicatorGroupName)
                For Each objIndy As IndicatorProperty In objIndyGroup.Indicators
                    objIndyNode = objIndyGroupNode.Nodes.Add(objIndy.IndicatorSymbol, (objIndy.IndicatorName))

                    If MainChart.CommandList.GetCommand("." & objIndy.IndicatorSymbol) = "" Then
                        objIndyNode.Text &= " (Optional)"
                        objIndyNode.ForeColor = Color.Gray
                        objIndyNode.Tag = "Disabled"
                    End If
                Next
                ' Drops a group that ended up with no indicators so the tree never shows an empty
                ' heading.
                If objIndyGroupNode.Nodes.Count = 0 Then
                    TreeViewIndicator.Nodes.Remove(objIndyGroupNode)
                End If
            Next
            ' Sorting runs once after all nodes are added inside BeginUpdate/EndUpdate, which
            ' avoids repainting for every insertion.
            TreeViewIndicator.Sort()
            TreeViewIndicator.EndUpdate()
            FormStatus = PropertiesState.Ready

            TreeViewIndicator.ExpandAll()
            TreeViewIndicator.Focus()

            ' Second pass: the overlays tree is flat, with no group nodes, and holds only
            ' indicators whose template reports isSignal. A failing lookup shows a warning and
            ' moves on to the next indicator instead of aborting the pass.
            FormStatus = PropertiesState.Loading
            Dim objOverlaysNode As TreeNode
            TreeViewOverlays.BeginUpdate()
            For i As Integer = 1 To MainChart.TAGlobal.TechnicalGroups.Count
                Dim objIndyGroup As IndicatorGroupProperty = MainChart.TAGlobal.TechnicalGroups(i - 1)

                For Each objOverlayNodeText As IndicatorProperty In objIndyGroup.Indicators
                    Try
                        ' AndAlso ensures the second GetTechnical call, which reads isSignal, is
                        ' reached only when the first call returned an object.
                        If GlobalTechnical.GetTechnical("." & objOverlayNodeText.IndicatorSymbol) IsNot Nothing AndAlso GlobalTechnical.GetTechnical("." & objOverlayNodeText.IndicatorSymbol).isSignal Then

                            objOverlaysNode = TreeViewOverlays.Nodes.Add(objOverlayNodeText.IndicatorSymbol, (objOverlayNodeText.IndicatorName))

                            If MainChart.CommandList.GetCommand("." & objOverlayNodeText.IndicatorSymbol) = "" Then
                                objOverlaysNode.Text &= " (Optional)"
                                objOverlaysNode.ForeColor = Color.Gray
                                objOverlaysNode.Tag = "Disabled"
                            End If
                        End If
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Warning")
                    End Try
                Next

            Next

            TreeViewOverlays.Sort()
            TreeViewOverlays.EndUpdate()
            FormStatus = PropertiesState.Ready

            TreeViewOverlays.ExpandAll()
            TreeViewOverlays.Focus()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Requires objProp to be set and LoadSourceType to have run, because ShowSourceByName selects
    ''' among the items it loaded. A zero MAType or MAType2 hides that combo and its label.
    ''' </summary>
    Private Sub ShowProperties()
        If objProp.MAType > 0 Then ShowMAType(objProp.MAType) Else lblMaType.Visible = False : cmbMAType.Visible = False
        If objProp.MAType2 > 0 Then ShowMAType2(objProp.MAType2) Else lblMaType2.Visible = False : cmbMAType2.Visible = False

        GroupBox3.Visible = True

        ' When a source is set but has no stored name, a template such as "{0}.close" is derived.
        ' NormalizeSourceName later resolves the "{0}" to Symbols(0). Source values not listed in
        ' the Select Case leave SourceName as it was.
        If objProp.Source > 0 Then
            If objProp.SourceName Is Nothing Then
                Select Case objProp.Source
                    Case Technical.SourceTypes.Close
                        objProp.SourceName = ("{0}.close")
                    Case Technical.SourceTypes.High
                        objProp.SourceName = ("{0}.high")
                    Case Technical.SourceTypes.Low
                        objProp.SourceName = ("{0}.low")
                    Case Technical.SourceTypes.Open
                        objProp.SourceName = ("{0}.open")
                    Case Technical.SourceTypes.Volume
                        objProp.SourceName = ("{0}.volume")
                    Case Technical.SourceTypes.Value
                        objProp.SourceName = ("{0}.value")
                    Case Technical.SourceTypes.Settle
                        objProp.SourceName = ("{0}.settle")
                    Case Technical.SourceTypes.OpenInterest
                        objProp.SourceName = ("{0}.openint")
                    Case Technical.SourceTypes.Average
                        objProp.SourceName = ("{0}.avg")
                End Select
            End If
        Else
            ' A Source of zero or less clears the name, so the next statement hides the first
            ' source combo.
            objProp.SourceName = ""
        End If

        ' Example: SourceName "{0}.close" with Symbols(0) = "QQQ" becomes "QQQ.close", and
        ' ShowSourceByName selects the combo item whose Name matches it without regard to case.
        If objProp.SourceName.Length > 0 Then ShowSourceByName(1, NormalizeSourceName(objProp.SourceName)) Else cmbSource.Visible = False : lblSource.Visible = False

        ' Same derivation as above for the second source, feeding cmbSource2.
        If objProp.Source2 > 0 Then
            If objProp.SourceName2 Is Nothing Then
                Select Case objProp.Source2
                    Case Technical.SourceTypes.Close
                        objProp.SourceName2 = ("{0}.close")
                    Case Technical.SourceTypes.High
                        objProp.SourceName2 = ("{0}.high")
                    Case Technical.SourceTypes.Low
                        objProp.SourceName2 = ("{0}.low")
                    Case Technical.SourceTypes.Open
                        objProp.SourceName2 = ("{0}.open")
                    Case Technical.SourceTypes.Volume
                        objProp.SourceName2 = ("{0}.volume")
                    Case Technical.SourceTypes.Value
                        objProp.SourceName2 = ("{0}.value")
                    Case Technical.SourceTypes.Settle
                        objProp.SourceName2 = ("{0}.settle")
                    Case Technical.SourceTypes.OpenInterest
                        objProp.SourceName2 = ("{0}.openint")
                    Case Technical.SourceTypes.Average
                        objProp.SourceName2 = ("{0}.avg")
                End Select
            End If

        Else
            objProp.SourceName2 = ""
        End If

        If objProp.SourceName2.Length > 0 Then ShowSourceByName(2, NormalizeSourceName(objProp.SourceName2)) Else cmbSource2.Visible = False : lblSource2.Visible = False

        ' Slot n is shown only when Parameters.Count is greater than n - 1, and is hidden
        ' otherwise. A Nothing entry leaves that slot's controls in whatever state they already
        ' had.
        If objProp.Parameters.Count > 0 Then
            If objProp.Parameters(0) IsNot Nothing Then
                ShowParameter1(objProp.Parameters(0).Name, objProp.Parameters(0).Value)
            End If
        Else
            lblParam1.Visible = False : txtParam1.Visible = False : btnDec1.Visible = False : btnInc1.Visible = False
        End If

        ' Slots 2 to 4 are also hidden for FSTO, SSTO and MSTO when
        ' EnabledRealtimePortalCalculation is True. For example, FSTO with three parameters and
        ' that flag set shows only parameter 1. Slots 5 and 6 have no such check.
        If objProp.Parameters.Count > 1 AndAlso (Not objProp.EnabledRealtimePortalCalculation OrElse (objProp.Symbol <> "FSTO" AndAlso objProp.Symbol <> "SSTO" AndAlso objProp.Symbol <> "MSTO")) Then
            If objProp.Parameters(1) IsNot Nothing Then
                ShowParameter2(objProp.Parameters(1).Name, objProp.Parameters(1).Value)
            End If
        Else
            lblParam2.Visible = False : txtParam2.Visible = False : btnDec2.Visible = False : btnInc2.Visible = False
        End If

        If objProp.Parameters.Count > 2 AndAlso (Not objProp.EnabledRealtimePortalCalculation OrElse (objProp.Symbol <> "FSTO" AndAlso objProp.Symbol <> "SSTO" AndAlso objProp.Symbol <> "MSTO")) Then
            If objProp.Parameters(2) IsNot Nothing Then
                ShowParameter3(objProp.Parameters(2).Name, objProp.Parameters(2).Value)
            End If
        Else
            lblParam3.Visible = False : txtParam3.Visible = False : btnDec3.Visible = False : btnInc3.Visible = False
        End If

        If objProp.Parameters.Count > 3 AndAlso (Not objProp.EnabledRealtimePortalCalculation OrElse (objProp.Symbol <> "FSTO" AndAlso objProp.Symbol <> "SSTO" AndAlso objProp.Symbol <> "MSTO")) Then
            If objProp.Parameters(3) IsNot Nothing Then
                ShowParameter4(objProp.Parameters(3).Name, objProp.Parameters(3).Value)
            End If
        Else
            lblParam4.Visible = False : txtParam4.Visible = False : btnDec4.Visible = False : btnInc4.Visible = False
        End If

        If objProp.Parameters.Count > 4 Then
            If objProp.Parameters(4) IsNot Nothing Then
                ShowParameter5(objProp.Parameters(4).Name, objProp.Parameters(4).Value)
            End If
        Else
            lblParam5.Visible = False : txtParam5.Visible = False : btnDec5.Visible = False : btnInc5.Visible = False
        End If

        If objProp.Parameters.Count > 5 Then
            If objProp.Parameters(5) IsNot Nothing Then
                ShowParameter6(objProp.Parameters(5).Name, objProp.Parameters(5).Value)
            End If
        Else
            lblParam6.Visible = False : txtParam6.Visible = False : btnDec6.Visible = False : btnInc6.Visible = False
        End If

        ' Column headings are shown whenever any indicator is loaded, even if every slot is
        ' hidden.
        lblParameter.Visible = (True)
        lblValue.Visible = (True)
        lblAdjust.Visible = (True)

        lblMASource.Visible = (True)

        ' This sets the button state for an existing indicator. The tree-click handlers call
        ' ShowProperties first and then re-enable Add and disable Remove, so their order of calls
        ' matters.
        btnRemove.Enabled = (True)
        btnRemove.Visible = (True)


        btnAdd.Enabled = False
        btnAddNew.Enabled = False
        btnAddNew.Visible = True
        btnAdd.Visible = True

    End Sub

    ''' <summary>
    ''' The combo position is MAType - 1; cmbMAType_SelectedIndexChanged reverses this with + 1, so
    ''' the order of items in LoadMovingAverageType must follow the enum's numbering. The guard
    ''' avoids raising SelectedIndexChanged when the right item is already selected.
    ''' </summary>
    Private Sub ShowMAType(ByVal MAType As Technical.MATypes)
        If cmbMAType.SelectedIndex <> MAType - 1 Then cmbMAType.SelectedIndex = MAType - 1
        If Not lblMaType.Visible Then lblMaType.Visible = True
        If Not cmbMAType.Visible Then : cmbMAType.Visible = True : End If
    End Sub

    ''' <summary>
    ''' Same mapping as ShowMAType, applied to the second moving-average combo.
    ''' </summary>
    Private Sub ShowMAType2(ByVal MAType As Technical.MATypes)
        If cmbMAType2.SelectedIndex <> MAType - 1 Then cmbMAType2.SelectedIndex = MAType - 1
        If Not lblMaType2.Visible Then lblMaType2.Visible = True
        If Not cmbMAType2.Visible Then : cmbMAType2.Visible = True : End If
    End Sub

    ''' <summary>
    ''' SourceIndex 1 targets cmbSource and 2 targets cmbSource2. Any other value leaves cmbSrc as
    ''' Nothing, and the resulting exception is swallowed. Changing SelectedIndex raises
    ''' SelectSourceChanged, which writes the un-normalised name back into objProp.
    ''' </summary>
    Private Sub ShowSourceByName(ByVal SourceIndex As Integer, ByVal SourceName As String)
        Try
            Dim objSerie As Serie
            Dim itm As Integer = 0
            Dim cmbSrc As ComboBox = Nothing
            Dim lblSrc As Label = Nothing
            If SourceIndex = 1 Then
                cmbSrc = cmbSource
                lblSrc = lblSource
            ElseIf SourceIndex = 2 Then
                cmbSrc = cmbSource2
                lblSrc = lblSource2
            End If

            ' Clearing the selection first means a name with no matching item leaves nothing
            ' selected rather than keeping the previous source.
            cmbSrc.SelectedIndex = -1

            ' Items are Serie objects, and itm tracks the position of the current item so the
            ' match can be selected by index.
            For Each objSerie In cmbSrc.Items
                If UCase(objSerie.Name) = UCase(SourceName) Then
                    cmbSrc.SelectedIndex = itm
                    Exit For
                End If
                itm += 1
            Next

            If Not cmbSrc.Visible Then : cmbSrc.Visible = True : End If
            If Not lblSrc.Visible Then lblSrc.Visible = True
        Catch ex As Exception

        End Try
    End Sub
    Private Sub HideAllControl()

    End Sub
    Private Sub frmIndicatorDialog_Leave(sender As Object, e As EventArgs) Handles Me.Leave

    End Sub
    ''' <summary>
    ''' Wires the six parameter boxes to shared handlers, then fills the slot lists those handlers
    ''' search by position. A TextChanged event raised before the lists are filled finds no slot and
    ''' does nothing. SelectedIndicatorIndex starts at -1, meaning no chart indicator is chosen.
    ''' </summary>
    Private Sub frmIndicatorDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.userResizable = False
        SelectedIndicatorIndex = -1
        LoadMovingAverageType()

        ' Clicking a box selects its whole text, so typing replaces the value.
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

        ' Both events reach SelectSourceChanged, which acts only while an item is selected, so one
        ' selection change can write the same source name twice.
        AddHandler cmbSource.SelectedIndexChanged, AddressOf SelectSourceChanged
        AddHandler cmbSource.TextChanged, AddressOf SelectSourceChanged
        AddHandler cmbSource2.SelectedIndexChanged, AddressOf SelectSourceChanged
        AddHandler cmbSource2.TextChanged, AddressOf SelectSourceChanged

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


        Call RefreshIndicatorList()

        b_load = True
    End Sub
    ''' <summary>
    ''' The chart indicator index last chosen in the list; -1 means none. RefreshIndicatorList
    ''' reapplies it to ActiveChart.
    ''' </summary>
    Dim SelectedIndicatorIndex As Integer
    Dim b_load As Boolean = False
    ''' <summary>
    ''' Row n of the indicator list box maps to item n here. LoadSourceType also offers every series
    ''' of these indicators as a source. RefreshIndicatorList empties it.
    ''' </summary>
    Dim oListTempIndy As New List(Of Indicator)
    Dim HideIndyList As Boolean = False
    ''' <summary>
    ''' Maps the selected row to a chart indicator through IndexOf on ActiveChart.Indicators, then
    ''' edits that indicator's own settings object. FormStatus stays Ready while LoadSourceType and
    ''' ShowProperties raise change events, so those events do not redraw the chart; Update is set
    ''' only at the end. If IndexOf returns -1, the Item lookup throws and the error is swallowed.
    ''' </summary>
    Private Sub OnChangeListBox(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim objListBox As ListBox = CType(sender, ListBox)

            If objListBox.SelectedIndex <> -1 Then
                FormStatus = PropertiesState.Ready
                MainChart.ActiveChart.SelectedIndicatorIndex = MainChart.ActiveChart.Indicators.IndexOf(oListTempIndy.Item(objListBox.SelectedIndex))
                SelectedIndicatorIndex = MainChart.ActiveChart.SelectedIndicatorIndex
                objProp = CType(MainChart.ActiveChart.Indicators.Item(MainChart.ActiveChart.SelectedIndicatorIndex).ObjProperty, Technical)
                LoadSourceType()
                ShowProperties()

                btnAdd.Enabled = False
                btnAddNew.Enabled = False
                btnRemove.Enabled = True
                FormStatus = PropertiesState.Update
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' An empty box is skipped; otherwise the whole text is selected.
    ''' </summary>
    Private Sub OnClickTextParam(ByVal sender As Object, ByVal e As EventArgs)
        Dim txt As TextBox = CType(sender, TextBox)
        If txt.Text.Length > 0 Then
            txt.SelectionStart = 0
            txt.SelectionLength = txt.Text.Length + 1
        End If
    End Sub
    ''' <summary>
    ''' A Cancel result leads FormClosing to clear objProp unless Submitted was already set.
    ''' </summary>
    Private Sub OnClickClose(ByVal sender As Object, ByVal e As EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub
    ''' <summary>
    ''' The button's text picks the list to search ("+" for increment, anything else for decrement),
    ''' and the sender's position in that list is the parameter index. Empty text counts as 0.
    ''' Example: text "14" with StepIncDec 1 and "+" gives 15; if Max is 14, the box still shows 15
    ''' and the range message appears. Writing the text raises OnTextChangedParam, which stores the
    ''' value only when it is in range.
    ''' </summary>
    Private Sub OnClickIncDec(ByVal sender As Object, ByVal e As EventArgs)
        Dim Index As Short = -1
        Dim btn As Button

        Dim value As Single = 0
        Dim ValueMax As Single = 0
        Dim ValueMin As Single = 0
        Dim Source As List(Of Button) = Nothing

        If CType(sender, Button).Text = "+" Then Source = btnIncParams Else Source = btnDecParams
        Dim ValueCurrent As Decimal
        Dim ValueStep As Decimal
        For Each btn In Source
            Index += 1
            If btn Is sender Then
                If txtParams(Index).Text = "" Then txtParams(Index).Text = 0
                If Not IsNumeric(txtParams(Index).Text) Then
                    MessageBox.Show("Invalid parameter value.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    txtParams(Index).Focus()
                    Exit Sub
                Else

                    ' The text is converted to Decimal implicitly; the IsNumeric check above keeps
                    ' this conversion from failing.
                    ValueCurrent = txtParams(Index).Text
                    ValueStep = objProp.Parameters(Index).StepIncDec


                    If btn.Text = "+" Then
                        value = ValueCurrent + ValueStep
                    Else
                        value = ValueCurrent - ValueStep
                    End If

                    ValueMin = objProp.Parameters(Index).Min
                    ValueMax = objProp.Parameters(Index).Max
                    If ValueMin <= value AndAlso value <= ValueMax Then
                        txtParams(Index).Text = value.ToString()
                        lblParamDetail.Text = ""
                    Else
                        ' An out-of-range value is still put in the box so the user sees it.
                        ' OnTextChangedParam then refuses to store it, leaving the previous value
                        ' in objProp.
                        txtParams(Index).Text = value
                        lblParamDetail.Text = String.Format("Value is out of range ({0}-{1}).", objProp.Parameters(Index).Min, objProp.Parameters(Index).Max)
                    End If
                    Exit Sub
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The button is disabled while the colour dialog is open. The dialog's result is not checked:
    ''' the colour is applied only when the dialog's colour differs from the series' current
    ''' LineColor. A position past the end of LineSeries is ignored.
    ''' </summary>
    Private Sub OnClickColor(ByVal Sender As Object, ByVal e As EventArgs)
        Dim Index As Short = -1
        For Each objbtnColor As Button In btnColorParams
            Index += 1
            If objbtnColor Is Sender Then
                objbtnColor.Enabled = False
                ColorDialog1.Color = objbtnColor.BackColor
                ColorDialog1.ShowDialog()
                If Index <= objProp.LineSeries.Count - 1 AndAlso ColorDialog1.Color <> objProp.LineSeries(Index).LineColor Then
                    objbtnColor.BackColor = ColorDialog1.Color
                    objProp.LineSeries(Index).LineColor = objbtnColor.BackColor
                    objProp.PropertyChanged = (True)
                    ' The chart is redrawn only for an indicator already on it; a template in
                    ' AddNew state just records the change.
                    If FormStatus = PropertiesState.Update Then
                        RefreshIndicatorList()
                        MainChart.RefreshActiveIndicator(True)
                    End If
                End If
                objbtnColor.Enabled = True
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' SuppressKeyPress is set to False, so every key reaches the text box.
    ''' </summary>
    Private Sub OnTextKeyDownParam(ByVal sender As Object, ByVal e As KeyEventArgs)
        e.SuppressKeyPress = False
    End Sub

    ''' <summary>
    ''' Disables the decrement button at or below Min and the increment button at or above Max.
    ''' Example: with Min 1 and Max 100, text "1" disables decrement and leaves increment enabled.
    ''' Empty text is treated as 0.
    ''' </summary>
    Private Sub UpdateIncDecButtonStatus(index As Integer, text As String)
        Dim value As Decimal

        If text = "" Then
            value = 0
        Else
            value = text
        End If

        btnDecParams(index).Enabled = (value > Decimal.Parse(objProp.Parameters(index).Min))
        btnIncParams(index).Enabled = (value < Decimal.Parse(objProp.Parameters(index).Max))

    End Sub

    ''' <summary>
    ''' Finds the sender's slot by position. Numeric text within Min and Max is stored into
    ''' Parameters(Index).Value as a Single and marks PropertyChanged; the chart is redrawn only in
    ''' Update. Example: with Min 2 and Max 50, text "60" shows "Value is out of range (2-50)." and
    ''' objProp keeps its previous value.
    ''' </summary>
    Private Sub OnTextChangedParam(ByVal sender As Object, ByVal e As EventArgs)
        Dim Index As Short = -1
        For Each objSource As TextBox In txtParams
            Index += 1
            If objSource Is sender Then
                If objSource.Text.Length > 0 AndAlso Index <= objProp.Parameters.Count - 1 Then
                    If IsNumeric(objSource.Text) Then

                        If Decimal.Parse(objSource.Text) < Decimal.Parse(objProp.Parameters(Index).Min) OrElse Decimal.Parse(objSource.Text) > Decimal.Parse(objProp.Parameters(Index).Max) Then
                            lblParamDetail.Text = String.Format("Value is out of range ({0}-{1}).", objProp.Parameters(Index).Min, objProp.Parameters(Index).Max)
                        Else
                            lblParamDetail.Text = ""
                            ' The equality check stops ShowParameterN, which writes back the value
                            ' already stored, from flagging a change or redrawing the chart.
                            If objProp.Parameters(Index).Value <> CSng(objSource.Text) Then
                                objProp.Parameters(Index).Value = CSng(objSource.Text)
                                objProp.PropertyChanged = (True)
                                If FormStatus = PropertiesState.Update Then

                                    MainChart.RefreshActiveIndicator(True)
                                End If
                            End If
                        End If
                    End If
                Else
                    ' Reached when the text is empty or the slot is past the parameter count.
                    ' Empty text counts as out of range, and this branch never writes to objProp.
                    If objSource.Text <> "" Then
                        If Val(objSource.Text) < objProp.Parameters(Index).Min Then
                            lblParamDetail.Text = String.Format("Value is out of range ({0}-{1}).", objProp.Parameters(Index).Min, objProp.Parameters(Index).Max)
                        ElseIf Val(objSource.Text) > objProp.Parameters(Index).Max Then
                            lblParamDetail.Text = String.Format("Value is out of range ({0}-{1}).", objProp.Parameters(Index).Min, objProp.Parameters(Index).Max)
                        Else
                            lblParamDetail.Text = ""
                        End If
                    Else
                        lblParamDetail.Text = String.Format("Value is out of range ({0}-{1}).", objProp.Parameters(Index).Min, objProp.Parameters(Index).Max)
                    End If

                End If

                ' Button states are updated only for numeric text, so clearing the box leaves the
                ' buttons as they were.
                If IsNumeric(objSource.Text) Then
                    UpdateIncDecButtonStatus(Index, objSource.Text)
                End If

                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writing the text raises OnTextChangedParam, which finds the same stored value and changes
    ''' nothing. ShowParameter2 to ShowParameter6 do the same for their own slots.
    ''' </summary>
    Private Sub ShowParameter1(ByVal caption As String, ByVal value As Single)
        lblParam1.Text = caption
        txtParam1.Text = CStr(value)
        lblParam1.Visible = True
        txtParam1.Visible = True
        btnDec1.Visible = True
        btnInc1.Visible = True
    End Sub

    Private Sub ShowParameter2(ByVal caption As String, ByVal value As Single)
        lblParam2.Text = caption
        txtParam2.Text = CStr(value)
        lblParam2.Visible = True
        txtParam2.Visible = True
        btnDec2.Visible = True
        btnInc2.Visible = True
    End Sub

    Private Sub ShowParameter3(ByVal caption As String, ByVal value As Single)
        lblParam3.Text = caption
        txtParam3.Text = CStr(value)
        lblParam3.Visible = True
        txtParam3.Visible = True
        btnDec3.Visible = True
        btnInc3.Visible = True

    End Sub

    Private Sub ShowParameter4(ByVal caption As String, ByVal value As Single)
        lblParam4.Text = caption
        txtParam4.Text = CStr(value)
        lblParam4.Visible = True
        txtParam4.Visible = True
        btnDec4.Visible = True
        btnInc4.Visible = True
    End Sub

    Private Sub ShowParameter5(ByVal caption As String, ByVal value As Single)
        lblParam5.Text = caption
        txtParam5.Text = CStr(value)
        lblParam5.Visible = True
        txtParam5.Visible = True
        btnDec5.Visible = True
        btnInc5.Visible = True
    End Sub

    Private Sub ShowParameter6(ByVal caption As String, ByVal value As Single)
        lblParam6.Text = caption
        txtParam6.Text = CStr(value)
        lblParam6.Visible = True
        txtParam6.Visible = True
        btnDec6.Visible = True
        btnInc6.Visible = True
    End Sub

    ''' <summary>
    ''' Empties oListTempIndy. When both the chart and the dialog hold a selection, it restores the
    ''' dialog's index on ActiveChart. Any error, such as having no active chart, is swallowed.
    ''' </summary>
    Public Sub RefreshIndicatorList()
        Try

            oListTempIndy.Clear()

            If MainChart.ActiveChart.SelectedIndicatorIndex >= 0 AndAlso SelectedIndicatorIndex <> -1 Then
                MainChart.ActiveChart.SelectedIndicatorIndex = SelectedIndicatorIndex
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Both combos get the same eight names in the same order, because each combo's position + 1 is
    ''' stored as the MATypes value.
    ''' </summary>
    Private Sub LoadMovingAverageType()
        With cmbMAType
            .BeginUpdate()
            .Items.Clear()
            .Items.Add((Technical.MATypes.ExponentialMovingAverage).ToString())
            .Items.Add((Technical.MATypes.SimpleMovingAverage).ToString())
            .Items.Add((Technical.MATypes.WeightedMovingAverage).ToString())
            .Items.Add((Technical.MATypes.TimeSeriesMovingAverage).ToString())
            .Items.Add((Technical.MATypes.TriangularMovingAverage).ToString())
            .Items.Add((Technical.MATypes.WildersMovingAverage).ToString())
            .Items.Add((Technical.MATypes.VelocityMovingAverage).ToString())
            .Items.Add((Technical.MATypes.KAMA).ToString())

            .EndUpdate()

        End With

        With cmbMAType2
            .BeginUpdate()
            .Items.Clear()

            .Items.Add((Technical.MATypes.ExponentialMovingAverage).ToString())
            .Items.Add((Technical.MATypes.SimpleMovingAverage).ToString())
            .Items.Add((Technical.MATypes.WeightedMovingAverage).ToString())
            .Items.Add((Technical.MATypes.TimeSeriesMovingAverage).ToString())
            .Items.Add((Technical.MATypes.TriangularMovingAverage).ToString())
            .Items.Add((Technical.MATypes.WildersMovingAverage).ToString())
            .Items.Add((Technical.MATypes.VelocityMovingAverage).ToString())
            .Items.Add((Technical.MATypes.KAMA).ToString())
            .EndUpdate()
        End With

    End Sub

    ''' <summary>
    ''' For a Symbol source, only cmbSource is filled, with the chart's symbols, and cmbSource2
    ''' stays empty. Otherwise both combos share the same Serie objects: series 0 to 3 from
    ''' AxStockChartX1, then "&lt;first symbol&gt;.Avg", then every series of the indicators in
    ''' oListTempIndy. With a single symbol, the display drops its prefix; for example, with
    ''' Symbols(0) = "QQQ", "QQQ.Close" is shown as "Close".
    ''' </summary>
    Private Sub LoadSourceType()

        Me.cmbSource.Items.Clear()
        Me.cmbSource2.Items.Clear()

        Me.cmbSource.BeginUpdate()
        Me.cmbSource2.BeginUpdate()

        Dim objSerie As Serie
        If objProp IsNot Nothing AndAlso objProp.Source = Technical.SourceTypes.Symbol Then
            For Each sym As String In MainChart.ActiveChart.Symbols
                objSerie = New Serie()
                objSerie.Name = sym
                objSerie.DisplayName = objSerie.Name
                Me.cmbSource.Items.Add(objSerie)
            Next
        Else
            Dim i As Integer = 0
            ' The loop runs for i = 0, 1, 2 and 3, adding four series names.
            Do
                objSerie = New Serie()

                objSerie.Name = MainChart.AxStockChartX1.SeriesName(i)
                If MainChart.ActiveChart.Symbols.Count = 1 Then
                    objSerie.DisplayName = objSerie.Name.Replace(MainChart.ActiveChart.Symbols(0) & ".", "")
                Else
                    objSerie.DisplayName = objSerie.Name
                End If

                cmbSource.Items.Add(objSerie)
                cmbSource2.Items.Add(objSerie)
                i += 1
            Loop Until i > 3

            objSerie = New Serie()
            ' Reads Symbols(0), so this branch needs at least one symbol on the active chart.
            objSerie.Name = MainChart.ActiveChart.Symbols(0) & ".Avg"
            If MainChart.ActiveChart.Symbols.Count = 1 Then
                objSerie.DisplayName = objSerie.Name.Replace(MainChart.ActiveChart.Symbols(0) & ".", "")
            Else
                objSerie.DisplayName = objSerie.Name
            End If

            cmbSource.Items.Add(objSerie)
            cmbSource2.Items.Add(objSerie)

            Dim objSerie2 As Serie
            For I = 0 To oListTempIndy.Count - 1
                For J As Integer = 0 To oListTempIndy(I).Series.Count - 1
                    objSerie2 = New Serie
                    objSerie2.Name = oListTempIndy(I).Series(J).Name
                    Dim IsAdd As Boolean = False
                    If Not IsAdd Then
                        ' Drops the prefix up to the first dot, e.g. "@008." or "@PTT."
                        objSerie2.DisplayName = Mid(objSerie2.Name, InStr(objSerie2.Name, ".") + 1)
                        cmbSource.Items.Add(objSerie2)
                        cmbSource2.Items.Add(objSerie2)
                    End If
                Next
            Next
        End If


        Me.cmbSource.EndUpdate()
        Me.cmbSource2.EndUpdate()
    End Sub

    ''' <summary>
    ''' Stores the combo position + 1 as the MATypes value. The inequality check skips the write
    ''' when ShowMAType has just selected the stored type.
    ''' </summary>
    Private Sub cmbMAType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbMAType.SelectedIndexChanged
        If cmbMAType.SelectedIndex > -1 AndAlso objProp.MAType <> cmbMAType.SelectedIndex + 1 Then
            objProp.MAType = CType(cmbMAType.SelectedIndex + 1, Technical.MATypes)
            If FormStatus = PropertiesState.Update Then
                MainChart.RefreshActiveIndicator(True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same as the first combo, writing MAType2 instead.
    ''' </summary>
    Private Sub cmbMAType2_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbMAType2.SelectedIndexChanged
        If cmbMAType2.SelectedIndex > -1 AndAlso objProp.MAType2 <> cmbMAType2.SelectedIndex + 1 Then
            objProp.MAType2 = CType(cmbMAType2.SelectedIndex + 1, Technical.MATypes)
            If FormStatus = PropertiesState.Update Then
                MainChart.RefreshActiveIndicator(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resolves only the first "{n}" in a template to Symbols(n); for example, "{1}.high" with
    ''' Symbols "QQQ" and "SPY" becomes "SPY.high". A name without braces that is neither Symbols(0)
    ''' nor starts with "@" is replaced entirely by Symbols(0); for example, "ABC.close" becomes
    ''' "QQQ" when Symbols(0) is "QQQ".
    ''' </summary>
    Private Function NormalizeSourceName(ByVal srcName As String) As String
        Dim sname As String = ""
        If InStr(srcName, "{", CompareMethod.Text) > 0 Then
            Dim ipos As Integer = 0
            Dim iPos2 As Integer = 0
            Dim index As Integer = 0
            ipos = InStr(srcName, "{", CompareMethod.Text)
            iPos2 = InStr(srcName, "}", CompareMethod.Text)
            ' The text between the braces is converted to an Integer implicitly and used directly
            ' as a symbol index.
            index = Mid(srcName, ipos + 1, iPos2 - ipos - 1)
            sname = srcName.Replace(Mid(srcName, ipos, iPos2 - ipos + 1), MainChart.ActiveChart.Symbols(index))
        Else
            If srcName <> MainChart.ActiveChart.Symbols(0) AndAlso srcName.Substring(0, 1) <> "@" Then
                srcName = MainChart.ActiveChart.Symbols(0)
            End If
            sname = srcName
        End If
        Return sname
    End Function

    '[US7557879]=QQQ.Close --> return {0}.Close
    Private Function UnNormalizeSourceName(ByVal srcName As String) As String
        ' Reverses NormalizeSourceName for names containing .open, .high, .low, .Avg or .close,
        ' matched without regard to case. Only the first two dot-separated parts are kept.
        ' Example: "SPY.high" with Symbols "QQQ" and "SPY" gives "{1}.high" and sets
        ' objProp.SymbolSourceIndex to 1. Any other name is returned unchanged. For a Symbol
        ' source, SymbolSourceIndex is set to the position of the symbol equal to the whole name.
        Dim sname As String = ""
        Dim SourceSym() As String
        Dim i As Integer
        Dim j As Integer
        If InStr(srcName, ".open", CompareMethod.Text) > 0 OrElse InStr(srcName, ".high", CompareMethod.Text) > 0 OrElse InStr(srcName, ".low", CompareMethod.Text) > 0 OrElse InStr(srcName, ".Avg", CompareMethod.Text) > 0 OrElse InStr(srcName, ".close", CompareMethod.Text) > 0 Then
            SourceSym = Split(srcName, ".")
            For i = 0 To MainChart.ActiveChart.Symbols.Count - 1
                If MainChart.ActiveChart.Symbols(i) = SourceSym(0) Then
                    sname = "{" & i & "}." & SourceSym(1)
                    objProp.SymbolSourceIndex = i
                    Exit For
                End If
            Next
            If sname = "" Then
                If objProp.Source = Technical.SourceTypes.Symbol Then
                    For j = 0 To MainChart.ActiveChart.Symbols.Count - 1
                        If MainChart.ActiveChart.Symbols(j) = srcName Then
                            objProp.SymbolSourceIndex = j
                            Exit For
                        End If
                    Next
                End If
                sname = srcName
            End If
        Else
            If objProp.Source = Technical.SourceTypes.Symbol Then
                For j = 0 To MainChart.ActiveChart.Symbols.Count - 1
                    If MainChart.ActiveChart.Symbols(j) = srcName Then
                        objProp.SymbolSourceIndex = j

                        Exit For
                    End If
                Next
            End If
            sname = srcName
        End If
        Return sname
    End Function

    ''' <summary>
    ''' Stores the symbol-position form of the chosen series, so the source follows symbol order
    ''' rather than a fixed symbol name. The chart is redrawn only for an indicator already on it.
    ''' </summary>
    Private Sub SelectSourceChanged(ByVal Sender As Object, ByVal e As EventArgs)
        Dim objSourceChanged As ComboBox = CType(Sender, ComboBox)
        If objSourceChanged.SelectedIndex > -1 Then
            objProp.PropertyChanged = True
            If objSourceChanged Is cmbSource Then
                objProp.SourceName = UnNormalizeSourceName(CType(objSourceChanged.SelectedItem, Serie).Name)
            Else
                objProp.SourceName2 = UnNormalizeSourceName(CType(objSourceChanged.SelectedItem, Serie).Name)
            End If

            If FormStatus = PropertiesState.Update Then

                MainChart.RefreshActiveIndicator(True)
                RefreshIndicatorList()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Parses the combo text as an Integer into DecimalPlaces; the chart is refreshed only in
    ''' Update.
    ''' </summary>
    Private Sub SelectDecimalChanged(ByVal Sender As Object, ByVal e As EventArgs)
        Dim objSourceChanged As ComboBox = CType(Sender, ComboBox)
        If objSourceChanged.SelectedIndex > -1 Then
            objProp.DecimalPlaces = CInt(objSourceChanged.Text)
            objProp.PropertyChanged = True
            If FormStatus = PropertiesState.Update Then
                MainChart.RefreshActiveIndicator(True)
            End If
        End If
    End Sub


    Private Sub TreeViewIndicator_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TreeViewIndicator.Click
        TreeViewIndicator.Focus()
    End Sub
    ''' <summary>
    ''' Acts only on nodes whose FullPath contains the "\" separator, which rules out group
    ''' headings, and whose Tag is empty. It loads a fresh template in AddNew state so later edits
    ''' do not redraw the chart. Overlay-only indicators get Add but not AddNew, and Remove is
    ''' disabled because nothing is on the chart yet.
    ''' </summary>
    Private Sub TreeViewIndicator_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewIndicator.NodeMouseClick

        Try
            Dim strFullPath As String = ""
            Dim objIndyProp As IndicatorProperty = Nothing


            FormStatus = PropertiesState.AddNew
            HideAllControl()

            Dim SelectedNode As TreeNode = e.Node
            ' VB's = treats a Nothing Tag as equal to "", so ordinary nodes pass and nodes tagged
            ' "Disabled" are ignored.
            If SelectedNode IsNot Nothing AndAlso SelectedNode.Tag = "" Then
                strFullPath = SelectedNode.FullPath
                If InStr(strFullPath, "\", CompareMethod.Binary) > 0 Then

                    objProp = GlobalTechnical.GetTechnical("." & SelectedNode.Name)
                    LoadSourceType()
                    ShowProperties()

                    If objProp.isOverlaysOnly Then
                        btnAdd.Enabled = True
                        btnAdd.Visible = True
                        btnAddNew.Enabled = False
                    Else
                        btnAdd.Enabled = True
                        btnAdd.Visible = True
                        btnAddNew.Enabled = True
                        btnAddNew.Visible = True
                    End If

                    btnRemove.Enabled = False
                    btnRemove.Visible = True

                End If
            End If
            TreeViewIndicator.Focus()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Handles both the overlays tree and the search tree. Both trees are flat, so there is no
    ''' separator check on the path, but the empty-Tag rule still blocks "(Optional)" nodes.
    ''' </summary>
    Private Sub TreeViewOverlays_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewOverlays.NodeMouseClick, TreeViewSearch.NodeMouseClick
        Try
            Dim strFullPath As String = ""
            Dim objIndyProp As IndicatorProperty = Nothing

            FormStatus = PropertiesState.AddNew
            HideAllControl()

            Dim SelectedNode As TreeNode = e.Node
            If SelectedNode IsNot Nothing AndAlso SelectedNode.Tag = "" Then
                strFullPath = SelectedNode.FullPath

                objProp = GlobalTechnical.GetTechnical("." & SelectedNode.Name)
                LoadSourceType()
                ShowProperties()

                If objProp.isOverlaysOnly Then
                    btnAdd.Enabled = True
                    btnAdd.Visible = True
                    btnAddNew.Enabled = False
                Else
                    btnAdd.Enabled = True
                    btnAdd.Visible = True
                    btnAddNew.Enabled = True
                    btnAddNew.Visible = True
                End If

                btnRemove.Enabled = False
                btnRemove.Visible = True
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Marks the settings as changed and redraws only an indicator already on the chart.
    ''' </summary>
    Private Sub chkTickVisibled_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        objProp.PropertyChanged = (True)
        If FormStatus = PropertiesState.Update Then
            MainChart.RefreshActiveIndicator(True)
        End If
    End Sub

    ''' <summary>
    ''' Each increment and decrement button passes itself to OnClickIncDec, which finds its slot by
    ''' position.
    ''' </summary>
    Private Sub btnInc1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnInc1.Click
        OnClickIncDec(sender, e)
    End Sub

    Private Sub btnInc2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnInc2.Click
        OnClickIncDec(sender, e)
    End Sub

    Private Sub btnInc3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnInc3.Click
        OnClickIncDec(sender, e)
    End Sub


    Private Sub btnInc4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnInc4.Click
        OnClickIncDec(sender, e)
    End Sub
    Private Sub btnInc5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnInc5.Click
        OnClickIncDec(sender, e)
    End Sub
    Private Sub btnInc6_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnInc6.Click
        OnClickIncDec(sender, e)
    End Sub

    Private Sub btnDec1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDec1.Click
        OnClickIncDec(sender, e)
    End Sub

    Private Sub btnDec2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDec2.Click
        OnClickIncDec(sender, e)
    End Sub
    Private Sub btnDec3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDec3.Click
        OnClickIncDec(sender, e)
    End Sub
    Private Sub btnDec4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDec4.Click
        OnClickIncDec(sender, e)
    End Sub
    Private Sub btnDec5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDec5.Click
        OnClickIncDec(sender, e)
    End Sub
    Private Sub btnDec6_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDec6.Click
        OnClickIncDec(sender, e)
    End Sub

    ''' <summary>
    ''' Each colour button passes itself to OnClickColor, which finds its position in
    ''' btnColorParams.
    ''' </summary>
    Private Sub btnColor1_Click(ByVal sender As Object, ByVal e As EventArgs)
        OnClickColor(sender, e)
    End Sub
    Private Sub btnColor2_Click(ByVal sender As Object, ByVal e As EventArgs)
        OnClickColor(sender, e)
    End Sub
    Private Sub btnColor3_Click(ByVal sender As Object, ByVal e As EventArgs)
        OnClickColor(sender, e)

    End Sub
    Private Sub btnColor4_Click(ByVal sender As Object, ByVal e As EventArgs)
        OnClickColor(sender, e)
    End Sub
    Private Sub btnColor6_Click(ByVal sender As Object, ByVal e As EventArgs)
        OnClickColor(sender, e)
    End Sub
    Private Sub btnColor7_Click(ByVal sender As Object, ByVal e As EventArgs)
        OnClickColor(sender, e)
    End Sub
    Private Sub btnColor5_Click(ByVal sender As Object, ByVal e As EventArgs)
        OnClickColor(sender, e)
    End Sub

    ''' <summary>
    ''' Switches to the third tab and rebuilds TreeViewSearch as a flat list of indicators whose
    ''' symbol or name contains the search text, ignoring case; for example, "rsi" matches the
    ''' symbol "RSI". Empty text just clears the results. Greying and tagging follow the same
    ''' CommandList rule as LoadIndicatorGroup.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            Me.TabControl2.SelectedIndex = 2
            If TextBoxSearch.Text = "" Then
                Me.TreeViewSearch.Nodes.Clear()
            Else


                Me.TreeViewSearch.Nodes.Clear()
                Dim objIndyNode As TreeNode = Nothing
                FormStatus = PropertiesState.Loading
                Me.TreeViewSearch.BeginUpdate()
                For i As Integer = 1 To MainChart.TAGlobal.TechnicalGroups.Count
                    Dim objIndyGroup As IndicatorGroupProperty = MainChart.TAGlobal.TechnicalGroups(i - 1)

                    For Each objIndy As IndicatorProperty In objIndyGroup.Indicators
                        If InStr(objIndy.IndicatorSymbol, Me.TextBoxSearch.Text, CompareMethod.Text) > 0 OrElse InStr(objIndy.IndicatorName, Me.TextBoxSearch.Text, CompareMethod.Text) > 0 Then
                            objIndyNode = Me.TreeViewSearch.Nodes.Add(objIndy.IndicatorSymbol, (objIndy.IndicatorName))
                            If MainChart.CommandList.GetCommand("." & objIndy.IndicatorSymbol) = "" Then
                                objIndyNode.Text &= " (Optional)"
                                objIndyNode.ForeColor = Color.Gray
                                objIndyNode.Tag = "Disabled"
                            End If
                        End If
                    Next

                Next
                Me.TreeViewSearch.Sort()
                Me.TreeViewSearch.EndUpdate()
                FormStatus = PropertiesState.Ready

                Me.TreeViewSearch.ExpandAll()
                Me.TreeViewSearch.Focus()
                ' Focus is handed back to the search box last so the user can keep typing.
                Me.TextBoxSearch.Focus()

            End If
        Catch ex As Exception
        End Try
    End Sub


    Private Sub TabControl2_MouseHover(sender As Object, e As EventArgs) Handles TabControl2.MouseHover
        TabControl2.Focus()
    End Sub

    ''' <summary>
    ''' Each key press starts Timer1. Its Tick event runs the search and then stops the timer, so
    ''' the search runs once per timer start rather than on every key.
    ''' </summary>
    Private Sub TextBoxSearch_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBoxSearch.KeyDown
        Timer1.Start()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Button1_Click(sender, New EventArgs())
        Timer1.Stop()
    End Sub

    ''' <summary>
    ''' When the list panel is shown, the form's width covers the list and edit panels plus 15
    ''' pixels. When it is hidden, the width shrinks to the right edge of cmbSource plus 15 pixels.
    ''' </summary>
    Private Sub PanelListIndy_VisibleChanged(sender As Object, e As EventArgs) Handles PanelListIndy.VisibleChanged
        If PanelListIndy.Visible Then
            Me.Width = PanelListIndy.Width + PanelEdit.Width + 15
        Else
            Me.Width = cmbSource.Right + 15
        End If
    End Sub

End Class
