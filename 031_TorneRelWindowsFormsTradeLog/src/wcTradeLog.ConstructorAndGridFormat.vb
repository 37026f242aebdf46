' Holds the trade-log control's display state and paints the cells of its three grids: a header
' grid, a small Buy/Sell legend grid and the trade list. The constructor creates the grids after
' the designer controls exist. The color routines then read the trade list's Price (column 3),
' arrow (column 4), side (column 5) and change (column 6) cells. They compare them against the
' active symbol's Prev, IPO, Ceiling and Floor from oListOfSymbol and set per-cell fore colors
' from the m_ color fields. SetStringColor drives the per-row pass, and each routine catches its
' own exceptions and reports them through SendErrorMsg instead of throwing.
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.BroadcastMsg
Imports clsGridList
Imports TorneRel.Libraries.StockGridView
Partial Public Class wcTradeLog
    Inherits System.Windows.Forms.UserControl
#Region "Text Column Graph Constant"
    Public strStartDateDataDRx As String = ""
    Public strEndDateDataDRx As String = ""
    Public arrListOfSymbolDRx As List(Of String) = New List(Of String)

#End Region


#Region "Text Column Head Constant"
    ''' <summary>
    ''' VB array bounds are upper indexes, so each of these arrays has one more slot than the number
    ''' shown: 4 here, 2 for the graph arrays and 6 for the data arrays.
    ''' </summary>
    Dim ArrTextColumnHead(3) As String
    Dim ArrMinWidthColumnHead(3) As Double
#End Region

    'Column General
    Dim ArrTextColumnGraph(1) As String
    Dim ArrMinWidthColumnGraph(1) As Double

    'Column Data
    Dim ArrTextColumnData(5) As String
    Dim ArrMinWidthColumnData(5) As Double

    'Define Market Time
    Public START_TIME_SET As String = "09:40:00"
    ''' <summary>
    ''' Market times are kept as plain "HH:mm:ss" strings, not TimeSpan values, so any code reading
    ''' them must parse them.
    ''' </summary>
    Public END_TIME_SET As String = "17:00:00"
    Public START_TIME_TFEX As String = "07:40:00"
    Public END_TIME_TFEX As String = "03:00:00"

    'Define Market DRx
    Public START_TIME_SET_DRX As String = "09:40:00"
    Public END_TIME_SET_DRX As String = "03:00:00"

    ''' <summary>
    ''' Creates the designer controls first and then the three grid objects, so every later
    ''' formatting call on oGridHead, oGridGraph and oGridlist needs this constructor to have
    ''' completed without an exception.
    ''' </summary>
    Sub New()
        Try

            ' This call is required by the designer.

            InitializeComponent()
            ' Add any initialization after the InitializeComponent() call.
            mdlMain.frmMainAppRef = Me
            ' A failure in any of these assignments skips the rest, leaving later grids as Nothing
            ' and reported only through SendErrorMsg.
            oGridHead = New clsGridList.clsGridList
            oGridGraph = New clsGridList.clsGridList
            oGridlist = New StockGridList
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString(), ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#Region "Properties , Variable"
    ''' <summary>
    ''' Index 0 is blank so that entries line up with the grids' 1-based data columns.
    ''' </summary>
    Public ColName_Grid() As String = {"", "Time", "Volume", "Price", "Side", "", "Chg"}
    ''' <summary>
    ''' Each width list starts with 0 for column 0, and the rest sum to 100: 34+33+16.5+16.5 here,
    ''' 50+50 for the graph and 20+22+20+5+12+21 for the trade list.
    ''' </summary>
    Public ColWidth_GridHead() As Double = {0, 34, 33, 16.5, 16.5}
    Public ColWidth_GridGraph() As Double = {0, 50, 50}
    Public ColWidth_Grid() As Double = {0, 20, 22, 20, 5, 12, 21}

    Public bGetWs As Boolean = True
    ''' <summary>
    ''' Field initializers run at the start of Sub New, before InitializeComponent, so this object
    ''' is built while the designer controls do not exist yet.
    ''' </summary>
    Dim oListOfSymbol As clsListOfSymbol = New TorneRel.Windows.Forms.TradeLog.clsListOfSymbol(Me)
    Dim bFirst As Boolean = True

    ''' <summary>
    ''' Paging starts at page 1 rather than 0.
    ''' </summary>
    Friend CurrentPage As Integer = 1
    Dim oMsg As TorneRel.Libraries.BroadcastMsg.Message = New TorneRel.Libraries.BroadcastMsg.Message
    Public CountRow As Integer = 30
    Public ActivePicturebox As String = ""
    ''' <summary>
    ''' Maps a key string to a Single value, starting empty.
    ''' </summary>
    Public dictIPO As Dictionary(Of String, Single) = New Dictionary(Of String, Single)
    Public oDisplayMode As enumDisplayMode = enumDisplayMode.Replace
    Dim m_SymbolList As String = ""
    Dim m_TradelogType As enumTradeLogType = enumTradeLogType.TradeLogSET
    Dim m_KeyAuth As String = "<KEY_AUTH>"
    Dim m_URL As String = ""
    Dim m_FontSize As Integer = 10
    Dim m_FontName As String = "TAHOMA"
    Dim m_AutoComplete As Boolean = True

    ''' <summary>
    ''' Default palette; the Set*Color routines copy these values into grid cells, so changing a
    ''' field has no visible effect until those routines run again.
    ''' </summary>
    Dim m_BgColor As Color = Color.Black
    Dim m_HeaderBgColor As Color = Color.Blue
    Dim m_GridColor As Color = Color.DimGray
    Dim m_SellColor As Color = Color.Orange
    Dim m_BuyColor As Color = Color.MediumSlateBlue
    Dim m_SubHeaderBgColor As Color = Color.DodgerBlue
    Dim m_FontHeaderColor As Color = Color.White
    Dim m_NormalColor As Color = Color.Yellow
    Dim m_DateTimeColor As Color = Color.White
    Dim m_VolumeColor As Color = Color.Pink
    Dim m_UpColor As Color = Color.Green
    Dim m_DownColor As Color = Color.Red
    Dim m_NoChgColor As Color = Color.Yellow
    ''' <summary>
    ''' Ceiling and floor colors are applied only by SetFontColor, where they take priority over the
    ''' up/down comparison.
    ''' </summary>
    Dim m_CeilingColor As Color = Color.Blue
    Dim m_FloorColor As Color = Color.Gold

    ''' <summary>
    ''' Row counters start one apart, with the current row at 1, the first data row, since row 0 is
    ''' the grid header.
    ''' </summary>
    Dim intCurRow As Integer = 1
    Dim intPrevRow As Integer = 0

#End Region

    ''' <summary>
    ''' Switches the symbol combo box between a typed, suggesting drop-down and a plain Simple box
    ''' with no suggestions, based on m_AutoComplete; nothing here calls it, so its caller must run
    ''' it after the flag changes.
    ''' </summary>
    Private Sub InitialAutoComplete()
        Try
            If m_AutoComplete Then
                Me.ComboBox_AutoComplete.DropDownStyle = ComboBoxStyle.DropDown
                Me.ComboBox_AutoComplete.AutoCompleteMode = AutoCompleteMode.Suggest
            Else
                Me.ComboBox_AutoComplete.DropDownStyle = ComboBoxStyle.Simple
                Me.ComboBox_AutoComplete.AutoCompleteMode = AutoCompleteMode.None
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString(), ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#Region "Set Format Grid"
    Public Sub SetFullName(ByVal Name As String)
        Try
            Me.lbFullName.Text = Name
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString(), ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Both font setters rebuild the label font from m_FontName and m_FontSize together, so each
    ''' keeps the other's current value; the grids receive only the attribute that changed.
    ''' </summary>
    Private Sub SetFontName()
        Try
            Me.lbFullName.Font = New Font(m_FontName, m_FontSize)
            Me.oGridHead.FontName = m_FontName
            Me.oGridGraph.FontName = m_FontName
            Me.oGridlist.FontName = m_FontName
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString(), ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub SetFontSize()
        Try
            Me.lbFullName.Font = New Font(m_FontName, m_FontSize)
            Me.oGridHead.FontSize = m_FontSize
            Me.oGridGraph.FontSize = m_FontSize
            Me.oGridlist.FontSize = m_FontSize
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString(), ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Repaints every data row from 1 to Rows, skipping header row 0; with zero rows only
    ''' SetNormalColor runs. Per row, the order matters: volume and side colors come before
    ''' SetFontColor, which overwrites columns 3, 4 and 6 last.
    ''' </summary>
    Public Sub SetStringColor()
        Try
            SetNormalColor()
            For i As Integer = 1 To oGridlist.Rows
                SetDateTimeColor(i)
                SetVolumeColor(i)
                ' SetBuyColor and SetSellColor also rewrite the legend cells in oGridGraph on
                ' every call, so this loop sets them once per row.
                SetBuyColor(i)
                SetSellColor(i)
                SetFontColor(i)
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString(), ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Row = -1 means every data row, and any other value colors that single row. Only a trimmed
    ''' side of exactly "B" gets the buy color, and other cells keep whatever color they had.
    ''' </summary>
    Private Sub SetBuyColor(Optional ByVal Row As Integer = -1)
        Dim tmp As String = ""
        Try
            With oGridlist
                If Row = -1 Then
                    ' Walks from the last row down to row 1; the order does not change the result
                    ' because each row is handled on its own.
                    For i As Integer = .Rows To 1 Step -1
                        tmp = .TextMatrix(i, 5).Trim 'Side
                        If tmp <> "" Then
                            If tmp = "B" Then
                                .ForeColorMatrix(i, 5) = m_BuyColor
                            End If
                        End If
                    Next
                Else
                    tmp = .TextMatrix(Row, 5).Trim 'Side
                    If tmp <> "" Then
                        If tmp = "B" Then
                            .ForeColorMatrix(Row, 5) = m_BuyColor
                        End If
                    End If
                End If

                ' Legend cell (1,1) shows the buy color, matching cell (1,2) set by SetSellColor,
                ' even when no row is a buy.
                oGridGraph.BackColorMatrix(1, 1) = m_BuyColor

            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString(), ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of SetBuyColor for a trimmed side of exactly "S". The match is case-sensitive, so "s"
    ''' or "Sell" stays uncolored.
    ''' </summary>
    Private Sub SetSellColor(Optional ByVal Row As Integer = -1)
        Dim tmp As String = ""
        Try
            With oGridlist
                If Row = -1 Then
                    For i As Integer = .Rows To 1 Step -1
                        tmp = .TextMatrix(i, 5).Trim 'Side
                        If tmp <> "" Then
                            If tmp = "S" Then
                                .ForeColorMatrix(i, 5) = m_SellColor
                            End If
                        End If
                    Next
                Else
                    tmp = .TextMatrix(Row, 5).Trim 'Side
                    If tmp <> "" Then
                        If tmp = "S" Then
                            .ForeColorMatrix(Row, 5) = m_SellColor
                        End If
                    End If
                End If
                oGridGraph.BackColorMatrix(1, 2) = m_SellColor
            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString(), ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Colors only cells that match a "no change" test and leaves all others alone. The price is
    ''' compared to Prev when Prev is non-zero, otherwise to IPO. For example, with Prev 10.5, a
    ''' price of "10.50" parses to 10.5 and matches.
    ''' </summary>
    Public Sub SetNoChgColor()
        Try
            With oGridlist
                For i As Integer = .Rows To 1 Step -1
                    ' The reference price is picked per row, but since it depends only on the
                    ' active symbol, every row uses the same one.
                    If oListOfSymbol.ActiveSymbol.Prev <> 0 Then
                        If .TextMatrix(i, 3) <> "" Then
                            If IsNumeric(.TextMatrix(i, 3)) Then
                                If CDbl(.TextMatrix(i, 3)) = oListOfSymbol.ActiveSymbol.Prev Then
                                    .ForeColorMatrix(i, 3) = m_NoChgColor
                                End If
                            End If
                        End If
                    Else
                        If .TextMatrix(i, 3) <> "" Then
                            If IsNumeric(.TextMatrix(i, 3)) Then
                                If CDbl(.TextMatrix(i, 3)) = oListOfSymbol.ActiveSymbol.IPO Then
                                    .ForeColorMatrix(i, 3) = m_NoChgColor
                                End If
                            End If
                        End If
                    End If
                    ' The change column counts as unchanged when it parses to exactly 0 or holds
                    ' the literal text "N/A"; other non-numeric text is skipped.
                    If .TextMatrix(i, 6) <> "" Then 'chg Price
                        If IsNumeric(.TextMatrix(i, 6)) Then
                            If CDbl(.TextMatrix(i, 6)) = 0 Then
                                .ForeColorMatrix(i, 6) = m_NoChgColor
                            End If
                        Else
                            If .TextMatrix(i, 6) = "N/A" Then
                                .ForeColorMatrix(i, 6) = m_NoChgColor
                            End If
                        End If
                    End If
                Next
            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString(), ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Same reference choice as SetNoChgColor but with a strict greater-than. For example, Prev 10
    ''' and price 10.1 gets the up color, while 10 is left for SetNoChgColor. Together with
    ''' SetDownColor, the three cover every numeric price.
    ''' </summary>
    Public Sub SetUpColor()
        Try
            With oGridlist
                For i As Integer = .Rows To 1 Step -1
                    If oListOfSymbol.ActiveSymbol.Prev <> 0 Then
                        If .TextMatrix(i, 3) <> "" Then
                            If IsNumeric(.TextMatrix(i, 3)) Then
                                If CDbl(.TextMatrix(i, 3)) > oListOfSymbol.ActiveSymbol.Prev Then
                                    .ForeColorMatrix(i, 3) = m_UpColor
                                End If
                            End If
                        End If
                    Else
                        If .TextMatrix(i, 3) <> "" Then
                            If IsNumeric(.TextMatrix(i, 3)) Then
                                If CDbl(.TextMatrix(i, 3)) > oListOfSymbol.ActiveSymbol.IPO Then
                                    .ForeColorMatrix(i, 3) = m_UpColor
                                End If
                            End If
                        End If
                    End If
                    If .TextMatrix(i, 4) <> "" Then
                        ' The arrow column holds text tokens, matched exactly after trimming;
                        ' other text is left uncolored.
                        If Trim(.TextMatrix(i, 4)) = "&arrowup;" Then
                            .ForeColorMatrix(i, 4) = m_UpColor
                        End If
                    End If
                    If .TextMatrix(i, 6) <> "" Then 'chg Price
                        If IsNumeric(.TextMatrix(i, 6)) Then
                            If CDbl(.TextMatrix(i, 6)) > 0 Then
                                .ForeColorMatrix(i, 6) = m_UpColor
                            End If
                        End If
                    End If

                Next
            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString(), ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Strict less-than counterpart of SetUpColor: for example, Prev 10 and price 9.9 gets the down
    ''' color, as does a negative change or a "&amp;arrowdown;" token.
    ''' </summary>
    Public Sub SetDownColor()
        Try
            With oGridlist
                For i As Integer = .Rows To 1 Step -1
                    If oListOfSymbol.ActiveSymbol.Prev <> 0 Then
                        If .TextMatrix(i, 3) <> "" Then
                            If IsNumeric(.TextMatrix(i, 3)) Then
                                If CDbl(.TextMatrix(i, 3)) < oListOfSymbol.ActiveSymbol.Prev Then
                                    .ForeColorMatrix(i, 3) = m_DownColor
                                End If
                            End If
                        End If
                    Else
                        If .TextMatrix(i, 3) <> "" Then
                            If IsNumeric(.TextMatrix(i, 3)) Then
                                If CDbl(.TextMatrix(i, 3)) < oListOfSymbol.ActiveSymbol.IPO Then
                                    .ForeColorMatrix(i, 3) = m_DownColor
                                End If
                            End If
                        End If
                    End If

                    If .TextMatrix(i, 4) <> "" Then
                        If Trim(.TextMatrix(i, 4)) = "&arrowdown;" Then
                            .ForeColorMatrix(i, 4) = m_DownColor
                        End If
                    End If
                    If .TextMatrix(i, 6) <> "" Then 'chg Price
                        If IsNumeric(.TextMatrix(i, 6)) Then
                            If CDbl(.TextMatrix(i, 6)) < 0 Then
                                .ForeColorMatrix(i, 6) = m_DownColor
                            End If
                        End If
                    End If
                Next
            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString(), ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Sets all three colored columns in one pass, so unlike the separate up/down/no-change
    ''' routines it gives every row's price cell a color. Row = -1 repaints all rows, and any other
    ''' value repaints one row.
    ''' </summary>
    Public Sub SetFontColor(Optional ByVal Row As Integer = -1)
        Dim tmpPriceChk As String = ""
        Dim tmpChg As String = ""
        Dim tmpUpDown As String = ""
        Dim Prev As Double = 0
        Dim Ceiling As Double = 0
        Dim Floor As Double = 0
        Dim IPO As Double = 0
        Try
            ' Prev and IPO go through ChkVal and CDbl, while Ceiling and Floor are used as stored.
            Prev = CDbl(ChkVal(CStr(oListOfSymbol.ActiveSymbol.Prev)))
            IPO = CDbl(ChkVal(CStr(oListOfSymbol.ActiveSymbol.IPO)))
            Ceiling = oListOfSymbol.ActiveSymbol.Ceiling
            Floor = oListOfSymbol.ActiveSymbol.Floor
            With Me.oGridlist
                If Row = -1 Then
                    For i As Integer = .Rows To 1 Step -1
                        ' A price that is not numeric, such as an empty cell, is treated as 0 and
                        ' so gets the no-change color below.
                        If IsNumeric(.TextMatrix(i, 3)) Then
                            tmpPriceChk = .TextMatrix(i, 3) ' price*
                        Else
                            tmpPriceChk = "0.00"
                        End If

                        ' Order of tests sets precedence: zero price or no reference, then
                        ' ceiling, then floor, then comparison. For example, with Prev 10, Ceiling
                        ' 13 and Floor 7, a price of 13 gets the ceiling color even though it is
                        ' up, while 11 gets the up color. Because the zero test comes first, a
                        ' Ceiling or Floor of 0 never matches.
                        If CDbl(tmpPriceChk) = 0 OrElse (Prev = 0 AndAlso IPO = 0) Then
                            .ForeColorMatrix(i, 3) = m_NoChgColor
                        ElseIf CDbl(tmpPriceChk) = Ceiling Then
                            .ForeColorMatrix(i, 3) = m_CeilingColor
                        ElseIf CDbl(tmpPriceChk) = Floor Then
                            .ForeColorMatrix(i, 3) = m_FloorColor
                        ElseIf Prev <> 0 Then
                            .ForeColorMatrix(i, 3) = GetCompareColor(Prev, CDbl(tmpPriceChk))
                        ElseIf IPO <> 0 Then
                            .ForeColorMatrix(i, 3) = GetCompareColor(IPO, CDbl(tmpPriceChk))
                        Else
                            .ForeColorMatrix(i, 3) = m_NoChgColor
                        End If

                        tmpUpDown = .TextMatrix(i, 4).Trim
                        If tmpUpDown <> "" Then
                            If tmpUpDown = "&arrowup;" Then
                                .ForeColorMatrix(i, 4) = m_UpColor
                            ElseIf tmpUpDown = "&arrowdown;" Then
                                .ForeColorMatrix(i, 4) = m_DownColor
                            End If
                        End If

                        tmpChg = .TextMatrix(i, 6)
                        ' Only numeric changes are colored here: positive up, negative down and
                        ' exactly zero no-change. Text such as "N/A" keeps its existing color,
                        ' unlike in SetNoChgColor.
                        If IsNumeric(tmpChg) Then
                            If CDbl(tmpChg) > 0 Then
                                .ForeColorMatrix(i, 6) = m_UpColor
                            ElseIf CDbl(tmpChg) < 0 Then
                                .ForeColorMatrix(i, 6) = m_DownColor
                            Else
                                .ForeColorMatrix(i, 6) = m_NoChgColor
                            End If
                        End If
                    Next
                Else
                    ' Single-row branch, repeating the same rules as the loop above for one row
                    ' only.
                    If IsNumeric(.TextMatrix(Row, 3)) Then
                        tmpPriceChk = .TextMatrix(Row, 3) ' price*
                    Else
                        tmpPriceChk = "0.00"
                    End If

                    If CDbl(tmpPriceChk) = 0 OrElse (Prev = 0 AndAlso IPO = 0) Then
                        .ForeColorMatrix(Row, 3) = m_NoChgColor
                    ElseIf CDbl(tmpPriceChk) = Ceiling Then
                        .ForeColorMatrix(Row, 3) = m_CeilingColor
                    ElseIf CDbl(tmpPriceChk) = Floor Then
                        .ForeColorMatrix(Row, 3) = m_FloorColor
                    ElseIf Prev <> 0 Then
                        .ForeColorMatrix(Row, 3) = GetCompareColor(Prev, CDbl(tmpPriceChk))
                    ElseIf IPO <> 0 Then
                        .ForeColorMatrix(Row, 3) = GetCompareColor(IPO, CDbl(tmpPriceChk))
                    Else
                        .ForeColorMatrix(Row, 3) = m_NoChgColor
                    End If

                    tmpUpDown = .TextMatrix(Row, 4).Trim
                    If tmpUpDown <> "" Then
                        If tmpUpDown = "&arrowup;" Then
                            .ForeColorMatrix(Row, 4) = m_UpColor
                        ElseIf tmpUpDown = "&arrowdown;" Then
                            .ForeColorMatrix(Row, 4) = m_DownColor
                        End If
                    End If

                    tmpChg = .TextMatrix(Row, 6)
                    If IsNumeric(tmpChg) Then
                        If CDbl(tmpChg) > 0 Then
                            .ForeColorMatrix(Row, 6) = m_UpColor
                        ElseIf CDbl(tmpChg) < 0 Then
                            .ForeColorMatrix(Row, 6) = m_DownColor
                        Else
                            .ForeColorMatrix(Row, 6) = m_NoChgColor
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString(), ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Three-way comparison shared by SetFontColor. For example, CompareValue 10 and InputValue
    ''' 10.25 gives the up color, and equal values give the no-change color.
    ''' </summary>
    Private Function GetCompareColor(CompareValue As Double, InputValue As Double) As Color
        If InputValue > CompareValue Then
            Return m_UpColor
        ElseIf InputValue < CompareValue Then
            Return m_DownColor
        Else
            Return m_NoChgColor
        End If
    End Function

    ''' <summary>
    ''' Sets volume cells in column 2 to the volume color without checking their content, so empty
    ''' rows are colored too.
    ''' </summary>
    Public Sub SetVolumeColor(Optional ByVal Row As Integer = -1)
        Try
            With oGridlist
                If Row = -1 Then
                    For i As Integer = 1 To .Rows
                        .ForeColorMatrix(i, 2) = m_VolumeColor
                    Next
                Else
                    .ForeColorMatrix(Row, 2) = m_VolumeColor
                End If

            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString(), ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Row 0 is the trade list's column-header row; columns 1 to 6 are the visible columns, and
    ''' column 0 is left alone.
    ''' </summary>
    Private Sub SetSubHeaderBgColor()
        Try
            With oGridlist
                For c As Byte = 1 To 6
                    .BackColorMatrix(0, c) = m_SubHeaderBgColor
                Next
            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString(), ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Applies the header font color to the header grid's rows 1 and 3, the trade list's header row
    ''' 0 and the three paging labels, so all header text changes together.
    ''' </summary>
    Public Sub SetFontHeaderColor()
        Try
            'Size = "34, 33, 16.5, 16.5"
            For i As Byte = 1 To 4
                oGridHead.ForeColorMatrix(1, i) = m_FontHeaderColor
            Next

            'label = "*Start Date,*End Date, *** Next, Today ->" number 3 ,Column 1...3
            For i As Byte = 1 To 3
                oGridHead.ForeColorMatrix(3, i) = m_FontHeaderColor
            Next

            For i As Byte = 1 To 6
                oGridlist.ForeColorMatrix(0, i) = m_FontHeaderColor
            Next

            Me.lbPeriod.ForeColor = m_FontHeaderColor
            Me.lbTo.ForeColor = m_FontHeaderColor
            Me.lbPage.ForeColor = m_FontHeaderColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg(Reflection.MethodBase.GetCurrentMethod.ToString(), ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

#End Region

End Class
