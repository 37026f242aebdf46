' Builds the comparison grids and prepares the filtered query this control sends to the web
' service. DrawGrid lays out either two side-by-side grids of 15 rows or one grid of 30 rows.
' GetWebService runs only while FlagGetWs is True and the inputs pass CheckIsValidInputParam. It
' then works out through GetDateTime whether the page's date is today, which sets bIsToDay. Next
' it clears the grid, copies and reformats the toolbar filters, and redraws the header, which
' reads bIsToDay. Last it sends a pipe-delimited request and disables the top menu until the reply
' is handled.
Imports System.Globalization

Partial Public Class wcCompareAVGVol
    Inherits System.Windows.Forms.UserControl
    '------------------------------------------------------------------------------------
    'DRAW GRID 3 SECTIONS: HORIZON, HEADER HORIZON, VERTICAL
    '------------------------------------------------------------------------------------
    'Khai bao cot len text header
    Private arrMinWidthCol(8) As String
    ''' <summary>
    ''' The widest text of each column (index 1 to 8), measured for its minimum width.
    ''' </summary>
    Private arrTextCol(8) As String
    ''' <summary>
    ''' The header row's captions by column (index 1 to 8, as idx names the columns); column 7's
    ''' switches between %Chg and Chg.
    ''' </summary>
    Private ReadOnly arrHeaderCol() As String = {"", "No.", "Symbol", "AvgVol5", "TradeVol", "%CMPR", "Last", "%Chg", "CurVol"}
    Private arrMinHead(3) As Double
    ''' <summary>
    ''' Date text for each page, indexed by bytPage (0 to 4); GetWebService passes the entry to
    ''' GetDateTime, and SetHeadGrid uses it as the header caption.
    ''' </summary>
    Private arrCompareAvgDay(4) As String
    'Max length of each column based on idv %
    Private ColWidth() As Double = {0, 5, 20, 22, 22, 11, 10, 10, 20}

    'Object of class clsListOfSymbols
    ''' <summary>
    ''' True while a new web-service request may be sent.
    ''' </summary>
    Private FlagGetWs As Boolean = True
    Private FlagGetDay As Boolean = True

    Private oPermission As New clsPermission
    Private oMsg As New TorneRel.Libraries.BroadcastMsg.Message
    Public bFirstLoad As Boolean = True
    '***********************************************************
    'web service reference
    Private WithEvents ws As New TorneRel.Libraries.WebService.wsRef.Service
    Private WithEvents wsDay As New TorneRel.Libraries.WebService.wsRef.Service
    Private m_FontSize As Byte = 11
    Private m_CompareAvgType As enumCompareAvgType = enumCompareAvgType.Vertical
    Private strAvgVal5 As String = 10
    Private bToolTip As Boolean = True
    Private m_SymbolWList As New List(Of String)
    Private m_SymbolDRList As New List(Of String)
    Private m_SymbolETFList As New List(Of String)
    Private bExcludeDR As Boolean = True
    Private bExcludeW As Boolean = True
    Private bExcludeETF As Boolean = True
    'Declare 1 event
    Private oEncryptDecrypt As New TorneRel.Libraries.EncryptCharacter.EncryptCharacter

    ''' <summary>
    ''' Adds columns, a drawn header row and numbered blank rows to the grid or grids for the
    ''' current m_CompareAvgType; it appends to the grids, so they must be empty beforehand.
    ''' </summary>
    Private Sub DrawGrid()
        Try
            Dim I As Byte
            Dim J As Byte
            Dim X As Byte = 1
            Dim ogrd As clsGridList.clsGridList
            Dim iNo As Byte

            Select Case m_CompareAvgType
                Case enumCompareAvgType.Horizontal
                    For iNo = 0 To 1
                        If iNo = 0 Then
                            ogrd = oGridHorizonLeft
                        Else
                            ogrd = oGridHorizonRight
                        End If
                        ' The left grid starts at 0 and the right grid at half the width; with
                        ' PictureBox1 800 px wide the right grid starts at 400.
                        ogrd.LeftPos = iNo * 50 * PictureBox1.Width / 100
                        For J = 1 To 8
                            ' In horizontal mode each column gets half its percentage, so each
                            ' grid spans half the box; Symbol at 20% of 800 px becomes 80 px.
                            ogrd.AddColumn("Col : " & J, ColWidth(J) * PictureBox1.Width / 100 / 2)
                        Next J
                        ' The grid's own header is hidden, and row 1, added next, is painted as
                        ' the header so it can take per-cell colours and fonts.
                        ogrd.ColumnHeaderVisible = False
                        ogrd.AddItem("")

                        ogrd.TextMatrix(1, 1) = arrHeaderCol(1)
                        ogrd.TextMatrix(1, 2) = arrHeaderCol(2)
                        ogrd.TextMatrix(1, 3) = arrHeaderCol(3)
                        ogrd.TextMatrix(1, 4) = arrHeaderCol(4)
                        ogrd.TextMatrix(1, 5) = arrHeaderCol(5)
                        ogrd.TextMatrix(1, 6) = arrHeaderCol(6)
                        ogrd.TextMatrix(1, 7) = arrHeaderCol(7)
                        ogrd.TextMatrix(1, 8) = arrHeaderCol(8)
                        ' Only column 7's caption is drawn underlined.
                        ogrd.TextUnderlineMatrix(1, 7) = True
                        For J = 1 To ColWidth.Length - 1
                            ogrd.ForeColorMatrix(1, J) = m_FontHeaderColor
                            ogrd.FontBoldMatrix(1, J) = True
                            ' Column 5 (%CMPR) gets the sort-header background; every other header
                            ' cell gets the normal header background.
                            If J <> 5 Then
                                ogrd.BackColorMatrix(1, J) = m_HeaderBgColor
                            Else
                                ogrd.BackColorMatrix(1, J) = m_SortHeaderBgColor
                            End If
                        Next
                        ' Column 8 (CurVol) still gets a header but is never shown.
                        ogrd.ColumnVisible(8) = False
                        ' Rows 2 to 16 give 15 data rows per grid. X is not reset between grids,
                        ' so the left grid is numbered 1 to 15 and the right grid 16 to 30.
                        For I = 2 To 16
                            ogrd.AddItem("")
                            ogrd.ForeColorMatrix(I, 1) = m_NoChgColor
                            ogrd.TextMatrix(I, 1) = X & "."
                            X = X + 1
                        Next I
                    Next iNo
                ' One grid uses the full width, with columns at their whole percentage.
                Case enumCompareAvgType.Vertical
                    oGridVertical.LeftPos = 0
                    oGridVertical.TopPos = 1
                    For J = 1 To 8
                        oGridVertical.AddColumn("Col : " & J, ColWidth(J) * PictureBox1.Width / 100)
                    Next J
                    oGridVertical.ColumnHeaderVisible = False
                    oGridVertical.AddItem("")

                    oGridVertical.TextMatrix(1, 1) = arrHeaderCol(1)
                    oGridVertical.TextMatrix(1, 2) = arrHeaderCol(2)
                    oGridVertical.TextMatrix(1, 3) = arrHeaderCol(3)
                    oGridVertical.TextMatrix(1, 4) = arrHeaderCol(4)
                    oGridVertical.TextMatrix(1, 5) = arrHeaderCol(5)
                    oGridVertical.TextMatrix(1, 6) = arrHeaderCol(6)
                    oGridVertical.TextMatrix(1, 7) = arrHeaderCol(7)
                    oGridVertical.TextMatrix(1, 8) = arrHeaderCol(8)
                    oGridVertical.TextUnderlineMatrix(1, 7) = True
                    For J = 1 To ColWidth.Length - 1
                        oGridVertical.ForeColorMatrix(1, J) = m_FontHeaderColor
                        oGridVertical.FontBoldMatrix(1, J) = True
                        If J <> 5 Then
                            oGridVertical.BackColorMatrix(1, J) = m_HeaderBgColor
                        Else
                            oGridVertical.BackColorMatrix(1, J) = m_SortHeaderBgColor
                        End If
                    Next
                    oGridVertical.ColumnVisible(8) = False

                    ' Rows 2 to 31 give 30 data rows, numbered I - 1 (1 to 30); X is not used for
                    ' numbering here.
                    For I = 2 To 31
                        oGridVertical.AddItem("")
                        oGridVertical.ForeColorMatrix(I, 1) = m_NoChgColor
                        oGridVertical.TextMatrix(I, 1) = I - 1 & "."
                        X = X + 1
                    Next I
            End Select
        Catch ex As Exception
            ' Errors are reported with the declaring type and method name, and the method returns
            ' without rethrowing.
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Try
            InitializeComponent()
            ' Add any initialization after the InitializeComponent() call.
            frmMainAppRef = Me
            ' The symbol list object is created here, so it exists before any other method of the
            ' control runs.
            oListOfSymbol = New clsListOfSymbols()

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex, "")
        End Try

    End Sub
    ''' <summary>
    ''' Decides whether strDate is the current trading day, records the answer in bIsToDay, and
    ''' returns the date to send. An empty, unparseable or same-day value returns "" with bIsToDay
    ''' True. Any other date returns strDate untrimmed with bIsToDay False.
    ''' </summary>
    Private Function GetDateTime(ByVal strDate As String) As String
        Dim strTmp As String = ""
        Dim iTotalDays As Integer
        Try
            If strDate <> "" Then
                strTmp = strDate.Trim
                If IsDate(strTmp) = False Then
                    bIsToDay = True
                    Return ""
                End If
                Try
                    ' The comparison is against CurDate when it parses as a date, otherwise
                    ' against the local clock.
                    If IsDate(CurDate) = True Then
                        ' DateDiff counts day boundaries from strTmp to the reference, so an
                        ' earlier strTmp gives a positive count and the same day gives 0.
                        iTotalDays = DateDiff(DateInterval.Day, CType(strTmp, DateTime), CType(CurDate, DateTime))
                    Else
                        iTotalDays = DateDiff(DateInterval.Day, CType(strTmp, DateTime), CType(Now(), DateTime))
                    End If
                Catch ex As Exception
                    Dim dblTotalDays As TimeSpan
                    Dim dtmPrevious_New, dtmCurrent_New As Date
                    Dim strDateFormat As String = ""
                    ' The separator picks the pattern: a slash means yyyy/MM/dd, otherwise
                    ' yyyy-MM-dd. CurDate and strTmp are checked separately, so they may use
                    ' different separators.
                    If InStr(CurDate, "/", CompareMethod.Text) > 0 Then
                        strDateFormat = "yyyy/MM/dd"
                    Else
                        strDateFormat = "yyyy-MM-dd"
                    End If
                    ' A failed TryParseExact leaves Date.MinValue. If both parses fail, the
                    ' difference is 0 and the date is treated as today.
                    Date.TryParseExact(CurDate, strDateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, dtmCurrent_New)
                    If InStr(strTmp, "/", CompareMethod.Text) > 0 Then
                        strDateFormat = "yyyy/MM/dd"
                    Else
                        strDateFormat = "yyyy-MM-dd"
                    End If
                    Date.TryParseExact(strTmp, strDateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, dtmPrevious_New)
                    dblTotalDays = dtmCurrent_New - dtmPrevious_New
                    iTotalDays = dblTotalDays.TotalDays
                End Try


                ' Any nonzero count, including a negative one for a date after the reference,
                ' counts as a past day.
                If iTotalDays = 0 Then
                    bIsToDay = True
                    Return ""
                End If
                bIsToDay = False
                Return strDate
            Else
                bIsToDay = True
                Return ""
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex, "")
        End Try
        ' Reached only after the outer handler catches an error; it returns the trimmed text, or
        ' "" if the error came before trimming.
        Return strTmp
    End Function
    ''' <summary>
    ''' Copies the five toolbar filters into their properties, reformatted as "#,##0.00" (typed
    ''' "1234.5" becomes "1,234.50"). It does this only on page 0, with advanced mode Useable and
    ''' bLoaded True. A blank or non-numeric box stores "".
    ''' </summary>
    Private Sub InitialCondition()
        Try
            If bytPage = 0 Then
                If oPermission.DisplayAdvanceMode = enumPermission.Useable AndAlso bLoaded = True Then
                    If tstxtAvgVal5.Text <> "" AndAlso IsNumeric(tstxtAvgVal5.Text) = True Then
                        Me.AvgVal5 = Format(CDbl(tstxtAvgVal5.Text), "#,##0.00")
                    Else
                        Me.AvgVal5 = ""
                    End If
                    If tstxtPCMPR.Text <> "" AndAlso IsNumeric(tstxtPCMPR.Text) = True Then
                        Me.PCMPR = Format(CDbl(tstxtPCMPR.Text), "#,##0.00")
                    Else
                        Me.PCMPR = ""
                    End If
                    If tstxtPBuyVol.Text <> "" AndAlso IsNumeric(tstxtPBuyVol.Text) = True Then
                        Me.PBuyVol = Format(CDbl(tstxtPBuyVol.Text), "#,##0.00")
                    Else
                        Me.PBuyVol = ""
                    End If
                    If tstxtPSellVol.Text <> "" AndAlso IsNumeric(tstxtPSellVol.Text) = True Then
                        Me.PSellVol = Format(CDbl(tstxtPSellVol.Text), "#,##0.00")
                    Else
                        Me.PSellVol = ""
                    End If
                    If tstxtPChg.Text <> "" AndAlso IsNumeric(tstxtPChg.Text) = True Then
                        Me.PChg = Format(CDbl(tstxtPChg.Text), "#,##0.00")
                    Else
                        Me.PChg = ""
                    End If
                End If
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' The reverse of InitialCondition: writes the stored properties back into the text boxes in
    ''' the same format, blanking any non-numeric value. It does nothing unless the permission mode
    ''' is Disable or Useable.
    ''' </summary>
    Private Sub SetValueToTextBox()
        Try
            If Permission.DisplayAdvanceMode = enumPermission.Disable OrElse Permission.DisplayAdvanceMode = enumPermission.Useable Then
                If IsNumeric(Me.AvgVal5) = True Then
                    tstxtAvgVal5.Text = Format(CDbl(Me.AvgVal5), "#,##0.00")
                Else
                    tstxtAvgVal5.Text = ""
                End If
                If IsNumeric(Me.PCMPR) = True Then
                    tstxtPCMPR.Text = Format(CDbl(Me.PCMPR), "#,##0.00")
                Else
                    tstxtPCMPR.Text = ""
                End If
                If IsNumeric(Me.PBuyVol) = True Then
                    tstxtPBuyVol.Text = Format(CDbl(Me.PBuyVol), "#,##0.00")
                Else
                    tstxtPBuyVol.Text = ""
                End If
                If IsNumeric(Me.PSellVol) = True Then
                    tstxtPSellVol.Text = Format(CDbl(Me.PSellVol), "#,##0.00")
                Else
                    tstxtPSellVol.Text = ""
                End If
                If IsNumeric(Me.PChg) = True Then
                    tstxtPChg.Text = Format(CDbl(Me.PChg), "#,##0.00")
                Else
                    tstxtPChg.Text = ""
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Checks the toolbar filters in a fixed order, and only in Useable mode; blank boxes are
    ''' skipped. The first invalid box shows a warning, gets its last accepted property value back
    ''' and takes focus, and the function returns False at once. Later boxes go unchecked.
    ''' </summary>
    Private Function CheckIsValidInputParam() As Boolean
        Dim IsValid As Boolean = True
        Try
            If oPermission.DisplayAdvanceMode = enumPermission.Useable Then
                If tstxtAvgVal5.Text <> "" Then
                    If IsValid Then
                        ' AvgVal5 must be numeric and lie from 0 up to the permission's
                        ' MaxAvgVal5, both ends included.
                        If IsNumeric(tstxtAvgVal5.Text) AndAlso CDbl(tstxtAvgVal5.Text) >= 0 AndAlso CDbl(tstxtAvgVal5.Text) <= CDbl(oPermission.MaxAvgVal5) Then

                        Else
                            IsValid = False
                            MsgBox("AvgVal5(M฿) is not valid. Please fill AvgVal5(M฿) again.(Only 0.00 - " & Format(CDbl(oPermission.MaxAvgVal5), "#,##0.00") & " or Blank)", MsgBoxStyle.Exclamation, "Alert Warning")
                            tstxtAvgVal5.Text = Me.AvgVal5
                            tstxtAvgVal5.Focus()
                            Return IsValid
                        End If
                    End If
                End If
                If tstxtPCMPR.Text <> "" Then
                    If IsValid Then
                        ' %CMPR has the same rule, bounded by MaxPCMPR.
                        If IsNumeric(tstxtPCMPR.Text) AndAlso CDbl(tstxtPCMPR.Text) >= 0 AndAlso CDbl(tstxtPCMPR.Text) <= CDbl(oPermission.MaxPCMPR) Then

                        Else
                            IsValid = False
                            MsgBox("%CMPR is not valid. Please fill %CMPR again.(Only 0.00 - " & Format(CDbl(oPermission.MaxPCMPR), "#,##0.00") & " or Blank)", MsgBoxStyle.Exclamation, "Alert Warning")
                            tstxtPCMPR.Text = PCMPR
                            tstxtPCMPR.Focus()
                            Return IsValid
                        End If
                    End If
                End If
                If tstxtPBuyVol.Text <> "" Then
                    If IsValid Then
                        ' %BuyVol is a percentage and must be from 0 to 100 inclusive; typing 150
                        ' fails here.
                        If IsNumeric(tstxtPBuyVol.Text) AndAlso CDbl(tstxtPBuyVol.Text) >= 0 AndAlso CDbl(tstxtPBuyVol.Text) <= 100 Then

                        Else
                            IsValid = False
                            MsgBox("%BuyVol is not valid. Please fill %BuyVol again.(Only 0.00 - 100.00 or Blank)", MsgBoxStyle.Exclamation, "Alert Warning")
                            tstxtPBuyVol.Text = PBuyVol
                            tstxtPBuyVol.Focus()
                            Return IsValid
                        End If
                    End If
                End If
                If tstxtPSellVol.Text <> "" Then
                    If IsValid Then
                        ' %SellVol follows the same 0 to 100 rule.
                        If IsNumeric(tstxtPSellVol.Text) AndAlso CDbl(tstxtPSellVol.Text) >= 0 AndAlso CDbl(tstxtPSellVol.Text) <= 100 Then

                        Else
                            IsValid = False
                            MsgBox("%SellVol is not valid. Please fill %SellVol again.(Only 0.00 - 100.00 or Blank)", MsgBoxStyle.Exclamation, "Alert Warning")
                            tstxtPSellVol.Text = PSellVol
                            tstxtPSellVol.Focus()
                            Return IsValid
                        End If
                    End If
                End If
                If tstxtPChg.Text <> "" Then
                    If IsValid Then
                        ' %Chg has only an upper bound (MaxPChg), so negative values pass.
                        If Not (IsNumeric(tstxtPChg.Text) AndAlso CDbl(tstxtPChg.Text) <= CDbl(oPermission.MaxPChg)) Then
                            IsValid = False
                            MsgBox("%Chg is not valid. Please fill %Chg again.(Limit " & Format(CDbl(oPermission.MaxPChg), "#,##0.00") & " or Blank)", MsgBoxStyle.Exclamation, "Alert Warning")
                            tstxtPChg.Text = PChg
                            tstxtPChg.Focus()
                            Return IsValid
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex, "")
        End Try
        ' True when every non-blank box passed, or when the mode is not Useable. It is also True
        ' if an error was caught before any check failed.
        Return IsValid
    End Function
    Private Sub SetValueComboBoxPChgSymbol()
        Try
            ' The property is assigned only when the combo box text differs from it.
            If Not PChgSymbol = tscmbPChg.Text Then
                PChgSymbol = tscmbPChg.Text
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub
    Private Sub GetWebService()
        Try
            ' Both conditions must hold: no request may be outstanding, and the typed inputs must
            ' be valid.
            If (FlagGetWs = True) AndAlso CheckIsValidInputParam() = True Then
                Dim strSQL As String = ""
                ' GetDateTime runs first because it sets bIsToDay, which SetHeadGrid reads a few
                ' steps later.
                Dim strDateTime As String = GetDateTime(arrCompareAvgDay(bytPage))
                ClearGrid()
                ' Inputs are copied and reformatted before the request string is built, so the
                ' string uses the stored property values rather than raw text.
                Call Me.InitialCondition()
                Call Me.SetValueToTextBox()
                Call SetHeadGrid()
                Call SetValueComboBoxPChgSymbol()
                If bytPage = 0 Then
                    ' Page 0 sends 11 fields: date, AvgVal5 converted to millions, %CMPR, %BuyVol,
                    ' %SellVol, %Chg, the DW exclusion, the %Chg symbol, and the DR, W and ETF
                    ' exclusions. Booleans go as "True" or "False", and a today date is sent as an
                    ' empty first field.
                    strSQL = strDateTime & "|" & mdlFunctions.ConvertToMillion(Me.AvgVal5) & "|" & Me.PCMPR & "|" & Me.PBuyVol & "|" & Me.PSellVol & "|" & Me.PChg & "|" & ExcludeDW.ToString & "|" & Me.PChgSymbol & "|" & ExcludeDR.ToString & "|" & ExcludeW.ToString & "|" & ExcludeETF.ToString
                    ws.ReturnValueAsync(m_KeyAuth, "083", strSQL)
                Else
                    ' Other pages keep the same 11-field layout but send a fixed 10000 in the
                    ' AvgVal5 slot and leave the four percentage filters empty. A page whose date
                    ' is today starts the string with "|10000|||||".
                    strSQL = strDateTime & "|10000|||||" & ExcludeDW.ToString & "|" & Me.PChgSymbol & "|" & ExcludeDR.ToString & "|" & ExcludeW.ToString & "|" & ExcludeETF.ToString
                    ws.ReturnValueAsync(m_KeyAuth, "083", strSQL)
                End If

                ' Clearing FlagGetWs makes later calls skip the request until it is set back to
                ' True.
                FlagGetWs = False
                FlagAddData = False
                RaiseEvent StartGetWs("", "SET")
                RaiseEvent EnableLoading()
                ' The top menu stays disabled while the reply is pending, so the filters cannot be
                ' changed mid-request.
                pnlTopMenu.Enabled = False
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex, "")
        End Try


    End Sub

    ''' <summary>
    ''' Chooses the header and column mode for the current page. Page 0 on the current trading day
    ''' gets the "Trading day" caption and shown columns. Every other case shows the page's date
    ''' text and hidden columns. Both branches resize the picture box and set bolPaint, so the
    ''' refresh always runs.
    ''' </summary>
    Private Sub SetHeadGrid()
        Try
            Dim bolPaint As Boolean
            If bIsToDay = True AndAlso Me.bytPage = 0 Then
                Call PaintHeader("Trading day")
                SetHideColumn("Show")
                ResizePictureBox()
                bolPaint = True
            Else
                Call PaintHeader(arrCompareAvgDay(bytPage))
                SetHideColumn("Hide")
                ResizePictureBox()
                bolPaint = True
            End If
            If bolPaint Then PictureBox1.Refresh()

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

End Class
