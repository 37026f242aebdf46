' Handles the indicator dialog's editors for parameters, line colours, line sizes, decimal places,
' moving-average types and data sources, plus the trees used to pick a new indicator. Each editor
' writes into the shared objProp and usually sets PropertyChanged. The chart is redrawn through
' MainChart.RefreshActiveIndicator only when FormStatus is Update, so while a new indicator is
' being set up the edits stay in objProp. Controls are matched to slots by their position in
' btnColorParams, txtParams, btnDecParams and btnIncParams, so slot i always means LineSeries(i)
' or Parameters(i). RefreshIndicatorList fills oListTempIndy, which LoadSourceType later reads.
' Tree clicks switch to AddNew, build objProp, then call LoadSourceType before ShowProperties.
Imports TorneRel.Libraries.TechnicalAnalysis
Imports TorneRel.Libraries.StockGridView
Imports STOCKCHARTXLib
Partial Public Class frmIndicatorDialog
    Inherits MasterForm

    ''' <summary>
    ''' Finds the clicked button by its position in btnColorParams, and that position indexes
    ''' LineSeries. For example, the third button gives i = 2 and edits LineSeries(2). The button is
    ''' disabled while the colour dialog is open and re-enabled afterwards.
    ''' </summary>
    Private Sub OnClickColor(ByVal Sender As Object, ByVal e As System.EventArgs)

        Dim i As Short = -1
        Dim btnColor As System.Windows.Forms.Button

        For Each btnColor In btnColorParams
            i = i + 1
            If btnColor Is Sender Then
                btnColor.Enabled = False
                ColorDialog1.Color = btnColor.BackColor
                ColorDialog1.ShowDialog()

                ' Buttons beyond the number of line series are ignored, and the dialog result is
                ' not checked. The colour is applied only when it differs from the line's current
                ' colour.
                If i <= objProp.LineSeries.Count - 1 Then
                    If ColorDialog1.Color <> objProp.LineSeries(i).LineColor Then
                        btnColor.BackColor = ColorDialog1.Color
                        objProp.LineSeries(i).LineColor = btnColor.BackColor

                        objProp.PropertyChanged = True
                        ' In Update mode the list is rebuilt as well as the chart, because the
                        ' list entries are regenerated from the indicator properties.
                        If FormStatus = PropertiesState.Update Then
                            RefreshIndicatorList()

                            MainChart.RefreshActiveIndicator(True)
                        End If

                    End If
                End If

                btnColor.Enabled = True
                ' Only one button can match the sender, so the search stops here.
                Exit For
            End If
        Next


    End Sub
    Private Sub OnTextKeyDownParam(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Leaves every key press to reach the text box.
        e.SuppressKeyPress = False
    End Sub
    ''' <summary>
    ''' Disables the decrement button at or below Min and the increment button at or above Max,
    ''' comparing everything as Decimal. For example, with Min 1, Max 200 and text "1", decrement is
    ''' disabled and increment is enabled. Empty text counts as 0. Non-numeric text would make CDec
    ''' throw, so the only caller checks IsNumeric first.
    ''' </summary>
    Private Sub UpdateIncDecButtonStatus(ByVal index As Integer, ByVal text As String)
        Dim v As Decimal
        If text = "" Then
            v = 0.0
        Else
            v = CDec(text)
        End If
        If v <= Decimal.Parse(objProp.Parameters(index).Min) Then
            btnDecParams(index).Enabled = False
        Else
            btnDecParams(index).Enabled = True
        End If

        If v >= Decimal.Parse(objProp.Parameters(index).Max) Then
            btnIncParams(index).Enabled = False
        Else
            btnIncParams(index).Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' Finds the edited box's slot by its position in txtParams. An in-range numeric value is
    ''' copied into Parameters(i). An out-of-range value only shows a message and leaves objProp
    ''' unchanged. For example, with Min 2, Max 100 and text "150", the label reads "Value is out of
    ''' range (2-100)."
    ''' </summary>
    Private Sub OnTextChangedParam(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim txtParam As System.Windows.Forms.TextBox
        Dim i As Short = -1
        For Each txtParam In txtParams
            i = i + 1
            If txtParam Is sender Then
                If txtParam.Text.Length > 0 AndAlso i <= objProp.Parameters.Count - 1 Then
                    If IsNumeric(txtParam.Text) Then
                        If Decimal.Parse(txtParam.Text) < Decimal.Parse(objProp.Parameters(i).Min) OrElse Decimal.Parse(txtParam.Text) > Decimal.Parse(objProp.Parameters(i).Max) Then
                            lblParamDetail.Text = String.Format("Value is out of range ({0}-{1}).", objProp.Parameters(i).Min, objProp.Parameters(i).Max)
                        Else
                            lblParamDetail.Text = ""
                            ' The comparison is done as Single, so "14.0" against a stored 14
                            ' counts as unchanged, and nothing is marked or redrawn.
                            If objProp.Parameters(i).Value <> CSng(txtParam.Text) Then
                                objProp.Parameters(i).Value = txtParam.Text
                                objProp.PropertyChanged = True
                                If FormStatus = PropertiesState.Update Then
                                    MainChart.RefreshActiveIndicator(True)
                                    If ListBox1.SelectedIndex >= 0 Then
                                        ' Replaces the selected list entry with the name the
                                        ' active indicator now reports, so the list follows the
                                        ' new parameter value.
                                        ListBox1.Items(ListBox1.SelectedIndex) = MainChart.ActiveChart.Indicators(MainChart.ActiveChart.SelectedIndicatorIndex).Name
                                    End If
                                End If
                            End If

                        End If
                    End If
                Else
                    If txtParam.Text <> "" Then
                        If Val(txtParam.Text) < objProp.Parameters(i).Min OrElse Val(txtParam.Text) > objProp.Parameters(i).Max Then
                            lblParamDetail.Text = String.Format("Value is out of range ({0}-{1}).", objProp.Parameters(i).Min, objProp.Parameters(i).Max)
                        Else
                            lblParamDetail.Text = ""
                        End If
                    Else
                        ' An empty box holds no value, so the permitted range is shown as a
                        ' prompt.
                        lblParamDetail.Text = String.Format("Value is out of range ({0}-{1}).", objProp.Parameters(i).Min, objProp.Parameters(i).Max)
                    End If
                End If
                ' The arrow buttons are updated for any numeric text, including values outside the
                ' range.
                If IsNumeric(txtParam.Text) Then
                    UpdateIncDecButtonStatus(i, txtParam.Text)

                End If

                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows slot 1 with its caption and value and makes its label, text box and both arrow buttons
    ''' visible. The Single value is converted implicitly to the text. ShowParameter2 to
    ''' ShowParameter6 do the same for their own slots.
    ''' </summary>
    Private Sub ShowParameter1(ByVal caption As String, ByVal value As Single)
        lblParam1.Text = caption
        txtParam1.Text = value
        lblParam1.Visible = True
        txtParam1.Visible = True
        btnDec1.Visible = True
        btnInc1.Visible = True

    End Sub
    Private Sub ShowParameter2(ByVal caption As String, ByVal value As Single)
        lblParam2.Text = caption
        txtParam2.Text = value
        lblParam2.Visible = True
        txtParam2.Visible = True
        btnDec2.Visible = True
        btnInc2.Visible = True

    End Sub
    Private Sub ShowParameter3(ByVal caption As String, ByVal value As Single)
        lblParam3.Text = caption
        txtParam3.Text = value
        lblParam3.Visible = True
        txtParam3.Visible = True
        btnDec3.Visible = True
        btnInc3.Visible = True

    End Sub
    Private Sub ShowParameter4(ByVal caption As String, ByVal value As Single)
        lblParam4.Text = caption
        txtParam4.Text = value
        lblParam4.Visible = True
        txtParam4.Visible = True
        btnDec4.Visible = True
        btnInc4.Visible = True

    End Sub
    Private Sub ShowParameter5(ByVal caption As String, ByVal value As Single)
        lblParam5.Text = caption
        txtParam5.Text = value
        lblParam5.Visible = True
        txtParam5.Visible = True
        btnDec5.Visible = True
        btnInc5.Visible = True
    End Sub
    Private Sub ShowParameter6(ByVal caption As String, ByVal value As Single)
        lblParam6.Text = caption
        txtParam6.Text = value
        lblParam6.Visible = True
        txtParam6.Visible = True
        btnDec6.Visible = True
        btnInc6.Visible = True
    End Sub
    ''' <summary>
    ''' Shows a colour button with a caption, using the given colour as its background. The
    ''' background colour is the value OnClickColor later reads as the starting colour.
    ''' </summary>
    Private Sub ShowColorObj(ByRef btnColorObj As System.Windows.Forms.Button, ByVal Caption As String, ByVal value As System.Drawing.Color)
        btnColorObj.Text = Caption
        btnColorObj.BackColor = value
        btnColorObj.Visible = True
    End Sub
    ''' <summary>
    ''' Rebuilds ListBox1 and oListTempIndy as parallel lists, in the same order, so list index n
    ''' refers to oListTempIndy(n). Any exception is swallowed.
    ''' </summary>
    Public Sub RefreshIndicatorList()
        Try
            ListBox1.BeginUpdate()
            ListBox1.Items.Clear()
            oListTempIndy.Clear()

            For i As Integer = 0 To MainChart.ActiveChart.Indicators.Count - 1
                ' Tab 0 lists every indicator. Tab k lists only indicators whose first series sits
                ' in panel k - 1; for example, tab 2 shows panel index 1.
                If TabControl1.SelectedIndex = 0 OrElse MainChart.ActiveChart.Indicators(i).Series(0).Panel.Index + 1 = TabControl1.SelectedIndex Then
                    ' Each listed indicator is renamed from its properties' text before being
                    ' shown, so the names reflect the current settings.
                    MainChart.ActiveChart.Indicators(i).Name = MainChart.ActiveChart.Indicators(i).ObjProperty.ToString()
                    ListBox1.Items.Add(MainChart.ActiveChart.Indicators(i).Name)
                    oListTempIndy.Add(MainChart.ActiveChart.Indicators(i))
                End If

            Next

            ListBox1.EndUpdate()
            ' ListBox1 is a single control shared by all tabs and is moved into whichever tab is
            ' selected.
            ListBox1.Parent.Controls.Remove(ListBox1)
            TabControl1.SelectedTab.Controls.Add(ListBox1)


            If MainChart.ActiveChart.SelectedIndicatorIndex >= 0 Then

                ' A form-level SelectedIndicatorIndex other than -1 overrides the chart's
                ' selection.
                If SelectedIndicatorIndex <> -1 Then MainChart.ActiveChart.SelectedIndicatorIndex = SelectedIndicatorIndex

                ' If the selected indicator is filtered out by the current tab, IndexOf gives -1
                ' and the list ends up with no selection.
                ListBox1.SelectedIndex = oListTempIndy.IndexOf(MainChart.ActiveChart.Indicators(MainChart.ActiveChart.SelectedIndicatorIndex))

            End If

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' The MA-type handlers convert SelectedIndex + 1 to MATypes, so each entry's position selects
    ''' the type: item 0 gives value 1 and item 9 gives value 10. Both combos must therefore keep
    ''' the same order.
    ''' </summary>
    Private Sub LoadMovingAverageType()
        With cmbMAType
            .BeginUpdate()
            .Items.Clear()
            .Items.Add(Technical.MATypes.ArithmeticMA.ToString)
            .Items.Add(Technical.MATypes.ExponentialMA.ToString)
            .Items.Add(Technical.MATypes.GeometricMA.ToString)
            .Items.Add(Technical.MATypes.HarmonicMA.ToString)
            .Items.Add(Technical.MATypes.LinearMA.ToString)
            .Items.Add(Technical.MATypes.LogarithmicMA.ToString)
            .Items.Add(Technical.MATypes.ModifiedMA.ToString)
            .Items.Add(Technical.MATypes.QuadraticMA.ToString)
            .Items.Add(Technical.MATypes.SimpleMA.ToString)
            .Items.Add(Technical.MATypes.WeightedMA.ToString)
            .EndUpdate()
        End With

        With cmbMAType2
            .BeginUpdate()
            .Items.Clear()
            .Items.Add(Technical.MATypes.ArithmeticMA.ToString)
            .Items.Add(Technical.MATypes.ExponentialMA.ToString)
            .Items.Add(Technical.MATypes.GeometricMA.ToString)
            .Items.Add(Technical.MATypes.HarmonicMA.ToString)
            .Items.Add(Technical.MATypes.LinearMA.ToString)
            .Items.Add(Technical.MATypes.LogarithmicMA.ToString)
            .Items.Add(Technical.MATypes.ModifiedMA.ToString)
            .Items.Add(Technical.MATypes.QuadraticMA.ToString)
            .Items.Add(Technical.MATypes.SimpleMA.ToString)
            .Items.Add(Technical.MATypes.WeightedMA.ToString)
            .EndUpdate()
        End With

    End Sub
    ''' <summary>
    ''' Fills the source combos. In comparison mode cmbSource gets one entry per chart symbol and
    ''' cmbSource2 stays empty. Otherwise both combos get the four price series, an average entry,
    ''' and every output series of the indicators that the last RefreshIndicatorList put in
    ''' oListTempIndy. The same Serie objects are shared by both combos.
    ''' </summary>
    Private Sub LoadSourceType()

        Dim Serie1 As Serie
        Dim symbol As String
        Dim tp As Serie
        Dim i As Integer

        cmbSource.Items.Clear()
        cmbSource2.Items.Clear()
        cmbSource.BeginUpdate()
        cmbSource2.BeginUpdate()

        ' Comparison indicators take whole symbols as their source, so price fields and indicator
        ' outputs are not offered.
        If Not objProp Is Nothing AndAlso objProp.Source = Technical.SourceTypes.Comparison Then  ' Comparison
            For Each symbol In MainChart.ActiveChart.Symbols
                Serie1 = New Serie
                Serie1.Name = symbol
                Serie1.DisplayName = Serie1.Name
                cmbSource.Items.Add(Serie1)
            Next
        Else
            'add open, high, low, close -> total: 4 item
            For i = 0 To 3
                tp = New Serie
                tp.Name = MainChart.AxStockChartX1.SeriesName(i)
                ' - Origin: symbolx.(open|high|low|close)
                ' - Display : open|high|low|close
                If MainChart.ActiveChart.Symbols.Count = 1 Then
                    ' With a single symbol, the symbol prefix is dropped for display, so
                    ' "XYZ.close" shows as "close". With several symbols the full name is kept so
                    ' entries can be told apart.
                    tp.DisplayName = tp.Name.Replace(MainChart.ActiveChart.Symbols(0) & ".", "")
                Else
                    tp.DisplayName = tp.Name
                End If
                cmbSource.Items.Add(tp)
                cmbSource2.Items.Add(tp)
            Next

            'add avg(open,high,low,close)
            tp = New Serie
            ' The average entry is always built on the first symbol.
            tp.Name = MainChart.ActiveChart.Symbols(0) & ".Avg"
            If MainChart.ActiveChart.Symbols.Count = 1 Then
                tp.DisplayName = tp.Name.Replace(MainChart.ActiveChart.Symbols(0) & ".", "")
            Else
                tp.DisplayName = tp.Name
            End If
            cmbSource.Items.Add(tp)
            cmbSource2.Items.Add(tp)

            ' if overlays only then -> all in
            ' ex: @SMA_1.sma_1,@SMA_1.sma2_1 
            ' - Origin: @Indicator.SeriesName_ID
            ' - Display : SeriesName_ID

            Dim j As Integer
            Dim u As Integer
            For j = 0 To oListTempIndy.Count - 1
                For u = 0 To oListTempIndy(j).Series.Count - 1
                    Serie1 = New Serie
                    Serie1.Name = oListTempIndy(j).Series(u).Name

                    Dim isExists As Boolean = False

                    If Not isExists Then
                        Try
                            ' Drops the prefix up to the first dot, e.g. "@SMA_1."
                            Serie1.DisplayName = Mid(Serie1.Name, InStr(Serie1.Name, ".") + 1)
                            cmbSource.Items.Add(Serie1)
                            cmbSource2.Items.Add(Serie1)
                        Catch ex As Exception
                            ' A failure is reported for that one series, and the loop continues
                            ' with the rest.
                            MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Warning")
                        End Try
                    End If
                Next
            Next
        End If
        cmbSource.EndUpdate()
        cmbSource2.EndUpdate()

    End Sub

    ''' <summary>
    ''' Stores the type as SelectedIndex + 1. Selecting the entry that already matches
    ''' objProp.MAType changes nothing and causes no redraw.
    ''' </summary>
    Private Sub cmbMAType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMAType.SelectedIndexChanged

        If cmbMAType.SelectedIndex <= -1 Then Return
        If (CInt(objProp.MAType) <> cmbMAType.SelectedIndex + 1) Then
            objProp.MAType = CType(cmbMAType.SelectedIndex + 1, Technical.MATypes)

            If FormStatus = PropertiesState.Update Then
                MainChart.RefreshActiveIndicator(True)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Same mapping as cmbMAType, applied to the second moving-average type.
    ''' </summary>
    Private Sub cmbMAType2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMAType2.SelectedIndexChanged

        If cmbMAType2.SelectedIndex <= -1 Then Return
        If (CInt(objProp.MAType2) <> cmbMAType2.SelectedIndex + 1) Then
            objProp.MAType2 = CType(cmbMAType2.SelectedIndex + 1, Technical.MATypes)
            If FormStatus = PropertiesState.Update Then
                MainChart.RefreshActiveIndicator(True)
            End If

        End If

    End Sub
    ''' <summary>
    ''' Turns a stored source name back into one the chart knows. "{n}.field" becomes symbol n plus
    ''' ".field"; for example, "{1}.close" with symbols AAA and BBB gives "BBB.close". A name equal
    ''' to the first symbol, or starting with "@", is kept. Any other name is replaced by the first
    ''' symbol, so "CCC.close" gives "AAA".
    ''' </summary>
    Private Function NormalizeSourceName(ByVal srcName As String) As String
        ' @stock -> The indicator was added when stock is not changed
        ' stock.close -> The indicator was added when stock was already changed
        Dim symbolIndex As Integer = 0
        If InStr(srcName, "{", CompareMethod.Text) > 0 Then
            Dim startIndex As Integer
            Dim endIndex As Integer
            startIndex = InStr(srcName, "{", CompareMethod.Text)
            endIndex = InStr(srcName, "}", CompareMethod.Text)
            ' The digits between the braces are converted implicitly to the symbol index.
            symbolIndex = Mid(srcName, startIndex + 1, endIndex - startIndex - 1)
            Return srcName.Replace(Mid(srcName, startIndex, endIndex - startIndex + 1), MainChart.ActiveChart.Symbols(symbolIndex))
        Else
            If srcName <> MainChart.ActiveChart.Symbols(0) Then
                If srcName.Substring(0, 1) <> "@" Then
                    srcName = MainChart.ActiveChart.Symbols(0)
                End If
            End If
        End If
        Return srcName
    End Function
    Private Function UnNormalizeSourceName(ByVal srcName As String) As String
        Dim retSource As String = ""
        Dim arrSource() As String

        Dim symbolIndex1 As Integer
        Dim symbolIndex As Integer

        If InStr(srcName, ".open", CompareMethod.Text) > 0 OrElse InStr(srcName, ".high", CompareMethod.Text) > 0 OrElse InStr(srcName, ".low", CompareMethod.Text) > 0 OrElse InStr(srcName, ".Avg", CompareMethod.Text) > 0 OrElse InStr(srcName, ".close", CompareMethod.Text) > 0 Then
            arrSource = Split(srcName, ".")
            For symbolIndex1 = 0 To MainChart.ActiveChart.Symbols.Count - 1
                If MainChart.ActiveChart.Symbols(symbolIndex1) = arrSource(0) Then
                    retSource = String.Join("", "{", symbolIndex1, "}.", arrSource(1))
                    objProp.SymbolSourceIndex = symbolIndex1
                    Exit For
                End If
            Next
            ' No symbol matched the prefix. In comparison mode the whole name may itself be a
            ' symbol, and either way the name is kept as it is.
            If retSource = "" Then
                If objProp.Source = Technical.SourceTypes.Comparison Then
                    For symbolIndex = 0 To MainChart.ActiveChart.Symbols.Count - 1
                        If MainChart.ActiveChart.Symbols(symbolIndex) = srcName Then
                            objProp.SymbolSourceIndex = symbolIndex
                            Exit For
                        End If
                    Next
                End If
                retSource = srcName
            End If
        Else
            ' Comparison
            If objProp.Source = Technical.SourceTypes.Comparison Then
                For symbolIndex = 0 To MainChart.ActiveChart.Symbols.Count - 1
                    If MainChart.ActiveChart.Symbols(symbolIndex) = srcName Then
                        objProp.SymbolSourceIndex = symbolIndex
                        Exit For
                    End If
                Next
            End If
            retSource = srcName
        End If

        Return retSource

    End Function
    ''' <summary>
    ''' Stores the chosen Serie's full name in stored form: cmbSource writes SourceName and any
    ''' other combo writes SourceName2. In Update mode the list is rebuilt after the redraw so the
    ''' entry names and the selection are refreshed.
    ''' </summary>
    Private Sub SelectSourceChanged(ByVal Sender As Object, ByVal e As System.EventArgs)

        Dim cb As System.Windows.Forms.ComboBox
        cb = CType(Sender, System.Windows.Forms.ComboBox)
        If cb.SelectedIndex <= -1 Then Return
        objProp.PropertyChanged = True
        If cb Is cmbSource Then
            objProp.SourceName = UnNormalizeSourceName(CType(cb.SelectedItem, Serie).Name)
        Else
            objProp.SourceName2 = UnNormalizeSourceName(CType(cb.SelectedItem, Serie).Name)
        End If

        If FormStatus = PropertiesState.Update Then
            MainChart.RefreshActiveIndicator(True)

            ' remember the selected item
            RefreshIndicatorList()
        End If

    End Sub
    ''' <summary>
    ''' Line-size combo k edits LineSeries(k - 1) and stores SelectedIndex + 1 as the size. For
    ''' example, the third entry of cmbLineSize2 sets LineSeries(1) to LineSizes value 3.
    ''' </summary>
    Private Sub SelectLineSizeChanged(ByVal Sender As Object, ByVal e As System.EventArgs)

        Dim cb As System.Windows.Forms.ComboBox
        cb = CType(Sender, System.Windows.Forms.ComboBox)
        If cb.SelectedIndex <= -1 Then Return
        Dim index As Integer = cb.SelectedIndex
        If cb Is cmbLineSize1 Then
            objProp.LineSeries(0).LineSize = CType(index + 1, TorneRel.Libraries.TechnicalAnalysis.Technical.LineSizes)
        ElseIf cb Is cmbLineSize2 Then
            objProp.LineSeries(1).LineSize = CType(index + 1, TorneRel.Libraries.TechnicalAnalysis.Technical.LineSizes)
        ElseIf cb Is cmbLineSize3 Then
            objProp.LineSeries(2).LineSize = CType(index + 1, TorneRel.Libraries.TechnicalAnalysis.Technical.LineSizes)
        ElseIf cb Is cmbLineSize4 Then
            objProp.LineSeries(3).LineSize = CType(index + 1, TorneRel.Libraries.TechnicalAnalysis.Technical.LineSizes)
        ElseIf cb Is cmbLineSize5 Then
            objProp.LineSeries(4).LineSize = CType(index + 1, TorneRel.Libraries.TechnicalAnalysis.Technical.LineSizes)
        ElseIf cb Is cmbLineSize6 Then
            objProp.LineSeries(5).LineSize = CType(index + 1, TorneRel.Libraries.TechnicalAnalysis.Technical.LineSizes)
        ElseIf cb Is cmbLineSize7 Then
            objProp.LineSeries(6).LineSize = CType(index + 1, TorneRel.Libraries.TechnicalAnalysis.Technical.LineSizes)
        ElseIf cb Is cmbLineSize8 Then
            objProp.LineSeries(7).LineSize = CType(index + 1, TorneRel.Libraries.TechnicalAnalysis.Technical.LineSizes)
        End If

        objProp.PropertyChanged = True
        If FormStatus = PropertiesState.Update Then
            MainChart.RefreshActiveIndicator(True)
        End If

    End Sub
    Private Sub SelectDecimalChanged(ByVal Sender As Object, ByVal e As System.EventArgs)
        Dim cb As System.Windows.Forms.ComboBox
        cb = CType(Sender, System.Windows.Forms.ComboBox)
        If cb.SelectedIndex <= -1 Then Return
        ' The entry's text itself is the number of places, so "3" stores 3.
        objProp.DecimalPlaces = CInt(cb.Text)
        objProp.PropertyChanged = True
        If FormStatus = PropertiesState.Update Then
            MainChart.RefreshActiveIndicator(True)
        End If

    End Sub
    Private Sub TreeViewIndicator_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeViewIndicator.Click
        TreeViewIndicator.Focus()

    End Sub
    ''' <summary>
    ''' Starts adding a new indicator: it clears the list selection, switches to AddNew and hides
    ''' the editors. Only nodes whose Tag is empty or missing, and whose path contains "\" (anything
    ''' but a top-level node), are acted on. Errors outside the inner block are swallowed.
    ''' </summary>
    Private Sub TreeViewIndicator_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewIndicator.NodeMouseClick
        Try
            ListBox1.SelectedIndex = -1
            Dim result As String = ""
            Dim ip As TorneRel.Libraries.TechnicalAnalysis.IndicatorProperty = Nothing
            FormStatus = PropertiesState.AddNew
            HideAllControl()
            Dim n As TreeNode = e.Node
            If n IsNot Nothing AndAlso n.Tag = "" Then
                result = n.FullPath
                If InStr(result, "\") > 0 Then
                    ' Built-in indicators are looked up by node name. Only when the lookup yields
                    ' nothing and the first path segment is "Indicator Custom" is a custom
                    ' indicator built from its formula file.
                    objProp = GlobalTechnical.GetTechnical("." + n.Name)
                    Try
                        If objProp Is Nothing Then
                            Dim arr() As String = Split(result, "\", , CompareMethod.Text)
                            If arr(0) = "Indicator Custom" Then
                                objProp = New TechnicalIC
                                DirectCast(objProp, TechnicalIC).TS_OUTPUT = MainChart.TS_OUTPUT
                                objProp.strBIName = arr(1)
                                ' The formula file is named after the second path segment. If
                                ' reading it or Calculate fails, the inner Catch reports the error
                                ' and stops before the properties are shown.
                                Dim formula As String = My.Computer.FileSystem.ReadAllText(MainChart.pathTrdescript & "\" & arr(1) & ".ini")
                                objProp.strBIFormular = formula
                                objProp.Db = MainChart.GetDataIndicatorByScale(MainChart.ActiveChart.Panels(0).ScaleType)
                                DirectCast(objProp, TechnicalIC).Calculate()

                            End If
                        End If
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Warning")
                        btnAdd.Enabled = False
                        btnAddNew.Enabled = False
                        Return
                    End Try
                    LoadSourceType()
                    ShowProperties()
                    ' An overlays-only indicator can be added only with btnAdd; others may also
                    ' use btnAddNew. Remove stays disabled because nothing has been added yet.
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
            ' Returns focus to the tree after the editors were rebuilt.
            TreeViewIndicator.Focus()

        Catch ex As Exception
        End Try
    End Sub
    Private Sub TreeViewIndicatorExpert_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs)
        ' Passes the clicked node to ClickTreeViewExpert.
        ClickTreeViewExpert(e.Node)
    End Sub
    Private Sub TreeViewIndicatorCustom_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs)

        ' Passes the clicked node to ClickTreeView.
        ClickTreeView(e.Node)
    End Sub
    ''' <summary>
    ''' Builds an expert indicator for a second-level node under "Indicator Expert". It reads the
    ''' formula file from the backtest folder named after the second path segment and calculates it
    ''' on the first panel's scale data. Under any other first segment, objProp keeps its previous
    ''' value and is shown as it is.
    ''' </summary>
    Public Sub ClickTreeViewExpert(ByVal n As TreeNode)

        Try
            Dim result As String = ""
            Dim ip As TorneRel.Libraries.TechnicalAnalysis.IndicatorProperty = Nothing

            FormStatus = PropertiesState.AddNew
            HideAllControl()

            If n IsNot Nothing AndAlso n.Tag = "" Then
                result = n.FullPath
                If InStr(result, "\") > 0 Then
                    Try
                        Dim arr() As String = Split(result, "\", , CompareMethod.Text)
                        If arr(0) = "Indicator Expert" Then
                            objProp = New TechnicalEC
                            DirectCast(objProp, TechnicalEC).TS_Backtest = MainChart.TS_Backtest
                            objProp.strBIName = arr(1)
                            Dim formula As String = My.Computer.FileSystem.ReadAllText(MainChart.pathBackTest & "\" & arr(1) & ".ini")
                            objProp.strBIFormular = formula
                            objProp.Db = MainChart.GetDataIndicatorByScale(MainChart.ActiveChart.Panels(0).ScaleType)

                            DirectCast(objProp, TechnicalEC).Calculate()

                        End If
                    Catch ex As Exception
                        ' A read or calculation failure is reported, the add buttons are disabled
                        ' and the editors are left hidden.
                        MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Warning")
                        btnAdd.Enabled = False
                        btnAddNew.Enabled = False
                        Return
                    End Try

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

            ' Focus goes to TreeViewExpert once the properties are shown.
            TreeViewExpert.Focus()

        Catch ex As Exception
        End Try


    End Sub

End Class
