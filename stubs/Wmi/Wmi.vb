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
    ''' An adapter's configuration: ipEnabled, and IPAddress with IPSubnet in the same order (an
    ''' IPv4 address with its mask, an IPv6 address with its prefix length), as WMI gives them.
    ''' </summary>
    Public Class ManagementObject
        Private ReadOnly properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(ByVal addresses As UnicastIPAddressInformationCollection)
            properties("ipEnabled") = addresses.Count > 0
            properties("IPAddress") = addresses.Select(Function(a) a.Address.ToString()).ToArray()
            properties("IPSubnet") = addresses.Select(Function(a) If(a.Address.AddressFamily = AddressFamily.InterNetwork,
                a.IPv4Mask.ToString(), a.PrefixLength.ToString())).ToArray()
        End Sub

        Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
            Get
                Return properties(propertyName)
            End Get
        End Property
    End Class

End Namespace
