' Stand-in for the licence web service that TelreVia registers with (SOAP 1.1, ASMX style, namespace
' http://tempuri.org/LIM_LU_REG/reg). It answers the four operations of TelreVia's Reg/Reference.vb in their
' shapes on this machine and ALWAYS refuses: getnewSerialNumber issues no serial (its result is left out);
' getnewRegistration, adddoRegistration and refreshLicense answer with a SOAP fault. It listens on the address of
' the "regSoap" endpoint in TelreVia.exe.config (next to this folder), or on the URL given as argument, which must
' be on this machine. One line per request goes to the console. With "--parent PID" (with or without the URL)
' it ends when that process has ended (the tests start it so).
Imports System.IO
Imports System.Net
Imports System.Xml.Linq

Module RegService

    Private Const Ns As String = "http://tempuri.org/LIM_LU_REG/reg"
    Private ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private ReadOnly Operations() As String = {"getnewSerialNumber", "getnewRegistration", "adddoRegistration", "refreshLicense"}

    Function Main(ByVal args() As String) As Integer
        Dim url As String
        Dim rest As New List(Of String)(args)
        Dim at As Integer = rest.IndexOf("--parent")
        If at >= 0 AndAlso at + 1 < rest.Count Then
            Dim parent As Integer = CInt(rest(at + 1))
            rest.RemoveRange(at, 2)
            Dim watch As New Threading.Thread(Sub()
                                                  Do
                                                      Threading.Thread.Sleep(500)
                                                      Try
                                                          If Process.GetProcessById(parent).HasExited Then Exit Do
                                                      Catch ex As ArgumentException
                                                          Exit Do
                                                      End Try
                                                  Loop
                                                  Environment.Exit(0)
                                              End Sub) With {.IsBackground = True}
            watch.Start()
        End If
        If rest.Count > 0 Then
            url = rest(0)
        Else
            Dim config As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "TelreVia.exe.config")
            url = XDocument.Load(config).Descendants("endpoint").First(Function(x) CStr(x.Attribute("name")) = "regSoap").Attribute("address").Value
        End If
        Dim uri As New Uri(url)
        If Not (uri.IsLoopback OrElse String.Equals(uri.Host, Dns.GetHostName(), StringComparison.OrdinalIgnoreCase)) Then
            Console.Error.WriteLine("RegService: " & url & " is not on this machine")
            Return 2
        End If
        Dim listener As New HttpListener
        listener.Prefixes.Add(uri.Scheme & "://" & uri.Host & ":" & uri.Port & "/")
        Try
            listener.Start()
        Catch ex As Exception
            Console.Error.WriteLine("RegService: cannot listen on " & url & ": " & ex.Message)
            Return 1
        End Try
        Console.WriteLine("RegService listening on " & url)
        Console.Out.Flush()
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Try
                Answer(ctx)
            Catch ex As Exception
                Console.Error.WriteLine("RegService: " & ex.Message)
            End Try
        Loop
    End Function

    ' Reads the SOAP request, names its operation and refuses it.
    Private Sub Answer(ByVal ctx As HttpListenerContext)
        Dim body As XElement = Nothing
        Try
            Using reader As New StreamReader(ctx.Request.InputStream)
                body = XDocument.Parse(reader.ReadToEnd()).Root.Element(Soap + "Body").Elements().FirstOrDefault()
            End Using
        Catch ex As Exception
        End Try
        Dim action As String = If(ctx.Request.Headers("SOAPAction"), "").Trim(""""c)
        Dim op As String = If(body Is Nothing, "", body.Name.LocalName)
        Dim known As Boolean = ctx.Request.HttpMethod = "POST" AndAlso body IsNot Nothing AndAlso body.Name.NamespaceName = Ns _
            AndAlso Operations.Contains(op) AndAlso action = Ns & "/" & op
        Dim reply As XElement
        If known AndAlso op = "getnewSerialNumber" Then
            reply = New XElement(XName.Get("getnewSerialNumberResponse", Ns))
            ctx.Response.StatusCode = 200
        Else
            reply = New XElement(Soap + "Fault",
                New XElement("faultcode", If(known, "soap:Server", "soap:Client")),
                New XElement("faultstring", If(known, "Die Registrierung wurde vom Lizenzserver abgelehnt.", "Unknown request " & action)))
            ctx.Response.StatusCode = 500
        End If
        Console.WriteLine(If(known, op & ": refused", "unknown request: " & action))
        Console.Out.Flush()
        Dim envelope As New XDocument(New XElement(Soap + "Envelope", New XAttribute(XNamespace.Xmlns + "soap", Soap.NamespaceName), New XElement(Soap + "Body", reply)))
        Dim bytes() As Byte = New Text.UTF8Encoding(False).GetBytes(envelope.Declaration?.ToString() & envelope.ToString(SaveOptions.DisableFormatting))
        ctx.Response.ContentType = "text/xml; charset=utf-8"
        ctx.Response.ContentLength64 = bytes.Length
        ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
        ctx.Response.Close()
    End Sub

End Module
