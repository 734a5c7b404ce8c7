' STAND-IN for Windows' WMI (System.Management), whose Mono build throws NotImplementedException.
' It answers Win32_NetworkAdapterConfiguration alone, from System.Net.NetworkInformation: one
' object per adapter of this machine that is up and not loopback, with only the properties that
' the program reads.
Namespace System.Management

    Public Class ManagementClass
        Private ReadOnly className As String

        Public Sub New(ByVal path As String)
            className = path
        End Sub

        Public Function GetInstances() As ManagementObjectCollection
            If className <> "Win32_NetworkAdapterConfiguration" Then Throw New NotSupportedException(className)
            Dim adapters As New ManagementObjectCollection
            For Each nic As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
                If nic.OperationalStatus = OperationalStatus.Up AndAlso nic.NetworkInterfaceType <> NetworkInterfaceType.Loopback Then
                    adapters.Add(New ManagementObject(nic.GetIPProperties().UnicastAddresses))
                End If
            Next
            Return adapters
        End Function
    End Class

    Public Class ManagementObjectCollection
        Inherits List(Of ManagementObject)
    End Class

    ''' <summary>
    ''' An adapter's configuration: ipEnabled, and IPAddress with IPSubnet in the same order, as WMI
    ''' gives them (Mono knows no prefix length: an IPv6 address gets 0.0.0.0).
    ''' </summary>
    Public Class ManagementObject
        Private ReadOnly properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(ByVal addresses As UnicastIPAddressInformationCollection)
            properties("ipEnabled") = addresses.Count > 0
            properties("IPAddress") = addresses.Select(Function(a) a.Address.ToString()).ToArray()
            properties("IPSubnet") = addresses.Select(Function(a) a.IPv4Mask.ToString()).ToArray()
        End Sub

        Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
            Get
                Return properties(propertyName)
            End Get
        End Property
    End Class

End Namespace
