' Part of the fund price grid control: it lays out and colours the grid rows for the symbols on
' the active page, and it handles the replies of two web services. Both reply handlers decompress
' the payload with KeyAuth and pass each key and value to SetValueToList. They then refresh the
' active symbol's text and, in a Finally block, raise ItemChange, LoadComplete and Disableloading
' and reset bIsKeyDown and bGetWs. The Refresh helpers write a grid cell only when its value
' differs and then start Timer1. IsDisplayPoTime starts or stops the clear timer each time it is
' checked.
Imports System.Web.Services
Imports System.Math
Imports System.Threading
Imports TorneRel.Libraries.Compression
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Libraries.WebServiceAPI
Imports TorneRel.Libraries.WebService.wsRef
Imports TorneRel

Partial Public Class ucPriceFundAdvance
    Inherits System.Windows.Forms.UserControl

#Region "Declare variables"

#Region "Color Config"

#End Region

#End Region

#Region "Web service"

#Region "ws"

    ''' <summary>
    ''' Stays Nothing until InitialTimerClearPoBgColor first enables it, which is why every stop
    ''' path tests it for Nothing before touching it.
    ''' </summary>
    Private WithEvents tmClearPoBgColor As System.Timers.Timer

#Region "Function"

    ''' <summary>
    ''' The clear timer runs only when dictDisplayATOATC is non-empty and bAction is True. In every
    ''' other case an existing timer is stopped. The timer is created once and reused, firing every
    ''' 5000 ms.
    ''' </summary>
    Private Sub InitialTimerClearPoBgColor(ByRef bAction As Boolean)
        Try
            ' An empty dictDisplayATOATC stops the timer whatever bAction says.
            If dictDisplayATOATC.Count > 0 Then

                If bAction Then
                    If tmClearPoBgColor Is Nothing Then
                        tmClearPoBgColor = New System.Timers.Timer
                        tmClearPoBgColor.Interval = 5000
                    End If

                    ' Only a stopped timer is started, so repeated calls while it runs leave it as
                    ' it is.
                    If tmClearPoBgColor.Enabled = False Then
                        tmClearPoBgColor.Enabled = True
                        tmClearPoBgColor.Start()
                    End If
                Else
                    If Not tmClearPoBgColor Is Nothing Then
                        If tmClearPoBgColor.Enabled = True Then
                            tmClearPoBgColor.Enabled = False
                            tmClearPoBgColor.Stop()
                        End If
                    End If
                End If
            Else
                If Not tmClearPoBgColor Is Nothing Then
                    If tmClearPoBgColor.Enabled = True Then
                        tmClearPoBgColor.Enabled = False
                        tmClearPoBgColor.Stop()
                    End If
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType().ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when CurMarketStatus is non-empty, is a key of dictDisplayATOATC, and that
    ''' entry has DisplayBgColor set; otherwise it keeps the default False.
    ''' </summary>
    Private Function IsDisplayPoTime() As Boolean
        Try
            ' AndAlso short-circuits, so the dictionary is indexed only after ContainsKey has
            ' succeeded and no missing-key exception can occur.
            If CurMarketStatus <> "" AndAlso dictDisplayATOATC.ContainsKey(CurMarketStatus) AndAlso dictDisplayATOATC(CurMarketStatus).DisplayBgColor Then
                IsDisplayPoTime = True
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType().ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex, "")
        End Try

        ' Runs after the Try even when it failed, so the timer follows every check: a True result
        ' starts it and a False one (including after an error) stops it.
        InitialTimerClearPoBgColor(IsDisplayPoTime)
    End Function

    ''' <summary>
    ''' Replaces oTimesDisplayPOBg with a new list parsed from "start;end" pairs separated by "|";
    ''' an empty strRet leaves the list empty.
    ''' </summary>
    Public Sub SetTimeDisplayPOBg(ByVal strRet As String)
        Dim arrTime() As String = Nothing
        Dim arrData() As String = Nothing
        Dim j As Integer
        Dim oTime As clsTimeItem
        Try
            oTimesDisplayPOBg = Nothing
            oTimesDisplayPOBg = New List(Of clsTimeItem)
            oTimesDisplayPOBg.Clear()
            If strRet <> "" Then
                arrTime = Split(strRet, "|", , CompareMethod.Text)
                For j = 0 To arrTime.Length - 1
                    ' Empty segments, such as the one after a trailing "|", are skipped.
                    If arrTime(j) <> "" Then
                        Try
                            ' Only the first two fields are used. For "0900;0930|1600", the first
                            ' segment adds one item, and the second has no arrData(1), so it
                            ' throws and is skipped by the inner Catch before Add.
                            arrData = Split(arrTime(j), ";")
                            oTime = New clsTimeItem
                            oTime.StartTime = arrData(0)
                            oTime.EndTime = arrData(1)
                            oTimesDisplayPOBg.Add(oTime)
                        Catch eex As Exception

                        End Try
                    End If
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType().ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the stored dictIPO value for the symbol, or 0 when dictIPO is Nothing or the symbol
    ''' is absent; callers cannot tell an absent symbol from a stored 0.
    ''' </summary>
    Private Function GetIPOPrice(ByVal strSymbol As String) As Double
        GetIPOPrice = 0

        Try
            If Not dictIPO Is Nothing Then
                If dictIPO.ContainsKey(strSymbol) Then
                    GetIPOPrice = dictIPO(strSymbol)
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType().ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex, "")
        End Try

        Return GetIPOPrice
    End Function

    ''' <summary>
    ''' Asks each non-blank symbol on the active page to redraw its own cells through this control;
    ''' if there is no active page, the resulting error is logged.
    ''' </summary>
    Private Sub SetFontColor()
        Dim objPageSymbol As clsSymbol
        Try
            For Each objPageSymbol In oPages.ActivePage.Symbols.Values
                If objPageSymbol.Symbol <> "" Then
                    objPageSymbol.RefreshTextData(Me)
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType().ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Appends one empty row per symbol on the active page and sets per-cell alignment and number
    ''' formats. Row i lines up with the i-th symbol only if the grid held just header row 0
    ''' beforehand.
    ''' </summary>
    Private Sub DrawRow()
        Dim i As Integer
        Try
            If oPages.ActivePage Is Nothing Then
                Exit Sub
            End If
            With oGridList
                For i = 1 To oPages.ActivePage.Symbols.Count
                    .AddItem("")
                    ' Column 1 is the only left-aligned column. Columns 2, 4 to 19, 26 to 43 and
                    ' 57 are right-aligned.
                    .TextAlignMatrix(i, 1) = LibStockGridView.TextAlign.flexAlignLeftCenter
                    .TextAlignMatrix(i, 2) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 6) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 5) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 4) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 8) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 12) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 19) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 17) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 57) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 18) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 7) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 9) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 10) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 13) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 14) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 15) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 16) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 11) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 26) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 27) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 28) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 29) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 30) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 31) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 32) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 33) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 34) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 35) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 36) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 37) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 38) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 39) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 40) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 41) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 42) = LibStockGridView.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(i, 43) = LibStockGridView.TextAlign.flexAlignRightCenter

                    ' Columns 1 and 2 get an empty format, so their text shows as written.
                    .FormatStringMatrix(i, 1) = ""
                    .FormatStringMatrix(i, 2) = ""

                    ' Columns 4 to 16 and 18 show thousands separators and four decimals; for
                    ' example 1234.5 shows as 1,234.5000. Columns 17, 19, 26 to 43 and 57 are
                    ' aligned but not formatted here.
                    .FormatStringMatrix(i, 4) = "#,##0.0000"
                    .FormatStringMatrix(i, 6) = "#,##0.0000"
                    .FormatStringMatrix(i, 5) = "#,##0.0000"
                    .FormatStringMatrix(i, 8) = "#,##0.0000"
                    .FormatStringMatrix(i, 12) = "#,##0.0000"
                    .FormatStringMatrix(i, 18) = "#,##0.0000"
                    .FormatStringMatrix(i, 7) = "#,##0.0000"
                    .FormatStringMatrix(i, 9) = "#,##0.0000"
                    .FormatStringMatrix(i, 10) = "#,##0.0000"

                    .FormatStringMatrix(i, 13) = "#,##0.0000"
                    .FormatStringMatrix(i, 14) = "#,##0.0000"
                    .FormatStringMatrix(i, 15) = "#,##0.0000"
                    .FormatStringMatrix(i, 16) = "#,##0.0000"
                    .FormatStringMatrix(i, 11) = "#,##0.0000"
                Next
            End With
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType().ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Colours header row 0 from column 1 up to the number of configured column names, leaving
    ''' column 0 alone, and also applies the colour to the grid's PolygonColor.
    ''' </summary>
    Private Sub SetFontHeaderColor()
        Dim i As Integer
        Try
            For i = 1 To arrColNames.Length
                oGridList.ForeColorMatrix(0, i) = m_FontHeaderColor
            Next
            oGridList.PolygonColor = m_FontHeaderColor
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType().ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Same header range as SetFontHeaderColor, but for the background; PolygonColor is not
    ''' touched.
    ''' </summary>
    Private Sub SetHeaderBgColor()
        Dim i As Integer
        Try
            For i = 1 To arrColNames.Length
                oGridList.BackColorMatrix(0, i) = m_HeaderBgColor
            Next
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType().ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    Public Function CompareDisplayWording(ByVal strValue As String, dblVol As Double, ByVal eSymbolType As enumSymbolType, ByVal strInstrumentClassId As String, ByVal strMarketCodeId As String) As String


        ' The result is always strValue as passed in.
        CompareDisplayWording = ""

        Try
            If CompareDisplayWording = "" Then
                CompareDisplayWording = strValue
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType().ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex, "")
        End Try
    End Function

    ''' <summary>
    ''' Writes and starts Timer1 only on a real change, so repeated identical updates cost nothing.
    ''' Color equality also compares whether a colour is named, so a named colour and the same ARGB
    ''' value count as different and cause a write.
    ''' </summary>
    Public Sub RefreshFontColor(ByVal Row As Integer, ByVal Col As Integer, ByVal Color As Color)
        Try
            If oGridList.ForeColorMatrix(Row, Col) <> Color Then
                oGridList.ForeColorMatrix(Row, Col) = Color
                Timer1.Start()
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType().ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Same change-only rule as RefreshFontColor, applied to the cell background.
    ''' </summary>
    Public Sub RefreshBgColor(ByVal Row As Integer, ByVal Col As Integer, ByVal Color As Color)
        Try
            If oGridList.BackColorMatrix(Row, Col) <> Color Then
                oGridList.BackColorMatrix(Row, Col) = Color
                Timer1.Start()
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType().ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Same change-only rule, for cell text; the comparison is a plain string comparison.
    ''' </summary>
    Public Sub RefreshTextMatrix(ByVal Row As Integer, ByVal Col As Integer, ByVal value As String)
        Try
            If oGridList.TextMatrix(Row, Col) <> value Then
                oGridList.TextMatrix(Row, Col) = value
                Timer1.Start()
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType().ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Rounds both values to whole numbers through the "#,##0" format before comparing. For 100.4
    ''' against 100.2 both become "100", neither branch returns, and the result is the default Color
    ''' value.
    ''' </summary>
    Public Function GetCompareBidOffVolColor(ByVal CompareValue As String, ByVal InputValue As String) As Color
        CompareValue = Format(CDec(ChkVal(CompareValue)), "#,##0")
        InputValue = Format(CDec(ChkVal(InputValue)), "#,##0")
        If CDec(InputValue) > CDec(CompareValue) Then
            Return m_BidOffVolUpColor
        ElseIf CDec(InputValue) < CDec(CompareValue) Then
            Return m_BidOffVolDownColor
        End If
    End Function
    ''' <summary>
    ''' Nothing, blank or non-numeric text counts as 0. For example, compare "10" with input "abc"
    ''' gives 0 &lt; 10, so the down colour is returned; equal values give the no-change colour.
    ''' </summary>
    Public Function GetCompareColor(ByVal strCompareValue As String, ByVal strInputValue As String) As Color
        Dim dblComValue As Double = 0
        Dim dblInputValue As Double = 0

        If strCompareValue Is Nothing Then strCompareValue = ""
        If strInputValue Is Nothing Then strInputValue = ""

        strCompareValue = strCompareValue.Trim
        strInputValue = strInputValue.Trim

        If strCompareValue <> "" AndAlso IsNumeric(strCompareValue) Then
            dblComValue = CDbl(strCompareValue)
        End If

        If strInputValue <> "" AndAlso IsNumeric(strInputValue) Then
            dblInputValue = CDbl(strInputValue)
        End If
        Return If(dblInputValue > dblComValue, m_UpColor, If(dblInputValue < dblComValue, m_DownColor, m_NoChgColor))
    End Function
#End Region

    ''' <summary>
    ''' Reply of the first service: a compressed string of "key;value" records separated by "#".
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Dim s As String = ""
        Dim arr() As String
        Dim ThreadArr() As String
        Dim i As Integer
        Try
            Try
                ' Reading Result can throw when the call failed; the message is kept so that the
                ' "exception" check below can reject it.
                s = e.Result
            Catch ex As Exception
                s = ex.Message
            End Try
            ' Any reply containing "exception" in any letter case is skipped without parsing, but
            ' the refresh and the Finally steps still run.
            If s <> "" AndAlso InStr(s.ToLower, "exception", CompareMethod.Text) <= 0 Then
                s = UnCompressData(s, KeyAuth)
                ThreadArr = s.Split("#"c)
                ' Raised once per accepted reply, before any value is applied.
                RaiseEvent GetDateTimeServer()
                For i = 0 To UBound(ThreadArr)
                    If ThreadArr(i) <> "" Then
                        ' "[sharp;]" holds a literal "#" and must be restored before splitting on
                        ' ";", because the marker itself contains ";". "A;1#B;x[sharp;]y" yields A
                        ' = "1" and B = "x#y".
                        arr = ThreadArr(i).Replace("[sharp;]", "#").Split(";"c)
                        ' A record without ";" has no arr(1); the error goes to the outer Catch
                        ' and ends the loop, so the remaining records and the refresh below are
                        ' skipped.
                        If arr(0) <> "" Then
                            SetValueToList(arr(0), arr(1))
                        End If
                    End If
                Next
            End If
            ' Redraws only the active symbol's cells, even when the reply was rejected.
            oPages.ActiveSymbol.RefreshTextData(Me)
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType().ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex, "")
        Finally
            ' Every exit, including errors, raises the completion events. ItemChange gets the
            ' active page's index in ListOfSymbols and the active symbol's Row less one.
            If Not oPages Is Nothing AndAlso Not oPages.ActiveSymbol Is Nothing Then
                RaiseEvent ItemChange(oPages.ListOfSymbols.IndexOf(oPages.ActivePage), oPages.ActiveSymbol.Symbol, oPages.ActiveSymbol.Row - 1)
            End If
            If Not oPages Is Nothing AndAlso Not oPages.ActiveSymbol Is Nothing Then
                RaiseEvent LoadComplete(oPages.ActiveSymbol.Symbol, "FUND")
            Else
                ' With no active symbol, listeners still receive LoadComplete with an empty
                ' symbol.
                RaiseEvent LoadComplete("", "FUND")
            End If
            SetDisplayPOPC()
            ReCheckDictColumnGetWS(oPages.ActiveSymbol)
            RaiseEvent Disableloading()
            ' These flags are cleared last, after the loading indicator is turned off.
            bIsKeyDown = False
            bGetWs = True
        End Try
    End Sub
#End Region

#Region "ws2"
    ''' <summary>
    ''' Reply of the second service: compressed JSON for a list of PriceFundAdvanceItem, each
    ''' mapping a symbol to a dictionary of RawFundData values keyed by field.
    ''' </summary>
    Private Sub ws2_GetDataValueAsyncCompleted(sender As Object, e As TorneRel.Libraries.WebServiceAPI.ApiCallEventArgs) Handles ws2.GetDataValueAsyncCompleted
        Dim i As Integer
        Dim ReturnValueArr As String = ""
        Dim lstRet As List(Of PriceFundAdvanceItem)
        Try
            Try
                ReturnValueArr = e.Data
            Catch ex As Exception
                ReturnValueArr = ex.Message
                ' Unlike the first handler, a failed read is also logged before the text check.
                DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType().ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex, "")
            End Try
            If ReturnValueArr <> "" AndAlso InStr(ReturnValueArr.ToLower, "exception", CompareMethod.Text) <= 0 Then

                ReturnValueArr = UnCompressData(ReturnValueArr, KeyAuth)

                lstRet = Nothing
                Try
                    ' If deserialization fails, the error only goes to the console and lstRet
                    ' stays Nothing, so the loop below throws and control passes to the outer
                    ' Catch and Finally.
                    lstRet = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of PriceFundAdvanceItem))(ReturnValueArr)
                Catch eex As Exception
                    Console.WriteLine(eex.Message)
                End Try
                RaiseEvent GetDateTimeServer()
                For i = 0 To lstRet.Count - 1
                    Dim objRows As PriceFundAdvanceItem = lstRet(i)
                    ' Values are pushed by their inner key through SetValueToList; the symbol key
                    ' itself is only tested for being blank.
                    For Each strSymbol As String In objRows.Keys
                        If strSymbol <> "" Then
                            Dim dictItems As Dictionary(Of String, RawFundData) = objRows(strSymbol)
                            For Each strKey As String In dictItems.Keys
                                Dim objItem As RawFundData = dictItems(strKey)
                                SetValueToList(strKey, objItem.Value)
                            Next
                            ' The active symbol is redrawn after each non-blank symbol entry, not
                            ' once per reply.
                            oPages.ActiveSymbol.RefreshTextData(Me)
                        Else
                            ' A blank symbol clears the text of item i in every grid column, using
                            ' the list position i as the item index.
                            For j As Integer = 0 To oGridList.Columns.Count - 1
                                oGridList.Columns(j).Items(i).Text = ""
                            Next
                        End If
                    Next
                Next

            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType().ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex, "")
        Finally
            ' Same completion sequence as the first service's handler, so either reply leaves the
            ' control in the same ready state.
            If Not oPages Is Nothing AndAlso Not oPages.ActiveSymbol Is Nothing Then
                RaiseEvent ItemChange(oPages.ListOfSymbols.IndexOf(oPages.ActivePage), oPages.ActiveSymbol.Symbol, oPages.ActiveSymbol.Row - 1)
            End If
            If Not oPages Is Nothing AndAlso Not oPages.ActiveSymbol Is Nothing Then
                RaiseEvent LoadComplete(oPages.ActiveSymbol.Symbol, "FUND")
            Else
                RaiseEvent LoadComplete("", "FUND")
            End If
            SetDisplayPOPC()
            ReCheckDictColumnGetWS(oPages.ActiveSymbol)
            RaiseEvent Disableloading()
            bIsKeyDown = False
            bGetWs = True
        End Try
    End Sub

#End Region
#End Region

End Class
