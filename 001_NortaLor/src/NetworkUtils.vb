Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Net.Sockets

''' <summary>
''' This machine's IPv4 addresses, and the one it reaches a player from.
''' </summary>
Public Class NetworkUtils

    ''' <summary>
    ''' The IPv4 addresses of the interfaces that are up, loopback left out.
    ''' </summary>
    Public Shared Function GetLocalIPs() As IPAddress()
        Dim ips As New List(Of IPAddress)
        For Each nic As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            If nic.OperationalStatus = OperationalStatus.Up AndAlso nic.NetworkInterfaceType <> NetworkInterfaceType.Loopback Then
                For Each ua As UnicastIPAddressInformation In nic.GetIPProperties().UnicastAddresses
                    If ua.Address.AddressFamily = AddressFamily.InterNetwork Then ips.Add(ua.Address)
                Next
            End If
        Next
        Return ips.ToArray()
    End Function

    ''' <summary>
    ''' The local address the route to playerIP leaves from, "" when there is none. Connecting a UDP
    ''' socket only picks the route; nothing is sent.
    ''' </summary>
    Public Shared Function DetermineLocalIP(ByVal playerIP As String) As String
        Try
            Using s As New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)
                s.Connect(playerIP, 161)
                Return CType(s.LocalEndPoint, IPEndPoint).Address.ToString()
            End Using
        Catch ex As Exception
            Return ""
        End Try
    End Function

End Class
