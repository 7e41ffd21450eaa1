Imports System.Net
Imports System.Net.Sockets
Imports System.Text.ASCIIEncoding
Imports System.Threading
Imports System.Timers

''' <summary>
''' Sends UDP datagrams and passes every reply, error or timeout to Receiver on a background loop.
''' </summary>
Public Class UDPSession
    'Receiver is the event which will fire when a packet is received
    'The user of the UDPSession must create a function to handle it and pass it the Session
    Public Delegate Sub ReceiveMessage(ByVal rdata As Byte(), ByVal Address As String, ByVal Port As Integer)

    ''' <summary>
    ''' An empty byte array means no data: a send error, receive error or timeout.
    ''' </summary>
    Public Receiver As ReceiveMessage

    Dim tReceiver As Thread
    Dim myUdpClient As UdpClient

    Private mLastError As String

    Private UdpTimer As Timers.Timer
    Private bUseTimer As Boolean

    Public ReadOnly Property LastError() As String
        Get
            Return mLastError
        End Get
    End Property

    Sub New()
        UdpTimer = New Timers.Timer
        UdpTimer.Enabled = False
    End Sub

    ''' <summary>
    ''' Bind a local port
    ''' Start a receive thread
    ''' </summary>
    Public Sub StartSession(Optional ByVal timeout As Integer = 0)

        If Not timeout = 0 Then
            UdpTimer.Interval = timeout
            bUseTimer = True
            ' Elapsed runs on a thread-pool thread, so Receiver can be called from there as well
            ' as from the receive thread.
            ' Removed first, so a session started again keeps one handler.
            RemoveHandler UdpTimer.Elapsed, AddressOf UdpTimeout
            AddHandler UdpTimer.Elapsed, AddressOf UdpTimeout
        Else
            bUseTimer = False
        End If

        UdpTimer.Enabled = False

        ' Setup UDP port
        myUdpClient = New UdpClient(0) 'try autobinding instead of 1027

        'setup receiver thread and start it
        tReceiver = New Thread(New ThreadStart(AddressOf ReceiverThread))
        ' The thread is not marked as background, so it keeps the process alive until StopSession
        ' closes the socket.
        tReceiver.Start()
    End Sub

    ''' <summary>
    ''' Close and Unbind port
    ''' The receive thread ends on the closed socket (aborting it crashes Mono)
    ''' </summary>
    Public Sub StopSession()
        UdpTimer.Enabled = False

        ' Cleared before the socket closes, so the exception raised by closing does not reach the
        ' handler.
        Receiver = Nothing

        myUdpClient.Close()
    End Sub

    ''' <summary>
    ''' Send data and start the receive timeout
    ''' </summary>
    ''' <param name="data">Data to send</param>
    ''' <param name="length">Length of data</param>
    ''' <param name="IP">IP address to send to</param>
    ''' <param name="Port">Port to send UDP packet to</param>
    Public Sub SendData(ByVal data As Byte(), ByVal length As Integer, ByVal IP As String, ByVal Port As Integer)
        Try
            myUdpClient.Send(data, length, IP, Port)
            StartReceiveTimeout()
        Catch ex As Exception
            If Not IsNothing(Receiver) Then
                Dim bytes As Byte() = {}
                Receiver.Invoke(bytes, "", 0)
            End If
            mLastError = "Send Error: " & ex.Message
            Console.WriteLine("Failed to Send UDP data: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Receive Thread waits for any packets that come in on the bound port
    ''' When it receives a packet it invokes the Receiver Event
    ''' </summary>
    Private Sub ReceiverThread()
        Dim ResponseData As Byte()

        ' The loop ends when StopSession closes the socket; other errors are reported and it keeps
        ' receiving.
        While 1 = 1
            Dim RemoteIpEndPoint As New IPEndPoint(IPAddress.Parse("127.0.0.1"), 0) 'IPEndPoint object will allow us to read datagrams sent from any source.
            Try
                ' Blocks until a message returns on this socket from a remote host.
                ResponseData = myUdpClient.Receive(RemoteIpEndPoint)
                StopReceiveTimeout()
                If Not IsNothing(Receiver) Then
                    Receiver(ResponseData, RemoteIpEndPoint.Address.ToString, RemoteIpEndPoint.Port)
                End If
                'Debug code
                Console.WriteLine("UDPSession: Received message from " & RemoteIpEndPoint.Address.ToString & " on their port number " & RemoteIpEndPoint.Port.ToString)

            Catch ex As ObjectDisposedException
                Exit While
            Catch ex As Exception
                If Not IsNothing(Receiver) Then
                    Dim ebytes As Byte() = {}
                    Receiver.Invoke(ebytes, RemoteIpEndPoint.Address.ToString, RemoteIpEndPoint.Port)
                End If
                mLastError = "Receive Error: " & ex.Message
                Console.WriteLine("IGNORED receive exception: " & ex.Message)
            End Try
        End While
    End Sub

    Private Sub StartReceiveTimeout()
        If bUseTimer Then
            ' AutoReset is left at its default, so the timer keeps firing until it is stopped.
            UdpTimer.Start()
        End If
    End Sub

    Private Sub ResetReceiveTimeout()
        If bUseTimer = True And UdpTimer.Enabled = True Then
            UdpTimer.Stop()
            UdpTimer.Start()
        End If
    End Sub

    Private Sub StopReceiveTimeout()
        UdpTimer.Stop()
    End Sub

    Private Sub UdpTimeout(ByVal Sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Console.WriteLine("UDP TIMEOUT")
        If bUseTimer = True Then
            If Not IsNothing(Receiver) Then
                Dim bytes As Byte() = {}
                Receiver.Invoke(bytes, "", 0)
                mLastError = "Receive Error: Timeout"
                ' The timer is stopped only when a handler exists. Without one it fires again
                ' every interval.
                UdpTimer.Stop()
            End If
        End If

    End Sub

End Class
