' Formats, colours and filters the rows of the control's comparison grids, and styles its tool
' strips. The control shows either one vertical grid or a left and right horizontal pair, chosen
' by m_CompareAvgType, and most methods branch on that value and apply the same column layout to
' each grid present. Column widths are percentages in ColWidth scaled to PictureBox1's width, and
' halved for each horizontal grid. The Refresh helpers write a cell only when its value differs
' and then start Timer1; SetFontColor maps symbols from oListOfSymbol onto grid rows through them.
' CheckIsInCondition tests a symbol against the filter values entered in the tool strip, and each
' method hands its exceptions to DetectErrorMsg instead of rethrowing.
Imports System.Reflection
Imports clsGridList.clsGridList
Partial Public Class wcCompareAVGVol
   Inherits System.Windows.Forms.UserControl

#Region "Private Sub & Function"
   '########################################################
   Private Sub SetHideColumn(ByVal Type As String)
      ' Switches between two layouts: "Hide" collapses columns 6 and 7 and shows column 8, "Show"
      ' does the reverse; any other Type string changes nothing. Grid column i takes percentage
      ' ColWidth(i - 1) of PictureBox1's width, so this must run again after that width changes.
      Try
         Select Case m_CompareAvgType
            Case enumCompareAvgType.Vertical
               If Type = "Hide" Then
                  ' Worked example: ColWidth(0) = 20 and a width of 500 give 20 * 500 / 100 = 100
                  ' pixels. Math.Round rounds halves to the even number, so 12.5 becomes 12.
                  oGridVertical.ColumnWidth(1) = Math.Round(ColWidth(0) * Me.PictureBox1.Width / 100)
                  oGridVertical.ColumnWidth(2) = Math.Round(ColWidth(1) * Me.PictureBox1.Width / 100)
                  oGridVertical.ColumnWidth(3) = Math.Round(ColWidth(2) * Me.PictureBox1.Width / 100)
                  oGridVertical.ColumnWidth(4) = Math.Round(ColWidth(3) * Me.PictureBox1.Width / 100)
                  oGridVertical.ColumnWidth(5) = Math.Round(ColWidth(4) * Me.PictureBox1.Width / 100)
                  ' In this layout column 8 takes the width of ColWidth(7), while ColWidth(5) and
                  ' ColWidth(6) go unused.
                  oGridVertical.ColumnWidth(8) = Math.Round(ColWidth(7) * Me.PictureBox1.Width / 100)
                  ' Hidden columns get both zero width and ColumnVisible False, so neither setting
                  ' alone decides whether they appear.
                  oGridVertical.ColumnWidth(6) = 0
                  oGridVertical.ColumnWidth(7) = 0
                  oGridVertical.ColumnVisible(6) = False
                  oGridVertical.ColumnVisible(7) = False
                  '=====> 20110525 - Modified
                  oGridVertical.ColumnVisible(8) = True
               ElseIf Type = "Show" Then
                  oGridVertical.ColumnWidth(1) = Math.Round(ColWidth(0) * Me.PictureBox1.Width / 100)
                  oGridVertical.ColumnWidth(2) = Math.Round(ColWidth(1) * Me.PictureBox1.Width / 100)
                  oGridVertical.ColumnWidth(3) = Math.Round(ColWidth(2) * Me.PictureBox1.Width / 100)
                  oGridVertical.ColumnWidth(4) = Math.Round(ColWidth(3) * Me.PictureBox1.Width / 100)
                  oGridVertical.ColumnWidth(5) = Math.Round(ColWidth(4) * Me.PictureBox1.Width / 100)
                  oGridVertical.ColumnWidth(6) = Math.Round(ColWidth(5) * Me.PictureBox1.Width / 100)
                  oGridVertical.ColumnWidth(7) = Math.Round(ColWidth(6) * Me.PictureBox1.Width / 100)
                  ' Column 8 is collapsed here, so only one of the groups (6 and 7, or 8) is on
                  ' screen at a time.
                  oGridVertical.ColumnWidth(8) = 0

                  oGridVertical.ColumnVisible(6) = True
                  oGridVertical.ColumnVisible(7) = True
                  '=====> 20110525 - Modified
                  oGridVertical.ColumnVisible(8) = False
               End If

            Case enumCompareAvgType.Horizontal
               Dim oGrid As clsGridList.clsGridList
               If Type = "Hide" Then
                  ' Both horizontal grids get identical settings; i only picks which grid the loop
                  ' body works on.
                  For i As Byte = 0 To 1
                     If i = 0 Then
                        oGrid = oGridHorizonLeft
                     Else
                        oGrid = oGridHorizonRight
                     End If

                     ' The extra division by 2 gives each horizontal grid half the width the
                     ' vertical grid would get: ColWidth(0) = 20 at width 500 gives 50 pixels.
                     oGrid.ColumnWidth(1) = Math.Round(ColWidth(0) * Me.PictureBox1.Width / 100 / 2)
                     oGrid.ColumnWidth(2) = Math.Round(ColWidth(1) * Me.PictureBox1.Width / 100 / 2)
                     oGrid.ColumnWidth(3) = Math.Round(ColWidth(2) * Me.PictureBox1.Width / 100 / 2)
                     oGrid.ColumnWidth(4) = Math.Round(ColWidth(3) * Me.PictureBox1.Width / 100 / 2)
                     oGrid.ColumnWidth(5) = Math.Round(ColWidth(4) * Me.PictureBox1.Width / 100 / 2)
                     oGrid.ColumnWidth(8) = Math.Round(ColWidth(7) * Me.PictureBox1.Width / 100 / 2)
                     oGrid.ColumnWidth(6) = 0
                     oGrid.ColumnWidth(7) = 0

                     oGrid.ColumnVisible(6) = False
                     oGrid.ColumnVisible(7) = False
                     '=====> 20110525 - Modified
                     oGrid.ColumnVisible(8) = True
                  Next
               ElseIf Type = "Show" Then
                  For i As Byte = 0 To 1
                     If i = 0 Then
                        oGrid = oGridHorizonLeft
                     Else
                        oGrid = oGridHorizonRight
                     End If

                     oGrid.ColumnWidth(1) = Math.Round(ColWidth(0) * Me.PictureBox1.Width / 100 / 2)
                     oGrid.ColumnWidth(2) = Math.Round(ColWidth(1) * Me.PictureBox1.Width / 100 / 2)
                     oGrid.ColumnWidth(3) = Math.Round(ColWidth(2) * Me.PictureBox1.Width / 100 / 2)
                     oGrid.ColumnWidth(4) = Math.Round(ColWidth(3) * Me.PictureBox1.Width / 100 / 2)
                     oGrid.ColumnWidth(5) = Math.Round(ColWidth(4) * Me.PictureBox1.Width / 100 / 2)
                     oGrid.ColumnWidth(6) = Math.Round(ColWidth(5) * Me.PictureBox1.Width / 100 / 2)
                     oGrid.ColumnWidth(7) = Math.Round(ColWidth(6) * Me.PictureBox1.Width / 100 / 2)
                     oGrid.ColumnWidth(8) = 0

                     oGrid.ColumnVisible(6) = True
                     oGrid.ColumnVisible(7) = True
                     '=====> 20110525 - Modified
                     oGrid.ColumnVisible(8) = False
                  Next
               End If
         End Select

      Catch ex As Exception
         DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString, ex, "")
      End Try
   End Sub
   '########################################################
   Private Sub SetFormatString()
      ' Sets alignment and number formats for every data row, from row 2 up to and including Rows;
      ' rows before 2 are left alone. Column 3 is aligned but gets no format string here, so
      ' whatever format it already has stays.
      Try
         Select Case m_CompareAvgType
            Case enumCompareAvgType.Vertical
               For intRow As Byte = 2 To oGridVertical.Rows
                  ' Column 1 is left-aligned and column 2 centred; every numeric column from 3 to
                  ' 8 is right-aligned.
                  oGridVertical.TextAlignMatrix(intRow, 1) = clsGridList.TextAlign.AlignLeft
                  oGridVertical.TextAlignMatrix(intRow, 2) = clsGridList.TextAlign.AlignCenter
                  oGridVertical.TextAlignMatrix(intRow, 3) = clsGridList.TextAlign.AlignRight
                  oGridVertical.TextAlignMatrix(intRow, 4) = clsGridList.TextAlign.AlignRight
                  oGridVertical.TextAlignMatrix(intRow, 5) = clsGridList.TextAlign.AlignRight
                  oGridVertical.TextAlignMatrix(intRow, 6) = clsGridList.TextAlign.AlignRight
                  oGridVertical.TextAlignMatrix(intRow, 7) = clsGridList.TextAlign.AlignRight
                  '=====> 20110525 - Modified
                  oGridVertical.TextAlignMatrix(intRow, 8) = clsGridList.TextAlign.AlignRight

                  oGridVertical.FormatStringMatrix(intRow, 1) = ""
                  oGridVertical.FormatStringMatrix(intRow, 2) = ""
                  ' "#,##0" shows whole numbers with group separators, so 1234567 becomes
                  ' "1,234,567"; "#,##0.00" keeps two decimals, so 1234.5 becomes "1,234.50". The
                  ' separators follow the current culture.
                  oGridVertical.FormatStringMatrix(intRow, 4) = "#,##0"
                  oGridVertical.FormatStringMatrix(intRow, 5) = "#,##0.00"
                  oGridVertical.FormatStringMatrix(intRow, 6) = "#,##0.00"
                  oGridVertical.FormatStringMatrix(intRow, 7) = "#,##0.00"
                  '=====> 20110525 - Modified
                  oGridVertical.FormatStringMatrix(intRow, 8) = "#,##0"
               Next

            Case enumCompareAvgType.Horizontal
               Dim oGrid As clsGridList.clsGridList
               ' Runs once per horizontal grid, each with its own row count.
               For i As Byte = 0 To 1
                  If i = 0 Then
                     oGrid = oGridHorizonLeft
                  Else
                     oGrid = oGridHorizonRight
                  End If
                  For intRow As Byte = 2 To oGrid.Rows
                     oGrid.TextAlignMatrix(intRow, 1) = clsGridList.TextAlign.AlignLeft
                     oGrid.TextAlignMatrix(intRow, 2) = clsGridList.TextAlign.AlignCenter
                     oGrid.TextAlignMatrix(intRow, 3) = clsGridList.TextAlign.AlignRight
                     oGrid.TextAlignMatrix(intRow, 4) = clsGridList.TextAlign.AlignRight
                     oGrid.TextAlignMatrix(intRow, 5) = clsGridList.TextAlign.AlignRight
                     oGrid.TextAlignMatrix(intRow, 6) = clsGridList.TextAlign.AlignRight
                     oGrid.TextAlignMatrix(intRow, 7) = clsGridList.TextAlign.AlignRight
                     '=====> 20110525 - Modified
                     oGrid.TextAlignMatrix(intRow, 8) = clsGridList.TextAlign.AlignRight

                     oGrid.FormatStringMatrix(intRow, 1) = ""
                     oGrid.FormatStringMatrix(intRow, 2) = ""
                     oGrid.FormatStringMatrix(intRow, 4) = "#,##0"
                     oGrid.FormatStringMatrix(intRow, 5) = "#,##0.00"
                     oGrid.FormatStringMatrix(intRow, 6) = "#,##0.00"
                     oGrid.FormatStringMatrix(intRow, 7) = "#,##0.00"
                     '=====> 20110525 - Modified
                     oGrid.FormatStringMatrix(intRow, 8) = "#,##0"
                  Next
               Next
         End Select
      Catch ex As Exception
         DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString, ex, "")
      End Try
   End Sub
   '########################################################
   Private Function GetCompareColor(ByVal CompareValue As Double, ByVal InputValue As Double) As System.Drawing.Color
      ' Picks the up colour when InputValue is above CompareValue, the down colour when below, and
      ' the no-change colour otherwise. With CompareValue 0, an input of -0.5 gives m_DownColor. A
      ' NaN input fails both comparisons and gets m_NoChgColor. If the catch runs, the function
      ' ends without a Return and yields Color.Empty.
      Try

         If InputValue > CompareValue Then
            Return m_UpColor
         ElseIf InputValue < CompareValue Then
            Return m_DownColor
         Else
            Return m_NoChgColor
         End If
      Catch ex As Exception
         DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString, ex, "")
      End Try
   End Function
   '########################################################
   Private Sub RefreshFontColor(ByVal Row As Byte, ByVal Col As Byte, ByVal Color As System.Drawing.Color, ByVal type As String)
      ' Chooses the grid from type: "V" is the vertical grid, "L" the left horizontal grid, and
      ' any other string the right one. The cell is written, and Timer1 started, only when the
      ' colour differs.
      Try
         Dim oGrid As clsGridList.clsGridList
         If type = "V" Then
            oGrid = oGridVertical
         ElseIf type = "L" Then
            oGrid = oGridHorizonLeft
         Else
            oGrid = oGridHorizonRight
         End If
         ' Color equality also compares how a colour was made, so a named colour and a FromArgb
         ' colour with the same ARGB value count as different and still cause a write.
         If oGrid.ForeColorMatrix(Row, Col) <> Color Then
            oGrid.ForeColorMatrix(Row, Col) = Color
            Timer1.Start()
         End If
      Catch ex As Exception
         DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString, ex, "")
      End Try
   End Sub
   '########################################################
   Private Sub RefreshBgColor(ByVal Row As Byte, ByVal Col As Byte, ByVal Color As System.Drawing.Color, ByVal type As String)
      ' Background counterpart of RefreshFontColor, with the same grid choice from type and the
      ' same write-only-on-change rule.
      Try
         Dim oGrid As clsGridList.clsGridList
         If type = "V" Then
            oGrid = oGridVertical
         ElseIf type = "L" Then
            oGrid = oGridHorizonLeft
         Else
            oGrid = oGridHorizonRight
         End If
         If oGrid.BackColorMatrix(Row, Col) <> Color Then
            oGrid.BackColorMatrix(Row, Col) = Color
            Timer1.Start()
         End If
      Catch ex As Exception
         DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString, ex, "")
      End Try
   End Sub
   '########################################################
   Private Sub RefreshTextMatrix(ByVal Row As Byte, ByVal Col As Byte, ByVal Text As String, ByVal type As String)
      ' Compares old and new text after turning both into two-decimal form when numeric, so
      ' "1234.5" and "1,234.50" count as equal and cause no write or Timer1 start.
      Try
         Dim oGrid As clsGridList.clsGridList
         If type = "V" Then
            oGrid = oGridVertical
         ElseIf type = "L" Then
            oGrid = oGridHorizonLeft
         Else
            oGrid = oGridHorizonRight
         End If
         '-----------------------------------------> 20120229 
         Dim TextRefresh As String = Text

         Dim currentText As String = oGrid.TextMatrix(Row, Col)
         If (IsNumeric(currentText)) Then
            ' Because both sides are rounded to two decimals, 1.001 and 1.004 both become "1.00"
            ' and the cell keeps its old text.
            currentText = Format(CDbl(currentText), "#,##0.00")
         End If

         If (IsNumeric(TextRefresh)) Then
            TextRefresh = Format(CDbl(TextRefresh), "#,##0.00")
         End If

         If (currentText <> TextRefresh) Then
            ' The unformatted Text is stored, not TextRefresh; display formatting is left to the
            ' grid's FormatStringMatrix.
            oGrid.TextMatrix(Row, Col) = Text
            Timer1.Start()
         End If
      Catch ex As Exception
         DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString, ex, "")
      End Try
   End Sub
   '########################################################
   Private Sub SetTextBoxColor()
      ' Gives the five filter text boxes and the comparison combo box the same TextBoxBgColor and
      ' TextBoxForeColor.
      Try
         tstxtAvgVal5.BackColor = TextBoxBgColor
         tstxtPCMPR.BackColor = TextBoxBgColor
         tstxtPBuyVol.BackColor = TextBoxBgColor
         tstxtPSellVol.BackColor = TextBoxBgColor
         tstxtPChg.BackColor = TextBoxBgColor

         tstxtAvgVal5.ForeColor = TextBoxForeColor
         tstxtPCMPR.ForeColor = TextBoxForeColor
         tstxtPBuyVol.ForeColor = TextBoxForeColor
         tstxtPSellVol.ForeColor = TextBoxForeColor
         tstxtPChg.ForeColor = TextBoxForeColor

         tscmbPChg.BackColor = TextBoxBgColor
         tscmbPChg.ForeColor = TextBoxForeColor
      Catch ex As Exception
         DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString, ex, "")
      End Try
   End Sub
   '########################################################
   Private Sub SetToolStripRenderMode()
      Try

         ' Both tool strips share one render mode, but only tsTopMenu's mode decides the text box
         ' border.
         tsTopMenu.RenderMode = Me.oToolStripRenderMode
         tsGeneral.RenderMode = Me.oToolStripRenderMode

         ' Professional and ManagerRenderMode get a flat single border; any other mode gets the 3D
         ' border.
         If tsTopMenu.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional OrElse tsTopMenu.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode Then
            tstxtAvgVal5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
         Else
            tstxtAvgVal5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
         End If
         ' Copies from tstxtAvgVal5, so this has to run after its border is set above.
         tstxtPCMPR.BorderStyle = tstxtAvgVal5.BorderStyle
         tstxtPBuyVol.BorderStyle = tstxtAvgVal5.BorderStyle
         tstxtPSellVol.BorderStyle = tstxtAvgVal5.BorderStyle
         tstxtPChg.BorderStyle = tstxtAvgVal5.BorderStyle

      Catch ex As Exception
         DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString, ex, "")
      End Try
   End Sub
   '########################################################
   Private Sub SetToolStripComboBox()
      Try

         ' Restores a stored comparison symbol as the combo selection when there is one.
         If Not PChgSymbol Is Nothing AndAlso PChgSymbol <> "" Then
            tscmbPChg.SelectedItem = PChgSymbol
         Else

            ' With no stored symbol, the first list item is selected and its text saved back into
            ' PChgSymbol. An empty list makes index 0 throw, which the catch reports.
            tscmbPChg.SelectedIndex = 0
            PChgSymbol = tscmbPChg.Text

         End If

      Catch ex As Exception
         DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString, ex, "")
      End Try
   End Sub
   '########################################################
   Private Sub SetToolStripColor()
      ' Only ToolStripButton and ToolStripLabel items are recoloured; the text boxes and combo box
      ' get their colours in SetTextBoxColor.
      Try
         tsTopMenu.BackColor = Me.ToolStripBgColor
         For Each objTop As Object In tsTopMenu.Items
            ' The two type checks are separate, so an item of either type is recoloured once.
            If TypeOf objTop Is ToolStripButton Then
               CType(objTop, ToolStripButton).BackColor = Me.ToolStripBgColor
               CType(objTop, ToolStripButton).ForeColor = Me.ToolStripForeColor
            End If
            If TypeOf objTop Is ToolStripLabel Then
               CType(objTop, ToolStripLabel).BackColor = Me.ToolStripBgColor
               CType(objTop, ToolStripLabel).ForeColor = Me.ToolStripForeColor
            End If
         Next

         tsGeneral.BackColor = Me.ToolStripBgColor
         For Each obj As Object In tsGeneral.Items
            If TypeOf obj Is ToolStripButton Then
               CType(obj, ToolStripButton).BackColor = Me.ToolStripBgColor
               CType(obj, ToolStripButton).ForeColor = Me.ToolStripForeColor
            End If
            If TypeOf obj Is ToolStripLabel Then
               CType(obj, ToolStripLabel).BackColor = Me.ToolStripBgColor
               CType(obj, ToolStripLabel).ForeColor = Me.ToolStripForeColor
            End If
         Next

      Catch ex As Exception
         DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString, ex, "")
      End Try
   End Sub
   '########################################################
   Private Sub SetFontColor()
      ' Vertical layout: symbol index i goes to row i + 2. Horizontal layout: indexes 0 to 14 go
      ' to rows 2 to 16 of the left grid and indexes 15 to 29 to rows 2 to 16 of the right grid;
      ' symbols beyond index 29 get no colour here.
      Try
         Select Case m_CompareAvgType
            Case enumCompareAvgType.Vertical
               Dim LastSymbolColor As System.Drawing.Color
               Dim ChgColor As System.Drawing.Color
               Dim PChgColor As System.Drawing.Color
               Dim oSymbol As clsSymbol
               Dim intRow As Byte
               For index As Byte = 0 To oListOfSymbol.Symbols.Count - 1
                  oSymbol = oListOfSymbol.Symbols(index)
                  ' Columns 1, 2 and 6 share the colour from GetColorLastSymbol.
                  LastSymbolColor = GetColorLastSymbol(oSymbol)
                  ' Chg and PChg are compared with zero, so a positive change gets m_UpColor and
                  ' zero gets m_NoChgColor.
                  ChgColor = GetCompareColor(0, oSymbol.Chg)
                  PChgColor = GetCompareColor(0, oSymbol.PChg)
                  ' Rows start at 2 to line up with the rows SetFormatString formats: index 0 goes
                  ' to row 2.
                  intRow = index + 2
                  RefreshFontColor(intRow, 1, LastSymbolColor, "V")
                  RefreshFontColor(intRow, 2, LastSymbolColor, "V")
                  RefreshFontColor(intRow, 6, LastSymbolColor, "V")
                  ' Column 7 shows the sign colour of either Chg or PChg, as set by the vertical
                  ' style.
                  If ChgPChgVerticalStyle = enumChgPChgStyle.Chg Then
                     RefreshFontColor(intRow, 7, ChgColor, "V")
                  Else
                     RefreshFontColor(intRow, 7, PChgColor, "V")
                  End If
                  '=====> 20110525 - Modified
                  RefreshFontColor(intRow, 8, m_VolumeColor, "V")
               Next
            Case enumCompareAvgType.Horizontal
               Dim LastSymbolColor As System.Drawing.Color
               Dim ChgColor As System.Drawing.Color
               Dim PChgColor As System.Drawing.Color
               Dim oSymbol As clsSymbol
               Dim intRow As Byte
               Dim type As String
               For i As Byte = 0 To 1
                  If i = 0 Then
                     type = "L"
                     For index As Byte = 0 To 14
                        ' With fewer than 15 symbols, the remaining left rows are skipped and keep
                        ' their earlier colours.
                        If (index < oListOfSymbol.Symbols.Count) Then
                           oSymbol = oListOfSymbol.Symbols(index)
                           LastSymbolColor = GetColorLastSymbol(oSymbol)
                           ChgColor = GetCompareColor(0, oSymbol.Chg)
                           PChgColor = GetCompareColor(0, oSymbol.PChg)
                           intRow = index + 2
                           RefreshFontColor(intRow, 1, LastSymbolColor, type)
                           RefreshFontColor(intRow, 2, LastSymbolColor, type)
                           RefreshFontColor(intRow, 6, LastSymbolColor, type)
                           ' The left and right grids each have their own Chg/PChg style.
                           If ChgPChgHorizontalLeftStyle = enumChgPChgStyle.Chg Then
                              RefreshFontColor(intRow, 7, ChgColor, type)
                           Else
                              RefreshFontColor(intRow, 7, PChgColor, type)
                           End If
                           '=====> 20110525 - Modified
                           RefreshFontColor(intRow, 8, m_VolumeColor, type)
                        End If

                     Next
                  Else
                     type = "R"
                     ' The right grid counts its own rows from 2, so symbol index 15 lands on row
                     ' 2 and index 20 on row 7.
                     intRow = 2
                     For index As Byte = 15 To 29
                        If (index < oListOfSymbol.Symbols.Count AndAlso oListOfSymbol.Symbols.Count > 15) Then
                           oSymbol = oListOfSymbol.Symbols(index)
                           LastSymbolColor = GetColorLastSymbol(oSymbol)
                           ChgColor = GetCompareColor(0, oSymbol.Chg)
                           PChgColor = GetCompareColor(0, oSymbol.PChg)
                           RefreshFontColor(intRow, 1, LastSymbolColor, type)
                           RefreshFontColor(intRow, 2, LastSymbolColor, type)
                           RefreshFontColor(intRow, 6, LastSymbolColor, type)
                           If ChgPChgHorizontalRightStyle = enumChgPChgStyle.Chg Then
                              RefreshFontColor(intRow, 7, ChgColor, type)
                           Else
                              RefreshFontColor(intRow, 7, PChgColor, type)
                           End If
                           '=====> 20110525 - Modified
                           RefreshFontColor(intRow, 8, m_VolumeColor, type)
                        End If

                        ' The row advances even for skipped indexes, so row numbers stay tied to
                        ' symbol positions.
                        intRow = intRow + 1
                     Next
                  End If

               Next
         End Select
      Catch ex As Exception
         DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString, ex, "")
      End Try
   End Sub
   '########################################################
   Private Function CheckIsInCondition(ByVal oSymbol As clsSymbol) As Boolean
      ' Applies the filters in order: AvgVal5, PCMPR, PBuyVol, PSellVol, then PChg. Once one
      ' fails, IsValid stays False because each later check needs IsValid = True. A blank or
      ' non-numeric entry in PCMPR, PBuyVol, PSellVol or PChg leaves that filter out. A non-blank,
      ' non-numeric AvgVal5 leaves IsValid at its default False, so the symbol is rejected.
      Try
         Dim IsValid As Boolean
         ' With the AvgVal5 box blank, every symbol passes that filter.
         If AvgVal5 = "" Then
            IsValid = True
         End If
         If AvgVal5 <> "" AndAlso IsNumeric(AvgVal5) Then
            ' The AvgVal5 entry is in thousands: entering 5 sets a threshold of 5000, so a symbol
            ' averaging 4800 fails.
            If oSymbol.AvgVal5 >= CDbl(AvgVal5) * 1000 Then
               IsValid = True
            Else
               IsValid = False
            End If
         End If

         If PCMPR <> "" Then
            If IsValid = True AndAlso IsNumeric(PCMPR) Then
               ' The symbol's value must be at least the entered value to pass.
               If oSymbol.PCMPR >= PCMPR Then
                  IsValid = True
               Else
                  IsValid = False
               End If
            End If
         End If
         If PBuyVol <> "" Then
            If IsValid = True AndAlso IsNumeric(PBuyVol) Then
               If oSymbol.PBuyVol >= PBuyVol Then
                  IsValid = True
               Else
                  IsValid = False
               End If
            End If
         End If
         If PSellVol <> "" Then
            If IsValid = True AndAlso IsNumeric(PSellVol) Then
               If oSymbol.PSellVol >= PSellVol Then
                  IsValid = True
               Else
                  IsValid = False
               End If
            End If
         End If
         ' PChgSymbol ">=" makes PChg a lower bound, and any other symbol makes it an upper bound.
         ' With PChg "2" and "<=", a symbol at 1.5 passes and one at 3 fails.
         If PChg <> "" AndAlso IsValid = True AndAlso IsNumeric(PChg) Then
            If PChgSymbol = ">=" Then
               If oSymbol.PChg >= PChg Then
                  IsValid = True
               Else
                  IsValid = False
               End If
            Else
               If oSymbol.PChg <= PChg Then
                  IsValid = True
               Else
                  IsValid = False
               End If
            End If

         End If
         Return IsValid
      Catch ex As Exception
         DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString, ex, "")
         ' A failed check counts as not matching, so the symbol is excluded.
         Return False
      End Try
   End Function
#End Region
End Class
