' Declares the delegate types behind the control's events, and two callbacks that load reference
' data from pipe-delimited strings into shared state. SetTradingHours appends trading-session
' periods to oListMP, sets bGetMP and then calls CheckAtoAtcAgian. The wsDesc completion handler
' rebuilds dictClassId and dictMarketId, then raises LoadComplete, sets FlagGetWS and calls
' GetWebService when SymbolList is non-empty. TradeType and enumBidOfferVolType close the file.
Imports System.Reflection
Imports System.Web.Services.Protocols
Imports clsGridList
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.WebService.wsRef

Partial Public Class wcBidOfferVol
    Inherits System.Windows.Forms.UserControl

    Public Delegate Sub ActivatedEventHandler()
    Private Delegate Sub ClearDRxSessionStatHandler()
    ''' <summary>
    ''' Row and Col are Byte, so handlers receive grid positions from 0 to 255.
    ''' </summary>
    Public Delegate Sub DoubleClickColumnEventHandler(ByVal Symbol As String, ByVal Row As Byte, ByVal Col As Byte)
    Public Delegate Sub DragEventHandler(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
    Public Delegate Sub GetDateTimeServerEventHandler()
    Public Delegate Sub GetFullNameEventHandler(ByVal Symbol As String)
    Public Delegate Sub GetParameterEventHandler(ByVal Symbol As String)
    Public Delegate Sub ItemChangeEventHandler(ByVal Symbol As String, ByVal BidOfferVolType As enumBidOfferVolType)
    Public Delegate Sub LoadCompleteEventHandler(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Delegate Sub MouseLeaveColumnEventHandler(ByVal bTooltimActive As Boolean)
    Public Delegate Sub MouseOverColumnEventHandler(ByVal strColumn As String, ByVal obj As Object)
    Public Delegate Sub OpenBidOffPVolEventHandler(ByVal Symbol As String)
    Public Delegate Sub OpenWithEventHandler(ByVal Symbol As String)
    Public Delegate Sub RefreshPictureBoxHandler()
    Public Delegate Sub SendBidOffEventHandler(ByVal Symbol As String, ByVal Value As String, ByVal [Type] As String)
    Public Delegate Sub SendErrorMsgEventHandler(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Delegate Sub StartGetWsEventHandler(ByVal Symbol As String, ByVal TypeSymbol As String)

    ''' <summary>
    ''' Each "|" segment is read as start;end;name, so "09:30;12:30;Morning|" adds one item and the
    ''' blank trailing segment is skipped. Items are appended without clearing, so repeated calls
    ''' accumulate entries in oListMP.
    ''' </summary>
    Public Sub SetTradingHours(ByVal strRet As String)
        Try
            Dim arrRet() As String = Nothing
            arrRet = Split(strRet, "|")
            For i As Integer = 0 To UBound(arrRet)
                If arrRet(i).Trim = "" Then Continue For
                Dim clsItem As New clsItemATOATCMP
                ' A segment with fewer than three fields throws here, and items already added stay
                ' in the list; fields past the third are ignored.
                clsItem.StartTime = arrRet(i).Split(";"c)(0)
                clsItem.EndTime = arrRet(i).Split(";"c)(1)
                clsItem.NameTime = arrRet(i).Split(";"c)(2)
                oListMP.ListMP.Add(clsItem)
            Next
            ' Set only after every non-blank segment parses; a short segment leaves it False.
            bGetMP = True
            CheckAtoAtcAgian()
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Only the two panels get their cursor reset to the default; leaving either label changes
    ''' nothing.
    ''' </summary>
    Private Sub lblBid1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlBid1.MouseLeave, pnlOff1.MouseLeave, lblBid1.MouseLeave, lblOff1.MouseLeave
        If (TypeOf sender Is Label AndAlso (CType(sender, Label).Name = "lblBid1" OrElse CType(sender, Label).Name = "lblOff1")) _
        OrElse (TypeOf sender Is Panel AndAlso (CType(sender, Panel).Name = "pnlBid1" OrElse CType(sender, Panel).Name = "pnlOff1")) Then
            If TypeOf sender Is Panel Then CType(sender, Panel).Cursor = Cursors.Default
        End If
    End Sub

    Private Sub wsDesc_ReturnValueCompleted(ByVal sender As Object, ByVal e As ReturnValueCompletedEventArgs) Handles wsDesc.ReturnValueCompleted
        Dim sRet As String = ""
        Try
            ' If reading e.Result throws, the reply is treated as empty rather than aborting the
            ' handler.
            Try
                sRet = e.Result
            Catch ex As Exception
                sRet = ""
            End Try
            ' A reply containing ERROR or EXCEPTION anywhere, in any case, is discarded, which
            ' leaves both dictionaries empty.
            If InStr(sRet.ToUpper, "ERROR", CompareMethod.Text) > 0 OrElse InStr(sRet.ToUpper, "EXCEPTION", CompareMethod.Text) > 0 Then
                sRet = ""
            End If
            ' Both dictionaries are cleared before parsing, so each reply fully replaces the
            ' previous mappings.
            If dictClassId Is Nothing Then dictClassId = New Dictionary(Of String, String)
            dictClassId.Clear()
            If dictMarketId Is Nothing Then dictMarketId = New Dictionary(Of String, String)
            dictMarketId.Clear()
            If sRet <> "" Then
                Dim arr() As String = Split(sRet, "|")
                For j As Integer = 0 To UBound(arr)
                    Dim s() As String = Nothing
                    s = Split(arr(j).Trim, ";")
                    If s IsNot Nothing Then
                        ' A record such as "C;10;Name" maps key "10" to "Name" in dictClassId; a
                        ' repeated key keeps its first value, and other prefixes, including blank
                        ' records, are ignored. A C or M record with fewer than three fields
                        ' throws, and the records after it are skipped.
                        If s(0).Trim = "C" Then
                            If dictClassId.ContainsKey(s(1).Trim) = False Then
                                dictClassId.Add(s(1).Trim, s(2).Trim)
                            End If
                        ElseIf s(0).Trim = "M" Then
                            If dictMarketId.ContainsKey(s(1).Trim) = False Then
                                dictMarketId.Add(s(1).Trim, s(2).Trim)
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + MethodBase.GetCurrentMethod().ToString(), ex, "")
        Finally
            ' Being in Finally, LoadComplete with an empty symbol and "TFEX" is raised and
            ' FlagGetWS is set even when parsing failed.
            RaiseEvent LoadComplete("", "TFEX")
            FlagGetWS = True
            If SymbolList <> "" Then
                GetWebService()
            End If
        End Try
    End Sub
End Class

Public Enum TradeType
    BID = 0
    OFF = 1
End Enum

''' <summary>
''' enumSET shares the value 0 with BOVolSET, so the two compare equal.
''' </summary>
Public Enum enumBidOfferVolType
    BOVolSET = 0
    BOVolTFEX = 1
    ' Other names used by 069 frmBidOfferVol10.vb
    [enumSET] = BOVolSET
End Enum
