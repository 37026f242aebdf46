' Resets and repaints a portfolio user control that shows a head grid, a main grid, an offset grid
' and an average-cost grid, all backed by a page collection with one active page.
' ClearListOfSymbol empties the active page's filled rows, raises ItemChanged for each cleared
' field, zeroes the page totals and then recomputes and writes the summary figures. RemovePage and
' SetNewPageIndex only change the page list or the active page. SetPageIndex switches pages and
' repaints every row from the stored objects. m_NETIM and m_NETMM carry across pages,
' m_CashBalance is pushed onto whichever page is active, and every failure is reported through
' DetectErrorMsg.
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.BroadcastMsg

Partial Public Class wcPortfolioTFEX
  Inherits System.Windows.Forms.UserControl


  ''' <summary>
  ''' Clears every filled row of the main, offset and average-cost grids, and the matching entries
  ''' on the active page. It then writes freshly recomputed totals into the footer rows and the head
  ''' grid.
  ''' </summary>
  Public Sub ClearListOfSymbol()
    Try
      Dim i As Integer
      Dim j As Integer
      Dim oMain As clsMain
      Dim k As Integer
      Dim oOffSet As clsOffSet
      ' i and j index the page's Mains and OffSet arrays. They advance once per grid row starting
      ' at row 2, so grid row k maps to index k - 2; for example, row 5 maps to Mains(3).
      i = 0
      j = 0
      'Set Backgound Color
      For k = 2 To oGridMain.Rows - 1

        ' Only filled rows, judged by a non-empty column 1, get column 6 reset. Column 6 is the
        ' same cell SetPageIndex compares against m_FlashColor.
        If oGridMain.TextMatrix(k, 1) <> "" Then

          oGridMain.BackColorMatrix(k, 6) = m_BgColor

        End If

      Next
      For k = 2 To oGridMain.Rows - 1

        If oGridMain.TextMatrix(k, 1) <> "" Then
          oMain = New clsMain
          oMain.Row = k
          ' The new clsMain carries only its Row, so the stored data at this index is discarded.
          ' The events pass the page's position in ListOfPages, the item index, the list name and
          ' an empty value.
          oPages.ActivePage.ListOfMains.Mains(i) = oMain
          RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), i, "SymbolList", "")
          RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), i, "LSList", "")
          RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), i, "DateList", "")
          RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), i, "PriceList", "")
          RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), i, "ContractList", "")
        End If

        ' The increment sits outside the If, so blank rows still use up an index and positions
        ' stay tied to grid rows.
        i += 1
      Next



      ' Same pattern as the main grid: each filled offset row gets a fresh clsOffSet holding only
      ' its Row, and two change events are raised.
      For k = 2 To oGridOffSet.Rows - 1
        If oGridOffSet.TextMatrix(k, 1) <> "" Then
          oOffSet = New clsOffSet
          oOffSet.Row = k
          oPages.ActivePage.ListOfOffSets.OffSet(j) = oOffSet

          RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), j, "PriceOffSetList", "")
          RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), j, "DateOffSetList", "")
        End If

        j += 1
      Next

      ' This text clearing must come after the loops above, because they use column 1 to find
      ' filled rows. Blanking column 1 first would make them skip every row.
      For i = 2 To oGridMain.Rows - 1

        If oGridMain.TextMatrix(i, 1) <> "" Then
          For j = 1 To 8
            oGridMain.TextMatrix(i, j) = ""
            If oGridMain.BackColorMatrix(i, j) = m_HighLightColor Then

              oGridMain.BackColorMatrix(i, j) = m_BgColor
            End If
          Next
          ' The wheel flag is reset whenever at least one filled row was cleared.
          bIsMouseWheel = False
        End If
      Next

      For i = 2 To oGridOffSet.Rows - 1
        If oGridOffSet.TextMatrix(i, 1) <> "" Then
          For j = 1 To 8
            oGridOffSet.TextMatrix(i, j) = ""
          Next
          bIsMouseWheel = False
        End If

      Next
      ' The average-cost grid's data starts at row 3, one row lower than the other two grids.
      For i = 3 To oGridAvgCost.Rows - 1
        If oGridAvgCost.TextMatrix(i, 1) <> "" Then
          For j = 1 To 8
            oGridAvgCost.TextMatrix(i, j) = ""
          Next
          bIsMouseWheel = False
        End If

      Next

      oGridAvgCost.TextMatrix(oGridAvgCost.Rows, 6) = ""
      oGridAvgCost.TextMatrix(oGridAvgCost.Rows, 7) = ""
      ' The page totals are zeroed here so the recalculations below start from an empty portfolio,
      ' apart from cash and margins.
      oPages.ActivePage.CashBalance = m_CashBalance
      oPages.ActivePage.NETCost = 0
      oPages.ActivePage.NETPL = 0
      oPages.ActivePage.NETCash = 0

      ' A zero m_NETIM means no value has been captured yet, so it is taken from the page;
      ' otherwise the held value overrides the page. For example, m_NETIM = 0 and page NETIM =
      ' 1500 gives m_NETIM = 1500, and later calls push 1500 back onto each page.
      If m_NETIM = 0 Then
        m_NETIM = oPages.ActivePage.NETIM
      Else
        oPages.ActivePage.NETIM = m_NETIM
      End If
      If m_NETMM = 0 Then
        m_NETMM = oPages.ActivePage.NETMM
      Else
        oPages.ActivePage.NETMM = m_NETMM
      End If
      oPages.ActivePage.SumContractMain = 0
      oPages.ActivePage.SumNetMain = 0
      oPages.ActivePage.SumPLMain = 0
      oPages.ActivePage.SumContractMain = 0

      oPages.ActivePage.SumContractOffSet = 0
      oPages.ActivePage.SumNetOffSet = 0
      oPages.ActivePage.SumPLOffSet = 0
      oPages.ActivePage.SumContractOffSet = 0
      ' These copies are read after zeroing, so they always become 0 here.
      m_NETCost = oPages.ActivePage.NETCost
      m_NETPL = oPages.ActivePage.NETPL
      m_NETCash = oPages.ActivePage.NETCash
      ' The empty Then branch leaves the cash cell and the UpdateCashBalance event untouched when
      ' the held balance is zero.
      If m_CashBalance = 0 Then
      Else
        oGridHead.TextMatrix(2, 1) = oPages.ActivePage.CashBalance.ToString("#,##0.00")
        RaiseEvent UpdateCashBalance(oPages.ActivePage.CashBalance.ToString("#,##0.00"))
      End If

      ' The three recalculations run only after the totals have been zeroed and the margins
      ' reconciled above.
      oPages.ActivePage.CalSumNETIM_NETMM(m_NETIM, m_NETMM)
      oPages.ActivePage.CalNETCash()

      oPages.ActivePage.CalSumNetCM()
      ' In the footer row m_Row + 2, a zero sum shows as a blank cell rather than "0".
      If oPages.ActivePage.SumContractMain = 0 Then
        oGridMain.TextMatrix(m_Row + 2, 5) = ""
      Else
        oGridMain.TextMatrix(m_Row + 2, 5) = oPages.ActivePage.SumContractMain.ToString("#,##0")
      End If
      If oPages.ActivePage.SumNetMain = 0 Then
        oGridMain.TextMatrix(m_Row + 2, 7) = ""
      Else
        oGridMain.TextMatrix(m_Row + 2, 7) = oPages.ActivePage.SumNetMain.ToString("#,##0.00")
      End If
      If oPages.ActivePage.SumPLMain = 0 Then
        oGridMain.TextMatrix(m_Row + 2, 8) = ""
      Else
        oGridMain.TextMatrix(m_Row + 2, 8) = oPages.ActivePage.SumPLMain.ToString("#,##0.00")
      End If

      ' The head grid shows "-" for zero instead of a blank. Column 5 is skipped here, and the
      ' cash balance written earlier uses column 1.
      If oPages.ActivePage.NETCost = 0 Then
        oGridHead.TextMatrix(2, 2) = "-"
      Else
        oGridHead.TextMatrix(2, 2) = oPages.ActivePage.NETCost.ToString("#,##0.00")
      End If
      If oPages.ActivePage.NETPL = 0 Then
        oGridHead.TextMatrix(2, 3) = "-"
      Else
        oGridHead.TextMatrix(2, 3) = oPages.ActivePage.NETPL.ToString("#,##0.00")
      End If
      If oPages.ActivePage.NETCash = 0 Then
        oGridHead.TextMatrix(2, 4) = "-"
      Else
        oGridHead.TextMatrix(2, 4) = oPages.ActivePage.NETCash.ToString("#,##0.00")
      End If
      If oPages.ActivePage.NETIM = 0 Then
        oGridHead.TextMatrix(2, 6) = "-"
      Else
        oGridHead.TextMatrix(2, 6) = oPages.ActivePage.NETIM.ToString("#,##0.00")
      End If
      If oPages.ActivePage.NETMM = 0 Then
        oGridHead.TextMatrix(2, 7) = "-"
      Else
        oGridHead.TextMatrix(2, 7) = oPages.ActivePage.NETMM.ToString("#,##0.00")
      End If
      If oPages.ActivePage.NETCM = 0 Then
        oGridHead.TextMatrix(2, 8) = "-"
      Else
        oGridHead.TextMatrix(2, 8) = oPages.ActivePage.NETCM.ToString("#,##0.00")
      End If

      If oPages.ActivePage.SumNetOffSet = 0 Then
        oGridOffSet.TextMatrix(m_Row + 2, 7) = ""
      Else
        oGridOffSet.TextMatrix(m_Row + 2, 7) = oPages.ActivePage.SumNetOffSet.ToString("#,##0.00")
      End If
      If oPages.ActivePage.SumPLOffSet = 0 Then
        oGridOffSet.TextMatrix(m_Row + 2, 8) = ""
      Else
        oGridOffSet.TextMatrix(m_Row + 2, 8) = oPages.ActivePage.SumPLOffSet.ToString("#,##0.00")
      End If

      ' Format strings are reapplied, and the picture boxes are repainted to show the cleared
      ' state.
      SetFormatString()
      PictureBox1.Refresh()
      PictureBox2.Refresh()


    Catch ex As Exception
      ' Any exception is reported with the declaring type and method signature, and the method
      ' ends without rethrowing.
      DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)
    End Try
  End Sub

  ''' <summary>
  ''' Removes the page at the given position without changing ActivePage. An out-of-range index is
  ''' caught and reported.
  ''' </summary>
  Public Sub RemovePage(ByVal removePIndex As Integer)
    Try
      oPages.ListOfPages.RemoveAt(removePIndex)
    Catch ex As Exception
      DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)
    End Try
  End Sub

  ''' <summary>
  ''' Only repoints ActivePage and does no repainting; SetPageIndex is the variant that also redraws
  ''' the grids.
  ''' </summary>
  Public Sub SetNewPageIndex(ByVal pIndex As Integer)
    Try
      oPages.ActivePage = oPages.ListOfPages.Item(pIndex)
    Catch ex As Exception
      DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)
    End Try
  End Sub


  ''' <summary>
  ''' Makes the page at position Page active, reconciles shared cash and margin values,
  ''' recalculates, then rewrites every main and offset row from that page's stored objects.
  ''' </summary>
  Public Sub SetPageIndex(ByVal Page As Integer)
    Try

      If Loaded Then
        SetVisible()
      End If
      Me.tabPortfolio.SelectedIndex = 0
      If Not (Me.oPages Is Nothing) And Me.oPages.ListOfPages.Count <> 0 Then
        ' Runs while the outgoing page is still active, because ActivePage is replaced only on the
        ' next line.
        ClearBgDataIn()
      End If
      ' An invalid Page throws here, so none of the repaint below runs and the error is reported
      ' instead.
      Me.oPages.ActivePage = Me.oPages.ListOfPages.Item(Page)

      ' Cash flows from the control to the page, while cost, P/L and cash totals flow from the
      ' page back to the control.
      Me.oPages.ActivePage.CashBalance = Me.m_CashBalance
      m_NETCost = Me.oPages.ActivePage.NETCost
      m_NETPL = Me.oPages.ActivePage.NETPL
      m_NETCash = Me.oPages.ActivePage.NETCash
      If m_NETIM = 0 Then
        m_NETIM = oPages.ActivePage.NETIM
      Else
        oPages.ActivePage.NETIM = m_NETIM
      End If
      If m_NETMM = 0 Then
        m_NETMM = oPages.ActivePage.NETMM
      Else
        oPages.ActivePage.NETMM = m_NETMM
      End If
      ' Recalculation happens before the rows are written, so the grids show the freshly computed
      ' values.
      CalCulatePortTFEX()
      'Write Main
      RefreshText()
      Dim oMain As clsMain
      ' ActiveMain is set on each pass, so after the loop it refers to the last entry in Mains.
      For Each oMain In oPages.ActivePage.ListOfMains.Mains
        oPages.ActivePage.ActiveMain = oMain
        If oMain.Symbol <> "" Then
          'Symbol
          oGridMain.TextAlignMatrix(oMain.Row, 1) = clsGridList.TextAlign.LeftBottom
          oGridMain.TextAlignMatrix(oMain.Row, 2) = clsGridList.TextAlign.MiddleCenter
          oGridMain.TextAlignMatrix(oMain.Row, 3) = clsGridList.TextAlign.RightCenter
          oGridMain.TextAlignMatrix(oMain.Row, 4) = clsGridList.TextAlign.RightCenter
          oGridMain.TextAlignMatrix(oMain.Row, 5) = clsGridList.TextAlign.RightCenter
          oGridMain.TextAlignMatrix(oMain.Row, 6) = clsGridList.TextAlign.RightCenter
          oGridMain.TextAlignMatrix(oMain.Row, 7) = clsGridList.TextAlign.RightCenter
          oGridMain.TextAlignMatrix(oMain.Row, 8) = clsGridList.TextAlign.RightCenter

          ' Main grid columns: 1 symbol, 2 L/S, 3 date, 4 average price, 5 contracts, 6 last, 7
          ' net, 8 P/L.
          oGridMain.TextMatrix(oMain.Row, 1) = oMain.Symbol
          'L/S
          If oMain.LS = "" Then
            oGridMain.TextMatrix(oMain.Row, 2) = ""
          Else
            oGridMain.TextMatrix(oMain.Row, 2) = oMain.LS
          End If
          'Date
          If oMain.DateTime = "" Then
            oGridMain.TextMatrix(oMain.Row, 3) = ""
          ElseIf IsDate(oMain.DateTime) Then
            ' A parseable date is reformatted as dd/MM/yy; any other text is shown exactly as
            ' stored.
            oGridMain.TextMatrix(oMain.Row, 3) = CDate(oMain.DateTime).ToString("dd/MM/yy")
          Else
            oGridMain.TextMatrix(oMain.Row, 3) = oMain.DateTime
          End If
          'Avg
          If oMain.Price = "" Then
            oGridMain.TextMatrix(oMain.Row, 4) = ""
          Else
            ' A zero price shows as blank. Non-numeric text makes CDbl throw, which aborts the
            ' rest of the repaint.
            If CDbl(oMain.Price) = 0 Then
              oGridMain.TextMatrix(oMain.Row, 4) = ""
            Else
              oGridMain.TextMatrix(oMain.Row, 4) = CDbl(oMain.Price).ToString(oMain.FormatStringLast)
            End If
          End If

          'Contract
          If oMain.Contract = 0 Then
            oGridMain.TextMatrix(oMain.Row, 5) = ""
          Else
            oGridMain.TextMatrix(oMain.Row, 5) = oMain.Contract.ToString("#,##0")
          End If
          'Last
          If oMain.Last = "" Then
            ' An empty Last is stored back as 0, so column 6 always receives a formatted number.
            oMain.Last = 0
          End If
          oGridMain.TextMatrix(oMain.Row, 6) = CDbl(oMain.Last).ToString(oMain.FormatStringLast)
          'Net
          If oMain.Net = "" Then
            oGridMain.TextMatrix(oMain.Row, 7) = ""
          Else
            If CDbl(oMain.Net) = 0 Then
              oGridMain.TextMatrix(oMain.Row, 7) = ""
            Else
              oGridMain.TextMatrix(oMain.Row, 7) = CDbl(oMain.Net).ToString("#,##0.00")
            End If
          End If

          'PL
          If oMain.PL = "" Then
            oGridMain.TextMatrix(oMain.Row, 8) = ""
          Else
            If CDbl(oMain.PL) = 0 Then
              oGridMain.TextMatrix(oMain.Row, 8) = ""
            Else
              oGridMain.TextMatrix(oMain.Row, 8) = CDbl(oMain.PL).ToString("#,##0.00")
            End If
          End If

          ' The row is highlighted when the entry is flagged as offset, and restored to the
          ' background color otherwise.
          If oMain.StatusOffSet Then
            Me.HighlightRowOffSet(oMain.Row, m_HighLightColor)
          Else
            Me.HighlightRowOffSet(oMain.Row, m_BgColor)

          End If
        Else
          ' An entry with no symbol blanks its row in the main grid and the same row number in the
          ' offset grid.
          For i As Single = 1 To 8
            oGridMain.TextMatrix(oMain.Row, i) = ""
          Next
          ' The background is reset only when the row is still marked with the highlight color in
          ' column 1 or the flash color in column 6.
          If (oGridMain.BackColorMatrix(oMain.Row, 1) = m_HighLightColor) OrElse (oGridMain.BackColorMatrix(oMain.Row, 6) = m_FlashColor) Then
            Me.HighlightRowOffSet(oMain.Row, m_BgColor)
          End If

          For i As Single = 1 To 8
            oGridOffSet.TextMatrix(oMain.Row, i) = ""
          Next


        End If

      Next
      Dim oOffSet As clsOffSet
      ' The offset grid uses a different column order: 3 price, 4 contracts, 5 offset price, 6
      ' date, then 7 net and 8 P/L.
      For Each oOffSet In Me.oPages.ActivePage.ListOfOffSets.OffSet
        oPages.ActivePage.ActiveOffSet = oOffSet

        If oOffSet.Symbol <> "" Then
          oGridOffSet.TextAlignMatrix(oOffSet.Row, 1) = clsGridList.TextAlign.LeftBottom
          oGridOffSet.TextAlignMatrix(oOffSet.Row, 2) = clsGridList.TextAlign.MiddleCenter
          oGridOffSet.TextAlignMatrix(oOffSet.Row, 3) = clsGridList.TextAlign.RightCenter
          oGridOffSet.TextAlignMatrix(oOffSet.Row, 4) = clsGridList.TextAlign.RightCenter
          oGridOffSet.TextAlignMatrix(oOffSet.Row, 5) = clsGridList.TextAlign.RightCenter
          oGridOffSet.TextAlignMatrix(oOffSet.Row, 6) = clsGridList.TextAlign.RightCenter
          oGridOffSet.TextAlignMatrix(oOffSet.Row, 7) = clsGridList.TextAlign.RightCenter
          oGridOffSet.TextAlignMatrix(oOffSet.Row, 8) = clsGridList.TextAlign.RightCenter
          oGridOffSet.TextMatrix(oOffSet.Row, 1) = oOffSet.Symbol
          If oOffSet.LS = "" Then
            oGridOffSet.TextMatrix(oOffSet.Row, 2) = ""
          Else
            oGridOffSet.TextMatrix(oOffSet.Row, 2) = oOffSet.LS
          End If
          If oOffSet.Price = "" Then
            oGridOffSet.TextMatrix(oOffSet.Row, 3) = ""
          Else
            If CDbl(oOffSet.Price) = 0 Then
              oGridOffSet.TextMatrix(oOffSet.Row, 3) = ""
            Else
              oGridOffSet.TextMatrix(oOffSet.Row, 3) = CDbl(oOffSet.Price).ToString(oOffSet.FormatStringLast)
            End If
          End If

          'Contract
          If oOffSet.Contract = 0 Then
            oGridOffSet.TextMatrix(oOffSet.Row, 4) = ""
          Else
            oGridOffSet.TextMatrix(oOffSet.Row, 4) = oOffSet.Contract.ToString("#,##0")
          End If
          If oOffSet.OffSetPrice = "" Then
            oGridOffSet.TextMatrix(oOffSet.Row, 5) = ""
          Else
            If CDbl(oOffSet.OffSetPrice) = 0 Then
              oGridOffSet.TextMatrix(oOffSet.Row, 5) = ""
            Else
              oGridOffSet.TextMatrix(oOffSet.Row, 5) = CDbl(oOffSet.OffSetPrice).ToString(oOffSet.FormatStringLast)
            End If
          End If

          If oOffSet.DateTime = "" Then
            oGridOffSet.TextMatrix(oOffSet.Row, 6) = ""
          ElseIf IsDate(oOffSet.DateTime) Then
            oGridOffSet.TextMatrix(oOffSet.Row, 6) = CDate(oOffSet.DateTime).ToString("dd/MM/yy")
          Else
            oGridOffSet.TextMatrix(oOffSet.Row, 6) = oOffSet.DateTime
          End If

          If oOffSet.Net = "" Then
            oGridOffSet.TextMatrix(oOffSet.Row, 7) = ""
          Else
            If CDbl(oOffSet.Net) = 0 Then
              oGridOffSet.TextMatrix(oOffSet.Row, 7) = ""
            Else
              oGridOffSet.TextMatrix(oOffSet.Row, 7) = CDbl(oOffSet.Net).ToString("#,##0.00")
            End If
          End If

          If oOffSet.PL = "" Then
            oGridOffSet.TextMatrix(oOffSet.Row, 8) = ""
          Else
            If CDbl(oOffSet.PL) = 0 Then
              oGridOffSet.TextMatrix(oOffSet.Row, 8) = ""
            Else
              oGridOffSet.TextMatrix(oOffSet.Row, 8) = CDbl(oOffSet.PL).ToString("#,##0.00")
            End If
          End If
        Else
          ' Each empty offset entry calls ClearGridOffSet, so with several empty entries it runs
          ' several times.
          ClearGridOffSet()
        End If

      Next
      ' All three picture boxes are repainted after both grids are written.
      PictureBox1.Refresh()
      PictureBox2.Refresh()
      PictureBox3.Refresh()
    Catch ex As Exception
      DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex)
    End Try
  End Sub


End Class
