<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The lab of stubs/tnet300 (lab.sh): its stand-in players' addresses and folders, and the
''' shared loader run to the end of one action. The tests run inside the lab's loader namespace.
''' </summary>
Public Module Lab
    Public Function PlayerIP(ByVal i As Integer) As String
        Return System.IO.File.ReadAllLines("/tmp/tnet300-lab/players")(i - 1).Trim()
    End Function

    Public Function PlayerFolder(ByVal i As Integer, ByVal fileType As Integer) As String
        Return "/tmp/tnet300-lab/p" & i & "/" & fileType
    End Function

    Public Function Player(ByVal i As Integer, Optional ByVal plo As PlayListObj = Nothing) As PlayerObj
        Return New PlayerObj("player " & i, PlayerIP(i), If(plo, New PlayListObj()))
    End Function

    ''' <summary>
    ''' The lab's plain host (lab.sh start --plain) as a player: it answers no SNMP.
    ''' </summary>
    Public Function SilentPlayer() As PlayerObj
        Return New PlayerObj("plain host", "10.77.0.50")
    End Function

    ''' <summary>
    ''' Stops player i's snmpd, so that the player answers no SNMP, or lets it go on.
    ''' </summary>
    Public Sub PauseSNMP(ByVal i As Integer, ByVal paused As Boolean)
        Dim pid As String = System.IO.File.ReadAllText("/tmp/tnet300-lab/p" & i & "/snmpd.pid").Trim()
        Diagnostics.Process.Start("kill", If(paused, "-STOP ", "-CONT ") & pid).WaitForExit()
    End Sub

    ''' <summary>
    ''' Pauses player i's snmpd from the loader's first message that starts with message on, and
    ''' lets it go on at the operation's completion, so that Run finds the players answering.
    ''' </summary>
    Public Sub PauseSNMPFrom(ByVal i As Integer, ByVal message As String)
        AddHandler Loader().TLEvent, Sub(eo)
                                         If eo.Message.StartsWith(message) Then PauseSNMP(i, True)
                                         If eo.EventType = TNETLoader.TLEventType.ETOperationComplete Then PauseSNMP(i, False)
                                     End Sub
    End Sub

    ''' <summary>Pumps messages until until() or the seconds have passed.</summary>
    Public Sub Pump(ByVal until As Func(Of Boolean), Optional ByVal seconds As Integer = 10)
        Dim stopAt As Date = Now.AddSeconds(seconds)
        Do Until until() OrElse Now > stopAt
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Public Function Loader() As TNETLoader
        Return TNETLoader.Instance()
    End Function

    ''' <summary>
    ''' A new shared loader, so that no window or test before leaves its idle loop or a closed
    ''' worker in the way.
    ''' </summary>
    Public Sub NewLoader()
        GetType(TNETLoader).GetField("m_instance", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Runs the action and returns its events up to ETOperationComplete.
    ''' </summary>
    Public Function Run(ByVal action As String, ByVal data As Object, Optional ByVal seconds As Integer = 180) As List(Of TNETLoader.TLEventObj)
        Dim events As New List(Of TNETLoader.TLEventObj)
        Dim done As New Threading.ManualResetEvent(False)
        Loader().SetTLEventHandler(Sub(eo)
                                       SyncLock events
                                           events.Add(eo)
                                       End SyncLock
                                       If eo.EventType = TNETLoader.TLEventType.ETOperationComplete Then done.Set()
                                   End Sub)
        Assert.True(Loader().PerformAction(action, data))
        Assert.True(done.WaitOne(seconds * 1000), action & " did not complete")
        ' The worker is busy a little past the completion event (it stops its HTTP server).
        Do While Loader().IsBusy()
            Threading.Thread.Sleep(100)
        Loop
        WaitForPlayers()
        Return events
    End Function

    ''' <summary>
    ''' Several actions end by rebooting the player: waits until the players answer again.
    ''' </summary>
    Public Sub WaitForPlayers()
        Threading.Thread.Sleep(1000)
        For Each ip As String In System.IO.File.ReadAllLines("/tmp/tnet300-lab/players")
            Dim tries As Integer = 40
            Do Until SNMPLib.SNMPCommander.Instance().SNMPGet("enterprises.technovare.tnet300.system.tnetVersion.0", ip.Trim(), "public") OrElse tries = 0
                tries -= 1
            Loop
        Next
    End Sub

    Public Function Errors(ByVal events As List(Of TNETLoader.TLEventObj)) As Integer
        Return CType(events.Last().EventTypeData, TNETLoader.CompleteStatus).errorCount
    End Function

    Public Function TempFile(ByVal name As String, ByVal content As String) As String
        Dim dir As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "nortalor-tests")
        System.IO.Directory.CreateDirectory(dir)
        Dim path As String = System.IO.Path.Combine(dir, name)
        System.IO.File.WriteAllText(path, content)
        Return path
    End Function
End Module
