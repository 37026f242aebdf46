''' <summary>
''' Lets the user edit the vertical scale of one StockChart panel: max, min, minor and major tick,
''' auto scaling, scale type and title display. RefreshPanelList fills ListBoxPanel with the active
''' chart's panels. Each change of selection reads that panel's values back from MainChart through
''' RefreshPanelValue and SetValue. Edits from the +/- buttons, the Enter key and the option
''' controls go through UpdateScaleValue or AutoUpdateValue to MainChart.UpdateScale. The text
''' boxes' Tag properties hold shared state: the last accepted max and min, and the step used by the
''' tick buttons. MainChart must be set before the list is filled or any control is used.
''' </summary>
Public Class frmAdjustScale2
    Inherits MasterForm

    Protected Friend m_LimitMax As Double
    Protected Friend m_LimitMin As Double
    ''' <summary>
    ''' Every handler and RefreshPanelList read and write the chart through this property, so it
    ''' must be assigned before the form is used.
    ''' </summary>
    Public Property MainChart() As StockChart

    Public Sub New()
        InitializeComponent()
        pnlClient = Panel1
    End Sub

    ''' <summary>
    ''' Loads one panel's scale into the controls and ends with UpdateTag, so the max and min Tags
    ''' match what is shown. Max and min are shown with two decimals, so a max of 12.345 appears as
    ''' 12.35, and 12.35 is also the value restored after an invalid edit.
    ''' </summary>
    Protected Friend Sub SetValue(ByVal Max As Double, ByVal Min As Double, ByVal Inc As Double, ByVal MajorUnit As Double, ByVal AutoScale As Boolean, ByVal ScaleStyle As Panel.UserScaleType, ByVal DisplayTitle As Boolean)
        Try
            ' Fill parameter into dialog
            txtMax.Text = Max.ToString("0.00")
            txtMin.Text = Min.ToString("0.00")
            txtInc.Text = Inc.ToString()

            ' An empty or unset Tag is set to 0 here. The step sizes below then replace it.
            If Not IsNumeric(txtInc.Tag) AndAlso txtInc.Tag = "" Then
                txtInc.Tag = 0
            End If
            If Not IsNumeric(txtIncMajor.Tag) AndAlso txtIncMajor.Tag = "" Then
                txtIncMajor.Tag = 0
            End If

            ' The tick buttons step by a tenth of the tick, never less than 0.01. A tick of 0.5
            ' gives a step of 0.05, and a tick of 0.05 gives 0.01.
            If (Inc * 0.1) >= 0.01 Then
                txtInc.Tag = Inc * 0.1
            Else
                txtInc.Tag = 0.01
            End If

            If (MajorUnit * 0.1) >= 0.01 Then
                txtIncMajor.Tag = MajorUnit * 0.1
            Else
                txtIncMajor.Tag = 0.01
            End If
            txtIncMajor.Text = MajorUnit.ToString()

            cbAuto.Checked = AutoScale


            ' Setting one radio button clears the others in its group, so GetScaleType later reads
            ' back this same style.
            Select Case ScaleStyle
                Case Panel.UserScaleType.Linear
                    rdLinear.Checked = True
                Case Panel.UserScaleType.Log
                    rdLog.Checked = True
                Case Panel.UserScaleType.PChange
                    rdPChange.Checked = True
                Case Panel.UserScaleType.PChangeByTic
                    rdPChangeTic.Checked = True
            End Select

            cbTitle.Checked = DisplayTitle

            ' This parse succeeds because max and min were just written from Doubles.
            UpdateTag()
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub

    Public Sub SetLimit(ByVal LimitMax As Double, ByVal LimitMin As Double)
        Me.m_LimitMax = LimitMax
        Me.m_LimitMin = LimitMin
    End Sub

    Private Sub AutoUpdateValue()
        ' Unlike UpdateScaleValue, this passes the boxes without validation and then redraws the
        ' chart.
        MainChart.UpdateScale(CDbl(txtMax.Text), CDbl(txtMin.Text), CDbl(txtInc.Text), CDbl(txtIncMajor.Text), cbAuto.Checked, GetScaleType())
        MainChart.RefreshDrawingGraph(False)
    End Sub

    Private Sub frmAdjustScale_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            ' The handlers are wired in code. The buttons' own Text ("+" or other) later tells the
            ' step handlers which direction to move.
            AddHandler rdLinear.Click, AddressOf ChangeScaleTypeClick
            AddHandler rdLog.Click, AddressOf ChangeScaleTypeClick
            AddHandler rdPChange.Click, AddressOf ChangeScaleTypeClick
            AddHandler rdPChangeTic.Click, AddressOf ChangeScaleTypeClick
            AddHandler cbAuto.Click, AddressOf AutoUpdateClick
            AddHandler cbTitle.Click, AddressOf DisplayTitleClick
            AddHandler btnIncInc.Click, AddressOf ChangeTextValueTickClick
            AddHandler btnDecInc.Click, AddressOf ChangeTextValueTickClick

            AddHandler btnIncMax.Click, AddressOf ChangeTextValueClick
            AddHandler btnDecMax.Click, AddressOf ChangeTextValueClick
            AddHandler btnIncMin.Click, AddressOf ChangeTextValueClick
            AddHandler btnDecMin.Click, AddressOf ChangeTextValueClick
            AddHandler btnIncMajor.Click, AddressOf ChangeTextValueTickClick
            AddHandler btnDecMajor.Click, AddressOf ChangeTextValueTickClick

            AddHandler txtMax.GotFocus, AddressOf TextGotFocus
            AddHandler txtMin.GotFocus, AddressOf TextGotFocus
            AddHandler txtInc.GotFocus, AddressOf TextGotFocus
            AddHandler txtIncMajor.GotFocus, AddressOf TextGotFocus

            AddHandler txtMax.KeyDown, AddressOf TextKeyDown
            AddHandler txtMin.KeyDown, AddressOf TextKeyDown
            AddHandler txtInc.KeyDown, AddressOf TextKeyDown
            AddHandler txtIncMajor.KeyDown, AddressOf TextKeyDown

            AddHandler txtMax.KeyPress, AddressOf TextKeyPress
            AddHandler txtMin.KeyPress, AddressOf TextKeyPress
            AddHandler txtInc.KeyPress, AddressOf TextKeyPress
            AddHandler txtIncMajor.KeyPress, AddressOf TextKeyPress

            AddHandler btnUp.Click, AddressOf ChangeYPanelClick
            AddHandler btnDown.Click, AddressOf ChangeYPanelClick

            Me.userResizable = False

        Catch ex As Exception
        End Try
    End Sub

    Private Sub ListBoxPanel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBoxPanel.SelectedIndexChanged
        RefreshPanelValue()

    End Sub

    ''' <summary>
    ''' Reads the selected panel's values from the chart rather than from the boxes, so any value
    ''' the chart recomputed shows up here. It also makes that panel the active one, which
    ''' DisplayTitleClick later writes to.
    ''' </summary>
    Private Sub RefreshPanelValue()

        SetValue(MainChart.GetChartPanelMax(Me.ListBoxPanel.SelectedIndex), MainChart.GetChartPanelMin(Me.ListBoxPanel.SelectedIndex), MainChart.GetChartPanelTick(Me.ListBoxPanel.SelectedIndex), MainChart.GetChartPanelMajorTick(Me.ListBoxPanel.SelectedIndex), MainChart.ActiveChart.Panels(ListBoxPanel.SelectedIndex).AutoScale, MainChart.ActiveChart.Panels(ListBoxPanel.SelectedIndex).ScaleType, MainChart.ActiveChart.Panels(ListBoxPanel.SelectedIndex).DisplayPanelTitle)
        MainChart.ActiveChart.ActivePanelIndex = Me.ListBoxPanel.SelectedIndex

        ' Only the first panel shows the scale type choices and cannot be resized. Every other
        ' panel hides the choices and shows the resize buttons.
        If MainChart.ActiveChart.ActivePanelIndex = 0 Then
            Me.gbScaleType.Visible = True
            btnUp.Visible = False
            btnDown.Visible = False

        ElseIf MainChart.ActiveChart.ActivePanelIndex < MainChart.ActiveChart.Panels.Count - 1 Then
            Me.gbScaleType.Visible = False
            btnUp.Visible = True
            btnDown.Visible = True
        Else
            Me.gbScaleType.Visible = False
            btnUp.Visible = True
            btnDown.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' These Tags are the values that ShowInvalid and UpdateScaleValue restore when an edit is
    ''' rejected.
    ''' </summary>
    Private Sub UpdateTag()
        ' Assign the data into textbox tag.
        txtMax.Tag = Decimal.Parse(txtMax.Text)
        txtMin.Tag = Decimal.Parse(txtMin.Text)
    End Sub

    Private Sub FocusTextBox(ByVal Sender As TextBox)
        Sender.SelectionStart = 0
        Sender.SelectionLength = Sender.Text.Length
    End Sub

    ''' <summary>
    ''' Puts back the last accepted value from Tag, which is reliable for max and min. For the tick
    ''' boxes Tag holds the step size.
    ''' </summary>
    Private Sub ShowInvalid(ByVal Sender As TextBox)
        MsgBox("Invalid numeric.", MsgBoxStyle.Exclamation, "Warning")
        Sender.Text = Sender.Tag
    End Sub

    ''' <summary>
    ''' Called after a box changes. Max may equal min but not cross it, and both ticks must be above
    ''' zero. When a check fails, the changed box is restored and selected, and the chart is left
    ''' untouched. For example, if max is 100 and min is 120 and Enter is pressed in max, the
    ''' warning shows and max reverts to its Tag.
    ''' </summary>
    Private Sub UpdateScaleValue(ByVal Sender As TextBox)
        Dim nOther As Decimal
        ' The callers pass a numeric sender. Another box left with text that is not a number
        ' takes back its last accepted value: max and min from Tag, the ticks from the chart.
        If Not Decimal.TryParse(txtMax.Text, nOther) Then txtMax.Text = txtMax.Tag
        If Not Decimal.TryParse(txtMin.Text, nOther) Then txtMin.Text = txtMin.Tag
        If Not IsNumeric(txtInc.Text) Then txtInc.Text = MainChart.GetChartPanelTick(Me.ListBoxPanel.SelectedIndex).ToString()
        If Not IsNumeric(txtIncMajor.Text) Then txtIncMajor.Text = MainChart.GetChartPanelMajorTick(Me.ListBoxPanel.SelectedIndex).ToString()
        ' The minimum value cannot exceed the maximum value; greater (or equal) min cannot be change more than maximum value.
        If Sender Is txtMax Then
            If Decimal.Parse(txtMax.Text) < Decimal.Parse(txtMin.Text) Then
                ' Display error an restore last value
                MsgBox("Invalid max value.", MsgBoxStyle.Exclamation, "Warning")
                Sender.Text = Sender.Tag
                FocusTextBox(Sender)
                Exit Sub ' Break the operator.
            End If
        ElseIf Sender Is txtMin Then
            If Decimal.Parse(txtMin.Text) > Decimal.Parse(txtMax.Text) Then
                ' Display error an restore last value
                MsgBox("Invalid min value.", MsgBoxStyle.Exclamation, "Warning")
                Sender.Text = Sender.Tag
                FocusTextBox(Sender)
                Exit Sub ' Break the operator
            End If
        ElseIf Sender Is txtInc Then
            If Decimal.Parse(txtInc.Text) <= 0 Then
                ' Negative or zero value are not allowed.
                MsgBox("Invalid minor tick value.", MsgBoxStyle.Exclamation, "Warning")
                Sender.Text = MainChart.GetChartPanelTick(Me.ListBoxPanel.SelectedIndex).ToString()
                FocusTextBox(Sender)
                Exit Sub ' Break the operator.
            End If

        ElseIf Sender Is txtIncMajor Then
            If Decimal.Parse(txtIncMajor.Text) <= 0 Then
                ' Negative or zero value are not allowed.
                MsgBox("Invalid major tick value.", MsgBoxStyle.Exclamation, "Warning")
                Sender.Text = MainChart.GetChartPanelMajorTick(Me.ListBoxPanel.SelectedIndex).ToString()
                FocusTextBox(Sender)
                Exit Sub ' Break the operator.
            End If
        End If

        ' Update value to chart
        MainChart.UpdateScale(CDbl(txtMax.Text), CDbl(txtMin.Text), CDbl(txtInc.Text), CDbl(txtIncMajor.Text), cbAuto.Checked, GetScaleType())

        ' This runs only after the chart accepted the values, so the Tags track the last good max
        ' and min.
        UpdateTag()
    End Sub

    Private Function GetScaleType() As Panel.UserScaleType
        If rdLinear.Checked Then
            Return Panel.UserScaleType.Linear
        ElseIf rdLog.Checked Then
            Return Panel.UserScaleType.Log
        ElseIf rdPChange.Checked Then
            Return Panel.UserScaleType.PChange
        ElseIf rdPChangeTic.Checked Then
            Return Panel.UserScaleType.PChangeByTic
        End If
        ' If no option is checked, Nothing yields the enum's zero value.
        Return Nothing 'never happen
    End Function

    Private Sub MoveListIndexUp()
        ' Changing SelectedIndex raises SelectedIndexChanged, so moving the selection also reloads
        ' the boxes for the new panel.
        If ListBoxPanel.SelectedIndex > 0 Then
            ListBoxPanel.SelectedIndex -= 1
        End If

    End Sub

    Private Sub MoveListIndexDown()
        If ListBoxPanel.SelectedIndex < ListBoxPanel.Items.Count - 1 Then
            ListBoxPanel.SelectedIndex += 1
        End If

    End Sub

    ''' <summary>
    ''' Steps max or min up when sType is "+", and down for any other text. The box is converted to
    ''' a number for the arithmetic. Auto scaling is then turned off, so the chart keeps the manual
    ''' value.
    ''' </summary>
    Private Sub ChangeTextValue(ByVal Sender As TextBox, ByVal sType As String)
        Dim nVal As Double = 0
        If Sender.Text = "" OrElse Not IsNumeric(Sender.Text) Then Exit Sub
        ' The step for max and min is the major tick. When that box is empty or not numeric, the
        ' step is 5% of the current value, so 200 steps by 10.
        If IsNumeric(Me.txtIncMajor.Text) Then
            nVal = CDbl(txtIncMajor.Text)
        Else
            nVal = CDbl(Sender.Text) * 5 / 100
        End If
        If sType = "+" Then
            Sender.Text += nVal
        Else
            Sender.Text -= nVal
        End If
        cbAuto.Checked = False
        UpdateScaleValue(Sender)
    End Sub

    Private Sub ChangeTextValueTick(ByVal Sender As TextBox, ByVal sType As String)
        Dim nVal As Double = 0
        If Sender.Text = "" OrElse Not IsNumeric(Sender.Text) Then Exit Sub
        ' A zero Tag comes from ChangeScaleTypeClick. The box is then set to 0, which
        ' UpdateScaleValue rejects, restoring the chart's own tick.
        If Sender.Tag <> 0 Then  'Skip to update scale if tick is set too small.
            nVal = CDbl(Sender.Tag)
        End If
        If Not nVal = 0 Then
            ' With a tick of 0.5 its Tag is 0.05, so "+" gives 0.55. That new value is checked,
            ' but the step itself stays the same until SetValue runs again.
            If sType = "+" Then
                Sender.Text += nVal
            Else
                Sender.Text -= nVal
            End If
        Else
            Sender.Text = 0
        End If
        cbAuto.Checked = False
        UpdateScaleValue(Sender)
    End Sub

    Private Sub ChangeScaleTypeClick(ByVal sender As Object, ByVal e As System.EventArgs)

        ' A change of scale type switches to auto scaling and clears both tick steps. The reload
        ' in AutoUpdateClick then recomputes the steps from the chart.
        cbAuto.Checked = True

        Me.txtInc.Tag = 0
        Me.txtIncMajor.Tag = 0

        AutoUpdateClick(sender, e)

    End Sub

    Private Sub AutoUpdateClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The chart is updated first, and only then are its resulting values read back into the
        ' boxes.
        AutoUpdateValue()
        RefreshPanelValue()


    End Sub

    Private Sub DisplayTitleClick(ByVal Sender As Object, ByVal e As System.EventArgs)
        ' Applies to the active panel, which RefreshPanelValue set to the selected list entry.
        MainChart.ActiveChart.ActivePanel.DisplayPanelTitle = cbTitle.Checked
        MainChart.UpdatePanelTitle(True)

    End Sub

    Private Sub ChangeTextValueTickClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender Is btnIncInc OrElse sender Is btnDecInc Then
            ' The button text is passed as the direction, so "+" steps up.
            ChangeTextValueTick(txtInc, CType(sender, Button).Text)
        ElseIf sender Is btnIncMajor OrElse sender Is btnDecMajor Then
            ChangeTextValueTick(txtIncMajor, CType(sender, Button).Text)
        End If

    End Sub

    Private Sub ChangeTextValueClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Btn As Button = CType(sender, Button)
        If Btn Is btnIncMax OrElse Btn Is btnDecMax Then
            ChangeTextValue(txtMax, Btn.Text)
        Else
            ChangeTextValue(txtMin, Btn.Text)
        End If
    End Sub

    Private Sub TextGotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        FocusTextBox(CType(sender, TextBox))
    End Sub

    Private Sub TextKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Arrow keys in any value box move through the panel list instead of the caret.
        e.SuppressKeyPress = False 'false to prevent beep message
        If e.KeyCode = Keys.Up Then
            MoveListIndexUp()
        ElseIf e.KeyCode = Keys.Down Then
            MoveListIndexDown()
        End If
    End Sub
    Private Sub TextKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim Txt As TextBox = CType(sender, TextBox)
        ' Enter (character code 13) commits the box. A non-numeric entry gets a warning and its
        ' Tag value back. Any other key turns off auto scaling.
        If Asc(e.KeyChar) = Keys.Enter Then
            If IsNumeric(Txt.Text) Then
                cbAuto.Checked = False
                UpdateScaleValue(Txt)
            Else
                ShowInvalid(Txt)
            End If
            FocusTextBox(Txt)
        Else
            cbAuto.Checked = False
        End If
    End Sub

    Private Sub ChangeYPanelClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The same amount of 20 is passed to the chart for both directions.
        Dim nScale As Integer = 20
        Dim Btn As Button = CType(sender, Button)

        If Btn Is btnUp Then
            MainChart.ResizePanelUp(ListBoxPanel.SelectedIndex, nScale)

        ElseIf Btn Is btnDown Then
            MainChart.ResizePanelDown(ListBoxPanel.SelectedIndex, nScale)

        End If
    End Sub

    Public Sub RefreshPanelList()
        Me.ListBoxPanel.Items.Clear()
        ' The list is rebuilt after the chart's RecyclePanel call, one entry per panel, so list
        ' index and panel index stay equal.
        MainChart.ActiveChart.RecyclePanel()
        Dim intOwnerID As Short
        For intOwnerID = 0 To MainChart.ActiveChart.Panels.Count - 1
            Me.ListBoxPanel.Items.Add("Panel " & CInt(intOwnerID))
        Next
        ' Selecting the chart's active panel loads its values through SelectedIndexChanged
        ' whenever the index changes.
        Me.ListBoxPanel.SelectedIndex = MainChart.ActiveChart.ActivePanelIndex
    End Sub
End Class
