' Handles the completion of an asynchronous ReturnValue call on ws. It reads the reply text and
' treats any reply that mentions "exception" or "error" as a failure to retry. Any other reply is
' parsed from '#', '|' and ';' separated text into row objects, which go into the oList collection
' that matches RankingGroup and m_RankingType. After a list is filled, a fixed sequence of
' formatting, colouring, grid and repaint calls runs. The Finally block then sets that family's
' load flag and raises LoadComplete and DisableLoading, unless a retry is pending. The method
' shares class state across replies: GetWS_Count, FlagGetWS, FlagGetWSComplete, strForeign and the
' per-row fields oForeign, oDerivative, oDR, oETF, oMAI, oMainboard, oImpact and oPO.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.WebService.wsRef
Imports clsGridList
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.EncryptCharacter


Partial Public Class wcRanking
    Inherits System.Windows.Forms.UserControl

#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' The reply's first '#' section holds records separated by '|', and each record holds fields
    ''' separated by ';'. An optional second '#' section is a ';' list kept in strForeign. For
    ''' example, "A;...|B;...#X;Y" yields two records, and strForeign becomes {"X", "Y"}.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        ' IsError drives both the retry path and whether Finally reports completion. It is cleared
        ' again after the fifth failure so that the load is still reported as finished.
        Dim IsError As Boolean
        ' Set when any row's previous price came from GetIPO. Only then is the list re-sorted with
        ' SortListMainboard, because only then were Chg and PercentChg changed after the reply
        ' arrived. It is local, so each reply starts with it False.
        Dim chkIPO As Boolean
        ' Text passed to SendErrorMsg. It holds the exception message when reading e.Result
        ' throws, and the reply text otherwise.
        Dim OutputResult As String = ""
        ' Fields of the record being parsed. The record layout differs by group, so the same index
        ' means different values in the Impact, Tfex and PO branches.
        Dim resValue1() As String
        Try
            Dim ResultValue() As String
            Dim resValue() As String
            Dim Result As String = ""
            ' intI is a Byte, so each loop can index at most 256 records (0 to 255). A reply with
            ' more records overflows the counter, and the outer Catch logs it.
            Dim intI As Byte
            Dim oTfex As clsTfex
            ' Reading Result on completed event arguments rethrows when the call failed. The
            ' message then takes the reply's place and goes through the same word check below.
            Try
                Result = e.Result
            Catch ex As Exception
                Result = ex.Message

                OutputResult = Result
            End Try
            ' The check lowers the whole text and looks for either word anywhere in it. A match
            ' inside the data, not only an error banner, therefore sends the reply down the error
            ' path.
            If InStr(Result.ToLower, "exception", CompareMethod.Text) > 0 OrElse InStr(Result.ToLower, "error", CompareMethod.Text) > 0 Then
                ' Keep the captured exception message if there is one; otherwise report the reply
                ' text itself.
                If OutputResult = "" Then
                    OutputResult = Result
                End If
                ' Emptying Result routes the error into the clearing branch below. The stale rows
                ' and grid are therefore removed while the retry runs.
                Result = ""
                IsError = True
            End If
            If IsError Then
                ' The retry count goes up by one per failed response. Failures 1 to 4 start
                ' another request, and the fifth reports the error through SendErrorMsg and sets
                ' the count back to 0, as a good response does.
                GetWS_Count += 1
                If GetWS_Count < 5 Then
                    FlagGetWS = True
                    ' IsError stays True on this path, so Finally sets no completion flags and
                    ' raises no LoadComplete. The reply to the reissued request does that instead.
                    GetWebServiceProcess()
                Else
                    RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted", OutputResult)
                    ' Clearing IsError lets Finally mark the load as done even though no data
                    ' arrived. DisableLoading is still raised after the fifth failure.
                    IsError = False
                    GetWS_Count = 0
                End If
            Else
                ' A good reply resets the counter, so the five tries apply only to consecutive
                ' failures.
                GetWS_Count = 0
            End If
            ' GetDateTimeServer is raised for the PO group on every reply before any parsing,
            ' including failed and empty ones.
            If RankingGroup = enumRankingGroup.GroupPO Then
                RaiseEvent GetDateTimeServer()
            End If
            ' Runs on every reply, whatever its outcome.
            GetWsHistoricalDay()
            ' An empty Result means either a failed reply or an empty one. The grid and the list
            ' of the current type's family are cleared, then control falls through to the common
            ' redraw at the end.
            If Result = "" Then
                ClearGrid()
                Select Case m_RankingType
                    Case enumRankingType.DerivativeVolume, enumRankingType.DerivativeValue, enumRankingType.DerivativeGainer, enumRankingType.DerivativeLoser
                        oList.ListDerivative.Clear()
                    Case enumRankingType.DRVolume, enumRankingType.DRValue, enumRankingType.DRGainer, enumRankingType.DRLoser
                        oList.ListDR.Clear()
                    Case enumRankingType.ETFVolume, enumRankingType.ETFValue, enumRankingType.ETFGainer, enumRankingType.ETFLoser
                        oList.ListETF.Clear()
                    Case enumRankingType.ForeignVolume, enumRankingType.ForeignValue, enumRankingType.ForeignGainer, enumRankingType.ForeignLoser
                        oList.ListForeign.Clear()
                    Case enumRankingType.MAIVolume, enumRankingType.MAIValue, enumRankingType.MAIGainer, enumRankingType.MAILoser
                        oList.ListMAI.Clear()
                    ' Every type outside these five families lands here, including Tfex, Impact
                    ' and Project Open types. For those types ListMainboard is cleared while their
                    ' own lists keep their old rows.
                    Case Else
                        oList.ListMainboard.Clear()
                End Select
            ElseIf IsError = False Then
                ' Split the reply into its record section and its optional strForeign section.
                resValue = Result.Split("#")
                ' An empty record section means no rows. The family list and grid are cleared and
                ' repainted, and the method exits. This Select has no Case Else, so types outside
                ' the six families clear nothing. Because Exit Sub sits inside the Try, Finally
                ' still runs and reports the load as complete.
                If resValue(0) = "" Then
                    Select Case m_RankingType
                        Case enumRankingType.DerivativeVolume, enumRankingType.DerivativeValue, enumRankingType.DerivativeGainer, enumRankingType.DerivativeLoser
                            oList.ListDerivative.Clear()
                        Case enumRankingType.MainboardVolume, enumRankingType.MainboardValue, enumRankingType.MainboardGainer, enumRankingType.MainboardLoser
                            oList.ListMainboard.Clear()
                        Case enumRankingType.ForeignVolume, enumRankingType.ForeignValue, enumRankingType.ForeignGainer, enumRankingType.ForeignLoser
                            oList.ListForeign.Clear()
                        Case enumRankingType.MAIVolume, enumRankingType.MAIValue, enumRankingType.MAIGainer, enumRankingType.MAILoser
                            oList.ListMAI.Clear()
                        Case enumRankingType.DRVolume, enumRankingType.DRValue, enumRankingType.DRGainer, enumRankingType.DRLoser
                            oList.ListDR.Clear()
                        Case enumRankingType.ETFVolume, enumRankingType.ETFValue, enumRankingType.ETFGainer, enumRankingType.ETFLoser
                            oList.ListETF.Clear()
                    End Select
                    ClearGrid()
                    PictureBox1.Refresh()
                    Exit Sub
                End If
                ' One entry per record. A trailing '|' produces a final empty entry.
                ResultValue = resValue(0).Split("|")
                ' strForeign is replaced only when a non-empty second section is present.
                ' Otherwise it keeps the value from an earlier reply.
                If resValue.Length >= 2 Then
                    If resValue(1) <> "" Then
                        strForeign = resValue(1).Split(";")
                    End If
                End If
                ' The Mainboard/Swing branch renders and exits on its own. The Impact, Tfex and PO
                ' branches share the UpdateGlobalValue call and redraw tail after this Select.
                Select Case RankingGroup
                    Case enumRankingGroup.GroupMainboard, enumRankingGroup.GroupSwing 'Set, mai
                        Select Case m_RankingType
                            Case enumRankingType.ForeignVolume, enumRankingType.ForeignValue, enumRankingType.ForeignGainer, enumRankingType.ForeignLoser
                                ' Clearing both the list and the grid first makes the list hold
                                ' only this reply's rows.
                                oList.ListForeign.Clear()
                                ClearGrid()
                                ' This loop does not skip blank records. An empty entry splits
                                ' into one field, so reading field 2 throws. The outer Catch logs
                                ' the exception, the rows added so far stay in the list, and the
                                ' remaining records are not read.
                                For intI = 0 To UBound(ResultValue)
                                    oForeign = New clsMainboard
                                    resValue1 = ResultValue(intI).Split(";")
                                    ' Volume and Value rankings keep every record. Gainer and
                                    ' Loser skip records whose change field is "-", so CDbl never
                                    ' sees a dash in the filter below.
                                    If m_RankingType = enumRankingType.ForeignValue OrElse m_RankingType = enumRankingType.ForeignVolume OrElse ((m_RankingType = enumRankingType.ForeignGainer OrElse m_RankingType = enumRankingType.ForeignLoser) AndAlso resValue1(2) <> "-") Then
                                        With oForeign
                                            ' Field layout for this family and the others in this
                                            ' group: 0 Symbol, passed through
                                            ' oEncryptDecrypt.Decode. 1 Last. 2 Chg and 3
                                            ' PercentChg, copied as raw text. 4–8 PercentMkt,
                                            ' Open, High, Low and Prev. 9–13 Volume, Value,
                                            ' Ceiling, Floor and BoardLot. A record needs 14
                                            ' fields.
                                            .Symbol = oEncryptDecrypt.Decode(resValue1(0))
                                            .Last = ChkVal(resValue1(1))
                                            .Chg = resValue1(2)
                                            .PercentChg = resValue1(3)
                                            .PercentMkt = ChkVal(resValue1(4))
                                            .Open = ChkVal(resValue1(5))
                                            .High = ChkVal(resValue1(6))
                                            .Low = ChkVal(resValue1(7))
                                            .Prev = ChkVal(resValue1(8))
                                            ' With no previous price, the price from GetIPO is
                                            ' used and the change is recomputed. For example, Last
                                            ' 12.5 with an IPO price of 10 gives Chg 2.5 and
                                            ' PercentChg 2.5 * 100 / 10 = 25. If GetIPO returns 0
                                            ' or less, the reply's own Chg and PercentChg stay.
                                            If .Prev = 0 Then
                                                .Prev = GetIPO(.Symbol)
                                                If .Prev > 0 Then
                                                    .Chg = .Last - .Prev
                                                    .PercentChg = (CDbl(.Chg) * 100) / .Prev
                                                    chkIPO = True
                                                End If
                                            End If
                                            .Volume = ChkVal(resValue1(9))
                                            .Value = ChkVal(resValue1(10))
                                            .Ceiling = ChkVal(resValue1(11))
                                            ' A zero ceiling becomes 999999 and a zero floor
                                            ' becomes -1. Code that reads Ceiling and Floor
                                            ' therefore never sees a zero limit.
                                            If .Ceiling = 0 Then .Ceiling = 999999
                                            .Floor = ChkVal(resValue1(12))
                                            If .Floor = 0 Then .Floor = -1
                                            .BoardLot = ChkVal(resValue1(13))
                                        End With
                                        ' Gainer and Loser keep a row only when Prev is positive
                                        ' and Last differs from Chg. Last equal to Chg means the
                                        ' change is the whole price: Last 5 with Chg "5" is
                                        ' dropped, while Last 5 with Chg "0.5" is kept.
                                        If m_RankingType = enumRankingType.ForeignGainer OrElse m_RankingType = enumRankingType.ForeignLoser Then
                                            If oForeign.Prev > 0 AndAlso oForeign.Last <> CDbl(oForeign.Chg) Then
                                                oList.ListForeign.Add(oForeign)
                                            End If
                                        Else
                                            oList.ListForeign.Add(oForeign)
                                        End If
                                        ' Only the reference held by the list remains after Add.
                                        ' The field is reset so that the next record starts with a
                                        ' new object.
                                        oForeign = Nothing
                                    End If
                                Next
                                ' Sort only when a GetIPO value changed some row's Chg or
                                ' PercentChg.
                                If chkIPO Then
                                    oList.ListForeign.Sort(AddressOf SortListMainboard)
                                End If
                            ' Unlike Foreign, blank records are skipped here by Trim. Records with
                            ' a "-" change are parsed, and only the Gainer/Loser filter rejects
                            ' them, so Volume and Value rankings keep them. Field layout and the
                            ' GetIPO fallback match the Foreign branch.
                            Case enumRankingType.DerivativeVolume, enumRankingType.DerivativeValue, enumRankingType.DerivativeGainer, enumRankingType.DerivativeLoser
                                oList.ListDerivative.Clear()
                                ClearGrid()
                                For intI = 0 To UBound(ResultValue)
                                    If ResultValue(intI).Trim() <> "" Then
                                        resValue1 = ResultValue(intI).Split(";")
                                        oDerivative = New clsMainboard
                                        With oDerivative
                                            .Symbol = oEncryptDecrypt.Decode(resValue1(0))
                                            .Last = ChkVal(resValue1(1))
                                            .Chg = resValue1(2)
                                            .PercentChg = resValue1(3)
                                            .PercentMkt = ChkVal(resValue1(4))
                                            .Open = ChkVal(resValue1(5))
                                            .High = ChkVal(resValue1(6))
                                            .Low = ChkVal(resValue1(7))
                                            .Prev = ChkVal(resValue1(8))
                                            If .Prev = 0 Then
                                                .Prev = GetIPO(.Symbol)
                                                If .Prev > 0 Then
                                                    .Chg = .Last - .Prev
                                                    .PercentChg = (CDbl(.Chg) * 100) / .Prev
                                                    chkIPO = True
                                                End If
                                            End If
                                            .Volume = ChkVal(resValue1(9))
                                            .Value = ChkVal(resValue1(10))
                                            .Ceiling = ChkVal(resValue1(11))
                                            If .Ceiling = 0 Then .Ceiling = 999999
                                            .Floor = ChkVal(resValue1(12))
                                            If .Floor = 0 Then .Floor = -1
                                            .BoardLot = ChkVal(resValue1(13))
                                            If m_RankingType = enumRankingType.DerivativeGainer OrElse m_RankingType = enumRankingType.DerivativeLoser Then
                                                ' AndAlso tests Chg against "-" before CDbl, so the
                                                ' conversion never receives a dash.
                                                If .Prev > 0 AndAlso .Chg <> "-" AndAlso .Last <> CDbl(.Chg) Then
                                                    oList.ListDerivative.Add(oDerivative)
                                                End If
                                            Else
                                                oList.ListDerivative.Add(oDerivative)
                                            End If
                                        End With
                                    End If
                                    ' Runs for blank records too, where the field is already
                                    ' Nothing from the previous pass.
                                    oDerivative = Nothing
                                Next
                                If chkIPO Then
                                    oList.ListDerivative.Sort(AddressOf SortListMainboard)
                                End If
                            ' Depositary-receipt family. It follows the same rules as the
                            ' Derivative branch: blank records are skipped, and a "-" change is
                            ' rejected only for Gainer and Loser.
                            Case enumRankingType.DRVolume, enumRankingType.DRValue, enumRankingType.DRGainer, enumRankingType.DRLoser
                                oList.ListDR.Clear()
                                ClearGrid()
                                For intI = 0 To UBound(ResultValue)
                                    If ResultValue(intI).Trim() <> "" Then
                                        resValue1 = ResultValue(intI).Split(";")
                                        oDR = New clsMainboard
                                        With oDR
                                            .Symbol = oEncryptDecrypt.Decode(resValue1(0))
                                            .Last = ChkVal(resValue1(1))
                                            .Chg = resValue1(2)
                                            .PercentChg = resValue1(3)
                                            .PercentMkt = ChkVal(resValue1(4))
                                            .Open = ChkVal(resValue1(5))
                                            .High = ChkVal(resValue1(6))
                                            .Low = ChkVal(resValue1(7))
                                            .Prev = ChkVal(resValue1(8))
                                            If .Prev = 0 Then
                                                .Prev = GetIPO(.Symbol)
                                                If .Prev > 0 Then
                                                    .Chg = .Last - .Prev
                                                    .PercentChg = (CDbl(.Chg) * 100) / .Prev
                                                    chkIPO = True
                                                End If
                                            End If
                                            .Volume = ChkVal(resValue1(9))
                                            .Value = ChkVal(resValue1(10))
                                            .Ceiling = ChkVal(resValue1(11))
                                            If .Ceiling = 0 Then .Ceiling = 999999
                                            .Floor = ChkVal(resValue1(12))
                                            If .Floor = 0 Then .Floor = -1
                                            .BoardLot = ChkVal(resValue1(13))
                                            If m_RankingType = enumRankingType.DRGainer OrElse m_RankingType = enumRankingType.DRLoser Then
                                                If .Prev > 0 AndAlso .Chg <> "-" AndAlso .Last <> CDbl(.Chg) Then
                                                    oList.ListDR.Add(oDR)
                                                End If
                                            Else
                                                oList.ListDR.Add(oDR)
                                            End If
                                        End With
                                    End If
                                    oDR = Nothing
                                Next
                                If chkIPO Then
                                    oList.ListDR.Sort(AddressOf SortListMainboard)
                                End If
                            ' ETF family. It follows the same rules as the Derivative branch, with
                            ' rows going to ListETF.
                            Case enumRankingType.ETFVolume, enumRankingType.ETFValue, enumRankingType.ETFGainer, enumRankingType.ETFLoser
                                oList.ListETF.Clear()
                                ClearGrid()
                                For intI = 0 To UBound(ResultValue)
                                    If ResultValue(intI).Trim() <> "" Then
                                        resValue1 = ResultValue(intI).Split(";")
                                        oETF = New clsMainboard
                                        With oETF
                                            .Symbol = oEncryptDecrypt.Decode(resValue1(0))
                                            .Last = ChkVal(resValue1(1))
                                            .Chg = resValue1(2)
                                            .PercentChg = resValue1(3)
                                            .PercentMkt = ChkVal(resValue1(4))
                                            .Open = ChkVal(resValue1(5))
                                            .High = ChkVal(resValue1(6))
                                            .Low = ChkVal(resValue1(7))
                                            .Prev = ChkVal(resValue1(8))
                                            If .Prev = 0 Then
                                                .Prev = GetIPO(.Symbol)
                                                If .Prev > 0 Then
                                                    .Chg = .Last - .Prev
                                                    .PercentChg = (CDbl(.Chg) * 100) / .Prev
                                                    chkIPO = True
                                                End If
                                            End If
                                            .Volume = ChkVal(resValue1(9))
                                            .Value = ChkVal(resValue1(10))
                                            .Ceiling = ChkVal(resValue1(11))
                                            If .Ceiling = 0 Then .Ceiling = 999999
                                            .Floor = ChkVal(resValue1(12))
                                            If .Floor = 0 Then .Floor = -1
                                            .BoardLot = ChkVal(resValue1(13))
                                            If m_RankingType = enumRankingType.ETFGainer OrElse m_RankingType = enumRankingType.ETFLoser Then
                                                If .Prev > 0 AndAlso .Chg <> "-" AndAlso .Last <> CDbl(.Chg) Then
                                                    oList.ListETF.Add(oETF)
                                                End If
                                            Else
                                                oList.ListETF.Add(oETF)
                                            End If
                                        End With
                                    End If
                                    oETF = Nothing
                                Next
                                If chkIPO Then
                                    oList.ListETF.Sort(AddressOf SortListMainboard)
                                End If
                            ' MAI family. It follows the same rules as the Foreign branch: no
                            ' blank-record skip, and a "-" change is skipped only for Gainer and
                            ' Loser.
                            Case enumRankingType.MAIVolume, enumRankingType.MAIValue, enumRankingType.MAIGainer, enumRankingType.MAILoser
                                oList.ListMAI.Clear()
                                ClearGrid()
                                For intI = 0 To UBound(ResultValue)
                                    oMAI = New clsMainboard
                                    resValue1 = ResultValue(intI).Split(";")
                                    If m_RankingType = enumRankingType.MAIValue OrElse m_RankingType = enumRankingType.MAIVolume OrElse ((m_RankingType = enumRankingType.MAIGainer OrElse m_RankingType = enumRankingType.MAILoser) AndAlso resValue1(2) <> "-") Then
                                        With oMAI
                                            .Symbol = oEncryptDecrypt.Decode(resValue1(0))
                                            .Last = ChkVal(resValue1(1))
                                            .Chg = resValue1(2)
                                            .PercentChg = resValue1(3)
                                            .PercentMkt = ChkVal(resValue1(4))
                                            .Open = ChkVal(resValue1(5))
                                            .High = ChkVal(resValue1(6))
                                            .Low = ChkVal(resValue1(7))
                                            .Prev = ChkVal(resValue1(8))
                                            If .Prev = 0 Then
                                                .Prev = GetIPO(.Symbol)
                                                If .Prev > 0 Then
                                                    .Chg = .Last - .Prev
                                                    .PercentChg = (CDbl(.Chg) * 100) / .Prev
                                                    chkIPO = True
                                                End If
                                            End If
                                            .Volume = ChkVal(resValue1(9))
                                            .Value = ChkVal(resValue1(10))
                                            .Ceiling = ChkVal(resValue1(11))
                                            If .Ceiling = 0 Then .Ceiling = 999999
                                            .Floor = ChkVal(resValue1(12))
                                            If .Floor = 0 Then .Floor = -1
                                            .BoardLot = ChkVal(resValue1(13))
                                        End With
                                        If m_RankingType = enumRankingType.MAIGainer OrElse m_RankingType = enumRankingType.MAILoser Then
                                            If oMAI.Prev > 0 AndAlso oMAI.Last <> CDbl(oMAI.Chg) Then
                                                oList.ListMAI.Add(oMAI)
                                            End If
                                        Else
                                            oList.ListMAI.Add(oMAI)
                                        End If
                                        oMAI = Nothing
                                    End If
                                Next
                                If chkIPO Then
                                    oList.ListMAI.Sort(AddressOf SortListMainboard)
                                End If
                            ' Every remaining type in this group ends up here. Unlike Foreign and
                            ' MAI, records with a "-" change are skipped for all types, including
                            ' Volume and Value.
                            Case Else ' mainboard
                                oList.ListMainboard.Clear()
                                ClearGrid()
                                For intI = 0 To UBound(ResultValue)
                                    oMainboard = New clsMainboard
                                    resValue1 = ResultValue(intI).Split(";")
                                    If resValue1(2) <> "-" Then
                                        With oMainboard
                                            .Symbol = oEncryptDecrypt.Decode(resValue1(0))
                                            .Last = ChkVal(resValue1(1))
                                            .Chg = resValue1(2)
                                            .PercentChg = resValue1(3)
                                            .PercentMkt = ChkVal(resValue1(4))
                                            .Open = ChkVal(resValue1(5))
                                            .High = ChkVal(resValue1(6))
                                            .Low = ChkVal(resValue1(7))
                                            .Prev = ChkVal(resValue1(8))
                                            If .Prev = 0 Then
                                                .Prev = GetIPO(.Symbol)
                                                If .Prev > 0 Then
                                                    .Chg = .Last - .Prev
                                                    .PercentChg = (CDbl(.Chg) * 100) / .Prev
                                                    chkIPO = True
                                                End If
                                            End If
                                            .Volume = ChkVal(resValue1(9))
                                            .Value = ChkVal(resValue1(10))
                                            .Ceiling = ChkVal(resValue1(11))
                                            If .Ceiling = 0 Then .Ceiling = 999999
                                            .Floor = ChkVal(resValue1(12))
                                            If .Floor = 0 Then .Floor = -1
                                            .BoardLot = ChkVal(resValue1(13))
                                        End With
                                        ' Same Gainer/Loser rule as the other families: a positive
                                        ' Prev, and a Last that differs from Chg.
                                        If m_RankingType = enumRankingType.MainboardGainer OrElse m_RankingType = enumRankingType.MainboardLoser Then
                                            If oMainboard.Prev > 0 AndAlso oMainboard.Last <> CDbl(oMainboard.Chg) Then
                                                oList.ListMainboard.Add(oMainboard)
                                            End If
                                        Else
                                            oList.ListMainboard.Add(oMainboard)
                                        End If
                                        oMainboard = Nothing
                                    End If
                                Next
                                If chkIPO Then
                                    oList.ListMainboard.Sort(AddressOf SortListMainboard)
                                End If
                        End Select
                        ' The redraw runs in the same order as the common tail below. Here
                        ' UpdateGlobalValue comes after the repaint, whereas the other groups
                        ' update it before.
                        SetFormatString()
                        SetPrevColor()
                        SetValueColor()
                        SetVolumeColor()
                        InsertGrid()
                        InsertFontColor()
                        RefreshVolume()
                        PictureBox1.Refresh()
                        UpdateGlobalValue()
                        ' This leaves before the common tail so the redraw does not run twice.
                        ' Finally still runs.
                        Exit Sub
                    ' The grid is not cleared here before filling. The layout differs from the
                    ' mainboard group: 1 Impact, converted with CDbl. 2 Last. 3 Chg. 4 Prev. 5–7
                    ' Open, High and Low. 8 PercentMkt. 9–13 Volume, Value, Ceiling, Floor and
                    ' BoardLot. There is no "-" filter, and every record is added. A non-numeric
                    ' Impact field throws, and the outer Catch logs it.
                    Case enumRankingGroup.GroupImpact 'impact
                        oList.ListImpact.Clear()
                        For intI = 0 To UBound(ResultValue)
                            oImpact = New clsImpact
                            resValue1 = ResultValue(intI).Split(";")
                            With oImpact
                                .Symbol = oEncryptDecrypt.Decode(resValue1(0))
                                .Impact = CDbl(resValue1(1))
                                .Last = ChkVal(resValue1(2))
                                .Chg = resValue1(3)
                                .Prev = ChkVal(resValue1(4))
                                ' The fallback only recomputes Chg. PChg is derived below from the
                                ' replaced Prev, so Last 12 with an IPO price of 10 gives Chg 2
                                ' and PChg 20.
                                If CDbl(.Prev) = 0 Then
                                    .Prev = GetIPO(.Symbol)
                                    If CDbl(.Prev) > 0 Then
                                        .Chg = CDbl(.Last) - CDbl(.Prev)
                                    End If
                                End If
                                .Open = ChkVal(resValue1(5))
                                .High = ChkVal(resValue1(6))
                                .Low = ChkVal(resValue1(7))
                                .PercentMkt = ChkVal(resValue1(8))
                                .Volume = ChkVal(resValue1(9))
                                .Value = ChkVal(resValue1(10))
                                .Ceiling = ChkVal(resValue1(11))
                                If .Ceiling = 0 Then .Ceiling = 999999
                                .Floor = ChkVal(resValue1(12))
                                If .Floor = 0 Then .Floor = -1
                                .BoardLot = ChkVal(resValue1(13))
                                ' PChg is set only when Chg and Prev are both numeric and Prev is
                                ' non-zero; otherwise it keeps whatever the new object holds.
                                ' Errors are swallowed so that one bad row does not stop the loop.
                                Try
                                    If .Chg <> "" AndAlso .Prev <> "" AndAlso IsNumeric(.Chg) AndAlso IsNumeric(.Prev) Then
                                        If CDbl(.Prev) <> 0 Then
                                            .PChg = CDbl(.Chg) * 100 / CDbl(.Prev)
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try
                            End With
                            oList.ListImpact.Add(oImpact)
                            oImpact = Nothing
                        Next
                    ' Three Tfex families, each with its own list. Symbols are stored as received,
                    ' without Decode. A record needs 13 fields: 0 Symbol, 1 Last, 2 Chg, 3
                    ' PercentChg, 4–6 Open, High and Low, 7 Prev, 8 Volume, 9 Value, 10 OpenInt,
                    ' 11 Ceiling and 12 Floor. There is no GetIPO fallback, no limit sentinels, no
                    ' BoardLot and no sort. Other types leave every list unchanged.
                    Case enumRankingGroup.GroupTfex 'tfex
                        Select Case m_RankingType
                            Case enumRankingType.TfexGainer, enumRankingType.TfexLoser, enumRankingType.TfexVolume, enumRankingType.TfexValue, enumRankingType.TfexOpenInt
                                oList.ListTfex.Clear()
                                For intI = 0 To UBound(ResultValue)
                                    resValue1 = ResultValue(intI).Split(";")
                                    ' The change is trimmed before the "-" test, so padded dashes
                                    ' are also skipped. This applies to every Tfex type, not only
                                    ' Gainer and Loser.
                                    If resValue1(2).Trim() <> "-" Then
                                        oTfex = New clsTfex
                                        With oTfex
                                            ' The display format is chosen from the last price
                                            ' before the row's values are stored.
                                            .StringFormat = InitialFormatInterestRate(ChkVal(resValue1(1)))
                                            .Symbol = resValue1(0)
                                            .Last = ChkVal(resValue1(1))
                                            .Chg = resValue1(2)
                                            .PercentChg = resValue1(3)
                                            .Open = ChkVal(resValue1(4))
                                            .High = ChkVal(resValue1(5))
                                            .Low = ChkVal(resValue1(6))
                                            .Prev = ChkVal(resValue1(7))
                                            .Volume = ChkVal(resValue1(8))
                                            .Value = ChkVal(resValue1(9))
                                            ' Open interest is kept as raw text, without ChkVal.
                                            .OpenInt = resValue1(10)
                                            .Ceiling = ChkVal(resValue1(11))
                                            .Floor = ChkVal(resValue1(12))
                                        End With
                                        ' Same Gainer/Loser rule as the stock groups: a positive
                                        ' Prev, and a Last that differs from Chg.
                                        If m_RankingType = enumRankingType.TfexGainer OrElse m_RankingType = enumRankingType.TfexLoser Then
                                            If oTfex.Prev > 0 AndAlso oTfex.Last <> CDbl(oTfex.Chg) Then
                                                oList.ListTfex.Add(oTfex)
                                            End If
                                        Else
                                            oList.ListTfex.Add(oTfex)
                                        End If
                                        oTfex = Nothing
                                    End If
                                Next
                            ' Option family. It uses the same field layout and filters as the
                            ' branch above, with rows going to ListTfexOption.
                            Case enumRankingType.TfexGainer_Option, enumRankingType.TfexLoser_Option, enumRankingType.TfexVolume_Option, enumRankingType.TfexValue_Option, enumRankingType.TfexOpenInt_Option
                                oList.ListTfexOption.Clear()
                                For intI = 0 To UBound(ResultValue)
                                    resValue1 = ResultValue(intI).Split(";")
                                    If resValue1(2).Trim() <> "-" Then
                                        oTfex = New clsTfex
                                        With oTfex
                                            .StringFormat = InitialFormatInterestRate(ChkVal(resValue1(1)))
                                            .Symbol = resValue1(0)
                                            .Last = ChkVal(resValue1(1))
                                            .Chg = resValue1(2)
                                            .PercentChg = resValue1(3)
                                            .Open = ChkVal(resValue1(4))
                                            .High = ChkVal(resValue1(5))
                                            .Low = ChkVal(resValue1(6))
                                            .Prev = ChkVal(resValue1(7))
                                            .Volume = ChkVal(resValue1(8))
                                            .Value = ChkVal(resValue1(9))
                                            .OpenInt = resValue1(10)
                                            .Ceiling = ChkVal(resValue1(11))
                                            .Floor = ChkVal(resValue1(12))
                                        End With
                                        If m_RankingType = enumRankingType.TfexGainer_Option OrElse m_RankingType = enumRankingType.TfexLoser_Option Then
                                            If oTfex.Prev > 0 AndAlso oTfex.Last <> CDbl(oTfex.Chg) Then
                                                oList.ListTfexOption.Add(oTfex)
                                            End If
                                        Else
                                            oList.ListTfexOption.Add(oTfex)
                                        End If
                                        oTfex = Nothing
                                    End If
                                Next
                            ' Single-stock family. It uses the same field layout and filters, with
                            ' rows going to ListTfexSingleStk.
                            Case enumRankingType.TfexGainer_SingleStk, enumRankingType.TfexLoser_SingleStk, enumRankingType.TfexVolume_SingleStk, enumRankingType.TfexValue_SingleStk, enumRankingType.TfexOpenInt_SingleStk
                                oList.ListTfexSingleStk.Clear()
                                For intI = 0 To UBound(ResultValue)
                                    resValue1 = ResultValue(intI).Split(";")
                                    If resValue1(2).Trim() <> "-" Then
                                        oTfex = New clsTfex
                                        With oTfex
                                            .StringFormat = InitialFormatInterestRate(ChkVal(resValue1(1)))
                                            .Symbol = resValue1(0)
                                            .Last = ChkVal(resValue1(1))
                                            .Chg = resValue1(2)
                                            .PercentChg = resValue1(3)
                                            .Open = ChkVal(resValue1(4))
                                            .High = ChkVal(resValue1(5))
                                            .Low = ChkVal(resValue1(6))
                                            .Prev = ChkVal(resValue1(7))
                                            .Volume = ChkVal(resValue1(8))
                                            .Value = ChkVal(resValue1(9))
                                            .OpenInt = resValue1(10)
                                            .Ceiling = ChkVal(resValue1(11))
                                            .Floor = ChkVal(resValue1(12))
                                        End With
                                        If m_RankingType = enumRankingType.TfexGainer_SingleStk OrElse m_RankingType = enumRankingType.TfexLoser_SingleStk Then
                                            If oTfex.Prev > 0 AndAlso oTfex.Last <> CDbl(oTfex.Chg) Then
                                                oList.ListTfexSingleStk.Add(oTfex)
                                            End If
                                        Else
                                            oList.ListTfexSingleStk.Add(oTfex)
                                        End If
                                        oTfex = Nothing
                                    End If
                                Next
                        End Select
                    ' Only the Gainer and Loser types parse rows; any other type leaves ListPO
                    ' empty after the Clear. Layout: 1 PoPrice, converted with CDbl. 2 Chg. 3
                    ' PercentChg. 4 High. 5 Low. 6 Time, also stored as MaxTimePO. 7 Prev. 8
                    ' Secnum. 9 POVol and 10 BoardLot are both optional. A record needs at least 9
                    ' fields.
                    Case enumRankingGroup.GroupPO 'project open
                        oList.ListPO.Clear()
                        For intI = 0 To UBound(ResultValue)
                            oPO = New clsPO
                            resValue1 = ResultValue(intI).Split(";")
                            If m_RankingType = enumRankingType.ProjectOpenGainer OrElse m_RankingType = enumRankingType.ProjectOpenLoser Then
                                If resValue1(2) <> "-" Then
                                    With oPO
                                        .Symbol = oEncryptDecrypt.Decode(resValue1(0))
                                        .PoPrice = CDbl(resValue1(1))
                                        .Chg = resValue1(2)
                                        .PercentChg = resValue1(3)
                                        .High = ChkVal(resValue1(4))
                                        .Low = ChkVal(resValue1(5))
                                        .Time = resValue1(6)
                                        .Prev = ChkVal(resValue1(7))
                                        .Secnum = ChkVal(resValue1(8))
                                        .MaxTimePO = resValue1(6)
                                        ' Length above 9 means field 9 exists. A 10-field record
                                        ' therefore gets a POVol, but BoardLot falls back to 1.
                                        If resValue1.Length > 9 Then
                                            .POVol = ChkVal(resValue1(9))
                                        Else
                                            .POVol = 0
                                        End If
                                        If resValue1.Length > 10 Then
                                            .BoardLot = ChkVal(resValue1(10))
                                        Else
                                            .BoardLot = 1
                                        End If
                                        oList.ListPO.Add(oPO)
                                        ' The With block keeps its own reference, so resetting oPO
                                        ' here does not affect the End With.
                                        oPO = Nothing
                                    End With
                                End If
                            End If
                        Next
                        ' Both calls run after ListPO is fully rebuilt, so they see only this
                        ' reply's rows.
                        SetActivePOTime()
                        SetDisplayPOPC()
                    ' Other groups exit without parsing or redrawing. Finally still reports
                    ' completion but sets none of the group load flags.
                    Case Else
                        Exit Sub
                End Select
                ' For the Impact, Tfex and PO groups, UpdateGlobalValue runs before the redraw.
                UpdateGlobalValue()
            End If

            ' Common redraw tail, in the same order as the Mainboard branch. It is also reached by
            ' the empty-Result path, where it redraws the just-cleared grid.
            SetFormatString()
            SetPrevColor()
            SetValueColor()
            SetVolumeColor()
            InsertGrid()
            InsertFontColor()
            RefreshVolume()
            PictureBox1.Refresh()

        Catch ex As Exception
            ' Any exception thrown while parsing ends here, leaving the target list with only the
            ' rows added before the fault. IsError is False in these cases, so Finally still
            ' reports the load as complete.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        Finally
            ' Finally runs after every path, including each Exit Sub above. Its steps are skipped
            ' only while a retry is pending.
            If IsError = False Then
                FlagGetWSComplete = True
                FlagGetWS = True
                ' The Tfex group reports "TFEX", and every other group, Impact and PO included,
                ' reports "SET".
                If RankingGroup = enumRankingGroup.GroupTfex Then
                    RaiseEvent LoadComplete("", "TFEX")
                Else
                    RaiseEvent LoadComplete("", "SET")
                End If
                RaiseEvent DisableLoading()
                ' Sets the load flag of the family just handled, using the same family grouping as
                ' the Select blocks above. For the mainboard group, any type outside the five
                ' named families sets bIsGetWsMainboard. For PO, only Gainer and Loser set
                ' bIsGetWsPo.
                Select Case RankingGroup
                    Case enumRankingGroup.GroupMainboard, enumRankingGroup.GroupSwing 'Set, mai
                        Select Case m_RankingType
                            Case enumRankingType.DerivativeVolume, enumRankingType.DerivativeValue, enumRankingType.DerivativeGainer, enumRankingType.DerivativeLoser
                                oList.bIsGetWsDerivative = True
                            Case enumRankingType.DRVolume, enumRankingType.DRValue, enumRankingType.DRGainer, enumRankingType.DRLoser
                                oList.bIsGetWsDR = True
                            Case enumRankingType.ETFVolume, enumRankingType.ETFValue, enumRankingType.ETFGainer, enumRankingType.ETFLoser
                                oList.bIsGetWsETF = True
                            Case enumRankingType.ForeignVolume, enumRankingType.ForeignValue, enumRankingType.ForeignGainer, enumRankingType.ForeignLoser
                                oList.bIsGetWsForeign = True
                            Case enumRankingType.MAIVolume, enumRankingType.MAIValue, enumRankingType.MAIGainer, enumRankingType.MAILoser
                                oList.bIsGetWsMai = True
                            Case Else 'mainboard
                                oList.bIsGetWsMainboard = True
                        End Select
                    Case enumRankingGroup.GroupImpact ' impact
                        oList.bIsGetWsImpact = True
                    Case enumRankingGroup.GroupTfex ' tfex
                        Select Case m_RankingType
                            Case enumRankingType.TfexGainer, enumRankingType.TfexLoser, enumRankingType.TfexVolume, enumRankingType.TfexValue, enumRankingType.TfexOpenInt
                                oList.bIsGetWsTfex = True
                            Case enumRankingType.TfexGainer_Option, enumRankingType.TfexLoser_Option, enumRankingType.TfexVolume_Option, enumRankingType.TfexValue_Option, enumRankingType.TfexOpenInt_Option
                                oList.bIsGetWsTfexOption = True
                            Case enumRankingType.TfexGainer_SingleStk, enumRankingType.TfexLoser_SingleStk, enumRankingType.TfexVolume_SingleStk, enumRankingType.TfexValue_SingleStk, enumRankingType.TfexOpenInt_SingleStk
                                oList.bIsGetWsSingleStk = True
                        End Select
                    Case enumRankingGroup.GroupPO ' project open
                        Select Case m_RankingType
                            Case enumRankingType.ProjectOpenGainer, enumRankingType.ProjectOpenLoser
                                oList.bIsGetWsPo = True
                        End Select
                End Select
            End If


        End Try
    End Sub
#End Region

End Class
