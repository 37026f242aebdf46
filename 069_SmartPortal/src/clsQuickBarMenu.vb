' Builds and drives a quick bar of link lists. SetDataTopanel parses one delimited string into
' tabs, each holding a single-column grid of rows. It attaches DataGridView_CellMouseClick to
' grids that carry items, so clicking a link row opens its URL. Tab pages are added to the shared
' TabControl and grids to dictQuickBarGridView. Fonts and colours come from objFontName,
' objFontSize and MainColor.
Imports System.Text

Partial Public Class clsQuickBarMenu
    ''' <summary>
    ''' Panel.Name is read by the click handler, which expects at least two ";"-separated parts in
    ''' it.
    ''' </summary>
    Public Panel As New System.Windows.Forms.Panel

    Friend ToolStrip As New ToolStrip
    Public ToolStripLabel As New ToolStripLabel
    Public ButtonClose As New ToolStripButton
    Public PinQuickBar As New ToolStripButton

    Friend pnlTop As New System.Windows.Forms.Panel
    Public pnlRefresh As New System.Windows.Forms.Panel
    Public pnlLoading As New System.Windows.Forms.Panel

    Friend TabControl As New TabControl
    Friend SplitterQuickBar As New Splitter

    Public btnRefresh As New Button
    Friend pgbLoading As New ProgressBar
    Sub New()

    End Sub
    ''' <summary>
    ''' Input format: tabs separated by "|", each "title#items"; items are ";"-separated "label,url"
    ''' pairs. Example: "A;Links;x#n1,u1;n2," gives one tab labelled Decode("Links") with a link row
    ''' n1 (when u1 decodes non-blank) and a heading row n2. Each call appends tabs without clearing
    ''' earlier ones.
    ''' </summary>
    Sub SetDataTopanel(strTempData As String)
        ' Any exception, such as Nothing input or an item without a comma, stops the build and is
        ' logged; tabs already added remain.
        Try
            Dim TabPage As TabPage
            Dim DataGridView As DataGridView
            Dim PanelRelate As System.Windows.Forms.Panel
            Dim CellStyle As DataGridViewCellStyle
            Dim Row As DataGridViewRow
            Dim objTitleList() As String
            Dim objTitle() As String
            ' One regular-weight font object shared by every item row across all tabs.
            Dim FontStock As Font = New System.Drawing.Font(objFontName, objFontSize, FontStyle.Regular)
            Dim objSplitTitleName() As String
            Dim objSplitList() As String
            Dim objName() As String
            Dim intRowIndex As Integer
            Dim strName As String
            Dim TempFirstUrl As String
            Dim strTest As String


            ' An empty string still splits into one element, so it yields one unnamed tab holding
            ' a "Not Found Information" row.
            objSplitTitleName = strTempData.Split("|")

            objSplitList = Nothing
            objName = Nothing
            objTitleList = Nothing
            objTitle = Nothing
            intRowIndex = 0
            strName = ""
            ' Base prepended to relative /stockfocus/ and /research/ links; it lives outside the
            ' loop, so the one-time trim below holds for every tab.
            TempFirstUrl = ConvertUrlToHttps(MainConfig.MainWeb)
            strTest = ""

            For i As Integer = 0 To objSplitTitleName.Length - 1
                objTitle = objSplitTitleName(i).Split("#")

                TabPage = New TabPage()

                PanelRelate = New System.Windows.Forms.Panel()
                TabPage.Controls.Add(PanelRelate)

                TabPage.Location = New System.Drawing.Point(4, 22)
                TabPage.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
                ' The raw, undecoded title part becomes the tab's Name, and the "link" check below
                ' compares that raw value.
                TabPage.Name = objTitle(0)
                TabPage.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
                TabPage.Size = New System.Drawing.Size(210, 291)
                TabPage.TabIndex = 1
                TabPage.Font = New Font(objFontName, objFontSize, FontStyle.Bold)
                TabPage.UseVisualStyleBackColor = True

                If Trim(objTitle(0)) <> "" Then
                    objTitleList = objTitle(0).Split(";")
                    ' With three or more ";" parts the second is shown, otherwise the first; a
                    ' blank title leaves the tab text empty.
                    If (objTitleList.Length >= 3) Then
                        TabPage.Text = Decode(objTitleList(1))
                    Else
                        TabPage.Text = Decode(objTitleList(0))
                    End If
                End If

                TabPage.UseVisualStyleBackColor = True

                PanelRelate.AutoScroll = True
                PanelRelate.BackColor = MainColor.BgColorQuickBar
                PanelRelate.ForeColor = MainColor.FontColorQuickBar
                PanelRelate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                PanelRelate.Font = New Font(objFontName, objFontSize, FontStyle.Bold)
                PanelRelate.Dock = DockStyle.Fill
                PanelRelate.Location = New System.Drawing.Point(3, 3)
                PanelRelate.Name = "PanelRelate1"
                PanelRelate.Size = New System.Drawing.Size(173, 239)
                PanelRelate.TabIndex = 9

                TabControl.TabPages.Add(TabPage)
                ' Case-insensitive match on the raw name; if several tabs match, the last one
                ' added stays selected.
                If (TabPage.Name.ToLower = "link") Then
                    TabControl.SelectedTab = TabPage
                End If
                TabControl.BringToFront()

                DataGridView = New DataGridView()
                CType(DataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
                With DataGridView
                    .AllowUserToAddRows = False
                    .AllowUserToDeleteRows = False
                    .AllowUserToResizeColumns = False
                    .AllowUserToResizeRows = False
                    .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                    .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
                    .BackgroundColor = MainColor.BgTabColorQuickBar
                    .CellBorderStyle = DataGridViewCellBorderStyle.Raised
                    .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
                    .ColumnHeadersVisible = False
                    .Columns.Add("Name", "Name")
                    .Dock = DockStyle.Fill
                    .GridColor = MainColor.BorderColorQuickBar
                    .Location = New System.Drawing.Point(0, 0)
                    .MultiSelect = False
                    .Name = "DataGridView"
                    .RowHeadersVisible = False
                    .Size = New System.Drawing.Size(171, 237)
                    .TabIndex = 4
                    .Cursor = Cursors.Hand
                    .Font = New Font(objFontName, objFontSize, FontStyle.Regular)
                    CellStyle = New DataGridViewCellStyle
                    CellStyle.SelectionForeColor = MainColor.FontColorQuickBar
                    CellStyle.ForeColor = MainColor.FontColorQuickBar
                    CellStyle.SelectionBackColor = MainColor.BgColorQuickBar
                    CellStyle.BackColor = MainColor.BgColorQuickBar
                    DataGridView.RowsDefaultCellStyle = CellStyle
                End With
                PanelRelate.Controls.Add(DataGridView)
                ' Only the first tab runs this, dropping the base URL's final character once; an
                ' empty base makes Substring throw, which ends the whole build through the Catch.
                If i = 0 Then
                    TempFirstUrl = TempFirstUrl.Substring(0, TempFirstUrl.Length - 1)
                End If
                ' Every grid, including placeholder-only ones, is registered in
                ' dictQuickBarGridView in tab order.
                dictQuickBarGridView.Add(DataGridView)
                ' A tab with no "#" part or with blank items gets a single placeholder row and no
                ' click handler.
                If objTitle.Length > 1 AndAlso Trim(objTitle(1)) <> "" Then
                    objSplitList = objTitle(1).Split(";")
                    If objSplitList IsNot Nothing Then
                        For j As Integer = 0 To objSplitList.Length - 1
                            If Trim(objSplitList(j)) <> "" Then
                                objName = objSplitList(j).Split(",")
                                ' Index 1 must exist, so an item without a comma throws and aborts
                                ' the remaining tabs.
                                If Trim(objName(1)) <> "" Then

                                    If Decode(objName(1)).Trim <> "" Then
                                        strName = Decode(objName(1)).Trim
                                        ' strTest stays "" unless the name is long enough, so
                                        ' short names never match. Example: "/research/x" (11
                                        ' chars) skips the 12-char test, its first 10 chars then
                                        ' equal "/research/", and the base is prepended.
                                        If Len(strName) >= 12 Then
                                            strTest = strName.Substring(0, 12)
                                        End If
                                        If (strTest.ToLower = "/stockfocus/" AndAlso TempFirstUrl <> "") Then
                                            Dim sb_Name As New StringBuilder()
                                            sb_Name.Append(TempFirstUrl)
                                            sb_Name.Append(strName)
                                            strName = sb_Name.ToString()
                                        Else
                                            If Len(strName) >= 10 Then
                                                strTest = strName.Substring(0, 10)
                                            End If
                                            If (strTest.ToLower = "/research/" AndAlso TempFirstUrl <> "") Then
                                                Dim sb_Name As New StringBuilder()
                                                sb_Name.Append(TempFirstUrl)
                                                sb_Name.Append(strName)
                                                strName = sb_Name.ToString()
                                            End If
                                        End If

                                    End If
                                    ' Link row: the label is indented two spaces, the URL is kept
                                    ' in the tooltip, and Tag is set to 1, which the click handler
                                    ' tests; if the decoded URL was blank, strName is still "" and
                                    ' the row ignores clicks.
                                    intRowIndex = DataGridView.Rows.Add("  " + Decode(objName(0)))
                                    Row = DataGridView.Rows(intRowIndex)
                                    Row.Cells(0).ToolTipText = strName
                                    Row.DefaultCellStyle.Font = FontStock
                                    Row.Cells(0).Tag = 1
                                Else
                                    ' Heading row: no indent, tab background colour, and no
                                    ' tooltip or Tag, so the click handler skips it.
                                    intRowIndex = DataGridView.Rows.Add(Decode(objName(0)))
                                    Row = DataGridView.Rows(intRowIndex)
                                    Row.DefaultCellStyle.Font = FontStock
                                    Row.Cells(0).Style.BackColor = MainColor.BgTabColorQuickBar
                                    Row.Cells(0).Style.SelectionBackColor = MainColor.BgTabColorQuickBar

                                    Row.Cells(0).Style.ForeColor = MainColor.FontColorQuickBar
                                    Row.Cells(0).Style.SelectionForeColor = MainColor.FontColorQuickBar
                                    Row.Cells(0).Style.Font = FontStock
                                End If
                            Else
                                ' Blank entries, for example from a trailing ";", get a
                                ' placeholder whose tooltip is set but whose Tag is Nothing, so
                                ' clicking it does nothing.
                                intRowIndex = DataGridView.Rows.Add("  Not Found Information")
                                Row = DataGridView.Rows(intRowIndex)
                                Row.DefaultCellStyle.Font = FontStock
                                DataGridView.Rows(intRowIndex).Cells(0).ToolTipText = "Not Found Information"
                            End If
                            ' Reset per item so one item's URL or prefix test never carries into
                            ' the next.
                            strName = ""
                            strTest = ""
                        Next
                    End If
                    AddHandler DataGridView.CellMouseClick, AddressOf DataGridView_CellMouseClick
                Else
                    intRowIndex = DataGridView.Rows.Add("  Not Found Information")
                    DataGridView.Rows(intRowIndex).DefaultCellStyle.Font = FontStock
                    DataGridView.Rows(intRowIndex).Cells(0).ToolTipText = "Not Found Information"
                End If
            Next

            FontStock = Nothing
            objSplitTitleName = Nothing
            objSplitList = Nothing
            objName = Nothing

        Catch ex As Exception
            ' Logs the type, method signature, message and GetErrorLineNumber(ex); nothing is
            ' rethrown.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & _
                        GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when the cell has a tooltip, its row is not currently selected and its Tag is set.
    ''' If openWithSmartBrowser is "N" and the second ";" field of Panel.Name is not "Stock Focus",
    ''' the URL goes to DetectOpenLinkUrl. Every other case opens it through CreateClientForm on the
    ''' active template as FeatureType.LINK.
    ''' </summary>
    Private Sub DataGridView_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)

        Try
            If sender.Rows.Item(e.RowIndex).Cells.Item(0).ToolTipText <> "" AndAlso Not CType(sender, DataGridView).Rows(e.RowIndex).Selected Then
                If sender.Rows.Item(e.RowIndex).Cells.Item(0).Tag IsNot Nothing Then
                    If MainGeneral.openWithSmartBrowser = "N" Then
                        ' Panel.Name must contain a ";", otherwise index 1 throws and the click is
                        ' only logged.
                        If Me.Panel.Name.Split(";")(1) <> "Stock Focus" Then
                            DetectOpenLinkUrl(sender.Rows.Item(e.RowIndex).Cells.Item(0).ToolTipText)
                            Exit Try
                        End If
                    End If
                    CreateClientForm(TemplateList.ActiveTemplate, FeatureType.LINK, 15, 5, 80, 92, False, sender.Rows.Item(e.RowIndex).Cells.Item(0).ToolTipText, False)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & _
                        GetErrorLineNumber(ex))
        End Try
    End Sub
End Class
