' Holds the price grid's colour settings, column-width sizing, row and page clearing, page
' switching and the ATO/ATC bid/offer display pass. The grid state is shared throughout: oPages
' tracks the active page and symbol, and oGridList holds the text and colours for each cell.
' Symbol slot n on a page sits on grid row n + 2. Colour setters repaint only once bLoaded is set.
' GetDC must run before SetMinColumnWidth, because the width pass measures text with the shared
' gDC.
Option Strict Off
Option Explicit On
Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Libraries.WebService
Imports System.Reflection

Partial Public Class wcPriceMultiPage
    Inherits System.Windows.Forms.UserControl

    Private _strOrderBookStateCode As String

    Public Property FloorColor() As System.Drawing.Color
        Get
            Return oFloorColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' The guard skips repainting when the same colour is assigned again, and before
            ' bLoaded only the field is stored. This lets designer or startup code set colours
            ' before the grid exists. The same pattern is used by the other colour properties
            ' below.
            If oFloorColor <> value Then
                oFloorColor = value
                If bLoaded Then
                    VisibleComboBox()
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property VolumeColor() As System.Drawing.Color
        Get
            Return oVolumeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oVolumeColor <> value Then
                oVolumeColor = value
                If bLoaded Then
                    VisibleComboBox()
                    ' Volume cells have their own repaint routine, so changing this colour does
                    ' not go through the general font-colour pass.
                    SetVolumeColor()
                End If
            End If
        End Set
    End Property

    Public Property ValueColor() As System.Drawing.Color
        Get
            Return oValueColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oValueColor <> value Then
                oValueColor = value
                If bLoaded Then
                    VisibleComboBox()
                    SetValueColor()
                End If
            End If
        End Set
    End Property

    Public Property DateTimeColor() As System.Drawing.Color
        Get
            Return oDateTimeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oDateTimeColor <> value Then
                oDateTimeColor = value
                If bLoaded Then
                    VisibleComboBox()
                    SetDateTimeColor()
                End If
            End If
        End Set
    End Property

    Public Property FlashColor() As System.Drawing.Color
        Get
            Return oFlashColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Unlike the other colours, this setter only stores the value and triggers no repaint.
            If oFlashColor <> value Then
                oFlashColor = value
            End If
        End Set
    End Property

    Public Property UpColor() As System.Drawing.Color
        Get
            Return oUpColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oUpColor <> value Then
                oUpColor = value
                If bLoaded Then
                    VisibleComboBox()
                    ' The Up, Down, NoChg and Normal colours all feed the same SetFontColor pass,
                    ' as FloorColor does.
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property SupportOrderBookState() As Boolean
        Get
            Return bSupportOrderBookState
        End Get
        Set(ByVal value As Boolean)
            ' This is a plain flag with no repaint, so a change takes effect only when other code
            ' next reads it.
            bSupportOrderBookState = value
        End Set
    End Property

    Public Property DownColor() As System.Drawing.Color
        Get
            Return oDownColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oDownColor <> value Then
                oDownColor = value
                If bLoaded Then
                    VisibleComboBox()
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property NoChgColor() As System.Drawing.Color
        Get
            Return oNoChgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oNoChgColor <> value Then
                oNoChgColor = value
                If bLoaded Then
                    VisibleComboBox()
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property NormalColor() As System.Drawing.Color
        Get
            Return oNormalColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oNormalColor <> value Then
                oNormalColor = value
                If bLoaded Then
                    VisibleComboBox()
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Private Property CheckDisplayFlag(ByVal strTempFlag As String) As Object
        Get
            ' The strTempFlag argument is not used, so every flag value reads and writes the same
            ' single field.
            Return _checkDisplayFlag
        End Get
        Set(ByVal value As Object)
            _checkDisplayFlag = value
        End Set
    End Property

    Private Property strOrderBookStateCode() As String
        Get
            Return _strOrderBookStateCode
        End Get
        Set(ByVal value As String)
            _strOrderBookStateCode = value
        End Set
    End Property

    ''' <summary>
    ''' Fills sample strings sized like the widest expected content of each column, which
    ''' SetMinColumnWidth measures to get minimum widths. Slot 0 is never measured.
    ''' </summary>
    Private Sub SetArrTextColWidth()
        arrTextColumn(0) = "x"
        arrTextColumn(1) = "CHARAN-F"
        arrTextColumn(2) = "000.00"
        arrTextColumn(3) = "00.00"
        arrTextColumn(4) = "000.00"
        arrTextColumn(5) = "0,000,000"
        arrTextColumn(6) = "000.00"
        arrTextColumn(7) = "000.00"
        arrTextColumn(8) = "0,000,000"
        arrTextColumn(9) = "00,000,000"
        ' The label is built from a code point with ChrW so that its width includes that
        ' character.
        arrTextColumn(10) = "AccVal(K" & ChrW(3647) & ")"
        arrTextColumn(11) = "00:00:00"

    End Sub

    Public Sub GetDC()
        ' Creating the Graphics needs the picture box handle, so this must run after the control's
        ' handle exists. The grid list gets the same object, so both measure with one context.
        gDC = System.Drawing.Graphics.FromHwnd(PictureBox1.Handle)
        oGridList.gDC = gDC
    End Sub

    Private Sub SetMinColumnWidth()
        ' The font is built from the current name and size on each call, so column widths follow
        ' font changes once this is rerun. It is disposed in Finally even if measuring fails.
        Dim oFont As New System.Drawing.Font(strFontName, intFontSize)
        Dim oMinWidthSize As SizeF
        Try
            Dim i As Byte
            For i = 1 To arrColName.Length - 1
                oMinWidthSize = gDC.MeasureString(arrTextColumn(i), oFont)
                ' The measured float width is rounded to a whole number. For example, 41.6 becomes
                ' 42, and Math.Round's default banker's rounding turns 42.5 into 42.
                arrMinWidthColumn(i) = Math.Round(oMinWidthSize.Width)
            Next
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString, ex, "")
        Finally
            oFont.Dispose()
        End Try

    End Sub

    Public Sub ClearAllGridList()
        Try
            Dim i, j As Byte
            ' Symbol index i maps to grid row i + 2. A row is blanked only when its column 1
            ' already has text, which skips rows that are already empty.
            For i = 0 To oPages.ActivePage.Symbols.Count - 1
                oPages.ActiveSymbol = oPages.ActivePage.Symbols(i)
                If oGridList.TextMatrix(i + 2, 1) <> "" Then
                    For j = 1 To arrColName.Length
                        oGridList.TextMatrix(i + 2, j) = ""
                    Next
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString, ex, "")
        Finally
            ' The repaint runs even after an error, but only once the control is loaded.
            If bLoaded Then
                PictureBox1.Refresh()
            End If
        End Try
    End Sub

    Public Sub ClearListOfSymbol()
        Dim oClearBidOffer As clsSymbol
        Dim intNewIndex As Byte
        Dim i As Byte
        Dim j As Byte
        Try
            VisibleComboBox()
            ' Clear Bid Offer Value
            For i = 2 To oGridList.Rows
                If oGridList.TextMatrix(i, 1) <> "" Then
                    oClearBidOffer = New clsSymbol
                    oClearBidOffer.Row = i
                    With oPages.ActivePage
                        .Symbols(intNewIndex) = oClearBidOffer
                        RaiseEvent ItemChange(oPages.ListOfSymbols.IndexOf(oPages.ActivePage), "", intNewIndex)
                    End With

                End If
                ' intNewIndex advances for every row, empty or not, so it stays equal to row - 2.
                ' For example, row 4 gives slot 2.
                intNewIndex += 1
            Next
            'Clear ListOfSymbol
            oPages.ActivePage.ListOfSymbol.Clear()
            ' Clear List
            For i = 2 To oGridList.Rows
                ' Cell text is wiped in a second pass, after the symbol objects and the
                ' ListOfSymbol dictionary are reset. At that point column 1 still shows which rows
                ' had content.
                If oGridList.TextMatrix(i, 1) <> "" Then
                    For j = 1 To arrColName.Length - 1
                        oGridList.TextMatrix(i, j) = ""
                    Next
                End If
            Next
            ' Unlike the other clear routines, this repaint does not check bLoaded.
            PictureBox1.Refresh()
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try

    End Sub

    Private Sub ClearGridList(ByVal Row As Integer)
        ' Clear one Row
        Try
            ' Clearing a row also drops any pending drag symbol.
            strDragSymbol = ""
            Dim strOldSymbol As String = ""
            ' The grid row is turned back into a symbol slot. For example, Row 5 gives Symbols(3).
            oPages.ActiveSymbol = oPages.ActivePage.Symbols(Row - 2)
            strOldSymbol = oPages.ActiveSymbol.Symbol
            oPages.ActiveSymbol.Symbol = ""
            oPages.ActiveSymbol.Secnum = 0
            oPages.ActiveSymbol.Bid = ""
            ' The old symbol name is captured before it is blanked, so its key can be removed from
            ' ListOfSymbol. An empty name has no key to remove.
            If strOldSymbol <> "" Then
                If oPages.ActivePage.ListOfSymbol.ContainsKey(strOldSymbol) Then oPages.ActivePage.ListOfSymbol.Remove(strOldSymbol)
            End If
            ' Columns 1 to 14 go through RefreshTextMatrix rather than a direct TextMatrix write.
            For i As Byte = 1 To 14
                RefreshTextMatrix(Row, i, "")
            Next
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString, ex, "")
        Finally
            ' Because this runs in Finally, ItemChange fires even when clearing fails. The slot
            ' index is taken from the active symbol's own Row.
            RaiseEvent ItemChange(oPages.ListOfSymbols.IndexOf(oPages.ActivePage), oPages.ActiveSymbol.Symbol, oPages.ActiveSymbol.Row - 2)
        End Try
    End Sub

    ''' <summary>
    ''' Makes the given page active and redraws every row from that page's symbols. Filled slots
    ''' draw themselves through AddDataToGrid, and empty slots have their cells blanked.
    ''' </summary>
    Public Sub SetPageIndex(ByVal Page As Integer)
        Try
            VisibleComboBox()
            oPages.ActivePage = oPages.ListOfSymbols(Page)
            For Each oCurSymbol As clsSymbol In oPages.ActivePage.Symbols
                oPages.ActiveSymbol = oCurSymbol
                If oCurSymbol.Symbol <> "" Then
                    oCurSymbol.AddDataToGrid(Me)
                Else
                    For j As Byte = 1 To arrColName.Length
                        oGridList.TextMatrix(oCurSymbol.Row, j) = ""
                    Next
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString, ex, "")
        Finally
            If bLoaded Then
                PictureBox1.Refresh()
            End If
        End Try
    End Sub

    Public Sub ChangePageIndex(ByVal Page As Integer)
        Try
            VisibleComboBox()
            ' Only switches the active page. Unlike SetPageIndex, it leaves the grid cells
            ' untouched.
            oPages.ActivePage = oPages.ListOfSymbols(Page)
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the bid and offer text through CompareATO_ATC for every symbol on every page.
    ''' Grid colours and text are written only for the active page. Symbols on other pages just have
    ''' their stored values updated.
    ''' </summary>
    Private Sub SetDisplayATOATC()
        Try
            For Each oOnePage As clsListOfSymbols In oPages.ListOfSymbols
                For Each oCurSymbol As clsSymbol In oOnePage.Symbols
                    If oCurSymbol.Symbol = "" Then Continue For
                    oCurSymbol.Bid = CompareATO_ATC(ChkVal(oCurSymbol.Bid), oCurSymbol.BidVol, oCurSymbol.OrderBookStateCode)
                    oCurSymbol.Off = CompareATO_ATC(ChkVal(oCurSymbol.Off), oCurSymbol.OffVol, oCurSymbol.OrderBookStateCode)

                    ' Pages are matched by their position in ListOfSymbols, so only the active
                    ' page reaches the grid.
                    If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oOnePage) Then
                        ' A zero price, or having neither Prev nor IPO as a reference, shows
                        ' NoChgColor. Otherwise a price equal to Ceiling or Floor takes that
                        ' colour. For example, a Bid of "25.50" with Ceiling 25.5 gets
                        ' CeilingColor.
                        If ChkVal(oCurSymbol.Bid) = 0 OrElse (oCurSymbol.Prev = 0 AndAlso oCurSymbol.IPO = 0) Then
                            oGridList.ForeColorMatrix(oCurSymbol.Row, 6) = NoChgColor
                        Else
                            If CDbl(oCurSymbol.Bid) = oCurSymbol.Ceiling Then
                                oGridList.ForeColorMatrix(oCurSymbol.Row, 6) = CeilingColor
                            ElseIf CDbl(oCurSymbol.Bid) = oCurSymbol.Floor Then
                                oGridList.ForeColorMatrix(oCurSymbol.Row, 6) = FloorColor
                            Else
                                ' When the price is not at a limit, the colour compares it with
                                ' IPO if IPO is non-zero, and with Prev otherwise.
                                If oCurSymbol.IPO <> 0 Then
                                    oGridList.ForeColorMatrix(oCurSymbol.Row, 6) = GetCompareColor(oCurSymbol.IPO, oCurSymbol.Bid)
                                Else
                                    oGridList.ForeColorMatrix(oCurSymbol.Row, 6) = GetCompareColor(oCurSymbol.Prev, oCurSymbol.Bid)
                                End If
                            End If
                        End If
                        ' The offer in column 7 follows the same colour order as the bid in column
                        ' 6.
                        If ChkVal(oCurSymbol.Off) = 0 OrElse (oCurSymbol.Prev = 0 AndAlso oCurSymbol.IPO = 0) Then
                            oGridList.ForeColorMatrix(oCurSymbol.Row, 7) = NoChgColor
                        Else
                            If CDbl(oCurSymbol.Off) = oCurSymbol.Ceiling Then
                                oGridList.ForeColorMatrix(oCurSymbol.Row, 7) = CeilingColor
                            ElseIf CDbl(oCurSymbol.Off) = oCurSymbol.Floor Then
                                oGridList.ForeColorMatrix(oCurSymbol.Row, 7) = FloorColor
                            Else
                                If oCurSymbol.IPO <> 0 Then
                                    oGridList.ForeColorMatrix(oCurSymbol.Row, 7) = GetCompareColor(oCurSymbol.IPO, oCurSymbol.Off)
                                Else
                                    oGridList.ForeColorMatrix(oCurSymbol.Row, 7) = GetCompareColor(oCurSymbol.Prev, oCurSymbol.Off)
                                End If
                            End If
                        End If
                        ' The text is written after the colours, using the values CompareATO_ATC
                        ' returned above.
                        oGridList.TextMatrix(oCurSymbol.Row, 6) = oCurSymbol.Bid
                        oGridList.TextMatrix(oCurSymbol.Row, 7) = oCurSymbol.Off
                    End If

                Next
            Next
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

End Class
