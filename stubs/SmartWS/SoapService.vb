' Reads the request's SOAP envelope, runs the operation named by the body's first element through
' CmdTable or a base64 data file, and answers in an envelope of the request's own SOAP namespace,
' as a result or a fault.
Imports System.IO
Imports System.Net
Imports System.Xml

' Stands in for: the vendor's SmartWS ASMX web service (Service.asmx) that 022 wsRef.Service calls.
' SOAP document/literal, wrapped, in the namespace of 022 Service.vb: the request body holds
' <Op xmlns=ns> with one child per parameter; the answer is <OpResponse><OpResult>.
Public Module SoapService

    Public Const ServiceNamespace As String = "http://10.88.40.3/webservices/"

    Public Sub Answer(ByVal oContext As HttpListenerContext)
        Dim oDoc As New XmlDocument()
        oDoc.Load(oContext.Request.InputStream)
        Dim strEnvelopeNs As String = oDoc.DocumentElement.NamespaceURI
        Dim oBody As XmlElement = FirstElement(oDoc.DocumentElement, "Body")
        Dim oOp As XmlElement = FirstElement(oBody, Nothing)
        Dim strOp As String = oOp.LocalName
        Dim strContentType As String = If(strEnvelopeNs.Contains("2003/05"), "application/soap+xml; charset=utf-8", "text/xml; charset=utf-8")

        Dim strResult As String
        Try
            Select Case strOp
                Case "ReturnValue"
                    strResult = CmdTable.Run(Arg(oOp, "Key"), Arg(oOp, "Cmd"), Arg(oOp, "Param"), "http://" & oContext.Request.Url.Authority)
                Case "Html5ReturnValue"
                    strResult = CmdTable.Run(Arg(oOp, "strKeyAuth"), Arg(oOp, "strCmd"), Arg(oOp, "strParam"))
                Case "GetThemeBinaryFile"
                    strResult = DataFile("Themes", Arg(oOp, "NameTheme") & ".xml")
                Case "GetPictureThemeBinaryFile"
                    strResult = DataFile("Themes", Arg(oOp, "NameTheme") & ".jpg")
                Case "GetPictureBinaryFile"
                    strResult = DataFile("Pictures", Arg(oOp, "NamePicture"))
                Case "GetTemplateBinaryFile"
                    ' "Name|screenWidth|screenHeight": the template file is chosen by its name.
                    strResult = DataFile("Templates", Arg(oOp, "NameTemplate").Split("|"c)(0) & ".xml")
                Case Else
                    Throw New InvalidOperationException("no operation " & strOp)
            End Select
        Catch ex As Exception
            SmartServer.Reply(oContext, 500, strContentType, Envelope(strEnvelopeNs,
                Sub(w)
                    ' The fault always has SOAP 1.1's faultcode and faultstring children, even in
                    ' a SOAP 1.2 envelope, unlike ASMX, which gives a 1.2 fault Code and Reason
                    ' elements.
                    w.WriteStartElement("Fault", strEnvelopeNs)
                    w.WriteElementString("faultcode", "", "soap:Server")
                    w.WriteElementString("faultstring", "", ex.Message)
                    w.WriteEndElement()
                End Sub))
            Return
        End Try

        SmartServer.Reply(oContext, 200, strContentType, Envelope(strEnvelopeNs,
            Sub(w)
                w.WriteStartElement(strOp & "Response", ServiceNamespace)
                w.WriteElementString(strOp & "Result", ServiceNamespace, strResult)
                w.WriteEndElement()
            End Sub))
    End Sub

    ''' <summary>A file under data/&lt;folder&gt; as base64Binary; a missing file answers as a SOAP fault.</summary>
    Private Function DataFile(ByVal strFolder As String, ByVal strName As String) As String
        Return Convert.ToBase64String(File.ReadAllBytes(Path.Combine(DataStore.Folder, strFolder, Path.GetFileName(strName))))
    End Function

    Private Function Arg(ByVal oOp As XmlElement, ByVal strName As String) As String
        Dim oArg As XmlElement = FirstElement(oOp, strName)
        Return If(oArg Is Nothing, "", oArg.InnerText)
    End Function

    Private Function FirstElement(ByVal oParent As XmlElement, ByVal strLocalName As String) As XmlElement
        For Each oNode As XmlNode In oParent.ChildNodes
            If oNode.NodeType = XmlNodeType.Element AndAlso (strLocalName Is Nothing OrElse oNode.LocalName = strLocalName) Then Return CType(oNode, XmlElement)
        Next
        Return Nothing
    End Function

    Private Function Envelope(ByVal strEnvelopeNs As String, ByVal writeBody As Action(Of XmlWriter)) As Byte()
        Dim oStream As New MemoryStream()
        Using w As XmlWriter = XmlWriter.Create(oStream, New XmlWriterSettings With {.Encoding = New Text.UTF8Encoding(False)})
            w.WriteStartElement("soap", "Envelope", strEnvelopeNs)
            w.WriteStartElement("soap", "Body", strEnvelopeNs)
            writeBody(w)
            w.WriteEndElement()
            w.WriteEndElement()
        End Using
        Return oStream.ToArray()
    End Function

End Module
