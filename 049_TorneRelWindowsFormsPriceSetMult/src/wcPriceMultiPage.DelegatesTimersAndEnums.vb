' Partial code for a grid-based price user control. It handles mouse movement over the grid: it
' turns a pending dragged symbol into the active symbol and a web-service request, sets the hand
' cursor and swap tooltips, and reports header text. A timer checks whether PO time has started or
' ended, switches the PO/AVG and POVol/AccVol display styles when it has, and redraws. The file
' also defines the control's event delegate signatures and the enums for trade side, display
' styles and grid column positions; the idx values are used directly as grid column numbers.
Option Strict Off

Imports TorneRel.WsAllList
Imports TorneRel.WsListGrouping
Imports DSCore.clsColorEx
Imports System.Threading
Imports System.Drawing
Imports clsGridList.clsGridList
Imports System.Reflection

Partial Public Class wcPriceMultiPage
    Inherits System.Windows.Forms.UserControl

    Public Delegate Sub GetDateTimeServerEventHandler()
    Public Delegate Sub SendErrorMsgEventHandler(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Delegate Sub MouseOverColumnEventHandler(ByVal strColumn As String)
    Public Delegate Sub ActivatedEventHandler()
    Public Delegate Sub DragEventHandler(ByVal Symbol As String, ByVal Color As Color)
    Public Delegate Sub StartGetWsEventHandler(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Delegate Sub SendAlertMsgEventHandler(ByVal AlertMsg As String)
    ''' <summary>
    ''' Row is a Byte here, so a handler can only receive row numbers from 0 to 255.
    ''' </summary>
    Public Delegate Sub ItemChangeEventHandler(ByVal Page As Single, ByVal Symbol As String, ByVal Row As Byte)
    Public Delegate Sub DoubleClickColumnEventHandler(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer)
    Public Delegate Sub LoadCompleteEventHandler(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Delegate Sub OpenWithEventHandler(ByVal Symbol As String)
    Public Delegate Sub MouseLeaveColumnEventHandler(ByVal bTooltimActive As Boolean)
    Public Delegate Sub OpenBidOffPVolEventHandler(ByVal Symbol As String)
    Public Delegate Sub SendBidOffEventHandler(ByVal Symbol As String, ByVal Value As String, ByVal Type As String)

#Region " Access Control "
    ''' <summary>
    ''' Does nothing unless FlagGetWs is True. Row 1 is the header, so data row N maps to
    ''' ActivePage.Symbols(N - 2); a drop on row 3 selects Symbols(1).
    ''' </summary>
    Private Sub GetWsFromDragSymbol(ByVal Row As Integer)
        Try
            If FlagGetWs = True Then
                If Row > 1 AndAlso strDragSymbol <> "" Then
                    oPages.ActiveSymbol = oPages.ActivePage.Symbols(Row - 2)
                    oPages.ActiveSymbol.Row = Row
                End If
                ' A drop on the header row cancels the pending drag symbol.
                If Row = 1 Then
                    strDragSymbol = ""
                Else
                    If strDragSymbol <> "" Then
                        ' A symbol unknown to the autocomplete list goes to CheckStepAgian and
                        ' never reaches the web service.
                        If CheckInAutoComplete(strDragSymbol) = False Then
                            CheckStepAgian()
                        Else
                            If CheckSymbolInPrice(strDragSymbol) = False Then
                                ' The symbol is keyed into ListOfSymbol only once, so a repeat
                                ' drag does not raise a duplicate-key exception. GetWebService
                                ' still runs whenever the symbol is not yet in the price list.
                                If strDragSymbol <> "" AndAlso oPages.ActivePage.ListOfSymbol.ContainsKey(strDragSymbol) = False Then
                                    oPages.ActivePage.ListOfSymbol.Add(strDragSymbol, oPages.ActiveSymbol)
                                End If
                                GetWebService(strDragSymbol)
                            End If
                        End If

                    End If
                End If
            End If
            ' Clearing here means each drag symbol is handled at most once, whichever branch ran.
            ' An exception thrown earlier skips this line.
            strDragSymbol = ""
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Row and Col are Long and are passed without conversion to Integer parameters and grid
    ''' indexes, which Option Strict Off allows.
    ''' </summary>
    Private Sub oGridList_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver

        Try
            Try
                If strDragSymbol <> "" Then
                    GetWsFromDragSymbol(Row)
                End If
                If Row <> 1 Then
                    ' On data rows the cursor resets to Default and becomes a hand only over
                    ' non-empty Chg/%Chg, PO/AVG, Bid or Off cells. BidVol and OffVol match a case
                    ' but keep the default cursor.
                    PictureBox1.Cursor = Cursors.Default
                    If oGridList.TextMatrix(Row, Col) <> "" Then
                        Select Case Col
                            Case CInt(idx.ChgPChg)
                                PictureBox1.Cursor = Cursors.Hand
                            Case CInt(idx.PoAvg)
                                PictureBox1.Cursor = Cursors.Hand
                            Case CInt(idx.Bid)
                                PictureBox1.Cursor = Cursors.Hand
                            Case CInt(idx.Off)
                                PictureBox1.Cursor = Cursors.Hand
                            Case CInt(idx.BidVol)
                            Case CInt(idx.OffVol)
                        End Select
                    End If
                End If

                ' Header captions are reported to listeners. Numeric header text and any data-row
                ' position send an empty string instead, so listeners can clear what they show.
                If Row = 1 And oGridList.TextMatrix(Row, Col) <> "" AndAlso Not IsNumeric(oGridList.TextMatrix(Row, Col)) Then
                    RaiseEvent MouseOverColumn(oGridList.TextMatrix(Row, Col))
                Else
                    RaiseEvent MouseOverColumn("")
                End If

                ' The Finally block below runs on this early exit too, so ToolTip1 is left active
                ' after every call.
                If ToolTip1.Active = True Then Exit Sub
                Dim bDisplay As Boolean
                Dim strTooltip As String = ""

                ' Each header tooltip names the view that is not currently shown. For example,
                ' while ePoAvgStyle is AVG, the PO/AVG header offers "View PO".
                If Row = 1 AndAlso Col = idx.PoAvg Then
                    If ePoAvgStyle = enumPoAvg.AVG Then
                        bDisplay = True
                        strTooltip = "Click Swap To View PO."
                    Else
                        bDisplay = True
                        strTooltip = "Click Swap To View AVG."
                    End If
                ElseIf Row = 1 AndAlso Col = idx.ChgPChg Then
                    If eChgPChgStyle = enumChgPChg.Chg Then
                        bDisplay = True
                        strTooltip = "Click Swap To View %Chg."
                    Else
                        bDisplay = True
                        strTooltip = "Click Swap To View Chg."
                    End If
                ElseIf Row = 1 AndAlso Col = idx.OffVol AndAlso DisplayPOVol AndAlso POVolAccVolStyle = enumAccVolPoVol.AccVol Then
                    bDisplay = True
                    strTooltip = "Click Swap to View POVol."
                ElseIf Row = 1 AndAlso Col = idx.OffVol AndAlso DisplayPOVol AndAlso POVolAccVolStyle = enumAccVolPoVol.POVol Then
                    bDisplay = True
                    strTooltip = "Click Swap to View AccVol."
                ElseIf Row > 1 AndAlso Col = idx.Symbol AndAlso oGridList.TextMatrix(Row, idx.Symbol) <> "" Then
                    PictureBox1.Cursor = Cursors.Hand
                ElseIf Row > 1 AndAlso eChgPChgStyle = enumChgPChg.Chg AndAlso oGridList.TextMatrix(Row, idx.Symbol) <> "" AndAlso Col = idx.ChgPChg Then
                    PictureBox1.Cursor = Cursors.Hand
                End If
                ' Only the header swap cells reach this block. The tooltip text is set only when
                ' bToolTip is on, but the link background colour is always painted into the cell
                ' and drawn with the gDC obtained from GetDC.
                If bDisplay = True Then
                    GetDC()
                    If bToolTip = True Then
                        ToolTip1.SetToolTip(PictureBox1, strTooltip)
                        ToolTip1.Active = True
                    End If
                    PictureBox1.Cursor = Cursors.Hand
                    oGridList.BackColorMatrix(Row, Col) = oBgLinkColor
                    oGridList.DrawCell(Row, Col, gDC)

                End If
            Catch ex As Exception
                DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString, ex, "")
            End Try
        Finally
            ToolTip1.Active = True
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the autocomplete box enabled exactly while it is visible, so a hidden box cannot take
    ''' input.
    ''' </summary>
    Private Sub ComboBox_Autocomplete_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Autocomplete.VisibleChanged
        If ComboBox_Autocomplete.Visible = True Then
            ComboBox_Autocomplete.Enabled = True
        Else
            ComboBox_Autocomplete.Enabled = False
        End If
    End Sub
#End Region

#Region " Access Control's Propery & Event "

#End Region

#Region " Form Event "
    Private Sub tmClearPoBgColor_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmClearPoBgColor.Tick
        Dim bRetry As Boolean
        Dim iCounter As Integer
        Dim bPoTime As Boolean

        Try

            ' Listeners are asked for the server time before IsDisplayPoTime decides whether PO
            ' time applies.
            RaiseEvent GetDateTimeServer()
            bPoTime = IsDisplayPoTime()
            ' Work happens only when the PO-time state differs from the last recorded
            ' bDisplayPoTime, so repeated ticks in the same state do nothing.
            If bPoTime <> bDisplayPoTime Then
                If bPoTime Then
                    If ePoAvgStyle <> enumPoAvg.PO Then
                        ePoAvgStyle = enumPoAvg.PO

                    End If

                    If ePoVolAccVolStyle <> enumAccVolPoVol.POVol Then
                        ePoVolAccVolStyle = enumAccVolPoVol.POVol
                    End If

                Else
                    ' Both branches set PO for the PO/AVG column. Only the volume column differs:
                    ' POVol inside PO time, AccVol outside it.
                    If ePoAvgStyle <> enumPoAvg.PO Then
                        ePoAvgStyle = enumPoAvg.PO
                    End If


                    If ePoVolAccVolStyle <> enumAccVolPoVol.AccVol Then
                        ePoVolAccVolStyle = enumAccVolPoVol.AccVol
                    End If
                End If
                SetPoAvgStyle()
                SetPOVolAccVolStyle()
                SetPoAvgBgStyle()
                SetPOVolAccVolBgStyle()
                SetDisplayPOPC()

                Try
                    ' The refresh is tried until it succeeds, but at most four times. After the
                    ' fourth failed attempt iCounter exceeds 3 and the loop stops, and the
                    ' exceptions are swallowed.
                    While bRetry = False
                        iCounter += 1
                        Try
                            PictureBox1.Refresh()
                            bRetry = True

                        Catch ex As Exception

                        Finally
                            If iCounter > 3 AndAlso bRetry = False Then
                                bRetry = True
                            End If

                        End Try
                    End While
                Catch ex As Exception

                End Try
                ' Recording the new state and stopping the timer means it acts on one transition
                ' only. Someone must enable it again before the next check can happen.
                bDisplayPoTime = bPoTime
                tmClearPoBgColor.Enabled = False
                tmClearPoBgColor.Stop()
            End If

        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString, ex, "")
            ' The timer also stops after an error, so a failing tick does not repeat on every
            ' interval.
            If tmClearPoBgColor IsNot Nothing Then tmClearPoBgColor.Stop()
        End Try

    End Sub
    ''' <summary>
    ''' Lets the rest of the control pass a method name and error text on to the host through the
    ''' SendErrorMsg event.
    ''' </summary>
    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal strErrorMsg As String)
        RaiseEvent SendErrorMsg(strMethodName, strErrorMsg)
    End Sub

    ''' <summary>
    ''' Matches the signature of RefreshPictureBoxProcess, so the method can be wrapped for Invoke.
    ''' </summary>
    Delegate Sub RefreshPictureBoxProcessHandler()
    Private Sub RefreshPictureBoxProcess()
        Try
            Me.PictureBox1.Refresh()
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' The timer stops itself first, so each start gives exactly one repaint.
            Timer1.Stop()
            PictureBox1.Refresh()
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try

    End Sub
    Private Delegate Sub ClearDRxSessionStatHandler(ByVal oSymbol As clsSymbol)
    Private Sub ClearDRxSessionStat(ByVal oSymbol As clsSymbol)
        Try
            ' When called from a worker thread, the call re-enters itself on the UI thread through
            ' Invoke, which waits for it to finish. The symbol travels in a one-element argument
            ' array.
            If Me.InvokeRequired Then
                Dim d As New ClearDRxSessionStatHandler(AddressOf ClearDRxSessionStat)
                Dim args(0) As Object
                args(0) = oSymbol

                Me.Invoke(d, args)
            Else
                ' Only symbols that are non-empty and listed in ListOfDRxSymbols are reset. For
                ' example, with Last at 10.5, Prev becomes 10.5 and Chg, %Chg, Avg and the
                ' accumulated volume and value become 0.
                If oSymbol.Symbol <> "" AndAlso ListOfDRxSymbols.Contains(oSymbol.Symbol) Then
                    With oSymbol
                        .AccVal = 0
                        .AccVol = 0
                        .Prev = .Last
                        .Chg = 0
                        .PChg = 0
                        .Avg = 0
                    End With
                End If

            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

#End Region

#Region " Clock"

#End Region

End Class

Public Enum TradeType As Integer
    BID = 0
    OFF = 1
End Enum

Public Enum enumAccVolPoVol As Integer
    POVol = 0
    AccVol = 1
End Enum

Public Enum enumChgPChg As Integer
    Chg = 0
    PChg = 1
End Enum

Public Enum enumPoAvg As Integer
    AVG = 0
    PO = 1
End Enum

''' <summary>
''' Column numbers of the price grid, used as the Col argument of TextMatrix, BackColorMatrix and
''' DrawCell. Row 1 of the grid holds the headers.
''' </summary>
Public Enum idx As Integer
    Blank = 0
    Symbol = 1
    Last = 2
    ChgPChg = 3
    PoAvg = 4
    BidVol = 5
    Bid = 6
    Off = 7
    OffVol = 8
    AccVol = 9
    AccVal = 10
    Time = 11
    Ceiling = 12
    Floor = 13
    Secnum = 14
End Enum
