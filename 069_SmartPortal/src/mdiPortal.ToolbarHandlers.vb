' Handlers of the main window's toolbars that its parts call by name and that no part declared.

Partial Public Class mdiPortal

    ''' <summary>A chart template chosen in the graph toolbar's list loads on the active graph (through bgWorkerLoadChart, which enables the list again).</summary>
    Public Sub ComboBoxChart_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBoxChart.SelectedValueChanged
        If Not bgWorkerLoadChart.IsBusy Then bgWorkerLoadChart.RunWorkerAsync()
    End Sub

    ''' <summary>The buy trade line: drawn on the active chart once the terms are accepted.</summary>
    Private Sub BuyHorLineMenuItem2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BuyHorLineMenuItem2.Click
        Try
            If Not CheckUserAcceptTradeLineOrdersTermsAndConditions() OrElse TemplateList.ActiveTemplate Is Nothing Then Exit Sub
            ToolStripSplitButton2.Image = BuyHorLineMenuItem2.Image
            ToolStripSplitButton2.ToolTipText = BuyHorLineMenuItem2.Text
            ToolStripSplitButton2.Tag = BuyHorLineMenuItem2.Tag
            TemplateList.ActiveTemplate.CreateTradeLineStudy(sender, TorneRel.Windows.Forms.StockChart.LineStudy.TradeLine)
            SetControlPosition(bClickButtonTradeLineOrderAction)
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>The trade-line drawing hint shows under the trade-line button while a line is being drawn from it.</summary>
    Private Sub SetControlPosition(ByVal bShow As Boolean)
        If bShow AndAlso ToolStripSplitButton2.Owner IsNot Nothing Then
            Dim oPoint As Point = PointToClient(ToolStripSplitButton2.Owner.PointToScreen(New Point(ToolStripSplitButton2.Bounds.Left, ToolStripSplitButton2.Bounds.Bottom)))
            pnlDrawInformationTradeLineOrder.Location = oPoint
            pnlDrawInformationTradeLineOrder.BringToFront()
        End If
        SetControlVisible(pnlDrawInformationTradeLineOrder, bShow)
    End Sub

    ''' <summary>The pin keeps the quick-bar panel open.</summary>
    Private Sub PinQuickBar_Click(ByVal sender As Object, ByVal e As EventArgs)
        doPinQuickbar = Not doPinQuickbar
        If TypeOf sender Is ToolStripButton Then CType(sender, ToolStripButton).Checked = doPinQuickbar
    End Sub

    ''' <summary>A saved or downloaded template gets its button ("[hot key]-name") on the template panel, at the top when bFirst.</summary>
    Public Sub AddNewLink(ByVal strName As String, ByVal intHotkey As Integer, ByVal oPanel As Control, ByVal bFirst As Boolean)
        Dim btn As New System.Windows.Forms.Button With {.Text = If(intHotkey > 0, "[" & GetHotKeysName(intHotkey) & "]-", "") & strName, .Dock = DockStyle.Top, .FlatStyle = FlatStyle.Flat, .AutoEllipsis = True, .TextAlign = ContentAlignment.MiddleLeft}
        btn.FlatAppearance.BorderSize = 0
        AddHandler btn.Click, AddressOf OnButtonTemplateClick
        oPanel.Controls.Add(btn)
        If bFirst Then oPanel.Controls.SetChildIndex(btn, oPanel.Controls.Count - 1)
    End Sub

    ''' <summary>
    ''' View > Symbol: the tree of all symbols, built from the start's symbol data when the window is
    ''' first made (closing it only hides it): SET by industry, sector and share type, mai, the
    ''' index lists, TFEX by instrument type, foreign symbols and funds.
    ''' </summary>
    Private Sub ShowListSymbol()
        If frmAllSymbol Is Nothing OrElse frmAllSymbol.IsDisposed Then
            frmAllSymbol = New frmAllSymbol
            frmAllSymbol.Show() ' the tree takes the window's font before its nodes are measured (Mono measures a node once, when it is added)
            Try
                CreateTSet()
                CreateTMai()
                CreateSET50SET100()
                CreateSET50FF()
                CreateSET100FF()
                CreateSSET()
                CreateSETWB()
                CreateSETCLMV()
                CreateSETHD()
                CreateSETTHSI()
            Catch ex As Exception
                AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            End Try
            CreateTTfex()
            CreateTForeign()
            CreateTFundSymbol()
        End If
        frmAllSymbol.Show()
        frmAllSymbol.Activate()
    End Sub

End Class
