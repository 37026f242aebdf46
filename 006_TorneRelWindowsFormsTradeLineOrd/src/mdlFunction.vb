' Provides shared helpers for error reporting, date display and order lookup. Each helper catches
' its own exceptions. DetectErrorMsg sends the message and the stack trace text from
' GetErrorLineNumber to frmMainAppRef, and the other helpers call it from their Catch blocks.
' GetTradeLineOrder searches the symbol-keyed _dictTradeLineOrders declared in mdlMain.
Imports System.Globalization
Imports System.Reflection

Module mdlFunction


''' <summary>
''' Passing True asks for file and line details where symbols are available. The result is the whole
''' trimmed stack trace, not a single number, and is an empty string if building it fails.
''' </summary>
Public Function GetErrorLineNumber(oEx As Exception) As String
        Dim strErrorLineNo As String = ""
        Dim oTrace As StackTrace = Nothing
        Try
            oTrace = New StackTrace(oEx, True)
            strErrorLineNo = oTrace.ToString().Trim
        Catch ex As Exception
        End Try
        Return strErrorLineNo
End Function


    ''' <summary>
    ''' If parsing fails, the input comes back unchanged. If strDate contains a dash, the caller's
    ''' strFormat is replaced with the fixed format. Without a dash and with an empty strFormat, the
    ''' exact parse cannot succeed, so the input is returned as is.
    ''' </summary>
    Public Function GetCDate(ByVal strDate As String, Optional strFormat As String = "", Optional strDisplayFormat As String = "") As String
        Dim strResult As String = ""
        Dim oDate As Date = Nothing
        Try
            strResult = strDate
            If InStr(strDate, "-", CompareMethod.Text) > 0 Then
                strFormat = "yyyy-MM-dd HH:mm:ss"
            End If
            If strDisplayFormat = "" Then
                strDisplayFormat = "dd/MM/yyyy HH:mm:ss"
            End If
            If Date.TryParseExact(strDate, strFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, oDate) = True Then
                If strDisplayFormat <> "" Then
                    ' The date is rendered with oGlobalCulture (en-GB), not the machine's culture.
                    strResult = oDate.ToString(strDisplayFormat, oGlobalCulture)
                Else
                    strResult = oDate.ToString
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
        Return strResult
    End Function


''' <summary>
''' Nothing is reported until frmMainAppRef is set. Errors raised while reporting are swallowed so
''' they never escape back into the caller's Catch block.
''' </summary>
Public Sub DetectErrorMsg(strMethodName As String, oEx As Exception)
        Try
            If frmMainAppRef IsNot Nothing Then
                frmMainAppRef.SendErrorMsgToMainApp(strMethodName, oEx.Message & ", " & mdlFunction.GetErrorLineNumber(oEx))
            End If

        Catch ex As Exception
        End Try
    End Sub

''' <summary>
''' Returns Nothing when the symbol is absent or nothing matches. Within a pass, the first match in
''' dictionary order wins.
''' </summary>
Public Function GetTradeLineOrder(strSymbol As String, strLineStudyId As String, Price As Double, Vol As Decimal, strSide As String) As TradeLineOrderItem
        Dim oTradeLineOrderItem As TradeLineOrderItem = Nothing
        Try
            If _dictTradeLineOrders IsNot Nothing Then
                If _dictTradeLineOrders.ContainsKey(strSymbol) = True Then
                    '' Prefer order by Price + Vol + Side
                For Each oItem In _dictTradeLineOrders(strSymbol).Values
                        ' Prices are compared as two-decimal strings, so 10.004 and 10.001 both
                        ' become "10.00" and match. Volume and side must be exactly equal.
                        If oItem.price.ToString("#,##0.00") = Price.ToString("#,##0.00") AndAlso oItem.vol = Vol AndAlso oItem.side = strSide Then
                            oTradeLineOrderItem = oItem
                            Exit For
                        End If
                    Next

                    ' The fallback by line_study_id runs only when no price, volume and side match
                    ' was found.
                    If oTradeLineOrderItem Is Nothing Then
                        For Each oItem In _dictTradeLineOrders(strSymbol).Values
                            If oItem.line_study_id = strLineStudyId Then
                                oTradeLineOrderItem = oItem
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)
        End Try

        Return oTradeLineOrderItem
End Function


End Module
