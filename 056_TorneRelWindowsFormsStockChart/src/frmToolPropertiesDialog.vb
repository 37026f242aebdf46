' Lets the user view and edit the properties of the chart's active drawing tool. MainChart must be
' set first, since every handler reads it without a null check. RefreshToolProperties captures the
' active tool, shows or hides controls by tool type and capability flags, and loads the tool's
' values into them. btnApply_Click checks the inputs, writes them back to the tool, repositions it
' through the chart control and redraws it. btnSave_Click and btnDefault_Click store or reset
' per-type settings in the chart's tool configurations. Parameter values live in a SortedList that
' the list box mirrors, and a flag set by the date pickers decides whether Apply recomputes the
' tool's record positions.
Imports TorneRel.Libraries.TechnicalAnalysis
Imports TorneRel.Libraries.TechnicalAnalysis.mdlGlobal
Imports System.Globalization


Public Class frmToolPropertiesDialog
    Inherits MasterForm

    ''' <summary>
    ''' The chart whose active tool is edited. The FormClosed handler, RefreshToolProperties and all
    ''' button handlers dereference it, so it must be assigned before the form is shown or
    ''' refreshed.
    ''' </summary>
    Public Property MainChart() As StockChart
        Get
            Return _MainChart

        End Get

        Set(ByVal value As StockChart)
            _MainChart = value
        End Set

    End Property
    Dim _MainChart As StockChart

    ''' <summary>
    ''' The tool being edited. Only RefreshToolProperties assigns it, and only when the chart has an
    ''' active tool. The apply, save, default and snap-type handlers read it, so
    ''' RefreshToolProperties must run before any of them.
    ''' </summary>
    Private tl As Tool


    Private Sub frmToolPropertiesDialog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Returns focus to the chart on close, so keyboard input goes back to it and not to
        ' whichever window is next.
        _MainChart.Select()
    End Sub
    Private Sub frmToolPropertiesDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        pnlClient = Panel1
        userResizable = False
    End Sub
    ''' <summary>
    ''' Index is zero-based. After RefreshToolProperties has removed the parameter tab, only index 0
    ''' exists, and SelectTab(1) throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub ShowTab(ByVal Index As Integer)
        TabControl1.SelectTab(Index)
    End Sub
    ''' <summary>
    ''' Parses with the en-US culture whatever the machine culture is, so "3/4/2020"-style strings
    ''' read month first. NoCurrentDateDefault makes a time-only string take the default date
    ''' instead of today's date. On a parse failure the error is logged and the function returns the
    ''' default Date value, because ConvertDate is never assigned.
    ''' </summary>
    Private Function ConvertDate(ByVal strDate As String) As Date
        Try
            Dim provider As IFormatProvider = New CultureInfo("en-US", False)
            ConvertDate = Date.Parse(strDate, provider, DateTimeStyles.NoCurrentDateDefault)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + _
                               System.Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + _
                               ex.Message + ", " + _
                               GetErrorLineNumber(ex), Nothing)
        End Try
    End Function
    ''' <summary>
    ''' Loads the current active tool into the form. It must be called each time the dialog is about
    ''' to show a tool. If the chart has no active tool, it returns at once and leaves tl and every
    ''' control as they were.
    ''' </summary>
    Public Sub RefreshToolProperties()
        If _MainChart.ActiveChart.ActiveTool Is Nothing Then
            Exit Sub
        End If
        tl = _MainChart.ActiveChart.ActiveTool
        ' Save and Default are offered only when the chart has a config path and loaded
        ' configurations. Otherwise both config items are cleared and the buttons hidden, so
        ' btnSave_Click and btnDefault_Click can only run when ToolConfigurations exists.
        If _MainChart.ConfigPath <> "" AndAlso Not _MainChart.ToolConfigurations Is Nothing Then
            btnDefault.Visible = True
            btnSave.Visible = True
            ToolDefaultItem = _MainChart.ToolConfigurations.GetDefaultToolItem(tl.ToolType)
            ToolCustomItem = _MainChart.ToolConfigurations.GetCustomToolItem(tl.ToolType)
        Else
            ToolDefaultItem = Nothing
            ToolCustomItem = Nothing
            btnDefault.Visible = False
            btnSave.Visible = False
        End If
        lblStartDate.Visible = tl.AllowAdjustStartEndDate
        lblEndDate.Visible = tl.AllowAdjustStartEndDate
        dtStartDate.Visible = tl.AllowAdjustStartEndDate
        dtEndDate.Visible = tl.AllowAdjustStartEndDate
        If tl.AllowAdjustStartEndDate Then
            ' Record numbers become date strings through the chart and come back as dates through
            ' ConvertDate. Setting these pickers raises ValueChanged, which sets PeriodChanged;
            ' that is why the flag is reset at the end of this method.
            dtStartDate.Value = ConvertDate(_MainChart.GetDateByRecord(tl.StartRecord))
            dtEndDate.Value = ConvertDate(_MainChart.GetDateByRecord(tl.EndRecord))
        End If
        txtStartValue.Visible = tl.AllowAdjustStartEndValue
        txtEndValue.Visible = tl.AllowAdjustStartEndValue
        lblStartValue.Visible = tl.AllowAdjustStartEndValue
        lblEndValue.Visible = tl.AllowAdjustStartEndValue
        ' FiboPro shows a third value box, filled from the chart object's "Y3" property, and
        ' relabels the three boxes A, B and C. Every other type restores the default labels,
        ' because the same form instance may have shown a FiboPro tool before.
        If tl.ToolType = LineStudy.FiboPro Then
            lblEndValue2.Visible = True
            txtEndValue2.Visible = True
            txtEndValue2.Text = _MainChart.AxStockChartX1.GetObjectProp(606, tl.ToolName, "Y3")
            lblStartValue.Text = "     A"
            lblEndValue.Text = "     B"
            lblEndValue2.Text = "     C"
        Else
            lblEndValue2.Visible = False
            txtEndValue2.Visible = False
            lblStartValue.Text = "StartValue"
            lblEndValue.Text = "EndValue"
            lblEndValue2.Text = "EndValue 2"
        End If
        If tl.AllowAdjustStartEndDate Then

        End If
        ' For Horizontal only the start value is editable; Apply copies it into EndValue as well.
        If tl.ToolType = LineStudy.Horizontal Then
            txtEndValue.Visible = False
            lblEndValue.Visible = False
        End If
        If tl.ToolType = LineStudy.Vertical Then
            PanelValue.Visible = False
        End If

        ' The checkbox is tied to DisplayStartValue when the tool allows it, and otherwise to
        ' DisplayValue, matching how Apply writes it back. The Try block below sets Checked again,
        ' keyed on Horizontal instead, and that later value is the one shown.
        If tl.AllowDisplayStartValue Then
            chkDisplayStartValue.Visible = True
            chkDisplayStartValue.Checked = tl.DisplayStartValue
        Else
            chkDisplayStartValue.Visible = True
            chkDisplayStartValue.Checked = tl.DisplayValue
        End If
        ' The font colour and font size are read in their own blocks, so a bad value there does
        ' not skip the other fields. A FontSize outside the 5 to 30 range of NumericUpDown1 is
        ' held to that range.
        Try
            ' An exception from any of these properties skips only the rest of this block; the
            ' colour, size and visibility steps below still run.
            chkDisplayPLValue.Checked = tl.Display_PL_Value
            chkDisplayAlignRight.Checked = tl.Display_TEXT_Right
            If tl.ToolType = LineStudy.Horizontal Then
                chkDisplayStartValue.Checked = tl.DisplayStartValue
            Else
                chkDisplayStartValue.Checked = tl.DisplayValue
            End If

        Catch ex As Exception

        End Try
        Try
            PanelFontColor.BackColor = ColorTranslator.FromHtml(tl.FontColor)
        Catch ex As Exception

        End Try
        Try
            ' Worked case for the clamp: a FontSize of 40 gives Min(30, 40) = 30, and Max(5, 30)
            ' keeps 30. A FontSize that CDec cannot convert is swallowed, and the control keeps
            ' its previous value.
            NumericUpDown1.Value = Math.Max(NumericUpDown1.Minimum, Math.Min(NumericUpDown1.Maximum, CDec(tl.FontSize)))
        Catch ex As Exception

        End Try
        ' Sets the default visibility for the align-right box; the chain below may hide it again.
        If tl.ToolType = LineStudy.TrendLine Then
            chkDisplayAlignRight.Visible = False
        Else
            chkDisplayAlignRight.Visible = True
        End If
        ' Restored to visible on every refresh, because the Vertical and AnnoTationText branches
        ' hide them and the form may be reused for another tool.
        GroupBox1.Visible = True
        btnColor.Visible = True
        ' Hides the display options that do not apply to each group of tool types. Types not
        ' listed here keep the defaults set above.
        If tl.ToolType = LineStudy.TironLevels _
            OrElse tl.ToolType = LineStudy.RaffRegress _
            OrElse tl.ToolType = LineStudy.FiboArc _
            OrElse tl.ToolType = LineStudy.SpeedLine _
            OrElse tl.ToolType = LineStudy.FiboArc _
            OrElse tl.ToolType = LineStudy.FiboFan _
            OrElse tl.ToolType = LineStudy.FiboTime _
            OrElse tl.ToolType = LineStudy.GannFan Then
            chkDisplayAlignRight.Visible = False
            chkDisplayPLValue.Visible = False
        ElseIf tl.ToolType = LineStudy.Ellipse _
        OrElse tl.ToolType = LineStudy.Rectangle OrElse tl.ToolType = LineStudy.AndrewPitchFork _
            OrElse tl.ToolType = LineStudy.WaveAB OrElse tl.ToolType = LineStudy.WaveNumber Then
            chkDisplayAlignRight.Visible = False
            chkDisplayPLValue.Visible = False
            chkDisplayStartValue.Visible = False

        ElseIf tl.ToolType = LineStudy.ErrorChannel _
         OrElse tl.ToolType = LineStudy.Quadrant Then
            chkDisplayAlignRight.Visible = False
            chkDisplayPLValue.Visible = False
        ElseIf tl.ToolType = LineStudy.Horizontal OrElse tl.ToolType = LineStudy.FiboPro Then
            chkDisplayAlignRight.Visible = False
        ElseIf tl.ToolType = LineStudy.Vertical Then
            chkDisplayAlignRight.Visible = False
            chkDisplayPLValue.Visible = False
            GroupBox1.Visible = False
            chkDisplayStartValue.Visible = False
        ElseIf tl.ToolType = LineStudy.AnnoTationText Then
            chkDisplayAlignRight.Visible = False
            chkDisplayPLValue.Visible = False
            chkDisplayStartValue.Visible = False
            btnColor.Visible = False
        End If
        If tl.AllowAdjustStartEndValue Then
            ' The value boxes are filled from the chart control's object, looked up by the tool's
            ' name, not from the tool's StartValue and EndValue properties.
            txtStartValue.Text = _MainChart.AxStockChartX1.GetObjectStartValue(604, tl.ToolName)
            txtEndValue.Text = _MainChart.AxStockChartX1.GetObjectEndValue(604, tl.ToolName)
        End If

        chkLeftExtension.Visible = tl.AllowExtendLeft
        chkLeftExtension.Checked = tl.ExtLeft
        chkRightExtension.Visible = tl.AllowExtendRight
        chkRightExtension.Checked = tl.ExtRight
        btnColor.BackColor = tl.LineColor
        ' LineWeight counts from 1 while the combo index counts from 0, so weight 1 selects item
        ' 0. Apply and Save add 1 back.
        cmbSize.SelectedIndex = tl.LineWeight - 1
        If tl.AllowSnap Then
            grpSnapPrice.Visible = tl.AllowSnap
            cmbSnapType.Items.Clear()
            ' FiboRet and FiboPro list only None and Custom, so SnapCustom maps to index 1 and any
            ' other SnapType is used as the index as it stands. The other types list four entries,
            ' and SnapType is used directly as the index. Apply tells the two lists apart by their
            ' item count.
            If tl.ToolType = LineStudy.FiboRet _
            OrElse tl.ToolType = LineStudy.FiboPro Then
                cmbSnapType.Items.Add("None")
                cmbSnapType.Items.Add("Custom")
                If tl.SnapType = Tool.SnapTypes.SnapCustom Then
                    cmbSnapType.SelectedIndex = 1
                Else
                    cmbSnapType.SelectedIndex = tl.SnapType
                End If
            Else
                cmbSnapType.Items.Add("None")
                cmbSnapType.Items.Add("Shadow")
                cmbSnapType.Items.Add("Body")
                cmbSnapType.Items.Add("Custom")
                cmbSnapType.SelectedIndex = tl.SnapType
                cmbSnapType.Enabled = True
            End If

            grpSnapCustom.Visible = tl.SnapType = Tool.SnapTypes.SnapCustom
            ' A custom value of 0 counts as unset and is seeded from the tool's current start or
            ' end value, so the snap boxes open with real prices. A custom value of exactly 0 is
            ' therefore replaced as well.
            If tl.StartValueCustom = 0 Then tl.StartValueCustom = tl.StartValue
            If tl.EndValueCustom = 0 Then tl.EndValueCustom = tl.EndValue
            txtStartValueSnap.Text = tl.StartValueCustom
            txtEndValueSnap.Text = tl.EndValueCustom
        Else
            grpSnapPrice.Visible = False
        End If
        cmbStyle.SelectedIndex = tl.LineStyle

        ' Keeps a reference to the parameter tab so it can be removed for tools without options
        ' and added back later. It is only captured while the tab is present.
        If TabControl1.TabPages.Count > 1 Then
            tpParam = TabControl1.TabPages(1)
        End If

        ' With no method choice and no parameters, the second tab has nothing to show, so it is
        ' removed and a "no options" label is shown instead.
        If Not tl.AllowMethod AndAlso tl.Params.Count = 0 Then
            lblNoOptions.Visible = True
            lblMethod.Visible = False
            cmbMethod.Visible = False

            pnlParam.Visible = False
            If TabControl1.TabPages.Count > 1 Then
                TabControl1.TabPages.RemoveAt(1)
            End If
        Else
            ' Re-adds the tab if an earlier refresh removed it. Add appends at the end, so with at
            ' most two tabs it lands back at index 1.
            If TabControl1.TabPages.Count <> 2 Then
                TabControl1.TabPages.Add(tpParam)
            End If

            lblNoOptions.Visible = False
            lblMethod.Visible = tl.AllowMethod
            cmbMethod.Visible = tl.AllowMethod
            cmbMethod.SelectedIndex = tl.MethodType
            If tl.Params.Count > 0 Then
                pnlParam.Visible = True
                ' Rebuilds SortValues from the tool's Params, dropping duplicates and sorting
                ' ascending. For example, Params 61.8, 38.2, 61.8 end up as 38.2, 61.8 in the list
                ' box.
                SortValues.Clear()
                For Each d As Double In tl.Params
                    If Not SortValues.ContainsKey(d) Then
                        SortValues.Add(d, d)
                    End If
                Next

                RefreshListParam()
            Else
                pnlParam.Visible = False
            End If
        End If
        ' Annotation text replaces the line size and style controls with a text box filled from
        ' strText.
        If tl.ToolType = LineStudy.AnnoTationText Then
            chkDisplayStartValue.Visible = False
            cmbSize.Visible = False
            cmbStyle.Visible = False
            Label6.Visible = False
            Label11.Visible = False

            lbstrText.Visible = True
            txtstrText.Visible = True
            txtstrText.Text = tl.strText
        Else
            cmbSize.Visible = True
            cmbStyle.Visible = True
            Label6.Visible = True
            Label11.Visible = True
            lbstrText.Visible = False
            txtstrText.Visible = False
        End If

        ' Reset after the pickers have been loaded, so only date edits the user makes afterwards
        ' cause Apply to recompute StartRecord and EndRecord.
        PeriodChanged = False
    End Sub
    Private tpParam As TabPage
    ''' <summary>
    ''' Redraws the list box from SortValues in key order. Apply and Save read the parameters from
    ''' the list box, so it must follow every change to SortValues.
    ''' </summary>
    Private Sub RefreshListParam()
        Dim d As Double
        lbParam.Items.Clear()
        For Each d In SortValues.Values
            lbParam.Items.Add(d)
        Next
    End Sub
    ''' <summary>
    ''' Parameter values, each stored with itself as key, so duplicates are rejected and iteration
    ''' is ascending. Every key added here is a Double, which keeps the non-generic comparisons
    ''' consistent.
    ''' </summary>
    Private SortValues As New SortedList
    ''' <summary>
    ''' Closes without applying anything; changes already applied through btnApply stay on the tool.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Per-type default and custom settings from the chart's configurations, loaded by
    ''' RefreshToolProperties. Both are Nothing when the chart has no config path.
    ''' </summary>
    Private ToolDefaultItem As ToolConfigItem
    Private ToolCustomItem As ToolConfigItem
    ''' <summary>
    ''' Only recolours the button; the tool receives the colour on Apply. The dialog result is not
    ''' checked, but Cancel leaves ColorDialog1.Color at the value set from the button, so the
    ''' colour stays the same.
    ''' </summary>
    Private Sub btnColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColor.Click
        Try
            If _MainChart.ActiveChart.ActiveTool Is Nothing Then Exit Sub
            ColorDialog1.AnyColor = False
            ColorDialog1.Color = btnColor.BackColor
            ColorDialog1.ShowDialog()
            btnColor.BackColor = ColorDialog1.Color
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + _
                          ex.Message + ", " + _
                          GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Each check that fails shows a warning and clears IsAllow. Nothing is written to the tool
    ''' unless every check passes.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Try
            Dim IsAllow As Boolean = False

            IsAllow = True
            If tl.AllowAdjustStartEndValue Then
                ' IsValidNumeric has already focused the bad box and shown its own warning before
                ' this second message appears.
                If Not IsValidNumeric(txtStartValue) OrElse Not IsValidNumeric(txtEndValue) Then
                    MessageBox.Show("Invalid start/end date", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    IsAllow = False
                End If
            End If
            ' This branch runs only when value editing is allowed and both boxes hold numbers. It
            ' checks the custom snap values and the date order, and rejects a zero-length tool.
            If tl.AllowAdjustStartEndValue AndAlso IsNumeric(txtStartValue.Text) _
                AndAlso IsNumeric(txtEndValue.Text) Then
                If Not tl.AllowSnap Then
                    IsAllow = True
                End If
                If tl.AllowSnap AndAlso tl.SnapType = Tool.SnapTypes.SnapCustom Then
                    If Not IsValidNumeric(txtStartValueSnap) OrElse Not IsValidNumeric(txtEndValueSnap) Then
                        IsAllow = False
                    End If
                End If
                If tl.AllowAdjustStartEndDate Then
                    ' Both dates are formatted as yyyy-MM-dd before comparison, so the time of day
                    ' in the pickers plays no part.
                    If GetDateValue(Format(dtStartDate.Value, "yyyy-MM-dd")) _
                       > GetDateValue(Format(dtEndDate.Value, "yyyy-MM-dd")) Then
                        MessageBox.Show("Invalid start/end date", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        IsAllow = False
                    End If
                End If
                ' A non-vertical tool with start and end on the same day and equal values would be
                ' a single point. For example, both values at 100 on the same day are rejected.
                If tl.ToolType <> LineStudy.Vertical AndAlso tl.AllowAdjustStartEndDate Then
                    If GetDateValue(Format(dtStartDate.Value, "yyyy-MM-dd")) _
                       = GetDateValue(Format(dtEndDate.Value, "yyyy-MM-dd")) _
                       AndAlso Val(txtStartValue.Text) = Val(txtEndValue.Text) Then
                        MessageBox.Show("Invalid start/end date or start/end value.", _
                                        "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        IsAllow = False
                    End If
                End If
            Else
                ' Tools without editable values still get the date-order check, except FiboArc.
                If tl.ToolType <> LineStudy.FiboArc AndAlso tl.AllowAdjustStartEndDate Then
                    If GetDateValue(Format(dtStartDate.Value, "yyyy-MM-dd")) _
                      > GetDateValue(Format(dtEndDate.Value, "yyyy-MM-dd")) Then
                        MessageBox.Show("Invalid start/end date", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        IsAllow = False
                    End If
                End If

            End If
            If IsAllow Then
                ' Records are recomputed only when a picker changed after the refresh. For minute
                ' and intraday charts the start is looked up at the beginning of its day and the
                ' end at its last second, so the whole end day is included. The date text is built
                ' unpadded, so month 3 and day 4 give "-3-4".
                If PeriodChanged Then
                    If _MainChart.ActiveChart.PeriodType = Chart.Period.Minute OrElse _
                     _MainChart.ActiveChart.PeriodType = Chart.Period.Intraday Then

                        tl.StartRecord = _MainChart.GetRecordByDate(CStr(dtStartDate.Value.Year) + "-" + CStr(dtStartDate.Value.Month) + "-" + CStr(dtStartDate.Value.Day), "yyyy-MM-dd 00:00:00")
                        tl.EndRecord = _MainChart.GetRecordByDate(CStr(dtEndDate.Value.Year) + "-" + CStr(dtEndDate.Value.Month) + "-" + CStr(dtEndDate.Value.Day), "yyyy-MM-dd 23:59:59")
                    Else

                        tl.StartRecord = _MainChart.GetRecordByDate(CStr(dtStartDate.Value.Year) + "-" + CStr(dtStartDate.Value.Month) + "-" + CStr(dtStartDate.Value.Day), "yyyy-MM-dd")
                        tl.EndRecord = _MainChart.GetRecordByDate(CStr(dtEndDate.Value.Year) + "-" + CStr(dtEndDate.Value.Month) + "-" + CStr(dtEndDate.Value.Day), "yyyy-MM-dd")
                    End If


                End If

                ' Horizontal tools copy the start value into EndValue so the line stays level.
                ' They skip SetObjectPosition and are moved only through RedrawLineStudy. Other
                ' tools pass positions to the control as their record numbers minus one.
                If tl.AllowAdjustStartEndValue Then
                    tl.StartValue = txtStartValue.Text
                    If tl.ToolType = LineStudy.Horizontal Then
                        tl.EndValue = txtStartValue.Text
                    Else
                        tl.EndValue = txtEndValue.Text

                    End If
                    If tl.ToolType <> LineStudy.Horizontal Then
                        _MainChart.AxStockChartX1.SetObjectPosition(604, tl.ToolName, (tl.StartRecord - 1), tl.StartValue, (tl.EndRecord - 1), tl.EndValue)
                        Try
                            If tl.ToolType = LineStudy.FiboPro Then
                                ' Y3Value is written only for FiboPro, inside its own Try, so a
                                ' bad third value does not stop the rest of Apply.
                                tl.Y3Value = txtEndValue2.Text
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                End If
                tl.LineStyle = cmbStyle.SelectedIndex
                tl.LineWeight = cmbSize.SelectedIndex + 1
                tl.LineColor = btnColor.BackColor
                If tl.AllowSnap Then
                    ' Four items means the full None/Shadow/Body/Custom list, so the index is
                    ' stored directly. With the two-item list, index 1 means SnapCustom and
                    ' anything else means None.
                    If cmbSnapType.Items.Count = 4 Then
                        tl.SnapType = cmbSnapType.SelectedIndex
                    ElseIf cmbSnapType.SelectedIndex = 1 Then
                        tl.SnapType = Tool.SnapTypes.SnapCustom
                    Else
                        tl.SnapType = Tool.SnapTypes.None
                    End If

                    ' The custom snap values are stored only when Custom is chosen; otherwise the
                    ' tool keeps its earlier custom values.
                    If tl.SnapType = Tool.SnapTypes.SnapCustom Then
                        tl.StartValueCustom = txtStartValueSnap.Text
                        tl.EndValueCustom = txtEndValueSnap.Text
                    End If
                End If
                ' Extension, method and display flags are written only where the tool allows them;
                ' otherwise the tool keeps its own values.
                If tl.AllowExtendLeft Then
                    tl.ExtLeft = chkLeftExtension.Checked
                End If
                If tl.AllowExtendRight Then
                    tl.ExtRight = chkRightExtension.Checked
                End If
                If tl.AllowMethod Then
                    tl.MethodType = cmbMethod.SelectedIndex
                End If


                ' Uses the same choice as RefreshToolProperties, so the checkbox writes back to
                ' the property it was loaded from.
                If tl.AllowDisplayStartValue Then
                    tl.DisplayStartValue = chkDisplayStartValue.Checked
                Else
                    tl.DisplayValue = chkDisplayStartValue.Checked
                End If
                Try
                    tl.Display_TEXT_Right = chkDisplayAlignRight.Checked
                    tl.Display_PL_Value = chkDisplayPLValue.Checked
                    ' ColorTranslator.ToHtml gives a colour name for named colours and "#RRGGBB"
                    ' for the rest. RefreshToolProperties reads this string back with FromHtml.
                    tl.FontColor = ColorTranslator.ToHtml(PanelFontColor.BackColor)
                    tl.FontSize = NumericUpDown1.Value
                Catch ex As Exception

                End Try
                ' Params are rebuilt from the list box, so the tool receives them unique and in
                ' ascending order.
                tl.Params.Clear()
                ' An empty text box does not clear the tool's text; the box is refilled from
                ' strText instead.
                If txtstrText.Text = "" Then
                    txtstrText.Text = tl.strText
                Else
                    tl.strText = txtstrText.Text
                End If
                Dim i As Integer
                For i = 0 To lbParam.Items.Count - 1
                    tl.Params.Add(lbParam.Items(i))
                Next
                ' The chart redraws the tool from its updated properties, and the control is then
                ' forced to repaint.
                _MainChart.RedrawLineStudy(tl, True)


                _MainChart.AxStockChartX1.Update()
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + _
                            System.Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + _
                            ex.Message + ", " + _
                            GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Focuses the box before the message, so after the user clicks OK the cursor is already in the
    ''' field to fix.
    ''' </summary>
    Private Function IsValidNumeric(ByVal sender As TextBox) As Boolean
        If Not IsNumeric(sender.Text) Then
            sender.Focus()
            MessageBox.Show("Invalid value", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Adds a number once. A duplicate is ignored silently and left in the box, while a valid new
    ''' value clears the box. Both IsNumeric and Double.Parse use the current culture. Focus returns
    ''' to the box in every case.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Try

            If IsNumeric(txtParam.Text) Then
                If Not SortValues.ContainsKey(Double.Parse(txtParam.Text)) Then
                    SortValues.Add(Double.Parse(txtParam.Text), Double.Parse(txtParam.Text))
                    RefreshListParam()
                    txtParam.Text = ""
                End If
            Else
                MessageBox.Show("Invalid value.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            txtParam.Focus()

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + _
                            System.Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + _
                            ex.Message + ", " + _
                            GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the selected value from both SortValues and the list box, which stay in the same
    ''' order, so no redraw is needed. The last remaining value cannot be removed.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Try
            If lbParam.SelectedIndex <> -1 Then
                Dim value As Double = lbParam.Items(lbParam.SelectedIndex)
                If lbParam.Items.Count > 1 Then
                    If SortValues.ContainsKey(value) Then
                        SortValues.Remove(Double.Parse(value))
                    End If
                    lbParam.Items.RemoveAt(lbParam.SelectedIndex)
                Else
                    MessageBox.Show("These tool requires a minimum of 1 parameter to draw.", "Warning", _
                        MessageBoxButtons.OK)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + _
                               System.Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + _
                               ex.Message + ", " + _
                               GetErrorLineNumber(ex), Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the custom snap boxes and hides the value panel when Custom is chosen: index 3 in the
    ''' four-item list, or index 1 in the FiboRet/FiboPro list. It also fires while
    ''' RefreshToolProperties fills the combo, so the panels follow the loaded snap type.
    ''' </summary>
    Private Sub cmbSnapType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSnapType.SelectedIndexChanged
        Try
            If (cmbSnapType.SelectedIndex = 3 AndAlso (tl.ToolType <> LineStudy.FiboRet _
                OrElse tl.ToolType <> LineStudy.FiboPro)) _
                OrElse (cmbSnapType.SelectedIndex = 1 AndAlso _
                        (tl.ToolType = LineStudy.FiboRet OrElse tl.ToolType = LineStudy.FiboPro)) Then
                grpSnapCustom.Visible = True
                PanelValue.Visible = False
            Else
                grpSnapCustom.Visible = False
                PanelValue.Visible = True
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + _
                               System.Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + _
                               ex.Message + ", " + _
                               GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' This handler and the next four let every key reach the box; numeric checks happen only on
    ''' Apply and Add.
    ''' </summary>
    Private Sub txtStartValue_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtStartValue.KeyDown
        e.SuppressKeyPress = False
    End Sub

    Private Sub txtEndValue_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtEndValue.KeyDown
        e.SuppressKeyPress = False
    End Sub

    Private Sub txtStartValueSnap_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtStartValueSnap.KeyDown
        e.SuppressKeyPress = False
    End Sub

    Private Sub txtEndValueSnap_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtEndValueSnap.KeyDown
        e.SuppressKeyPress = False
    End Sub

    Private Sub txtParam_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtParam.KeyDown
        e.SuppressKeyPress = False
    End Sub

    ''' <summary>
    ''' Stores the current control values as the custom settings for this tool type, creating and
    ''' registering an item the first time. It reads the controls, not the tool, so edits that were
    ''' never applied are saved too.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Try
            If ToolCustomItem Is Nothing Then
                ToolCustomItem = New ToolConfigItem
                ToolCustomItem.ToolType = tl.ToolType
                _MainChart.ToolConfigurations.CustomConfig.Add(ToolCustomItem)

            End If

            ToolCustomItem.LineColor = ColorTranslator.ToHtml(btnColor.BackColor)
            ToolCustomItem.LineStyle = cmbStyle.SelectedIndex
            ToolCustomItem.LineWeight = cmbSize.SelectedIndex + 1
            ToolCustomItem.ExtendLEFT = chkLeftExtension.Checked
            ToolCustomItem.ExtendRight = chkRightExtension.Checked
            If tl.AllowMethod Then
                ToolCustomItem.MethodType = cmbMethod.SelectedIndex
            End If
            ' For Horizontal, DisplayValueTEXT keeps its stored value; DisplayValue is written
            ' only for tools that allow a start-value display.
            If Not tl.ToolType = LineStudy.Horizontal Then
                ToolCustomItem.DisplayValueTEXT = chkDisplayStartValue.Checked
            End If
            ToolCustomItem.displayTextRight = chkDisplayAlignRight.Checked
            ToolCustomItem.showValuePL = chkDisplayPLValue.Checked
            ToolCustomItem.fontSizeValue = CStr(NumericUpDown1.Value)
            ToolCustomItem.FontColor = ColorTranslator.ToHtml(PanelFontColor.BackColor)
            If tl.AllowDisplayStartValue Then
                ToolCustomItem.DisplayValue = chkDisplayStartValue.Checked
            End If
            ToolCustomItem.Params.Clear()
            Dim i As Integer
            For i = 0 To lbParam.Items.Count - 1
                ToolCustomItem.Params.Add(lbParam.Items(i))
            Next
            ' The configuration is saved before the chart is told to send it; the message then
            ' names the tool type by its enum name.
            _MainChart.ToolConfigurations.Save()

            _MainChart.SendSaveChartToolConfig()
            MessageBox.Show("Save a tool options (color, style, size, parameters, display value) " + _
                " is completed." + vbCrLf + "These options will be affect when create new " + tl.ToolType.ToString() + ".", _
                "Save tool options", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + _
                            System.Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + _
                            ex.Message + ", " + _
                            GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Drops this type's custom settings and loads the defaults into the controls. The tool itself
    ''' changes only when Apply is pressed. The configuration without the custom item is saved at
    ''' the end.
    ''' </summary>
    Private Sub btnDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefault.Click
        Try
            If Not ToolCustomItem Is Nothing Then
                _MainChart.ToolConfigurations.CustomConfig.Remove(ToolCustomItem)
                ToolCustomItem = Nothing
            End If
            btnColor.BackColor = ColorTranslator.FromHtml(ToolDefaultItem.LineColor)
            cmbStyle.SelectedIndex = ToolDefaultItem.LineStyle
            cmbSize.SelectedIndex = ToolDefaultItem.LineWeight - 1
            chkDisplayPLValue.Checked = ToolDefaultItem.showValuePL
            chkDisplayAlignRight.Checked = ToolDefaultItem.displayTextRight
            NumericUpDown1.Value = ToolDefaultItem.fontSizeValue
            If ToolDefaultItem.ToolType = LineStudy.Horizontal Then
                chkDisplayStartValue.Checked = ToolDefaultItem.DisplayValue
            Else
                chkDisplayStartValue.Checked = ToolDefaultItem.DisplayValueTEXT
            End If

            chkLeftExtension.Checked = ToolDefaultItem.ExtendLEFT
            chkRightExtension.Checked = ToolDefaultItem.ExtendRight
            PanelFontColor.BackColor = ColorTranslator.FromHtml(ToolDefaultItem.FontColor)
            lbParam.Items.Clear()
            Dim i As Integer
            ' For these two types the list box gets fixed level values instead of the default
            ' item's Params.
            If ToolDefaultItem.ToolType = LineStudy.FiboRet Then
                Dim lstFiboRet As Generic.List(Of Double) = New Generic.List(Of Double)
                lstFiboRet.Add(0)
                lstFiboRet.Add(23.6)
                lstFiboRet.Add(38.2)
                lstFiboRet.Add(50)
                lstFiboRet.Add(61.8)
                lstFiboRet.Add(100)
                lbParam.Items.Add(0)
                lbParam.Items.Add(23.6)
                lbParam.Items.Add(38.2)
                lbParam.Items.Add(50)
                lbParam.Items.Add(61.8)
                lbParam.Items.Add(100)
            ElseIf ToolDefaultItem.ToolType = LineStudy.FiboPro Then
                Dim lstFiboPro As Generic.List(Of Double) = New Generic.List(Of Double)
                lstFiboPro.Add(0)
                lstFiboPro.Add(38.2)
                lstFiboPro.Add(50)
                lstFiboPro.Add(61.8)
                lstFiboPro.Add(76.42)
                lstFiboPro.Add(100)
                lstFiboPro.Add(138.2)
                lstFiboPro.Add(150)
                lstFiboPro.Add(161.8)
                lbParam.Items.Add(0)
                lbParam.Items.Add(38.2)
                lbParam.Items.Add(50)
                lbParam.Items.Add(61.8)
                lbParam.Items.Add(76.42)
                lbParam.Items.Add(100)
                lbParam.Items.Add(138.2)
                lbParam.Items.Add(150.0)
                lbParam.Items.Add(161.8)
            Else
                For i = 0 To ToolDefaultItem.Params.Count - 1
                    lbParam.Items.Add(ToolDefaultItem.Params(i))
                Next
            End If
            ' SortValues is rebuilt from the list box and the list redrawn, so later Add and
            ' Remove calls work on the same unique, sorted set.
            SortValues.Clear()
            For Each d As Double In lbParam.Items
                If Not SortValues.ContainsKey(d) Then
                    SortValues.Add(d, d)
                End If
            Next
            RefreshListParam()

            If tl.AllowMethod Then
                cmbMethod.SelectedIndex = ToolDefaultItem.MethodType
            End If

            ' Saving here makes the removal of the custom item persist, so new tools of this type
            ' fall back to the defaults.
            _MainChart.ToolConfigurations.Save()
            _MainChart.SendSaveChartToolConfig()

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + _
                            System.Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + _
                            ex.Message + ", " + _
                            GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Set by either date picker and cleared at the end of RefreshToolProperties. Apply recomputes
    ''' the record positions only while it is True.
    ''' </summary>
    Private PeriodChanged As Boolean = False
    Private Sub dtEndDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtEndDate.ValueChanged
        PeriodChanged = True
    End Sub

    Private Sub dtStartDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtStartDate.ValueChanged
        PeriodChanged = True
    End Sub

    ''' <summary>
    ''' Unlike btnColor, the font colour changes only when the dialog returns OK. The tool receives
    ''' it on Apply, and Save stores it.
    ''' </summary>
    Private Sub PanelFontColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PanelFontColor.Click
        Try
            ColorDialog1.AnyColor = False
            ColorDialog1.Color = PanelFontColor.BackColor
            If ColorDialog1.ShowDialog() = DialogResult.OK Then
                PanelFontColor.BackColor = ColorDialog1.Color
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + _
                          ex.Message + ", " + _
                          GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

End Class
