' Stand-in for Windows' NAT traversal COM library (NATUPNPLib): finds the gateway by SSDP and keeps
' its port mappings through the SOAP actions of its WANIPConnection service.
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Xml
Imports UPNPLib

Namespace NATUPNPLib
    Public Interface IStaticPortMapping
        ReadOnly Property Description As String
        ReadOnly Property ExternalIPAddress As String
        ReadOnly Property ExternalPort As Integer
        ReadOnly Property InternalClient As String
        ReadOnly Property InternalPort As Integer
        ReadOnly Property Protocol As String
    End Interface

    Public Interface IStaticPortMappingCollection
        Inherits IEnumerable
        ReadOnly Property Count As Integer
        Sub Add(ByVal lExternalPort As Integer, ByVal bstrProtocol As String, ByVal lInternalPort As Integer, ByVal bstrInternalClient As String, ByVal bEnabled As Boolean, ByVal bstrDescription As String)
        Sub Remove(ByVal lExternalPort As Integer, ByVal bstrProtocol As String)
    End Interface

    Public Class UPnPNATClass
        Friend Const WanIp As String = "urn:schemas-upnp-org:service:WANIPConnection:1"

        ''' <summary>
        ''' The mappings of the first gateway that answers, Nothing when none does.
        ''' </summary>
        Public ReadOnly Property StaticPortMappingCollection As IStaticPortMappingCollection
            Get
                For Each Location As String In Ssdp.Search(WanIp, 3000, True)
                    For Each Service As XmlElement In Ssdp.Fetch(Location).GetElementsByTagName("service")
                        If Service("serviceType").InnerText = WanIp Then
                            Return New PortMappings(New Uri(New Uri(Location), Service("controlURL").InnerText))
                        End If
                    Next
                Next
                Return Nothing
            End Get
        End Property
    End Class

    Friend Class PortMappings
        Implements IStaticPortMappingCollection
        Private ReadOnly Control As Uri

        Sub New(ByVal Control As Uri)
            Me.Control = Control
        End Sub

        ''' <summary>
        ''' Reads the entries by index until the gateway answers with a fault.
        ''' </summary>
        Private Function Entries() As List(Of IStaticPortMapping)
            Dim List As New List(Of IStaticPortMapping)
            Dim External As String = Nothing
            Try
                Do
                    Dim Entry As XmlDocument = Soap("GetGenericPortMappingEntry", "NewPortMappingIndex", List.Count)
                    If External Is Nothing Then External = Ssdp.Value(Soap("GetExternalIPAddress"), "NewExternalIPAddress")
                    List.Add(New PortMapping(Entry, External))
                Loop
            Catch ex As COMException
            End Try
            Return List
        End Function

        Public ReadOnly Property Count As Integer Implements IStaticPortMappingCollection.Count
            Get
                Return Entries().Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Entries().GetEnumerator()
        End Function

        Public Sub Add(ByVal lExternalPort As Integer, ByVal bstrProtocol As String, ByVal lInternalPort As Integer, ByVal bstrInternalClient As String, ByVal bEnabled As Boolean, ByVal bstrDescription As String) Implements IStaticPortMappingCollection.Add
            Soap("AddPortMapping", "NewRemoteHost", "", "NewExternalPort", lExternalPort, "NewProtocol", bstrProtocol,
                 "NewInternalPort", lInternalPort, "NewInternalClient", bstrInternalClient,
                 "NewEnabled", If(bEnabled, 1, 0), "NewPortMappingDescription", bstrDescription, "NewLeaseDuration", 0)
        End Sub

        Public Sub Remove(ByVal lExternalPort As Integer, ByVal bstrProtocol As String) Implements IStaticPortMappingCollection.Remove
            Soap("DeletePortMapping", "NewRemoteHost", "", "NewExternalPort", lExternalPort, "NewProtocol", bstrProtocol)
        End Sub

        ''' <summary>
        ''' Calls a SOAP action with its arguments given as name, value pairs. A fault from the
        ''' gateway throws a COMException with its UPnP error code and description.
        ''' </summary>
        Private Function Soap(ByVal Action As String, ByVal ParamArray Args() As Object) As XmlDocument
            Dim Body As New Text.StringBuilder
            For i As Integer = 0 To Args.Length - 1 Step 2
                Body.AppendFormat("<{0}>{1}</{0}>", Args(i), System.Security.SecurityElement.Escape(Args(i + 1).ToString))
            Next
            Dim Client As New WebClient
            Client.Headers.Add("SOAPAction", """" & UPnPNATClass.WanIp & "#" & Action & """")
            Client.Headers.Add(HttpRequestHeader.ContentType, "text/xml; charset=""utf-8""")
            Dim Doc As New XmlDocument
            Try
                Doc.LoadXml(Client.UploadString(Control, "<?xml version=""1.0""?>" &
                    "<s:Envelope xmlns:s=""http://schemas.xmlsoap.org/soap/envelope/"" s:encodingStyle=""http://schemas.xmlsoap.org/soap/encoding/"">" &
                    "<s:Body><u:" & Action & " xmlns:u=""" & UPnPNATClass.WanIp & """>" & Body.ToString & "</u:" & Action & "></s:Body></s:Envelope>"))
            Catch ex As WebException When ex.Response IsNot Nothing AndAlso ex.Response.ContentType.StartsWith("text/xml")
                Doc.Load(ex.Response.GetResponseStream())
                Throw New COMException(Ssdp.Value(Doc, "errorCode") & " " & Ssdp.Value(Doc, "errorDescription"), CInt(Ssdp.Value(Doc, "errorCode")))
            End Try
            Return Doc
        End Function
    End Class

    Friend Class PortMapping
        Implements IStaticPortMapping
        Public ReadOnly Property Description As String Implements IStaticPortMapping.Description
        Public ReadOnly Property ExternalIPAddress As String Implements IStaticPortMapping.ExternalIPAddress
        Public ReadOnly Property ExternalPort As Integer Implements IStaticPortMapping.ExternalPort
        Public ReadOnly Property InternalClient As String Implements IStaticPortMapping.InternalClient
        Public ReadOnly Property InternalPort As Integer Implements IStaticPortMapping.InternalPort
        Public ReadOnly Property Protocol As String Implements IStaticPortMapping.Protocol

        Sub New(ByVal Entry As XmlDocument, ByVal External As String)
            Description = Ssdp.Value(Entry, "NewPortMappingDescription")
            ExternalIPAddress = External
            ExternalPort = CInt(Ssdp.Value(Entry, "NewExternalPort"))
            InternalClient = Ssdp.Value(Entry, "NewInternalClient")
            InternalPort = CInt(Ssdp.Value(Entry, "NewInternalPort"))
            Protocol = Ssdp.Value(Entry, "NewProtocol")
        End Sub
    End Class
End Namespace
