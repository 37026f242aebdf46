' The chart settings' controls (declared in the form's designer files) made and put on their pages.

Partial Public Class frmChartSettings

    ''' <summary>
    ''' Every control exists and sits on its page once this returns, so the Load handler can fill
    ''' them from the chart.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabControl2 = New System.Windows.Forms.TabControl
        Me.tpAppearance = New System.Windows.Forms.TabPage
        Me.tpData = New System.Windows.Forms.TabPage
        Me.PriceStyle = New System.Windows.Forms.TabPage
        Me.TabScale = New System.Windows.Forms.TabPage
        Me.TabTool = New System.Windows.Forms.TabPage
        Me.ScaleX = New System.Windows.Forms.TabPage
        Me.ScaleY = New System.Windows.Forms.TabPage
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.UcPriceStyle1 = New SmartPortal.ucPriceStyle
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnBgColor = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnFontColor = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnGridColor = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnBgGradiantTop = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.btnBgGradiantBottom = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.btnUpColor = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.btnDownColor = New System.Windows.Forms.Button
        Me.Label8 = New System.Windows.Forms.Label
        Me.btnNoChgColor = New System.Windows.Forms.Button
        Me.Label9 = New System.Windows.Forms.Label
        Me.btnUpOutlineColor = New System.Windows.Forms.Button
        Me.Label10 = New System.Windows.Forms.Label
        Me.btnDownOutlineColor = New System.Windows.Forms.Button
        Me.Label11 = New System.Windows.Forms.Label
        Me.btnUpBgOutlineColor = New System.Windows.Forms.Button
        Me.Label12 = New System.Windows.Forms.Label
        Me.btnDownBgOutlineColor = New System.Windows.Forms.Button
        Me.chk3DStyle = New System.Windows.Forms.CheckBox
        Me.chkGradiant = New System.Windows.Forms.CheckBox
        Me.chkCandleOutline = New System.Windows.Forms.CheckBox
        Me.chkXGrid = New System.Windows.Forms.CheckBox
        Me.chkYGrid = New System.Windows.Forms.CheckBox
        Me.cbRealtimeTheme = New System.Windows.Forms.CheckBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.cmbFontSize = New System.Windows.Forms.ComboBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.cmbLineSize = New System.Windows.Forms.ComboBox
        Me.btSetFont = New System.Windows.Forms.Button
        Me.pbPreview = New System.Windows.Forms.PictureBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.lblIntraday = New System.Windows.Forms.Label
        Me.numLoadIntraday = New System.Windows.Forms.NumericUpDown
        Me.cmbUnitLoadIntraday = New System.Windows.Forms.ComboBox
        Me.numDispIntraday = New System.Windows.Forms.NumericUpDown
        Me.cmbPriceStyleIntraday = New System.Windows.Forms.ComboBox
        Me.lblMinute = New System.Windows.Forms.Label
        Me.numLoadMinute = New System.Windows.Forms.NumericUpDown
        Me.cmbUnitLoadMinute = New System.Windows.Forms.ComboBox
        Me.numDispMinute = New System.Windows.Forms.NumericUpDown
        Me.cmbPriceStyleMinute = New System.Windows.Forms.ComboBox
        Me.lblDay = New System.Windows.Forms.Label
        Me.numLoadDay = New System.Windows.Forms.NumericUpDown
        Me.cmbUnitLoadDay = New System.Windows.Forms.ComboBox
        Me.numDispDay = New System.Windows.Forms.NumericUpDown
        Me.cmbPriceStyleDay = New System.Windows.Forms.ComboBox
        Me.lblWeek = New System.Windows.Forms.Label
        Me.numLoadWeek = New System.Windows.Forms.NumericUpDown
        Me.cmbUnitLoadWeek = New System.Windows.Forms.ComboBox
        Me.numDispWeek = New System.Windows.Forms.NumericUpDown
        Me.cmbPriceStyleWeek = New System.Windows.Forms.ComboBox
        Me.lblMonth = New System.Windows.Forms.Label
        Me.numLoadMonth = New System.Windows.Forms.NumericUpDown
        Me.cmbUnitLoadMonth = New System.Windows.Forms.ComboBox
        Me.numDispMonth = New System.Windows.Forms.NumericUpDown
        Me.cmbPriceStyleMonth = New System.Windows.Forms.ComboBox
        Me.lblQuarter = New System.Windows.Forms.Label
        Me.numLoadQuarter = New System.Windows.Forms.NumericUpDown
        Me.cmbUnitLoadQuarter = New System.Windows.Forms.ComboBox
        Me.numDispQuarter = New System.Windows.Forms.NumericUpDown
        Me.cmbPriceStyleQuarter = New System.Windows.Forms.ComboBox
        Me.lblYear = New System.Windows.Forms.Label
        Me.numLoadYear = New System.Windows.Forms.NumericUpDown
        Me.cmbUnitLoadYear = New System.Windows.Forms.ComboBox
        Me.numDispYear = New System.Windows.Forms.NumericUpDown
        Me.cmbPriceStyleYear = New System.Windows.Forms.ComboBox
        Me.chkAutoChangePriceStyle = New System.Windows.Forms.CheckBox
        Me.chkAutoDisplayRealtimeRecord = New System.Windows.Forms.CheckBox
        Me.chkAutoPointlineRealtimeRecord = New System.Windows.Forms.CheckBox
        Me.GroupBox14 = New System.Windows.Forms.GroupBox
        Me.RadioButtonRecordView = New System.Windows.Forms.RadioButton
        Me.RadioButtonCarlendarView = New System.Windows.Forms.RadioButton
        Me.pnlXGrid = New System.Windows.Forms.Panel
        Me.rdXPoint = New System.Windows.Forms.RadioButton
        Me.rdXSolid = New System.Windows.Forms.RadioButton
        Me.rdXDash = New System.Windows.Forms.RadioButton
        Me.rdXDoted = New System.Windows.Forms.RadioButton
        Me.rdXDashDoted = New System.Windows.Forms.RadioButton
        Me.GroupBox13 = New System.Windows.Forms.GroupBox
        Me.rd_fulldate = New System.Windows.Forms.RadioButton
        Me.rd_shortDate = New System.Windows.Forms.RadioButton
        Me.Label18 = New System.Windows.Forms.Label
        Me.btxScale = New System.Windows.Forms.Button
        Me.ListBoxPanel = New System.Windows.Forms.ListBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.txtMax = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.txtMin = New System.Windows.Forms.TextBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.txtInc = New System.Windows.Forms.TextBox
        Me.btnIncInc = New System.Windows.Forms.Button
        Me.btnDecInc = New System.Windows.Forms.Button
        Me.Label22 = New System.Windows.Forms.Label
        Me.txtIncMajor = New System.Windows.Forms.TextBox
        Me.btnIncMajor = New System.Windows.Forms.Button
        Me.btnDecMajor = New System.Windows.Forms.Button
        Me.cbAuto = New System.Windows.Forms.CheckBox
        Me.cbLockScale = New System.Windows.Forms.CheckBox
        Me.cbTitle = New System.Windows.Forms.CheckBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.btnUp = New System.Windows.Forms.Button
        Me.btnDown = New System.Windows.Forms.Button
        Me.gbScaleType = New System.Windows.Forms.GroupBox
        Me.rdLinear = New System.Windows.Forms.RadioButton
        Me.rdLog = New System.Windows.Forms.RadioButton
        Me.rdPChange = New System.Windows.Forms.RadioButton
        Me.rdPChangeTic = New System.Windows.Forms.RadioButton
        Me.GroupBox10 = New System.Windows.Forms.GroupBox
        Me.rdYPoint = New System.Windows.Forms.RadioButton
        Me.rdYSolid = New System.Windows.Forms.RadioButton
        Me.rdYDash = New System.Windows.Forms.RadioButton
        Me.rdyDOTED = New System.Windows.Forms.RadioButton
        Me.rdYDASHDOTED = New System.Windows.Forms.RadioButton
        Me.Label23 = New System.Windows.Forms.Label
        Me.btYScale = New System.Windows.Forms.Button
        Me.cbAutoShowMenuPanel = New System.Windows.Forms.CheckBox
        Me.cbAutotoolPeriod = New System.Windows.Forms.CheckBox
        Me.cbCalFiboLog = New System.Windows.Forms.CheckBox
        Me.cbAutoSizeCandle = New System.Windows.Forms.CheckBox
        Me.cbAutoSnapOHLC = New System.Windows.Forms.CheckBox
        Me.cbAutoMoveBoxValue = New System.Windows.Forms.CheckBox
        Me.cbDisplayLastTickUpDown = New System.Windows.Forms.CheckBox
        Me.cbDisplayAlignRight = New System.Windows.Forms.CheckBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.NumericUpDownSpaceRight = New System.Windows.Forms.NumericUpDown
        Me.Label25 = New System.Windows.Forms.Label
        Me.btPointlinebox = New System.Windows.Forms.Button
        Me.Label26 = New System.Windows.Forms.Label
        Me.btOHLC = New System.Windows.Forms.Button
        Me.Label27 = New System.Windows.Forms.Label
        Me.btdatetimePointlinebox = New System.Windows.Forms.Button
        Me.Label28 = New System.Windows.Forms.Label
        Me.btPanelTitle = New System.Windows.Forms.Button
        Me.Label29 = New System.Windows.Forms.Label
        Me.btActivePointlineBox = New System.Windows.Forms.Button
        Me.Label30 = New System.Windows.Forms.Label
        Me.btBorderPointline = New System.Windows.Forms.Button
        Me.Label31 = New System.Windows.Forms.Label
        Me.btBgLasttick = New System.Windows.Forms.Button
        Me.Label32 = New System.Windows.Forms.Label
        Me.btForeLastTick = New System.Windows.Forms.Button
        Me.btnApply = New System.Windows.Forms.Button
        Me.btnApplyAll = New System.Windows.Forms.Button
        Me.btnRestore = New System.Windows.Forms.Button
        Me.btnRestoreAll = New System.Windows.Forms.Button
        Me.ButtonCLose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.Text = "Chart Settings"
        Me.ClientSize = New System.Drawing.Size(560, 400)
        Panel1.Dock = DockStyle.Fill
        Panel2.Dock = DockStyle.Bottom
        Panel2.Height = 36
        TabControl1.Dock = DockStyle.Fill
        TabControl2.Dock = DockStyle.Fill
        UcPriceStyle1.Dock = DockStyle.Fill
        tpAppearance.Text = "Appearance"
        TabControl1.TabPages.Add(tpAppearance)
        tpData.Text = "Data"
        TabControl1.TabPages.Add(tpData)
        PriceStyle.Text = "Price Style"
        TabControl1.TabPages.Add(PriceStyle)
        TabScale.Text = "Scale"
        TabControl1.TabPages.Add(TabScale)
        TabTool.Text = "Tools"
        TabControl1.TabPages.Add(TabTool)
        ScaleX.Text = "X Scale"
        TabControl2.TabPages.Add(ScaleX)
        ScaleY.Text = "Y Scale"
        TabControl2.TabPages.Add(ScaleY)
        PriceStyle.Controls.Add(UcPriceStyle1)
        TabScale.Controls.Add(TabControl2)
        Panel1.Controls.Add(TabControl1)
        Panel1.Controls.Add(Panel2)
        Me.Controls.Add(Panel1)
        Put(tpAppearance, Label1, 8, 12, 140, "Background")
        Put(tpAppearance, btnBgColor, 153, 8, 50)
        Put(tpAppearance, Label2, 8, 38, 140, "Text")
        Put(tpAppearance, btnFontColor, 153, 34, 50)
        Put(tpAppearance, Label3, 8, 64, 140, "Grid")
        Put(tpAppearance, btnGridColor, 153, 60, 50)
        Put(tpAppearance, Label4, 8, 90, 140, "Gradient top")
        Put(tpAppearance, btnBgGradiantTop, 153, 86, 50)
        Put(tpAppearance, Label5, 8, 116, 140, "Gradient bottom")
        Put(tpAppearance, btnBgGradiantBottom, 153, 112, 50)
        Put(tpAppearance, Label6, 8, 142, 140, "Up")
        Put(tpAppearance, btnUpColor, 153, 138, 50)
        Put(tpAppearance, Label7, 8, 168, 140, "Down")
        Put(tpAppearance, btnDownColor, 153, 164, 50)
        Put(tpAppearance, Label8, 8, 194, 140, "No change")
        Put(tpAppearance, btnNoChgColor, 153, 190, 50)
        Put(tpAppearance, Label9, 8, 220, 140, "Up outline")
        Put(tpAppearance, btnUpOutlineColor, 153, 216, 50)
        Put(tpAppearance, Label10, 8, 246, 140, "Down outline")
        Put(tpAppearance, btnDownOutlineColor, 153, 242, 50)
        Put(tpAppearance, Label11, 8, 272, 140, "Up outline fill")
        Put(tpAppearance, btnUpBgOutlineColor, 153, 268, 50)
        Put(tpAppearance, Label12, 8, 298, 140, "Down outline fill")
        Put(tpAppearance, btnDownBgOutlineColor, 153, 294, 50)
        Put(tpAppearance, chk3DStyle, 220, 8, 200, "3D style")
        Put(tpAppearance, chkGradiant, 220, 32, 200, "Gradient background")
        Put(tpAppearance, chkCandleOutline, 220, 56, 200, "Candle outline")
        Put(tpAppearance, chkXGrid, 220, 80, 200, "X grid")
        Put(tpAppearance, chkYGrid, 220, 104, 200, "Y grid")
        Put(tpAppearance, cbRealtimeTheme, 220, 128, 200, "Realtime theme")
        Put(tpAppearance, Label13, 220, 156, 80, "Font size")
        Put(tpAppearance, cmbFontSize, 305, 152, 100)
        Put(tpAppearance, Label14, 220, 182, 80, "Bar width")
        Put(tpAppearance, cmbLineSize, 305, 178, 100)
        Put(tpAppearance, btSetFont, 220, 204, 300)
        Put(tpAppearance, pbPreview, 220, 232, 300)
        pbPreview.Height = 90
        Put(tpData, Label15, 95, 8, 150, "Load")
        Put(tpData, Label16, 255, 8, 60, "Show")
        Put(tpData, Label17, 320, 8, 110, "Price style")
        Put(tpData, lblIntraday, 8, 30, 80, "Intraday")
        Put(tpData, numLoadIntraday, 95, 26, 60)
        Put(tpData, cmbUnitLoadIntraday, 160, 26, 90)
        Put(tpData, numDispIntraday, 255, 26, 60)
        Put(tpData, cmbPriceStyleIntraday, 320, 26, 120)
        Put(tpData, lblMinute, 8, 56, 80, "Minute")
        Put(tpData, numLoadMinute, 95, 52, 60)
        Put(tpData, cmbUnitLoadMinute, 160, 52, 90)
        Put(tpData, numDispMinute, 255, 52, 60)
        Put(tpData, cmbPriceStyleMinute, 320, 52, 120)
        Put(tpData, lblDay, 8, 82, 80, "Day")
        Put(tpData, numLoadDay, 95, 78, 60)
        Put(tpData, cmbUnitLoadDay, 160, 78, 90)
        Put(tpData, numDispDay, 255, 78, 60)
        Put(tpData, cmbPriceStyleDay, 320, 78, 120)
        Put(tpData, lblWeek, 8, 108, 80, "Week")
        Put(tpData, numLoadWeek, 95, 104, 60)
        Put(tpData, cmbUnitLoadWeek, 160, 104, 90)
        Put(tpData, numDispWeek, 255, 104, 60)
        Put(tpData, cmbPriceStyleWeek, 320, 104, 120)
        Put(tpData, lblMonth, 8, 134, 80, "Month")
        Put(tpData, numLoadMonth, 95, 130, 60)
        Put(tpData, cmbUnitLoadMonth, 160, 130, 90)
        Put(tpData, numDispMonth, 255, 130, 60)
        Put(tpData, cmbPriceStyleMonth, 320, 130, 120)
        Put(tpData, lblQuarter, 8, 160, 80, "Quarter")
        Put(tpData, numLoadQuarter, 95, 156, 60)
        Put(tpData, cmbUnitLoadQuarter, 160, 156, 90)
        Put(tpData, numDispQuarter, 255, 156, 60)
        Put(tpData, cmbPriceStyleQuarter, 320, 156, 120)
        Put(tpData, lblYear, 8, 186, 80, "Year")
        Put(tpData, numLoadYear, 95, 182, 60)
        Put(tpData, cmbUnitLoadYear, 160, 182, 90)
        Put(tpData, numDispYear, 255, 182, 60)
        Put(tpData, cmbPriceStyleYear, 320, 182, 120)
        Put(tpData, chkAutoChangePriceStyle, 8, 214, 300, "Price style follows the period")
        Put(tpData, chkAutoDisplayRealtimeRecord, 8, 238, 300, "Show the realtime record")
        Put(tpData, chkAutoPointlineRealtimeRecord, 8, 262, 300, "Point line to the realtime record")
        Put(tpData, GroupBox14, 320, 214, 200, "View")
        GroupBox14.Height = 70
        Put(GroupBox14, RadioButtonRecordView, 10, 20, 150, "Records")
        Put(GroupBox14, RadioButtonCarlendarView, 10, 42, 150, "Calendar")
        Put(ScaleX, pnlXGrid, 8, 8, 170)
        pnlXGrid.Height = 115
        Put(pnlXGrid, rdXPoint, 0, 0, 150, "Point")
        Put(pnlXGrid, rdXSolid, 0, 22, 150, "Solid")
        Put(pnlXGrid, rdXDash, 0, 44, 150, "Dash")
        Put(pnlXGrid, rdXDoted, 0, 66, 150, "Dotted")
        Put(pnlXGrid, rdXDashDoted, 0, 88, 150, "Dash dotted")
        Put(ScaleX, GroupBox13, 190, 8, 170, "Date")
        GroupBox13.Height = 70
        Put(GroupBox13, rd_fulldate, 10, 20, 150, "Full date")
        Put(GroupBox13, rd_shortDate, 10, 42, 150, "Short date")
        Put(ScaleX, Label18, 190, 94, 140, "Scale text")
        Put(ScaleX, btxScale, 335, 90, 50)
        Put(ScaleY, ListBoxPanel, 8, 8, 110)
        ListBoxPanel.Height = 160
        Put(ScaleY, Label19, 125, 12, 70, "Maximum")
        Put(ScaleY, txtMax, 200, 8, 70)
        Put(ScaleY, Label20, 125, 38, 70, "Minimum")
        Put(ScaleY, txtMin, 200, 34, 70)
        Put(ScaleY, Label21, 125, 64, 70, "Tick")
        Put(ScaleY, txtInc, 200, 60, 70)
        Put(ScaleY, btnIncInc, 275, 60, 24, "+")
        Put(ScaleY, btnDecInc, 300, 60, 24, "-")
        Put(ScaleY, Label22, 125, 90, 70, "Major tick")
        Put(ScaleY, txtIncMajor, 200, 86, 70)
        Put(ScaleY, btnIncMajor, 275, 86, 24, "+")
        Put(ScaleY, btnDecMajor, 300, 86, 24, "-")
        Put(ScaleY, cbAuto, 125, 112, 150, "Auto scale")
        Put(ScaleY, cbLockScale, 125, 136, 150, "Lock scale")
        Put(ScaleY, cbTitle, 125, 160, 150, "Panel title")
        Put(ScaleY, Button1, 125, 186, 90, "Reset")
        Put(ScaleY, btnUp, 220, 186, 50, "Up")
        Put(ScaleY, btnDown, 275, 186, 50, "Down")
        Put(ScaleY, gbScaleType, 340, 8, 150, "Scale")
        gbScaleType.Height = 112
        Put(gbScaleType, rdLinear, 10, 20, 130, "Linear")
        Put(gbScaleType, rdLog, 10, 42, 130, "Log")
        Put(gbScaleType, rdPChange, 10, 64, 130, "% change")
        Put(gbScaleType, rdPChangeTic, 10, 86, 130, "% change by tick")
        Put(ScaleY, GroupBox10, 340, 124, 150, "Grid")
        GroupBox10.Height = 132
        Put(GroupBox10, rdYPoint, 10, 20, 130, "Point")
        Put(GroupBox10, rdYSolid, 10, 42, 130, "Solid")
        Put(GroupBox10, rdYDash, 10, 64, 130, "Dash")
        Put(GroupBox10, rdyDOTED, 10, 86, 130, "Dotted")
        Put(GroupBox10, rdYDASHDOTED, 10, 108, 130, "Dash dotted")
        Put(ScaleY, Label23, 8, 230, 140, "Scale text")
        Put(ScaleY, btYScale, 153, 226, 50)
        Put(TabTool, cbAutoShowMenuPanel, 8, 8, 240, "Show the panel menu")
        Put(TabTool, cbAutotoolPeriod, 8, 32, 240, "Tools follow the period")
        Put(TabTool, cbCalFiboLog, 8, 56, 240, "Fibonacci on log scale")
        Put(TabTool, cbAutoSizeCandle, 8, 80, 240, "Candle size follows the zoom")
        Put(TabTool, cbAutoSnapOHLC, 8, 104, 240, "Tools snap to OHLC")
        Put(TabTool, cbAutoMoveBoxValue, 8, 128, 240, "Value box follows the mouse")
        Put(TabTool, cbDisplayLastTickUpDown, 8, 152, 240, "Last tick in up/down colour")
        Put(TabTool, cbDisplayAlignRight, 8, 176, 240, "Align the records right")
        Put(TabTool, Label24, 8, 208, 100, "Space right")
        Put(TabTool, NumericUpDownSpaceRight, 113, 204, 60)
        Put(TabTool, Label25, 260, 12, 140, "Point line box")
        Put(TabTool, btPointlinebox, 405, 8, 50)
        Put(TabTool, Label26, 260, 38, 140, "OHLC")
        Put(TabTool, btOHLC, 405, 34, 50)
        Put(TabTool, Label27, 260, 64, 140, "Point line date")
        Put(TabTool, btdatetimePointlinebox, 405, 60, 50)
        Put(TabTool, Label28, 260, 90, 140, "Panel title")
        Put(TabTool, btPanelTitle, 405, 86, 50)
        Put(TabTool, Label29, 260, 116, 140, "Active point line box")
        Put(TabTool, btActivePointlineBox, 405, 112, 50)
        Put(TabTool, Label30, 260, 142, 140, "Point line border")
        Put(TabTool, btBorderPointline, 405, 138, 50)
        Put(TabTool, Label31, 260, 168, 140, "Last tick background")
        Put(TabTool, btBgLasttick, 405, 164, 50)
        Put(TabTool, Label32, 260, 194, 140, "Last tick text")
        Put(TabTool, btForeLastTick, 405, 190, 50)
        Put(Panel2, btnApply, 8, 6, 90, "Apply")
        Put(Panel2, btnApplyAll, 103, 6, 90, "Apply All")
        Put(Panel2, btnRestore, 198, 6, 90, "Restore")
        Put(Panel2, btnRestoreAll, 293, 6, 90, "Restore All")
        Put(Panel2, ButtonCLose, 388, 6, 90, "Close")
        cmbFontSize.Items.AddRange(New Object() {"6", "8", "10"})
        For i As Integer = 1 To 10
            cmbLineSize.Items.Add(CStr(i))
        Next
        For Each oCombo As ComboBox In New ComboBox() {cmbUnitLoadIntraday, cmbUnitLoadMinute, cmbUnitLoadDay, cmbUnitLoadWeek, cmbUnitLoadMonth, cmbUnitLoadQuarter, cmbUnitLoadYear}
            oCombo.DropDownStyle = ComboBoxStyle.DropDownList
            oCombo.Items.AddRange([Enum].GetNames(GetType(TorneRel.Libraries.TechnicalAnalysis.PeriodConfig.PeriodUnits)))
        Next
        For Each oCombo As ComboBox In New ComboBox() {cmbPriceStyleIntraday, cmbPriceStyleMinute, cmbPriceStyleDay, cmbPriceStyleWeek, cmbPriceStyleMonth, cmbPriceStyleQuarter, cmbPriceStyleYear}
            oCombo.DropDownStyle = ComboBoxStyle.DropDownList
            oCombo.Items.AddRange([Enum].GetNames(GetType(TorneRel.Windows.Forms.StockChart.PriceStyle.PriceStyles)))
        Next
        For Each oNumber As NumericUpDown In New NumericUpDown() {numLoadIntraday, numLoadMinute, numLoadDay, numLoadWeek, numLoadMonth, numLoadQuarter, numLoadYear, numDispIntraday, numDispMinute, numDispDay, numDispWeek, numDispMonth, numDispQuarter, numDispYear, NumericUpDownSpaceRight}
            oNumber.Maximum = 100000
        Next
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>Puts a control on its page at (x, y) with its width and, when given, its text.</summary>
    Private Shared Sub Put(ByVal parent As Control, ByVal ctrl As Control, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, Optional ByVal text As String = Nothing)
        ' The control keeps its own height, so callers set Height afterwards for the preview box,
        ' panels, group boxes and list.
        ctrl.SetBounds(x, y, width, ctrl.Height)
        If text IsNot Nothing Then ctrl.Text = text
        parent.Controls.Add(ctrl)
    End Sub

End Class
