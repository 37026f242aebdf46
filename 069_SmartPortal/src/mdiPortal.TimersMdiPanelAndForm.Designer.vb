Partial Class mdiPortal
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart7()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiPortal))
        '
        'RecordViewToolStripMenuItem
        '
        RecordViewToolStripMenuItem.Name = "RecordViewToolStripMenuItem"
        RecordViewToolStripMenuItem.Size = New System.Drawing.Size(152, 26)
        RecordViewToolStripMenuItem.Text = "Record view"
        '
        'DefaultViewToolStripMenuItem
        '
        DefaultViewToolStripMenuItem.Image = CType(resources.GetObject("DefaultViewToolStripMenuItem.Image"), System.Drawing.Image)
        DefaultViewToolStripMenuItem.Name = "DefaultViewToolStripMenuItem"
        DefaultViewToolStripMenuItem.Size = New System.Drawing.Size(152, 26)
        DefaultViewToolStripMenuItem.Text = "Calendar view"
        '
        'TimerRecieve
        '
        TimerRecieve.Interval = 1
        '
        'Timer3PB
        '
        Timer3PB.Interval = 50
        '
        'TimerTPB
        '
        TimerTPB.Interval = 500
        '
        'TimerTPS
        '
        TimerTPS.Interval = 500
        '
        'Timer3PS
        '
        Timer3PS.Interval = 50
        '
        'CMIndexBoardMainTFEXNew
        '
        CMIndexBoardMainTFEXNew.BackColor = System.Drawing.Color.Green
        CMIndexBoardMainTFEXNew.ImageScalingSize = New System.Drawing.Size(20, 20)
        CMIndexBoardMainTFEXNew.Name = "CMIndexBoardMainSET"
        CMIndexBoardMainTFEXNew.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        CMIndexBoardMainTFEXNew.Size = New System.Drawing.Size(61, 4)
        '
        'TimerTakeOver2015
        '
        TimerTakeOver2015.Interval = 30000
        '
        'TimerSendIndiToMonGODB
        '
        TimerSendIndiToMonGODB.Interval = 5000
        '
        'LineResizeBar
        '
        LineResizeBar.BackColor = System.Drawing.SystemColors.AppWorkspace
        LineResizeBar.Location = New System.Drawing.Point(333, 114)
        LineResizeBar.Name = "LineResizeBar"
        LineResizeBar.Size = New System.Drawing.Size(2, 334)
        LineResizeBar.TabIndex = 64
        LineResizeBar.TabStop = False
        LineResizeBar.Visible = False
        '
        'PanelMdi
        '
        PanelMdi.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        PanelMdi.BackgroundImage = CType(resources.GetObject("PanelMdi.BackgroundImage"), System.Drawing.Image)
        PanelMdi.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        PanelMdi.Controls.Add(pnlWebBrowserMain2)
        PanelMdi.Controls.Add(pnlWebBrowserStampSession)
        PanelMdi.Controls.Add(pnlWebBrowserMainConfig)
        PanelMdi.Controls.Add(pnlDrawInformationTradeLineOrder)
        PanelMdi.Controls.Add(WebBrowserPrint)
        PanelMdi.Dock = System.Windows.Forms.DockStyle.Fill
        PanelMdi.Location = New System.Drawing.Point(0, 0)
        PanelMdi.Name = "PanelMdi"
        PanelMdi.Size = New System.Drawing.Size(1863, 756)
        PanelMdi.TabIndex = 68
        '
        'pnlWebBrowserMainConfig
        '
        pnlWebBrowserMainConfig.BackColor = System.Drawing.Color.Red
        pnlWebBrowserMainConfig.Location = New System.Drawing.Point(221, 381)
        pnlWebBrowserMainConfig.Name = "pnlWebBrowserMainConfig"
        pnlWebBrowserMainConfig.Size = New System.Drawing.Size(350, 126)
        pnlWebBrowserMainConfig.TabIndex = 52
        pnlWebBrowserMainConfig.Visible = False
        '
        'pnlDrawInformationTradeLineOrder
        '
        pnlDrawInformationTradeLineOrder.BackColor = System.Drawing.SystemColors.Control
        pnlDrawInformationTradeLineOrder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        pnlDrawInformationTradeLineOrder.Controls.Add(Panel10)
        pnlDrawInformationTradeLineOrder.Controls.Add(Panel9)
        pnlDrawInformationTradeLineOrder.Controls.Add(Panel8)
        pnlDrawInformationTradeLineOrder.Controls.Add(Panel7)
        pnlDrawInformationTradeLineOrder.Controls.Add(Panel6)
        pnlDrawInformationTradeLineOrder.Location = New System.Drawing.Point(824, 182)
        pnlDrawInformationTradeLineOrder.Name = "pnlDrawInformationTradeLineOrder"
        pnlDrawInformationTradeLineOrder.Size = New System.Drawing.Size(297, 43)
        pnlDrawInformationTradeLineOrder.TabIndex = 1
        pnlDrawInformationTradeLineOrder.Visible = False
        '
        'Panel10
        '
        Panel10.Controls.Add(pbHelpOnline)
        Panel10.Controls.Add(Label7)
        Panel10.Dock = System.Windows.Forms.DockStyle.Fill
        Panel10.Location = New System.Drawing.Point(1, 1)
        Panel10.Name = "Panel10"
        Panel10.Size = New System.Drawing.Size(293, 39)
        Panel10.TabIndex = 5
        '
        'pbHelpOnline
        '
        pbHelpOnline.BackgroundImage = CType(resources.GetObject("pbHelpOnline.BackgroundImage"), System.Drawing.Image)
        pbHelpOnline.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        pbHelpOnline.Cursor = System.Windows.Forms.Cursors.Hand
        pbHelpOnline.Location = New System.Drawing.Point(5, 5)
        pbHelpOnline.Name = "pbHelpOnline"
        pbHelpOnline.Size = New System.Drawing.Size(20, 20)
        pbHelpOnline.TabIndex = 35
        pbHelpOnline.TabStop = False
        '
        'Label7
        '
        Label7.AutoSize = True
        Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Label7.Location = New System.Drawing.Point(27, 5)
        Label7.Name = "Label7"
        Label7.Size = New System.Drawing.Size(255, 26)
        Label7.TabIndex = 0
        Label7.Text = "คลิกไปที่กราฟที่คุณต้องการวาดเส้น Trade Line Order." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Click on the " & _
    "Graph  for draw Trade Line Order."
        '
        'Panel9
        '
        Panel9.BackColor = System.Drawing.Color.Silver
        Panel9.Dock = System.Windows.Forms.DockStyle.Bottom
        Panel9.Location = New System.Drawing.Point(1, 40)
        Panel9.Name = "Panel9"
        Panel9.Size = New System.Drawing.Size(293, 1)
        Panel9.TabIndex = 4
        '
        'Panel8
        '
        Panel8.BackColor = System.Drawing.Color.Silver
        Panel8.Dock = System.Windows.Forms.DockStyle.Top
        Panel8.Location = New System.Drawing.Point(1, 0)
        Panel8.Name = "Panel8"
        Panel8.Size = New System.Drawing.Size(293, 1)
        Panel8.TabIndex = 3
        '
        'Panel7
        '
        Panel7.BackColor = System.Drawing.Color.Silver
        Panel7.Dock = System.Windows.Forms.DockStyle.Left
        Panel7.Location = New System.Drawing.Point(0, 0)
        Panel7.Name = "Panel7"
        Panel7.Size = New System.Drawing.Size(1, 41)
        Panel7.TabIndex = 2
        '
        'Panel6
        '
        Panel6.BackColor = System.Drawing.Color.Silver
        Panel6.Dock = System.Windows.Forms.DockStyle.Right
        Panel6.Location = New System.Drawing.Point(294, 0)
        Panel6.Name = "Panel6"
        Panel6.Size = New System.Drawing.Size(1, 41)
        Panel6.TabIndex = 1
        '
        'WebBrowserPrint
        '
        WebBrowserPrint.Dock = System.Windows.Forms.DockStyle.Fill
        WebBrowserPrint.Location = New System.Drawing.Point(0, 0)
        WebBrowserPrint.MinimumSize = New System.Drawing.Size(20, 20)
        WebBrowserPrint.Name = "WebBrowserPrint"
        WebBrowserPrint.Size = New System.Drawing.Size(1863, 756)
        WebBrowserPrint.TabIndex = 0
        WebBrowserPrint.Visible = False
        '
        'ToolStripDropDownButton_IndexBar1
        '
        ToolStripDropDownButton_IndexBar1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        ToolStripDropDownButton_IndexBar1.Image = CType(resources.GetObject("ToolStripDropDownButton_IndexBar1.Image"), System.Drawing.Image)
        ToolStripDropDownButton_IndexBar1.ImageTransparentColor = System.Drawing.Color.Magenta
        ToolStripDropDownButton_IndexBar1.Name = "ToolStripDropDownButton_IndexBar1"
        ToolStripDropDownButton_IndexBar1.Size = New System.Drawing.Size(29, 23)
        ToolStripDropDownButton_IndexBar1.Text = "ToolStripDropDownButton1"
        '
        'DisclaimerToolStripMenuItem
        '
        DisclaimerToolStripMenuItem.Name = "DisclaimerToolStripMenuItem"
        DisclaimerToolStripMenuItem.Size = New System.Drawing.Size(328, 26)
        DisclaimerToolStripMenuItem.Text = "Morningstar Disclaimer"
        '
        'mdiPortal
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1863, 756)
        Me.Controls.Add(Me.PanelMainIR)
        Me.Controls.Add(Me.LineResizeBar)
        Me.Controls.Add(Me.PanelLeft)
        Me.Controls.Add(Me.PanelLoading)
        Me.Controls.Add(Me.PanelTemplate)
        Me.Controls.Add(Me.PanelRight)
        Me.Controls.Add(Me.PanelTop)
        Me.Controls.Add(Me.SplitterNews)
        Me.Controls.Add(Me.PanelNews)
        Me.Controls.Add(Me.PanelBottom)
        Me.Controls.Add(Me.PanelTopMenu)
        Me.Controls.Add(Me.LabelSymbol)
        Me.Controls.Add(Me.PanelMdi)
        Me.Controls.Add(Me.ToolStripMostActive)
        Me.Controls.Add(Me.ToolStripMostActiveTFEX)
        Me.DoubleBuffered = True
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuBar
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = "mdiPortal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "tordano StockPickUp"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ToolStripGraph1.ResumeLayout(False)
        Me.ToolStripGraph1.PerformLayout()
        Me.PanelNews.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.PanelBtNewsBars.ResumeLayout(False)
        Me.ToolStripMostActive.ResumeLayout(False)
        Me.ToolStripMostActive.PerformLayout()
        Me.TabControlQBTemplate.ResumeLayout(False)
        Me.tpStandardTemplate.ResumeLayout(False)
        Me.tpCustomizeTemplate.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.PanelTop.ResumeLayout(False)
        Me.PanelTop.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.PaneldtGraph.ResumeLayout(False)
        Me.PanelLeft.ResumeLayout(False)
        Me.PanelLeft.PerformLayout()
        Me.ToolStripMenuSmall.ResumeLayout(False)
        Me.ToolStripMenuSmall.PerformLayout()
        Me.ToolStripGraphRight.ResumeLayout(False)
        Me.ToolStripGraphRight.PerformLayout()
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelBottom.PerformLayout()
        Me.PanelTabCustomControl.ResumeLayout(False)
        Me.PanelBrowser.ResumeLayout(False)
        Me.PanelBrowser.PerformLayout()
        Me.ToolStripGroupBrowser.ResumeLayout(False)
        Me.ToolStripGroupBrowser.PerformLayout()
        Me.PanelButtonBrowser.ResumeLayout(False)
        Me.PanelButtonBrowser.PerformLayout()
        Me.ToolStripButtonBrowser.ResumeLayout(False)
        Me.ToolStripButtonBrowser.PerformLayout()
        Me.ToolStripToolBar.ResumeLayout(False)
        Me.ToolStripToolBar.PerformLayout()
        Me.PanelTemplate.ResumeLayout(False)
        Me.PanelTemplate.PerformLayout()
        Me.PanelQBTemplate.ResumeLayout(False)
        Me.PanelQBTemplate.PerformLayout()
        Me.ToolStripQBTOP.ResumeLayout(False)
        Me.ToolStripQBTOP.PerformLayout()
        Me.ToolStripMostActiveTFEX.ResumeLayout(False)
        Me.ToolStripMostActiveTFEX.PerformLayout()
        Me.MenuBar.ResumeLayout(False)
        Me.MenuBar.PerformLayout()
        Me.PanelRight.ResumeLayout(False)
        Me.PanelRight.PerformLayout()
        Me.PanelLoading.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelMainIR.ResumeLayout(False)
        Me.PanelSubMainIR.ResumeLayout(False)
        Me.PanelSubMainIR.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuBarPanel.ResumeLayout(False)
        Me.MenuBarPanel.PerformLayout()
        Me.PanelTopMenu.ResumeLayout(False)
        Me.PanelTopMenu.PerformLayout()
        Me.Contextdefaultview.ResumeLayout(False)
        CType(Me.LineResizeBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelMdi.ResumeLayout(False)
        Me.pnlDrawInformationTradeLineOrder.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        CType(Me.pbHelpOnline, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
