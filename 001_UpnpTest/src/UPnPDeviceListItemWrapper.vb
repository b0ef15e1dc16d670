' Wraps a UPnP device so that a list control, which displays ToString, shows its friendly name, or
' a placeholder when no device is set.
Imports UPNPLib

Public Class UPnPDeviceListItemWrapper
    Public UPnPDevice As UPNPLib.UPnPDevice = Nothing
    Public Sub New(ByVal UPnPDevice As UPNPLib.UPnPDevice)
        Me.UPnPDevice = UPnPDevice
    End Sub
    Public Overrides Function ToString() As String
        If UPnPDevice IsNot Nothing Then
            Return UPnPDevice.FriendlyName
        Else
            Return "Not Set!"
        End If
    End Function
End Class
