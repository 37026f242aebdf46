' Builds and resets the ranking grid's layout and loads its data sources, all drawn onto
' PictureBox1. LoadControl runs the startup sequence once. It sets the ranking group, draws the
' table, applies fonts, widths and colours, creates the background worker and calls GetWebservice.
' DrawTable picks one of four layout builders from RankingGroup. Each builder adds columns sized
' as a percentage of the picture box width, a bold header row, blank data rows and per-column
' sample text. SetAtoAtcTime parses session time entries into a sorted list, and
' GetNextProcess/GetPrevProcess step through the historical-day index and reload.
Option Strict Off
Option Explicit On

Imports System.Drawing.Graphics
Imports TorneRel.Libraries.WebService

Partial Public Class wcRanking
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Comparison delegate for List.Sort that orders entries by EndTime parsed as a date, and
    ''' breaks ties with StartTime's own CompareTo. If either EndTime cannot be converted, the error
    ''' is logged and the function falls through to its default return of 0, so that pair is treated
    ''' as equal.
    ''' </summary>
    Public Function Sort(ByVal x As clsATOATC, ByVal y As clsATOATC) As Integer

        Try
            ' CDate parses with the current culture, so the EndTime text must be in a form that
            ' culture accepts.
            Dim CompareEndTime As DateTime = CDate(x.EndTime)
            Dim CheckEndTime As DateTime = CDate(y.EndTime)
            Dim result As Integer = CompareEndTime.CompareTo(CheckEndTime)
            If result <> 0 Then
                Return result
            Else
                ' Example: two entries that both end at 12:30 but start at 09:30 and 10:00 are
                ' ordered by this StartTime comparison alone.
                Return x.StartTime.CompareTo(y.StartTime)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try

    End Function

    ''' <summary>
    ''' Issues the historical-day request at most once while its conditions hold: fetching must be
    ''' allowed, the flag must be set and the list must still be empty. Any exception is swallowed
    ''' without logging.
    ''' </summary>
    Private Sub GetWsHistoricalDay()
        Try
            If bAllowGetHistorical AndAlso FlagGetWsHistoricalDay AndAlso ListOfHistoricalDay.Count <= 0 Then
                ' The flag is cleared before the asynchronous call, so a repeated call cannot
                ' start a second request while the first is pending.
                FlagGetWsHistoricalDay = False
                wsGetHistoricalDay.ReturnValueAsync(KeyAuth, "0077", "")
            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Moving "next" lowers the index toward 0 and reloads through GetWebservice. At index 0 it
    ''' does nothing, and it is blocked entirely while FlagGetWsHistoricalDay is set.
    ''' </summary>
    Public Sub GetNextProcess()
        If FlagGetWsHistoricalDay Then Exit Sub
        If Me.IndexListOfHistoricalDay > 0 Then
            Me.IndexListOfHistoricalDay = Me.IndexListOfHistoricalDay - 1
            Me.GetWebservice()
        End If
    End Sub

    Public Sub GetPrevProcess()
        If FlagGetWsHistoricalDay Then Exit Sub
        ' The upper bound is Count - 1. Example: with 5 days and the index at 4, nothing happens.
        ' With an empty list the bound is -1, so the index never moves.
        If Me.IndexListOfHistoricalDay < Me.ListOfHistoricalDay.Count - 1 Then
            Me.IndexListOfHistoricalDay = Me.IndexListOfHistoricalDay + 1
            Me.GetWebservice()
        End If
    End Sub

    ''' <summary>
    ''' Guarded by bLoaded so the setup runs once. bLoaded is set only after every step completes,
    ''' so an exception partway through leaves it False and a later call repeats the whole sequence.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If Not bLoaded Then
                GetDC()
                ' The grid's drawing surface is created from the picture box handle before any
                ' table is drawn on it.
                oGridList.gDC = System.Drawing.Graphics.FromHwnd(Me.PictureBox1.Handle)
                SetGroupRanking()
                ' DrawTable branches on RankingGroup, so it follows SetGroupRanking. Its closing
                ' Refresh is skipped here because bLoaded is still False.
                DrawTable()
                SetFontName()
                SetFontSize()
                SetMinColumnWidth()

                ' The worker is created and given its DoWork handler before GetWebservice runs.
                bgWorker = New System.ComponentModel.BackgroundWorker
                AddHandler bgWorker.DoWork, AddressOf bgWorker_DoWork

                GetWebservice()

                ResizePictureBox()

                SetGridColor()
                SetBgcolor()
                bLoaded = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' LoadControl is public and self-guarded, so if a caller has already run it, this Load handler
    ''' has no further effect.
    ''' </summary>
    Private Sub wcRanking_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        LoadControl()
    End Sub

    Public Sub SetAtoAtcTime(strRet As String)
        Dim aryATOATC() As String
        Dim c As Integer
        Dim ctrATOATC As clsATOATC
        Try
            ' Each "|" entry is "start;end;name", with an optional fourth and fifth field. Blank
            ' entries are skipped. An entry with fewer than three fields throws, and the catch then
            ' skips the rest of the entries and the sort.
            aryATOATC = Split(strRet, "|")
            For c = 0 To UBound(aryATOATC)
                If aryATOATC(c).Trim = "" Then Continue For
                ctrATOATC = New clsATOATC
                ctrATOATC.StartTime = aryATOATC(c).Split(";"c)(0)
                ctrATOATC.EndTime = aryATOATC(c).Split(";"c)(1)
                ctrATOATC.NameTime = aryATOATC(c).Split(";"c)(2)
                ' A fourth field makes UBound at least 3. Example: "09:00;12:30;Morning;x;y" gives
                ' ResetPO = True and POPC = "y". Empty fourth or fifth fields leave those
                ' properties unchanged.
                If UBound(aryATOATC(c).Split(";"c)) > 2 Then
                    If aryATOATC(c).Split(";"c)(3) <> "" Then ctrATOATC.ResetPO = True
                End If
                If UBound(aryATOATC(c).Split(";"c)) > 3 Then
                    If aryATOATC(c).Split(";"c)(4) <> "" Then ctrATOATC.POPC = aryATOATC(c).Split(";"c)(4)
                End If

                oListATOATC.ListATOATC.Add(ctrATOATC)
            Next
            ' Sorts by end time, then start time, through the Sort comparer.
            oListATOATC.ListATOATC.Sort(AddressOf Sort)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Resets the DR ranking when a new session starts. Calls from a non-UI thread are re-posted to
    ''' the control's thread through Invoke, and the original call returns.
    ''' </summary>
    Public Sub ClearDRNewSession()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New ClearDRNewSessionHandler(AddressOf ClearDRNewSession))
                Return
            End If
            ' Only the mainboard group showing one of the four DR ranking types is affected. Every
            ' other combination is left untouched.
            If RankingGroup = enumRankingGroup.GroupMainboard Then
                If m_RankingType = enumRankingType.DRGainer OrElse m_RankingType = enumRankingType.DRLoser OrElse m_RankingType = enumRankingType.DRVolume OrElse m_RankingType = enumRankingType.DRValue Then
                    If oList.ListDR IsNot Nothing Then

                        oList.ListDR.Clear()
                    End If
                    ' The last DR value is reset to the text "0.00" and every data cell is
                    ' blanked. The repaint happens only once the control has finished loading.
                    gLastValue_DR = "0.00"
                    ClearGrid()
                    If bLoaded Then Me.PictureBox1.Refresh()
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses the layout builder for the current RankingGroup after obtaining the drawing context.
    ''' Swing reuses the mainboard layout with Type 1, which only relabels columns 3 and 4. An
    ''' unknown group returns before the refresh.
    ''' </summary>
    Private Sub DrawTable()
        Try
            GetDC()
            Select Case RankingGroup
                Case enumRankingGroup.GroupMainboard
                    DrawTableMainBoard()
                Case enumRankingGroup.GroupImpact
                    DrawTableImpact()
                Case enumRankingGroup.GroupTfex
                    DrawTableTfex()
                Case enumRankingGroup.GroupPO
                    DrawTablePO()
                Case enumRankingGroup.GroupSwing
                    DrawTableMainBoard(1)
                Case Else
                    Return
            End Select
            If bLoaded Then Me.PictureBox1.Refresh()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Eleven columns: 1, 2, 10 and 11 take Width1 percent of the box width and 3 to 9 take Width2.
    ''' For example, Width1 = 12 on a 500-pixel box gives 60 pixels. Row 1 serves as the header
    ''' because the grid's own column header is hidden.
    ''' </summary>
    Private Sub DrawTableImpact()
        'This sub for draw ranking for stock information  with column for display impact   RankingGroup = 1
        Dim r As Byte
        Dim c As Byte
        Try
            With oGridList
                .AddColumn("", Width1 * Me.PictureBox1.Width / 100) '1
                .AddColumn("", Width1 * Me.PictureBox1.Width / 100) '2
                For c = 3 To 9
                    .AddColumn("", Width2 * Me.PictureBox1.Width / 100) ' 3-9
                Next c
                .AddColumn("", Width1 * Me.PictureBox1.Width / 100) '10
                .AddColumn("", Width1 * Me.PictureBox1.Width / 100) '11
                .ColumnHeaderVisible = False
                .AddItem("")
                .Border = True
                .BorderColor = m_GridColor
                For c = 1 To 11
                    .BackColorMatrix(1, c) = m_HeaderBgColor
                    .ForeColorMatrix(1, c) = m_FontHeaderColor
                Next c
                .TextMatrix(1, 1) = "Symbol"
                .TextMatrix(1, 2) = "Impact"
                .TextMatrix(1, 3) = "Last"
                .TextMatrix(1, 4) = "Chg"
                .TextMatrix(1, 5) = "Prev"
                .TextMatrix(1, 6) = "Open"
                .TextMatrix(1, 7) = "High"
                .TextMatrix(1, 8) = "Low"
                .TextMatrix(1, 9) = "%Mkt"
                .TextMatrix(1, 10) = "AccVol"
                .TextMatrix(1, 11) = "AccVal(K฿)"

                ' One sample string per column, zero-based, so entry i lines up with grid column
                ' i+1.
                arrTextColumn(0) = "CHARAN-F"
                arrTextColumn(1) = "00.0000"
                arrTextColumn(2) = "000.00"
                arrTextColumn(3) = "00.00"
                arrTextColumn(4) = "000.00"
                arrTextColumn(5) = "000.00"
                arrTextColumn(6) = "000.00"
                arrTextColumn(7) = "000.00"
                arrTextColumn(8) = "000,0000"
                arrTextColumn(9) = "00,000,000"
                arrTextColumn(10) = "-AccValue(K฿)-"

                ' Underlines the Chg header cell, which is column 4 in this layout.
                If RankingGroup = enumRankingGroup.GroupImpact Then
                    oGridList.TextUnderlineMatrix(1, 4) = True
                End If
                ' The Impact column is always the highlighted sort column in this layout, whatever
                ' the ranking type.
                .BackColorMatrix(1, 2) = m_SortColumnColor
                .FontBoldMatrix(1, 1) = True
                ' The loop variable does two jobs. As a column index it bolds header cells 2 to
                ' 11, and as a row index it adds data rows 2 to 11, giving ten data rows. The
                ' symbol column gets alignment 0, the rest get 2, and Last and Chg are underlined.
                For r = 2 To 11
                    .FontBoldMatrix(1, r) = True
                    .AddItem("")
                    .TextAlignMatrix(r, 1) = 0
                    .TextUnderlineMatrix(r, 3) = True
                    .TextUnderlineMatrix(r, 4) = True
                    For c = 2 To 11
                        .TextAlignMatrix(r, c) = 2
                    Next c
                Next r
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Type 0 gives the Chg/%Chg layout and Type 1 the Swing/%Swing labels. Columns 1, 5, 10 and 11
    ''' use Width1 and the others use Width2.
    ''' </summary>
    Private Sub DrawTableMainBoard(Optional ByVal Type As Byte = 0)
        'This sub for draw ranking for stock information for RankingGroup = 0   (Mainboard,Foreign,MAI ,Derivative , TDRs)
        'This sub for draw ranking for stock information  with swing columns   RankingGroup = 4  ( Daily swing )
        Dim r As Byte
        Dim c As Byte
        Try
            With Me.oGridList
                .AddColumn("", Width1 * Me.PictureBox1.Width / 100) '1
                For c = 2 To 4
                    .AddColumn("", Width2 * Me.PictureBox1.Width / 100) ' 2-4
                Next c
                .AddColumn("", Width1 * Me.PictureBox1.Width / 100) '5
                For c = 6 To 9
                    .AddColumn("", Width2 * Me.PictureBox1.Width / 100) ' 6-9
                Next c
                .AddColumn("", Width1 * Me.PictureBox1.Width / 100) '10
                .AddColumn("", Width1 * Me.PictureBox1.Width / 100) '11
                .ColumnHeaderVisible = False
                .AddItem("")
                .Border = True
                .BorderColor = m_GridColor
                For c = 1 To 11
                    .BackColorMatrix(1, c) = m_HeaderBgColor
                    .ForeColorMatrix(1, c) = m_FontHeaderColor
                Next c
                .TextMatrix(1, 1) = "Symbol"
                .TextMatrix(1, 2) = "Last"
                If Type = 1 Then
                    .TextMatrix(1, 3) = "Swing"
                    .TextMatrix(1, 4) = "%Swing"
                Else
                    .TextMatrix(1, 3) = "Chg"
                    .TextMatrix(1, 4) = "%Chg"
                End If
                .TextMatrix(1, 5) = "%Mkt"
                .TextMatrix(1, 6) = "Open"
                .TextMatrix(1, 7) = "High"
                .TextMatrix(1, 8) = "Low"
                .TextMatrix(1, 9) = "Prev"
                .TextMatrix(1, 10) = "AccVol"
                .TextMatrix(1, 11) = "AccVal(K฿)"

                arrTextColumn(0) = "CHARAN-F"
                arrTextColumn(1) = "000.00"
                arrTextColumn(2) = "00.00"
                arrTextColumn(3) = "000.00"
                arrTextColumn(4) = "00.0000"
                arrTextColumn(5) = "000.00"
                arrTextColumn(6) = "000.00"
                arrTextColumn(7) = "000.00"
                arrTextColumn(8) = "000.00"
                arrTextColumn(9) = "00,000,000"
                arrTextColumn(10) = "-AccValue(K฿)-"

                ' Highlights the sort column by ranking type: gainer, loser and swing types mark
                ' column 4, value types mark AccVal (11) and volume types mark AccVol (10). Any
                ' other type gets no highlight.
                Select Case m_RankingType
                    Case enumRankingType.MainboardGainer, enumRankingType.MainboardLoser, enumRankingType.ForeignGainer, enumRankingType.ForeignLoser, enumRankingType.MAIGainer, enumRankingType.MAILoser, enumRankingType.SwingMainboard, enumRankingType.SwingForeign, enumRankingType.SwingMAI, enumRankingType.DerivativeGainer, enumRankingType.DerivativeLoser, enumRankingType.DRGainer, enumRankingType.DRLoser, enumRankingType.ETFGainer, enumRankingType.ETFLoser
                        .BackColorMatrix(1, 4) = m_SortColumnColor
                    Case enumRankingType.MainboardValue, enumRankingType.ForeignValue, enumRankingType.MAIValue, enumRankingType.DerivativeValue, enumRankingType.DRValue, enumRankingType.ETFValue
                        .BackColorMatrix(1, 11) = m_SortColumnColor
                    Case enumRankingType.MainboardVolume, enumRankingType.ForeignVolume, enumRankingType.MAIVolume, enumRankingType.DerivativeVolume, enumRankingType.DRVolume, enumRankingType.ETFVolume
                        .BackColorMatrix(1, 10) = m_SortColumnColor

                End Select
                .FontBoldMatrix(1, 1) = True
                ' Same combined loop as the impact layout. It bolds header columns 2 to 11 and
                ' adds ten data rows, with Last and Chg (columns 2 and 3) underlined.
                For r = 2 To 11
                    .FontBoldMatrix(1, r) = True
                    .AddItem("")
                    .TextAlignMatrix(r, 1) = 0
                    .TextUnderlineMatrix(r, 2) = True
                    .TextUnderlineMatrix(r, 3) = True
                    For c = 2 To 11
                        .TextAlignMatrix(r, c) = 2
                    Next c
                Next r
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try

    End Sub


    ''' <summary>
    ''' Columns 1 and 9 to 11 use Width1 and columns 2 to 8 use Width2. The header swaps %Mkt and
    ''' Prev for PriorSettle and OpenInt.
    ''' </summary>
    Private Sub DrawTableTfex()
        ' RankingGroup =2   -  Tfex
        Dim r As Byte
        Dim c As Byte
        Try

            With Me.oGridList
                .AddColumn("", Width1 * Me.PictureBox1.Width / 100) '1
                For c = 2 To 8
                    .AddColumn("", Width2 * Me.PictureBox1.Width / 100) ' 2-8
                Next
                .AddColumn("", Width1 * Me.PictureBox1.Width / 100) '9
                .AddColumn("", Width1 * Me.PictureBox1.Width / 100) '10
                .AddColumn("", Width1 * Me.PictureBox1.Width / 100) '11
                .ColumnHeaderVisible = False
                .AddItem("")
                .Border = True
                .BorderColor = m_GridColor
                For c = 1 To 11
                    .BackColorMatrix(1, c) = m_HeaderBgColor
                    .ForeColorMatrix(1, c) = m_FontHeaderColor
                Next c
                .TextMatrix(1, 1) = "Symbol"
                .TextMatrix(1, 2) = "Last"
                .TextMatrix(1, 3) = "Chg"
                .TextMatrix(1, 4) = "%Chg"
                .TextMatrix(1, 5) = "Open"
                .TextMatrix(1, 6) = "High"
                .TextMatrix(1, 7) = "Low"
                .TextMatrix(1, 8) = "PriorSettle"
                .TextMatrix(1, 9) = "AccVol"
                .TextMatrix(1, 10) = "AccVal(K฿)"
                .TextMatrix(1, 11) = "OpenInt"

                ' The samples are wider than the stock layouts, with a longer symbol and
                ' five-digit prices.
                arrTextColumn(0) = "S50U09C450-"
                arrTextColumn(1) = "00,000.00"
                arrTextColumn(2) = "00.00"
                arrTextColumn(3) = "00.00"
                arrTextColumn(4) = "15800.00"
                arrTextColumn(5) = "17000.00"
                arrTextColumn(6) = "15800.00"
                arrTextColumn(7) = "15400.00"
                arrTextColumn(8) = "000,000"
                arrTextColumn(9) = "-AccValue(K฿)-"
                arrTextColumn(10) = "00,000"

                ' Gainer and loser types mark %Chg (4), volume types AccVol (9), value types
                ' AccVal (10) and open-interest types OpenInt (11), across the futures, option and
                ' single-stock variants.
                Select Case m_RankingType
                    Case enumRankingType.TfexGainer, enumRankingType.TfexLoser, enumRankingType.TfexGainer_Option, enumRankingType.TfexLoser_Option, enumRankingType.TfexGainer_SingleStk, enumRankingType.TfexLoser_SingleStk
                        .BackColorMatrix(1, 4) = m_SortColumnColor
                    Case enumRankingType.TfexVolume, enumRankingType.TfexVolume_Option, enumRankingType.TfexVolume_SingleStk
                        .BackColorMatrix(1, 9) = m_SortColumnColor
                    Case enumRankingType.TfexValue, enumRankingType.TfexValue_Option, enumRankingType.TfexValue_SingleStk
                        .BackColorMatrix(1, 10) = m_SortColumnColor
                    Case enumRankingType.TfexOpenInt, enumRankingType.TfexOpenInt_Option, enumRankingType.TfexOpenInt_SingleStk
                        .BackColorMatrix(1, 11) = m_SortColumnColor
                End Select
                .FontBoldMatrix(1, 1) = True
                For r = 2 To 11
                    .FontBoldMatrix(1, r) = True
                    .AddItem("")
                    .TextAlignMatrix(r, 1) = 0
                    .TextUnderlineMatrix(r, 2) = True
                    .TextUnderlineMatrix(r, 3) = True
                    For c = 2 To 11
                        .TextAlignMatrix(r, c) = 2
                    Next c
                Next r

            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try

    End Sub

    Private Sub DrawTablePO()
        ' RankingGroup =3   - PO
        Dim r As Byte
        Try
            With Me.oGridList
                ' Column widths split the box evenly among the visible columns. With POVol shown,
                ' 8 columns × 12.5% = 100%. With it hidden, 7 columns × 100/7 ≈ 14.29% fill the
                ' width.
                If DisplayPOVol Then
                    WidthPO = 12.5
                Else
                    WidthPO = 14.285714285714286
                End If
                Dim t As Integer

                For t = 1 To bytColPO
                    .AddColumn("", WidthPO * Me.PictureBox1.Width / 100)
                Next
                .ColumnHeaderVisible = False
                .AddItem("")
                .Border = True
                .BorderColor = m_GridColor
                Dim t1 As Integer
                For t1 = 1 To bytColPO
                    .BackColorMatrix(1, t1) = m_HeaderBgColor
                    .ForeColorMatrix(1, t1) = m_FontHeaderColor
                Next
                .TextMatrix(1, 1) = "Symbol"
                .TextMatrix(1, 2) = "PO"
                .TextMatrix(1, 3) = "Chg"
                .TextMatrix(1, 4) = "%Chg"
                .TextMatrix(1, 5) = "High"
                .TextMatrix(1, 6) = "Low"
                .TextMatrix(1, 7) = "POVol"
                .TextMatrix(1, 8) = "Time"

                arrTextColumn(0) = "ROJANA-W1"
                arrTextColumn(1) = "0,000.00"
                arrTextColumn(2) = "00.00"
                arrTextColumn(3) = "00.00"
                arrTextColumn(4) = "000.00"
                arrTextColumn(5) = "000.00"
                arrTextColumn(6) = "000,000,000"
                arrTextColumn(7) = "00:00:00"

                ' %Chg (column 4) is the fixed sort column here. Header bolding runs over bytColPO
                ' columns in its own loop.
                .BackColorMatrix(1, 4) = m_SortColumnColor
                For t = 1 To bytColPO
                    .FontBoldMatrix(1, t) = True
                Next
                ' Adds twenty data rows (2 to 21) rather than ten. Only column 3 (Chg) is
                ' underlined.
                For r = 2 To 21
                    .AddItem("")
                    .TextAlignMatrix(r, 1) = 0
                    .TextUnderlineMatrix(r, 3) = True
                    For t1 = 2 To bytColPO
                        .TextAlignMatrix(r, t1) = 2
                    Next
                Next
                SetDateTimeColor()
                ' Hides POVol when it is not displayed, which matches the 100/7 width chosen
                ' above.
                .ColumnVisible(7) = DisplayPOVol
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try

    End Sub


    ''' <summary>
    ''' Blanks the text of every cell from row 2 to the last row across all columns. Header row 1,
    ''' colours, alignment and underlines are kept.
    ''' </summary>
    Private Sub ClearGrid()
        Dim r As Byte
        Dim c As Byte
        Try
            For r = 2 To oGridList.Rows
                For c = 1 To oGridList.Cols
                    oGridList.TextMatrix(r, c) = ""
                Next c
            Next r
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try

    End Sub
End Class
