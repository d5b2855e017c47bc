Imports System.Net
Imports System.Net.Http
Imports System.Net.Sockets
Imports System.Text
Imports System.Xml.Linq
Imports Xunit

''' <summary>
''' Starts the services with the README's start command on a free port, and posts SOAP 1.1 calls to
''' them the way a client does.
''' </summary>
Public Class Server
    Implements IDisposable

    Private Shared ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    ''' <summary>
    ''' One client makes every request, and the 60-second timeout limits each single request.
    ''' </summary>
    Private ReadOnly Client As New HttpClient With {.Timeout = TimeSpan.FromSeconds(60)}
    ''' <summary>
    ''' Holds the target namespace of each service; Call fills it on the first use, so later calls
    ''' skip the WSDL fetch.
    ''' </summary>
    Private ReadOnly Namespaces As New Dictionary(Of String, XNamespace)
    Private ReadOnly Host As Process
    Public ReadOnly Address As String

    Public Sub New()
        Dim Root = AppContext.BaseDirectory
        ' Walks up from the test output folder until it reaches the folder that holds serve.sh.
        Do Until IO.File.Exists(IO.Path.Combine(Root, "serve.sh"))
            Root = IO.Path.GetDirectoryName(Root.TrimEnd("/"c))
        Loop
        ' Port 0 lets the system pick a free port, and the listener is stopped at once so the
        ' script can bind that port.
        Dim Listener As New TcpListener(IPAddress.Loopback, 0)
        Listener.Start()
        Dim Port = CType(Listener.LocalEndpoint, IPEndPoint).Port
        Listener.Stop()
        Address = "http://127.0.0.1:" & Port & "/"
        Host = Process.Start(New ProcessStartInfo("bash", {IO.Path.Combine(Root, "serve.sh"), CStr(Port)}))
        Dim Deadline = Date.Now.AddSeconds(90)
        ' Polls the WSPostOffice WSDL every half second; a refused connection comes out of .Result
        ' as an AggregateException and is retried until 90 seconds pass or the script exits.
        Do
            Threading.Thread.Sleep(500)
            Try
                If Client.GetAsync(Address & "WSPostOffice.asmx?wsdl").Result.IsSuccessStatusCode Then Exit Do
            Catch ex As AggregateException
            End Try
            If Date.Now > Deadline OrElse Host.HasExited Then Throw New InvalidOperationException("The server did not start.")
        Loop
    End Sub

    Public Function Wsdl(ByVal Service As String) As XDocument
        Return XDocument.Parse(Client.GetStringAsync(Address & Service & ".asmx?wsdl").Result)
    End Function

    ''' <summary>Calls a web method with its arguments given as name, value pairs (Nothing leaves one
    ''' out) and returns the method's response element.</summary>
    Public Function [Call](ByVal Service As String, ByVal Method As String, ParamArray Args() As Object) As XElement
        If Not Namespaces.ContainsKey(Service) Then
            Namespaces(Service) = Wsdl(Service).Root.Attribute("targetNamespace").Value
        End If
        Dim Ns = Namespaces(Service)
        Dim Body As New XElement(Ns + Method)
        ' Args alternate name and value, so they must come in pairs; a Nothing value drops that
        ' element from the body.
        For Index = 0 To Args.Length - 1 Step 2
            If Args(Index + 1) IsNot Nothing Then Body.Add(New XElement(Ns + CStr(Args(Index)), Args(Index + 1)))
        Next
        Dim Envelope As New XElement(Soap + "Envelope", New XElement(Soap + "Body", Body))
        Dim Request As New HttpRequestMessage(HttpMethod.Post, Address & Service & ".asmx") With {
            .Content = New StringContent(Envelope.ToString(), Encoding.UTF8, "text/xml")}
        ' SOAP 1.1 routes by the quoted SOAPAction header, built as the namespace, a slash, then
        ' the method name.
        Request.Headers.Add("SOAPAction", """" & Ns.NamespaceName & "/" & Method & """")
        Dim Answer = Client.SendAsync(Request).Result
        Dim Text = Answer.Content.ReadAsStringAsync().Result
        ' A non-success status fails the test and shows the response body as the message.
        Assert.True(Answer.IsSuccessStatusCode, Text)
        ' The first child of Body is the method's response element, which the callers read
        ' further.
        Return XDocument.Parse(Text).Root.Element(Soap + "Body").Elements().First()
    End Function

    ''' <summary>The number a web method answers.</summary>
    Public Function Number(ByVal Service As String, ByVal Method As String, ParamArray Args() As Object) As Long
        ' The response element's first child holds the result; for example, a child with the value
        ' 1 gives 1L.
        Return CLng([Call](Service, Method, Args).Elements().First().Value)
    End Function

    ''' <summary>The text a web method answers.</summary>
    Public Function Text(ByVal Service As String, ByVal Method As String, ParamArray Args() As Object) As String
        Return [Call](Service, Method, Args).Elements().First().Value
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Sends SIGTERM first so the script can stop on its own; if it is still running after 20
        ' seconds, its whole process tree is killed.
        Process.Start("kill", {"-TERM", CStr(Host.Id)}).WaitForExit()
        If Not Host.WaitForExit(20000) Then Host.Kill(True)
    End Sub
End Class

Public Module Answers
    ''' <summary>The values of every element of that name in an answer, in order.</summary>
    Public Function Values(ByVal Answer As XElement, ByVal Name As String) As String()
        ' Matches on the local name only, so the namespaces in the answer do not matter.
        Return Answer.Descendants().Where(Function(Item) Item.Name.LocalName = Name).Select(Function(Item) Item.Value).ToArray()
    End Function
End Module

''' <summary>
''' xUnit creates one Server for every class in the Server collection, runs those classes one at a
''' time, and disposes the Server after the last one.
''' </summary>
<CollectionDefinition("Server")>
Public Class ServerCollection
    Implements ICollectionFixture(Of Server)
End Class
