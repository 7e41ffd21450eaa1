''' <summary>
''' Checking for updates: UpdateChecker and DialogCheckForUpdates against the stand-in update server
''' (stubs/updateserver), started on 127.0.0.1 and a free port for each test.
''' </summary>
<Collection("Forms")>
Public Class UpdateCheckerTests
    <Fact>
    Public Sub TheDialogShowsANewerRelease()
        Dim port As Integer = FreePort()
        ' StartServer returns only once the server prints that it listens. Kill in the Finally
        ' stops the python process, and Using then releases the Process object.
        Using server As Process = StartServer(port, "1.2.0", "http://127.0.0.1/setup.exe", "Faster scan")
            Dim s = Global.NortaLor.My.Settings
            ' My.Settings is shared by the whole test process, so the old address and ID are saved
            ' here and restored in the Finally block.
            Dim oldAddress As String = s.UpdateAddress, oldId As String = s.UpdateID
            s.UpdateAddress = "http://127.0.0.1:" & port
            s.UpdateID = "qs400"
            Try
                Using d As New DialogCheckForUpdates()
                    d.Show()
                    Dim until As Date = Now.AddSeconds(10)
                    ' Application.DoEvents runs the form's message loop so the dialog can replace
                    ' its "Checking" text. The loop ends on any change of that text or after 10
                    ' seconds.
                    While d.lblResult.Text = "Checking for updates ..." AndAlso Now < until
                        Application.DoEvents()
                    End While
                    Assert.Equal("Update available! Go to link below for update.", d.lblResult.Text)
                    Assert.Equal("http://127.0.0.1/setup.exe", d.LinkLabel1.Text)
                    Assert.Equal("Faster scan", d.tbDescription.Text)
                    Assert.Equal("Current version: 1000   New version: 1.2.0", d.lblVersions.Text)
                    Assert.True(d.OK_Button.Enabled)
                    d.Close()
                End Using
            Finally
                s.UpdateAddress = oldAddress
                s.UpdateID = oldId
                server.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TheSameVersionIsNoUpdate()
        Dim port As Integer = FreePort()
        Using server As Process = StartServer(port, "1.0.0.0", "http://127.0.0.1/setup.exe", "Same")
            Try
                Dim r = Check("http://127.0.0.1:" & port & "/update.php?v=1000&id=qs400")
                Assert.False(r.gotError)
                Assert.False(r.updateObj.update_available)
            Finally
                server.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub NoServerGivesAnError()
        ' Nothing listens on a freshly released port, so the connection is refused and the result
        ' carries gotError.
        Dim r = Check("http://127.0.0.1:" & FreePort() & "/update.php?v=1000&id=qs400")
        Assert.True(r.gotError)
    End Sub

    <Fact>
    Public Sub CancelEndsTheCheckAtOnceWithOneErrorResult()
        ' A listener that never answers keeps the check running.
        Dim silent As New System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0)
        silent.Start()
        Try
            Dim results As New List(Of CLAppUpdate.UpdateChecker.UpdateResult)
            Dim uc As New CLAppUpdate.UpdateChecker()
            AddHandler uc.UpdateCompleted, Sub(r) results.Add(r)
            ' Points the checker at a listener that accepts connections but never replies, so the
            ' check is still pending when it is cancelled.
            uc.StartCheckUpdate("http://127.0.0.1:" & CType(silent.LocalEndpoint, System.Net.IPEndPoint).Port & "/update.php?v=1000&id=qs400")
            uc.CancelCheckUpdate()
            ' Exactly one result must exist immediately after CancelCheckUpdate returns. This
            ' means the cancel raises UpdateCompleted before returning.
            Assert.Equal(1, results.Count)
            Assert.True(results(0).gotError)
            ' After the sleep the count must still be 1, so the abandoned request never raises a
            ' second result.
            Threading.Thread.Sleep(1000)
            Assert.Equal(1, results.Count)
        Finally
            silent.Stop()
        End Try
    End Sub

    Private Shared Function Check(ByVal url As String) As CLAppUpdate.UpdateChecker.UpdateResult
        Dim result As CLAppUpdate.UpdateChecker.UpdateResult = Nothing
        Dim done As New Threading.ManualResetEvent(False)
        Dim uc As New CLAppUpdate.UpdateChecker()
        ' The handler stores the result before calling Set. Because of that order, reading result
        ' after WaitOne sees the value.
        AddHandler uc.UpdateCompleted, Sub(r)
                                           result = r
                                           done.Set()
                                       End Sub
        uc.StartCheckUpdate(url)
        ' Waits up to 10 seconds for UpdateCompleted and fails with "no result" otherwise.
        Assert.True(done.WaitOne(10000), "no result")
        Return result
    End Function

    Private Shared Function FreePort() As Integer
        ' Port 0 lets the system pick a free port. The listener is stopped at once, so another
        ' process could take the port before the test uses it.
        Dim l As New System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, System.Net.IPEndPoint).Port
        l.Stop()
        Return port
    End Function

    ''' <summary>
    ''' Starts the stand-in with one release and returns once it listens.
    ''' </summary>
    Private Shared Function StartServer(ByVal port As Integer, ByVal version As String, ByVal installer As String, ByVal description As String) As Process
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        ' Climbs from the test binary folder through its parents until the stub script is found.
        ' If no parent holds it, GetDirectoryName ends at Nothing and Path.Combine throws.
        While Not IO.File.Exists(IO.Path.Combine(dir, "stubs/updateserver/updateserver.py"))
            dir = IO.Path.GetDirectoryName(dir)
        End While
        ' The script path and description are quoted because they can contain spaces, as in
        ' "Faster scan".
        Dim psi As New ProcessStartInfo("python3", String.Format("""{0}"" {1} --release {2} {3} ""{4}""",
            IO.Path.Combine(dir, "stubs/updateserver/updateserver.py"), port, version, installer, description))
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        Dim p As Process = Process.Start(psi)
        ' Blocks until the server's first output line and requires it to begin with "listening".
        Assert.StartsWith("listening", p.StandardOutput.ReadLine())
        Return p
    End Function
End Class
