' Fills the control's active portfolio page from semicolon-separated lists. It then fetches last
' price, change, multiplier, ceiling and floor per symbol from a web service, and numbers
' contracts, charges tiered commissions and computes net and P/L for main and offset rows before
' painting the grids. LoadPortTFEX writes list element i into main row i and offset row i, and it
' starts the asynchronous call only when FlagGetWs is True, clearing the flag and keeping the
' symbols in _SymbolList for resends. The completion handler parses the reply into the same row
' positions. Its Finally block paints the grids once, refreshes the boxes, raises LoadComplete and
' sets FlagGetWs back unless a resend is pending. The resize helpers size grid columns by
' percentage, floored by minimums that SetMinColumnWidth measures from the samples
' SetArrTextColumnGrid fills, so those two must run before any resize.
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Libraries.WebService
Imports System.Web.Services.Protocols

Partial Public Class wcPortfolioTFEX
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Raised from the completion handler's Finally block with two empty strings, so listeners hear
    ''' of every reply, failed or not. Shadows hides any inherited member of the same name.
    ''' </summary>
    Public Shadows Event LoadComplete As LoadCompleteEventHandler

    ''' <summary>
    ''' All list arguments are split on ';' and matched by position: element i goes to main row i
    ''' and, for most fields, offset row i of page IdxPage, which becomes the active page. Empty
    ''' elements leave the row's current value. For example, SymbolList "AAA;;CCC" sets rows 0 and 2
    ''' and leaves row 1 untouched.
    ''' </summary>
    Public Sub LoadPortTFEX(ByVal SymbolList As String, ByVal LsList As String, ByVal DateList As String, ByVal PriceList As String, ByVal ContractList As String, ByVal OffSetPriceList As String, ByVal DateOffSetList As String, ByVal IdxPage As Integer)
        Dim arrSymbol() As String = Nothing
        Dim arrLs() As String = Nothing
        Dim arrDate() As String = Nothing
        Dim arrPrice() As String = Nothing
        Dim arrContract() As String = Nothing
        Dim arrOffSetPirce() As String = Nothing
        Dim arrOffDateTime() As String = Nothing

        Try
            ' A list of only separators such as ";;;" counts as empty. No page is switched, no row
            ' changes and no call starts; only the paint and refresh steps below run.
            If SymbolList.Replace(";", "") <> "" Then
                oPages.ActivePage = oPages.ListOfPages(IdxPage)
                tabPortfolio.SelectTab(0)

                arrSymbol = Split(SymbolList, ";")
                arrLs = Split(LsList, ";")
                arrDate = Split(DateList, ";")

                arrPrice = Split(PriceList, ";")
                arrContract = Split(ContractList, ";")

                arrOffSetPirce = Split(OffSetPriceList, ";")
                arrOffDateTime = Split(DateOffSetList, ";")

                For Symfor As Integer = 0 To arrSymbol.Length - 1
                    If arrSymbol(Symfor) <> "" Then
                        ' Symbols are trimmed, while LS and price texts are stored exactly as
                        ' given.
                        oPages.ActivePage.ListOfMains.Mains.Item(Symfor).Symbol = Trim(arrSymbol(Symfor))
                        oPages.ActivePage.ListOfOffSets.OffSet.Item(Symfor).Symbol = Trim(arrSymbol(Symfor))
                    End If
                Next

                For LsFor As Integer = 0 To arrLs.Length - 1
                    If arrLs(LsFor) <> "" Then
                        oPages.ActivePage.ListOfMains.Mains.Item(LsFor).LS = arrLs(LsFor)
                        oPages.ActivePage.ListOfOffSets.OffSet.Item(LsFor).LS = arrLs(LsFor)
                    End If
                Next


                For DFor As Integer = 0 To arrDate.Length - 1
                    If arrDate(DFor) <> "" Then
                        arrDate(DFor) = Trim(arrDate(DFor))
                        ' Short date strings that parse are rewritten as yyyy-MM-dd first; longer
                        ' or unparseable ones keep their text.
                        If arrDate(DFor).Length < 10 Then
                            If IsDate(arrDate(DFor)) Then
                                arrDate(DFor) = CDate(arrDate(DFor)).ToString("yyyy-MM-dd")
                            Else
                                arrDate(DFor) = arrDate(DFor)
                            End If

                        End If
                        ' Every non-empty date goes through CDate again, so stored main dates
                        ' always end up as yyyy-MM-dd. A string CDate cannot read throws, and the
                        ' Catch skips every later loop, the web call and painting.
                        oPages.ActivePage.ListOfMains.Mains.Item(DFor).DateTime = CDate(arrDate(DFor)).ToString("yyyy-MM-dd")
                    End If
                Next

                For pFor As Integer = 0 To arrPrice.Length - 1
                    If arrPrice(pFor) <> "" Then
                        oPages.ActivePage.ListOfMains.Mains.Item(pFor).Price = arrPrice(pFor)
                        oPages.ActivePage.ListOfOffSets.OffSet.Item(pFor).Price = arrPrice(pFor)
                    End If
                Next

                For cFor As Integer = 0 To arrContract.Length - 1
                    If arrContract(cFor) <> "" Then
                        ' CInt throws on non-numeric contract text, with the same effect as an
                        ' unreadable date.
                        oPages.ActivePage.ListOfMains.Mains.Item(cFor).Contract = CInt(arrContract(cFor))
                        oPages.ActivePage.ListOfOffSets.OffSet.Item(cFor).Contract = CInt(arrContract(cFor))
                    End If
                Next

                For oSfor As Integer = 0 To arrOffSetPirce.Length - 1
                    If arrOffSetPirce(oSfor) <> "" Then
                        oPages.ActivePage.ListOfOffSets.OffSet.Item(oSfor).OffSetPrice = arrOffSetPirce(oSfor)

                    End If
                Next

                ' Offset dates keep their raw text and are not reformatted. This matters because
                ' the contract numbering in the completion handler matches rows on exact date
                ' strings.
                For odTfor As Integer = 0 To arrOffDateTime.Length - 1
                    If arrOffDateTime(odTfor) <> "" Then
                        oPages.ActivePage.ListOfOffSets.OffSet.Item(odTfor).DateTime = arrOffDateTime(odTfor)
                        ' Any non-empty offset date marks the main row at the same position as
                        ' offset.
                        oPages.ActivePage.ListOfMains.Mains.Item(odTfor).StatusOffSet = True
                    End If
                Next


            End If

            If SymbolList.Replace(";", "") <> "" Then
                ' FlagGetWs allows one outstanding request: it is cleared here and set again only
                ' in the completion handler. A load made while a reply is pending therefore skips
                ' the call and goes straight to painting.
                If FlagGetWs Then
                    FlagGetWs = False
                    SetVisible()
                    ' The request sends KeyAuth as text, the code "047" and the whole trimmed
                    ' symbol list. The reply's records are read back by the same positions as the
                    ' rows.
                    LoadWebService.ReturnValueAsync(CStr(KeyAuth), "047", Trim(SymbolList))
                    RaiseEvent StartGetWs("", "")
                    ' Kept so that retries in the completion handler resend this same list.
                    _SymbolList = SymbolList
                    ' Leaving here hands grid painting over to the completion handler's Finally
                    ' block.
                    Exit Sub
                End If
            End If

            ' FlagPainGrid limits grid setup to one run; both this method and the completion
            ' handler check and set it.
            If Not FlagPainGrid Then
                FlagPainGrid = True
                oPages.ActivePage.TypePages = clsPages.TypePage.Main
                m_Row = oPages.ActivePage.ListOfMains.Mains.Count
                DrawGridHead()
                DrawGridMain()
                DrawGridOffSet()
                DrawGridAvgCost()
            End If

            RefreshText()
            PictureBox1.Refresh()
            PictureBox2.Refresh()
        Catch ex As Exception
            ' Errors are reported with the class and method name and are not rethrown, so callers
            ' see no exception.
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Parses the reply as records separated by '|', one per main row in the order the symbols were
    ''' sent. Each record's ';'-separated fields are last, change, multiplier, ceiling and floor.
    ''' </summary>
    Private Sub LoadWebService_ReturnValueCompleted(ByVal sender As System.Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles LoadWebService.ReturnValueCompleted
        Dim ResultString As String = ""
        Dim ArrResult() As String = Nothing
        Dim ArrValue() As String = Nothing
        Dim bResend As Boolean = False


        Try
            ResultString = e.Result
            ' An empty reply returns at once, but Finally still paints, raises LoadComplete and
            ' sets FlagGetWs back to True.
            If ResultString = "" Then
                Exit Sub
            End If

            ' A failed call is resent while the count stays below 5: the first call plus four
            ' retries. GetWS_Count goes back to 0 after the last resend and on any other reply.
            If InStr(ResultString, "An exception occurred ") > 0 Then
                GetWS_Count += 1
                If GetWS_Count < 5 Then
                    FlagGetWs = False
                    SetVisible()
                    LoadWebService.ReturnValueAsync(CStr(KeyAuth), "047", Trim(_SymbolList))
                    bResend = True
                    RaiseEvent StartGetWs("", "")
                    ' Exit Sub still runs the Finally block. Each failed attempt therefore also
                    ' paints the grids and raises LoadComplete, but FlagGetWs stays False.
                    Exit Sub
                End If
                ' After the fifth failure nothing is parsed. With bResend False, Finally reopens
                ' FlagGetWs so a later load can try again.
                GetWS_Count = 0
                Exit Sub
            End If
            GetWS_Count = 0

            ' A reply containing "ERROR" or "Error" anywhere is skipped as a whole, leaving prices
            ' and all calculations unchanged.
            If Not InStr(ResultString, "ERROR") > 0 AndAlso Not InStr(ResultString, "Error") > 0 Then
                ArrResult = Split(ResultString, "|")

                For FieldResult As Integer = 0 To ArrResult.Length - 1
                    ArrValue = ArrResult(FieldResult).Split(";"c)
                    ' Records with fewer than two fields are skipped. A record with two to four
                    ' fields throws at its first missing index, and the Catch abandons all later
                    ' records and calculations.
                    If ArrValue.Length > 1 Then
                        If ArrValue(0) <> "" Then
                            SetFormatValueLast(ArrValue(0), oPages.ActivePage.ListOfMains.Mains.Item(FieldResult))
                            oPages.ActivePage.ListOfMains.Mains.Item(FieldResult).Last = ArrValue(0)
                        Else
                            oPages.ActivePage.ListOfMains.Mains.Item(FieldResult).Last = "0.00"
                        End If

                        ' The offset row receives the main's last price as a number, so a Last
                        ' that CDbl cannot read throws here.
                        oPages.ActivePage.ListOfOffSets.OffSet.Item(FieldResult).LastMain = CDbl(oPages.ActivePage.ListOfMains.Mains.Item(FieldResult).Last)
                        oPages.ActivePage.ListOfOffSets.OffSet.Item(FieldResult).FormatStringLast = oPages.ActivePage.ListOfMains.Mains.Item(FieldResult).FormatStringLast

                        If ArrValue(1) <> "" Then
                            oPages.ActivePage.ListOfMains.Mains.Item(FieldResult).Chg = ArrValue(1)
                        Else
                            oPages.ActivePage.ListOfMains.Mains.Item(FieldResult).Chg = "0.00"
                        End If

                        oPages.ActivePage.ListOfOffSets.OffSet.Item(FieldResult).Chg = oPages.ActivePage.ListOfMains.Mains.Item(FieldResult).Chg

                        If ArrValue(2) <> "" Then
                            ' Multiplier is stored as Double on the main row and as Decimal on the
                            ' offset row. An empty field leaves both as they were.
                            oPages.ActivePage.ListOfMains.Mains.Item(FieldResult).Multiplier = CDbl(ArrValue(2))
                            oPages.ActivePage.ListOfOffSets.OffSet.Item(FieldResult).Multiplier = CDec(ArrValue(2))
                        End If

                        If ArrValue(3) <> "" Then
                            ' '$' in the ceiling field becomes "999,999" and '$' in the floor
                            ' field becomes "-1"; an empty field becomes "0.00".
                            If ArrValue(3) = "$" Then
                                oPages.ActivePage.ListOfMains.Mains.Item(FieldResult).Ceiling = "999,999"
                            Else
                                oPages.ActivePage.ListOfMains.Mains.Item(FieldResult).Ceiling = ArrValue(3)
                            End If

                        Else
                            oPages.ActivePage.ListOfMains.Mains.Item(FieldResult).Ceiling = "0.00"
                        End If

                        If ArrValue(4) <> "" Then
                            If ArrValue(4) = "$" Then
                                oPages.ActivePage.ListOfMains.Mains.Item(FieldResult).Floor = "-1"
                            Else
                                oPages.ActivePage.ListOfMains.Mains.Item(FieldResult).Floor = ArrValue(4)
                            End If

                        Else
                            oPages.ActivePage.ListOfMains.Mains.Item(FieldResult).Floor = "0.00"
                        End If
                    End If
                Next

                ' Contracts are numbered per date string: the Hashtable maps each date to the last
                ' number used, and each later row with that date continues from it. Two main rows
                ' on one date with 3 and 2 contracts get 1..3 and 4..5. An offset row with that
                ' same date string and 4 contracts then gets 6..9, because both loops share the
                ' table.
                Dim StartNo As Integer = 1
                Dim Commission As String = ""
                Dim Ht = New Hashtable()
                ' With no pages loaded, none of the numbering or calculations run.
                If oPages.ListOfPages.Count <> 0 Then
                    For Each Main In oPages.ActivePage.ListOfMains.Mains
                        If Main.DateTime <> "" Then
                            If (Not Ht.Contains(Main.DateTime)) AndAlso Main.Symbol <> "" Then
                                Main.StartNo = StartNo
                                Main.EndNo = CInt(Main.StartNo + Main.Contract - 1)
                                Ht.Add(Main.DateTime, Main.EndNo)
                            Else
                                Main.StartNo = CInt(Ht(Main.DateTime) + 1)
                                Main.EndNo = CInt(Main.StartNo + Main.Contract - 1)
                                Ht(Main.DateTime) = Main.EndNo
                            End If
                        End If
                    Next

                    For Each OffSet In oPages.ActivePage.ListOfOffSets.OffSet
                        If OffSet.DateTime <> "" Then
                            ' Offset and main dates share numbering only when the strings are
                            ' equal; main dates are stored as yyyy-MM-dd while offset dates keep
                            ' their input text.
                            If (Not Ht.Contains(OffSet.DateTime)) AndAlso OffSet.Symbol <> "" Then
                                OffSet.StartNo = StartNo
                                OffSet.EndNo = CInt(OffSet.StartNo + OffSet.Contract - 1)
                                Ht.Add(OffSet.DateTime, OffSet.EndNo)
                            Else
                                OffSet.StartNo = CInt(Ht(OffSet.DateTime) + 1)
                                OffSet.EndNo = CInt(OffSet.StartNo + OffSet.Contract - 1)
                                Ht(OffSet.DateTime) = OffSet.EndNo
                            End If
                        End If
                    Next

                    Dim SumPl As Double
                    For Each Main In oPages.ActivePage.ListOfMains.Mains
                        If Main.DateTime <> "" AndAlso Main.Price <> "" AndAlso Main.Contract <> 0 Then
                            Dim oneVol As Integer = Main.Contract
                            Dim VolBourse As Integer = Main.Contract
                            Dim num_From As Integer = Main.StartNo

                            ' Tiers are walked in stored order, with num_From as the next contract
                            ' number to charge. In the tier that holds it, oneVol is the part of
                            ' the remaining volume that fits, charged at that tier's rate through
                            ' CalCommVate, and num_From moves past the tier. With StartNo 4, 5
                            ' contracts and tiers 1..5 and 6..10, 2 contracts go at the first rate
                            ' and 3 at the second. A passed tier is never revisited, so tiers must
                            ' be in ascending order.
                            For Each objComm In oSetting.Setting
                                If num_From >= objComm.MinContract And num_From <= objComm.MaxContract Then
                                    If VolBourse > objComm.MaxContract - num_From + 1 Then
                                        oneVol = objComm.MaxContract - num_From + 1
                                    Else
                                        oneVol = VolBourse
                                    End If
                                    Commission = CStr(CalCommVate(CDbl(objComm.Commission)))
                                    Main.Calculate(oneVol, CDbl(Commission), Main.Multiplier)
                                    num_From = objComm.MaxContract + 1
                                Else
                                    ' A tier that does not hold num_From charges nothing and
                                    ' leaves the remaining volume unchanged.
                                    oneVol = 0
                                End If
                                VolBourse = VolBourse - oneVol
                                If (VolBourse <= 0) Then
                                    Exit For
                                End If
                            Next
                            ' Net is computed only after all tiers have been charged, using
                            ' m_NETIM.
                            Main.CalNet(Me.m_NETIM)
                        End If
                    Next

                    For Each OffSet In oPages.ActivePage.ListOfOffSets.OffSet
                        If OffSet.DateTime <> "" AndAlso OffSet.Contract <> 0 And OffSet.OffSetPrice <> "" Then
                            Dim oneVol As Integer = OffSet.Contract
                            Dim VolBourse As Integer = OffSet.Contract
                            Dim num_From As Integer = OffSet.StartNo

                            For Each objComm In oSetting.Setting
                                If num_From >= objComm.MinContract And num_From <= objComm.MaxContract Then
                                    If VolBourse > objComm.MaxContract - num_From + 1 Then
                                        oneVol = objComm.MaxContract - num_From + 1
                                    Else
                                        oneVol = VolBourse
                                    End If
                                    Commission = CStr(CalCommVate(CDbl(objComm.Commission)))
                                    ' Offset row i is paired with main row i by list position. The
                                    ' main's TotalCommission comes from the main loop above, so
                                    ' that loop must run first.
                                    Dim MainNo As Integer = oPages.ActivePage.ListOfOffSets.OffSet.IndexOf(OffSet)
                                    Dim ComMain As String = CStr(oPages.ActivePage.ListOfMains.Mains.Item(MainNo).TotalCommission)
                                    OffSet.Calculate(oneVol, CDbl(Commission), CDbl(OffSet.Multiplier), CDbl(ComMain))
                                    num_From = objComm.MaxContract + 1
                                Else
                                    oneVol = 0
                                End If
                                VolBourse = VolBourse - oneVol
                                If (VolBourse <= 0) Then
                                    Exit For
                                End If
                            Next

                            SumPl = 0.0
                            ' The paired main's total commission is subtracted from the offset P/L
                            ' and the result is stored as text. For example, 1000 minus 50 is
                            ' stored as "950.00".
                            SumPl = CDbl(OffSet.PL) - (oPages.ActivePage.ListOfMains.Mains.Item(oPages.ActivePage.ListOfOffSets.OffSet.IndexOf(OffSet)).TotalCommission)

                            OffSet.PL = SumPl.ToString("#,##0.00")
                            OffSet.CalNet(Me.m_NETIM)

                            ' Offset status, net and P/L are copied onto the paired main row.
                            oPages.ActivePage.ListOfMains.Mains.Item(oPages.ActivePage.ListOfOffSets.OffSet.IndexOf(OffSet)).StatusOffSet = True
                            oPages.ActivePage.ListOfMains.Mains.Item(oPages.ActivePage.ListOfOffSets.OffSet.IndexOf(OffSet)).Net = OffSet.Net
                            oPages.ActivePage.ListOfMains.Mains.Item(oPages.ActivePage.ListOfOffSets.OffSet.IndexOf(OffSet)).PL = OffSet.PL
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        Finally
            ' Everything in this block runs after every exit path above, including the empty
            ' reply, the retry and failure exits, and a caught exception.
            If Not FlagPainGrid Then
                FlagPainGrid = True
                oPages.ActivePage.TypePages = clsPages.TypePage.Main
                m_Row = oPages.ActivePage.ListOfMains.Mains.Count
                DrawGridHead()
                DrawGridMain()
                DrawGridOffSet()
                DrawGridAvgCost()
            End If

            PainLoadPortTFEX()
            PictureBox1.Refresh()
            PictureBox2.Refresh()
            PictureBox3.Refresh()
            PictureBox4.Refresh()
            RaiseEvent LoadComplete("", "")
            ' bResend is True only when a retry has just been sent, so the gate stays closed while
            ' that request is outstanding.
            If Not bResend Then FlagGetWs = True
            btnSetting.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Each of the eight header columns gets SizeCol percent of the box width, but no less than its
    ''' measured minimum. With width 800 and SizeCol 12 a column gets 96, raised to 110 if its
    ''' minimum is 110. ColumnWidth is indexed 1 to 8, while the minimum array is indexed 0 to 7.
    ''' </summary>
    Private Sub ResizePicturebox1()
        Try
            If PictureBox1.Width > 0 And PictureBox1.Height > 0 Then
                Dim w As Long
                Dim iCol As Integer
                For iCol = 1 To 8
                    w = PictureBox1.Width * SizeCol / 100

                    If w < arrMinWidthColumnGrid(iCol - 1) Then
                        w = arrMinWidthColumnGrid(iCol - 1)
                    End If
                    oGridHead.ColumnWidth(iCol) = w
                Next
            End If

            ' The header panel is three header rows tall and the main grid starts directly below
            ' it. This runs even when the box has no size.
            Panel1.Height = oGridHead.RowHeight * 3
            oGridMain.TopPos = Panel1.Height
            GetDC()
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same percentage-and-minimum sizing as the header, applied to the main grid's
    ''' columns.
    ''' </summary>
    Private Sub ResizePicturebox2()
        Try
            Panel1.Height = oGridHead.RowHeight * 3
            oGridMain.TopPos = Panel1.Height

            If PictureBox2.Width > 0 And PictureBox2.Height > 0 Then
                ''' Grid main 
                Dim w As Long   ' pixels
                Dim iCol As Integer
                For iCol = 1 To 8
                    w = PictureBox2.Width * SizeCol / 100
                    If w < arrMinWidthColumnGrid(iCol - 1) Then
                        w = arrMinWidthColumnGrid(iCol - 1)
                    End If
                    oGridMain.ColumnWidth(iCol) = w
                Next
            End If

            GetDC()
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Sub ResizePicturebox3()
        Try
            ' The offset editing controls are hidden on every resize, before the size check.
            TextBox_OffSetPrice.Visible = False
            dtpOffSet.Visible = False
            If PictureBox3.Width > 0 And PictureBox3.Height > 0 Then
                ''' Grid OffSet
                Dim w As Long   ' pixels
                Dim iCol As Integer
                For iCol = 1 To 8
                    w = PictureBox3.Width * SizeCol / 100
                    If w < arrMinWidthColumnGrid(iCol - 1) Then
                        w = arrMinWidthColumnGrid(iCol - 1)
                    End If
                    oGridOffSet.ColumnWidth(iCol) = w
                Next
            End If

            GetDC()
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Sub ResizePicturebox4()
        Try
            If PictureBox4.Width > 0 And PictureBox4.Height > 0 Then
                Dim w As Single
                Dim iCol As Integer
                For iCol = 1 To 8
                    ' The average-cost grid uses three percentages: SizeCol for columns 1, 6, 7
                    ' and 8, SizeCol1 for 2 and 4, and SizeCol2 for 3 and 5. Each is floored by
                    ' its own measured minimum.
                    Select Case iCol
                        Case 1, 6, 7, 8
                            w = PictureBox4.Width * SizeCol / 100
                        Case 2, 4
                            w = PictureBox4.Width * SizeCol1 / 100
                        Case 3, 5
                            w = PictureBox4.Width * SizeCol2 / 100
                    End Select

                    If w < arrMinWidthColumnAvg(iCol - 1) Then
                        w = arrMinWidthColumnAvg(iCol - 1)
                    End If
                    oGridAvgCost.ColumnWidth(iCol) = w
                Next
            End If
            GetDC()
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Minimum widths are the rendered widths of the sample texts in the configured font, measured
    ''' on the main and average-cost graphics. This needs SetArrTextColumnGrid to have filled the
    ''' samples and both graphics to exist, and the resize methods read its results.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Try
            Dim OneSize As SizeF
            Dim _FontName As String = m_FontName
            Dim _FontSize As Integer = m_FontSize
            Dim f As New Font(_FontName, _FontSize)
            Dim iCol As Integer
            For iCol = 1 To 8
                OneSize = gDCMain.MeasureString(arrTextColumnGrid(iCol - 1), f)
                arrMinWidthColumnGrid(iCol - 1) = OneSize.Width
            Next

            For iCol = 1 To 8
                OneSize = gDCAvgCost.MeasureString(arrTextColumnAvg(iCol - 1), f)
                arrMinWidthColumnAvg(iCol - 1) = OneSize.Width
            Next
            f.Dispose()
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Sub SetArrTextColumnGrid()
        Try
            ' Each sample stands for the widest expected cell content, and the 'x' characters at
            ' either end add measured room at each side. Changing a column's content format means
            ' changing its sample here.
            arrTextColumnGrid(0) = "xxxxxxxxxx"
            arrTextColumnGrid(1) = "xLx"
            arrTextColumnGrid(2) = "xx/xx/xxxx"
            arrTextColumnGrid(3) = "x9,999.00x"
            arrTextColumnGrid(4) = "x9,999.00x"
            arrTextColumnGrid(5) = "xx/xx/xxxx"
            arrTextColumnGrid(6) = "000,000,000.00"
            arrTextColumnGrid(7) = "000,000,000.00"

            arrTextColumnAvg(0) = "xxxxxxxxxx"
            arrTextColumnAvg(1) = "x100x"
            arrTextColumnAvg(2) = "x9,999.00x"
            arrTextColumnAvg(3) = "x100x"
            arrTextColumnAvg(4) = "x9,999.00x"
            arrTextColumnAvg(5) = "000,000,000.00"
            arrTextColumnAvg(6) = "000,000,000.00"
            arrTextColumnAvg(7) = "x100x"
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps both panels at a height of three header rows and places the main grid below them, the
    ''' same layout the resize methods give Panel1.
    ''' </summary>
    Public Sub SetLocationGridMain()
        Try
            Panel1.Height = oGridHead.RowHeight * 3
            Panel2.Height = Panel1.Height
            oGridMain.TopPos = oGridHead.RowHeight * 3
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
End Class
