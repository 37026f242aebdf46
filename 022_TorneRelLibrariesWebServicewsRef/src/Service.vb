' Acts as a SOAP client for a remote service that returns theme, picture and template files as
' byte arrays and answers command strings with text. Each remote operation has a blocking method
' that calls Invoke and returns the first result, and Async overloads that call InvokeAsync with a
' cached callback that turns the completion into a typed event. Assigning Url, including the
' assignment in the constructor, copies set_userAgent into UserAgent and rewrites the process-wide
' ServicePointManager.SecurityProtocol from the pipe-separated list in SecurityProtocol, so those
' values must be set before Url. A flag records whether default credentials were chosen by the
' caller or only switched on for a localhost endpoint. GetWebRequest applies the HTTP version and
' keep-alive fields to every outgoing request.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://10.88.40.3/webservices/")>  _
Public Class Service
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Completion callbacks, one per async operation, created on the first Async call for that
    ''' operation and reused after that. InvokeAsync runs them when the call finishes, and each one
    ''' raises the matching public event.
    ''' </summary>
    Private GetThemeBinaryFileOperationCompleted As System.Threading.SendOrPostCallback
    
    Private GetPictureThemeBinaryFileOperationCompleted As System.Threading.SendOrPostCallback
    
    Private GetPictureBinaryFileOperationCompleted As System.Threading.SendOrPostCallback
    
    Private GetTemplateBinaryFileOperationCompleted As System.Threading.SendOrPostCallback
    
    Private Html5ReturnValueOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ReturnValueOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' False only while default credentials were switched on by the constructor for a localhost
    ''' URL. The Url setter may then switch them off again. Any assignment through the
    ''' UseDefaultCredentials property sets it True, and the setter then leaves the caller's choice
    ''' alone.
    ''' </summary>
    Private useDefaultCredentialsSetExplicitly As Boolean
    
    ''' <summary>
    ''' Because Url is shadowed, this assignment runs the full setter. At this point the test flag
    ''' is False and set_userAgent is unset, so the shared SecurityProtocol value is applied and
    ''' UserAgent receives an empty value.
    ''' </summary>
    Public Sub New()
        MyBase.New
        Me.Url = "http://www.portal.example/smartws/service.asmx"
        ' Gives default credentials only to a localhost endpoint on a port of 1024 or higher.
        ' Every other host starts with the base class's default.
        If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
            Me.UseDefaultCredentials = true
            ' Must follow the line above. Setting UseDefaultCredentials through the shadowed
            ' property marks it explicit, and this line resets the flag so that a later move to a
            ' remote Url can turn the credentials off again.
            Me.useDefaultCredentialsSetExplicitly = false
        Else
            Me.useDefaultCredentialsSetExplicitly = true
        End If
    End Sub
    
    ''' <summary>
    ''' Shadows the base property, so code that sets Url through a SoapHttpClientProtocol reference
    ''' bypasses the credential, user-agent and security-protocol logic below. Only assignments
    ''' typed as Service get it.
    ''' </summary>
    Public Shadows Property Url() As String
        Get
            Return MyBase.Url
        End Get
        Set
            ' Clears default credentials only when the old URL was localhost, the credentials were
            ' switched on automatically, and the new URL is not localhost. Example: a move from
            ' localhost port 8080 to a remote host clears them. The same move after the caller set
            ' UseDefaultCredentials keeps them. AndAlso stops early, so the new value is parsed as
            ' a Uri only when the first two tests pass.
            If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                        AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                        AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                MyBase.UseDefaultCredentials = false
            End If
            ' Copied on every Url assignment. A later change to set_userAgent has no effect until
            ' Url is assigned again.
            Me.UserAgent = _set_userAgent
            MyBase.Url = value
            
            '*********จะต้อง ประกาศ ไว้หลือง BaseURL นะครับ *********
            Dim tmpAry() As String = Nothing
            ' The process-wide setting is first reset to the system default, so an empty
            ' SecurityProtocol leaves it there. This affects every connection in the process that
            ' opens after this point, not only this client.
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.SystemDefault
            Try
                ' SecurityProtocol reads either the per-instance test value or the value shared by
                ' all instances, depending on IsTestSecurityProtocal at the moment of this call.
                If SecurityProtocol <> "" Then
                    ' Example: "1|2" splits into two entries, takes the two-entry branch, and sets
                    ' the protocol to 1 Or 2 = 3 with the description "Case : 2 - 1|2". "1||2"
                    ' gives three entries with one blank, so it falls to the Else branch.
                    tmpAry = SecurityProtocol.Split("|"c)
                    ' Each branch checks the exact entry count and that no entry is blank after
                    ' trimming, then ORs every entry into one flag value. Under Option Strict Off,
                    ' CType converts each string as a number. An entry that cannot be converted,
                    ' or a value the runtime rejects, throws and lands in the Catch block.
                    If tmpAry.Length = 10 _
                        AndAlso tmpAry(0).Trim <> "" _
                        AndAlso tmpAry(1).Trim <> "" _
                        AndAlso tmpAry(2).Trim <> "" _
                        AndAlso tmpAry(3).Trim <> "" _
                        AndAlso tmpAry(4).Trim <> "" _
                        AndAlso tmpAry(5).Trim <> "" _
                        AndAlso tmpAry(6).Trim <> "" _
                        AndAlso tmpAry(7).Trim <> "" _
                        AndAlso tmpAry(8).Trim <> "" _
                        AndAlso tmpAry(9).Trim <> "" Then
                        strSecurityProtocalDescription = "Case : 10 - " & SecurityProtocol.Trim
                        Net.ServicePointManager.SecurityProtocol = CType(tmpAry(0), Net.SecurityProtocolType) Or CType(tmpAry(1), Net.SecurityProtocolType) Or CType(tmpAry(2), Net.SecurityProtocolType) Or CType(tmpAry(3), Net.SecurityProtocolType) Or CType(tmpAry(4), Net.SecurityProtocolType) Or CType(tmpAry(5), Net.SecurityProtocolType) Or CType(tmpAry(6), Net.SecurityProtocolType) Or CType(tmpAry(7), Net.SecurityProtocolType) Or CType(tmpAry(8), Net.SecurityProtocolType) Or CType(tmpAry(9), Net.SecurityProtocolType)
                    ElseIf tmpAry.Length = 9 _
                    AndAlso tmpAry(0).Trim <> "" _
                    AndAlso tmpAry(1).Trim <> "" _
                    AndAlso tmpAry(2).Trim <> "" _
                    AndAlso tmpAry(3).Trim <> "" _
                    AndAlso tmpAry(4).Trim <> "" _
                    AndAlso tmpAry(5).Trim <> "" _
                    AndAlso tmpAry(6).Trim <> "" _
                    AndAlso tmpAry(7).Trim <> "" _
                    AndAlso tmpAry(8).Trim <> "" Then
                        strSecurityProtocalDescription = "Case : 9 - " & SecurityProtocol.Trim
                        Net.ServicePointManager.SecurityProtocol = CType(tmpAry(0), Net.SecurityProtocolType) Or CType(tmpAry(1), Net.SecurityProtocolType) Or CType(tmpAry(2), Net.SecurityProtocolType) Or CType(tmpAry(3), Net.SecurityProtocolType) Or CType(tmpAry(4), Net.SecurityProtocolType) Or CType(tmpAry(5), Net.SecurityProtocolType) Or CType(tmpAry(6), Net.SecurityProtocolType) Or CType(tmpAry(7), Net.SecurityProtocolType) Or CType(tmpAry(8), Net.SecurityProtocolType)
                    ElseIf tmpAry.Length = 8 _
                    AndAlso tmpAry(0).Trim <> "" _
                    AndAlso tmpAry(1).Trim <> "" _
                    AndAlso tmpAry(2).Trim <> "" _
                    AndAlso tmpAry(3).Trim <> "" _
                    AndAlso tmpAry(4).Trim <> "" _
                    AndAlso tmpAry(5).Trim <> "" _
                    AndAlso tmpAry(6).Trim <> "" _
                    AndAlso tmpAry(7).Trim <> "" Then
                        strSecurityProtocalDescription = "Case : 8 - " & SecurityProtocol.Trim
                        Net.ServicePointManager.SecurityProtocol = CType(tmpAry(0), Net.SecurityProtocolType) Or CType(tmpAry(1), Net.SecurityProtocolType) Or CType(tmpAry(2), Net.SecurityProtocolType) Or CType(tmpAry(3), Net.SecurityProtocolType) Or CType(tmpAry(4), Net.SecurityProtocolType) Or CType(tmpAry(5), Net.SecurityProtocolType) Or CType(tmpAry(6), Net.SecurityProtocolType) Or CType(tmpAry(7), Net.SecurityProtocolType)
                    ElseIf tmpAry.Length = 7 _
                    AndAlso tmpAry(0).Trim <> "" _
                    AndAlso tmpAry(1).Trim <> "" _
                    AndAlso tmpAry(2).Trim <> "" _
                    AndAlso tmpAry(3).Trim <> "" _
                    AndAlso tmpAry(4).Trim <> "" _
                    AndAlso tmpAry(5).Trim <> "" _
                    AndAlso tmpAry(6).Trim <> "" Then
                        strSecurityProtocalDescription = "Case : 7 - " & SecurityProtocol.Trim
                        Net.ServicePointManager.SecurityProtocol = CType(tmpAry(0), Net.SecurityProtocolType) Or CType(tmpAry(1), Net.SecurityProtocolType) Or CType(tmpAry(2), Net.SecurityProtocolType) Or CType(tmpAry(3), Net.SecurityProtocolType) Or CType(tmpAry(4), Net.SecurityProtocolType) Or CType(tmpAry(5), Net.SecurityProtocolType) Or CType(tmpAry(6), Net.SecurityProtocolType)
                    ElseIf tmpAry.Length = 6 _
                    AndAlso tmpAry(0).Trim <> "" _
                    AndAlso tmpAry(1).Trim <> "" _
                    AndAlso tmpAry(2).Trim <> "" _
                    AndAlso tmpAry(3).Trim <> "" _
                    AndAlso tmpAry(4).Trim <> "" _
                    AndAlso tmpAry(5).Trim <> "" Then
                        strSecurityProtocalDescription = "Case : 6 - " & SecurityProtocol.Trim
                        Net.ServicePointManager.SecurityProtocol = CType(tmpAry(0), Net.SecurityProtocolType) Or CType(tmpAry(1), Net.SecurityProtocolType) Or CType(tmpAry(2), Net.SecurityProtocolType) Or CType(tmpAry(3), Net.SecurityProtocolType) Or CType(tmpAry(4), Net.SecurityProtocolType) Or CType(tmpAry(5), Net.SecurityProtocolType)
                    ElseIf tmpAry.Length = 5 _
                    AndAlso tmpAry(0).Trim <> "" _
                    AndAlso tmpAry(1).Trim <> "" _
                    AndAlso tmpAry(2).Trim <> "" _
                    AndAlso tmpAry(3).Trim <> "" _
                    AndAlso tmpAry(4).Trim <> "" Then
                        strSecurityProtocalDescription = "Case : 5 - " & SecurityProtocol.Trim
                        Net.ServicePointManager.SecurityProtocol = CType(tmpAry(0), Net.SecurityProtocolType) Or CType(tmpAry(1), Net.SecurityProtocolType) Or CType(tmpAry(2), Net.SecurityProtocolType) Or CType(tmpAry(3), Net.SecurityProtocolType) Or CType(tmpAry(4), Net.SecurityProtocolType)
                    ElseIf tmpAry.Length = 4 _
                    AndAlso tmpAry(0).Trim <> "" _
                    AndAlso tmpAry(1).Trim <> "" _
                    AndAlso tmpAry(2).Trim <> "" _
                    AndAlso tmpAry(3).Trim <> "" Then
                        strSecurityProtocalDescription = "Case : 4 - " & SecurityProtocol.Trim
                        Net.ServicePointManager.SecurityProtocol = CType(tmpAry(0), Net.SecurityProtocolType) Or CType(tmpAry(1), Net.SecurityProtocolType) Or CType(tmpAry(2), Net.SecurityProtocolType) Or CType(tmpAry(3), Net.SecurityProtocolType)
                    ElseIf tmpAry.Length = 3 _
                    AndAlso tmpAry(0).Trim <> "" _
                    AndAlso tmpAry(1).Trim <> "" _
                    AndAlso tmpAry(2).Trim <> "" Then
                        strSecurityProtocalDescription = "Case : 3 - " & SecurityProtocol.Trim
                        Net.ServicePointManager.SecurityProtocol = CType(tmpAry(0), Net.SecurityProtocolType) Or CType(tmpAry(1), Net.SecurityProtocolType) Or CType(tmpAry(2), Net.SecurityProtocolType)
                    ElseIf tmpAry.Length = 2 _
                    AndAlso tmpAry(0).Trim <> "" _
                    AndAlso tmpAry(1).Trim <> "" Then
                        strSecurityProtocalDescription = "Case : 2 - " & SecurityProtocol.Trim
                        Net.ServicePointManager.SecurityProtocol = CType(tmpAry(0), Net.SecurityProtocolType) Or CType(tmpAry(1), Net.SecurityProtocolType)
                    ElseIf tmpAry.Length = 1 _
                    AndAlso tmpAry(0).Trim <> "" Then
                        strSecurityProtocalDescription = "Case : 1 - " & SecurityProtocol.Trim
                        ' With a single entry, its value replaces the system default outright
                        ' rather than being combined with it.
                        Net.ServicePointManager.SecurityProtocol = CType(tmpAry(0), Net.SecurityProtocolType)
                    Else
                        ' Reached for more than ten entries or any blank entry. It applies a
                        ' fixed set of TLS flags, without SSL3.
                        strSecurityProtocalDescription = "Case : Else - " & SecurityProtocol.Trim
                        Net.ServicePointManager.SecurityProtocol = CType(16368 And Not 48, Net.SecurityProtocolType)
                    End If
                End If
            Catch ex As Exception
                ' Records the exception message in place of the branch name, then applies the same
                ' fixed flag value as the Else branch. Any failure in parsing or assigning
                ' therefore still leaves a defined protocol setting rather than the system
                ' default.
                strSecurityProtocalDescription = "Case : Exception : " & ex.Message
                Net.ServicePointManager.SecurityProtocol = CType(16368 And Not 48, Net.SecurityProtocolType)

            End Try
        End Set
    End Property
    
    ''' <summary>
    ''' Assignments through this property mark the choice as explicit, so the Url setter will not
    ''' clear it later. The Url setter itself writes MyBase directly, which leaves the flag
    ''' unchanged.
    ''' </summary>
    Public Shadows Property UseDefaultCredentials() As Boolean
        Get
            Return MyBase.UseDefaultCredentials
        End Get
        Set
            MyBase.UseDefaultCredentials = value
            Me.useDefaultCredentialsSetExplicitly = true
        End Set
    End Property

    ''' <summary>
    ''' Read only by the Url setter. It must be assigned before Url for the value to reach
    ''' UserAgent.
    ''' </summary>
    Public Property set_userAgent() As String
        Get
            Return _set_userAgent
        End Get
        Set(value As String)
            _set_userAgent = value
        End Set
    End Property

    ''' <summary>
    ''' Two separate stores: the per-instance strSecurityProtocol while IsTestSecurityProtocal is
    ''' True, otherwise the Shared _SecurityProtocol, which every instance sees. Toggling the flag
    ''' does not copy values between them, so set the flag first and then this property.
    ''' </summary>
    Public Property SecurityProtocol() As String
        Get
            If IsTestSecurityProtocal = True Then
                Return strSecurityProtocol
            Else
                Return _SecurityProtocol
            End If
        End Get
        Set(value As String)
            If IsTestSecurityProtocal = True Then
                strSecurityProtocol = value
            Else
                _SecurityProtocol = value
            End If

        End Set
    End Property

    ''' <summary>
    ''' Chooses which store SecurityProtocol reads and writes. It has no effect on the live protocol
    ''' setting until Url is assigned again.
    ''' </summary>
    Public Property IsTestSecurityProtocal() As Boolean
        Get
            Return bIsTestSecurityProtocol
        End Get
        Set(value As Boolean)
            bIsTestSecurityProtocol = value
        End Set
    End Property


    Dim strSecurityProtocol As String = ""
    Dim bIsTestSecurityProtocol As Boolean = False
    Dim _set_userAgent As String
    ''' <summary>
    ''' Shared, so a value written by any instance outside test mode becomes the setting used by
    ''' every later Url assignment in the process.
    ''' </summary>
    Shared _SecurityProtocol As String = ""

    ''' <summary>
    ''' Applied to each request only when it is not Nothing. Otherwise the request keeps its default
    ''' protocol version.
    ''' </summary>
    Public MyHttpVersion As Version
    ''' <summary>
    ''' Defaults to False and is always copied onto the request, so connections are not kept alive
    ''' unless a caller sets this True.
    ''' </summary>
    Public MyKeepAlive As Boolean

    ''' <summary>
    ''' Called by the base class for each call, whether sync or async. The cast assumes an HTTP or
    ''' HTTPS URL, and a request of another kind makes CType throw.
    ''' </summary>
    Protected Overrides Function GetWebRequest(ByVal uri As Uri) As System.Net.WebRequest
        Dim oRequest As System.Net.HttpWebRequest = CType(MyBase.GetWebRequest(uri), System.Net.HttpWebRequest)
        If MyHttpVersion IsNot Nothing Then oRequest.ProtocolVersion = MyHttpVersion
        oRequest.KeepAlive = MyKeepAlive
        Return oRequest
    End Function
    ''' <summary>
    ''' Filled by the Url setter with the branch taken and the raw SecurityProtocol string, or with
    ''' the exception message. It can be read after any Url assignment to see which setting was
    ''' applied.
    ''' </summary>
    Public strSecurityProtocalDescription As String = ""

    '*** สำหรับการกำหนด parameter ค่า สำหรับ Connect web service
    Public Event GetThemeBinaryFileCompleted As GetThemeBinaryFileCompletedEventHandler
    
    Public Event GetPictureThemeBinaryFileCompleted As GetPictureThemeBinaryFileCompletedEventHandler
    
    Public Event GetPictureBinaryFileCompleted As GetPictureBinaryFileCompletedEventHandler
    
    Public Event GetTemplateBinaryFileCompleted As GetTemplateBinaryFileCompletedEventHandler
    
    Public Event Html5ReturnValueCompleted As Html5ReturnValueCompletedEventHandler
    
    Public Event ReturnValueCompleted As ReturnValueCompletedEventHandler
    
    ''' <summary>
    ''' Sends NameTheme as the single wrapped parameter. Invoke returns the decoded response parts,
    ''' and element 0 holds the base64 body already converted to bytes. SOAP faults and transport
    ''' errors surface as exceptions from Invoke.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://10.88.40.3/webservices/GetThemeBinaryFile", RequestNamespace:="http://10.88.40.3/webservices/", ResponseNamespace:="http://10.88.40.3/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetThemeBinaryFile(ByVal NameTheme As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
        Dim results() As Object = Me.Invoke("GetThemeBinaryFile", New Object() {NameTheme})
        Return CType(results(0),Byte())
    End Function
    
    Public Overloads Sub GetThemeBinaryFileAsync(ByVal NameTheme As String)
        Me.GetThemeBinaryFileAsync(NameTheme, Nothing)
    End Sub
    
    ''' <summary>
    ''' userState is handed back in the completion event and identifies this call to CancelAsync. A
    ''' caller that starts several calls at once should pass distinct values.
    ''' </summary>
    Public Overloads Sub GetThemeBinaryFileAsync(ByVal NameTheme As String, ByVal userState As Object)
        ' The delegate is created once and reused for later calls, so every call to this operation
        ' shares the same completion path.
        If (Me.GetThemeBinaryFileOperationCompleted Is Nothing) Then
            Me.GetThemeBinaryFileOperationCompleted = AddressOf Me.OnGetThemeBinaryFileOperationCompleted
        End If
        Me.InvokeAsync("GetThemeBinaryFile", New Object() {NameTheme}, Me.GetThemeBinaryFileOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' InvokeAsync runs this method when the call completes. If no handler is attached, the result
    ''' is dropped. Otherwise the results, error, cancellation state and userState are passed on in
    ''' the operation's own args type.
    ''' </summary>
    Private Sub OnGetThemeBinaryFileOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetThemeBinaryFileCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetThemeBinaryFileCompleted(Me, New GetThemeBinaryFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Same request and response pattern as GetThemeBinaryFile, under its own SOAP action, with its
    ''' own completion callback and event.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://10.88.40.3/webservices/GetPictureThemeBinaryFile", RequestNamespace:="http://10.88.40.3/webservices/", ResponseNamespace:="http://10.88.40.3/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetPictureThemeBinaryFile(ByVal NameTheme As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
        Dim results() As Object = Me.Invoke("GetPictureThemeBinaryFile", New Object() {NameTheme})
        Return CType(results(0),Byte())
    End Function
    
    Public Overloads Sub GetPictureThemeBinaryFileAsync(ByVal NameTheme As String)
        Me.GetPictureThemeBinaryFileAsync(NameTheme, Nothing)
    End Sub
    
    Public Overloads Sub GetPictureThemeBinaryFileAsync(ByVal NameTheme As String, ByVal userState As Object)
        If (Me.GetPictureThemeBinaryFileOperationCompleted Is Nothing) Then
            Me.GetPictureThemeBinaryFileOperationCompleted = AddressOf Me.OnGetPictureThemeBinaryFileOperationCompleted
        End If
        Me.InvokeAsync("GetPictureThemeBinaryFile", New Object() {NameTheme}, Me.GetPictureThemeBinaryFileOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetPictureThemeBinaryFileOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetPictureThemeBinaryFileCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetPictureThemeBinaryFileCompleted(Me, New GetPictureThemeBinaryFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Takes a picture name and returns the file bytes from element 0 of the results. Its async
    ''' path is built like the theme operations.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://10.88.40.3/webservices/GetPictureBinaryFile", RequestNamespace:="http://10.88.40.3/webservices/", ResponseNamespace:="http://10.88.40.3/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetPictureBinaryFile(ByVal NamePicture As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
        Dim results() As Object = Me.Invoke("GetPictureBinaryFile", New Object() {NamePicture})
        Return CType(results(0),Byte())
    End Function
    
    Public Overloads Sub GetPictureBinaryFileAsync(ByVal NamePicture As String)
        Me.GetPictureBinaryFileAsync(NamePicture, Nothing)
    End Sub
    
    Public Overloads Sub GetPictureBinaryFileAsync(ByVal NamePicture As String, ByVal userState As Object)
        If (Me.GetPictureBinaryFileOperationCompleted Is Nothing) Then
            Me.GetPictureBinaryFileOperationCompleted = AddressOf Me.OnGetPictureBinaryFileOperationCompleted
        End If
        Me.InvokeAsync("GetPictureBinaryFile", New Object() {NamePicture}, Me.GetPictureBinaryFileOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetPictureBinaryFileOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetPictureBinaryFileCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetPictureBinaryFileCompleted(Me, New GetPictureBinaryFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Takes a template name and returns the file bytes from element 0 of the results. Its async
    ''' path is built like the other file operations.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://10.88.40.3/webservices/GetTemplateBinaryFile", RequestNamespace:="http://10.88.40.3/webservices/", ResponseNamespace:="http://10.88.40.3/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetTemplateBinaryFile(ByVal NameTemplate As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
        Dim results() As Object = Me.Invoke("GetTemplateBinaryFile", New Object() {NameTemplate})
        Return CType(results(0),Byte())
    End Function
    
    Public Overloads Sub GetTemplateBinaryFileAsync(ByVal NameTemplate As String)
        Me.GetTemplateBinaryFileAsync(NameTemplate, Nothing)
    End Sub
    
    Public Overloads Sub GetTemplateBinaryFileAsync(ByVal NameTemplate As String, ByVal userState As Object)
        If (Me.GetTemplateBinaryFileOperationCompleted Is Nothing) Then
            Me.GetTemplateBinaryFileOperationCompleted = AddressOf Me.OnGetTemplateBinaryFileOperationCompleted
        End If
        Me.InvokeAsync("GetTemplateBinaryFile", New Object() {NameTemplate}, Me.GetTemplateBinaryFileOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetTemplateBinaryFileOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetTemplateBinaryFileCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetTemplateBinaryFileCompleted(Me, New GetTemplateBinaryFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Sends the user id, web session id, key, command and parameter strings in that order, which
    ''' must match the order of the service's parameters. It returns the text in element 0.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://10.88.40.3/webservices/Html5ReturnValue", RequestNamespace:="http://10.88.40.3/webservices/", ResponseNamespace:="http://10.88.40.3/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function Html5ReturnValue(ByVal strUserId As String, ByVal strSessionWebId As String, ByVal strKeyAuth As String, ByVal strCmd As String, ByVal strParam As String) As String
        Dim results() As Object = Me.Invoke("Html5ReturnValue", New Object() {strUserId, strSessionWebId, strKeyAuth, strCmd, strParam})
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub Html5ReturnValueAsync(ByVal strUserId As String, ByVal strSessionWebId As String, ByVal strKeyAuth As String, ByVal strCmd As String, ByVal strParam As String)
        Me.Html5ReturnValueAsync(strUserId, strSessionWebId, strKeyAuth, strCmd, strParam, Nothing)
    End Sub
    
    ''' <summary>
    ''' The five values are packed in the same order as the blocking call. The completion is
    ''' delivered through the Html5ReturnValueCompleted event.
    ''' </summary>
    Public Overloads Sub Html5ReturnValueAsync(ByVal strUserId As String, ByVal strSessionWebId As String, ByVal strKeyAuth As String, ByVal strCmd As String, ByVal strParam As String, ByVal userState As Object)
        If (Me.Html5ReturnValueOperationCompleted Is Nothing) Then
            Me.Html5ReturnValueOperationCompleted = AddressOf Me.OnHtml5ReturnValueOperationCompleted
        End If
        Me.InvokeAsync("Html5ReturnValue", New Object() {strUserId, strSessionWebId, strKeyAuth, strCmd, strParam}, Me.Html5ReturnValueOperationCompleted, userState)
    End Sub
    
    Private Sub OnHtml5ReturnValueOperationCompleted(ByVal arg As Object)
        If (Not (Me.Html5ReturnValueCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent Html5ReturnValueCompleted(Me, New Html5ReturnValueCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Sends the key, command and parameter strings in that order and returns the text in element 0
    ''' of the results.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://10.88.40.3/webservices/ReturnValue", RequestNamespace:="http://10.88.40.3/webservices/", ResponseNamespace:="http://10.88.40.3/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ReturnValue(ByVal Key As String, ByVal Cmd As String, ByVal Param As String) As String
        Dim results() As Object = Me.Invoke("ReturnValue", New Object() {Key, Cmd, Param})
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub ReturnValueAsync(ByVal Key As String, ByVal Cmd As String, ByVal Param As String)
        Me.ReturnValueAsync(Key, Cmd, Param, Nothing)
    End Sub
    
    Public Overloads Sub ReturnValueAsync(ByVal Key As String, ByVal Cmd As String, ByVal Param As String, ByVal userState As Object)
        If (Me.ReturnValueOperationCompleted Is Nothing) Then
            Me.ReturnValueOperationCompleted = AddressOf Me.OnReturnValueOperationCompleted
        End If
        Me.InvokeAsync("ReturnValue", New Object() {Key, Cmd, Param}, Me.ReturnValueOperationCompleted, userState)
    End Sub
    
    Private Sub OnReturnValueOperationCompleted(ByVal arg As Object)
        If (Not (Me.ReturnValueCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ReturnValueCompleted(Me, New ReturnValueCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Forwards to the base class. Only a call started with the same userState is cancelled, and
    ''' its completed event then reports the call as cancelled.
    ''' </summary>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        MyBase.CancelAsync(userState)
    End Sub
    
    ''' <summary>
    ''' Treats an endpoint as local only when its host is localhost, compared case-insensitively,
    ''' and its port is 1024 or higher. A localhost URL on the default HTTP port 80 is therefore not
    ''' local.
    ''' </summary>
    Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
        If ((url Is Nothing)  _
                    OrElse (url Is String.Empty)) Then
            ' Nothing and empty strings count as non-local, so a missing URL never turns on
            ' default credentials.
            Return false
        End If
        ' Requires an absolute URI. A relative or malformed string throws here, and the exception
        ' leaves the constructor or the Url setter that called this method.
        Dim wsUri As System.Uri = New System.Uri(url)
        If ((wsUri.Port >= 1024)  _
                    AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
            Return true
        End If
        Return false
    End Function
End Class
