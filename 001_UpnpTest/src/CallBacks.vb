' Turns the UPnP device finder's COM callbacks into .NET events. The finder calls DeviceAdded,
' DeviceRemoved and SearchComplete through the interface declared below, and each one re-raises
' its arguments unchanged as an event, so a WithEvents holder can handle them with ordinary
' Handles clauses.
Imports System.Runtime.InteropServices
Imports UPNPLib

Public Class myUPnPDeviceFinderCallback
	Implements IUPnPDeviceFinderCallback
	
	Public Event DeviceFound(ByVal lFindData As Int32, ByVal pDevice As UPNPLib.IUPnPDevice)
    Public Event DeviceLost(ByVal lFindData As Int32, ByVal bstrUDN As String)
    Public Event SearchOperationCompleted(ByVal lFindData As Int32)
	
    ''' <summary>
    ''' There is no Return statement, so the function yields the Int32 default of 0, which
    ''' PreserveSig hands back to the COM caller as its result code.
    ''' </summary>
    Public Function DeviceAdded(ByVal lFindData As Int32, ByVal pDevice As UPNPLib.IUPnPDevice) As Int32 Implements IUPnPDeviceFinderCallback.DeviceAdded
        RaiseEvent DeviceFound(lFindData, pDevice)
    End Function
	
	
    Public Function DeviceRemoved(ByVal lFindData As Int32, ByVal bstrUDN As String) As Int32 Implements IUPnPDeviceFinderCallback.DeviceRemoved
        RaiseEvent DeviceLost(lFindData, bstrUDN)
    End Function
	
	
    Public Function SearchComplete(ByVal lFindData As Int32) As Int32 Implements IUPnPDeviceFinderCallback.SearchComplete
        RaiseEvent SearchOperationCompleted(lFindData)
    End Function
End Class

<ComImport(), Guid("415A984A-88B3-49F3-92AF-0508BEDF0D6C"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), ComVisible(True)> _
Friend Interface IUPnPDeviceFinderCallback
    <PreserveSig()> _
    Function DeviceAdded(ByVal lFindData As Int32, ByVal pDevice As UPNPLib.IUPnPDevice) As Int32
    <PreserveSig()> _
    Function DeviceRemoved(ByVal lFindData As Int32, ByVal bstrUDN As String) As Int32
    <PreserveSig()> _
    Function SearchComplete(ByVal lFindData As Int32) As Int32
End Interface
