Namespace Global.CLWebServer

    ''' <summary>
    ''' Maps the bare names players request to what is served: a local file's path, or a text held
    ''' in memory. A name never added is looked for in rootFolder; with an empty rootFolder it is
    ''' not found. Adding a name again replaces it. Add may run while the server reads.
    ''' </summary>
    Public Class HTTPRedirector
        Private m_rootFolder As String
        Private m_entries As New Dictionary(Of String, Entry)

        Private Class Entry
            Public Target As String
            Public IsText As Boolean
        End Class

        Public Sub New(ByVal rootFolder As String)
            m_rootFolder = rootFolder
        End Sub

        ''' <summary>
        ''' With isText False, target is the path of the file served under name; with True,
        ''' target is the text itself, served as UTF-8.
        ''' </summary>
        Public Sub Add(ByVal name As String, ByVal target As String, ByVal isText As Boolean)
            SyncLock m_entries
                m_entries(name) = New Entry With {.Target = target, .IsText = isText}
            End SyncLock
        End Sub

        ''' <summary>
        ''' The content served under name, or Nothing when there is none or it cannot be opened.
        ''' </summary>
        Friend Function Open(ByVal name As String) As System.IO.Stream
            Dim e As Entry = Nothing
            SyncLock m_entries
                m_entries.TryGetValue(name, e)
            End SyncLock
            If e IsNot Nothing AndAlso e.IsText Then
                Return New System.IO.MemoryStream(New System.Text.UTF8Encoding(False).GetBytes(e.Target))
            End If
            Dim sPath As String
            If e IsNot Nothing Then
                sPath = e.Target
            ElseIf String.IsNullOrEmpty(m_rootFolder) Then
                Return Nothing
            Else
                sPath = System.IO.Path.Combine(m_rootFolder, name)
            End If
            Try
                Return New System.IO.FileStream(sPath, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
    End Class

    ''' <summary>
    ''' An HTTP/1.0 server on every local address of one port. Each connection is served on a
    ''' thread of its own, and StatusUpdate is raised on that thread: ETStartDownload with the name
    ''' asked for, ETDownloadProgress each time the percentage changes, ETStopDownload when sending
    ''' ends, then ETDownloadComplete. A name the redirector cannot serve answers 404 and completes
    ''' with ErrorOccurred.
    ''' </summary>
    Public Class MyWebServer
        Public Enum WebServerEventType
            ETStartDownload
            ETDownloadProgress
            ETStopDownload
            ETDownloadComplete
        End Enum

        Public Class ed_http_get
            Public request_file_name As String
        End Class

        Public Class ed_download_progress
            Public downloaded_size As Long
            Public percent_complete As Integer
        End Class

        Public Class ed_request_complete
            Public ErrorOccurred As Boolean
            Public Message As String
        End Class

        Public Event StatusUpdate(ByVal etype As WebServerEventType, ByVal edata As Object)

        Private m_redirector As HTTPRedirector
        Private m_listener As System.Net.Sockets.TcpListener

        ''' <summary>
        ''' Starts listening at once; a port in use throws a SocketException.
        ''' </summary>
        Public Sub New(ByVal redirector As HTTPRedirector, ByVal port As Integer)
            m_redirector = redirector
            m_listener = New System.Net.Sockets.TcpListener(System.Net.IPAddress.Any, port)
            m_listener.Start()
            Dim t As New System.Threading.Thread(AddressOf AcceptLoop)
            t.IsBackground = True
            t.Start()
        End Sub

        ''' <summary>
        ''' Stops listening and frees the port. Downloads already under way run on to their end.
        ''' </summary>
        Public Sub CloseServer()
            m_listener.Stop()
        End Sub

        Private Sub AcceptLoop()
            Do
                Dim client As System.Net.Sockets.TcpClient
                Try
                    client = m_listener.AcceptTcpClient()
                Catch ex As Exception
                    Exit Do
                End Try
                Dim t As New System.Threading.Thread(AddressOf Serve)
                t.IsBackground = True
                t.Start(client)
            Loop
        End Sub

        Private Sub Serve(ByVal o As Object)
            Dim client As System.Net.Sockets.TcpClient = CType(o, System.Net.Sockets.TcpClient)
            Dim done As ed_request_complete = Nothing
            Try
                Using client
                    Dim ns As System.Net.Sockets.NetworkStream = client.GetStream()
                    Dim reader As New System.IO.StreamReader(ns, System.Text.Encoding.ASCII)
                    Dim sRequest As String = reader.ReadLine()
                    ' The headers are read to the blank line, so that closing leaves nothing unread.
                    Dim sLine As String = sRequest
                    Do While Not String.IsNullOrEmpty(sLine)
                        sLine = reader.ReadLine()
                    Loop
                    Dim parts As String() = If(sRequest, "").Split(" "c)
                    If parts.Length < 2 Then Exit Sub

                    ' "GET /dir/a%20b.mpg?x HTTP/1.0" asks for "a b.mpg".
                    Dim sName As String = parts(1).Split("?"c)(0)
                    sName = Uri.UnescapeDataString(sName)
                    sName = sName.Substring(sName.LastIndexOfAny(New Char() {"/"c, "\"c}) + 1)
                    RaiseEvent StatusUpdate(WebServerEventType.ETStartDownload, New ed_http_get With {.request_file_name = sName})

                    Dim body As System.IO.Stream = m_redirector.Open(sName)
                    If body Is Nothing Then
                        done = New ed_request_complete With {.ErrorOccurred = True, .Message = "File not found: " & sName}
                        WriteAscii(ns, "HTTP/1.0 404 Not Found" & vbCrLf & "Content-Length: 0" & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                        Exit Sub
                    End If

                    Using body
                        Dim total As Long = body.Length
                        done = New ed_request_complete With {.ErrorOccurred = True, .Message = "Transfer of " & sName & " broken off"}
                        Try
                            WriteAscii(ns, "HTTP/1.0 200 OK" & vbCrLf & "Content-Type: application/octet-stream" & vbCrLf & "Content-Length: " & total & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                            Dim buf(65535) As Byte
                            Dim sent As Long = 0
                            Dim lastPercent As Integer = -1
                            Dim n As Integer = body.Read(buf, 0, buf.Length)
                            Do While n > 0
                                ns.Write(buf, 0, n)
                                sent += n
                                Dim pct As Integer = CInt(sent * 100 \ total)
                                If pct <> lastPercent Then
                                    lastPercent = pct
                                    RaiseEvent StatusUpdate(WebServerEventType.ETDownloadProgress, New ed_download_progress With {.downloaded_size = sent, .percent_complete = pct})
                                End If
                                n = body.Read(buf, 0, buf.Length)
                            Loop
                            done = New ed_request_complete With {.ErrorOccurred = False, .Message = sName & " sent"}
                        Finally
                            RaiseEvent StatusUpdate(WebServerEventType.ETStopDownload, Nothing)
                        End Try
                    End Using
                End Using
            Catch ex As Exception
                If done IsNot Nothing Then done.Message &= ": " & ex.Message
            Finally
                If done IsNot Nothing Then RaiseEvent StatusUpdate(WebServerEventType.ETDownloadComplete, done)
            End Try
        End Sub

        Private Shared Sub WriteAscii(ByVal ns As System.IO.Stream, ByVal s As String)
            Dim b As Byte() = System.Text.Encoding.ASCII.GetBytes(s)
            ns.Write(b, 0, b.Length)
        End Sub
    End Class

End Namespace
