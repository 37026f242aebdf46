' Runs the row-editing overlays and quote updates of the portfolio control: a price text box and a
' date picker over the offset grid, a symbol combo box over the main grid, and the reply from an
' asynchronous quote request. All of it works on oPages.ActivePage, whose Mains and OffSets lists
' are paired by index, with grid row equal to list index plus 2. GetWebServices clears FlagGetWs
' before it sends a request, and the completion handler sets the flag back, so a new request waits
' until the pending one is answered. The completion handler writes the reply into the active main
' and its paired offset, colours the cells and recalculates. The two clear methods blank a grid
' row, reset its object to defaults and raise ItemChanged so listeners drop their copies.
Imports TorneRel.Windows.Forms.GridList
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Libraries.WebService.wsRef
Imports TorneRel.Libraries.BroadcastMsg


Partial Public Class wcPortfolioTFEX
    Inherits System.Windows.Forms.UserControl

    '------------------------------------------------------------------------------------------
    'Property
    '---------------------------------------------------------------------------------------

#Region "Property"

#End Region

#Region "Function"
    ''' <summary>
    ''' Opens the offset price editor only when the offset row already has columns 1 to 4 filled;
    ''' otherwise it hides the editor. The date picker is hidden first, so only one overlay shows at
    ''' a time. Existing text in column 5 is copied in with its length selected, so typing replaces
    ''' it.
    ''' </summary>
    Private Sub ShowTextBox_OffSetPrice(ByVal _row As Integer)
        Try
            dtpOffSet.Visible = False
            If oGridOffSet.TextMatrix(_row, 1) <> "" AndAlso oGridOffSet.TextMatrix(_row, 2) <> "" AndAlso oGridOffSet.TextMatrix(_row, 3) <> "" AndAlso oGridOffSet.TextMatrix(_row, 4) <> "" Then

                Dim _OffSetprice As String = ""
                _OffSetprice = oGridOffSet.TextMatrix(_row, 5)
                If _OffSetprice = "" Then
                    TextBox_OffSetPrice.Text = ""
                Else
                    TextBox_OffSetPrice.Text = _OffSetprice
                    TextBox_OffSetPrice.SelectionLength = Len(TextBox_OffSetPrice.Text)

                End If

                SetPositionControl(TextBox_OffSetPrice, oGridOffSet, _row, 5)
            Else
                TextBox_OffSetPrice.Visible = False
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the date picker on column 6 only after columns 1 to 5 are filled, one column more than
    ''' the price editor needs. This enforces entry order: price before date. The price text box is
    ''' hidden first.
    ''' </summary>
    Private Sub ShowDateTimePicker_OffSet(ByVal _row As Integer)
        Try
            TextBox_OffSetPrice.Visible = False
            If oGridOffSet.TextMatrix(_row, 1) <> "" AndAlso oGridOffSet.TextMatrix(_row, 2) <> "" AndAlso oGridOffSet.TextMatrix(_row, 3) <> "" AndAlso oGridOffSet.TextMatrix(_row, 4) <> "" AndAlso oGridOffSet.TextMatrix(_row, 5) <> "" Then
                SetPositionControl(dtpOffSet, oGridOffSet, _row, 6)
                Dim _DateTime As String = ""
                _DateTime = oGridOffSet.TextMatrix(_row, 6)

                ' Both dates are taken through strings and CDate, so the day difference below
                ' ignores any time of day.
                Dim _NowDateTime As String = Now.ToString("yyyy-MM-dd")
                ' Reads the main at the same list index as the active offset. If the active offset
                ' is not in the list, IndexOf gives -1 and the lookup throws into the Catch.
                Dim _MainDateTime As String = oPages.ActivePage.ListOfMains.Mains(oPages.ActivePage.ListOfOffSets.OffSet.IndexOf(oPages.ActivePage.ActiveOffSet)).DateTime

                ' With no offset date yet, DateDiff gives the main date minus today in days. A
                ' main date three days ahead gives 3, so the picker starts on the main date. A
                ' main date of today or earlier gives 0 or less, and the picker is reset instead.
                If _DateTime = "" Then
                    If DateDiff(DateInterval.Day, CDate(_NowDateTime), CDate(_MainDateTime)) <= 0 Then
                        dtpOffSet.ResetText()

                    Else
                        ' Taking the date part drops the time part.
                        dtpOffSet.Value = CDate(_MainDateTime).Date

                    End If
                Else
                    ' An existing offset date is taken from GetDateTimeOffSetByRow instead of the
                    ' raw cell text.
                    Dim _NextDate As String = ""
                    _NextDate = GetDateTimeOffSetByRow(_row)
                    If IsDate(_NextDate) Then
                        dtpOffSet.Text = _NextDate
                    Else
                        dtpOffSet.Text = _NextDate

                    End If

                End If


            Else
                dtpOffSet.Visible = False
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only for non-empty text that is an exact entry of the combo box's custom
    ''' auto-complete list. If an exception is reported, the function falls through and returns the
    ''' Boolean default, False.
    ''' </summary>
    Private Function CheckInAutoComplete(ByVal text As String) As Boolean
        Try
            If text <> "" Then
                If ComboBox_AutoComplete.AutoCompleteCustomSource.Contains(text) Then
                    Return True
                Else
                    Return False

                End If

            Else
                Return False

            End If

        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Builds a number format whose decimal places match the digits after the first '.' in strLast.
    ''' For example, "912.5" gives "#,##0.0" and "1185.25" gives "#,##0.00". A value with no '.',
    ''' such as "1000", keeps the default of two decimals. The format is stored on the given main
    ''' and used for every price field the quote handler writes.
    ''' </summary>
    Private Sub SetFormatValueLast(ByVal strLast As String, ByRef oValueMain As clsMain)
        Try
            Dim strFormat As String = "#,##0."
            Dim strFormat_Decimals As String = "00"
            Dim i As Integer
            Dim sTemp() As String

            sTemp = strLast.Split("."c)
            If UBound(sTemp) > 0 Then
                strFormat_Decimals = ""
                For i = 1 To sTemp(1).Length
                    strFormat_Decimals += "0"
                Next
            End If

            strFormat += strFormat_Decimals

            oValueMain.FormatStringLast = strFormat
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing unless the control is loaded and no request is pending. The cleared flag is set
    ''' back only in the completion handler's Finally block.
    ''' </summary>
    Private Sub GetWebServices(ByVal Symbol As String)
        Try
            If FlagGetWs = True And Loaded = True Then
                SetVisible()
                FlagGetWs = False

                ' The symbol is stored on both the active main and the offset at index Row - 2
                ' before the reply arrives, so the handler finds both already named.
                oPages.ActivePage.ActiveMain.Symbol = Symbol
                oPages.ActivePage.ListOfOffSets.OffSet(oPages.ActivePage.ActiveMain.Row - 2).Symbol = Symbol

                'Call webservices
                WebServices.ReturnValueAsync(KeyAuth, "047", Symbol, oPages.ActivePage.ActiveMain)
                ' Set PrepareChart
                RaiseEvent StartGetWs(oPages.ActivePage.ActiveMain.Symbol, "TFEX")

                ' The active main is passed as the async user state, and the completion handler
                ' compares it with ActiveMain to drop replies for a row that is no longer active.
                ' ItemChanged reports the page index and list index, where list index is grid row
                ' minus 2.
                RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), oPages.ActivePage.ActiveMain.Row - 2, "SymbolList", oPages.ActivePage.ActiveMain.Symbol)
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Applies a quote reply to the active row; a reply requested for another row is skipped. The reply is
    ''' ';'-separated: last, change, multiplier, ceiling, floor. The Finally block runs even after
    ''' the early Exit Sub lines, so FlagGetWs is always set back and LoadComplete always fires.
    ''' </summary>
    Private Sub WebServices_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles WebServices.ReturnValueCompleted
        'Convert 31-07-2009
        ' --- Get Derivative Symbol
        Dim sResult As String = ""
        Dim strArray() As String = Nothing
        Try
            ' A reply with no user state is still applied to whatever main is active now.
            If e.UserState IsNot Nothing AndAlso e.UserState IsNot oPages.ActivePage.ActiveMain Then
                Exit Sub
            End If

            sResult = e.Result

            If sResult = "" Then
                Exit Sub
            End If

            ' A service exception is retried through GetWebServicesDefault only while GetWS_Count
            ' stays under 5, so four failures in a row are retried. The count goes back to 0 after
            ' the last retry and on any other reply.
            If InStr(sResult, "An exception occurred ") > 0 Then
                GetWS_Count += 1
                If GetWS_Count < 5 Then
                    GetWebServicesDefault()
                Else
                    GetWS_Count = 0
                End If
                Exit Sub
            End If
            GetWS_Count = 0

            '10/06/2009
            If InStr(sResult, "ERROR") > 0 OrElse InStr(sResult, "Error") > 0 Then
                ' Any reply containing "ERROR" or "Error" is dropped without changes; the Finally
                ' block still runs.
                Exit Sub
            End If

            ' The fields are read by position. A reply with fewer than five fields raises an index
            ' exception, which the Catch reports, leaving some fields already written.
            strArray = sResult.Split(";"c)

            ' The format comes from the reply's own last-price text. For a reply of
            ' "912.50;-3.2;200;1185.0;638.6", the format is "#,##0.00", Last becomes "912.50" and
            ' Chg becomes "-3.20", because the change reuses the last-price format.
            SetFormatValueLast(strArray(0), oPages.ActivePage.ActiveMain)
            oPages.ActivePage.ActiveMain.Last = CDbl(strArray(0)).ToString(oPages.ActivePage.ActiveMain.FormatStringLast)
            ' The offset's LastMain is parsed back from the formatted text, so it holds the same
            ' rounded value the main shows. The format is copied to the offset so that the
            ' offset's Chg below uses the same number of decimals.
            oPages.ActivePage.ListOfOffSets.OffSet(oPages.ActivePage.ActiveMain.Row - 2).LastMain = CDbl(CDbl(strArray(0)).ToString(oPages.ActivePage.ActiveMain.FormatStringLast))
            oPages.ActivePage.ListOfOffSets.OffSet(oPages.ActivePage.ActiveMain.Row - 2).FormatStringLast = oPages.ActivePage.ActiveMain.FormatStringLast

            ' An empty change field is treated as zero so that CDbl does not throw.
            If strArray(1) = "" Then
                strArray(1) = "0"
            End If

            oPages.ActivePage.ActiveMain.Chg = CDbl(strArray(1)).ToString(oPages.ActivePage.ActiveMain.FormatStringLast)
            oPages.ActivePage.ActiveMain.Multiplier = CDbl(strArray(2))

            ' A "$" in the ceiling or floor field is replaced by fixed text ("999,999" and "-1"),
            ' so the numeric comparisons below still have values to parse.
            If Trim(strArray(3)) = "$" Then
                oPages.ActivePage.ActiveMain.Ceiling = "999,999"
            Else
                oPages.ActivePage.ActiveMain.Ceiling = CDbl(strArray(3)).ToString(oPages.ActivePage.ActiveMain.FormatStringLast)
            End If

            If Trim(strArray(4)) = "$" Then
                oPages.ActivePage.ActiveMain.Floor = "-1"
            Else
                oPages.ActivePage.ActiveMain.Floor = CDbl(strArray(4)).ToString(oPages.ActivePage.ActiveMain.FormatStringLast)
            End If

            ' Writes the symbol to column 1 and the last price to column 6 of the main grid. The
            ' underline on column 6 is removed again in ClearGridMain.
            RefreshTextMatrix(oPages.ActivePage.ActiveMain.Row, 1, oPages.ActivePage.ActiveMain.Symbol)
            RefreshTextMatrix(oPages.ActivePage.ActiveMain.Row, 6, oPages.ActivePage.ActiveMain.Last)
            oGridMain.TextUnderlineMatrix(oPages.ActivePage.ActiveMain.Row, 6) = True

            ' Colour order: a last price equal to the ceiling wins, then one equal to the floor.
            ' Otherwise the sign of the change decides through GetCompareColor; for example, a
            ' change of -3.20 gives the down colour. The same colour goes to main columns 1 and 6
            ' and to offset column 1.
            If CDbl(oPages.ActivePage.ActiveMain.Last) = CDbl(oPages.ActivePage.ActiveMain.Ceiling) Then
                RefreshFontColor(oPages.ActivePage.ActiveMain.Row, 1, m_CeilingColor)
                RefreshFontColor(oPages.ActivePage.ActiveMain.Row, 6, m_CeilingColor)
                oGridOffSet.ForeColorMatrix(oPages.ActivePage.ActiveMain.Row, 1) = m_CeilingColor

            ElseIf CDbl(oPages.ActivePage.ActiveMain.Last) = CDbl(oPages.ActivePage.ActiveMain.Floor) Then
                RefreshFontColor(oPages.ActivePage.ActiveMain.Row, 1, m_FloorColor)
                RefreshFontColor(oPages.ActivePage.ActiveMain.Row, 6, m_FloorColor)
                oGridOffSet.ForeColorMatrix(oPages.ActivePage.ActiveMain.Row, 1) = m_FloorColor
            Else
                RefreshFontColor(oPages.ActivePage.ActiveMain.Row, 1, GetCompareColor(0, CDbl(oPages.ActivePage.ActiveMain.Chg)))
                RefreshFontColor(oPages.ActivePage.ActiveMain.Row, 6, GetCompareColor(0, CDbl(oPages.ActivePage.ActiveMain.Chg)))
                oGridOffSet.ForeColorMatrix(oPages.ActivePage.ActiveMain.Row, 1) = GetCompareColor(0, CDbl(oPages.ActivePage.ActiveMain.Chg))
            End If

            ' The portfolio is recalculated only when the row has both a non-zero price and a
            ' non-zero contract count.
            If ChkValueCal() = True Then
                CalCulatePortTFEX()
                RefreshText()
            End If


            'OffSet
            oPages.ActivePage.ListOfOffSets.OffSet(oPages.ActivePage.ActiveMain.Row - 2).Chg = CDbl(strArray(1)).ToString(oPages.ActivePage.ListOfOffSets.OffSet(oPages.ActivePage.ActiveMain.Row - 2).FormatStringLast)
            ' The offset stores the multiplier as a Decimal, while the main stores it as a Double.
            oPages.ActivePage.ListOfOffSets.OffSet(oPages.ActivePage.ActiveMain.Row - 2).Multiplier = CDec(strArray(2))

            ' The offset row shows the new symbol before ShowCombobox_LS is called for that row.
            oGridOffSet.TextMatrix(oPages.ActivePage.ActiveMain.Row, 1) = oPages.ActivePage.ActiveMain.Symbol
            ShowCombobox_LS(oPages.ActivePage.ActiveMain.Row)

            PictureBox1.Refresh()
            PictureBox2.Refresh()
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        Finally
            FlagGetWs = True
            RaiseEvent LoadComplete("", "TFEX")
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when both the price and the contract count of the active main convert to
    ''' non-zero numbers. If a conversion throws, the error is reported and False is returned.
    ''' </summary>
    Private Function ChkValueCal() As Boolean
        Try
            If CDbl(ChkVal(oPages.ActivePage.ActiveMain.Price)) <> 0.0# AndAlso CDbl(ChkVal(CStr(oPages.ActivePage.ActiveMain.Contract))) <> 0.0# Then
                Return True
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Blanks columns 1 to 8 of the active offset's grid row and resets its object to defaults:
    ''' long side "L", zero contracts and a two-decimal format. A row whose column 1 is already
    ''' empty is skipped through the jump.
    ''' </summary>
    Private Sub ClearGridOffSet()
        Try
            If oPages.ActivePage.ActiveOffSet IsNot Nothing Then
                If oGridOffSet.TextMatrix(oPages.ActivePage.ActiveOffSet.Row, 1) = "" Then GoTo Jump1

                For i As Single = 1 To 8
                    oGridOffSet.TextMatrix(oPages.ActivePage.ActiveOffSet.Row, i) = ""
                Next i

                oPages.ActivePage.ActiveOffSet.Symbol = ""
                oPages.ActivePage.ActiveOffSet.LS = "L"
                oPages.ActivePage.ActiveOffSet.DateTime = ""
                oPages.ActivePage.ActiveOffSet.Price = ""
                oPages.ActivePage.ActiveOffSet.Contract = 0
                oPages.ActivePage.ActiveOffSet.OffSetPrice = ""
                oPages.ActivePage.ActiveOffSet.Net = ""
                oPages.ActivePage.ActiveOffSet.PL = ""
                oPages.ActivePage.ActiveOffSet.Chg = ""
                oPages.ActivePage.ActiveOffSet.Multiplier = 0
                oPages.ActivePage.ActiveOffSet.StartNo = 0
                oPages.ActivePage.ActiveOffSet.EndNo = 0
                oPages.ActivePage.ActiveOffSet.TotalCommission = 0.0#
                oPages.ActivePage.ActiveOffSet.FormatStringLast = "#,##0.00"
            End If
Jump1:
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the active main row and then its paired offset row. Each cleared field is reported
    ''' through ItemChanged, and the portfolio is recalculated. A row with an empty symbol cell is
    ''' left untouched.
    ''' </summary>
    Private Sub ClearGridMain()
        Try
            If oPages.ActivePage.ActiveMain IsNot Nothing Then
                If oGridMain.TextMatrix(oPages.ActivePage.ActiveMain.Row, 1) = "" Then GoTo Jump2
                ' The offset at the same list index as the main becomes active, so the
                ' offset-clearing steps below act on the pair of this row.
                oPages.ActivePage.ActiveOffSet = oPages.ActivePage.ListOfOffSets.OffSet(oPages.ActivePage.ListOfMains.Mains.IndexOf(oPages.ActivePage.ActiveMain))
                ' Column 6 also loses the underline that the quote handler set on the last price.
                For i As Single = 1 To 8
                    oGridMain.TextMatrix(oPages.ActivePage.ActiveMain.Row, i) = ""
                    If i = 6 Then
                        oGridMain.TextUnderlineMatrix(oPages.ActivePage.ActiveMain.Row, i) = False
                    End If

                Next
                ' If the row was offset or is highlighted, the paired offset row is repainted with
                ' the background colour.
                If oPages.ActivePage.ActiveMain.StatusOffSet = True OrElse oGridMain.BackColorMatrix(oPages.ActivePage.ActiveMain.Row, 1) = m_HighLightColor Then
                    HighlightRowOffSet(oPages.ActivePage.ActiveMain.Row, m_BgColor)
                End If

                bIsMouseWheel = False
                ' Set GridMain
                oPages.ActivePage.ActiveMain.Symbol = ""
                ' Resets the main to the same defaults that a fresh row has: long side "L", zero
                ' contracts and multiplier, offset status off, and a two-decimal format.
                oPages.ActivePage.ActiveMain.LS = "L"
                oPages.ActivePage.ActiveMain.DateTime = ""
                oPages.ActivePage.ActiveMain.Price = ""
                oPages.ActivePage.ActiveMain.Contract = 0
                oPages.ActivePage.ActiveMain.Last = ""
                oPages.ActivePage.ActiveMain.Net = ""
                oPages.ActivePage.ActiveMain.PL = ""
                oPages.ActivePage.ActiveMain.Chg = ""
                oPages.ActivePage.ActiveMain.Ceiling = ""
                oPages.ActivePage.ActiveMain.Floor = ""
                oPages.ActivePage.ActiveMain.Multiplier = 0.0#
                oPages.ActivePage.ActiveMain.StartNo = 0
                oPages.ActivePage.ActiveMain.EndNo = 0
                oPages.ActivePage.ActiveMain.StatusOffSet = False
                oPages.ActivePage.ActiveMain.TotalCommission = 0.0#
                oPages.ActivePage.ActiveMain.FormatStringLast = "#,##0.00"

                ' Set GridOffSet
                If oPages.ActivePage.ActiveMain IsNot Nothing Then
                    ' The now-empty values are raised one list at a time, so each listener can
                    ' clear its stored symbol, side, date, price and contract count for this row.
                    RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), oPages.ActivePage.ActiveMain.Row - 2, "SymbolList", oPages.ActivePage.ActiveMain.Symbol)
                    RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), oPages.ActivePage.ActiveMain.Row - 2, "LSList", oPages.ActivePage.ActiveMain.LS)
                    RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), oPages.ActivePage.ActiveMain.Row - 2, "DateList", oPages.ActivePage.ActiveMain.DateTime)
                    RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), oPages.ActivePage.ActiveMain.Row - 2, "PriceList", oPages.ActivePage.ActiveMain.Price)
                    RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), oPages.ActivePage.ActiveMain.Row - 2, "ContractList", CStr(oPages.ActivePage.ActiveMain.Contract))
                End If

                ' Repeats the reset of ClearGridOffSet for the paired offset, but only when its
                ' grid row still holds a symbol.
                If oGridOffSet.TextMatrix(oPages.ActivePage.ActiveOffSet.Row, 1) <> "" Then
                    For i As Single = 1 To 8
                        oGridOffSet.TextMatrix(oPages.ActivePage.ActiveOffSet.Row, i) = ""
                    Next i

                    oPages.ActivePage.ActiveOffSet.Symbol = ""
                    oPages.ActivePage.ActiveOffSet.LS = "L"
                    oPages.ActivePage.ActiveOffSet.DateTime = ""
                    oPages.ActivePage.ActiveOffSet.Price = ""
                    oPages.ActivePage.ActiveOffSet.Contract = 0
                    oPages.ActivePage.ActiveOffSet.OffSetPrice = ""
                    oPages.ActivePage.ActiveOffSet.Net = ""
                    oPages.ActivePage.ActiveOffSet.PL = ""
                    oPages.ActivePage.ActiveOffSet.Chg = ""
                    oPages.ActivePage.ActiveOffSet.Multiplier = 0
                    oPages.ActivePage.ActiveOffSet.StartNo = 0
                    oPages.ActivePage.ActiveOffSet.EndNo = 0
                    oPages.ActivePage.ActiveOffSet.TotalCommission = 0.0#
                    oPages.ActivePage.ActiveOffSet.FormatStringLast = "#,##0.00"
                End If

                If oPages.ActivePage.ActiveOffSet IsNot Nothing Then
                    ' The offset price and date are raised even when the offset row was already
                    ' empty.
                    RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), oPages.ActivePage.ActiveOffSet.Row - 2, "PriceOffSetList", oPages.ActivePage.ActiveOffSet.OffSetPrice)
                    RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), oPages.ActivePage.ActiveOffSet.Row - 2, "DateOffSetList", oPages.ActivePage.ActiveOffSet.DateTime)
                End If

                ' Totals are recalculated only while the page still has mains. The text is
                ' refreshed either way.
                If oPages.ActivePage.ListOfMains.Mains.Count <> 0 AndAlso oPages.ActivePage.ActiveMain IsNot Nothing Then CalCulatePortTFEX()

                RefreshText()

            End If
Jump2:
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Gives the head, main, average-cost and offset grids a border in the shared grid colour.
    ''' </summary>
    Private Sub SetGridColor()
        Try
            oGridHead.Border = True
            oGridHead.BorderColor = m_GridColor
            oGridMain.Border = True
            oGridMain.BorderColor = m_GridColor
            oGridAvgCost.Border = True
            oGridAvgCost.BorderColor = m_GridColor
            oGridOffSet.Border = True
            oGridOffSet.BorderColor = m_GridColor
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the up colour when InputValue is above CompareValue, the down colour when below, and
    ''' the no-change colour when equal. A NaN input matches none of these tests, so the default
    ''' Color is returned.
    ''' </summary>
    Public Function GetCompareColor(ByVal CompareValue As Double, ByVal InputValue As Double) As System.Drawing.Color
        Try
            If InputValue > CompareValue Then
                Return m_UpColor
            ElseIf InputValue < CompareValue Then
                Return m_DownColor
            ElseIf InputValue = CompareValue Then
                Return m_NoChgColor
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Function
    ''' <summary>
    ''' Places the symbol combo box over column 1 of the given main row, with the same width as that
    ''' column and the control's font. It then shows and focuses the combo box so the user can type
    ''' a symbol at once.
    ''' </summary>
    Private Sub ShowComboBox_AutoComplete(ByVal _row As Integer)
        Dim x As Long = 0
        Dim y As Long = 0
        Try
            ' Cell coordinates come from the grid, so the overlay follows the row's current
            ' position.
            x = oGridMain.GetCellLeft(_row, 1)
            y = oGridMain.GetCellTop(_row, 1)

            Dim myFont As System.Drawing.Font = New System.Drawing.Font(m_FontName, m_FontSize)

            Dim _symbol As String = ""
            _symbol = oGridMain.TextMatrix(_row, 1)

            If _symbol = "" Then
                ComboBox_AutoComplete.Text = ""
            Else
                ComboBox_AutoComplete.Text = _symbol
                ' An existing symbol is selected in full, so typing replaces it.
                ComboBox_AutoComplete.SelectionLength = Len(ComboBox_AutoComplete.Text)

            End If
            ComboBox_AutoComplete.Left = x
            ComboBox_AutoComplete.Top = y
            ComboBox_AutoComplete.Width = oGridMain.ColumnWidth(1)
            ComboBox_AutoComplete.Font = myFont

            ComboBox_AutoComplete.Visible = True
            ComboBox_AutoComplete.Focus()
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
#End Region

End Class
