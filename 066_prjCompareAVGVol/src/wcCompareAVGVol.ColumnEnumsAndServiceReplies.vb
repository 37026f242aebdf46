Imports System.Reflection

''' <summary>
''' Grid columns (the same numbers as idx) under the names that the vertical grid's mouse
''' handlers use.
''' </summary>
Public Enum enumCompareAvgCol
    Last = idx.Last
    PChg = idx.Chg_PChg
End Enum

''' <summary>
''' Grid columns (the same numbers as idx) under the names that the horizontal grids' mouse
''' handlers use.
''' </summary>
Public Enum enumCompareAvgHorCol
    SerialNo = idx.No
    StockSymbol = idx.Symbol
    Last = idx.Last
    PChg = idx.Chg_PChg
End Enum

Partial Public Class wcCompareAVGVol
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Column 7 starts as %Chg on every grid, the header that ClearGrid writes.
    ''' </summary>
    Private Sub SetChgPChgStyleToDefault()
        eChgPChgVerticalStyle = enumChgPChgStyle.PChg
        eChgPChgHorizontalLeftStyle = enumChgPChgStyle.PChg
        eChgPChgHorizontalRightStyle = enumChgPChgStyle.PChg
        SetChgPChgStyle()
    End Sub

    Private Sub tsbtnGo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbtnGo.Click
        RaiseEvent Activated()
        GetWebService()
    End Sub

    ''' <summary>
    ''' Prev goes one trading day back (a higher index of arrCompareAvgDay), Next one day forward;
    ''' page 0 is today. The filter menu shows on page 0 only.
    ''' </summary>
    Private Sub tsbtnPrevNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbtnPrev.Click, tsbtnNext.Click
        Try
            RaiseEvent Activated()
            If Not FlagGetWs Then Exit Sub
            If sender Is tsbtnPrev AndAlso bytPage < arrCompareAvgDay.Length - 1 Then
                bytPage += 1
            ElseIf sender Is tsbtnNext AndAlso bytPage > 0 Then
                bytPage -= 1
            Else
                Exit Sub
            End If
            DisableAdvanceMode()
            CheckButton()
            GetWebService()
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    Private Sub tstxt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tstxtAvgVal5.Click, tstxtPBuyVol.Click, tstxtPCMPR.Click, tstxtPChg.Click, tstxtPSellVol.Click
        RaiseEvent Activated()
        SetTextBoxFocus(CType(sender, ToolStripTextBox))
    End Sub

    ''' <summary>
    ''' Reply of Cmd 083: records separated by "|", each "encodedSymbol;Prev;AvgVol5;AvgVal5;
    ''' TradeVol;PCMPR;Last;Chg;PChg;PBuyVol;PSellVol;AccVol;Ceiling;Floor;BoardLot;IPO", volumes
    ''' in board lots and AvgVal5 in thousand baht, ranked by PCMPR. A failed call shows an empty
    ''' list.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Dim strResult As String
        Try
            Try
                strResult = e.Result
            Catch ex As Exception
                strResult = ""
            End Try
            oListOfSymbol.Symbols.Clear()
            oListOfSymbol.dictSymbols.Clear()
            For Each strRecord As String In Split(strResult, "|")
                Dim arr() As String = Split(strRecord, ";")
                If arr(0) = "" Then Continue For
                Dim oSymbol As New clsSymbol
                With oSymbol
                    .Symbol = oEncryptDecrypt.Decode(arr(0)).Trim
                    .Prev = ChkVal(arr(1))
                    .AvgVol5 = ChkVal(arr(2))
                    .AvgVal5 = ChkVal(arr(3))
                    .TradeVol = ChkVal(arr(4))
                    .PCMPR = ChkVal(arr(5))
                    .Last = ChkVal(arr(6))
                    .Chg = ChkVal(arr(7))
                    .PChg = ChkVal(arr(8))
                    .PBuyVol = ChkVal(arr(9))
                    .PSellVol = ChkVal(arr(10))
                    .AccVol = ChkVal(arr(11))
                    .Ceiling = ChkVal(arr(12))
                    .Floor = ChkVal(arr(13))
                    .BoardLot = ChkVal(arr(14))
                    .IPO = ChkVal(arr(15))
                End With
                If Not oListOfSymbol.dictSymbols.ContainsKey(oSymbol.Symbol) Then
                    oListOfSymbol.Symbols.Add(oSymbol)
                    oListOfSymbol.dictSymbols.Add(oSymbol.Symbol, oSymbol)
                End If
            Next
            AddDatatoGrid()
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString, ex, "")
        Finally
            FlagGetWs = True
            pnlTopMenu.Enabled = True
            CheckButton()
            PictureBox1.Refresh()
            RaiseEvent LoadComplete("", "SET")
            RaiseEvent DisableLoading()
        End Try
    End Sub

    ''' <summary>
    ''' Reply of Cmd 028: the trading days newest first, separated by "|", today first. Page n
    ''' asks for day n.
    ''' </summary>
    Private Sub wsDay_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles wsDay.ReturnValueCompleted
        Try
            Dim arrDays() As String = Split(e.Result, "|")
            For i As Integer = 0 To Math.Min(arrDays.Length, arrCompareAvgDay.Length) - 1
                arrCompareAvgDay(i) = arrDays(i).Trim
            Next
            CheckButton()
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString, ex, "")
        Finally
            FlagGetDay = True
        End Try
    End Sub

    Private Sub oGrid_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridVertical.MouseOver, oGridHorizonLeft.MouseOver, oGridHorizonRight.MouseOver
        If Row <= 1 Then
            RaiseEvent MouseOverColumn(If(oGridVertical, oGridHorizonLeft).TextMatrix(1, Col).Trim)
        Else
            RaiseEvent MouseOverColumn("")
        End If
    End Sub

    Private Sub oGrid_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridVertical.MouseLeave, oGridHorizonLeft.MouseLeave, oGridHorizonRight.MouseLeave
        RaiseEvent MouseLeaveColumn(False)
    End Sub

End Class
