''' <summary>
''' Searches the /24 network of each adapter address for hosts that answer a ping and whose MAC,
''' read from this machine's ARP table, matches one of the patterns ('?' is any hex digit). It
''' runs on a thread of its own and raises its events from there.
''' </summary>
Public Class IPSearch
    Public Class IPMacObj
        Public IP As String
        Public MAC As String
    End Class

    Public Event StatusUpdate(ByVal msg As String)
    Public Event Complete(ByVal success As Boolean)

    Public IPMacPairList As New List(Of IPMacObj)
    Private mCancel As Boolean

    Public Sub PerformIPSearch(ByVal adapterIPs As String(), ByVal macPatterns As List(Of String))
        mCancel = False
        IPMacPairList.Clear()
        Dim t As New System.Threading.Thread(Sub() Search(adapterIPs, macPatterns))
        t.IsBackground = True
        t.Start()
    End Sub

    Public Sub CancelIPSearch()
        mCancel = True
    End Sub

    ''' <summary>
    ''' One "progress count" message per host tried, and one more per adapter once its answers
    ''' are matched: 255 an adapter.
    ''' </summary>
    Private Sub Search(ByVal adapterIPs As String(), ByVal macPatterns As List(Of String))
        For Each adapter As String In adapterIPs
            Dim net As String = adapter.Substring(0, adapter.LastIndexOf("."c) + 1)
            RaiseEvent StatusUpdate("Searching " & net & "1 - " & net & "254 ...")
            Dim replies(253) As Boolean
            Dim pings As New List(Of System.Threading.Thread)
            For host As Integer = 1 To 254
                Dim n As Integer = host
                pings.Add(New System.Threading.Thread(Sub() replies(n - 1) = Answers(net & n)))
                pings(n - 1).IsBackground = True
                pings(n - 1).Start()
            Next
            Dim answered As New List(Of String)
            For host As Integer = 1 To 254
                If mCancel Then
                    RaiseEvent Complete(False)
                    Return
                End If
                pings(host - 1).Join()
                If replies(host - 1) Then answered.Add(net & host)
                RaiseEvent StatusUpdate("progress count")
            Next
            Dim arp As Dictionary(Of String, String) = ReadArpTable()
            For Each ip As String In answered
                If Not arp.ContainsKey(ip) Then Continue For
                RaiseEvent StatusUpdate(ip & " answered, MAC " & arp(ip))
                For Each pattern As String In macPatterns
                    If arp(ip) Like pattern Then
                        Dim obj As New IPMacObj
                        obj.IP = ip
                        obj.MAC = arp(ip)
                        IPMacPairList.Add(obj)
                        RaiseEvent StatusUpdate("Found player at " & ip)
                        Exit For
                    End If
                Next
            Next
            RaiseEvent StatusUpdate("progress count")
        Next
        RaiseEvent Complete(True)
    End Sub

    Private Function Answers(ByVal ip As String) As Boolean
        Try
            Return New System.Net.NetworkInformation.Ping().Send(ip, 1000).Status = System.Net.NetworkInformation.IPStatus.Success
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' IP address to MAC (12 upper-case hex digits) from the kernel's ARP table.
    ''' </summary>
    Private Function ReadArpTable() As Dictionary(Of String, String)
        Dim arp As New Dictionary(Of String, String)
        For Each line As String In System.IO.File.ReadAllLines("/proc/net/arp")
            Dim f() As String = line.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            If f.Length >= 4 AndAlso f(3).Contains(":") AndAlso f(3) <> "00:00:00:00:00:00" Then
                arp(f(0)) = f(3).Replace(":", "").ToUpper()
            End If
        Next
        Return arp
    End Function
End Class
