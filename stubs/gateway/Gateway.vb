' Stand-in for a DSL router (an Internet Gateway Device), for trying UpnpTest on this machine. It
' answers SSDP searches that arrive on the loopback interface, serves description.xml over HTTP on
' 127.0.0.1 and keeps port mappings in memory through the WANIPConnection SOAP actions.
' Usage: gateway [http-port], 49000 by default.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Xml

''' <summary>
''' A background thread answers SSDP searches while the main thread serves HTTP: any request but a
''' POST gets the description, and a POST's SOAP action goes to Action, whose UPnPError becomes a
''' fault with status 500.
''' </summary>
Module Gateway
    Const WanIp As String = "urn:schemas-upnp-org:service:WANIPConnection:1"
    ''' <summary>
    ''' Each mapping: external port, protocol, internal port, client, enabled, description.
    ''' </summary>
    ReadOnly Mappings As New List(Of String())

    Sub Main(ByVal Args() As String)
        Dim Port As String = If(Args.Length > 0, Args(0), "49000")
        Dim Location As String = "http://127.0.0.1:" & Port & "/description.xml"
        Dim Description As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "description.xml"))
        Dim Searches As New Thread(Sub() AnswerSearches(Description, Location))
        Searches.IsBackground = True
        Searches.Start()
        Dim Listener As New HttpListener
        Listener.Prefixes.Add("http://127.0.0.1:" & Port & "/")
        Listener.Start()
        Console.WriteLine("Gateway at " & Location)
        Do
            Dim Context As HttpListenerContext = Listener.GetContext()
            Dim Answer As String = Description
            If Context.Request.HttpMethod = "POST" Then
                Dim Request As New XmlDocument
                Request.Load(Context.Request.InputStream)
                Dim Invoked As XmlNode = Request.GetElementsByTagName("Body", "http://schemas.xmlsoap.org/soap/envelope/")(0).FirstChild
                Try
                    Answer = Envelope("<u:" & Invoked.LocalName & "Response xmlns:u=""" & WanIp & """>" & Action(Invoked) & "</u:" & Invoked.LocalName & "Response>")
                Catch ex As UPnPError
                    Context.Response.StatusCode = 500
                    Answer = Envelope("<s:Fault><faultcode>s:Client</faultcode><faultstring>UPnPError</faultstring><detail>" &
                        "<UPnPError xmlns=""urn:schemas-upnp-org:control-1-0""><errorCode>" & ex.Code & "</errorCode>" &
                        "<errorDescription>" & ex.Message & "</errorDescription></UPnPError></detail></s:Fault>")
                End Try
            End If
            Context.Response.ContentType = "text/xml; charset=""utf-8"""
            Dim Bytes() As Byte = Encoding.UTF8.GetBytes(Answer)
            Context.Response.OutputStream.Write(Bytes, 0, Bytes.Length)
            Context.Response.Close()
        Loop
    End Sub

    ''' <summary>
    ''' Carries out a SOAP action and returns its output arguments, or throws its UPnP error.
    ''' </summary>
    Function Action(ByVal Invoked As XmlNode) As String
        Dim Arg = Function(Name As String) Invoked(Name).InnerText
        Select Case Invoked.LocalName
            Case "GetExternalIPAddress"
                ' A fixed address, unlike a real gateway, which reports its WAN address.
                Return "<NewExternalIPAddress>127.0.0.1</NewExternalIPAddress>"
            Case "GetGenericPortMappingEntry"
                Dim Index As Integer = CInt(Arg("NewPortMappingIndex"))
                If Index >= Mappings.Count Then Throw New UPnPError(713, "SpecifiedArrayIndexInvalid")
                Dim M() As String = Mappings(Index)
                Return "<NewRemoteHost></NewRemoteHost><NewExternalPort>" & M(0) & "</NewExternalPort><NewProtocol>" & M(1) &
                    "</NewProtocol><NewInternalPort>" & M(2) & "</NewInternalPort><NewInternalClient>" & M(3) &
                    "</NewInternalClient><NewEnabled>" & M(4) & "</NewEnabled><NewPortMappingDescription>" &
                    System.Security.SecurityElement.Escape(M(5)) & "</NewPortMappingDescription><NewLeaseDuration>0</NewLeaseDuration>"
            Case "AddPortMapping"
                ' Any entry with the same port and protocol is replaced whatever its client, and
                ' the requested lease is dropped (entries report 0); a gateway following the IGD
                ' specification refuses a port held by another client with error 718.
                Mappings.RemoveAll(Function(M) M(0) = Arg("NewExternalPort") And M(1) = Arg("NewProtocol"))
                Mappings.Add({Arg("NewExternalPort"), Arg("NewProtocol"), Arg("NewInternalPort"), Arg("NewInternalClient"),
                              Arg("NewEnabled"), Arg("NewPortMappingDescription")})
                Return ""
            Case "DeletePortMapping"
                If Mappings.RemoveAll(Function(M) M(0) = Arg("NewExternalPort") And M(1) = Arg("NewProtocol")) = 0 Then
                    Throw New UPnPError(714, "NoSuchEntryInArray")
                End If
                Return ""
        End Select
        Throw New UPnPError(401, "Invalid Action")
    End Function

    Class UPnPError
        Inherits Exception
        Public ReadOnly Code As Integer

        Sub New(ByVal Code As Integer, ByVal Description As String)
            MyBase.New(Description)
            Me.Code = Code
        End Sub
    End Class

    Function Envelope(ByVal Body As String) As String
        Return "<?xml version=""1.0""?><s:Envelope xmlns:s=""http://schemas.xmlsoap.org/soap/envelope/"" " &
            "s:encodingStyle=""http://schemas.xmlsoap.org/soap/encoding/""><s:Body>" & Body & "</s:Body></s:Envelope>"
    End Function

    ''' <summary>
    ''' Answers each M-SEARCH from this machine whose target is any device, the root device, or a
    ''' device or service type of the description.
    ''' </summary>
    Sub AnswerSearches(ByVal Description As String, ByVal Location As String)
        Dim Udp As New UdpClient
        Udp.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        Udp.Client.Bind(New IPEndPoint(IPAddress.Any, 1900))
        Udp.JoinMulticastGroup(IPAddress.Parse("239.255.255.250"), IPAddress.Loopback)
        Do
            Dim From As IPEndPoint = Nothing
            Dim Request As String = Encoding.ASCII.GetString(Udp.Receive(From))
            Dim Target As String = ""
            For Each Line As String In Request.Split(vbLf(0))
                If Line.StartsWith("ST:", StringComparison.OrdinalIgnoreCase) Then Target = Line.Substring(3).Trim()
            Next
            If IPAddress.IsLoopback(From.Address) And Request.StartsWith("M-SEARCH") And
               (Target = "ssdp:all" Or Target = "upnp:rootdevice" Or Description.Contains(">" & Target & "<")) Then
                Dim Answer() As Byte = Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "CACHE-CONTROL: max-age=1800" & vbCrLf &
                    "EXT:" & vbCrLf & "LOCATION: " & Location & vbCrLf & "SERVER: Linux UPnP/1.0 Gateway/1.0" & vbCrLf &
                    "ST: " & Target & vbCrLf & "USN: uuid:loopback-gateway-1::" & Target & vbCrLf & vbCrLf)
                Udp.Send(Answer, Answer.Length, From)
            End If
        Loop
    End Sub
End Module
