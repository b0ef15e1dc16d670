' Stand-in for Windows' UPnP COM library (UPNPLib): finds devices by SSDP, out the loopback
' interface only, and reads their description over HTTP.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Xml

Namespace UPNPLib
    Public Interface IUPnPDevice
        ReadOnly Property FriendlyName As String
        ReadOnly Property Description As String
        ReadOnly Property ManufacturerName As String
        ReadOnly Property ModelName As String
        ReadOnly Property SerialNumber As String
    End Interface

    ''' <summary>
    ''' A root device, with the fields of its description XML.
    ''' </summary>
    Public Class UPnPDevice
        Implements IUPnPDevice
        Public ReadOnly Property FriendlyName As String Implements IUPnPDevice.FriendlyName
        Public ReadOnly Property Description As String Implements IUPnPDevice.Description
        Public ReadOnly Property ManufacturerName As String Implements IUPnPDevice.ManufacturerName
        Public ReadOnly Property ModelName As String Implements IUPnPDevice.ModelName
        Public ReadOnly Property SerialNumber As String Implements IUPnPDevice.SerialNumber

        Friend Sub New(ByVal Doc As XmlDocument)
            FriendlyName = Ssdp.Value(Doc, "friendlyName")
            Description = Ssdp.Value(Doc, "modelDescription")
            ManufacturerName = Ssdp.Value(Doc, "manufacturer")
            ModelName = Ssdp.Value(Doc, "modelName")
            SerialNumber = Ssdp.Value(Doc, "serialNumber")
        End Sub
    End Class

    Public Class UPnPDeviceFinderClass
        Private SearchType As String
        Private Callback As Object

        Public Function CreateAsyncFind(ByVal bstrTypeURI As String, ByVal dwFlags As Integer, ByVal pUnkDeviceFinderCallback As Object) As Integer
            SearchType = bstrTypeURI
            Callback = pUnkDeviceFinderCallback
            Return 1
        End Function

        ''' <summary>
        ''' Searches on a background thread, then reports each device and the end of the search
        ''' on the caller's SynchronizationContext, calling the callback late-bound as COM would.
        ''' </summary>
        Public Sub StartAsyncFind(ByVal lFindData As Integer)
            Dim Context As SynchronizationContext = If(SynchronizationContext.Current, New SynchronizationContext)
            Dim Worker As New Thread(
                Sub()
                    Dim Devices As New List(Of UPnPDevice)
                    For Each Location As String In Ssdp.Search(SearchType, 3000, False)
                        Try
                            Devices.Add(New UPnPDevice(Ssdp.Fetch(Location)))
                        Catch ex As Exception
                            ' A device whose description cannot be read is not reported.
                        End Try
                    Next
                    Context.Post(
                        Sub(State)
                            For Each Device As UPnPDevice In Devices
                                Callback.DeviceAdded(lFindData, Device)
                            Next
                            Callback.SearchComplete(lFindData)
                        End Sub, Nothing)
                End Sub)
            Worker.IsBackground = True
            Worker.Start()
        End Sub
    End Class

    Friend Module Ssdp
        ''' <summary>
        ''' Sends an M-SEARCH for Target out the loopback interface and returns the LOCATION of each
        ''' answer received within Millis, or of the first one only.
        ''' </summary>
        Function Search(ByVal Target As String, ByVal Millis As Integer, ByVal FirstOnly As Boolean) As List(Of String)
            Dim Found As New List(Of String)
            Using Sock As New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)
                Sock.Bind(New IPEndPoint(IPAddress.Loopback, 0))
                Sock.SetSocketOption(SocketOptionLevel.IP, SocketOptionName.MulticastInterface, IPAddress.Loopback.GetAddressBytes())
                Dim Request As String = "M-SEARCH * HTTP/1.1" & vbCrLf & "HOST: 239.255.255.250:1900" & vbCrLf &
                    "MAN: ""ssdp:discover""" & vbCrLf & "MX: 2" & vbCrLf & "ST: " & Target & vbCrLf & vbCrLf
                Sock.SendTo(Text.Encoding.ASCII.GetBytes(Request), New IPEndPoint(IPAddress.Parse("239.255.255.250"), 1900))
                Dim Deadline As Date = Date.Now.AddMilliseconds(Millis)
                Dim Buffer(4095) As Byte
                While Date.Now < Deadline And Not (FirstOnly And Found.Count > 0)
                    If Sock.Poll(100000, SelectMode.SelectRead) Then
                        Dim Answer As String = Text.Encoding.ASCII.GetString(Buffer, 0, Sock.Receive(Buffer))
                        For Each Line As String In Answer.Split(vbLf)
                            If Line.StartsWith("LOCATION:", StringComparison.OrdinalIgnoreCase) Then
                                Dim Location As String = Line.Substring(9).Trim()
                                If Not Found.Contains(Location) Then Found.Add(Location)
                            End If
                        Next
                    End If
                End While
            End Using
            Return Found
        End Function

        Function Fetch(ByVal Url As String) As XmlDocument
            Dim Doc As New XmlDocument
            Doc.Load(Url)
            Return Doc
        End Function

        ''' <summary>
        ''' The text of the first element with this name, "" when there is none.
        ''' </summary>
        Function Value(ByVal Doc As XmlDocument, ByVal Name As String) As String
            Dim Node As XmlNode = Doc.GetElementsByTagName(Name)(0)
            Return If(Node Is Nothing, "", Node.InnerText)
        End Function
    End Module
End Namespace
