' Declares the event signatures and the group, ranking and permission enumerations of the ranking
' grid control, and handles its mouse, timer, worker and web-service events. Pointer moves over
' the grid set the cursor and tooltip by the current group, because the Last and Chg columns sit
' in different places per group. In the Impact group the header cell at row 1, column 4 is
' highlighted on hover, and a click on it swaps the Chg/PChg style. The background worker runs
' GetWebServiceProcess on the UI thread and waits for it, while the historical-day reply handler
' retries that process on failure up to a limit and then fills ListOfHistoricalDay. FlagGetWS
' gates all three pointer handlers, and FlagGetWsHistoricalDay stays set while a retry is pending.
Imports TorneRel.Libraries.WebService
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports clsGridList
Imports TorneRel.Libraries.BroadcastMsg


Partial Public Class wcRanking
    Inherits System.Windows.Forms.UserControl

#Region "Raise Event"

#End Region

    ''' <summary>
    ''' Signatures for the events the control raises; GetWebServiceHandelr is the one
    ''' bgWorker_DoWork uses to send GetWebServiceProcess to the UI thread.
    ''' </summary>
    Public Delegate Sub ActivatedEventHandler()
    Public Delegate Sub ActiveEventHandler()
    Private Delegate Sub ClearDRNewSessionHandler()
    Public Delegate Sub DisableLoadingEventHandler()
    Public Delegate Sub DoubleClickColumnEventHandler(ByVal Symbol As String, ByVal Row As Integer, ByVal Column As Integer)
    Public Delegate Sub DragEventHandler(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
    Public Delegate Sub EnableLoadingEventHandler()
    Public Delegate Sub GetDateTimeServerEventHandler()
    Public Delegate Sub GetWebServiceHandelr()
    Public Delegate Sub LoadCompleteEventHandler(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Delegate Sub MouseLeaveColumnEventHandler(ByVal bTooltimActive As Boolean)
    Public Delegate Sub MouseOverColumnEventHandler(ByVal strColumn As String)
    Public Delegate Sub OpenWithEventHandler(ByVal Symbol As String)
    Public Delegate Sub SendErrorMsgEventHandler(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Delegate Sub StartGetWsEventHandler(ByVal Symbol As String, ByVal TypeSymbol As String)

    ''' <summary>
    ''' Enable (1) is the only value with no alias, so code that tests by number sees just three
    ''' distinct modes.
    ''' </summary>
    Public Enum enumPermissionMode As Integer
        InVisible = 0
        Enable = 1
        Disable = 2
        ' Names the 069 Ranking window uses (Ranking.PermissionsAndController, .ControlEvents, .ExcludeButtons, .HistoricalDays): hidden, or shown greyed
        None = InVisible
        NoPermission = InVisible
        Visible = Disable
        Limit = Disable
        Disabled = Disable
    End Enum

    ''' <summary>
    ''' Decides which columns hold Last and Chg in the mouse handlers, and whether the PO session
    ''' and Impact swap logic run; aliases share the base numbers, so comparisons by number treat
    ''' them as one group.
    ''' </summary>
    Private Enum enumRankingGroup As Integer
        GroupMainboard = 0
        GroupImpact = 1
        GroupTfex = 2
        GroupPO = 3
        GroupSwing = 4
        ' Names of the groups in UpdateGrid (enumGroup), UpdateGlobalValue (eRankingGroup) and
        ' DataIn (enum_RankingGroup)
        Equity = GroupMainboard
        Stock = GroupMainboard
        MAIN_BOARD_TFEX = GroupMainboard
        Impact = GroupImpact
        TFEX = GroupTfex
        Portfolio = GroupPO
        ActivePO = GroupPO
        Project = GroupSwing
        NVDR = GroupSwing
        MOST_SWING = GroupSwing
    End Enum

    ''' <summary>
    ''' Members 0 through 45 are the rankings and every alias repeats one of those numbers, so a
    ''' cast or numeric comparison cannot tell an alias from its base member, and ToString on such a
    ''' value may return any of its names.
    ''' </summary>
    Public Enum enumRankingType As Integer
        MainboardVolume = 0
        MainboardValue = 1
        MainboardGainer = 2
        MainboardLoser = 3
        ForeignVolume = 4
        ForeignValue = 5
        ForeignGainer = 6
        ForeignLoser = 7
        MAIVolume = 8
        MAIValue = 9
        MAIGainer = 10
        MAILoser = 11
        ImpactGainer = 12
        ImpactLoser = 13
        TfexGainer = 14
        TfexLoser = 15
        TfexVolume = 16
        TfexValue = 17
        TfexOpenInt = 18
        TfexGainer_Option = 19
        TfexLoser_Option = 20
        TfexVolume_Option = 21
        TfexValue_Option = 22
        TfexOpenInt_Option = 23
        ProjectOpenGainer = 24
        ProjectOpenLoser = 25
        SwingMainboard = 26
        SwingForeign = 27
        SwingMAI = 28
        TfexGainer_SingleStk = 29
        TfexLoser_SingleStk = 30
        TfexVolume_SingleStk = 31
        TfexValue_SingleStk = 32
        TfexOpenInt_SingleStk = 33
        DerivativeVolume = 34
        DerivativeValue = 35
        DerivativeGainer = 36
        DerivativeLoser = 37
        DRVolume = 38
        DRValue = 39
        DRGainer = 40
        DRLoser = 41
        ETFVolume = 42
        ETFValue = 43
        ETFGainer = 44
        ETFLoser = 45
        ' Names the 069 Ranking window uses (Ranking.vb, .3, .5) for the same rankings
        SET_VOLUME = MainboardVolume
        MostActiveMainBoardVolume = MainboardVolume
        SET_VALUE = MainboardValue
        MostActiveMainBoardValue = MainboardValue
        SET_GAINER = MainboardGainer
        MostActiveMainBoardGainer = MainboardGainer
        SET_LOSER = MainboardLoser
        MostActiveMainBoardLoser = MainboardLoser
        FOREIGN_VOLUME = ForeignVolume
        MostActiveForeignVolume = ForeignVolume
        VolumeForeign = ForeignVolume
        FOREIGN_VALUE = ForeignValue
        MostActiveForeignValue = ForeignValue
        ValueForeign = ForeignValue
        FOREIGN_GAIN = ForeignGainer
        MostActiveForeignGainer = ForeignGainer
        GainerForeign = ForeignGainer
        FOREIGN_LOSS = ForeignLoser
        MostActiveForeignLoser = ForeignLoser
        LoserForeign = ForeignLoser
        SET50_VOLUME = MAIVolume
        MostActiveMAIVolume = MAIVolume
        SET50_VALUE = MAIValue
        MostActiveMAIValue = MAIValue
        SET50_GAINER = MAIGainer
        MostActiveMAIGainer = MAIGainer
        SET50_LOSER = MAILoser
        MostActiveMAILoser = MAILoser
        SET_POSITIVEIMPACT = ImpactGainer
        SET_NEGATIVEIMPACT = ImpactLoser
        TFEX_GAINER = TfexGainer
        MostActiveGainerTFEX = TfexGainer
        GainerTFEX = TfexGainer
        TFEX_LOSER = TfexLoser
        MostActiveLoserTFEX = TfexLoser
        LoserTFEX = TfexLoser
        TFEX_VOLUME = TfexVolume
        MostActiveVolumeTFEX = TfexVolume
        VolumeTFEX = TfexVolume
        TFEX_VALUE = TfexValue
        MostActiveValueTFEX = TfexValue
        ValueTFEX = TfexValue
        TFEX_OPENINT = TfexOpenInt
        MostActiveOpenIntTFEX = TfexOpenInt
        OpenInterestTFEX = TfexOpenInt
        TFEXOPT_GAINER = TfexGainer_Option
        MostActiveGainerTFEXOption = TfexGainer_Option
        TFEXOPT_LOSER = TfexLoser_Option
        MostActiveLoserTFEXOption = TfexLoser_Option
        TFEXOPT_VOLUME = TfexVolume_Option
        MostActiveVolumeTFEXOption = TfexVolume_Option
        TFEXOPT_VALUE = TfexValue_Option
        MostActiveValueTFEXOption = TfexValue_Option
        TFEXOPT_OPENINT = TfexOpenInt_Option
        MostActiveOpenIntTFEXOption = TfexOpenInt_Option
        PROJECT_OPEN_GAIN = ProjectOpenGainer
        GainerATO = ProjectOpenGainer
        PROJECT_OPEN_LOSS = ProjectOpenLoser
        LoserATO = ProjectOpenLoser
        SET_SWING = SwingMainboard
        FOREIGN_SWING = SwingForeign
        SET50_SWING = SwingMAI
        TFEX_SINGLE_GAINER = TfexGainer_SingleStk
        MostActiveGainerTfexSingleStk = TfexGainer_SingleStk
        TFEX_SINGLE_LOSER = TfexLoser_SingleStk
        MostActiveLoserTfexSingleStk = TfexLoser_SingleStk
        TFEX_SINGLE_VOL = TfexVolume_SingleStk
        MostActiveVolumeTfexSingleStk = TfexVolume_SingleStk
        TFEX_SINGLE_VALUE = TfexValue_SingleStk
        MostActiveValueTfexSingleStk = TfexValue_SingleStk
        TFEX_SINGLE_OPENINT = TfexOpenInt_SingleStk
        MostActiveOpenIntTfexSingleStk = TfexOpenInt_SingleStk
        RK_WARRANT_VOL = DerivativeVolume
        MostActiveDerivativeBoardVolume = DerivativeVolume
        VolumeDW = DerivativeVolume
        RK_WARRANT_VALUE = DerivativeValue
        MostActiveDerivativeBoardValue = DerivativeValue
        RK_WARRANT_GAINER = DerivativeGainer
        MostActiveDerivativeBoardGainer = DerivativeGainer
        GainerDW = DerivativeGainer
        RK_WARRANT_LOSER = DerivativeLoser
        MostActiveDerivativeBoardLoser = DerivativeLoser
        LoserDW = DerivativeLoser
        RK_DR_VOL = DRVolume
        MostActiveDRBoardVolume = DRVolume
        RK_DR_VALUE = DRValue
        MostActiveDRBoardValue = DRValue
        RK_DR_GAINER = DRGainer
        MostActiveDRBoardGainer = DRGainer
        RK_DR_LOSER = DRLoser
        MostActiveDRBoardLoser = DRLoser
        RK_ETF_VOL = ETFVolume
        MostActiveETFBoardVolume = ETFVolume
        RK_ETF_VALUE = ETFValue
        MostActiveETFBoardValue = ETFValue
        RK_ETF_GAINER = ETFGainer
        MostActiveETFBoardGainer = ETFGainer
        RK_ETF_LOSER = ETFLoser
        MostActiveETFBoardLoser = ETFLoser
        ' Rankings of other versions of the window that this control does not have; no type is one
        MostActiveFuture = 46
        MostActiveOption = 47
        MostActiveSingleStk = 48
        SwingTFEX = 49
        GainerBigLot = 50
        LoserBigLot = 51
        VolumeBigLot = 52
        ValueBigLot = 53
        XD_GAINER = 54
        XD_LOSER = 55
        XD_VALUE = 56
        XD_VOLUME = 57
        XR_GAINER = 58
        XR_LOSER = 59
        XR_VALUE = 60
        XR_VOLUME = 61
        XB_GAINER = 62
        XB_LOSER = 63
        XB_VALUE = 64
        XB_VOLUME = 65
        XP_GAINER = 66
        XP_LOSER = 67
        XP_VALUE = 68
        XP_VOLUME = 69
        MostUsedByValueBroker = 70
        MostUsedByCompanyBroker = 71
        MostUsedByDomesticInvestor = 72
        MostUsedByForeignInvestor = 73
    End Enum


    ''' <summary>
    ''' Builds a numeric format string from the digits after the decimal point: empty, non-numeric
    ''' or whole input gives #,##0, one or two decimals give #,##0.00, and more decimals give one
    ''' zero per digit, so 1.2345 yields #,##0.0000 and 12 yields #,##0.
    ''' </summary>
    Public Function InitialFormatInterestRate(ByVal strLast As String) As String
        Dim arrDigit() As String
        Dim strFormat As String = "#,##0"
        Dim i As Integer

        Try
            If strLast <> "" AndAlso IsNumeric(strLast) AndAlso InStr(strLast, ".", CompareMethod.Text) > 0 Then
                arrDigit = Split(strLast, ".")
                If arrDigit.Length >= 2 Then
                    ' A value such as 1.5 has arrDigit(1) = 5, length 1, so it takes the fixed
                    ' two-decimal branch below.
                    If arrDigit(1).Length > 2 Then
                        ' The point is appended only on the first pass, then one zero per decimal
                        ' digit: for 0.123 the string grows #,##0.0, #,##0.00, #,##0.000.
                        For i = 1 To arrDigit(1).Length
                            If i = 1 Then
                                strFormat &= "."
                            End If
                            strFormat &= "0"
                        Next
                    Else
                        strFormat = "#,##0.00"
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure falls back to the integer format.
            strFormat = "#,##0"
        End Try

        Return strFormat
    End Function

    ''' <summary>
    ''' Only the first entry of oList.ListPO supplies the time; an empty list, a non-PO group or an
    ''' unreadable time leaves every Active flag as it was.
    ''' </summary>
    Private Sub SetActivePOTime()
        'get po max time then to filter active session

        Try
            If RankingGroup <> enumRankingGroup.GroupPO Then Exit Sub
            If oList.ListPO.Count <= 0 Then Exit Sub

            If Not IsDate(oList.ListPO(0).MaxTimePO) Then Exit Sub

            For Each oItem As clsATOATC In oListATOATC.ListATOATC
                ' Times are compared as zero-padded 24-hour HH:mm:ss text, so text order matches
                ' clock order and the date part is ignored; a PO time of 10:15:00 against a
                ' 10:00:00 to 10:30:00 session is active, and both bounds are inclusive.
                If CDate(oList.ListPO(0).MaxTimePO).ToString("HH:mm:ss") >= CDate(oItem.StartTime).ToString("HH:mm:ss") AndAlso CDate(oList.ListPO(0).MaxTimePO).ToString("HH:mm:ss") <= CDate(oItem.EndTime).ToString("HH:mm:ss") Then
                    oItem.Active = True
                Else
                    oItem.Active = False
                End If
            Next
        Catch ex As Exception
            ' A StartTime or EndTime that CDate cannot read ends the loop here, so items after it
            ' keep their previous flags.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the symbol in dictIPO and returns 0, the default of Single, when the dictionary is
    ''' Nothing or has no such key.
    ''' </summary>
    Private Function GetIPO(ByVal strSymbol) As Single
        Dim strSingle As Single
        Try

            If IsNothing(dictIPO) = False Then

                If dictIPO.ContainsKey(strSymbol) Then
                    ' The stored value is converted to Single on assignment.
                    strSingle = dictIPO.Item(strSymbol)
                End If
            End If
        Catch ex As Exception
            Return strSingle
        End Try

        Return strSingle
    End Function

    Private Sub bgWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try

            ' GetWebServiceProcess runs on the control's UI thread and this worker waits until it
            ' returns. BeginInvoke always queues it there; Invoke ran it on this worker while the
            ' control's window was still being created (its Load starts this worker), so the reply
            ' came on another thread, before the request's flag and loading panel were set.
            Me.EndInvoke(Me.BeginInvoke(New GetWebServiceHandelr(AddressOf GetWebServiceProcess)))

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Undoes what oGridList_MouseOver set for the cell the pointer leaves: the default cursor over
    ''' Last and Chg cells of filled rows and, in the Impact group, the swap header highlight and
    ''' its tooltip.
    ''' </summary>
    Private Sub oGridList_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridList.MouseLeave
        Dim x As Byte
        Dim y As Byte
        Try
            ' In the Impact group nothing is undone unless a tooltip is showing; the Finally block
            ' still deactivates the tooltip in every case.
            If RankingGroup = enumRankingGroup.GroupImpact AndAlso ToolTip1.Active = False Then Exit Sub
            If FlagGetWS = False Then Exit Sub

            ' Raised before the column checks, so listeners hear of every leave that passes the
            ' guards above, not only leaves from Last or Chg.
            RaiseEvent MouseLeaveColumn(False)

            ' Last and Chg sit at columns 2 and 3, or at 3 and 4 in Impact; PO sets no Last
            ' column, so x keeps its default 0.
            Select Case RankingGroup
                Case enumRankingGroup.GroupMainboard, enumRankingGroup.GroupTfex, enumRankingGroup.GroupSwing
                    x = 2 'Last
                    y = 3 'Chg
                Case enumRankingGroup.GroupImpact
                    x = 3 'Last
                    y = 4 'Chg
                Case enumRankingGroup.GroupPO
                    y = 3 'Chg
                Case Else
                    Exit Sub
            End Select

            ' Row 1 is the header, so only data rows with text in column 1 get the cursor reset.
            If Row > 1 Then
                If (Col = x) OrElse (Col = y) Then
                    If Me.oGridList.TextMatrix(Row, 1) <> "" Then
                        ' In Impact the Last column always resets the cursor, but the Chg column
                        ' only while the Chg style is on, matching when MouseOver showed the hand
                        ' there.
                        If RankingGroup <> enumRankingGroup.GroupImpact Then
                            PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
                        ElseIf Col = x OrElse (RankingGroup = enumRankingGroup.GroupImpact AndAlso Col = 4 AndAlso ChgPChgImpactStyle = enumChgPChgStyle.Chg) Then
                            PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
                        End If
                    End If
                End If
            End If

            '[Impact]
            If Row = 1 AndAlso Col = 4 AndAlso RankingGroup = enumRankingGroup.GroupImpact Then
                PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
            End If

            If RankingGroup = enumRankingGroup.GroupImpact Then
                If Row = 1 AndAlso Col = 4 Then

                    ' Restores the header colour over the Coral highlight that MouseOver painted
                    ' and redraws only that cell through gDC.
                    Me.oGridList.BackColorMatrix(1, 4) = HeaderBgColor
                    Me.oGridList.DrawCell(1, 4, gDC)

                    ToolTip1.Active = False
                    ToolTip1.SetToolTip(PictureBox1, "")
                End If
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            ToolTip1.Active = False
        End Try
    End Sub

    ''' <summary>
    ''' Shows a hand cursor over clickable cells and reports non-numeric cell text through
    ''' MouseOverColumn. In the Impact group it also highlights the swap header cell at row 1,
    ''' column 4 and sets a tooltip naming the style a click would switch to.
    ''' </summary>
    Private Sub oGridList_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver
        Dim xCol As Byte
        Dim yCol As Byte
        Try
            If FlagGetWS = False Then Exit Sub

            ' Only non-empty text that is not a number is reported, so a label cell raises the
            ' event and a price such as 12.50 does not.
            If Me.oGridList.TextMatrix(Row, Col) <> "" Then
                If Not IsNumeric(Me.oGridList.TextMatrix(Row, Col)) Then
                    RaiseEvent MouseOverColumn(Me.oGridList.TextMatrix(Row, Col))
                End If
            End If

            Select Case RankingGroup
                Case enumRankingGroup.GroupMainboard, enumRankingGroup.GroupTfex, enumRankingGroup.GroupSwing
                    xCol = 2 'Last
                    yCol = 3 'Chg
                Case enumRankingGroup.GroupImpact
                    xCol = 3 'Last
                    yCol = 4 'Chg
                Case enumRankingGroup.GroupPO
                    yCol = 3 'Chg
                Case Else
                    Exit Sub
            End Select

            ' Same column rules as oGridList_MouseLeave, so the hand cursor set here is the one
            ' reset there.
            If Row > 1 Then
                If (Col = xCol) OrElse (Col = yCol) Then
                    If Me.oGridList.TextMatrix(Row, 1) <> "" Then
                        If RankingGroup <> enumRankingGroup.GroupImpact Then
                            PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
                        ElseIf Col = xCol OrElse (RankingGroup = enumRankingGroup.GroupImpact AndAlso Col = 4 AndAlso ChgPChgImpactStyle = enumChgPChgStyle.Chg) Then
                            PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
                        End If

                    End If
                End If
            End If

            '[Impact]
            If Row = 1 AndAlso Col = 4 AndAlso RankingGroup = enumRankingGroup.GroupImpact Then
                PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
            End If

            If RankingGroup = enumRankingGroup.GroupImpact Then
                'Tooltip
                If ToolTip1.Active = True Then Exit Sub
            End If

            If RankingGroup = enumRankingGroup.GroupImpact Then
                Dim ToolTipText As String = ""
                If Col = 4 AndAlso Row = 1 Then

                    ' The text names the other style: under Chg a click shows %Chg, under PChg it
                    ' shows Chg.
                    If ChgPChgImpactStyle = enumChgPChgStyle.Chg Then
                        ToolTipText = "Click Swap To View %Chg."
                    Else
                        ToolTipText = "Click Swap To View Chg."
                    End If

                    Me.oGridList.BackColorMatrix(1, 4) = System.Drawing.Color.Coral
                    Me.oGridList.DrawCell(1, 4, gDC)
                End If

                ' With bToolTip set, a cell other than the header sets empty text yet still
                ' activates the tooltip, so the check above skips later passes until the pointer
                ' leaves.
                If bToolTip Then
                    ToolTip1.SetToolTip(PictureBox1, ToolTipText)
                    ToolTip1.Active = True

                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' One-shot repaint: each Start of Timer1 gives a single PictureBox1 refresh at the next tick,
    ''' after which the timer stops itself.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            PictureBox1.Refresh()
            Timer1.Stop()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the Impact Chg/PChg style when a mouse-up lands on header cell row 1, column 4;
    ''' OnMouseDown serves as the hit test, and when it returns True, RowSel and ColSel are read as
    ''' the clicked cell.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        Try
            If FlagGetWS = False Then Exit Sub

            If RankingGroup = enumRankingGroup.GroupImpact Then
                If Me.oGridList.OnMouseDown(e.X, e.Y) = True Then
                    ' CByte throws OverflowException for a row or column above 255; the Catch logs
                    ' it and the style stays unchanged.
                    Dim RowClick As Byte = CByte(Me.oGridList.RowSel)
                    Dim ColClick As Byte = CByte(Me.oGridList.ColSel)
                    If RowClick <> 1 OrElse ColClick <> 4 Then
                        Exit Sub
                    Else

                        If ChgPChgImpactStyle = enumChgPChgStyle.Chg Then
                            ChgPChgImpactStyle = enumChgPChgStyle.PChg
                        Else
                            ChgPChgImpactStyle = enumChgPChgStyle.Chg
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the historical-day reply: a failed reply is retried through GetWebServiceProcess
    ''' until GetWSHistorical_Count reaches 5, and a good reply is split on ';' and appended to
    ''' ListOfHistoricalDay without today's date.
    ''' </summary>
    Private Sub wsGetHistoricalDay_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles wsGetHistoricalDay.ReturnValueCompleted
        Dim CompleteResult As String = ""
        Dim ErrMsg As String = ""
        Dim Error_Flag As Boolean
        Dim retString() As String

        Try
            'ValueReturn 
            Try
                ' Reading Result of a failed asynchronous call throws, so the exception message is
                ' kept as both the result and the error text.
                CompleteResult = e.Result
            Catch ex As Exception
                CompleteResult = ex.Message
                ErrMsg = CompleteResult
            End Try

            'Chk Completed Result 
            If ErrMsg <> "" OrElse CompleteResult.ToLower.IndexOf("exception") >= 0 OrElse CompleteResult.ToLower.IndexOf("error") >= 0 Then
                Error_Flag = True
                If ErrMsg = "" Then ErrMsg = CompleteResult
                CompleteResult = ""
            End If


            If Error_Flag = True Then
                ' Starting from 0, failures one to four retry and the fifth gives up; this handler
                ' only ever increases the counter.
                GetWSHistorical_Count += 1
                If GetWSHistorical_Count < 5 Then
                    ' The flag stays set during the retry because Error_Flag is still True when
                    ' the Finally block runs after Exit Sub.
                    FlagGetWsHistoricalDay = True
                    GetWebServiceProcess()
                    Exit Sub
                Else
                    ' Giving up clears Error_Flag so Finally clears FlagGetWsHistoricalDay;
                    ' CompleteResult is already empty, so nothing is added.
                    Error_Flag = False
                End If
            End If


            If Error_Flag = False Then
                If CompleteResult <> "" Then
                    retString = CompleteResult.Split(";")
                    For Each dataC As String In retString
                        ' Empty pieces, such as the one after a trailing ';', are appended as they
                        ' are, without date parsing.
                        If dataC = "" Then
                            ListOfHistoricalDay.Add(dataC)
                        ElseIf CDate(dataC).ToString("dd/MM/yyyy") <> Now.ToString("dd/MM/yyyy") Then
                            ListOfHistoricalDay.Add(dataC)
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            ' Cleared on success, on an empty reply, after the last retry and after a parsing
            ' error, but left set while a retry is pending.
            If Error_Flag = False Then
                FlagGetWsHistoricalDay = False
            End If
        End Try
    End Sub

End Class
