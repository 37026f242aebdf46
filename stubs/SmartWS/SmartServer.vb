Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Threading

' Stands in for: the vendor's web server on the portal host. One HttpListener on 127.0.0.1 serves
' the SOAP service (/SmartWS/Service.asmx, and as the template service /SmartWSTemplate/Service.asmx) and the REST fund API (/FundAPI/<route>); a
' RealtimeFeed serves the broadcast port. A GET of /news/... is a news story (NewsPage); of a fund's
' fact-sheet address (funds.txt) the placeholder data/factsheet.pdf; any other
' GET is a portal page, answered from data/pages (a folder's address from its index.html; the Bank
' Rate pages' table from data/rates.txt, BankRates; the company pages' tables, CompanyPages and
' StockFocus).
Public Class SmartServer

    Public Const ServicePath As String = "/SmartWS/Service.asmx"
    Public Const TemplateServicePath As String = "/SmartWSTemplate/Service.asmx"
    Public Const FundApiPath As String = "/FundAPI/"
    Public Const ConfigPath As String = "/SmartPortal/Config.asp"

    Private ReadOnly oListener As New HttpListener()
    Public ReadOnly Feed As RealtimeFeed
    Private ReadOnly intRealtimePort As Integer

    Public Sub New(ByVal intPort As Integer, ByVal intRealtimePort As Integer)
        oListener.Prefixes.Add("http://127.0.0.1:" & intPort & "/")
        oListener.Prefixes.Add("http://localhost:" & intPort & "/")
        Feed = New RealtimeFeed(intRealtimePort)
        Me.intRealtimePort = intRealtimePort
    End Sub

    Public Sub Start()
        oListener.Start()
        Feed.Start()
        Dim oThread As New Thread(AddressOf AcceptLoop) With {.IsBackground = True}
        oThread.Start()
    End Sub

    Public Sub [Stop]()
        Feed.Stop()
        ' Stopped first: under Mono a listener only closed stays IsListening, and AcceptLoop spins.
        oListener.Stop()
        oListener.Close()
    End Sub

    Private Sub AcceptLoop()
        While oListener.IsListening
            Try
                Dim oContext As HttpListenerContext = oListener.GetContext()
                ThreadPool.QueueUserWorkItem(Sub() Answer(oContext))
            Catch ex As Exception
                If Not oListener.IsListening Then Exit While
            End Try
        End While
    End Sub

    Private Sub Answer(ByVal oContext As HttpListenerContext)
        RealtimeFeed.Current = Feed
        Try
            Dim strPath As String = oContext.Request.Url.AbsolutePath
            Dim strStory As String = If(oContext.Request.HttpMethod = "GET" AndAlso strPath.StartsWith(NewsPage.StoryPath, StringComparison.OrdinalIgnoreCase), NewsPage.Content(strPath), Nothing)
            If (String.Equals(strPath, ServicePath, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(strPath, TemplateServicePath, StringComparison.OrdinalIgnoreCase)) AndAlso oContext.Request.HttpMethod = "POST" Then
                SoapService.Answer(oContext)
            ElseIf String.Equals(strPath, ConfigPath, StringComparison.OrdinalIgnoreCase) Then
                Reply(oContext, 200, "text/html", ConfigPage.Content(oContext.Request, intRealtimePort))
            ElseIf strPath.StartsWith(FundApiPath, StringComparison.OrdinalIgnoreCase) Then
                RestApi.Answer(oContext, strPath.Substring(FundApiPath.Length).Trim("/"c))
            ElseIf oContext.Request.HttpMethod = "GET" AndAlso Funds.All().Any(Function(f) String.Equals(f(14), strPath, StringComparison.OrdinalIgnoreCase)) Then
                ' A fund's fact sheet, at the address funds.txt gives it: the placeholder document data/factsheet.pdf.
                Reply(oContext, 200, "application/pdf", File.ReadAllBytes(Path.Combine(DataStore.Folder, "factsheet.pdf")))
            ElseIf strStory IsNot Nothing Then
                Reply(oContext, 200, "text/html", strStory)
            ElseIf oContext.Request.HttpMethod = "GET" AndAlso File.Exists(PagePath(strPath)) Then
                ' A portal page: data/pages/<path>, each {name} the request's query parameter name
                ' ({rates}: the Bank Rate table of the query's type; {consensus}, {statement}: the
                ' company page's table of the query's symbol; {symbol}: the query's symbol, or its
                ' com_id's; {overview}, {factsheet} ...: the Stock Focus page's table of that symbol).
                Reply(oContext, 200, "text/html", Regex.Replace(File.ReadAllText(PagePath(strPath)), "\{(\w+)\}", Function(m) PageValue(m.Groups(1).Value, oContext.Request.QueryString)))
            Else
                Reply(oContext, 404, "text/plain", "WS_ERROR: no page " & strPath)
            End If
        Catch ex As Exception
            Try
                Reply(oContext, 500, "text/plain", "WS_ERROR: " & ex.Message)
            Catch
            End Try
        Finally
            RealtimeFeed.Current = Nothing
        End Try
    End Sub

    ''' <summary>A page's {name}: the query parameter of that name, or the table that it names.</summary>
    Private Shared Function PageValue(ByVal strName As String, ByVal oQuery As Specialized.NameValueCollection) As String
        Select Case strName
            Case "rates" : Return BankRates.Table(oQuery("type"))
            Case "consensus" : Return CompanyPages.Consensus(oQuery("symbol"))
            Case "statement" : Return CompanyPages.AnnualStatement(oQuery("symbol"))
            Case "symbol" : Return CompanyPages.SymbolOf(oQuery)
            Case "sign_history" : Return StockFocus.SignHistory(CompanyPages.SymbolOf(oQuery))
            Case "security_statistic" : Return StockFocus.SecurityStatistic(CompanyPages.SymbolOf(oQuery))
            Case "financial" : Return StockFocus.Financial(CompanyPages.SymbolOf(oQuery))
            Case "investment" : Return StockFocus.Investment(CompanyPages.SymbolOf(oQuery))
            Case "factsheet" : Return StockFocus.FactSheet(CompanyPages.SymbolOf(oQuery))
            Case "overview" : Return StockFocus.Overview(CompanyPages.SymbolOf(oQuery))
            Case "director" : Return StockFocus.Director(CompanyPages.SymbolOf(oQuery))
            Case "holder" : Return StockFocus.Holder(CompanyPages.SymbolOf(oQuery))
            Case "right_benefit" : Return StockFocus.RightBenefit(CompanyPages.SymbolOf(oQuery))
            Case "paidup_capital" : Return StockFocus.PaidUpCapital(CompanyPages.SymbolOf(oQuery))
        End Select
        Return If(oQuery(strName), "")
    End Function

    ''' <summary>data/pages/<path>; a folder's address (ending in "/", as the portal's own MainWeb) is its index.html.</summary>
    Private Shared Function PagePath(ByVal strPath As String) As String
        If strPath.EndsWith("/") Then strPath &= "index.html"
        Return Path.Combine(DataStore.Folder, "pages", Uri.UnescapeDataString(strPath).TrimStart("/"c))
    End Function

    Public Shared Sub Reply(ByVal oContext As HttpListenerContext, ByVal intStatus As Integer, ByVal strContentType As String, ByVal strBody As String)
        Reply(oContext, intStatus, strContentType, New Text.UTF8Encoding(False).GetBytes(strBody))
    End Sub

    Public Shared Sub Reply(ByVal oContext As HttpListenerContext, ByVal intStatus As Integer, ByVal strContentType As String, ByVal bytBody As Byte())
        oContext.Response.StatusCode = intStatus
        oContext.Response.ContentType = strContentType
        oContext.Response.ContentLength64 = bytBody.Length
        oContext.Response.OutputStream.Write(bytBody, 0, bytBody.Length)
        oContext.Response.Close()
    End Sub

End Class
