' Requests price data for one symbol from the web service and fills the active grid row when the
' reply arrives. It also colours the Purchase and Volume cells of SET/MAI symbols during
' configured market phases. GetWebService clears bGetWs, resets the active row and sends an
' encoded asynchronous request. ws_ReturnValueCompleted parses the reply, recalculates and
' repaints the row, then sets bGetWs back to True, so only one request is outstanding at a time.
' IsDisplayPoTime decides the colouring from the current market status and starts or stops the
' clear-colour timer as a side effect.
#Region "Option / Imports"

Option Explicit On
Imports System.Web.Services

Imports System.Collections.Generic

Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.WebService.wsRef
Imports TorneRel.Libraries.StockGridView.Constants

Imports TorneRel.Windows.Forms.PriceSETAdvance.mdlFunctions

#End Region 'Option / Imports

Partial Public Class wcPriceSETAdvance
    Inherits System.Windows.Forms.UserControl

#Region "Property / Methods Get WebService"

#Region "Methods used by sub"

    ''' <summary>
    ''' Runs only while bGetWs is True. The flag is cleared before sending and set back by the
    ''' completion handler's Finally, or by the Catch here if sending fails. EnableLoading is raised
    ''' in every case, even when no request was sent.
    ''' </summary>
    Private Sub GetWebService(ByVal Symbol As String)
        Dim strSymbol As String = ""

        Try
            If bGetWs Then
                bGetWs = False

                ' Old values are cleared before the new symbol is written so figures from the
                ' previous symbol do not stay in the row.
                If Me.oGridList.TextMatrix(oPages.ActiveSymbol.Row, eColumnHeader.Symbol) <> "" Then
                    Me.ClearGridList(oPages.ActiveSymbol.Row)
                End If
                Me.RefreshTextMatrix(oPages.ActiveSymbol.Row, eColumnHeader.Symbol, Symbol)
                Me.RefreshFontColor(oPages.ActiveSymbol.Row, eColumnHeader.Symbol, m_NoChgColor)

                oPages.ActiveSymbol.Symbol = Symbol

                Me.SetPOPOVolumeBgStyle(oPages.ActiveSymbol)

                If Me.ControlType = enumControlType.SmartRanking Then
                    Me.SortCurrentColumn()
                End If
                RaiseEvent StartGetWs(Symbol, "SET")

                ' The request payload joins the initial string, the column list and True with "|"
                ' and is encoded with the control's KeyAuth before sending.
                strSymbol = EncodeBlockSpecialChar(Me.InitialString(Symbol) & "|" & Me.InitialColumnGetWs(Symbol) & "|" & True, Me.KeyAuth)

                ' The call is asynchronous; the reply is handled in ws_ReturnValueCompleted.
                ws.ReturnValueAsync(m_KeyAuth, "#092_C", strSymbol)
            End If
        Catch ex As Exception
            bGetWs = True
            RaiseEvent SendErrorMsg("Sub GetWebService ", ex.Message)
        Finally
            RaiseEvent EnableLoading()
        End Try
    End Sub

#End Region 'Methods used by sub

#Region "Events"

    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Dim strResult As String = ""
        Dim strOrigin As String = ""

        Try
            ' Reading e.Result throws if the call failed. The exception text is kept as the result
            ' so the "exception" check below treats it as a failed reply.
            Try
                strResult = e.Result
            Catch ex As Exception
                strResult = ex.Message
            End Try
            Try
                ' strOrigin keeps the raw reply because strResult is overwritten by decompression;
                ' both appear in the error message.
                strOrigin = strResult
            Catch ex As Exception
                strOrigin = ex.Message
            End Try

            ' Only non-empty replies that do not contain "exception" in any case are parsed.
            ' Otherwise parsing is skipped, but the row is still refreshed.
            If strResult <> "" AndAlso InStr(strResult.ToLower, "exception", CompareMethod.Text) <= 0 Then

                strResult = mdlFunctions.UnCompressData(strResult, Me.KeyAuth)

                ' Records are separated by "#" and fields by ";". For example, "A;x#B;y" yields
                ' two records, each passed to SetValueToList. A trailing "#" gives an empty
                ' element, which is skipped.
                Dim str() As String = strResult.Split("#")
                Dim strSplit() As String

                RaiseEvent GetDateTimeServer()

                For i As Integer = 0 To UBound(str)
                    If str(i) <> "" Then
                        strSplit = str(i).Split(";")

                        If strSplit(eColumnGetWs_092_C.Symbol) <> "" Then
                            Me.SetValueToList(strSplit(eColumnGetWs_092_C.Symbol), strSplit(eColumnGetWs_092_C.CodeGetData))
                        End If
                    End If
                Next

                ' Derived values are computed only after every record has been loaded, and the
                ' balance column is set after that.
                oPages.ActiveSymbol.CalPriceAdvance(Me)

                oPages.ActivePage.SetBalanceColumn(oPages.ActiveSymbol)

            End If

            oPages.ActiveSymbol.RefreshTextData(Me)

            If Me.ControlType = enumControlType.SmartRanking Then
                Me.SortCurrentColumn()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted ", ex.Message & "--->'" & strResult & "', Origin-->'" & strOrigin & "'")
        Finally

            ' Always runs after a reply, so listeners get ItemChange and LoadComplete even when
            ' parsing failed. ItemChange receives the row minus one. bIsKeyDown and bGetWs are
            ' reset last so the next request can start.
            If Not oPages Is Nothing AndAlso Not oPages.ActiveSymbol Is Nothing Then
                RaiseEvent ItemChange(oPages.ListOfSymbols.IndexOf(oPages.ActivePage), oPages.ActiveSymbol.Symbol, oPages.ActiveSymbol.Row - 1)
                RaiseEvent LoadComplete(oPages.ActiveSymbol.Symbol, "SET")
            Else
                RaiseEvent LoadComplete("", "SET")
            End If

            Me.SetDisplayPOPC()
            Me.SetPOPOVolumeBgStyle(oPages.ActiveSymbol)
            Me.ReCheckDictColumnGetWS(oPages.ActiveSymbol)
            RaiseEvent Disableloading()
            bIsKeyDown = False
            bGetWs = True
        End Try
    End Sub

#End Region 'Events


#End Region 'Property / Methods Get WebService

#Region "Background Color or Font Color (Methods/Sub)"


#Region "Methods used by sub"

    ''' <summary>
    ''' Created on first use with a 5000 ms interval.
    ''' </summary>
    Private WithEvents tmClearPoBgColor As System.Timers.Timer

    ''' <summary>
    ''' The timer is started only when bAction is True and dictDisplayATOATC is empty. While the
    ''' dictionary has entries, the timer is stopped whatever bAction is. bAction is passed ByRef
    ''' but is not changed.
    ''' </summary>
    Private Sub InitialTimerClearPoBgColor(ByRef bAction As Boolean)
        Try
            If dictDisplayATOATC.Count <= 0 Then
                If bAction Then
                    If tmClearPoBgColor Is Nothing Then
                        tmClearPoBgColor = New System.Timers.Timer
                        tmClearPoBgColor.Interval = 5000
                    End If
                    If Not tmClearPoBgColor.Enabled Then
                        tmClearPoBgColor.Enabled = True
                        tmClearPoBgColor.Start()
                    End If
                Else
                    If Not tmClearPoBgColor Is Nothing AndAlso tmClearPoBgColor.Enabled Then
                        tmClearPoBgColor.Enabled = False
                        tmClearPoBgColor.Stop()
                    End If
                End If
            Else
                If Not tmClearPoBgColor Is Nothing AndAlso tmClearPoBgColor.Enabled Then
                    tmClearPoBgColor.Enabled = False
                    tmClearPoBgColor.Stop()
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialTimerClearPoBgColor ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the current market status is a key of dictDisplayATOATC and its
    ''' DisplayBgColor is set. An empty status, a missing key or an error gives False. Each call
    ''' also passes the result to InitialTimerClearPoBgColor.
    ''' </summary>
    Private Function IsDisplayPoTime() As Boolean
        Try
            If Me.CurMarketStatus <> "" Then
                If dictDisplayATOATC.ContainsKey(Me.CurMarketStatus) Then
                    If dictDisplayATOATC(Me.CurMarketStatus).DisplayBgColor Then
                        IsDisplayPoTime = True
                    End If
                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub IsDisplayPoTime ", ex.Message)
        End Try
        Me.InitialTimerClearPoBgColor(IsDisplayPoTime)
    End Function

#End Region 'Methods used by sub

#Region "Property Public for Config Runtime"

    ''' <summary>
    ''' Parses "start;end|start;end" into clsTimeItem entries and replaces the whole list on each
    ''' call. An empty string leaves an empty list. An item without ";" fails on the EndTime index
    ''' and is skipped silently, so one bad item does not drop the rest.
    ''' </summary>
    Public Sub SetTimeDisplayPOBg(ByVal strRet As String)

        Dim strSplitItem() As String = Nothing
        Dim strSplitString() As String = Nothing
        Dim clsTemp As clsTimeItem

        Try
            oTimesDisplayPOBg = Nothing
            oTimesDisplayPOBg = New List(Of clsTimeItem)
            oTimesDisplayPOBg.Clear()
            If strRet <> "" Then
                strSplitItem = Split(strRet, "|", , CompareMethod.Text)
                For i As Integer = 0 To strSplitItem.Length - 1
                    If strSplitItem(i) <> "" Then
                        Try
                            strSplitString = Split(strSplitItem(i), ";", , CompareMethod.Binary)
                            clsTemp = New clsTimeItem
                            clsTemp.StartTime = strSplitString(eMarketTimeData.StartTime)
                            clsTemp.EndTime = strSplitString(eMarketTimeData.EndTime)
                            oTimesDisplayPOBg.Add(clsTemp)
                        Catch ex As Exception
                        End Try
                    End If
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetTimeDisplayPOBg ", ex.Message)
        End Try
    End Sub

#End Region 'Property Public for Config Runtime

#Region "Methods used by Sub not Event"

    ''' <summary>
    ''' Only symbols in SymbolSetAndMai get the PO colour, and only while IsDisplayPoTime is True.
    ''' All other rows get BgColor. Without an argument, every row of the active page is repainted;
    ''' with a symbol, only that symbol's row is repainted. Any error stops the timer.
    ''' </summary>
    Private Sub SetPOPOVolumeBgStyle(Optional ByVal oActive As clsSymbol = Nothing)
        Try
            Dim oPOColor As Color = Nothing
            If IsDisplayPoTime() Then
                oPOColor = oPOBgColor
            Else
                oPOColor = Me.BgColor
            End If

            If oActive Is Nothing Then
                For Each oSymbol As clsSymbol In Me.oPages.ActivePage.Symbols.Values
                    If oSymbol.Symbol <> "" AndAlso SymbolSetAndMai.Contains(oSymbol.Symbol) Then
                        RefreshBgColor(oSymbol.Row, eColumnHeader.Purchase, oPOColor)
                    Else
                        RefreshBgColor(oSymbol.Row, eColumnHeader.Purchase, Me.BgColor)
                    End If
                Next
            Else
                If oActive.Symbol <> "" AndAlso SymbolSetAndMai.Contains(oActive.Symbol) Then
                    RefreshBgColor(oActive.Row, eColumnHeader.Purchase, oPOColor)
                Else
                    RefreshBgColor(oActive.Row, eColumnHeader.Purchase, Me.BgColor)
                End If
            End If

            If oActive Is Nothing Then
                For Each oSymbol As clsSymbol In Me.oPages.ActivePage.Symbols.Values
                    If oSymbol.Symbol <> "" AndAlso SymbolSetAndMai.Contains(oSymbol.Symbol) Then
                        RefreshBgColor(oSymbol.Row, eColumnHeader.Volume, oPOColor)
                    Else
                        RefreshBgColor(oSymbol.Row, eColumnHeader.Volume, Me.BgColor)
                    End If
                Next
            Else
                If oActive.Symbol <> "" AndAlso SymbolSetAndMai.Contains(oActive.Symbol) Then
                    RefreshBgColor(oActive.Row, eColumnHeader.Volume, oPOColor)
                Else
                    RefreshBgColor(oActive.Row, eColumnHeader.Volume, Me.BgColor)
                End If
            End If
        Catch ex As Exception
            If Not tmClearPoBgColor Is Nothing Then
                tmClearPoBgColor.Stop()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns 0 when dictIPO is Nothing or has no entry for the symbol, so callers cannot tell a
    ''' missing price from a price of 0.
    ''' </summary>
    Private Function GetIPOPrice(ByVal strSymbol As String) As Double
        Dim dblRet As Double = 0
        Try
            If Not dictIPO Is Nothing Then
                If dictIPO.ContainsKey(strSymbol) Then
                    dblRet = dictIPO(strSymbol)
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function GetIPOPrice ", ex.Message)
        End Try
        Return dblRet
    End Function

    ''' <summary>
    ''' Repaints the text of every non-empty row on the active page; rows without a symbol are left
    ''' as they are.
    ''' </summary>
    Private Sub SetFontColor()
        Try
            For Each oSymbol As clsSymbol In oPages.ActivePage.Symbols.Values
                If oSymbol.Symbol <> "" Then
                    oSymbol.RefreshTextData(Me)
                End If
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontColor ", ex.Message)
        End Try
    End Sub

#End Region 'Methods used by Sub not Event

#End Region 'Background Color or Font Color (Methods/Sub)

End Class
