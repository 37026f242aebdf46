' Keeps a ranked list of instruments by intraday swing (high minus low), built from
' comma-separated "LE" feed messages, and draws ranking grids in PictureBox1. DataIn_MostSwing
' filters each message, updates or reuses a clsMainboard entry in oList.ListMainboard, then
' re-sorts the list with SortListMainboard. The other comparers order their lists according to
' m_RankingType. Cell updates go through the Refresh* methods, which start Timer1 only when a cell
' actually changes, and painting is handed to oGridList. Mouse events on the picture box become
' control events. Column widths are percentages of the picture box, raised to minimums that
' SetMinColumnWidth measures with gDC, so GetDC must run before that measuring.
Imports LE = TorneRel.Libraries.BroadcastMsg.Message.SET_LE

Partial Public Class wcRanking
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Expects a message of the form "LE,&lt;symbol&gt;;..." and keeps the rest for oMsg. A message
    ''' with no comma makes arrData(1) throw, and the Catch below logs it.
    ''' </summary>
    Private Sub DataIn_MostSwing(ByVal strDataIn As String)
        Dim oSymbol As String = ""
        Dim arrDataValue() As String
        Dim arrData() As String
        Dim swing As Double
        Dim gPrev As Double
        Try
            arrData = Split(strDataIn, ",")
            If arrData(0) <> "LE" Then
                Exit Sub 'Handle current page only
            End If

            arrDataValue = Split(arrData(1), ";")
            oSymbol = arrDataValue(0)
            If oSymbol = "" Then
                Exit Sub
            End If

            ' Loads the full message into oMsg. Every later GetValue call reads fields from it by
            ' index, so this must come first.
            oMsg.DataInMsg(strDataIn)

            'Filtering
            Select Case m_RankingType
                Case enumRankingType.SwingMainboard
                    If CheckSymbolForeign(oSymbol) Then Exit Sub
                    ' The instrument type is the fourth field counted from the end of the message.
                    ' Mainboard ranking keeps only "A", and MAI ranking below keeps only "S".
                    Dim strinstType As String = oMsg.GetValue(oMsg.GetFieldCount - 4)
                    If strinstType <> "A" Then
                        Exit Sub
                    End If
                Case enumRankingType.SwingForeign
                    If Not CheckSymbolForeign(oSymbol) Then Exit Sub
                Case enumRankingType.SwingMAI
                    If CheckSymbolForeign(oSymbol) Then Exit Sub
                    Dim strinstType As String = oMsg.GetValue(oMsg.GetFieldCount - 4)
                    If strinstType <> "S" Then
                        Exit Sub
                    End If
            End Select

            ' When the filter is on, symbols whose AVERAGE_VAL_5 is below 10000 are dropped before
            ' any list change.
            If FilterAvgValue5 Then
                Dim dblX As Double = ChkVal(oMsg.GetValue(LE.AVERAGE_VAL_5))
                If dblX < 10000.0 Then
                    Exit Sub
                End If
            End If

            ' Swing is the day's range, e.g. high 12.5 and low 11.8 give 0.7. Zero or negative
            ' swings never enter the list.
            swing = ChkVal(oMsg.GetValue(LE.HIGH_PRICE)) - ChkVal(oMsg.GetValue(LE.LOW_PRICE))
            'Exclude swing=0 or swing<0
            If swing <= 0 Then
                Exit Sub
            End If

            ' PercentChg later divides by gPrev. When PREV_CLOSE is 0, the field seven from the
            ' end is used instead, and the symbol is skipped if that one is not positive too.
            gPrev = ChkVal(oMsg.GetValue(LE.PREV_CLOSE))
            If gPrev = 0 Then
                Dim vPrev As Single
                vPrev = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 7))
                If vPrev <= 0 Then Exit Sub
                gPrev = vPrev
            End If

            ' A symbol already listed is updated in place. A new symbol is added while the list
            ' has fewer than 15 entries. Once the list holds 15 or more, it overwrites the last
            ' entry in sorted order, but only if its swing exceeds gLastValue, so the list does
            ' not grow.
            oMainboard = oList.GetMainboard(oSymbol)
            If oMainboard Is Nothing Then
                If oList.ListMainboard.Count >= 15 Then
                    If swing <= gLastValue Then
                        Exit Sub
                    ElseIf swing > gLastValue Then
                        oMainboard = oList.ListMainboard(oList.ListMainboard.Count - 1)
                    End If
                Else
                    oMainboard = New clsMainboard
                    FlagNewObj = True
                End If
            End If
            ' The exclusion checks run after an entry has been chosen. Clearing FlagNewObj stops
            ' the unused new object from being added by a later call, and a reused last entry
            ' keeps its old data.
            Dim symbol As String = oMsg.GetValue(LE.SYMBOL)
            'Check Exclude DW
            If ExcludeDW Then
                If arrDerivativeWarrantSymbols.Contains(symbol) Then
                    FlagNewObj = False
                    Exit Sub
                End If
            End If

            'Check Exclude W
            If ExcludeW Then
                If arrListOfSymbolW.Contains(symbol) Then
                    FlagNewObj = False
                    Exit Sub
                End If
            End If

            ' Chg holds the swing, not the close-to-close change, so PercentChg is swing over
            ' previous close, e.g. 0.7 / 12.0 gives about 0.0583. BoardLot, Ceiling and Floor come
            ' from fixed positions counted from the end of the message.
            With oMainboard
                .Symbol = oMsg.GetValue(LE.SYMBOL)
                .Last = ChkVal(oMsg.GetValue(LE.SET_LE))
                .Chg = ChkVal(oMsg.GetValue(LE.HIGH_PRICE)) - ChkVal(oMsg.GetValue(LE.LOW_PRICE))
                .Prev = gPrev
                .PercentChg = .Chg / .Prev
                .Open = ChkVal(oMsg.GetValue(LE.OPEN_PRICE))
                .High = ChkVal(oMsg.GetValue(LE.HIGH_PRICE))
                .Low = ChkVal(oMsg.GetValue(LE.LOW_PRICE))
                .PercentMkt = ChkVal(oMsg.GetValue(LE.EOD))
                .Volume = ChkVal(oMsg.GetValue(LE.VOLUME))
                .Value = ChkVal(oMsg.GetValue(LE.VALUE))
                .BoardLot = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 5))
                .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
            End With

            ' Only new objects are added. Existing or reused entries are already in the list by
            ' reference.
            If FlagNewObj Then
                oList.ListMainboard.Add(oMainboard)
                FlagNewObj = False
            End If

            ' Sorting after every update keeps the last element as the lowest-ranked entry, which
            ' is the one replaced when the list is full.
            oList.ListMainboard.Sort(AddressOf SortListMainboard)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Gainer mode sorts Impact in descending order and Loser mode in ascending order. The zero
    ''' branches keep zero between positives and negatives, e.g. 3, 0, -2 for gainers. Equal impacts
    ''' fall back to Symbol order. For any other m_RankingType the function reaches its end without
    ''' a Return and gives the Integer default 0.
    ''' </summary>
    Private Function SortListImpact(x As clsImpact, y As clsImpact) As Integer
        Dim SortC As Integer
        Dim SortPC As Integer
        Try
            If m_RankingType = enumRankingType.ImpactGainer Then
                If y.Impact = 0 Then
                    If x.Impact = 0 Then
                        Return 0
                    ElseIf x.Impact > 0 Then
                        Return -1
                    Else
                        Return 1
                    End If
                End If
                If x.Impact = 0 AndAlso y.Impact > 0 Then Return 1
                If x.Impact = 0 AndAlso y.Impact < 0 Then Return -1
                SortC = y.Impact.CompareTo(x.Impact)
                If SortC <> 0 Then Return SortC
                SortPC = x.Symbol.CompareTo(y.Symbol)
                Return SortPC
            ElseIf m_RankingType = enumRankingType.ImpactLoser Then
                ' Mirror of the gainer branch: a zero x comes before positive y and after negative
                ' y, so the overall order is ascending.
                If x.Impact = 0 Then
                    If y.Impact = 0 Then
                        Return 0
                    ElseIf y.Impact > 0 Then
                        Return -1
                    Else
                        Return 1
                    End If
                End If
                If y.Impact = 0 AndAlso x.Impact > 0 Then Return 1
                If y.Impact = 0 AndAlso x.Impact < 0 Then Return -1
                SortC = x.Impact.CompareTo(y.Impact)

                If SortC <> 0 Then Return SortC
                SortPC = x.Symbol.CompareTo(y.Symbol)
                Return SortPC
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Picks one number per item according to m_RankingType. Loser modes swap x and y, so the
    ''' shared descending comparison below becomes ascending. Swing modes use PercentChg, which
    ''' DataIn_MostSwing sets to swing over previous close. Types not listed leave both values at 0,
    ''' so every pair compares equal.
    ''' </summary>
    Private Function SortListMainboard(x As clsMainboard, y As clsMainboard) As Integer
        Dim SortC As Integer
        Dim VCom1 As Double
        Dim VCom2 As Double
        Try
            Select Case m_RankingType
                Case enumRankingType.MainboardGainer, enumRankingType.ForeignGainer, enumRankingType.MAIGainer,
                     enumRankingType.SwingMainboard, enumRankingType.SwingForeign, enumRankingType.SwingMAI, enumRankingType.DerivativeGainer,
                     enumRankingType.DRGainer, enumRankingType.ETFGainer
                    VCom1 = x.PercentChg
                    VCom2 = y.PercentChg
                Case enumRankingType.MainboardLoser, enumRankingType.ForeignLoser, enumRankingType.MAILoser, enumRankingType.DerivativeLoser,
                     enumRankingType.ETFLoser, enumRankingType.DRLoser
                    VCom1 = y.PercentChg
                    VCom2 = x.PercentChg
                Case enumRankingType.MainboardVolume, enumRankingType.ForeignVolume, enumRankingType.MAIVolume, enumRankingType.DerivativeVolume, enumRankingType.ETFVolume, enumRankingType.DRVolume
                    VCom1 = x.Volume
                    VCom2 = y.Volume
                Case enumRankingType.MainboardValue, enumRankingType.ForeignValue, enumRankingType.MAIValue, enumRankingType.DerivativeValue, enumRankingType.ETFValue, enumRankingType.DRValue
                    VCom1 = x.Value
                    VCom2 = y.Value
            End Select

            ' These zero cases give the same result as plain descending order (positives, then
            ' zero, then negatives). They settle pairs where one side is exactly zero before
            ' CompareTo is reached.
            If VCom2 = 0 Then
                If VCom1 = 0 Then
                    Return 0
                ElseIf VCom1 > 0 Then
                    Return -1
                Else
                    Return 1
                End If
            End If
            If VCom1 = 0 AndAlso VCom2 > 0 Then Return 1
            If VCom1 = 0 AndAlso VCom2 < 0 Then Return -1

            ' Descending comparison. For losers, with x = -0.05 and y = -0.02, VCom2 is -0.05 and
            ' VCom1 is -0.02, so the result is -1 and the larger loss comes first.
            SortC = VCom2.CompareTo(VCom1)
            If SortC <> 0 Then Return SortC

            ' Ties are broken by symbol using String.CompareTo, which is culture-sensitive, so
            ' equal values always get a stable, repeatable order.
            Return x.Symbol.CompareTo(y.Symbol)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Same scheme as SortListMainboard, but on Decimal values, and it adds an open-interest
    ''' ranking. Each mode has plain, option and single-stock variants that share one key.
    ''' </summary>
    Private Function SortListTfex(x As clsTfex, y As clsTfex) As Integer
        Dim SortC As Integer
        Dim VCom1 As Decimal
        Dim VCom2 As Decimal

        Try
            Select Case m_RankingType
                Case enumRankingType.TfexGainer, enumRankingType.TfexGainer_Option, enumRankingType.TfexGainer_SingleStk
                    VCom1 = x.PercentChg
                    VCom2 = y.PercentChg
                Case enumRankingType.TfexLoser, enumRankingType.TfexLoser_Option, enumRankingType.TfexLoser_SingleStk
                    VCom1 = y.PercentChg
                    VCom2 = x.PercentChg
                Case enumRankingType.TfexVolume, enumRankingType.TfexVolume_Option, enumRankingType.TfexVolume_SingleStk
                    VCom1 = x.Volume
                    VCom2 = y.Volume
                Case enumRankingType.TfexValue, enumRankingType.TfexValue_Option, enumRankingType.TfexValue_SingleStk
                    VCom1 = x.Value
                    VCom2 = y.Value
                Case enumRankingType.TfexOpenInt, enumRankingType.TfexOpenInt_Option, enumRankingType.TfexOpenInt_SingleStk
                    VCom1 = x.OpenInt
                    VCom2 = y.OpenInt
            End Select

            If VCom2 = 0 Then
                If VCom1 = 0 Then
                    Return 0
                ElseIf VCom1 > 0 Then
                    Return -1
                Else
                    Return 1
                End If
            End If
            If VCom1 = 0 AndAlso VCom2 > 0 Then Return 1
            If VCom1 = 0 AndAlso VCom2 < 0 Then Return -1

            SortC = VCom2.CompareTo(VCom1)
            If SortC <> 0 Then Return SortC

            Return x.Symbol.CompareTo(y.Symbol)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Only the two projected-open modes set a key. Loser swaps x and y to give ascending
    ''' PercentChg, and any other mode leaves both keys at 0, so ties fall to Symbol.
    ''' </summary>
    Private Function SortListPO(x As clsPO, y As clsPO) As Integer
        Dim SortC As Integer
        Dim VCom1 As Double
        Dim VCom2 As Double
        Try
            Select Case m_RankingType
                Case enumRankingType.ProjectOpenGainer
                    VCom1 = x.PercentChg
                    VCom2 = y.PercentChg
                Case enumRankingType.ProjectOpenLoser
                    VCom1 = y.PercentChg
                    VCom2 = x.PercentChg
            End Select

            If VCom2 = 0 Then
                If VCom1 = 0 Then
                    Return 0
                ElseIf VCom1 > 0 Then
                    Return -1
                Else
                    Return 1
                End If
            End If
            If VCom1 = 0 AndAlso VCom2 > 0 Then Return 1
            If VCom1 = 0 AndAlso VCom2 < 0 Then Return -1

            SortC = VCom2.CompareTo(VCom1)
            If SortC <> 0 Then Return SortC

            Return x.Symbol.CompareTo(y.Symbol)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the symbol ends with any suffix held in strForeign. It returns False when
    ''' strForeign is Nothing or empty, or when an exception is logged.
    ''' </summary>
    Private Function CheckSymbolForeign(symbol As String)
        Dim I As Byte
        Try
            If strForeign Is Nothing = False AndAlso strForeign.Length > 0 Then
                For I = 0 To strForeign.Length - 1
                    If InStr(symbol, strForeign(I)) > 0 AndAlso symbol.EndsWith(strForeign(I)) Then
                        Return True
                    End If
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
        'Case not found Symbol
        Return False
    End Function

    ''' <summary>
    ''' Disposes the previous Graphics before creating a new one from the picture box handle. gDC is
    ''' what SetMinColumnWidth measures text with.
    ''' </summary>
    Private Sub GetDC()
        Try
            If gDC IsNot Nothing Then gDC.Dispose()
            gDC = Graphics.FromHwnd(PictureBox1.Handle)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the cell and starts Timer1 only when the text differs, so repeated identical updates
    ''' request nothing.
    ''' </summary>
    Public Sub RefreshTextMatrix(ByVal row As Integer, ByVal column As Integer, ByVal Value As String)
        Try
            If (oGridList.TextMatrix(row, column) <> Value) Then
                oGridList.TextMatrix(row, column) = Value
                Timer1.Start()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Measures each header in arrTextColumn with the current font and stores the rounded pixel
    ''' width in arrMinWidthColumn. ResizePictureBox uses these as floors. It needs gDC from GetDC,
    ''' and groups not listed leave the minimums untouched.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Dim NumberColumn As Byte
        Dim i As Byte
        Dim sizf As SizeF
        Dim ofont As Font
        Try
            ofont = New Font(m_FontName, m_FontSize)
            Select Case RankingGroup
                Case enumRankingGroup.GroupMainboard, enumRankingGroup.GroupImpact, enumRankingGroup.GroupTfex, enumRankingGroup.GroupSwing
                    NumberColumn = 11
                Case enumRankingGroup.GroupPO
                    NumberColumn = bytColPO
                Case Else
                    Exit Sub
            End Select
            ' Columns are 1-based here, but the header and width arrays are 0-based, hence i - 1.
            For i = 1 To NumberColumn
                sizf = gDC.MeasureString(arrTextColumn(i - 1), ofont)
                arrMinWidthColumn(i - 1) = Math.Round(CDbl(sizf.Width))
            Next
            ofont.Dispose()
            ofont = Nothing

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same change-only rule as RefreshTextMatrix, applied to the cell's text color.
    ''' </summary>
    Private Sub RefreshFontColor(ByVal row As Integer, ByVal column As Integer, ByVal FontColor As System.Drawing.Color)
        Try
            If (oGridList.ForeColorMatrix(row, column) <> FontColor) Then
                oGridList.ForeColorMatrix(row, column) = FontColor
                Timer1.Start()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same change-only rule, applied to the cell's background color.
    ''' </summary>
    Private Sub RefreshBgColor(ByVal row As Integer, ByVal column As Integer, ByVal BgColor As System.Drawing.Color)
        Try
            If (oGridList.BackColorMatrix(row, column) <> BgColor) Then
                oGridList.BackColorMatrix(row, column) = BgColor
                Timer1.Start()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)

        End Try
    End Sub
    ''' <summary>
    ''' Chooses the up, down or no-change color by comparing InputValue with CompareValue, e.g. 10.5
    ''' against 10 gives m_ColorUp.
    ''' </summary>
    Private Function GetCompareColor(ByVal CompareValue As Double, ByVal InputValue As Double) As System.Drawing.Color
        Try
            If (InputValue > CompareValue) Then
                Return m_ColorUp
            ElseIf (InputValue < CompareValue) Then
                Return m_ColorDown
            Else
                Return m_ColorNoChg
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Function
    ''' <summary>
    ''' Activated is always raised first. The rest runs only when FlagGetWS is set and oGridList's
    ''' hit test finds a cell. Column 1 holds the symbol, and rows below 2 are not treated as data
    ''' rows.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Dim stRow As Integer
        Dim stColumm As Integer
        Try
            RaiseEvent Activated()
            If oGridList Is Nothing = False AndAlso FlagGetWS AndAlso oGridList.OnMouseDown(e.X, e.Y) Then
                stRow = oGridList.RowSel
                stColumm = oGridList.ColSel
                ' Data rows with a real symbol send it through OpenWith. Header rows and the
                ' "Enter" placeholder send an empty string instead.
                If oGridList Is Nothing = False AndAlso oGridList.TextMatrix(stRow, 1) <> "Enter" AndAlso stRow > 1 Then
                    RaiseEvent OpenWith(oGridList.TextMatrix(stRow, 1))
                Else
                    RaiseEvent OpenWith("")
                End If
                'Drag
                If stRow < 2 OrElse stColumm <> 1 Then Exit Sub
                ' Dragging starts only from the symbol column of a data row, carries the cell's
                ' text color, and ignores blank or "Enter" cells.
                If oGridList Is Nothing = False AndAlso oGridList.TextMatrix(stRow, stColumm) <> "" AndAlso oGridList.TextMatrix(stRow, stColumm) <> "Enter" Then
                    RaiseEvent Drag(oGridList.TextMatrix(stRow, stColumm), oGridList.ForeColorMatrix(stRow, stColumm))
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the cursor position to oGridList for hover handling. Errors here are swallowed
    ''' without logging.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        Try
            If oGridList Is Nothing = False Then
                oGridList.OnMouseOver(e.X, e.Y)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Column headers are drawn before rows onto the paint Graphics. oGridList must exist by the
    ''' first paint.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        oGridList.DrawColumns(e.Graphics)
        oGridList.DrawRows(e.Graphics)
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        RaiseEvent Active()
    End Sub

    ''' <summary>
    ''' Each group has its own clickable value columns: 2 and 3 for mainboard, Tfex and swing, 3 and
    ''' 4 for impact, and only 3 for projected open, where bColumn stays 0.
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Dim stColumn As Byte
        Dim bColumn As Byte
        Dim bColumn2 As Byte
        Dim stRow As Byte
        Dim strSymbol As String = ""
        Try
            If oGridList.OnMouseDown(e.X, e.Y) = True Then
                stRow = oGridList.RowSel
                stColumn = oGridList.ColSel
                strSymbol = oGridList.TextMatrix(stRow, 1)
                Select Case RankingGroup
                    Case enumRankingGroup.GroupMainboard, enumRankingGroup.GroupTfex, enumRankingGroup.GroupSwing
                        bColumn = 2
                        bColumn2 = 3
                    Case enumRankingGroup.GroupImpact
                        bColumn = 3
                        bColumn2 = 4
                    Case enumRankingGroup.GroupPO
                        'Only LastColumn
                        bColumn2 = 3
                    Case Else
                        Exit Sub
                End Select

                ' Impact rows skip the row > 1 check. Column 4 raises the event only in Chg style
                ' and without the blank-symbol check that column 3 applies.
                If RankingGroup = enumRankingGroup.GroupImpact Then 'Double click on Chg column
                    If stColumn = bColumn Then 'Value
                        If Trim(strSymbol) <> "" Then
                            RaiseEvent DoubleClickColumn(strSymbol, stRow, stColumn)
                        End If
                    ElseIf stColumn = bColumn2 Then 'Chg
                        If ChgPChgImpactStyle = enumChgPChgStyle.Chg Then

                            RaiseEvent DoubleClickColumn(strSymbol, stRow, stColumn)
                        End If
                    End If
                Else
                    ' For other groups, both columns need a data row and a non-blank symbol.
                    If (stColumn = bColumn OrElse stColumn = bColumn2) AndAlso stRow > 1 Then
                        If Trim(strSymbol) <> "" Then
                            RaiseEvent DoubleClickColumn(strSymbol, stRow, stColumn)
                        End If
                    End If
                End If
            End If


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Ignores resize events fired before the control has loaded, so widths are not computed from
    ''' unset minimums.
    ''' </summary>
    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        If bLoaded Then
            ResizePictureBox()
        End If
    End Sub

    ''' <summary>
    ''' Each column width is a percentage of the picture box width, e.g. Width1 = 10 on an 800-pixel
    ''' box gives 80 pixels. It is raised to that column's measured header minimum before being set
    ''' on oGridList.
    ''' </summary>
    Private Sub ResizePictureBox()
        Dim WCol As Long
        Try
            ' Recreates gDC before the widths are applied.
            GetDC()
            Select Case RankingGroup
                Case enumRankingGroup.GroupMainboard, enumRankingGroup.GroupSwing
                    'Set Width For Each Column
                    For i As Byte = 1 To 11
                        Select Case i
                            ' In mainboard and swing layouts, columns 1, 5, 10 and 11 take Width1
                            ' and the rest take Width2. The impact and Tfex cases below choose a
                            ' different set of Width1 columns.
                            Case 1, 5, 10, 11
                                WCol = CLng(Math.Round(Width1 * PictureBox1.Width / 100))
                            Case Else
                                WCol = CLng(Math.Round(Width2 * PictureBox1.Width / 100))
                        End Select
                        If WCol < arrMinWidthColumn(i - 1) Then
                            WCol = arrMinWidthColumn(i - 1)
                        End If
                        oGridList.ColumnWidth(i) = WCol
                    Next
                Case enumRankingGroup.GroupImpact
                    'Set Width For Each Column
                    For i As Byte = 1 To 11
                        Select Case i
                            Case 1, 2, 10, 11
                                WCol = CLng(Math.Round((Width1 * PictureBox1.Width) / 100))
                            Case Else
                                WCol = CLng(Math.Round((Width2 * PictureBox1.Width) / 100))
                        End Select
                        If WCol < arrMinWidthColumn(i - 1) Then
                            WCol = arrMinWidthColumn(i - 1)
                        End If
                        oGridList.ColumnWidth(i) = WCol
                    Next
                Case enumRankingGroup.GroupTfex
                    'Set Width For Each Column
                    For i As Byte = 1 To 11
                        Select Case i
                            Case 1, 9, 10, 11
                                WCol = CLng(Math.Round(Width1 * PictureBox1.Width / 100))
                            Case Else
                                WCol = CLng(Math.Round(Width2 * PictureBox1.Width / 100))
                        End Select
                        If WCol < arrMinWidthColumn(i - 1) Then
                            WCol = arrMinWidthColumn(i - 1)
                        End If
                        oGridList.ColumnWidth(i) = WCol
                    Next
                Case enumRankingGroup.GroupPO
                    ' Projected-open columns are split equally: 12.5 percent is one eighth of the
                    ' width when the volume column is shown, and 14.2857 percent is one seventh
                    ' when it is hidden.
                    If DisplayPOVol Then
                        WidthPO = 12.5
                    Else
                        WidthPO = 14.285714285714286
                    End If
                    For index As Byte = 1 To bytColPO
                        WCol = CLng(Math.Round(WidthPO * PictureBox1.Width / 100))
                        If WCol < arrMinWidthColumn(index - 1) Then
                            WCol = arrMinWidthColumn(index - 1)
                        End If
                        oGridList.ColumnWidth(index) = WCol
                    Next
                Case Else
                    Exit Sub
            End Select
            GetDC()
            ' Refresh forces an immediate repaint through PictureBox1_Paint so the new widths show
            ' at once.
            If bLoaded Then
                PictureBox1.Refresh()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

End Class
