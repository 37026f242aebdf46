' Declarations of PriceSETAdvance that its other parts use and none declared (as PriceFundAdvance
' declares them).

Partial Public Class PriceSETAdvance

    ''' <summary>Interval (ms) of the queue that hands real-time lines to the control, as UseQueue takes it.</summary>
    Public Enum QueueFlag
        PriceSetAdvance = 1
    End Enum

    ''' <summary>
    ''' ClearBgWorker_DoWork uses this to Invoke ClearDataInPage on the form's thread, so its
    ''' signature must stay a parameterless Sub.
    ''' </summary>
    Public Delegate Sub ClearBgWorkerCallBack()
    Public Delegate Sub InitialProfileHandler()
    ''' <summary>
    ''' This delegate and the next each take only the favourite column's name.
    ''' </summary>
    Public Delegate Sub AddFavoritesColumnHandler(ByVal strName As String)
    Public Delegate Sub RemoveFavoritesColumnHandler(ByVal strName As String)

    ''' <summary>
    ''' The toolbars of the window (its designer part): the page bar and the price tools (combo,
    ''' add, remove, clear, customize), and for Smart Ranking its group, favourite-column and sort
    ''' tools; NewControl then adds the board below them.
    ''' </summary>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim oFont As New Font("Tahoma", 8.25!, FontStyle.Bold)
        ToolStripLabel1Page = New ToolStripLabel("Page :") With {.Font = oFont}
        ToolStripSeparator11 = New ToolStripSeparator
        ToolStripSeparator22 = New ToolStripSeparator
        ToolStripPrice = New ToolStrip With {.Dock = DockStyle.Fill, .RenderMode = ToolStripRenderMode.System, .LayoutStyle = ToolStripLayoutStyle.HorizontalStackWithOverflow}
        ToolStripPrice.Items.AddRange(New ToolStripItem() {ToolStripLabel1Page, ToolStripSeparator11})
        ToolStripComboBox = New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Size = New Size(200, 25)}
        ToolStripSeparator4AfterComboBox = New ToolStripSeparator
        AddButton = New ToolStripButton("Add", My.Resources.Resources.Add) With {.Font = oFont}
        ToolStripSeparator3AfterAddButton = New ToolStripSeparator
        RemoveButton = New ToolStripButton("Remove", My.Resources.Resources.DeleteHS) With {.Font = oFont}
        ToolStripButton3AfterRemoveButton = New ToolStripSeparator
        ClearButton = New ToolStripButton("Clear") With {.Font = oFont, .DisplayStyle = ToolStripItemDisplayStyle.Text}
        ToolStripSeparator1AfterClearButton = New ToolStripSeparator
        ToolStripCustomize = New ToolStripButton("Customize Column", My.Resources.Resources.Toolbox) With {.Font = oFont}
        ToolStripSeparatorLastPriceA = New ToolStripSeparator
        ToolStrip2 = New ToolStrip With {.Dock = DockStyle.Right, .RenderMode = ToolStripRenderMode.System, .LayoutStyle = ToolStripLayoutStyle.HorizontalStackWithOverflow}
        ToolStrip2.Items.AddRange(New ToolStripItem() {ToolStripComboBox, ToolStripSeparator4AfterComboBox, AddButton, ToolStripSeparator3AfterAddButton, RemoveButton, ToolStripButton3AfterRemoveButton, ClearButton, ToolStripSeparator1AfterClearButton, ToolStripCustomize, ToolStripSeparatorLastPriceA})
        pnlMenuPriceAdvance = New System.Windows.Forms.Panel With {.Dock = DockStyle.Fill}
        pnlMenuPriceAdvance.Controls.AddRange(New Control() {ToolStripPrice, ToolStrip2})

        ToolStripComboBoxSelectGroupSmartRanking = New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Size = New Size(200, 25)}
        ToolStripSeparator111 = New ToolStripSeparator
        ToolStripButtonSetting = New ToolStripButton("Setting", My.Resources.Resources.Toolbox) With {.Font = oFont}
        ToolStripSeparator2 = New ToolStripSeparator
        ToolStripLabel1 = New ToolStripLabel("Sort :") With {.Font = oFont}
        tslCurrentSortColumn = New ToolStripLabel("") With {.Font = oFont}
        ToolStripButtonUnsorted = New ToolStripButton("Unsorted") With {.Font = oFont, .DisplayStyle = ToolStripItemDisplayStyle.Text}
        ToolStripSeparator6 = New ToolStripSeparator
        ToolStripComboBoxFavoritesColumn = New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Size = New Size(160, 25)}
        ToolStripSmartRanking = New ToolStrip With {.Dock = DockStyle.Fill, .RenderMode = ToolStripRenderMode.System}
        ToolStripSmartRanking.Items.AddRange(New ToolStripItem() {ToolStripComboBoxSelectGroupSmartRanking, ToolStripSeparator111, ToolStripButtonSetting, ToolStripSeparator2, ToolStripLabel1, tslCurrentSortColumn, ToolStripButtonUnsorted, ToolStripSeparator6, ToolStripComboBoxFavoritesColumn})
        ToolStripButtonAddSmartRanking = New ToolStripButton("Add", My.Resources.Resources.Add) With {.Font = oFont}
        ToolStripSeparator3 = New ToolStripSeparator
        ToolStripButtonRemoveSmartRanking = New ToolStripButton("Remove", My.Resources.Resources.DeleteHS) With {.Font = oFont}
        ToolStripSeparator4 = New ToolStripSeparator
        ToolStripButtonClearSmartRanking = New ToolStripButton("Clear") With {.Font = oFont, .DisplayStyle = ToolStripItemDisplayStyle.Text}
        ToolStripSeparator5 = New ToolStripSeparator
        ToolStrip1 = New ToolStrip With {.Dock = DockStyle.Right, .RenderMode = ToolStripRenderMode.System, .LayoutStyle = ToolStripLayoutStyle.HorizontalStackWithOverflow}
        ToolStrip1.Items.AddRange(New ToolStripItem() {ToolStripButtonAddSmartRanking, ToolStripSeparator3, ToolStripButtonRemoveSmartRanking, ToolStripSeparator4, ToolStripButtonClearSmartRanking, ToolStripSeparator5})
        pnlMenuSmartRanking = New System.Windows.Forms.Panel With {.Dock = DockStyle.Fill, .Visible = False}
        pnlMenuSmartRanking.Controls.AddRange(New Control() {ToolStripSmartRanking, ToolStrip1})

        Panel1 = New System.Windows.Forms.Panel With {.Dock = DockStyle.Top, .Height = 25}
        Panel1.Controls.AddRange(New Control() {pnlMenuPriceAdvance, pnlMenuSmartRanking})
        AddControl(Panel1)
    End Sub

End Class
