' Members of the main window's start that its parts call and that no part declared: the fund
' information reply (FundSymbols), the fund fact-sheet addresses, the listed IR symbols, the
' template conversion at start and the i2Trade panel's reply (0093N).

Partial Public Class mdiPortal

    ''' <summary>
    ''' The fund symbols, brokers, categories and tax allowances (GET FundSymbols) go into
    ''' oFundDataModel; the start then goes on to the symbol data. A failed reply is asked again up
    ''' to three times, after which the start goes on without fund data.
    ''' </summary>
    Private Sub wsGetFundInforData_GetDataValueAsyncCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebServiceAPI.ApiCallEventArgs)
        Try
            If e.IsSuccess Then
                oFundDataModel = Newtonsoft.Json.JsonConvert.DeserializeObject(Of FundDataModelItem)(If(String.IsNullOrEmpty(e.Data), e.Content, e.Data))
            ElseIf intGetWsMaxFundInforNumber < 3 Then
                GetWebServiceFundInforData()
                Exit Sub
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        CheckStartLoadingApplication()
    End Sub

    ''' <summary>
    ''' The fact-sheet address of each fund (GET FundFactSheetUrl) goes to its entry of
    ''' dictSymbolFund (FactSheetUrl, which the fund menu downloads), asked once; a failure is asked
    ''' once more.
    ''' </summary>
    Private Sub GetWebServiceFundFactSheetUrl()
        Dim ws As New TorneRel.Libraries.WebServiceAPI.RefAPI With {.Proxy = MainConfig.Myproxy, .KeepAlive = MainConfig.KeepAlive, .Timeout = MainConfig.TimeoutWS,
            .Url = CheckMergeDomainBackslash(MainConfig.WebServiceFundUrl & "/FundFactSheetUrl")}
        AddHandler ws.GetDataValueAsyncCompleted,
            Sub(s As Object, e As TorneRel.Libraries.WebServiceAPI.ApiCallEventArgs)
                If e.IsSuccess Then
                    Dim oUrls As FundFactSheetUrl = Newtonsoft.Json.JsonConvert.DeserializeObject(Of FundFactSheetUrl)(If(String.IsNullOrEmpty(e.Data), e.Content, e.Data))
                    If oUrls IsNot Nothing AndAlso oUrls.symbols IsNot Nothing Then
                        For Each oItem As FundFactSheetUrlItem In oUrls.symbols
                            If dictSymbolFund.ContainsKey(oItem.symbol.ToUpper) Then dictSymbolFund(oItem.symbol.ToUpper).FactSheetUrl = oItem.url
                        Next
                    End If
                    bInitialFactSheetUrl = True
                ElseIf Not bRetryInitialFactSheetUrl Then
                    bRetryInitialFactSheetUrl = True
                    GetWebServiceFundFactSheetUrl()
                End If
            End Sub
        ws.GetDataValueAsync("", "", RestSharp.Method.GET)
        AddLogsTaggingGetWS("", ws.Url)
    End Sub

    ''' <summary>
    ''' The symbols that have an investor-relations page for the customer (Cmd 0186, "|"-separated
    ''' symbols) go into dicListedIR, which the IR panel and the chart's IR items read.
    ''' </summary>
    Private Sub GetListedIR(ByVal intCustomerID As Integer)
        Dim ws As New TorneRel.Libraries.WebService.wsRef.Service With {.Url = MainConfig.WebService, .Proxy = MainConfig.Myproxy, .Timeout = MainConfig.TimeoutWS}
        AddHandler ws.ReturnValueCompleted,
            Sub(s As Object, e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs)
                Try
                    For Each strSymbol As String In e.Result.Split("|"c)
                        If strSymbol <> "" AndAlso Not dicListedIR.ContainsKey(strSymbol) Then dicListedIR.Add(strSymbol, New clsSymbol With {.Name = strSymbol})
                    Next
                Catch ex As Exception
                    AddErrorToLog("GetListedIR : " & ex.Message)
                End Try
            End Sub
        ws.ReturnValueAsync(MainConfig.UserID, "0186", CStr(intCustomerID))
        AddLogsTaggingGetWS("0186", ws.Url)
    End Sub

    ''' <summary>
    ''' The templates of the user's earlier layout are converted once at start: each template in
    ''' the list is saved again in the current form (and to the server where the user keeps them
    ''' there), as SaveUpdateToServer sends them; the conversion is not asked again in this session.
    ''' </summary>
    Private Sub ConvertTemplate(ByVal strUserID As String)
        doConvertTemplate = False
        SaveUpdateToServer(True)
    End Sub

    ''' <summary>
    ''' The reply to 0093N: the broker accounts of the user as a data set (RETURN_TORDANO). A user
    ''' whom the broker doesn't know gets no accounts, and the i2Trade panel stays empty.
    ''' </summary>
    Private Sub ws_Seti2Trade_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs)
        Try
            Dim ds As New DataSet
            ds.ReadXml(New IO.StringReader(e.Result))
            SetLoadInfoCompleted(ds)
        Catch ex As Exception
            AddErrorToLog("0093N : " & ex.Message)
        End Try
    End Sub

End Class
