Imports System.IO

''' <summary>
''' The loader's jobs run through TNETLoader against the lab's first stand-in player.
''' </summary>
Public Class LoaderTests
    ''' <summary>
    ''' Each test starts from a new shared loader.
    ''' </summary>
    Public Sub New()
        NewLoader()
    End Sub

    Private Shared Function OnePlayer(ByVal p As PlayerObj) As List(Of PlayerObj)
        Return New List(Of PlayerObj) From {p}
    End Function

    ''' <summary>
    ''' The player's state as the idle loop next reports it.
    ''' </summary>
    Private Shared Function IdleStatus(ByVal p As PlayerObj) As TNETLoader.IdleStatus
        ' Starts the idle loop with p as the hot player and keeps the first status it reports,
        ' then stops the loop. The status is written on the handler's thread and read only after
        ' the wait handle is set. A missing status fails within 30 seconds.
        Dim status As TNETLoader.IdleStatus = Nothing
        Dim got As New Threading.ManualResetEvent(False)
        Loader().SetIdleLoopStatusHandler(Sub(eo)
                                              status = CType(eo.EventTypeData, TNETLoader.IdleStatus)
                                              got.Set()
                                          End Sub)
        Dim id As New TNETLoader.IdleLoopData
        id.players = OnePlayer(p)
        id.hotPlayerIP = p.IPAddress
        Assert.True(Loader().PerformAction("START_IDLE_LOOP", id))
        Assert.True(got.WaitOne(30000))
        Loader().PerformAction("STOP_IDLE_LOOP", Nothing)
        Return status
    End Function

    <Fact>
    Public Sub DownloadLoadsThePlayListAndStopStopsIt()
        ' Files of 3000 and 5000 bytes let the sizes on the player show that each file arrived
        ' whole.
        Dim files As New List(Of String) From {TempFile("one.mpg", New String("a"c, 3000)), TempFile("two.mpg", New String("b"c, 5000))}
        Dim p As PlayerObj = Player(1, New PlayListObj("", files))
        Dim dd As New TNETLoader.DownloadData
        dd.players = OnePlayer(p)
        dd.serverFilePath = ""
        ' Port 7898 is also the port the fetch test below reads info.jpg from on 127.0.0.1.
        dd.serverPort = 7898
        dd.bAutoDetectServerIP = True
        Assert.Equal(0, Errors(Run("DOWNLOAD", dd)))
        Assert.Equal(3000L, New FileInfo(Path.Combine(PlayerFolder(1, 0), "one.mpg")).Length)
        Assert.Equal(5000L, New FileInfo(Path.Combine(PlayerFolder(1, 0), "two.mpg")).Length)

        ' After the download, the idle loop reports the first play-list item as playing.
        Dim st As TNETLoader.IdleStatus = IdleStatus(p)
        Assert.Equal(TNETLoader.TLPlayerState.PSVideoOn, st.PlayerState)
        Assert.Equal("one.mpg", st.VideoFile)

        Dim sd As New TNETLoader.StatusData
        sd.players = OnePlayer(p)
        Assert.Equal(0, Errors(Run("STOP", sd)))
        ' STOP turns the video off, as the next idle status shows.
        Assert.Equal(TNETLoader.TLPlayerState.PSVideoOff, IdleStatus(p).PlayerState)

        ' A video on the first item (layer 0) is a video too.
        Dim sc As SNMPLib.SNMPCommander = SNMPLib.SNMPCommander.Instance()
        ' Setting activeLayer to 0 and playMedia to a video directly over SNMP checks that a video
        ' on layer 0 is reported as a video playing, not as a browser page.
        Assert.True(sc.SNMPSet("enterprises.technovare.tnet300.player.activeLayer.0", p.IPAddress, "public", 0, SNMPLib.SNMPCommander.Type.IntegerValue))
        Assert.True(sc.SNMPSet("enterprises.technovare.tnet300.player.playMedia.0", p.IPAddress, "public", "ide::video://two.mpg", SNMPLib.SNMPCommander.Type.StringValue))
        st = IdleStatus(p)
        Assert.True(st.VideoPlaying)
        Assert.Equal("two.mpg", st.VideoFile)
        Assert.False(st.BrowserPlaying)
    End Sub

    <Fact>
    Public Sub APlayerThatStopsAnsweringDuringATransferEndsTheDownloadWithACommunicationError()
        ' Removing three.mpg first ensures that no copy from an earlier run is already on the
        ' player.
        File.Delete(Path.Combine(PlayerFolder(1, 0), "three.mpg"))
        Dim p As PlayerObj = Player(1, New PlayListObj("", New List(Of String) From {TempFile("three.mpg", "c")}))
        Dim dd As New TNETLoader.DownloadData
        dd.players = OnePlayer(p)
        dd.serverFilePath = ""
        dd.serverPort = 7898
        dd.bAutoDetectServerIP = True
        ' The player's snmpd is stopped at the first message starting with "Downloading file
        ' three.mpg" and resumed at completion, so the player goes silent in the middle of the
        ' transfer.
        PauseSNMPFrom(1, "Downloading file three.mpg")
        Try
            ' The completion event's message is checked, not only its error count.
            Dim complete = Run("DOWNLOAD", dd).First(Function(eo) eo.EventType = TNETLoader.TLEventType.ETOperationComplete)
            Assert.Equal("ERROR: SNMP Communication Error", complete.Message)
        Finally
            ' Resumes snmpd even when an assertion fails, so that later tests find the player
            ' answering.
            PauseSNMP(1, False)
        End Try
    End Sub

    <Fact>
    Public Sub AFetchEndingOutsideATransferWaitLeavesTheWorkerRunning()
        ' As a window busy with an event of the worker while a player's fetch ends.
        AddHandler Loader().TLEvent, Sub(eo)
                                         ' On the info file's completion message, the handler
                                         ' itself fetches info.jpg from port 7898 and then sleeps
                                         ' a second, keeping the worker's event busy while the
                                         ' player's fetch ends. A following GET_FILES with no
                                         ' errors shows the worker still runs.
                                         If eo.Message = "Download complete for info.jpg" Then
                                             Call New Net.WebClient().DownloadData("http://127.0.0.1:7898/info.jpg")
                                             Threading.Thread.Sleep(1000)
                                         End If
                                     End Sub
        Dim isd As New TNETLoader.InfoScreenData
        isd.players = OnePlayer(Player(1))
        isd.serverPort = 7898
        Assert.Equal(0, Errors(Run("SHOW_INFO_SCREEN", isd, 60)))
        Dim gfp As New TNETLoader.GetFileParms
        gfp.player = Player(1)
        Assert.Equal(0, Errors(Run("GET_FILES", gfp, 30)))
    End Sub

    <Fact>
    Public Sub QueuedSNMPRequestsEachAnswerTheirOwnCaller()
        Dim sc As SNMPLib.SNMPCommander = SNMPLib.SNMPCommander.Instance()
        Dim oids As String() = {"enterprises.technovare.tnet300.system.tnetVersion.0", "enterprises.technovare.tnet300.media.freeSpace.0"}
        Dim expected As New List(Of String)
        Dim results As List(Of String)() = {New List(Of String), New List(Of String)}
        For i As Integer = 0 To 1
            ' Each OID's expected value is first read directly, then the same OID is queued on the
            ' loader with a callback that adds only to its own list.
            Assert.True(sc.SNMPGet(oids(i), PlayerIP(1), "public"))
            expected.Add(sc.SNMPResult)
            Dim mine As List(Of String) = results(i)
            Loader().SNMPGetCommand(PlayerIP(1), 161, oids(i), Sub(err, result) mine.Add(result))
        Next
        Assert.True(Loader().PerformAction("STOP_IDLE_LOOP", Nothing))
        Dim stopAt As Date = Now.AddSeconds(20)
        ' Waits up to 20 seconds for the second answer, then two more seconds, so that a repeated
        ' or misrouted answer would also have arrived before the checks.
        Do Until results(1).Count > 0 OrElse Now > stopAt
            Threading.Thread.Sleep(100)
        Loop
        Threading.Thread.Sleep(2000)
        ' Each list must hold exactly one value, the one for its own OID; a swapped or duplicated
        ' answer fails.
        Assert.Equal({expected(0)}, results(0).ToArray())
        Assert.Equal({expected(1)}, results(1).ToArray())
    End Sub

    <Fact>
    Public Sub GetFilesListsThePlayersFilesAndDeleteFilesRemovesOne()
        ' Sizes of 1200 and 700 bytes let the listed sizes be matched to each file.
        File.WriteAllText(Path.Combine(PlayerFolder(1, 0), "keep.mpg"), New String("k"c, 1200))
        File.WriteAllText(Path.Combine(PlayerFolder(1, 0), "drop.mpg"), New String("d"c, 700))
        Dim gfp As New TNETLoader.GetFileParms
        gfp.player = Player(1)
        ' Single requires exactly one ETFilesOnPlayer event per GET_FILES.
        Dim found = Run("GET_FILES", gfp).Where(Function(eo) eo.EventType = TNETLoader.TLEventType.ETFilesOnPlayer).Single()
        Dim fl As SmartFileList = CType(found.EventTypeData, TNETLoader.FilesOnPlayerData).FilesOnPlayer
        Assert.Equal(1200L, fl.List.Single(Function(f) f.Name = "keep.mpg").Size)
        Assert.Equal(700L, fl.List.Single(Function(f) f.Name = "drop.mpg").Size)

        Dim p As PlayerObj = Player(1)
        Dim doomed As New SmartFileList
        doomed.Add("drop.mpg", 0)
        ' DELETE_FILES takes the files to remove from each player's Tag, as a SmartFileList.
        p.Tag = doomed
        Dim dfd As New TNETLoader.DeleteFileData
        dfd.players = OnePlayer(p)
        Assert.Equal(0, Errors(Run("DELETE_FILES", dfd)))
        Assert.False(File.Exists(Path.Combine(PlayerFolder(1, 0), "drop.mpg")))
        Assert.True(File.Exists(Path.Combine(PlayerFolder(1, 0), "keep.mpg")))

        ' A player that does not answer counts an error, and the players after it are done.
        Dim silent As PlayerObj = SilentPlayer()
        ' The silent player comes first: its failure counts as one error, and keep.mpg is still
        ' deleted from the player after it.
        silent.Tag = doomed
        p.Tag = New SmartFileList
        p.Tag.Add("keep.mpg", 0)
        dfd.players = New List(Of PlayerObj) From {silent, p}
        Assert.Equal(1, Errors(Run("DELETE_FILES", dfd)))
        Assert.False(File.Exists(Path.Combine(PlayerFolder(1, 0), "keep.mpg")))
    End Sub

    <Fact>
    Public Sub FormatMediaEmptiesTheCard()
        File.WriteAllText(Path.Combine(PlayerFolder(1, 0), "old.mpg"), "old")
        Dim fd As New TNETLoader.FormatMediaData
        fd.PlayerIP = PlayerIP(1)
        ' FORMAT_MEDIA takes one player's IP rather than a player list.
        Assert.Equal(0, Errors(Run("FORMAT_MEDIA", fd)))
        Assert.Empty(Directory.GetFiles(PlayerFolder(1, 0)))
    End Sub

    <Fact>
    Public Sub SetResolutionChangesTheDisplayResolution()
        Dim rd As New TNETLoader.ResolutionData
        rd.players = OnePlayer(Player(1))
        ' The resolution value 2 is read back from the player as "2".
        rd.NewResolution = 2
        Assert.Equal(0, Errors(Run("SET_RESOLUTION", rd)))
        Dim sc As SNMPLib.SNMPCommander = SNMPLib.SNMPCommander.Instance()
        Assert.True(sc.SNMPGet("enterprises.technovare.tnet300.monitor.videoDisplayResolution.0", PlayerIP(1), "public"))
        Assert.Equal("2", sc.SNMPResult)
    End Sub

    <Fact>
    Public Sub InformationScreenIsShownAndDeleted()
        Dim isd As New TNETLoader.InfoScreenData
        isd.players = OnePlayer(Player(1))
        isd.serverPort = 7898
        Assert.Equal(0, Errors(Run("SHOW_INFO_SCREEN", isd)))
        ' The first two bytes are checked to show that the file on the player begins as a JPEG
        ' image.
        Dim jpg As Byte() = File.ReadAllBytes(Path.Combine(PlayerFolder(1, 2), "info.jpg"))
        Assert.Equal(New Byte() {&HFF, &HD8}, jpg.Take(2).ToArray())

        ' DELETE_INFO_SCREEN is given the player list itself, unlike the actions above that take a
        ' data object.
        Assert.Equal(0, Errors(Run("DELETE_INFO_SCREEN", OnePlayer(Player(1)))))
        Assert.False(File.Exists(Path.Combine(PlayerFolder(1, 2), "info.jpg")))
    End Sub

    <Fact>
    Public Sub FirmwareUpgradeIsFetchedAndBurnt()
        Dim ud As New TNETLoader.UpgradeData
        ud.players = OnePlayer(Player(1))
        ud.serverPort = 7898
        ud.fileName = TempFile("fw300.bin", New String("f"c, 4000))
        ud.IsFirmware = True
        Assert.Equal(0, Errors(Run("FIRMWARE_UPGRADE", ud)))
        ' The firmware lands in the player's upgrade folder with all of its 4000 bytes.
        Assert.Equal(4000L, New FileInfo("/tmp/tnet300-lab/p1/upgrade/fw300.bin").Length)
    End Sub

    <Fact>
    Public Sub ABurningPlayerThatStopsAnsweringFailsTheUpgrade()
        Dim ud As New TNETLoader.UpgradeData
        ud.players = OnePlayer(Player(1))
        ud.serverPort = 7898
        ud.fileName = TempFile("fw300.bin", "f")
        ud.IsFirmware = True
        ' snmpd is paused from the "Firmware burning" message onward; the upgrade must end with
        ' exactly one error within 120 seconds.
        PauseSNMPFrom(1, "Firmware burning")
        Try
            Assert.Equal(1, Errors(Run("FIRMWARE_UPGRADE", ud, 120)))
        Finally
            PauseSNMP(1, False)
        End Try
    End Sub

    <Fact>
    Public Sub XappLoadsWithThePlayersPasscodeOnlyAndIsErased()
        Dim lx As New TNETLoader.loadXAPP
        lx.player = Player(1)
        lx.serverPort = 7898
        lx.XappFile = TempFile("app.xapp", "xapp")
        lx.xapp_passcode = "not the passcode"
        ' A wrong passcode must give at least one error. The right one comes from TNET_PASSCODE,
        ' or the default shown if that variable is unset.
        Assert.NotEqual(0, Errors(Run("LOAD_XAPP", lx)))
        lx.xapp_passcode = If(Environment.GetEnvironmentVariable("TNET_PASSCODE"), "4711")
        Assert.Equal(0, Errors(Run("LOAD_XAPP", lx)))
        Assert.Equal("xapp", File.ReadAllText("/tmp/tnet300-lab/p1/xapp/app.xapp"))

        Dim ex As New TNETLoader.eraseXAPP
        ex.player = lx.player
        ex.xapp_passcode = lx.xapp_passcode
        Assert.Equal(0, Errors(Run("ERASE_XAPP", ex)))
        Assert.False(File.Exists("/tmp/tnet300-lab/p1/xapp/app.xapp"))
    End Sub

    <Fact>
    Public Sub SixButtonConfigurationIsStoredAndRemoved()
        Dim cfg As New TNETLoader.Set6ButtonCfg
        cfg.player = Player(1)
        cfg.serverPort = 7898
        ' The two lines joined by CRLF must be stored unchanged in xappcfg.txt in folder 4.
        cfg.configData = "1=one.mpg" & vbCrLf & "2=two.mpg"
        Assert.Equal(0, Errors(Run("SET_6BUTTON_CONFIGURATION", cfg)))
        Assert.Equal(cfg.configData, File.ReadAllText(Path.Combine(PlayerFolder(1, 4), "xappcfg.txt")))
        ' With removeConfiguration set, the same action deletes the file; against the silent
        ' player, it counts one error.
        cfg.removeConfiguration = True
        Assert.Equal(0, Errors(Run("SET_6BUTTON_CONFIGURATION", cfg)))
        Assert.False(File.Exists(Path.Combine(PlayerFolder(1, 4), "xappcfg.txt")))
        cfg.player = SilentPlayer()
        Assert.Equal(1, Errors(Run("SET_6BUTTON_CONFIGURATION", cfg)))
    End Sub

    <Fact>
    Public Sub IPSearchFindsThePlayersAndSkipsTheOtherHost()
        Dim ips As New IPSearch
        Dim done As New Threading.ManualResetEvent(False)
        Dim success As Boolean
        AddHandler ips.Complete, Sub(ok)
                                     success = ok
                                     done.Set()
                                 End Sub
        ips.PerformIPSearch(New String() {"10.77.0.1"}, New List(Of String) From {"0016E8??????"})
        Assert.True(done.WaitOne(60000))
        Assert.True(success)
        ' The addresses are sorted before comparing, so the order in which the search finds them
        ' does not matter; the plain host must not be among them.
        Assert.Equal(New String() {PlayerIP(1), PlayerIP(2)}, ips.IPMacPairList.Select(Function(o) o.IP).OrderBy(Function(ip) ip).ToArray())
    End Sub
End Class
