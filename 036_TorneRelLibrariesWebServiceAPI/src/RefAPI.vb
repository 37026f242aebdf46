' Wraps RestSharp to send one HTTP request per call to a base URL plus an optional route, carrying
' stored headers and either parameters or a raw body. Each outcome is reported through the
' GetDataValueAsyncCompleted event as ApiCallEventArgs. Callers set properties and parameters
' first, then call either GetDataValue, which can be awaited and returns the body text, or
' GetDataValueAsync, which reports its result only through the event. Both rebuild the RestClient
' from the current settings and cancel the previous call's token source. The bearer token, secret
' key and user-agent suffix live in module-level fields that all instances share.
Imports RestSharp
Imports Newtonsoft.Json.Linq
Imports System.Threading

''' <summary>
''' Result of one request: Content is the raw body, Data is the text of the top-level "data" JSON
''' property or Nothing, and ErrorMessage is filled only on failure.
''' </summary>
Public Class ApiCallEventArgs
    Inherits EventArgs

    Public Property IsSuccess As Boolean
    Public Property Content As String = ""
    Public Property ErrorMessage As String = ""
    Public Property Data As String = ""
End Class

Public Class RefAPI

    Public Event GetDataValueAsyncCompleted As GetDataValueAsyncCompletedEventHandler
    Public Delegate Sub GetDataValueAsyncCompletedEventHandler(ByVal sender As Object, ByVal e As ApiCallEventArgs)

    ''' <summary>
    ''' Prefix placed before the shared user-agent text when UserAgent is read.
    ''' </summary>
    Private strVersion As String = "tordanoStockPickUp Fund API/1.0"
    Private oClient As RestClient = Nothing
    Private oProxy As System.Net.IWebProxy = Nothing
    ''' <summary>
    ''' Seconds; zero or negative means no client timeout, see CreateRestClient.
    ''' </summary>
    Private intTimeout As Integer = 0
    Private bKeepAlive As Boolean = True
    Private strAcceptHeader As String = "application/json"
    Private strUrl As String = ""

    ''' <summary>
    ''' Backed by a module-level field, so every RefAPI instance reads and writes the same token; it
    ''' is sent as an Authorization Bearer header when not empty.
    ''' </summary>
    Public Property BearerToken As String
        Get
            Return strBearerToken
        End Get

        Set(value As String)
            strBearerToken = value
        End Set
    End Property


    ''' <summary>
    ''' Shared module-level value, sent as a Secret-Key header when not empty.
    ''' </summary>
    Public Property SecretKey As String
        Get
            Return strSecretKey
        End Get

        Set(value As String)
            strSecretKey = value
        End Set
    End Property

    Public Property Version As String
        Get
            Return strVersion
        End Get
        Set(value As String)
            strVersion = value
        End Set
    End Property

    ''' <summary>
    ''' Base address used when a request is given no explicit URL; it is stored trimmed.
    ''' </summary>
    Public Property Url As String
        Get
            Return strUrl
        End Get
        Set(value As String)
            strUrl = value.Trim()
        End Set
    End Property

    Public Property AcceptHeader As String
        Get
            Return strAcceptHeader
        End Get
        Set(value As String)
            strAcceptHeader = value
        End Set
    End Property

    ''' <summary>
    ''' When False, each request carries Connection: close.
    ''' </summary>
    Public Property KeepAlive As Boolean
        Get
            Return bKeepAlive

        End Get
        Set(value As Boolean)
            bKeepAlive = value
        End Set
    End Property

    ''' <summary>
    ''' Reading joins Version and the shared user-agent text with a space, e.g. Version "Api/1.0"
    ''' and "Tool" give "Api/1.0 Tool"; writing sets only the shared suffix.
    ''' </summary>
    Public Property UserAgent As String
        Get
            Return strVersion & " " & strUserAgent
        End Get
        Set(value As String)
            strUserAgent = value
        End Set
    End Property

    Public Property Timeout As Integer
        Get
            Return intTimeout
        End Get
        Set(value As Integer)
            intTimeout = value
        End Set
    End Property

    ''' <summary>
    ''' Handed to each newly built RestClient, so a change applies from the next request.
    ''' </summary>
    Public Property Proxy As System.Net.IWebProxy
        Get
            Return oProxy
        End Get
        Set(value As System.Net.IWebProxy)
            oProxy = value
        End Set
    End Property

    ''' <summary>
    ''' Pending request parameters, kept across requests until ClearParameters; keys are unique and
    ''' later values replace earlier ones.
    ''' </summary>
    Private oParameters As New Dictionary(Of String, String)()
    ''' <summary>
    ''' When set, this text is sent as the request body and stops the dictionary parameters from
    ''' being added for methods that would otherwise put them in the body.
    ''' </summary>
    Private strRawBody As String = Nothing
    Private strBodyContentType As String = "application/json"
    ''' <summary>
    ''' Token source of the most recent request, replaced under oCtsLock by each new call.
    ''' </summary>
    Private oCts As CancellationTokenSource = Nothing
    Private oCtsLock As Object = New Object()

    Public Sub New()
        Try
            ClearParameters()

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    Public Sub ClearParameters()
        oParameters.Clear()
        strRawBody = Nothing
    End Sub

    ''' <summary>
    ''' Adding an existing key again overwrites its value rather than adding a second entry.
    ''' </summary>
    Public Sub AddParameter(ByVal key As String, ByVal value As String)
        If oParameters.ContainsKey(key) Then
            oParameters(key) = value
        Else
            oParameters.Add(key, value)
        End If
    End Sub

    ''' <summary>
    ''' Stays in effect for later requests until ClearParameters resets it; the content type is also
    ''' sent as the Content-Type header.
    ''' </summary>
    Public Sub SetRawBody(ByVal body As String, Optional ByVal contentType As String = "application/json")
        strRawBody = body
        strBodyContentType = contentType
    End Sub

    Private Sub CreateRestClient(Optional ByVal oWebProxy As System.Net.IWebProxy = Nothing)
        Try

            Dim tsTimeout As TimeSpan
            ' E.g. 30 gives a 30 second timeout, while 0 gives a -1 ms span, which means waiting
            ' without limit.
            If intTimeout > 0 Then
                tsTimeout = TimeSpan.FromSeconds(CDbl(intTimeout))
            Else
                tsTimeout = TimeSpan.FromMilliseconds(-1)
            End If

            Dim options As New RestClientOptions(Url) With {
                .Proxy = oWebProxy,
                .ThrowOnAnyError = False,
                .Timeout = tsTimeout
            }

            ' The new client is assigned before the old one is disposed, so the field never refers
            ' to a disposed client.
            Dim oOldClient As RestClient = oClient
            oClient = New RestClient(options)
            If oOldClient IsNot Nothing Then oOldClient.Dispose()

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    <DebuggerStepThrough()>
    Public Async Function GetDataValue(Optional ByVal strTempUrl As String = "", Optional ByVal strRoute As String = "", Optional httpMethod As Method = Method.Get) As Task(Of String)
        Dim oCts As CancellationTokenSource

        ' Cancels the request that started last and installs a fresh source; the lock keeps
        ' concurrent calls from interleaving this swap. The local copy keeps this call bound to
        ' its own token after a later call replaces the field.
        SyncLock oCtsLock
            If Not Me.oCts Is Nothing Then
                Try
                    Me.oCts.Cancel()
                Catch
                End Try
            End If
            Me.oCts = New CancellationTokenSource()
            oCts = Me.oCts
        End SyncLock

        ' The client is rebuilt on each call so the current Url, Timeout and Proxy take effect.
        Call Me.CreateRestClient(Me.oProxy)
        If oClient Is Nothing Then Throw New InvalidOperationException("oClient RestClient is nothing")

        If String.IsNullOrEmpty(strTempUrl) AndAlso Not String.IsNullOrEmpty(Me.Url) Then
            strTempUrl = Me.Url
        End If

        ' Joins the parts with exactly one slash, e.g. "api/v1/" and "items" give "api/v1/items";
        ' TrimEnd removes every trailing slash.
        If Not String.IsNullOrEmpty(strRoute) Then
            If strTempUrl.EndsWith("/") Then strTempUrl = strTempUrl.TrimEnd("/"c)
            If Not strRoute.StartsWith("/") Then strRoute = "/" & strRoute
            strTempUrl &= strRoute
        End If

        Dim oRequest As New RestRequest(strTempUrl, httpMethod)
        oRequest.AddHeader("Accept", Me.AcceptHeader)
        If Not String.IsNullOrEmpty(Me.BearerToken) Then
            oRequest.AddHeader("Authorization", "Bearer " & Me.BearerToken)
        End If

        If Not String.IsNullOrEmpty(Me.SecretKey) Then
            oRequest.AddHeader("Secret-Key", Me.SecretKey)
        End If

        If Not String.IsNullOrEmpty(Me.UserAgent) Then oRequest.AddHeader("User-Agent", Me.UserAgent)
        If Not Me.KeepAlive Then oRequest.AddHeader("Connection", "close")

        If oParameters IsNot Nothing Then
            For Each oParam In oParameters
                ' GET and POST send parameters as query or form fields; other methods add them
                ' with RestSharp's default type, and only when no raw body is set.
                If httpMethod = Method.[Get] OrElse httpMethod = Method.Post Then
                    oRequest.AddParameter(oParam.Key, oParam.Value, ParameterType.GetOrPost)
                ElseIf String.IsNullOrEmpty(Me.strRawBody) Then
                    oRequest.AddParameter(oParam.Key, oParam.Value)
                End If
            Next
        End If

        If Not String.IsNullOrEmpty(Me.strRawBody) Then
            oRequest.AddHeader("Content-Type", Me.strBodyContentType)
            oRequest.AddParameter(Me.strBodyContentType, Me.strRawBody, ParameterType.RequestBody)
        End If

        ' The token is checked only before the blocking Execute starts, so cancellation cannot
        ' stop a request already under way; ConfigureAwait(False) lets the rest, including the
        ' event, run on a thread-pool thread.
        Dim oResponse As RestResponse = Await Task.Run(Function()
                                                           oCts.Token.ThrowIfCancellationRequested()
                                                           Return Me.oClient.Execute(oRequest)
                                                       End Function).ConfigureAwait(False)
        Dim strContent As String = oResponse.Content
        Dim strData As String = Nothing

        If Not String.IsNullOrWhiteSpace(strContent) Then
            Dim oJson As JObject = Nothing
            ' Non-JSON bodies, or bodies whose top level is not an object, fail to parse and are
            ' ignored, leaving Data as Nothing.
            Try
                oJson = JObject.Parse(strContent)
            Catch ex As Exception

            End Try

            If oJson IsNot Nothing AndAlso oJson("data") IsNot Nothing Then
                strData = oJson("data").ToString()
            End If
        End If

        Dim oReturnArgs As New ApiCallEventArgs() With {
        .IsSuccess = oResponse.IsSuccessful,
        .Content = strContent,
        .Data = strData,
        .ErrorMessage = If(oResponse.IsSuccessful, Nothing, oResponse.ErrorMessage)
        }
        ' Raised before returning, so handlers run before the awaiting caller resumes.
        Call RaiseApiCompleted(oReturnArgs)
        ' The raw body is returned whether or not the status was successful; failures show only in
        ' the event's IsSuccess and ErrorMessage, while exceptions thrown above reach the caller.
        Return strContent
    End Function

    <DebuggerStepThrough()>
    Public Async Sub GetDataValueAsync(Optional ByVal strTempUrl As String = "", Optional ByVal strRoute As String = "", Optional httpMethod As Method = Method.Get)
        Try

            Dim oCts As CancellationTokenSource

            SyncLock oCtsLock
                If Not Me.oCts Is Nothing Then
                    Try
                        Me.oCts.Cancel()
                    Catch ex As Exception
                    End Try
                End If
                Me.oCts = New CancellationTokenSource()
                oCts = Me.oCts
            End SyncLock

            Call Me.CreateRestClient(Me.oProxy)
            If oClient Is Nothing Then Throw New InvalidOperationException("oClient RestClient is nothing")

            If String.IsNullOrEmpty(strTempUrl) AndAlso Not String.IsNullOrEmpty(Me.Url) Then
                strTempUrl = Me.Url
            End If

            If Not String.IsNullOrEmpty(strRoute) Then
                If strTempUrl.EndsWith("/") Then strTempUrl = strTempUrl.TrimEnd("/"c)
                If Not strRoute.StartsWith("/") Then strRoute = "/" & strRoute
                strTempUrl &= strRoute
            End If

            Dim oRequest As New RestRequest(strTempUrl, httpMethod)
            oRequest.AddHeader("Accept", Me.AcceptHeader)

            If Not String.IsNullOrEmpty(Me.BearerToken) Then
                oRequest.AddHeader("Authorization", "Bearer " & Me.BearerToken)
            End If

            If Not String.IsNullOrEmpty(Me.SecretKey) Then
                oRequest.AddHeader("Secret-Key", Me.SecretKey)
            End If

            If Not String.IsNullOrEmpty(Me.UserAgent) Then oRequest.AddHeader("User-Agent", Me.UserAgent)
            If Not Me.KeepAlive Then oRequest.AddHeader("Connection", "close")

            If oParameters IsNot Nothing Then
                For Each oParam In oParameters
                    ' Unlike GetDataValue, GET and DELETE put parameters in the query string, and
                    ' POST adds them with the default type unless a raw body is set.
                    If httpMethod = Method.[Get] OrElse httpMethod = Method.Delete Then
                        oRequest.AddParameter(oParam.Key, oParam.Value, ParameterType.QueryString)
                    ElseIf String.IsNullOrEmpty(Me.strRawBody) Then
                        oRequest.AddParameter(oParam.Key, oParam.Value)
                    End If
                Next
            End If

            If Not String.IsNullOrEmpty(Me.strRawBody) Then
                oRequest.AddHeader("Content-Type", Me.strBodyContentType)
                oRequest.AddParameter(Me.strBodyContentType, Me.strRawBody, ParameterType.RequestBody)
            End If

            ' The token goes to ExecuteAsync, so a newer call's cancellation can reach this
            ' request while it runs; awaiting without ConfigureAwait resumes on the caller's
            ' synchronization context when one exists.
            Dim oResponse As RestResponse = Await Me.oClient.ExecuteAsync(oRequest, oCts.Token)
            Dim strContent As String = oResponse.Content
            Dim strData As String = Nothing

            If Not String.IsNullOrWhiteSpace(strContent) Then
                Dim oJson As JObject = Nothing
                Try
                    oJson = JObject.Parse(strContent)
                Catch ex As Exception

                End Try

                If oJson IsNot Nothing AndAlso oJson("data") IsNot Nothing Then
                    strData = oJson("data").ToString()
                End If
            End If

            Dim oReturnArgs As New ApiCallEventArgs() With {
            .IsSuccess = oResponse.IsSuccessful,
            .Content = strContent,
            .Data = strData,
            .ErrorMessage = If(oResponse.IsSuccessful, Nothing, oResponse.ErrorMessage)
            }
            Call RaiseApiCompleted(oReturnArgs)

        Catch ex As Exception
            ' Content is Nothing and Data keeps its empty default here.
            Dim oReturnArgs As New ApiCallEventArgs() With {
                .IsSuccess = False,
                .Content = Nothing,
                .ErrorMessage = ex.Message
            }
            RaiseApiCompleted(oReturnArgs)
        End Try

    End Sub

    ''' <summary>
    ''' Single point for raising the completion event; handlers run synchronously on the current
    ''' thread.
    ''' </summary>
    Private Sub RaiseApiCompleted(ByVal args As ApiCallEventArgs)
        RaiseEvent GetDataValueAsyncCompleted(Me, args)
    End Sub


End Class
