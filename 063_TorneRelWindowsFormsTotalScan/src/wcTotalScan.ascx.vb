' Receives asynchronous web-service replies that load indicator parameters and information texts,
' retries failed calls up to a limit, and then feeds the decoded data into the control's setup. A
' parameter reply is checked, decompressed in InitialIndicatorParameter, applied through
' SetParameter and LoadConditions, and then the special symbol group request is started. An
' information reply is parsed on a BackgroundWorker into dictInformations. The retry counters and
' busy flags are fields shared with the request methods. Option Compare Text makes the = tests and
' InStr calls below compare case-insensitively.
Option Compare Text
Imports TorneRel.Libraries.WebService
Partial Public Class wcTotalScan
    Inherits System.Windows.Forms.UserControl

#Region "Global Variable & Loading"

    'This event will be raise when web service already finished working

    'when web service finished working
    Private Sub wsGetParameter_ReturnValueCompleted(ByVal sender As Object, ByVal e As wsRef.ReturnValueCompletedEventArgs) Handles wsGetParameter.ReturnValueCompleted
        Dim strRet As String = ""
        Dim bError As Boolean = False
        Try
            ' Reading e.Result can throw if the call itself failed. In that case strRet stays
            ' empty, the error is logged and the call is treated as an error reply.
            Try
                ' The call failed when reading e.Result throws; it counts as an error even though
                ' strRet stays empty.
                strRet = e.Result
            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
                bError = True
            End Try

            ' A reply containing "exception" or "error" anywhere is treated as a failure text. An
            ' empty reply with no exception is not an error and goes on to the completion steps.
            If Not strRet = "" Then
                If InStr(strRet.ToLower, "exception") <= 0 AndAlso InStr(strRet.ToLower, "error") <= 0 Then
                    bError = False
                ElseIf Not strRet = "" Then
                    bError = True
                End If
            End If

            If bError Then
                ' Each failed reply adds one to the counter. With intMaxGetParamNumber = 3 and the
                ' counter starting at 0, errors 1 to 3 each trigger a new request. The fourth
                ' error falls through to the same completion steps as a good reply.
                intGetParamNumber += 1
                If intGetParamNumber <= intMaxGetParamNumber Then
                    bGetParamAction = False
                    GetWebServiceParameter()
                    Return
                End If
            End If

            ' The host is told loading finished before parsing starts, so it can drop its loading
            ' state even if parsing later fails.
            RaiseEvent LoadComplete("", "SET")
            RaiseEvent Disableloading()

            bGetParamAction = False

            If Not strRet = "" Then
                ' strIndicatorParameter keeps the reply in its compressed form; only the local
                ' copy is decompressed.
                strIndicatorParameter = strRet
                InitialIndicatorParameter(strRet)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    Private Sub InitialIndicatorChangedName(ByVal strRet As String)
        Dim strValue() As String = Nothing
        Dim strIndicatorNew() As String = Nothing
        Dim strIndicatorOld() As String = Nothing
        Dim strRetNew As String = ""
        Dim strRetOld As String = ""

        Try
            ' The flag makes the decoding run only once. Every later call skips straight to
            ' requesting the parameters.
            If Not bInitialIndicatorChangedName Then
                bInitialIndicatorChangedName = True

                ' The reply is compressed text that is unpacked with the KeyAuth passphrase before
                ' it is split.
                Dim StringCompressor As New Libraries.Compression.CompressString(System.Text.Encoding.GetEncoding("utf-8"))
                StringCompressor.Passphrase = KeyAuth
                StringCompressor.Compressed = strRet
                strRet = StringCompressor.UnCompressed

                If Not strRet = "" Then
                    strValue = Split(strRet, "|")
                    ' The text before "|" fills the old list and the text after it fills the new
                    ' list. For example, "a;b|c;d" gives arrIndicatorOld = {a,b} and
                    ' arrIndicatorNew = {c,d}.
                    strRetOld = strValue(0).Trim
                    strRetNew = strValue(1).Trim

                    If Not strRetNew = "" AndAlso Not strRetOld = "" Then
                        strIndicatorOld = Split(strRetOld, ";")
                        strIndicatorNew = Split(strRetNew, ";")

                        ' The arrays are parallel: entry i of one matches entry i of the other.
                        ' When the two lists differ in length, the arrays are left as they were.
                        If strIndicatorNew.Length = strIndicatorOld.Length Then
                            arrIndicatorNew = Nothing
                            arrIndicatorOld = Nothing

                            ReDim arrIndicatorNew(strIndicatorNew.Length - 1)
                            ReDim arrIndicatorOld(strIndicatorOld.Length - 1)

                            For i As Integer = 0 To UBound(arrIndicatorNew)
                                arrIndicatorNew(i) = strIndicatorNew(i)
                                arrIndicatorOld(i) = strIndicatorOld(i)
                            Next
                        End If
                    End If
                End If
            End If
            ' The parameter request is issued after the lists are prepared, whether or not
            ' decoding produced anything. It is skipped only when an exception is caught.
            GetWebServiceParameter()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    Private Sub InitialIndicatorParameter(ByVal strRet As String)
        Try
            ' The reply is decompressed the same way as in InitialIndicatorChangedName.
            Dim StringCompressor As New Libraries.Compression.CompressString(System.Text.Encoding.GetEncoding("utf-8"))
            StringCompressor.Passphrase = KeyAuth
            StringCompressor.Compressed = strRet
            strRet = StringCompressor.UnCompressed
            ' The order matters: parameters are applied before the default criteria are loaded.
            ' The symbol group request and the GetCriteriaCompleted event follow only after the
            ' conditions exist.
            SetParameter(strRet)

            LoadConditions(strDefaultCriteria)

            GetWebServiceSpecialSymbolGroup()

            RaiseEvent GetCriteriaCompleted()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    Private Sub wsInformation_ReturnValueCompleted(ByVal sender As Object, ByVal e As wsRef.ReturnValueCompletedEventArgs) Handles wsInformation.ReturnValueCompleted
        Dim strRet As String = ""
        Dim bError As Boolean = False


        strRet = ""
        Try
            Try
                strRet = e.Result

            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
                bError = True
            End Try

            If Not strRet = "" Then
                If InStr(strRet.ToLower, "exception") <= 0 AndAlso InStr(strRet.ToLower, "error") <= 0 Then
                    bError = False
                ElseIf Not strRet = "" Then
                    bError = True
                End If
            End If

            If bError Then
                ' This uses the same retry scheme as the parameter reply, with its own counter and
                ' limit.
                intGetInfoNumber += 1
                If intGetInfoNumber <= intMaxGetInfoNumber Then
                    bGetInfoAction = False
                    GetSmartWsInformation()
                    Return
                End If
            End If

            ' Parsing runs on a BackgroundWorker so the UI thread is not held while the reply is
            ' split. The reply text is passed in as the worker's argument.
            If Not bError AndAlso (Not InStr(strRet.ToLower, "exception") > 0 AndAlso Not InStr(strRet.ToLower, "error") > 0) Then
                Dim bgInitialInfo As New System.ComponentModel.BackgroundWorker()
                AddHandler bgInitialInfo.DoWork, AddressOf bgInitialInfo_DoWork
                AddHandler bgInitialInfo.RunWorkerCompleted, AddressOf bgInitialInfo_RunWorkerCompleted
                bgInitialInfo.RunWorkerAsync(strRet)

            End If
            ' The busy flag is cleared on every path except the retry, which clears it before
            ' re-requesting.
            bGetInfoAction = False
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' The 0092 reply holds the information texts as "name;text|name;text"; they are kept by name
    ''' for the condition forms. A repeated name keeps its first text.
    ''' </summary>
    Private Sub bgInitialInfo_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        ' The dictionary is built locally and assigned only at the end, so dictInformations is
        ' swapped for a complete dictionary in one step.
        Dim dict As New Dictionary(Of String, String)
        Try
            For Each strRow As String In Split(CStr(e.Argument), "|")
                ' The limit of 2 keeps any later ";" inside the text. For example, "RSI;a;b" gives
                ' the key "RSI" with the text "a;b". Rows with no ";" or an empty name are
                ' skipped.
                Dim arr() As String = Split(strRow, ";", 2)
                If arr.Length = 2 AndAlso arr(0) <> "" AndAlso Not dict.ContainsKey(arr(0)) Then dict.Add(arr(0), arr(1))
            Next
            dictInformations = dict
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    Private Sub bgInitialInfo_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            ' Each reply creates its own worker, so the worker is disposed here once it has
            ' finished.
            Dim bg As System.ComponentModel.BackgroundWorker = sender
            bg.Dispose()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' These delegates give the signatures of the events the control raises to its host, such as
    ''' LoadComplete and GetCriteriaCompleted used above.
    ''' </summary>
    Public Delegate Sub ActivatedEventHandler()
    Public Delegate Sub AddCriteriaEventHandler(ByVal oCriteria As clsCriteria)
    Public Delegate Sub DisableloadingEventHandler()
    Public Delegate Sub DisplayWindowManageMyFavoriteEventHandler()
    Public Delegate Sub DoubleClickColumnEventHandler(ByVal strSymbol As String, ByVal Row As Integer, ByVal Col As Integer, ByVal strColName As String)
    Public Delegate Sub DragEventHandler(ByVal strSymbol As String, ByVal oColor As System.Drawing.Color)
    Public Delegate Sub EnableLoadingEventHandler()
    Public Delegate Sub GetCriteriaCompletedEventHandler()
    Public Delegate Sub GetDateTimeServerEventHandler()
    Public Delegate Sub HideInitializingLabelHandler()
    Public Delegate Sub InitialCriteriaHandler()
    Public Delegate Sub InitialResizeColumnWidthHandler(ByVal oListOfColumnText As List(Of String))
    Public Delegate Sub ItemChangeEventHandler()
    Public Delegate Sub LoadCompleteEventHandler(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Delegate Sub MouseLeaveColumnEventHandler(ByVal bTooltimActive As Boolean)
    Public Delegate Sub MouseOverColumnEventHandler(ByVal strColumn As String)
    Public Delegate Sub OpenHelpOnlineEventHandler()
    Public Delegate Sub OpenWithEventHandler(ByVal strSymbol As String)
    Public Delegate Sub OpenWithRankingEventHandler(ByVal strRet As String, ByVal oSymbolType As enumSymbolType)
    Public Delegate Sub ReCheckMyFavoriteForGetWebServiceEventHandler(ByVal strCurFavorite As String)
    Public Delegate Sub RemoveCriteriaEventHandler(ByVal oCriteria As clsCriteria)
    Public Delegate Sub SelectProfileChangeEventHandler(ByVal oCriteria As clsCriteria)
    Public Delegate Sub SendErrorMsgEventHandler(ByVal strMethodName As String, ByVal strErrorMsg As String)
    Public Delegate Sub SetDisplayCriteriaEventHandler(ByVal strRet As String)
    Public Delegate Sub StartGetWsEventHandler(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Delegate Sub StartInitialFavoriteForDisplayConditionSettingEventHandler()

End Class
