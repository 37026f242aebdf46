' RefAPI sends one REST call per invocation and extracts the "data" member from a JSON object
' response. Each call first rebuilds the shared RestClient through CreateRestClient from Url,
' DefaultHeader, Authenticator and Proxy. It then builds a request from the per-request fields:
' AcceptHeader, BearerToken, UserAgent, KeepAlive, oParameters and strRawBody. Because all these
' are read when the call runs, they must be set beforehand. The public overload returns the data
' text or throws, while the private overload reports the same outcome through the
' GetDataValueAsyncCompleted event with an ApiCallEventArgs.
Imports System.Net
Imports System.Threading
Imports System.Threading.Tasks
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports RestSharp

Public Class RefAPI

    Public Sub New(ByVal myUrl As String)
        Url = myUrl
    End Sub

    Public Url As String = ""
    Public oParameters As Dictionary(Of String, String) = Nothing

    ''' <summary>
    ''' Disposes any previous oClient and replaces it with a new client built from the current field
    ''' values, so changes to DefaultHeader, Authenticator or Proxy take effect on the next request.
    ''' </summary>
    Public Function CreateRestClient(Optional ByVal oCallBack As Net.Security.RemoteCertificateValidationCallback = Nothing) As CookieContainer

        Dim cookiesContainer As Net.CookieContainer = Nothing

        Dim oClientOptions = New RestClientOptions(Url)

        'Default header
        If DefaultHeader IsNot Nothing Then
            ' Added to the client options, so this parameter accompanies every request made
            ' through the new client.
            oClientOptions.DefaultParameters.Add(DefaultHeader)
        End If


        'SET Credentials  ======================================================================

        oClientOptions.Authenticator = Authenticator
        oClientOptions.Proxy = Proxy


        If oClient IsNot Nothing Then
            oClient.Dispose()
        End If
        oClient = New RestClient(oClientOptions)

        Return cookiesContainer
    End Function

    ''' <summary>
    ''' Assigned only by CreateRestClient, which both GetDataValueAsync overloads call at the start
    ''' of every request.
    ''' </summary>
    Public oClient As RestClient = Nothing

    'SET Credentials  ======================================================================
    Public Authenticator As Authenticators.IAuthenticator
    Public Proxy As IWebProxy = Nothing 'Optional

    Public DefaultHeader As RestSharp.Parameter = Nothing

    ''' <summary>
    ''' Raised only by the private GetDataValueAsync overload, once per call, on success, on failure
    ''' and on exception.
    ''' </summary>
    Public Event GetDataValueAsyncCompleted As GetDataValueAsyncCompletedEventHandler


    Public Delegate Sub GetDataValueAsyncCompletedEventHandler(ByVal sender As Object, ByVal e As ApiCallEventArgs)


    ''' <summary>
    ''' Returns the text of the response's "data" member. It returns Nothing when the body is empty
    ''' or whitespace or has no "data" key. Any failure, including a non-success status or a body
    ''' that is not a JSON object, is rethrown as an Exception with the same message.
    ''' </summary>
    Public Async Function GetDataValueAsync(ByVal strApiMethod As String, RestMethod As RestSharp.Method, ByVal strRootUrl As String, Optional ByVal strUrl As String = Nothing) As Task(Of String)

        Try
            ' Left at its default value, so the request is never cancelled.
            Dim cancel As CancellationToken

            CreateRestClient(Nothing)

            If oClient Is Nothing Then
                Throw New InvalidOperationException("oClient RestClient is nothing")
            End If

            ' An empty root falls back to the Url given to the constructor.
            If String.IsNullOrEmpty(strRootUrl) AndAlso Not String.IsNullOrEmpty(Url) Then
                strRootUrl = Url
            End If

            ' Joins the parts with exactly one slash, e.g. root "v1/" and strUrl "items" become
            ' "v1" & "/items" = "v1/items"; TrimEnd removes every trailing slash, not just one.
            If Not String.IsNullOrEmpty(strUrl) Then
                If strRootUrl.EndsWith("/") = True Then strRootUrl = strRootUrl.TrimEnd("/"c)
                If strUrl.StartsWith("/") = False Then strUrl = "/" & strUrl
                strRootUrl = strRootUrl & strUrl
            End If


            Dim oRequest As RestSharp.RestRequest

            oRequest = New RestSharp.RestRequest(strRootUrl, RestMethod)
            oRequest.AddHeader("Accept", AcceptHeader)
            If Not String.IsNullOrEmpty(BearerToken) Then
                oRequest.AddHeader("Authorization", "Bearer " & BearerToken)
            End If
            If Not String.IsNullOrEmpty(UserAgent) Then
                oRequest.AddHeader("User-Agent", UserAgent)
            End If
            ' With KeepAlive False the server is asked to close the connection after this
            ' response.
            If Not KeepAlive Then
                oRequest.AddHeader("Connection", "close")
            End If


            If oParameters IsNot Nothing Then
                For Each para In oParameters
                    ' For Get and Delete, parameters go into the query string; e.g. {"id","5"}
                    ' yields ?id=5. For other methods they use the default parameter type, and
                    ' only when no raw body is set, so a raw body and these parameters are never
                    ' sent together.
                    If RestMethod = RestSharp.Method.Get OrElse RestMethod = Method.Delete Then
                        oRequest.AddParameter(para.Key, para.Value, ParameterType.QueryString)
                    Else
                        If String.IsNullOrEmpty(strRawBody) Then
                            oRequest.AddParameter(para.Key, para.Value)
                        End If
                    End If
                Next
            End If

            ' strBodyContentType serves both as the Content-Type header and as the body
            ' parameter's name.
            If Not String.IsNullOrEmpty(strRawBody) Then
                oRequest.AddHeader("Content-Type", strBodyContentType)
                oRequest.AddParameter(strBodyContentType, strRawBody, ParameterType.RequestBody)
            End If

            Dim task As Task(Of RestResponse) = oClient.ExecuteAsync(oRequest, cancel)

            Dim response As RestResponse = Await task


            If response.IsSuccessful Then
                Dim strJson As String = response.Content
                Dim strData As String = Nothing
                If Not String.IsNullOrWhiteSpace(strJson) Then
                    ' JObject.Parse throws on a JSON array or invalid JSON; that lands in the
                    ' Catch and is rethrown. For {"data":"abc"} the result is "abc"; an object
                    ' value comes back as its JSON text.
                    Dim jsonData As JObject = JObject.Parse(strJson)
                    If jsonData("data") IsNot Nothing Then
                        strData = jsonData("data").ToString
                    End If
                End If


                Return strData
            Else
                ' The message combines the HTTP status code with RestSharp's transport error text,
                ' which can be empty for a plain error status.
                Throw New Exception(
                    $"Error: {response.StatusCode} - {response.ErrorMessage}")
            End If


        Catch ex As Exception
            'ERROR
            Throw New Exception(ex.Message, ex)


        End Try

    End Function

    ''' <summary>
    ''' Builds the same request as the public overload but never throws to the caller. The outcome
    ''' is delivered only through GetDataValueAsyncCompleted, so callers must subscribe before
    ''' invoking it.
    ''' </summary>
    Private Async Sub GetDataValueAsync(ByVal strApiMethod As String, RestMethod As RestSharp.Method, ByVal strRootUrl As String, ByVal strUrl As String, ByVal strContentType As ContentTypeHeader)
        Dim args As ApiCallEventArgs

        Try
            Dim cancel As CancellationToken

            CreateRestClient(Nothing)

            If oClient Is Nothing Then
                Throw New InvalidOperationException("oClient RestClient is nothing")
            End If

            If String.IsNullOrEmpty(strRootUrl) AndAlso Not String.IsNullOrEmpty(Url) Then
                strRootUrl = Url
            End If

            If Not String.IsNullOrEmpty(strUrl) Then
                If strRootUrl.EndsWith("/") = True Then strRootUrl = strRootUrl.TrimEnd("/"c)
                If strUrl.StartsWith("/") = False Then strUrl = "/" & strUrl
                strRootUrl = strRootUrl & strUrl
            End If


            Dim oRequest As RestSharp.RestRequest

            oRequest = New RestSharp.RestRequest(strRootUrl, RestMethod)
            oRequest.AddHeader("Accept", AcceptHeader)
            If Not String.IsNullOrEmpty(BearerToken) Then
                oRequest.AddHeader("Authorization", "Bearer " & BearerToken)
            End If
            If Not String.IsNullOrEmpty(UserAgent) Then
                oRequest.AddHeader("User-Agent", UserAgent)
            End If
            If Not KeepAlive Then
                oRequest.AddHeader("Connection", "close")
            End If


            If oParameters IsNot Nothing Then
                For Each para In oParameters
                    If RestMethod = RestSharp.Method.Get OrElse RestMethod = Method.Delete Then
                        oRequest.AddParameter(para.Key, para.Value, ParameterType.QueryString)
                    Else
                        If String.IsNullOrEmpty(strRawBody) Then
                            oRequest.AddParameter(para.Key, para.Value)
                        End If
                    End If
                Next
            End If

            If Not String.IsNullOrEmpty(strRawBody) Then
                oRequest.AddHeader("Content-Type", strBodyContentType)
                oRequest.AddParameter(strBodyContentType, strRawBody, ParameterType.RequestBody)
            End If

            Dim task As Task(Of RestResponse) = oClient.ExecuteAsync(oRequest, cancel)

            Dim response As RestResponse = Await task


            ' The body is parsed whether or not the call succeeded, so a non-object error body
            ' raises an exception and takes the Catch path instead.
            Dim strJson As String = response.Content
            Dim strData As String = Nothing
            If Not String.IsNullOrWhiteSpace(strJson) Then
                Dim jsonData As JObject = JObject.Parse(strJson)
                If jsonData("data") IsNot Nothing Then
                    strData = jsonData("data").ToString
                End If
            End If

            ' Content carries the raw response body and Data the "data" member text; ErrorMessage
            ' is set only when the call was not successful.
            args = New ApiCallEventArgs() With {
                .IsSuccess = response.IsSuccessful,
                .Content = strJson,
                .Data = strData,
                .ErrorMessage = If(response.IsSuccessful, Nothing, response.ErrorMessage)
               }

            RaiseEvent GetDataValueAsyncCompleted(Me, args)

        Catch ex As Exception
            ' Data is left unset here and Content is Nothing; only ErrorMessage describes the
            ' exception.
            RaiseEvent GetDataValueAsyncCompleted(Me, New ApiCallEventArgs() With {
                    .IsSuccess = False,
                    .Content = Nothing,
                    .ErrorMessage = ex.Message
                })
        End Try

    End Sub

    Public AcceptHeader As String = "application/json; charset=utf-8"
    Public RestContentType As String = DataFormat.Json

    Public BearerToken As String 'access_token
    Public UserAgent As String
    Public KeepAlive As Boolean = True

    ''' <summary>
    ''' Used only when strRawBody is non-empty.
    ''' </summary>
    Public strBodyContentType As String = "application/json; charset=utf-8"
    ''' <summary>
    ''' A non-empty value becomes the request body and stops oParameters from being added for
    ''' methods other than Get and Delete.
    ''' </summary>
    Public strRawBody As String

End Class

''' <summary>
''' IsSuccess mirrors the response's IsSuccessful, or is False when an exception occurred.
''' </summary>
Public Class ApiCallEventArgs
    Inherits EventArgs

    Public Property IsSuccess() As Boolean
    Public Property Content() As String
    Public Property Data() As String
    Public Property ErrorMessage() As String
End Class
