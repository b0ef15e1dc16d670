' Drives UPnP device discovery and NAT port mapping. IsAvailable creates a device finder and
' starts an asynchronous search, passing it the callback object. That object's events update the
' found count and device text, and raise FinRec when the search completes. Each rule method
' creates a new NAT object and works on that object's static port mapping collection, returning a
' Boolean, a string array or a count string.
Imports NATUPNPLib
Imports System.Net
Public Delegate Sub EndSearch
Public Class Upnp
    Public Event FinRec As EndSearch
    ''' <summary>
    ''' The same instance is passed to CreateAsyncFind, so the search's callbacks arrive in the
    ''' Handles methods below.
    ''' </summary>
    Public WithEvents myDeviceFinderCallback As myUPnPDeviceFinderCallback
    ''' <summary>
    ''' Counts every device the search reports, whatever its type; nothing in this class resets it.
    ''' </summary>
    Dim m_found As Integer = 0
    ''' <summary>
    ''' Filled only when a found device matches the gateway description below, and stays Nothing
    ''' otherwise.
    ''' </summary>
    Dim m_Device As String
    ''' <summary>
    ''' Held for the whole search, so that the finder is not collected before it completes.
    ''' </summary>
    Dim myDeviceFinder As UPNPLib.UPnPDeviceFinderClass

    Public Sub New()
        myDeviceFinderCallback = New myUPnPDeviceFinderCallback
    End Sub

    ReadOnly Property DevFound() As Integer
        Get
            Return m_found
        End Get
    End Property

    ReadOnly Property DevName() As String
        Get
            Return m_Device
        End Get
    End Property


    Public Function IsAvailable() As Boolean
        ' Stays False only for the excluded OS name; otherwise True is returned as soon as the
        ' search starts, before any device is reported.
        IsAvailable = False
        Dim os As String = My.Computer.Info.OSFullName
        If os <> "WINDOWS2000" Then
            myDeviceFinder = New UPNPLib.UPnPDeviceFinderClass
            ' The search target names all root devices, and the returned handle identifies this
            ' search for StartAsyncFind.
            Dim myFinder As Int32 = myDeviceFinder.CreateAsyncFind("upnp:rootdevice", 0, myDeviceFinderCallback)
            myDeviceFinder.StartAsyncFind(myFinder)
            Return True
        End If
    End Function


    Private Sub myDeviceFinderCallback_DeviceFound(ByVal lFindData As Integer, ByVal pDevice As UPNPLib.IUPnPDevice) Handles myDeviceFinderCallback.DeviceFound
        m_found = m_found + 1
        ' Only an exact description match fills m_Device, and a later matching device overwrites
        ' an earlier one.
        If pDevice.Description = "DSL Internet Gateway Device" Then ' May need for futur use
            m_Device = pDevice.Description + vbCrLf + pDevice.ManufacturerName + vbCrLf + pDevice.ModelName + vbCrLf + pDevice.SerialNumber
        End If
    End Sub

    Private Sub myDeviceFinderCallback_SearchOperationCompleted(ByVal lFindData As Integer) Handles myDeviceFinderCallback.SearchOperationCompleted
        RaiseEvent FinRec
        Exit Sub
    End Sub
   
    Public Function RemoveRules(ByVal Prt As Integer, ByVal Mde As String) As Boolean
        Dim Mapping As IStaticPortMappingCollection
        Dim Nat As NATUPNPLib.UPnPNATClass = New NATUPNPLib.UPnPNATClass()
        Dim ex As Exception
        ' Trims only spaces from the protocol, so " TCP " becomes "TCP" before it is paired with
        ' the port as the mapping key.
        Mde = Mde.Trim(" ")
        Mapping = Nat.StaticPortMappingCollection()
        Try
            ' A mapping is identified by its external port and protocol together; any failure here
            ' shows the message and returns False.
            Mapping.Remove(Prt, Mde)
        Catch ex
            MsgBox("Can't remove specified rules..." + vbCrLf + ex.Message, MsgBoxStyle.Critical, "Error")
            Return False
        End Try
        Return True
    End Function

    Public Function GetRulesCount() As String
        Dim Mapping As IStaticPortMappingCollection
        Dim Nat As NATUPNPLib.UPnPNATClass = New NATUPNPLib.UPnPNATClass()
        Mapping = Nat.StaticPortMappingCollection()
        ' Nothing when no gateway offers port mapping.
        If Mapping Is Nothing Then Return "0"
        Return Mapping.Count.ToString
    End Function

    Public Function GetRules() As String()
        ' Starts with 101 slots and grows so that the slot after the last rule stays Nothing, which
        ' the caller reads as the end of the list.
        Dim Tmp(100) As String
        Dim item As String
        Dim Mapping As IStaticPortMappingCollection
        Dim Nat As NATUPNPLib.UPnPNATClass = New NATUPNPLib.UPnPNATClass()
        Dim Map As IStaticPortMapping
        Mapping = Nat.StaticPortMappingCollection()
        If Mapping Is Nothing Then
            MsgBox("Unable to get rules list...", MsgBoxStyle.Critical, "Error")
            Return Tmp
        End If
        Dim cmp As Integer = 0
        ' Each rule becomes one line of six fields joined by " - ". A failure reading any field
        ' ends the loop and returns only the rules read so far.
        For Each Map In Mapping
            Try
                item = Map.Description + " - " + Map.ExternalIPAddress.ToString + " - " + Map.ExternalPort.ToString + " - " + Map.InternalClient.ToString + " - " + Map.InternalPort.ToString + " - " + Map.Protocol
            Catch ex As Exception
                MsgBox("Unable to get rules list...", MsgBoxStyle.Critical, "Error")
                Return Tmp
            End Try
            ' With 101 slots, the upper bound is 100. When cmp reaches 100, the array grows to
            ' bound 200: slot 100 takes the rule, and slots 101 to 200 stay Nothing.
            If cmp = Tmp.GetUpperBound(0) Then ReDim Preserve Tmp(cmp * 2)
            Tmp(cmp) = item
            cmp = cmp + 1
        Next
        Return Tmp
    End Function

    Public Function Addrules(ByVal Mde As String, ByVal Prt As Integer, ByVal Appli As String) As Boolean
        Dim Mapping As IStaticPortMappingCollection
        Dim Nat As UPnPNATClass = New UPnPNATClass()
        Mapping = Nat.StaticPortMappingCollection
        Try
            ' Uses the same port number externally and internally, targets this machine's address,
            ' enables the rule and stores Appli as its description.
            Mapping.Add(Prt, Mde, Prt, GetPrivateIP(), True, Appli)
        Catch ex As Exception
            MsgBox("Unable to add rule...", MsgBoxStyle.Critical, "Error")
            Return False
        End Try
        Return True
    End Function

    Private Function WinFirewall() As Boolean
    End Function

    Public Function GetPrivateIP() As String
        ' Prefers the first IPv4 address of the host; if there is none, the first address of any
        ' family is returned.
        Dim addresses As IPAddress() = Dns.GetHostEntry(Dns.GetHostName).AddressList
        Dim currentLocalIP As String = addresses(0).ToString
        For Each address As IPAddress In addresses
            If address.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
                currentLocalIP = address.ToString
                Exit For
            End If
        Next
        Return currentLocalIP
    End Function
End Class
