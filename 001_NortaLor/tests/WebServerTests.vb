Imports CLWebServer

''' <summary>
''' The HTTP server the players fetch their files from, through MyWebServer and HTTPRedirector,
''' fetched with WebClient on 127.0.0.1.
''' </summary>
Public Class WebServerTests
    ''' <summary>
    ''' Each StatusUpdate is stored as a pair of event type and event data. The handler and the test
    ''' can run on different threads, so every access to the list is done under SyncLock.
    ''' </summary>
    Private ReadOnly events As New List(Of Object())

    Private Sub OnStatus(ByVal etype As MyWebServer.WebServerEventType, ByVal edata As Object)
        SyncLock events
            events.Add(New Object() {etype, edata})
        End SyncLock
    End Sub

    ''' <summary>Waits for n ETDownloadComplete events and returns all events so far.</summary>
    Private Function WaitCompletes(ByVal n As Integer) As List(Of Object())
        ' Polls 100 times at 50 ms, about 5 seconds in all. It returns a copy so the caller can
        ' read it while events keep arriving.
        For i As Integer = 1 To 100
            SyncLock events
                If events.Where(Function(e) e(0) = MyWebServer.WebServerEventType.ETDownloadComplete).Count() >= n Then Return New List(Of Object())(events)
            End SyncLock
            Threading.Thread.Sleep(50)
        Next
        Throw New TimeoutException()
    End Function

    Private Shared Function FreePort() As Integer
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Return port
    End Function

    <Fact>
    Public Sub FileAndTextAreServedWithTheirEventsAndThePortOpensAgain()
        ' data(200000) holds 200001 bytes. Random(1) makes the contents repeat from run to run.
        Dim data(200000) As Byte
        Call New Random(1).NextBytes(data)
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "clweb a.bin")
        IO.File.WriteAllBytes(path, data)
        Dim rd As New HTTPRedirector("")
        ' The served name contains a space and is requested as a%20b.bin, so the server must
        ' decode the URL to find it.
        rd.Add("a b.bin", path, False)
        rd.Add("pl.txt", "first", True)
        ' "pl.txt" is added twice with text content. "second" is served, so the later Add wins.
        rd.Add("pl.txt", "second" & vbCrLf, True)
        Dim port As Integer = FreePort()
        Dim srv As New MyWebServer(rd, port)
        AddHandler srv.StatusUpdate, AddressOf OnStatus
        Dim wc As New Net.WebClient()
        Assert.Equal(data, wc.DownloadData("http://127.0.0.1:" & port & "/a%20b.bin"))
        Dim ev As List(Of Object()) = WaitCompletes(1)
        Assert.Equal("a b.bin", CType(ev(0)(1), MyWebServer.ed_http_get).request_file_name)
        ' Expects the events to end with the final progress report, then ETStopDownload, then the
        ' request-complete event. The progress report is third from the end and must show the full
        ' size at 100 percent.
        Dim last As MyWebServer.ed_download_progress = CType(ev(ev.Count - 3)(1), MyWebServer.ed_download_progress)
        Assert.Equal(CLng(data.Length), last.downloaded_size)
        Assert.Equal(100, last.percent_complete)
        Assert.True(ev.Count > 5)
        Assert.Equal(MyWebServer.WebServerEventType.ETStopDownload, ev(ev.Count - 2)(0))
        Assert.False(CType(ev(ev.Count - 1)(1), MyWebServer.ed_request_complete).ErrorOccurred)

        Assert.Equal("second" & vbCrLf, wc.DownloadString("http://127.0.0.1:" & port & "/pl.txt"))
        srv.CloseServer()
        ' A new server on the same port must work after CloseServer, which therefore has to
        ' release the listening socket. The reused redirector keeps its entries.
        srv = New MyWebServer(rd, port)
        Assert.Equal("second" & vbCrLf, wc.DownloadString("http://127.0.0.1:" & port & "/pl.txt"))
        srv.CloseServer()
        IO.File.Delete(path)
    End Sub

    <Fact>
    Public Sub NameNotAddedComesFromTheRootFolderOrIs404()
        Dim root As String = IO.Path.Combine(IO.Path.GetTempPath(), "clweb-root")
        IO.Directory.CreateDirectory(root)
        IO.File.WriteAllText(IO.Path.Combine(root, "copied.mpg"), "copy")
        Dim port As Integer = FreePort()
        ' Names never added are looked up in this root folder.
        Dim srv As New MyWebServer(New HTTPRedirector(root), port)
        AddHandler srv.StatusUpdate, AddressOf OnStatus
        Dim wc As New Net.WebClient()
        Assert.Equal("copy", wc.DownloadString("http://127.0.0.1:" & port & "/copied.mpg"))
        ' WebClient throws WebException for a 404 response, and its Response carries the status
        ' code.
        Dim ex As Net.WebException = Assert.Throws(Of Net.WebException)(Function() wc.DownloadString("http://127.0.0.1:" & port & "/missing.mpg"))
        Assert.Equal(Net.HttpStatusCode.NotFound, CType(ex.Response, Net.HttpWebResponse).StatusCode)
        ' Waits for both requests to complete. Single requires that exactly one request-complete
        ' event reports an error, the one for the missing file.
        Dim done As MyWebServer.ed_request_complete = WaitCompletes(2).Select(Function(e) e(1)).OfType(Of MyWebServer.ed_request_complete)().Single(Function(d) d.ErrorOccurred)
        Assert.True(done.ErrorOccurred)
        Assert.Contains("missing.mpg", done.Message)
        srv.CloseServer()
        IO.Directory.Delete(root, True)
    End Sub
End Class
