Imports System.IO
Imports System.Net

' Stands in for: the vendor's REST fund API that 036 RefAPI calls (MainConfig.WebServiceFundUrl
' points at http://127.0.0.1:PORT/FundAPI). To add a route, write one file Routes/<Name>.vb holding
' a class with <Route("GetFundRanking")> that implements IRoute; it is found by its attribute when
' the server starts. An unknown route answers 404 with a JSON error, which RefAPI reports as
' IsSuccess = False.
Public Interface IRoute
    ''' <summary>Returns the JSON reply; the request body is the raw JSON (or form) text.</summary>
    Function Reply(ByVal oRequest As RouteRequest) As String
End Interface

<AttributeUsage(AttributeTargets.Class, AllowMultiple:=True)>
Public Class RouteAttribute
    Inherits Attribute

    Public ReadOnly Name As String

    Public Sub New(ByVal strName As String)
        Name = strName
    End Sub
End Class

Public Class RouteRequest
    Public Route As String
    Public Method As String
    Public Body As String
    Public Query As Specialized.NameValueCollection
    ''' <summary>"http://host:port" that the request came to (its Host), where this server's own documents are.</summary>
    Public Origin As String
End Class

Public Module RestApi

    Private ReadOnly dictRoutes As Dictionary(Of String, IRoute) = FindRoutes()

    Public Sub Answer(ByVal oContext As HttpListenerContext, ByVal strRoute As String)
        Dim oRoute As IRoute = Nothing
        If Not dictRoutes.TryGetValue(strRoute, oRoute) Then
            SmartServer.Reply(oContext, 404, "application/json", "{""status"":""404"",""msg"":""WS_ERROR: unknown route " & strRoute & """,""data"":null}")
            Return
        End If
        Dim oRequest As New RouteRequest With {.Route = strRoute, .Method = oContext.Request.HttpMethod, .Query = oContext.Request.QueryString, .Origin = oContext.Request.Url.GetLeftPart(UriPartial.Authority)}
        Using oReader As New StreamReader(oContext.Request.InputStream, Text.Encoding.UTF8)
            oRequest.Body = oReader.ReadToEnd()
        End Using
        SmartServer.Reply(oContext, 200, "application/json; charset=utf-8", oRoute.Reply(oRequest))
    End Sub

    Private Function FindRoutes() As Dictionary(Of String, IRoute)
        Dim dict As New Dictionary(Of String, IRoute)(StringComparer.OrdinalIgnoreCase)
        For Each oType As Type In GetType(RestApi).Assembly.GetTypes()
            For Each oAttr As RouteAttribute In oType.GetCustomAttributes(GetType(RouteAttribute), False)
                dict.Add(oAttr.Name, CType(Activator.CreateInstance(oType), IRoute))
            Next
        Next
        Return dict
    End Function

End Module
