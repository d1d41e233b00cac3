' Stand-in for the two outside web services the suite calls: the vendor's LedgerWeb2012.asmx
' (client MelleMex.SyreRex2012 in 004) and the SMS gateway's SendSMS.asmx (client SMSGATE.SendSMS
' in 002). A small SOAP 1.1 document/literal server on HttpListener, on 127.0.0.1 only, whose data
' are the files of the data folder named on its command line: WebServiceStandIn.exe port dataFolder
Imports System.Net
Imports System.Text
Imports System.Xml.Serialization

Module Program

    Friend DataFolder As String
    Private Const SoapNs As String = "http://schemas.xmlsoap.org/soap/envelope/"

    Function Main(ByVal args() As String) As Integer
        If args.Length < 2 OrElse Not IsNumeric(args(0)) Then
            Console.Error.WriteLine("usage: WebServiceStandIn.exe port dataFolder")
            Return 2
        End If
        DataFolder = Path.GetFullPath(args(1))
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & CInt(args(0)) & "/")
        listener.Start()
        Console.WriteLine("Web service stand-in on http://127.0.0.1:" & CInt(args(0)) & "/, data in " & DataFolder)
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Try
                Handle(ctx)
            Catch ex As Exception
                Console.Error.WriteLine(ex.ToString)
                Try
                    ctx.Response.StatusCode = 500
                    ctx.Response.Close()
                Catch
                End Try
            End Try
        Loop
    End Function

    ''' <summary>
    ''' A POST to a service's address is a SOAP call; a GET is a download of a release's file.
    ''' </summary>
    Private Sub Handle(ByVal ctx As HttpListenerContext)
        Dim urlPath As String = ctx.Request.Url.AbsolutePath
        If ctx.Request.HttpMethod = "POST" AndAlso String.Equals(urlPath, VendorService.ServicePath, StringComparison.OrdinalIgnoreCase) Then
            Answer(ctx, VendorService.ServiceNamespace, AddressOf VendorService.Invoke)
        ElseIf ctx.Request.HttpMethod = "POST" AndAlso String.Equals(urlPath, SmsGateway.ServicePath, StringComparison.OrdinalIgnoreCase) Then
            Answer(ctx, SmsGateway.ServiceNamespace, AddressOf SmsGateway.Invoke)
        Else
            Dim releaseFile As String = VendorService.ReleaseFile(urlPath)
            If ctx.Request.HttpMethod = "GET" AndAlso releaseFile IsNot Nothing Then
                Console.WriteLine("GET " & urlPath)
                Send(ctx, 200, "application/octet-stream", File.ReadAllBytes(releaseFile))
            Else
                Send(ctx, 404, "text/plain", Encoding.UTF8.GetBytes("Not found: " & urlPath))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the request envelope, runs the method on it and writes the wrapped reply, or a SOAP
    ''' fault when the method throws.
    ''' </summary>
    Private Sub Answer(ByVal ctx As HttpListenerContext, ByVal ns As String, ByVal invoke As Func(Of SoapCall, Object))
        Dim doc As New XmlDocument
        doc.Load(ctx.Request.InputStream)
        Dim body As XmlElement = CType(doc.DocumentElement.GetElementsByTagName("Body", SoapNs)(0), XmlElement)
        Dim wrapper As XmlElement = body.ChildNodes.OfType(Of XmlElement)().First()
        Dim c As New SoapCall(wrapper, "http://" & ctx.Request.Url.Authority)
        Console.WriteLine("POST " & ctx.Request.Url.AbsolutePath & " " & c.Method)
        Dim result As Object
        Try
            If wrapper.NamespaceURI <> ns Then Throw New SoapFaultException("Unknown namespace " & wrapper.NamespaceURI)
            result = invoke(c)
        Catch ex As SoapFaultException
            Send(ctx, 500, "text/xml; charset=utf-8", Envelope(Sub(w)
                                                                    w.WriteStartElement("soap", "Fault", SoapNs)
                                                                    w.WriteElementString("faultcode", "soap:Server")
                                                                    w.WriteElementString("faultstring", ex.Message)
                                                                    w.WriteElementString("detail", "")
                                                                    w.WriteEndElement()
                                                                End Sub))
            Return
        End Try
        Send(ctx, 200, "text/xml; charset=utf-8", Envelope(Sub(w)
                                                               w.WriteStartElement(c.Method & "Response", ns)
                                                               If result IsNot Nothing Then
                                                                   Dim root As New XmlRootAttribute(c.Method & "Result") With {.Namespace = ns}
                                                                   Call New XmlSerializer(result.GetType(), root).Serialize(w, result)
                                                               End If
                                                               w.WriteEndElement()
                                                           End Sub))
    End Sub

    Private Function Envelope(ByVal writeBody As Action(Of XmlWriter)) As Byte()
        Dim ms As New MemoryStream
        Using w As XmlWriter = XmlWriter.Create(ms, New XmlWriterSettings With {.Encoding = New UTF8Encoding(False)})
            w.WriteStartElement("soap", "Envelope", SoapNs)
            w.WriteAttributeString("xmlns", "xsi", Nothing, "http://www.w3.org/2001/XMLSchema-instance")
            w.WriteAttributeString("xmlns", "xsd", Nothing, "http://www.w3.org/2001/XMLSchema")
            w.WriteStartElement("soap", "Body", SoapNs)
            writeBody(w)
            w.WriteEndElement()
            w.WriteEndElement()
        End Using
        Return ms.ToArray()
    End Function

    Private Sub Send(ByVal ctx As HttpListenerContext, ByVal status As Integer, ByVal contentType As String, ByVal content() As Byte)
        ctx.Response.StatusCode = status
        ctx.Response.ContentType = contentType
        ctx.Response.ContentLength64 = content.Length
        ctx.Response.OutputStream.Write(content, 0, content.Length)
        ctx.Response.Close()
    End Sub

End Module

''' <summary>
''' One SOAP call: the method's wrapper element and its parameters by name.
''' </summary>
Friend Class SoapCall

    Friend ReadOnly Method As String
    Friend ReadOnly BaseUrl As String
    Private ReadOnly Wrapper As XmlElement

    Friend Sub New(ByVal wrapper As XmlElement, ByVal baseUrl As String)
        Me.Wrapper = wrapper
        Me.Method = wrapper.LocalName
        Me.BaseUrl = baseUrl
    End Sub

    Private Function Element(ByVal name As String) As XmlElement
        Return Wrapper.ChildNodes.OfType(Of XmlElement)().FirstOrDefault(Function(e) e.LocalName = name)
    End Function

    ''' <summary>
    ''' The parameter's text; an absent parameter reads as an empty string.
    ''' </summary>
    Friend Function Arg(ByVal name As String) As String
        Dim e As XmlElement = Element(name)
        Return If(e Is Nothing, "", e.InnerText)
    End Function

    Friend Function ArgLong(ByVal name As String) As Long
        Dim value As Long
        If Not Long.TryParse(Arg(name), value) Then Throw New SoapFaultException("Parameter " & name & " is not a number.")
        Return value
    End Function

    ''' <summary>
    ''' A DataSet parameter travels as an inline schema and a diffgram; XmlSerializer reads it back
    ''' the way the client wrote it.
    ''' </summary>
    Friend Function ArgDataSet(ByVal name As String) As DataSet
        Dim e As XmlElement = Element(name)
        If e Is Nothing Then Return New DataSet
        Dim root As New XmlRootAttribute(name) With {.Namespace = e.NamespaceURI}
        Return CType(New XmlSerializer(GetType(DataSet), root).Deserialize(New XmlNodeReader(e)), DataSet)
    End Function

End Class

''' <summary>
''' Thrown by a method to answer with a SOAP fault carrying the message.
''' </summary>
Friend Class SoapFaultException
    Inherits Exception

    Friend Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

End Class
