' Drives the condition-setting dialog and turns the scan web service's reply into rows of the
' stock grid for the wcTotalScan user control. Clicking the condition button creates the local or
' cloud settings form on first use and raises an event for subscribers. The process routine then
' shows that form modally, restores the previous condition when the user does not confirm, starts
' a background replay and reloads the criteria. The asynchronous reply on ws is decompressed,
' split into rows and cells, decoded and styled by header name, while the longest text per column
' is tracked for auto-sizing. Whatever the outcome, the reply handler re-enables sorting, the
' toolbar and the bIsGetWs flag.
Imports System.ComponentModel
Imports TorneRel.Libraries
Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Libraries.StockGridView

Partial Public Class wcTotalScan
    Inherits System.Windows.Forms.UserControl

    Private strTechDisplay As String = ""
    Private strFundDisplay As String = ""
    Private strValueDisplay As String = ""
    Private strMixedDisplay As String = ""
    ''' <summary>
    ''' Set back to True in the Finally block of the scan reply handler, so it is True again once
    ''' any reply has been handled, whatever its content.
    ''' </summary>
    Public bIsGetWs As Boolean = True
    ''' <summary>
    ''' Lower bound for every column width applied by ResizePictureBox; a column narrower than this
    ''' is widened to it.
    ''' </summary>
    Private dblColWidth As Double = 0
    ''' <summary>
    ''' Starts at 100 and is replaced by SetMinColumnWidth with the measured pixel width of
    ''' strMinTextCol in the current font.
    ''' </summary>
    Private dblMinWidthCol As Double = 100
    Private strMinTextCol As String = "MACD_Sig"
    Private strDefaultCriteria As String = ""
    Private bIsCloud As Boolean = False
    Private strCurMyFavorite As String = ""
    Private strTempParameterForScan As String = ""
    Private bAllowUseFavorite As Boolean = False
    Private bAllowUseElement4 As Boolean = False
    Private strUserId As String = ""

    Private strUrl As String = ""
    Private strKeyAuth As String = ""
    Private strFontName As String = ""
    Private intFontSize As Integer = 0
    Private bFlash As Boolean = False
    Private bToolTip As Boolean = False

    Private strListOfSectors As String = "", strListOfIndustry As String = "", strSector As String = "", strIndustry As String = "", strSubSymbolType As String = ""
    Private eSymbolType As enumSymbolType = enumSymbolType.ALL_MARKET
    Private strConditions As String = ""
    Private strSelectedFields As String = ""
    Private strCondition As String = "", strFieldsIndex As String = ""
    Private strSaveCriteria As String = ""
    Private bIsFirst As Boolean = False
    Private strSavePeriod As String = ""
    Private bSupportSmartRanking As Boolean = False

    Public MainAppVersion As String = ""
    Private strPeriodTechnical As String = "Day"
    Public dictPeriodTechnical As New Dictionary(Of String, String)
    ''' <summary>
    ''' Evaluated once when the control instance is created, as year-month-day hour:minute:second,
    ''' and not refreshed by the code here.
    ''' </summary>
    Public DateTime As String = Now.ToString("yyyy-MM-dd HH:mm:ss")
    Public bGetWebServiceSpecialSymbolGroup As Boolean = False
    ''' <summary>
    ''' Measures strMinTextCol with the configured font name and size and stores the rounded width
    ''' in dblMinWidthCol. Math.Round rounds halves to even, so 57.6 becomes 58 and 56.5 becomes 56.
    ''' A failure, such as a zero font size, is only logged and leaves the previous minimum in
    ''' place.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Dim oSize As New SizeF
        Dim gr As Graphics, fnt As Font = Nothing

        ' Created before the Try, so a failure here is not caught by this method.
        gr = Graphics.FromHwnd(PictureBox1.Handle)

        Try
            fnt = New Font(strFontName, intFontSize)
            oSize = gr.MeasureString(strMinTextCol, fnt)
            dblMinWidthCol = Math.Round(oSize.Width)

            '-- [Clear] --
            oSize = Nothing
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        Finally
            If fnt IsNot Nothing Then fnt.Dispose()
            If gr IsNot Nothing Then gr.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Gives every grid column from 1 to Cols the larger of its entry in arrColWidth and the floor
    ''' dblColWidth. With dblColWidth = 100, an entry of 80 gives 100 and an entry of 130 gives 130.
    ''' </summary>
    Public Sub ResizePictureBox()
        Dim dblWidth As Double = 0, i As Integer

        Try
            CalculateHeadTableWidth()

            ' Grid columns are 1-based while arrColWidth is 0-based, hence i - 1.
            For i = 1 To oGridlist.Cols
                If arrColWidth(i - 1) < dblColWidth Then
                    dblWidth = dblColWidth
                Else
                    dblWidth = arrColWidth(i - 1)
                End If
                oGridlist.ColumnWidth(i) = dblWidth
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the web service proxies, the grid, message and configuration holders and the sector
    ''' and industry lookups once per control instance. The three extra proxies are separate objects
    ''' with their own completion events, so the ws reply handler only receives replies to calls
    ''' made on ws.
    ''' </summary>
    Public Sub New()
        Try

            ' This call is required by the designer.
            Call InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            ws = New WebService.wsRef.Service
            oGridlist = New StockGridList
            oMsg = New Libraries.BroadcastMsg.Message
            oConditions = New clsConditions
            oConfigurations = New clsConfigurations
            oDisplays = New List(Of String)
            oSavePeriod = New List(Of String)
            dictIndustry = New Dictionary(Of String, Integer)
            dictSector = New Dictionary(Of String, Integer)
            wsSpecialSymbolGroup = New WebService.wsRef.Service
            wsGetParameter = New WebService.wsRef.Service
            wsGetIndicatorChangedName = New WebService.wsRef.Service
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub wcProfessionalScan_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Public strPrevColumn As String = ""
    Private oEncryptDecrypt As New Libraries.EncryptCharacter.EncryptCharacter
    Public bGetParamAction As Boolean = False
    Public bGetIndicatorChangedNameAction As Boolean = False

    ''' <summary>
    ''' Runs the replay work on a new BackgroundWorker, so the UI thread is not blocked while DoWork
    ''' runs. A fresh worker is created on every call, so two quick calls can run their DoWork
    ''' handlers at the same time.
    ''' </summary>
    Private Sub ReplayToDoAction()
        Dim backWork As BackgroundWorker

        Try
            backWork = New BackgroundWorker
            AddHandler backWork.DoWork, AddressOf RePlayToDoActionBgWorker_DoWork
            AddHandler backWork.RunWorkerCompleted, AddressOf RePlayToDoActionBgWorker_Complate
            backWork.RunWorkerAsync()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only raises DisplayWindowManageMyFavorite; whichever handler subscribes decides what to
    ''' show.
    ''' </summary>
    Public Sub DisplayManageFavorite()
        Try
            RaiseEvent DisplayWindowManageMyFavorite()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Refreshes the symbol type list on whichever settings form matches bIsCloud; if that form has
    ''' not been created yet, nothing happens.
    ''' </summary>
    Public Sub InitialMyFavorite()
        Try
            If bIsCloud = False Then
                If frmCondition IsNot Nothing Then
                    frmCondition.InitialSymbolType()
                End If
            Else
                If frmConditionCloud IsNot Nothing Then
                    frmConditionCloud.InitialSymbolType()
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Shows the local or cloud settings form modally, chosen by IsCloud, with RefTotalScan
    ''' pointing back to this control. Any result other than Yes counts as a cancel: the condition
    ''' saved in strOldScanCondition is written back to Conditions unless it is empty. The form must
    ''' already exist, as DisplayConditionSetting ensures; a missing form raises an exception that
    ''' is only logged.
    ''' </summary>
    Public Sub DisplayConditionSettingProcess()
        Try
            If IsCloud = False Then
                frmCondition.RefTotalScan = Me
                '--- Condition & IIS Setting  ---
                frmCondition.ShowDialog()

                ' ShowDialog has returned by now, so DialogResult holds the user's choice.
                If frmCondition.DialogResult <> System.Windows.Forms.DialogResult.Yes Then
                    If frmCondition.strOldScanCondition <> "" Then
                        Conditions = frmCondition.strOldScanCondition
                    End If
                End If
            Else
                frmConditionCloud.RefTotalScan = Me
                '--- Condition & IIS Setting  ---
                frmConditionCloud.ShowDialog()

                If frmConditionCloud.DialogResult <> System.Windows.Forms.DialogResult.Yes Then
                    If frmConditionCloud.strOldScanCondition <> "" Then
                        Conditions = frmConditionCloud.strOldScanCondition
                    End If
                End If
            End If

            ' Started only after the modal dialog has closed and Conditions has been settled, and
            ' runs in both the confirmed and the cancelled case.
            ReplayToDoAction()
            ''--- Replay to do action ---

            InitialCriteria()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Does nothing until bLoaded is True. Otherwise it creates the settings form for the current
    ''' mode on first use, keeps it for later calls and raises
    ''' StartInitialFavoriteForDisplayConditionSetting; the form itself is not shown here.
    ''' </summary>
    Public Sub DisplayConditionSetting()
        Try

            If bLoaded = True Then
                If IsCloud = False Then
                    If frmCondition Is Nothing Then
                        frmCondition = New frmConditionSetting
                    End If
                    RaiseEvent StartInitialFavoriteForDisplayConditionSetting()
                Else
                    If frmConditionCloud Is Nothing Then
                        frmConditionCloud = New frmConditionSettingCloud
                    End If
                    RaiseEvent StartInitialFavoriteForDisplayConditionSetting()
                End If
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Activated is raised before the bLoaded check inside DisplayConditionSetting, so it fires on
    ''' every click.
    ''' </summary>
    Private Sub tsbtnCondition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnCondition.Click
        RaiseEvent Activated()

        Try
            DisplayConditionSetting()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the head table entry for the 1-based grid column intCol is exactly "Prev".
    ''' The head table is split on "#", so with "Symbol#Prev#Last" column 2 gives True, column 3
    ''' gives False and column 4 fails the bounds check and gives False. An empty head table also
    ''' gives False.
    ''' </summary>
    Private Function SupportChangeHeadColumn(ByVal intCol As Integer) As Boolean
        Dim strHeadTable As String = "", arrHead() As String = Nothing
        Dim bResult As Boolean = False

        Try
            strHeadTable = GetHeadTable()
            If strHeadTable <> "" Then
                arrHead = Split(strHeadTable, "#", -1, CompareMethod.Text)
                If arrHead IsNot Nothing AndAlso arrHead.Length > 0 Then
                    If intCol - 1 <= arrHead.Length - 1 Then
                        If arrHead(intCol - 1) = "Prev" Then
                            bResult = True
                        End If
                    End If
                End If
            End If
            arrHead = Nothing
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try

        '--- [Return] ---
        Return bResult
    End Function

    ''' <summary>
    ''' Handles the asynchronous scan reply on ws. The raw result must be non-empty and contain
    ''' neither "error" nor "exception" in any letter case. It is then decompressed with KeyAuth and
    ''' split on "#": part 0 is the header for the Prev column, part 1 holds rows separated by "|"
    ''' whose cells are separated by ";". Data rows start at grid row 2 because row 1 is the header
    ''' row. A decompressed reply without "#" leaves the grid as it was.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Dim strResultData As String = ""
        Dim arrRows() As String = Nothing, arrColumns() As String = Nothing
        Dim intRow As Integer = 0

        Try
            ' Reset first so a failed or empty reply never leaves the previous count on screen.
            lblResult.Text = "Matched 0 Record(s)"

            ' One slot per grid column, holding the longest text seen so far in that column for
            ' auto-sizing.
            Dim oList As New List(Of String)
            For i = 0 To oGridlist.Cols - 1
                oList.Add("")
            Next

            Try
                ' Reading e.Result throws when the call failed or was cancelled; that case is
                ' treated as an empty reply.
                strResultData = e.Result
            Catch ex As Exception
                strResultData = ""
            End Try

            ' The checks run on the raw text before decompression; a rejected or empty result
            ' falls through to the single "No Matched." row.
            If strResultData <> "" AndAlso InStr(strResultData.ToLower, "error", CompareMethod.Text) <= 0 AndAlso InStr(strResultData, "exception", CompareMethod.Text) <= 0 Then
                Dim arrResult() As String = Nothing
                strResultData = UnCompressData(strResultData, KeyAuth)
                If InStr(strResultData, "#", CompareMethod.Text) > 0 Then
                    arrResult = strResultData.Split("#"c)
                    ' With a decompressed reply of "PrevHdr#A;1;2|B;3;4", the Prev header becomes
                    ' "PrevHdr" and two grid rows are added; any parts after index 1 are ignored.
                    strPrevColumn = arrResult(0)

                    arrRows = Split(arrResult(1), "|", -1, CompareMethod.Text)
                    ' An empty row section means no matches: the header of column 2 still takes
                    ' strPrevColumn and the grid is reduced to a single merged message row.
                    If arrResult(1) <> "" Then
                        Dim i As Integer, j As Integer = 0
                        Dim x As Integer = 2, strText As String = ""

                        For i = 0 To arrRows.Length - 1
                            ' Blank rows, such as the one after a trailing "|", are skipped and
                            ' advance neither x nor the match count.
                            If arrRows(i).Trim <> "" Then
                                arrColumns = Split(arrRows(i), ";", -1, CompareMethod.Text)
                                oGridlist.AddItem("")
                                Dim strOldText As String = "", strNewText As String = ""
                                intRow += 1
                                For j = 0 To arrColumns.Length - 1
                                    ' Tested against the first cell for every j, so a row whose
                                    ' first cell is blank is still added and counted, but none of
                                    ' its cells are filled or styled.
                                    If arrColumns(0).Trim <> "" Then
                                        oGridlist.TextMatrix(x, j + 1) = oEncryptDecrypt.Decode(arrColumns(j))
                                        ' Column 1 is left-aligned in oPrevColor; every other
                                        ' column is right-aligned and styled by its header.
                                        If (j + 1) <> 1 Then
                                            If SupportChangeHeadColumn(j + 1) = True Then
                                                ' Columns marked "Prev" in the head table get the
                                                ' reply's header text in row 1, and their cells are
                                                ' underlined with two decimals.
                                                oGridlist.TextMatrix(1, j + 1) = strPrevColumn
                                                oGridlist.ForeColorMatrix(x, j + 1) = oPrevColor

                                                oGridlist.TextUnderlineMatrix(x, j + 1) = True
                                                oGridlist.FormatStringMatrix(x, j + 1) = "#,##0.00"
                                            Else
                                                oGridlist.ForeColorMatrix(x, j + 1) = oValueColor

                                                ' Header names choose the format: Last and Chg use
                                                ' two decimals, the header built with ChrW(3647)
                                                ' uses two decimals for TFEX and none otherwise, and
                                                ' every other column gets three decimals without
                                                ' underline. Number formats are only set when the
                                                ' received value is numeric.
                                                If oGridlist.TextMatrix(1, j + 1) = "Last" OrElse oGridlist.TextMatrix(1, j + 1) = "Chg" Then
                                                    oGridlist.TextUnderlineMatrix(x, j + 1) = True
                                                    If IsNumeric(arrColumns(j)) Then
                                                        oGridlist.FormatStringMatrix(x, j + 1) = "#,##0.00"
                                                    End If
                                                ElseIf oGridlist.TextMatrix(1, j + 1) = "Prev AccVal(K" & ChrW(3647) & ")" Then
                                                    oGridlist.ForeColorMatrix(x, j + 1) = oValueColor
                                                    oGridlist.TextUnderlineMatrix(x, j + 1) = True
                                                    If IsNumeric(arrColumns(j)) Then
                                                        If SymbolType = enumSymbolType.TFEX Then
                                                            oGridlist.FormatStringMatrix(x, j + 1) = "#,##0.00"
                                                        Else
                                                            oGridlist.FormatStringMatrix(x, j + 1) = "#,##0"
                                                        End If
                                                    End If
                                                Else
                                                    oGridlist.TextUnderlineMatrix(x, j + 1) = False
                                                    If IsNumeric(arrColumns(j)) Then
                                                        oGridlist.FormatStringMatrix(x, j + 1) = "#,##0.000"
                                                    End If
                                                End If

                                            End If
                                            oGridlist.TextAlignMatrix(x, j + 1) = StockGridList.TextAlign.RightCenter
                                        Else
                                            oGridlist.ForeColorMatrix(x, j + 1) = oPrevColor
                                            oGridlist.TextAlignMatrix(x, j + 1) = StockGridList.TextAlign.LeftCenter
                                        End If
                                    End If

                                    ''--- For Auto resize column ---
                                    strOldText = oList.Item(j)
                                    strNewText = oGridlist.TextMatrix(x, j + 1)
                                    ' Numeric text is stored in its display format, so 1234.5
                                    ' under "#,##0.00" is kept as "1,234.50"; the length test
                                    ' itself compares the unformatted text.
                                    If strNewText.Length > strOldText.Length Then
                                        If IsNumeric(strNewText) = False Then
                                            oList(j) = strNewText
                                        Else
                                            oList(j) = CDbl(strNewText).ToString(oGridlist.FormatStringMatrix(x, j + 1))
                                        End If
                                    End If
                                    ''--- For Auto resize column ---
                                Next
                                x += 1
                            End If
                        Next i
                        ' Counts only non-blank rows, with thousands separators, so 1500 shows as
                        ' "Matched 1,500 Record(s)".
                        lblResult.Text = "Matched " + intRow.ToString("#,##0") + " Record(s)"

                        If intRow > 0 Then
                            ' Auto-sizing runs only when at least one row was added.
                            InitialResizeColumnWidth(oList)
                        End If

                    Else
                        oGridlist.TextMatrix(1, 2) = strPrevColumn

                        oGridlist.RemoveAllItem()

                        oGridlist.AddItem("")
                        ' Merges the cell at row 2, column 1 across Cols columns so the message
                        ' occupies the whole row.
                        oGridlist.MergeColumnMatrix(2, 1) = oGridlist.Cols
                        If dictProblemsCondition IsNot Nothing AndAlso dictProblemsCondition.Count > 0 Then
                            ' When dictProblemsCondition has entries, the message is extended with
                            ' GetProblemsIndicator's text and shown in red.
                            oGridlist.TextMatrix(2, 1) = "No Matched. " & GetProblemsIndicator()
                            oGridlist.ForeColorMatrix(2, 1) = Color.Red
                        Else
                            oGridlist.TextMatrix(2, 1) = "No Matched."
                            oGridlist.ForeColorMatrix(2, 1) = NormalColor
                        End If
                        ' Cloud mode left-aligns the message, while the local mode centres it.
                        If IsCloud = True Then
                            oGridlist.TextAlignMatrix(2, 1) = StockGridList.TextAlign.LeftCenter
                        Else
                            oGridlist.TextAlignMatrix(2, 1) = StockGridList.TextAlign.CenterCenter
                        End If
                    End If
                End If
                arrResult = Nothing
            Else
                ' Same message row as for an empty row section, but the Prev header is not set.
                oGridlist.RemoveAllItem()
                oGridlist.AddItem("")
                oGridlist.MergeColumnMatrix(2, 1) = oGridlist.Cols
                If dictProblemsCondition IsNot Nothing AndAlso dictProblemsCondition.Count > 0 Then
                    oGridlist.TextMatrix(2, 1) = "No Matched. " & GetProblemsIndicator()
                    oGridlist.ForeColorMatrix(2, 1) = Color.Red
                Else
                    oGridlist.TextMatrix(2, 1) = "No Matched."
                    oGridlist.ForeColorMatrix(2, 1) = NormalColor
                End If
                If IsCloud = True Then
                    oGridlist.TextAlignMatrix(2, 1) = StockGridList.TextAlign.LeftCenter
                Else
                    oGridlist.TextAlignMatrix(2, 1) = StockGridList.TextAlign.CenterCenter
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        Finally
            ' Runs after success, rejection and exceptions alike, so sorting, column swapping and
            ' the toolbar are re-enabled and LoadComplete and Disableloading are raised for every
            ' reply.
            If oGridlist IsNot Nothing Then
                oGridlist.CanSortByColumn = True
                oGridlist.CanSwapColumn = True
            End If
            bIsGetWs = True
            tsTopMenu.Enabled = True
            RaiseEvent LoadComplete("", "SET")
            RaiseEvent Disableloading()
            PictureBox1.Refresh()

            arrRows = Nothing
            arrColumns = Nothing
            intRow = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the width calculation on the UI thread: from another thread it goes through Invoke,
    ''' which waits until the resize finishes; otherwise it runs directly.
    ''' </summary>
    Private Sub InitialResizeColumnWidth(ByVal oListOfColumnText As List(Of String))
        Try
            If InvokeRequired Then
                Invoke(New InitialResizeColumnWidthHandler(AddressOf InitialResizeColumnWidthProcess), oListOfColumnText)
            Else
                InitialResizeColumnWidthProcess(oListOfColumnText)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' For each column i, the width is the larger of the header text width and the longest tracked
    ''' cell text width, each plus a 26 pixel margin. A header measuring 40 gives 66 and a cell text
    ''' measuring 55 gives 81, so the column gets 81. The local dblColWidth hides the field of the
    ''' same name, so ResizePictureBox's floor is not changed here.
    ''' </summary>
    Private Sub InitialResizeColumnWidthProcess(ByVal oListOfColumnText As List(Of String))
        Dim oSize As New SizeF, oTextSize As New SizeF
        Dim oGraphic As Graphics = Nothing, oFont As Font = Nothing
        Dim strColText As String = "", strGridText As String = ""
        Dim dblGridWidth As Double = 0, dblColWidth As Double = 0, dblMarginWidth As Double = 26

        Try
            oGraphic = PictureBox1.CreateGraphics
            oFont = New Font(strFontName, intFontSize)
            For i = 1 To oListOfColumnText.Count
                strGridText = oGridlist.TextMatrix(1, i)
                oSize = oGraphic.MeasureString(strGridText, oFont)
                strColText = oListOfColumnText(i - 1)
                oTextSize = oGraphic.MeasureString(strColText, oFont)

                dblGridWidth = oSize.Width + dblMarginWidth
                dblColWidth = oTextSize.Width + dblMarginWidth
                If dblColWidth > dblGridWidth Then
                    oGridlist.ColumnWidth(i) = dblColWidth
                Else
                    oGridlist.ColumnWidth(i) = dblGridWidth
                End If

            Next
            ' Disposed and set to Nothing here so the Finally block does not dispose it again; the
            ' font is left for Finally.
            oGraphic.Dispose()
            oGraphic = Nothing
            oSize = Nothing
            oTextSize = Nothing
            strColText = Nothing
            strGridText = Nothing
            dblGridWidth = Nothing
            dblColWidth = Nothing

            ' After resizing, sorting is reset to the first column in the default order.
            oGridlist.CurrentColumnSort = oGridlist.Columns(0)
            oGridlist.TypeSorting = StockGridList.TypeSort.Default
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        Finally
            If oGraphic IsNot Nothing Then oGraphic.Dispose()
            If oFont IsNot Nothing Then oFont.Dispose()
        End Try
    End Sub

End Class
