' Drives networked media players from one background worker thread: callers queue named commands,
' the worker runs them one at a time over SNMP, and a small HTTP server serves the files the
' players are told to fetch. PerformAction validates a request through PreChecks, starts the
' worker and queues the command. Each worker pass sleeps a second, runs the idle status check if
' it is enabled, pops at most one command and then clears the cancel flag. Results leave through
' TLEvent and IdleLoopStatus, both raised on the worker thread. The busy and cancel flags, command
' queue, idle state and server field are shared between callers and the worker.
Imports System.Threading

''' <summary>
''' Callers reach the object through Instance, since the constructor is Protected. Public members
''' may be called from any thread, while every Run method, the idle loop and the HTTP server start
''' all execute on the worker thread created in the constructor.
''' </summary>
Public Class TNETLoader
    ''' <summary>
    ''' Creates the worker thread without starting it; IsBackground lets the process end while the
    ''' thread is still running. The queue is wrapped by Queue.Synchronized so callers on any thread
    ''' can enqueue while the worker dequeues. Busy and cancel start at 0, which IsBusy and
    ''' IsCanceled read as False.
    ''' </summary>
    Protected Sub New()
        Me.m_bIdleLoopEnabled = False
        Me.m_threadBGLoader = New System.Threading.Thread(AddressOf BGLoaderThread)
        Me.m_threadBGLoader.IsBackground = True
        Me.CommandQueue = Queue.Synchronized(New Queue)
        Me.m_bBusy = 0
        Me.m_bCancel = 0
        Me.m_bAutoMode = False
        Me.m_IdleStateData = New IdleStateData
    End Sub

    ''' <summary>
    ''' Runs on the caller's thread before anything is queued. A False result always comes with an
    ''' ETOperationComplete event carrying error count 1, so a caller that only listens to events
    ''' still learns of the refusal. Only the names in the Select are accepted; INT_EXIT_THREAD,
    ''' GET_SNMP_COMMAND and SET_SNMP_COMMAND fall to Case Else, so those can be queued only through
    ''' this class's own methods.
    ''' </summary>
    Private Function PreChecks(ByVal Action As String, ByVal ActionData As Object) As Boolean

        ' The worker sets busy only after it pops a command, so a request made while an earlier
        ' one still waits in the queue passes this test and is queued behind it.
        If Me.IsBusy() Then
            'raise event here ERROR
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "ERROR: Loader is busy", New CompleteStatus(1, False))
            Return False
        End If

        Dim chkReturnData As Boolean = True

        Select Case Action
            Case "DOWNLOAD"
                ' ActionData is typed Object, so serverCopyFiles and serverFilePath are resolved
                ' by late binding; a DOWNLOAD request must pass an object with both members,
                ' normally a DownloadData. The path must be non-empty only when files are to be
                ' copied.
                If ActionData.serverCopyFiles = True Then
                    If ActionData.serverFilePath.Length = 0 Then
                        Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "ERROR: Invalid server file path", New CompleteStatus(1, False))
                        chkReturnData = False
                    End If
                End If
            Case "STOP"
            Case "START_IDLE_LOOP"
            Case "STOP_IDLE_LOOP"
            Case "DELETE_FILES"
            Case "GET_FILES"
            Case "SET_RESOLUTION"
            Case "SET_HOT_PLAYER"
            Case "FORMAT_MEDIA"
            Case "FIRMWARE_UPGRADE"
            Case "SOFTWARE_UPGRADE"
            Case "SHOW_INFO_SCREEN"
            Case "DELETE_INFO_SCREEN"
            ' DOWNLOAD_FILE_LIST is accepted here, and the worker does nothing for it beyond
            ' clearing the busy flag.
            Case "DOWNLOAD_FILE_LIST"
            Case "SET_6BUTTON_CONFIGURATION"
            Case "LOAD_XAPP"
            Case "ERASE_XAPP"
            Case Else
                Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "ERROR: Invalid request", New CompleteStatus(1, False))
                chkReturnData = False
        End Select

        Return chkReturnData

    End Function

    ''' <summary>
    ''' Carries ETIdleStatus and ETPlayListLoaded records. RaiseEvent calls handlers synchronously
    ''' on the raising thread, here the worker, so a UI handler has to marshal to its own thread.
    ''' </summary>
    Public Event IdleLoopStatus As IdleLoopStatusHandler

    ''' <summary>
    ''' Remembers only the handler added through SetIdleLoopStatusHandler so a later call can remove
    ''' it; handlers attached elsewhere with AddHandler are left alone.
    ''' </summary>
    Private lastIdleLoopStatusHandler As IdleLoopStatusHandler

    ''' <summary>
    ''' Replaces rather than adds: calling it with handler A and then with handler B leaves only B
    ''' subscribed through this method.
    ''' </summary>
    Public Sub SetIdleLoopStatusHandler(ByVal idleStatusHandler As IdleLoopStatusHandler)
        If Not lastIdleLoopStatusHandler Is Nothing Then
            RemoveHandler IdleLoopStatus, lastIdleLoopStatusHandler
        End If
        lastIdleLoopStatusHandler = idleStatusHandler
        AddHandler IdleLoopStatus, idleStatusHandler
    End Sub

    ''' <summary>
    ''' Every progress, error, file-list, resolution and completion record from the worker goes out
    ''' through this event via RaiseTLEvent.
    ''' </summary>
    Public Event TLEvent As TLEventHandler

    Private lastTLEventHandler As TLEventHandler

    ''' <summary>
    ''' Same replace-not-add rule as SetIdleLoopStatusHandler, for TLEvent.
    ''' </summary>
    Public Sub SetTLEventHandler(ByVal TLEventHandler As TLEventHandler)
        If Not lastTLEventHandler Is Nothing Then
            RemoveHandler TLEvent, lastTLEventHandler
        End If
        lastTLEventHandler = TLEventHandler
        AddHandler TLEvent, TLEventHandler
    End Sub

    Private Shared m_instance As TNETLoader

    ''' <summary>
    ''' Creates the instance on the first call and returns that same object on every later call;
    ''' Close reaches the worker only if Instance has already been called.
    ''' </summary>
    Public Shared Function Instance() As TNETLoader
        If m_instance Is Nothing Then
            m_instance = New TNETLoader
        End If
        Return m_instance
    End Function

    ''' <summary>
    ''' The single worker thread. A Thread object can be started only once: after it exits, IsAlive
    ''' is False again and Start throws ThreadStateException, so once Close has ended it this
    ''' instance cannot run commands again.
    ''' </summary>
    Private m_threadBGLoader As System.Threading.Thread

    ''' <summary>
    ''' Integer flag set by Cancel and read through IsCanceled; nonzero means canceled. The worker
    ''' resets it to 0 at the end of every pass, whether or not a command ran, so a Cancel issued
    ''' while nothing runs is forgotten within about a second.
    ''' </summary>
    Private m_bCancel As Integer

    ''' <summary>
    ''' Declared WithEvents so cHTTPServer_StatusUpdate receives its events; it is Nothing whenever
    ''' no transfer command holds a server open.
    ''' </summary>
    WithEvents cHTTPServer As CLWebServer.MyWebServer

    ''' <summary>
    ''' Returns False without queuing when PreChecks refuses; True means only that the command was
    ''' queued, and its outcome arrives later as an ETOperationComplete event. The worker's first
    ''' pass begins with a one-second sleep, so a command pushed right after starting the thread is
    ''' found on that pass.
    ''' </summary>
    Public Function PerformAction(ByVal Action As String, ByVal ActionData As Object) As Boolean

        If Not Me.PreChecks(Action, ActionData) Then
            Return False
        End If

        Me.StartBackGroundProcess()
        Me.PushCommand(Action, ActionData)

        Return True

    End Function

    ''' <summary>
    ''' Does nothing when Instance was never called. Otherwise it blocks the caller for up to about
    ''' three seconds while the worker is asked to exit, as StopBackGroundProcess describes.
    ''' </summary>
    Public Shared Sub Close()
        If (m_instance Is Nothing) Then Exit Sub
        m_instance.StopBackGroundProcess()

    End Sub


    ''' <summary>
    ''' Holds CommandObj entries. Callers enqueue from any thread and only the worker dequeues, so a
    ''' nonzero Count seen by the worker guarantees that the Dequeue which follows finds an item.
    ''' </summary>
    Private CommandQueue As System.Collections.Queue

    ''' <summary>
    ''' Nonzero while the worker runs a popped command. It is written with Interlocked.Exchange
    ''' using True and False, which convert to -1 and 0. Every command branch clears it except
    ''' INT_EXIT_THREAD.
    ''' </summary>
    Private m_bBusy As Integer
    ''' <summary>
    ''' Set to nonzero in RunDownLoads just before the first file request is sent to a player.
    ''' </summary>
    Private m_bServerDownloadActive As Integer

    Private m_FilePath As String
    Private m_ServerPort As Integer

    Private m_lastFilePath As String
    Private m_lastServerPort As Integer

    ''' <summary>
    ''' Turns a player state code from the currentItemBeingPlayed value into a name, and RunIdleLoop
    ''' compares these names rather than the numbers. Codes without a case, such as 22 in the sample
    ''' status string below, give "UnkownState" spelled that way, so any comparison against it must
    ''' use that exact text.
    ''' </summary>
    Private Function CodeToString(ByVal code As Integer) As String
        Select Case code
            'PLAYER_NOACTION = 0,			/* initial state at rest */
            'PLAYER_NOACTIONWITHSTREAMADDRESS = 1,	/*Stoped, but the addrss of stopped stream is available.  (from previous Stream command) */
            'PLAYER_IMAGE = 2,				/* image file is displayed */
            'PLAYER_IMAGEWITHSTREAMADDRESS = 3,	/*Stoped, but the addrss of stopped stream is available.  (from previous Stream command)*/
            'PLAYER_IMAGEWHILESTREAMING = 4,		/* image file is displayed and the address of a stream is available */
            'PLAYER_STREAMING = 5,			/* when stream is playing. The stream address is available because it has to be known to be playable */
            'PLAYER_ERROR_PLAYER = 6,			/* PlaceHolder stream can not Open. Critical error 4 days, ie bad alc*/
            'PLAYER_ERROR_STREAMSERVER = 7,		/* Unable to copnnect to stream server or play from stream server*/
            'PLAYER_ERROR_NETWORK = 8,		/* Could not connect to Network, this is usually an issue with stream server*/
            'PLAYER_ERROR_UNKNOWN = 9,		/* Some unpredicted error*/
            'PLAYER_PlayingVideoFile = 20,
            'PLAYER_PlayingAudioFile = 21,
            'PLAYER_PlayingPictureFile = 23,
            'PLAYER_PlayingBrowserFile = 24,
            'PLAYER_Error_FilePlay = 30,		/* Error playing a local file.*/
            Case 0
                Return "Idle"
            Case 1
                Return "IdleWithStreamAddress"
            Case 2
                Return "Image"
            Case 3
                Return "ImageWithStreamAddress"
            Case 4
                Return "ImageWhileStreaming"
            Case 5
                Return "Streaming"
            Case 6
                Return "PlayerError"
            Case 7
                Return "StreamServerError"
            Case 8
                Return "NetworkError"
            Case 9
                Return "UnknownError"
            Case 20
                Return "PlayingVideoFile"
            Case 21
                Return "PlayingAudioFile"
            Case 23
                Return "PlayingPictureFile"
            Case 24
                Return "PlayingBrowserFile"
            Case 30
                Return "FilePlayError"
            Case Else
                Return "UnkownState"
        End Select
    End Function

    ''' <summary>
    ''' One '%'-separated half of a currentItemBeingPlayed value, as ParseCurrentItemString splits
    ''' it. StateCode stays 0 when the half is absent or malformed, which CodeToString names Idle,
    ''' and RunIdleLoop reads StateCode without checking Valid.
    ''' </summary>
    Private Class CurrentItemData
        Public Valid As Boolean
        Public PlayListFileName As String
        Public PlayListName As String
        Public State As String
        Public ItemName As String
        Public StateCode As Integer
    End Class

    ''' <summary>
    ''' Fills the fields of two objects the caller created. Example:
    ''' A,B,clip.mpg,PlayingVideoFile,20%x.jpg,PlayingImageFile,22 gives cid1 with playlist file A,
    ''' playlist name B, item clip.mpg and code 20, and cid2 with empty playlist names, item x.jpg
    ''' and code 22.
    ''' </summary>
    Private Sub ParseCurrentItemString(ByVal status_string As String, ByRef cid1 As CurrentItemData, ByRef cid2 As CurrentItemData)


        Dim strTmp1 As String

        ' Chr(34), Chr(32), Chr(13) and Chr(10) are the double quote, space, carriage return and
        ' line feed. Trim removes them only at the two ends, so characters inside the value are
        ' kept.
        Dim sep() As Char = {Chr(34), Chr(32), Chr(13), Chr(10)}
        strTmp1 = status_string.Trim(sep)
        Dim saItems1() As String
        Dim saItems2() As String

        'currentBrowserItemBeingPlayed. = "ide::BrowserPL//HTTP://www.google.com/ - PlayingBrowserFile : 24"
        'enterprises.technovare.tnet300.player.currentItemBeingPlayed.0 = "ide::Playlist://H3,ain,PaygSign.jpg,PlayingImageFile,22%ide::Playlist://H2,Layer2,FO.mpg,PlayingVideoFile,20"

        cid1.Valid = False
        cid2.Valid = False

        ' Only text containing '%' is parsed: a single well-formed item without '%', like the
        ' browser sample above, leaves both items invalid. Split keeps empty pieces, so %x,y,5
        ' yields an empty first half that matches neither field count.
        If strTmp1.Contains("%") Then
            saItems1 = strTmp1.Split(New Char() {"%"})

            'first part 
            If saItems1.Length >= 1 Then
                saItems2 = saItems1(0).Split(New Char() {","})
                ' Five comma fields fill PlayListFileName, PlayListName, ItemName, State and
                ' StateCode in that order. Three fields fill ItemName, State and StateCode, with
                ' empty playlist names. Any other count leaves the item invalid, and a comma
                ' inside a name changes the count.
                If (saItems2.Length = 5) Then
                    cid1.Valid = True
                    cid1.PlayListFileName = saItems2(0)
                    cid1.PlayListName = saItems2(1)
                    cid1.ItemName = saItems2(2)
                    cid1.State = saItems2(3)
                    ' CInt throws InvalidCastException when the last field is not numeric, and the
                    ' exception leaves this method with cid1 already marked valid.
                    cid1.StateCode = CInt(saItems2(4))

                ElseIf (saItems2.Length = 3) Then
                    cid1.Valid = True
                    cid1.PlayListFileName = ""
                    cid1.PlayListName = ""
                    cid1.ItemName = saItems2(0)
                    cid1.State = saItems2(1)
                    cid1.StateCode = CInt(saItems2(2))
                End If
            End If

            ' The second half follows the same field rules; anything after a second '%' is not
            ' looked at.
            If saItems1.Length >= 2 Then
                saItems2 = saItems1(1).Split(New Char() {","})
                If (saItems2.Length = 5) Then
                    cid2.Valid = True
                    cid2.PlayListFileName = saItems2(0)
                    cid2.PlayListName = saItems2(1)
                    cid2.ItemName = saItems2(2)
                    cid2.State = saItems2(3)
                    cid2.StateCode = CInt(saItems2(4))

                ElseIf (saItems2.Length = 3) Then
                    cid2.Valid = True
                    cid2.PlayListFileName = ""
                    cid2.PlayListName = ""
                    cid2.ItemName = saItems2(0)
                    cid2.State = saItems2(1)
                    cid2.StateCode = CInt(saItems2(2))
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' One queued request: cmd selects the worker branch, and arg is converted there to the type
    ''' the branch's Run method takes, so an argument of the wrong type fails with a cast error on
    ''' the worker thread.
    ''' </summary>
    Private Class CommandObj
        Public cmd As String
        Public arg As Object
    End Class

    ''' <summary>
    ''' Carries one SNMP request from SNMPGetCommand or an SNMPSetCommand overload to the worker.
    ''' Only the set overloads fill snmptype and SetValue; the get path does not read them.
    ''' </summary>
    Private Class SNMPCommandParms
        Public OIDstr As String
        Public IPAddress As String
        Public Port As Integer
        Public callerHandler As SNMPResultEventHandler
        Public SetValue As String
        Public snmptype As SNMPCommander.Type
    End Class

    ''' <summary>
    ''' Starts the worker only when it is not running; the note on m_threadBGLoader covers starting
    ''' it again after it has ended.
    ''' </summary>
    Private Sub StartBackGroundProcess()

        If Not Me.m_threadBGLoader.IsAlive Then
            Me.m_threadBGLoader.Start()
        End If

    End Sub

    ''' <summary>
    ''' Queues INT_EXIT_THREAD behind any commands already waiting, then polls IsAlive every 100 ms
    ''' for 30 rounds, about three seconds. The worker sleeps a second per pass and handles one
    ''' command per pass, so the exit is reached in time only when little is queued and no long
    ''' command runs; otherwise Abort ends the thread wherever it is.
    ''' </summary>
    Private Sub StopBackGroundProcess()

        If Not Me.m_threadBGLoader.IsAlive Then Exit Sub

        Me.PushCommand("INT_EXIT_THREAD", 0)

        Dim nTrys As Integer = 30
        Do
            System.Threading.Thread.Sleep(100)
            If Not Me.m_threadBGLoader.IsAlive Then
                Exit Sub
            End If
            nTrys -= 1
        Loop While (nTrys <> 0)

        'the thread did not exit in time, force it
        Me.m_threadBGLoader.Abort()


    End Sub

    ''' <summary>
    ''' The worker loop; each pass lasts about one second plus the time the idle check or command
    ''' takes. Commands run strictly in queue order, one per pass. A Cancel made during the sleep
    ''' before a pop cancels the popped command, which then reports a canceled completion without
    ''' running.
    ''' </summary>
    Private Sub BGLoaderThread()

        Dim CmdObj As CommandObj
        Dim bExitThread As Boolean = False

        Do

            ' The one-second sleep paces everything: RunIdleLoop's counters count these passes,
            ' and a freshly queued command waits up to a second before it starts.
            System.Threading.Thread.Sleep(1000)

            'Do Idle loop
            If Me.m_bIdleLoopEnabled Then
                Me.RunIdleLoop()
            End If


            ' GoTo skips command handling but still reaches CHECK_CANCEL, so the cancel flag is
            ' cleared on idle passes as well.
            If Me.CommandQueueCount = 0 Then
                GoTo CHECK_CANCEL
            End If

            CmdObj = Me.PopCommand()

            ' Busy is set only now, after the pop; until here IsBusy reports False even with
            ' commands waiting.
            Interlocked.Exchange(Me.m_bBusy, True)

            If CmdObj.cmd = "DOWNLOAD" Then

                If Me.IsCanceled Then
                    Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Download operation canceled", New CompleteStatus(1, True))
                Else
                    Me.RunDownLoads(CmdObj.arg)
                End If
                ' The server is closed after the command whether it finished, failed or was
                ' canceled, because the Run methods leave early without closing it.
                Me.StopHttpServer()
                Interlocked.Exchange(Me.m_bBusy, False)
            ElseIf CmdObj.cmd = "STOP" Then
                If Me.IsCanceled Then
                    Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Stop operation canceled", New CompleteStatus(1, True))
                Else
                    Me.RunStop(CmdObj.arg)
                End If
                Interlocked.Exchange(Me.m_bBusy, False)
            ElseIf CmdObj.cmd = "GET_FILES" Then
                If Me.IsCanceled Then
                    Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Get files canceled", New CompleteStatus(1, True))
                Else
                    Me.RunGetFiles(CmdObj.arg)
                End If
                Interlocked.Exchange(Me.m_bBusy, False)
            ElseIf CmdObj.cmd = "START_IDLE_LOOP" Then
                ' The flag and the player list are both set on this thread before the next pass,
                ' so RunIdleLoop never sees the loop enabled without its data.
                Me.m_bIdleLoopEnabled = True
                Me.InitializeIdleStateData(CmdObj.arg)
                Interlocked.Exchange(Me.m_bBusy, False)
            ElseIf CmdObj.cmd = "STOP_IDLE_LOOP" Then
                Me.m_bIdleLoopEnabled = False
                Interlocked.Exchange(Me.m_bBusy, False)
            ElseIf CmdObj.cmd = "DELETE_FILES" Then
                If Me.IsCanceled Then
                    Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Delete files canceled", New CompleteStatus(1, True))
                Else
                    Me.RunDeleteFiles(CmdObj.arg)
                End If
                Interlocked.Exchange(Me.m_bBusy, False)
            ElseIf CmdObj.cmd = "INT_EXIT_THREAD" Then
                bExitThread = True
            ElseIf CmdObj.cmd = "GET_SNMP_COMMAND" Then
                Me.RunSNMPGetCommand(CmdObj.arg)
                Interlocked.Exchange(Me.m_bBusy, False)
            ElseIf CmdObj.cmd = "SET_SNMP_COMMAND" Then
                Me.RunSNMPSetCommand(CmdObj.arg)
                Interlocked.Exchange(Me.m_bBusy, False)
            ElseIf CmdObj.cmd = "SET_RESOLUTION" Then
                Me.RunSetResolution(CmdObj.arg)
                Interlocked.Exchange(Me.m_bBusy, False)
            ElseIf CmdObj.cmd = "SET_HOT_PLAYER" Then
                ' Queuing the hot-player change means m_IdleStateData is changed, after
                ' construction, only on this thread, the same one RunIdleLoop runs on.
                Me.InternalSetIdleStateHotPlayer(CType(CmdObj.arg, String))
                Interlocked.Exchange(Me.m_bBusy, False)
            ElseIf CmdObj.cmd = "FORMAT_MEDIA" Then
                Me.RunFormatMedia(CmdObj.arg)
                Interlocked.Exchange(Me.m_bBusy, False)
            ElseIf CmdObj.cmd = "FIRMWARE_UPGRADE" Then
                ' Firmware and software upgrades share RunUpgrade; UpgradeData.IsFirmware picks
                ' which SNMP address variable is written.
                Me.RunUpgrade(CmdObj.arg)
                Me.StopHttpServer()
                Interlocked.Exchange(Me.m_bBusy, False)
            ElseIf CmdObj.cmd = "SOFTWARE_UPGRADE" Then
                Me.RunUpgrade(CmdObj.arg)
                Me.StopHttpServer()
                Interlocked.Exchange(Me.m_bBusy, False)
            ElseIf CmdObj.cmd = "SHOW_INFO_SCREEN" Then
                Me.RunInformationScreen(CmdObj.arg)
                Me.StopHttpServer()
                Interlocked.Exchange(Me.m_bBusy, False)
            ElseIf CmdObj.cmd = "DELETE_INFO_SCREEN" Then
                Me.RunDeleteInformationScreen(CmdObj.arg)
                Interlocked.Exchange(Me.m_bBusy, False)
            ElseIf CmdObj.cmd = "DOWNLOAD_FILE_LIST" Then
                ' DOWNLOAD_FILE_LIST only clears the busy flag.
                Interlocked.Exchange(Me.m_bBusy, False)
            ElseIf CmdObj.cmd = "SET_6BUTTON_CONFIGURATION" Then
                Me.RunSet6ButtonConfigFile(CmdObj.arg)
                Me.StopHttpServer()
                Interlocked.Exchange(Me.m_bBusy, False)
            ElseIf CmdObj.cmd = "LOAD_XAPP" Then
                Me.RunLoadXAPP(CmdObj.arg)
                Me.StopHttpServer()
                Interlocked.Exchange(Me.m_bBusy, False)
            ElseIf CmdObj.cmd = "ERASE_XAPP" Then
                Me.RunEraseXAPP(CmdObj.arg)
                Interlocked.Exchange(Me.m_bBusy, False)
            End If

' Reached on every pass. Clearing the flag here means a Cancel affects only the command running
' now or popped in this pass; it never carries over to commands still queued behind it.
CHECK_CANCEL:
            'check cancel here .. will be reset above once a command has been executed
            Interlocked.Exchange(Me.m_bCancel, False)

            If bExitThread Then

                Exit Do
            End If

        Loop

    End Sub

    ''' <summary>
    ''' Loads each player in turn: gathers the playlist's local files, optionally copies them to the
    ''' server folder, lists what the player holds, deletes extras if asked, has the player fetch
    ''' missing files and the playlists over HTTP, switches layers to play them and sets the startup
    ''' items. A failed step usually moves on to the next player, while a cancel ends the whole run
    ''' without the final completion. The worker closes the HTTP server afterwards.
    ''' </summary>
    Private Sub RunDownLoads(ByVal DD As DownloadData)

        Dim CO As CompleteStatus
        Dim PL As System.Collections.Generic.List(Of PlayerObj) = DD.players

        Dim player As PlayerObj
        Dim sTmp As String
        Dim sFileDestPath As String
        Dim fl_game As SmartFileList
        Dim fl_existing As SmartFileList
        Dim fl_pending As SmartFileList
        Dim fl_to_be_deleted As SmartFileList
        Dim sl_allowed_files As SmartFileList    'this list is from the PL, deals with inconstant "\r\n" for instance.  
        Dim fi_source As System.IO.FileInfo
        Dim fi_dest As System.IO.FileInfo
        Dim serverRedirector As CLWebServer.HTTPRedirector
        Dim dPlayListFullPath As Dictionary(Of String, String)
        Dim local_play_list_file_name As String
        Dim local_play_list_full_file_path As String

        fl_game = New SmartFileList
        fl_existing = New SmartFileList
        fl_pending = New SmartFileList
        fl_to_be_deleted = New SmartFileList
        sl_allowed_files = New SmartFileList
        ' One redirector serves the whole run; entries for every player accumulate in it, and
        ' pl.txt and browserpl.txt are added again for each player.
        serverRedirector = New CLWebServer.HTTPRedirector(DD.serverFilePath)
        For Each player In PL

            ' The name is shown only when its Length is nonzero; PlayerName must not be Nothing,
            ' since its Length is read.
            If player.PlayerName.Length Then
                Me.RaiseTLEvent(TLEventType.ETMessage, player, "Loading player " & player.PlayerName & "(" & player.IPAddress & ") ...", Nothing)
            Else
                Me.RaiseTLEvent(TLEventType.ETMessage, player, "Loading player " & player.IPAddress & " ...", Nothing)
            End If


            ' fl_pending is not cleared here because NotInThisList replaces it further down before
            ' it is used.
            fl_game.Clear()
            fl_existing.Clear()
            fl_to_be_deleted.Clear()
            sl_allowed_files.Clear()


            ' Maps file name to full path for the playlist entries. Entries whose directory part
            ' is exactly player: stay out of the map, so they are neither checked nor served, yet
            ' they still go into sl_allowed_files and so into pl.txt. When two paths share a file
            ' name, the first is kept, since files are matched by name from here on.
            dPlayListFullPath = New Dictionary(Of String, String)
            For Each local_play_list_full_file_path In player.PlayList.PlayList

                local_play_list_file_name = System.IO.Path.GetFileName(local_play_list_full_file_path)

                sTmp = System.IO.Path.GetDirectoryName(local_play_list_full_file_path)
                If sTmp <> "player:" Then
                    If Not dPlayListFullPath.ContainsKey(local_play_list_file_name) Then
                        dPlayListFullPath.Add(local_play_list_file_name, local_play_list_full_file_path)
                    End If
                End If

                'add to sl_allowed_files
                sl_allowed_files.Add(local_play_list_file_name, 0)
            Next

            'for each file in PL, get the file info ( if playlist contains non existant file, then let the user know ).

            For Each kvp As KeyValuePair(Of String, String) In dPlayListFullPath
                ' Checked before each file, so a cancel stops the gathering and copying phase
                ' between files.
                If Me.IsCanceled() Then
                    CO = New CompleteStatus(1, True)
                    Me.RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled" & vbCrLf, CO)
                    Exit Sub
                End If

                ' A local file that does not exist is reported but is not fatal; it stays out of
                ' fl_game and is never sent, yet its name remains in the playlist built from
                ' sl_allowed_files.
                fi_source = New System.IO.FileInfo(kvp.Value)
                If Not fi_source.Exists Then
                    Me.RaiseTLEvent(TLEventType.ETMessage, player, "File not found: " & kvp.Value, Nothing)
                Else

                    'building a smartfile list based on file names and size.  (name, size(bytes) )
                    fl_game.Add(fi_source.Name, fi_source.Length)

                    ' Without server copying, the redirector maps the bare file name to the local
                    ' file. With copying, the file goes into serverFilePath and no redirector
                    ' entry is added for it.
                    If DD.serverCopyFiles = False Then
                        serverRedirector.Add(fi_source.Name, fi_source.FullName, False)
                    Else

                        sFileDestPath = DD.serverFilePath & "\" & fi_source.Name
                        fi_dest = New System.IO.FileInfo(sFileDestPath)
                        ' Length is the only change test. Example: a 1,048,576-byte source and a
                        ' 1,048,576-byte destination skip the copy even if their contents differ.
                        If Not fi_dest.Exists OrElse fi_dest.Length <> fi_source.Length Then
                            Try
                                Me.RaiseTLEvent(TLEventType.ETMessage, player, "Copying: " & kvp.Value, Nothing)
                                ' A copy error is reported and the run goes on; the name stays in
                                ' fl_game, so the player is still told to fetch it.
                                System.IO.File.Copy(kvp.Value, sFileDestPath, True)
                            Catch ex As Exception
                                'log the message.
                                Me.RaiseTLEvent(TLEventType.ETError, player, "File copy error: " & ex.Message, Nothing)
                            End Try
                        End If
                    End If

                End If
            Next

            Me.RaiseTLEvent(TLEventType.ETMessage, player, vbCrLf & Me.MakePlayList(sl_allowed_files), Nothing)


            'copy files from PL to server
            'add PL to server,  if the PL is used on the player.  

            Me.RaiseTLEvent(TLEventType.ETMessage, player, "Get existing files on player ..." & vbCrLf, Nothing)

            ' With a template, two playlists are built: browserpl.txt for the browser layer and
            ' pl.txt with the configured video window. Without one, pl.txt uses 0, 0, 100, 100 for
            ' the window.
            If player.PlayList.TemplateEnabled Then

                Dim sURL As String
                ' A local template is served under its bare file name, and the browser playlist
                ' names it the same way; a remote template URL goes into the playlist unchanged.
                If player.PlayList.TemplateIsLocal Then
                    sTmp = System.IO.Path.GetFileName(player.PlayList.TemplateURL)
                    sURL = sTmp
                    serverRedirector.Add(sTmp, player.PlayList.TemplateURL, False)
                Else
                    sURL = player.PlayList.TemplateURL
                End If

                sTmp = Me.MakeDualLayerBrowserPlayList(sURL, DD.bDoNotLoop, player.PlayList.RefreshEnabled, player.PlayList.RefreshTime)
                serverRedirector.Add("browserpl.txt", sTmp, True)


                sTmp = Me.MakeDualLayerMediaPlayList(sl_allowed_files, player.PlayList.VideoLeft, player.PlayList.VideoTop, player.PlayList.VideoWidth, player.PlayList.VideoHeight, DD.bDoNotLoop)
                serverRedirector.Add("pl.txt", sTmp, True)

            Else
                sTmp = Me.MakeDualLayerMediaPlayList(sl_allowed_files, 0, 0, 100, 100, DD.bDoNotLoop)
                serverRedirector.Add("pl.txt", sTmp, True)
            End If


            'send command, 1=media 1 = images
            Dim sc As SNMPCommander = SNMPCommander.Instance()
            ' fileTypeIndex 0 is written before every media listing and media deletion in this
            ' class. If the write fails, this player gets no listing, deletion, transfer or
            ' startup-item change, and the loop moves on to the next player.
            If Not sc.SNMPSet("enterprises.technovare.tnet300.media.fileTypeIndex.0", player.IPAddress, "public", "0", SNMPCommander.Type.IntegerValue) Then
                Me.RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to set fileTypeIndex", Nothing)
            Else

                If Me.IsCanceled() Then
                    CO = New CompleteStatus(1, True)
                    Me.RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled" & vbCrLf, CO)
                    Exit Sub
                End If

                ' On failure the message shows sc.SNMPResult left by the last SNMP call, which
                ' GetFilesOnPlayer made.
                If Not Me.GetFilesOnPlayer(player.IPAddress, fl_existing) Then
                    Me.RaiseTLEvent(TLEventType.ETError, player, "ERROR: " & sc.SNMPResult, Nothing)
                Else
                    'delete file where existing file is not in game file list
                    Me.RaiseTLEvent(TLEventType.ETMessage, player, vbCrLf & Me.MakeExistingFileList(fl_existing), Nothing)


                    ' fl_to_be_deleted stays empty unless deletion was requested, since it was
                    ' cleared at the top of the player loop.
                    If DD.bDeleteFilesNotInPlayList Then
                        ' Comparing the player's files against fl_game gives the files to remove;
                        ' the reverse comparison below gives the files to send.
                        fl_to_be_deleted = fl_existing.NotInThisList(fl_game, True)
                        Me.RaiseTLEvent(TLEventType.ETMessage, player, vbCrLf & Me.MakeDeleteFileList(fl_to_be_deleted), Nothing)
                    End If


                    fl_pending = fl_game.NotInThisList(fl_existing, True)

                    Me.RaiseTLEvent(TLEventType.ETMessage, player, vbCrLf & Me.MakeDownloadList(fl_pending), Nothing)

                    'first loop delete files
                    If (fl_to_be_deleted.Count And DD.bDeleteFilesNotInPlayList) Then
                        Dim sfi2 As SmartFileItem
                        Dim sStatus As String
                        ' Reached only when the Count And flag test above is nonzero: with the
                        ' flag True, which is -1, the And keeps Count, so the block runs once
                        ' there is at least one candidate.
                        For Each sfi2 In fl_to_be_deleted.List
                            ' Spaces in the name are sent as '?', while the listing poll below
                            ' compares against the unchanged name.
                            Dim sSnmpFileName As String = sfi2.Name.Replace(" ", "?")
                            If Not sc.SNMPSet("enterprises.technovare.tnet300.media.deleteMediaFile.0", player.IPAddress, "public", sSnmpFileName, SNMPCommander.Type.StringValue) Then
                                Me.RaiseTLEvent(TLEventType.ETError, player, "deleteMediaFile failed for " & sfi2.Name, Nothing)
                            Else
                                Me.RaiseTLEvent(TLEventType.ETMessage, player, "deleting " & sfi2.Name & "... ", Nothing)
                                ' The listing is walked every 2 seconds for up to 30 polls, about
                                ' 60 seconds, until the name no longer appears; a cancel is
                                ' checked before each poll.
                                Dim ntries As Integer = 30
                                Dim bStillListed As Boolean

                                Do

                                    If Me.IsCanceled() Then
                                        CO = New CompleteStatus(1, True)
                                        Me.RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled" & vbCrLf, CO)
                                        Exit Sub
                                    End If

                                    System.Threading.Thread.Sleep(2000)
                                    bStillListed = False
                                    If sc.SNMPWalk("enterprises.technovare.tnet300.media.fileListingTable.dirListingEntry", player.IPAddress, "public") Then
                                        For Each sStatus In sc.SNMPWalkResults
                                            ' Each walk entry is split on ':' and only the piece
                                            ' after the first ':' is compared, trimmed of quotes
                                            ' and spaces, so a name containing ':' is cut at that
                                            ' point.
                                            Dim saTmp7 As String() = sStatus.Split(New Char() {":"})
                                            Dim sep4() As Char = {Chr(34), Chr(32)}
                                            If saTmp7.Length > 1 Then
                                                sStatus = saTmp7(1).Trim(sep4)
                                                If (sStatus = sfi2.Name) Then
                                                    bStillListed = True
                                                End If
                                            End If
                                        Next
                                    End If
                                    ntries -= 1

                                Loop While (bStillListed And ntries)

                                ' The outcome is judged by the counter alone: 0 means all 30 polls
                                ' were used.
                                If (ntries = 0) Then
                                    Me.RaiseTLEvent(TLEventType.ETError, player, "UNABLE TO DELETE" & sfi2.Name & vbCrLf, Nothing)
                                Else
                                    Me.RaiseTLEvent(TLEventType.ETMessage, player, "deleted " & sfi2.Name & vbCrLf, Nothing)
                                End If

                            End If


                        Next
                    End If


                    'second loop transfer files
                    If (fl_pending.Count Or sl_allowed_files.Count) Or player.PlayList.TemplateEnabled Then

                        '1. first transfer the real files
                        '2. then PL same as above go to right drive and transfer PL
                        '3. Now need the browser data sheet.
                        Dim sAddressBase As String

                        ' The address players use to reach the server is either detected per
                        ' player from the player's address or taken from DownloadData.serverIP; a
                        ' failed detection ends the whole run with an error completion.
                        Dim sSrvIP As String = ""
                        If DD.bAutoDetectServerIP Then
                            If Not Me.AutoDetectServerIP(player.IPAddress, sSrvIP) Then
                                CO = New CompleteStatus(1, False)
                                Me.RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Failed to detect HTTP server IP" & vbCrLf, CO)
                                Exit Sub
                            End If
                        Else
                            sSrvIP = DD.serverIP
                        End If

                        sAddressBase = "http://" & sSrvIP & ":" & DD.serverPort

                        If Me.IsCanceled() Then
                            CO = New CompleteStatus(1, True)
                            Me.RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled" & vbCrLf, CO)
                            Exit Sub
                        End If

                        ' StartHttpServer does nothing while a server already runs, so the first
                        ' player's call fixes the port for the run; later players reuse that
                        ' server and the shared redirector.
                        Me.StartHttpServer(serverRedirector, DD.serverPort)

                        If fl_pending.Count Then

                            ' Files are then sent one at a time: each URL is written into
                            ' storeVideoFile and WaitTransfer polls the player until that file
                            ' ends.
                            Interlocked.Exchange(Me.m_bServerDownloadActive, True)
                            Me.RaiseTLEvent(TLEventType.ETMessage, player, "Downloading in progress ..." & vbCrLf, Nothing)

                            Dim sfi As SmartFileItem
                            Dim sFullAddress As String
                            For Each sfi In fl_pending.List

                                sFullAddress = sAddressBase & "/" & sfi.Name

                                ' A failed storeVideoFile write raises an error completion for
                                ' this file and moves on to the next file, so one download run can
                                ' produce several completion events.
                                If Not sc.SNMPSet("enterprises.technovare.tnet300.media.storeVideoFile.0", player.IPAddress, "public", sFullAddress, SNMPCommander.Type.StringValue) Then
                                    Me.RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Failed to set storeVideoFile", New CompleteStatus(1, False))
                                Else
                                    Dim sStatus As String = ""
                                    If Me.WaitTransfer(player, sStatus) Then
                                        Me.RaiseTLEvent(TLEventType.ETMessage, player, "Download complete for " & sfi.Name, Nothing)
                                    Else
                                        Me.RaiseTLEvent(TLEventType.ETError, player, "Download failed for " & sfi.Name, Nothing)
                                        ' Only an SNMP communication failure inside WaitTransfer
                                        ' raises an error completion here. Continue For moves to
                                        ' the next file of this player and skips the cancel check
                                        ' for this file.
                                        If (sStatus.Contains("SNMP Communication error")) Then
                                            Me.RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: SNMP Communication Error", New CompleteStatus(1, False))
                                            Continue For
                                        End If

                                    End If

                                    If Me.IsCanceled() Then
                                        System.Threading.Thread.Sleep(2000)
                                        Me.RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled" & vbCrLf, New CompleteStatus(1, True))
                                        Exit Sub
                                    End If
                                End If

                            Next

                        End If


                        If Me.IsCanceled Then
                            System.Threading.Thread.Sleep(2000)
                            CO = New CompleteStatus(1, True)
                            Me.RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled" & vbCrLf, CO)
                            Exit Sub
                        End If

                        ' The media playlist is sent only when the playlist names any files. The
                        ' order is fixed: targetPlaylistFile names slot H2, storePlaylistFile
                        ' gives the URL to fetch into it, activeLayer selects layer 1, and only
                        ' then is playLayer pointed at H2. A failed write skips the rest of this
                        ' player, startup items included.
                        If sl_allowed_files.Count Then
                            'send the PL,  there wil be a playlist every time.  let's set the PL.
                            If Not sc.SNMPSet("enterprises.technovare.tnet300.media.targetPlaylistFile.0", player.IPAddress, "public", TNET300PL_MEDIA, SNMPCommander.Type.StringValue) Then
                                Me.RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to set targetPlaylistFile", Nothing)
                                Continue For
                            End If
                            Dim sURL = sAddressBase & "/pl.txt"
                            If Not sc.SNMPSet("enterprises.technovare.tnet300.media.storePlaylistFile.0", player.IPAddress, "public", sURL, SNMPCommander.Type.StringValue) Then
                                Me.RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to set storePlaylistFile", Nothing)
                                Continue For
                            Else
                                If Me.WaitTransfer(player) Then
                                    Me.RaiseTLEvent(TLEventType.ETMessage, player, "Download complete for playlist", Nothing)
                                Else
                                    Me.RaiseTLEvent(TLEventType.ETError, player, "Download failed for playlist", Nothing)
                                End If

                                If Me.IsCanceled Then
                                    CO = New CompleteStatus(1, True)
                                    Me.RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled" & vbCrLf, CO)
                                    Exit Sub
                                End If

                                If Not sc.SNMPSet("enterprises.technovare.tnet300.player.activeLayer.0", player.IPAddress, "public", "1", SNMPCommander.Type.IntegerValue) Then
                                    Me.RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to set activeLayer to 1", Nothing)
                                    Continue For
                                End If

                                ' A 2-second pause separates the layer selection from the play
                                ' command; the browser steps below use the same pause.
                                System.Threading.Thread.Sleep(2000)

                                If Not sc.SNMPSet("enterprises.technovare.tnet300.player.playLayer.0", player.IPAddress, "public", "ide::Playlist://" & TNET300PL_MEDIA, SNMPCommander.Type.StringValue) Then
                                    Me.RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to set playLayer", Nothing)
                                    Continue For
                                End If

                            End If

                        End If

                        ' The browser side mirrors the media side with slot H3 and layer 0; a
                        ' local template file is fetched first through storeBrowserFile.
                        If player.PlayList.TemplateEnabled Then

                            '4. next browser data sheet.

                            If player.PlayList.TemplateIsLocal Then
                                Dim sFullAddress As String = sAddressBase & "/" & System.IO.Path.GetFileName(player.PlayList.TemplateURL)
                                If Not sc.SNMPSet("enterprises.technovare.tnet300.media.storeBrowserFile.0", player.IPAddress, "public", sFullAddress, SNMPCommander.Type.StringValue) Then
                                    Me.RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Failed to set storeBrowserFile", New CompleteStatus(1, False))
                                    Continue For
                                End If
                                If Me.WaitTransfer(player) Then
                                    Me.RaiseTLEvent(TLEventType.ETMessage, player, "Download complete for " & player.PlayList.TemplateURL, Nothing)
                                Else
                                    Me.RaiseTLEvent(TLEventType.ETError, player, "Download failed for " & player.PlayList.TemplateURL, Nothing)
                                End If
                            End If


                            'set media file
                            If Not sc.SNMPSet("enterprises.technovare.tnet300.media.targetPlaylistFile.0", player.IPAddress, "public", TNET300PL_BROWSER, SNMPCommander.Type.StringValue) Then
                                Me.RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to set targetPlaylistFile", Nothing)
                                Continue For
                            End If


                            Dim sURL = sAddressBase & "/browserpl.txt"
                            If Not sc.SNMPSet("enterprises.technovare.tnet300.media.storePlaylistFile.0", player.IPAddress, "public", sURL, SNMPCommander.Type.StringValue) Then
                                Me.RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to set storePlaylistFile", Nothing)
                                Continue For
                            Else
                                If Me.WaitTransfer(player) Then
                                    Me.RaiseTLEvent(TLEventType.ETMessage, player, "Download complete for template", Nothing)
                                Else
                                    Me.RaiseTLEvent(TLEventType.ETError, player, "Download failed for template", Nothing)
                                End If

                                If Me.IsCanceled Then
                                    CO = New CompleteStatus(1, True)
                                    Me.RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled" & vbCrLf, CO)
                                    Exit Sub
                                End If

                                If Not sc.SNMPSet("enterprises.technovare.tnet300.player.activeLayer.0", player.IPAddress, "public", "0", SNMPCommander.Type.IntegerValue) Then
                                    Me.RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to set activeLayer to 0", Nothing)
                                    Continue For
                                End If

                                System.Threading.Thread.Sleep(2000)

                                If Not sc.SNMPSet("enterprises.technovare.tnet300.player.playLayer.0", player.IPAddress, "public", "ide::Playlist://" & TNET300PL_BROWSER, SNMPCommander.Type.StringValue) Then
                                    Me.RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to set playLayer", Nothing)
                                    Continue For
                                End If

                            End If
                        End If
                    End If

                    'auto mode.
                    'now if the player has a template then let's first start the browser layer.

                    If player.PlayList.TemplateEnabled Then
                        ' Reached only when the file listing succeeded, and skipped for a player
                        ' whose playlist or layer step used Continue For. The template decides
                        ' which startup string is written.
                        Me.DoAutoModeSetDefaultItems(player, TNET300_defaultStartupItem_All)
                    Else
                        Me.DoAutoModeSetDefaultItems(player, TNET300_defaultStartupItem_NoTemplate)
                    End If

                    ' Tells IdleLoopStatus listeners which player just received its playlist; the
                    ' record carries the PlayerObj itself.
                    Me.RaiseIdleLoopLoadPL(player)

                End If
            End If
        Next

        ' After a single player, the idle loop is pointed at it with a two-pass delay; after
        ' several, the countdown is only zeroed so the next pass checks whichever player is
        ' current.
        If PL.Count = 1 Then
            ResetIdleLoop(PL.Item(0).IPAddress, 2)
        Else
            Me.ResetIdleLoop()
        End If


        ' The final completion always carries error count 0; per-player failures appear only as
        ' earlier ETError events, and per-file failures may already have raised error completions,
        ' so a listener can receive more than one completion for one download.
        CO = New CompleteStatus(0, False)
        Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Completed Download" & vbCrLf, CO)

    End Sub

    ''' <summary>
    ''' For each player, writes 17 and then 33 to playMode; the second write happens only when the
    ''' first succeeded. A cancel between them ends the run with a canceled completion. Write
    ''' failures raise ETError only, and the final completion always carries error count 0.
    ''' </summary>
    Private Sub RunStop(ByVal SD As StatusData)

        Dim PL As System.Collections.Generic.List(Of PlayerObj) = SD.players
        Dim player As PlayerObj
        Dim sCmp As SNMPCommander


        For Each player In PL
            Me.RaiseTLEvent(TLEventType.ETMessage, player, "Stopping player " & player.PlayerName & " (" & player.IPAddress & ") ...", Nothing)
            sCmp = SNMPCommander.Instance()
            If Not sCmp.SNMPSet("enterprises.technovare.tnet300.player.playMode.0", player.IPAddress, "public", 17, SNMPCommander.Type.IntegerValue) Then
                Me.RaiseTLEvent(TLEventType.ETError, player, "ERROR: Communication error, failed to stop " & player.PlayerName & "(" & player.IPAddress & ")", Nothing)
            Else

                If Me.IsCanceled Then
                    Me.RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation Canceled" & vbCrLf, New CompleteStatus(1, True))
                    Exit Sub
                End If

                If Not sCmp.SNMPSet("enterprises.technovare.tnet300.player.playMode.0", player.IPAddress, "public", 33, SNMPCommander.Type.IntegerValue) Then
                    Me.RaiseTLEvent(TLEventType.ETError, player, "ERROR: Communication error, failed to stop " & player.PlayerName & "(" & player.IPAddress & ")", Nothing)
                Else
                    Me.RaiseTLEvent(TLEventType.ETMessage, player, "Stopped player " & player.PlayerName & " (" & player.IPAddress & ")", Nothing)
                End If
            End If


        Next

        ' Same idle-loop handoff as after a download.
        If PL.Count = 1 Then
            ResetIdleLoop(PL.Item(0).IPAddress, 2)
        Else
            Me.ResetIdleLoop()
        End If
        Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Stop operation complete", New CompleteStatus(0, False))

    End Sub


    ''' <summary>
    ''' Deletes, on each player, the names listed in that player's Tag, which must hold a
    ''' SmartFileList. Names are sent unchanged, and each deletion is confirmed by walking the
    ''' listing every 2 seconds for up to 30 polls. nErrors counts failed writes, unconfirmed
    ''' deletions and players whose fileTypeIndex write failed, and becomes the completion's error
    ''' count.
    ''' </summary>
    Private Sub RunDeleteFiles(ByVal DD As DeleteFileData)

        Dim PL As System.Collections.Generic.List(Of PlayerObj) = DD.players
        Dim player As PlayerObj
        Dim sCmp As SNMPCommander
        Dim bStillListed As Boolean
        Dim nTries As Integer
        Dim sStatus As String
        Dim sfl As SmartFileList 'file list to delete
        Dim sfi As SmartFileItem 'file to delete
        Dim nErrors As Integer = 0

        For Each player In PL
            Me.RaiseTLEvent(TLEventType.ETMessage, player, "Deleting Files", Nothing)

            ' A Tag holding anything other than a SmartFileList makes CType throw on the worker
            ' thread.
            sfl = CType(player.Tag, SmartFileList)

            sCmp = SNMPCommander.Instance()
            If Not sCmp.SNMPSet("enterprises.technovare.tnet300.media.fileTypeIndex.0", player.IPAddress, "public", "0", SNMPCommander.Type.IntegerValue) Then
                Me.RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to set fileTypeIndex", Nothing)
                nErrors += 1
                Continue For
            End If

            If Me.IsCanceled() Then
                Me.RaiseTLEvent(TLEventType.ETOperationComplete, player, "Delete files canceled", New CompleteStatus(1, True))
                Exit Sub
            End If

            ' An empty list skips deletion, but the player's file listing is still refreshed
            ' below.
            If sfl.Count Then
                For Each sfi In sfl.List
                    If Not sCmp.SNMPSet("enterprises.technovare.tnet300.media.deleteMediaFile.0", player.IPAddress, "public", sfi.Name, SNMPCommander.Type.StringValue) Then
                        Me.RaiseTLEvent(TLEventType.ETError, player, "deleteMediaFile failed for " & sfi.Name, Nothing)
                        nErrors += 1
                        ' Continue For here moves to the next file, not the next player.
                        Continue For
                    Else
                        Me.RaiseTLEvent(TLEventType.ETMessage, player, "deleting " & sfi.Name & "... ", Nothing)
                        nTries = 30
                        Do
                            If Me.IsCanceled() Then
                                Me.RaiseTLEvent(TLEventType.ETOperationComplete, player, "Delete files canceled", New CompleteStatus(1, True))
                                Exit Sub
                            End If

                            System.Threading.Thread.Sleep(2000)
                            bStillListed = False
                            If sCmp.SNMPWalk("enterprises.technovare.tnet300.media.fileListingTable.dirListingEntry", player.IPAddress, "public") Then

                                For Each sStatus In sCmp.SNMPWalkResults
                                    Dim saTmp7 As String() = sStatus.Split(New Char() {":"})
                                    Dim sep4() As Char = {Chr(34), Chr(32)}
                                    If saTmp7.Length > 1 Then
                                        sStatus = saTmp7(1).Trim(sep4)
                                        If sStatus = sfi.Name Then
                                            bStillListed = True
                                        End If
                                    End If
                                Next
                            End If
                            nTries -= 1

                        Loop While bStillListed And nTries
                        If nTries = 0 Then
                            Me.RaiseTLEvent(TLEventType.ETError, player, "UNABLE TO DELETE" & sfi.Name & vbCrLf, Nothing)
                            nErrors += 1
                        Else
                            Me.RaiseTLEvent(TLEventType.ETMessage, player, "deleted " & sfi.Name & vbCrLf, Nothing)
                        End If

                    End If

                Next
            End If
            ' Sends a fresh ETFilesOnPlayer listing after this player's deletions; a failed
            ' listing is not counted in nErrors.
            Me.GetExistingFilesTLEvent(player)
        Next

        Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Completed delete files" & vbCrLf, New CompleteStatus(nErrors, False))

    End Sub

    ''' <summary>
    ''' Both outcomes carry the same message text; only the error count, 0 or 1, tells success from
    ''' failure.
    ''' </summary>
    Private Sub RunGetFiles(ByVal GFP As GetFileParms)

        If Me.GetExistingFilesTLEvent(GFP.player) Then
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Get file operation complete", New CompleteStatus(0, False))
        Else
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Get file operation complete", New CompleteStatus(1, False))
        End If

    End Sub

    ''' <summary>
    ''' State of the round-robin status check. HotPlayerIndex is -1 when no hot player is set;
    ''' bCheckHotPlayer alternates so that, with a hot player, every other check goes to it.
    ''' </summary>
    Private Class IdleStateData
        Public players As New List(Of PlayerObj)
        Public currentPlayerIndex As Integer
        ''' <summary>
        ''' Passes left before the next check; RunIdleLoop lowers it by one per worker pass.
        ''' </summary>
        Public pingTimeCounter As Integer
        ''' <summary>
        ''' The value the countdown is reloaded with after each check.
        ''' </summary>
        Public pingTime As Integer
        Public HotPlayerIndex As Integer
        Public bCheckHotPlayer As Boolean
    End Class

    Private m_IdleStateData As IdleStateData

    ''' <summary>
    ''' Keeps a reference to the caller's player list rather than a copy, so later changes to that
    ''' list change what is checked. The hot player is the first whose IPAddress equals hotPlayerIP,
    ''' and no match leaves -1. The countdown starts at 0, so the next pass runs a check, and it
    ''' goes to the hot player when one is set.
    ''' </summary>
    Private Sub InitializeIdleStateData(ByVal id As IdleLoopData)

        Dim po As PlayerObj
        Dim ndx As Integer

        Me.m_IdleStateData.HotPlayerIndex = -1


        'find the Hot player index.
        ndx = 0
        For Each po In id.players
            If po.IPAddress = id.hotPlayerIP Then
                Me.m_IdleStateData.HotPlayerIndex = ndx
                Exit For
            End If
            ndx += 1
        Next


        Me.m_IdleStateData.players = id.players
        Me.m_IdleStateData.currentPlayerIndex = 0
        Me.m_IdleStateData.pingTime = MINIMUM_IDLE_PING_TIME
        Me.m_IdleStateData.pingTimeCounter = 0

        Me.m_IdleStateData.bCheckHotPlayer = True

    End Sub

    'this is to reset the idle loop time
    Private Sub ResetIdleLoop()
        ' Zero makes the very next worker pass run a check.
        Me.m_IdleStateData.pingTimeCounter = 0
    End Sub

    'This adds an addtional wait period in situations where you KNOW the player restarted and 1 second is not enough.
    Private Sub ResetIdleLoop(ByVal ip As String, ByVal WaitSeconds As Integer)

        ' With no Exit For, the last player with this address becomes current; an unknown address
        ' leaves the index as it was. WaitSeconds counts worker passes: with 2 the counter goes 2,
        ' 1, 0 and the check runs on the third pass. With a hot player set, that check may go to
        ' the hot player first, depending on bCheckHotPlayer.
        Dim ndx As Integer = 0
        Dim po As PlayerObj

        For Each po In Me.m_IdleStateData.players
            If po.IPAddress = ip Then
                Me.m_IdleStateData.currentPlayerIndex = ndx
            End If
            ndx += 1
        Next

        Me.m_IdleStateData.pingTimeCounter = WaitSeconds

    End Sub

    ''' <summary>
    ''' Called once per worker pass while enabled. When the countdown is zero it checks one player:
    ''' a ping with a one-second timeout, then a read of currentItemBeingPlayed turned into an
    ''' IdleStatus. Unreachable players and failed reads both report PSNoComm. With pingTime 1,
    ''' checks happen on every second pass.
    ''' </summary>
    Private Sub RunIdleLoop()

        If Me.m_IdleStateData.pingTimeCounter = 0 Then

            Dim nPlayerToVerify As Integer = Me.m_IdleStateData.currentPlayerIndex
            ' With a hot player, checks alternate between it and the rotation. Example with four
            ' players, hot index 2 and current 0 at start: hot, 1, hot, 3, hot, 0, hot, 1, because
            ' the rotation advances after each hot check and skips the hot index.
            If Me.m_IdleStateData.HotPlayerIndex <> -1 Then
                'hot player logic
                If Me.m_IdleStateData.bCheckHotPlayer Then
                    Me.m_IdleStateData.bCheckHotPlayer = False
                    nPlayerToVerify = Me.m_IdleStateData.HotPlayerIndex
                Else
                    Me.m_IdleStateData.bCheckHotPlayer = True
                End If
            Else
                'no hot player
                Me.m_IdleStateData.bCheckHotPlayer = False
            End If

            ' An index past the end, as with an empty list, skips the check but still reloads the
            ' countdown and advances the rotation.
            If nPlayerToVerify < Me.m_IdleStateData.players.Count Then
                Dim po As PlayerObj = Me.m_IdleStateData.players.Item(nPlayerToVerify)
                Dim IStatus As New TNETLoader.IdleStatus
                'ping IP

                Dim bpingResult As Boolean
                ' A ping exception, such as for an address that cannot be resolved, counts as no
                ' reply.
                Try
                    bpingResult = My.Computer.Network.Ping(po.IPAddress, 1000)
                Catch ex As Exception
                    bpingResult = False
                End Try

                If bpingResult Then
                    Dim sc As SNMPCommander = SNMPCommander.Instance()
                    If Not sc.SNMPGet("enterprises.technovare.tnet300.player.currentItemBeingPlayed.0", po.IPAddress, "public") Then
                        IStatus.PlayerState = TLPlayerState.PSNoComm
                        Me.RaiseIdleLoopStatus(po, IStatus)
                    Else

                        Dim cidA As New CurrentItemData
                        Dim cidB As New CurrentItemData

                        Me.ParseCurrentItemString(sc.SNMPResult, cidA, cidB)

                        ' The first half supplies the browser state; the video state comes from
                        ' the second half, or from the first when the second is not playing video,
                        ' so a video in both halves reports the second half's item. Code 24 names
                        ' PlayingBrowserFile and code 20 PlayingVideoFile.
                        If Me.CodeToString(cidA.StateCode) = "PlayingBrowserFile" Then
                            IStatus.BrowserPlaying = True
                            IStatus.BrowserURL = cidA.ItemName
                        End If

                        If Me.CodeToString(cidB.StateCode) = "PlayingVideoFile" Then
                            IStatus.VideoPlaying = True
                            IStatus.VideoFile = cidB.ItemName
                        ElseIf Me.CodeToString(cidA.StateCode) = "PlayingVideoFile" Then
                            IStatus.VideoPlaying = True
                            IStatus.VideoFile = cidA.ItemName
                        End If


                        ' Either layer playing counts as PSVideoOn.
                        If IStatus.BrowserPlaying Or IStatus.VideoPlaying Then
                            IStatus.PlayerState = TLPlayerState.PSVideoOn
                        Else
                            IStatus.PlayerState = TLPlayerState.PSVideoOff
                        End If

                        Me.RaiseIdleLoopStatus(po, IStatus)

                    End If
                Else
                    IStatus.PlayerState = TLPlayerState.PSNoComm
                    Me.RaiseIdleLoopStatus(po, IStatus)
                End If

            End If

            ' The countdown is reloaded even when no player was checked.
            Me.m_IdleStateData.pingTimeCounter = Me.m_IdleStateData.pingTime


            ' The rotation advances after a hot check, or on every check when no hot player is
            ' set. After a rotation check with a hot player, bCheckHotPlayer is True and the index
            ' stays, since the next check goes to the hot player.
            If Not Me.m_IdleStateData.bCheckHotPlayer Then

                Me.m_IdleStateData.currentPlayerIndex += 1

                If Me.m_IdleStateData.currentPlayerIndex >= Me.m_IdleStateData.players.Count Then
                    Me.m_IdleStateData.currentPlayerIndex = 0
                End If

                ' Skipping the hot index keeps it from being checked twice in a row, once as hot
                ' and once in the rotation.
                If (Me.m_IdleStateData.currentPlayerIndex = Me.m_IdleStateData.HotPlayerIndex) Then
                    Me.m_IdleStateData.currentPlayerIndex += 1

                    If Me.m_IdleStateData.currentPlayerIndex >= Me.m_IdleStateData.players.Count Then
                        Me.m_IdleStateData.currentPlayerIndex = 0
                    End If
                End If
            End If

        Else
            Me.m_IdleStateData.pingTimeCounter -= 1
        End If

    End Sub

    ''' <summary>
    ''' Writes the startup item string only when the player's value differs, then saves the
    ''' configuration after a one-second pause and waits 2 seconds more. Failures raise ETError and
    ''' do not stop the caller.
    ''' </summary>
    Private Sub DoAutoModeSetDefaultItems(ByRef p As PlayerObj, ByVal defaultItemString As String)

        Dim sCmp As SNMPCommander
        Dim bChanges As Boolean

        sCmp = SNMPCommander.Instance()

        bChanges = False

        If Not sCmp.SNMPGet("enterprises.technovare.tnet300.player.defaultStartupItem.0", p.IPAddress, "public") Then
            Me.RaiseTLEvent(TLEventType.ETError, p, "Failed to get defaultStartupItem, " & sCmp.SNMPResult, Nothing)
        Else
            ' The current value is compared with defaultItemString wrapped in double quotes, the
            ' form in which this code expects SNMPResult to hold a string value.
            If sCmp.SNMPResult <> ("""" & defaultItemString & """") Then

                If Not sCmp.SNMPSet("enterprises.technovare.tnet300.player.defaultStartupItem.0", p.IPAddress, "public", defaultItemString, SNMPCommander.Type.StringValue) Then
                    Me.RaiseTLEvent(TLEventType.ETError, p, "Failed to get defaultStartupItem, " & sCmp.SNMPResult, Nothing)
                Else
                    Me.RaiseTLEvent(TLEventType.ETMessage, p, "Set defaultStartupItem to current play list", Nothing)
                    bChanges = True
                End If
            End If
        End If

        If bChanges Then
            System.Threading.Thread.Sleep(1000)
            ' configSave is written here with Type.AutoDetect, while RunSetResolution writes the
            ' same variable as an integer.
            If Not sCmp.SNMPSet("enterprises.technovare.tnet300.system.configSave.0", p.IPAddress, "public", "1", SNMPCommander.Type.AutoDetect) Then
                Me.RaiseTLEvent(TLEventType.ETError, p, "Failed to set configSave, " & sCmp.SNMPResult, Nothing)
            Else
                Me.RaiseTLEvent(TLEventType.ETMessage, p, "Saved configuration", Nothing)
            End If
            System.Threading.Thread.Sleep(2000)

        End If

    End Sub

    'gets files on player and send file listing back with file sizes.
    Private Function GetFilesOnPlayer(ByVal IP As String, ByRef fl As SmartFileList) As Boolean

        ' Fills fl from a walk of the file listing table. Names and sizes arrive as separate walk
        ' entries, so they are collected apart and paired by position: the nth size goes to the
        ' nth name, and names past the last size keep size 0. Returns False only when the walk
        ' fails; fl was cleared first, so it is empty then.
        Dim SC As SNMPCommander = SNMPCommander.Instance()
        Dim sTmp As String
        Dim saTmp2() As String
        Dim saTmp3() As String
        Dim lsize As New List(Of Long)
        Dim lsizendx As Integer
        Dim sfi As SmartFileItem

        fl.Clear()

        If SC.SNMPWalk("enterprises.technovare.tnet300.media.fileListingTable.dirListingEntry", IP, "public") Then

            For Each sTmp In SC.SNMPWalkResults

                'file size and file name.  
                'each will need to be done individually as the SNMPWalkResults are in seperate list entries. 
                If sTmp.Contains("fileName") Then
                    saTmp2 = sTmp.Split(New Char() {":"})
                    Dim sep4() As Char = {Chr(34), Chr(32)}
                    If saTmp2.Length > 1 Then
                        ' sTmp is overwritten with the extracted name, so the fileSize test below
                        ' looks at the name rather than at the walk entry.
                        sTmp = saTmp2(1).Trim(sep4)
                        fl.Add(sTmp, 0)
                    End If
                End If

                If sTmp.Contains("fileSize") Then
                    saTmp3 = sTmp.Split(New Char() {":"})
                    Dim sep4() As Char = {Chr(32)}
                    If saTmp3.Length > 1 Then
                        sTmp = saTmp3(1).Trim(sep4)
                        ' Convert.ToInt64 throws on a size that is not numeric, and the exception
                        ' leaves this method.
                        lsize.Add(Convert.ToInt64(sTmp))
                    End If
                End If

            Next

            'now to associate the filesize with the items in fl
            lsizendx = 0
            ' Example: names a, b, c with sizes 10 and 20 give a=10, b=20 and c left at 0.
            For Each sfi In fl.List
                If lsize.Count > lsizendx Then
                    sfi.Size = lsize(lsizendx)
                End If
                lsizendx += 1
            Next

        Else
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Formats a report for ETMessage: one line per file, name then bytes then FormatBigNumber's
    ''' text in parentheses, followed by a blank line and the total. Example: a file a.mpg of 2048
    ''' bytes gives a line starting a.mpg, 2048. An empty list prints none instead of lines.
    ''' </summary>
    Private Function MakeExistingFileList(ByVal fl As SmartFileList) As String
        Dim s As String = ""
        Dim sfi As SmartFileItem
        If fl.Count = 0 Then
            s = "Files on Player: <none>" & vbCrLf
        Else
            s = "Files on Player:" & vbCrLf
            For Each sfi In fl.List
                s = s & String.Format("{0}, {1:d}", sfi.Name, sfi.Size) & " (" & Utilities.FormatBigNumber(sfi.Size) & ")" & vbCrLf
            Next
        End If
        s = s & vbCrLf & "Total Size of Files on Player: " & fl.TotalFileSize & " (" & Utilities.FormatBigNumber(fl.TotalFileSize) & ")" & vbCrLf
        Return s
    End Function

    ''' <summary>
    ''' Same layout as the SmartFileList overload, read from FileList.FList.
    ''' </summary>
    Private Function MakeExistingFileList(ByVal fl As FileList) As String
        Dim s As String = ""
        Dim sFL As FileList.FileObj
        If fl.Count = 0 Then
            s = "Files on Player: <none>" & vbCrLf
        Else
            s = "Files on Player:" & vbCrLf
            For Each sFL In fl.FList
                s = s & String.Format("{0}, {1:d}", sFL.Name, sFL.Size) & " (" & Utilities.FormatBigNumber(sFL.Size) & ")" & vbCrLf
            Next
        End If
        s = s & vbCrLf & "Total Size of Files on Player: " & fl.TotalFileSize & " (" & Utilities.FormatBigNumber(fl.TotalFileSize) & ")" & vbCrLf
        Return s
    End Function

    ''' <summary>
    ''' Same layout as MakeExistingFileList, headed as the files to be deleted.
    ''' </summary>
    Private Function MakeDeleteFileList(ByVal fl As SmartFileList) As String
        Dim s As String = ""
        Dim sfi As SmartFileItem
        If fl.Count = 0 Then
            s = "Files to be Deleted: <none>" & vbCrLf
        Else
            s = "Files to be Deleted:" & vbCrLf
            For Each sfi In fl.List
                s = s & String.Format("{0}, {1:d}", sfi.Name, sfi.Size) & " (" & Utilities.FormatBigNumber(sfi.Size) & ")" & vbCrLf
            Next
        End If
        s = s & vbCrLf & "Total Size of Files to be Deleted: " & fl.TotalFileSize & " (" & Utilities.FormatBigNumber(fl.TotalFileSize) & ")" & vbCrLf
        Return s
    End Function

    ''' <summary>
    ''' FileList form of MakeDeleteFileList with the same output.
    ''' </summary>
    Private Function MakeDeleteFileList(ByVal fl As FileList) As String
        Dim s As String = ""
        Dim sfl As FileList.FileObj
        If fl.Count = 0 Then
            s = "Files to be Deleted: <none>" & vbCrLf
        Else
            s = "Files to be Deleted:" & vbCrLf
            For Each sfl In fl.FList
                s = s & String.Format("{0}, {1:d}", sfl.Name, sfl.Size) & " (" & Utilities.FormatBigNumber(sfl.Size) & ")" & vbCrLf
            Next
        End If
        s = s & vbCrLf & "Total Size of Files to be Deleted: " & fl.TotalFileSize & " (" & Utilities.FormatBigNumber(fl.TotalFileSize) & ")" & vbCrLf
        Return s
    End Function

    ''' <summary>
    ''' Same layout as MakeExistingFileList, headed as the files to be downloaded; RunDownLoads
    ''' passes the pending list.
    ''' </summary>
    Private Function MakeDownloadList(ByVal fl As SmartFileList) As String
        Dim s As String = ""
        Dim sfi As SmartFileItem
        If fl.Count = 0 Then
            s = "Files to be Downloaded: <none>" & vbCrLf
        Else
            s = "Files to be Downloaded:" & vbCrLf
            For Each sfi In fl.List
                s = s & String.Format("{0}, {1:d}", sfi.Name, sfi.Size) & " (" & Utilities.FormatBigNumber(sfi.Size) & ")" & vbCrLf
            Next
        End If
        s = s & vbCrLf & "Total Size of Files to be Downloaded: " & fl.TotalFileSize & " (" & Utilities.FormatBigNumber(fl.TotalFileSize) & ")" & vbCrLf
        Return s
    End Function

    ''' <summary>
    ''' FileList form of MakeDownloadList with the same output.
    ''' </summary>
    Private Function MakeDownloadList(ByVal fl As FileList) As String
        Dim s As String = ""
        Dim sfl As FileList.FileObj
        If fl.Count = 0 Then
            s = "Files to be Downloaded: <none>" & vbCrLf
        Else
            s = "Files to be Downloaded:" & vbCrLf
            For Each sfl In fl.FList
                s = s & String.Format("{0}, {1:d}", sfl.Name, sfl.Size) & " (" & Utilities.FormatBigNumber(sfl.Size) & ")" & vbCrLf
            Next
        End If
        s = s & vbCrLf & "Total Size of Files to be Downloaded: " & fl.TotalFileSize & " (" & Utilities.FormatBigNumber(fl.TotalFileSize) & ")" & vbCrLf
        Return s
    End Function

    ''' <summary>
    ''' Lists names only, and the total counts entries, not bytes.
    ''' </summary>
    Private Function MakePlayList(ByVal fl As SmartFileList) As String
        Dim s As String = ""
        Dim sfi As SmartFileItem
        If fl.Count = 0 Then
            s = "Play List: <none>" & vbCrLf
        Else
            s = "Play List:" & vbCrLf
            For Each sfi In fl.List
                s = s & sfi.Name & vbCrLf
            Next
        End If
        s = s & vbCrLf & "Total Number of Files in Play List: " & fl.Count & vbCrLf
        Return s
    End Function


    ''' <summary>
    ''' FileList form of MakePlayList with the same output.
    ''' </summary>
    Private Function MakePlayList(ByVal fl As FileList) As String
        Dim s As String = ""
        Dim sfl As FileList.FileObj
        If fl.Count = 0 Then
            s = "Play List: <none>" & vbCrLf
        Else
            s = "Play List:" & vbCrLf
            For Each sfl In fl.FList
                s = s & sfl.Name & vbCrLf
            Next
        End If
        s = s & vbCrLf & "Total Number of Files in Play List: " & fl.Count & vbCrLf
        Return s
    End Function

    ''' <summary>
    ''' Builds a list with LF line ends, numbered VIDEO entries and a final LOOP entry without ',0'.
    ''' Example: two files give ENTRY1 and ENTRY2 as VIDEO and ENTRY3 = LOOP.
    ''' </summary>
    Public Function MakeMP400APlayList(ByVal fl As SmartFileList) As String
        Dim s As String = ""
        Dim c As Integer
        Dim sfi As SmartFileItem

        s = "[LIST]" & vbLf
        c = 1
        For Each sfi In fl.List
            s = s & "ENTRY" & CStr(c) & " = VIDEO, " & sfi.Name & vbLf
            c += 1
        Next
        s = s & "ENTRY" & c & " = LOOP" & vbLf
        Return s
    End Function

    ''' <summary>
    ''' Like MakeDownloadList, but each line also carries the item's Status, and an empty list adds
    ''' a Player Up-to-Date line.
    ''' </summary>
    Private Function MakePendingList(ByVal flPending As SmartFileList) As String
        Dim s As String = ""
        Dim sfi As SmartFileItem
        If flPending.Count = 0 Then
            s = "Files to be Sent to Player: <none>" & vbCrLf
            s = s & "Player Up-to-Date"
        Else
            s = "Files to be Sent to Player:" & vbCrLf
            For Each sfi In flPending.List
                s = s & String.Format("{0}, {1:d}, ", sfi.Name, sfi.Size) & " (" & Utilities.FormatBigNumber(sfi.Size) & ") ," & sfi.Status & vbCrLf
            Next
        End If
        s = s & vbCrLf & "Total Size of Files to be Sent: " & flPending.TotalFileSize & " (" & Utilities.FormatBigNumber(flPending.TotalFileSize) & ")" & vbCrLf
        Return s
    End Function


    ''' <summary>
    ''' Overload for callers that do not need the error text.
    ''' </summary>
    Private Function WaitTransfer(ByVal p As PlayerObj) As Boolean
        Dim sTmp As String = ""
        Return WaitTransfer(p, sTmp)
    End Function

    ''' <summary>
    ''' Polls transferControl after each wait of up to 5 seconds, cut short by WakeUp when the HTTP
    ''' server reports a finished request. Codes 1 and 144 are success; 255 and 145 reset the
    ''' six-poll budget; 0 neither ends nor resets it, so a transfer still at 0 after six polls
    ''' returns False. Three failed reads in a row end the wait and fill errmsg, which RunDownLoads
    ''' checks. A cancel returns at once with the result so far.
    ''' </summary>
    Private Function WaitTransfer(ByVal p As PlayerObj, ByRef errmsg As String) As Boolean

        Dim sc As SNMPCommander = SNMPCommander.Instance()
        Dim nCommTriesLeft As Integer
        Dim bDone As Boolean
        Dim success As Boolean
        Dim nNumberofTries As Integer

        bDone = False
        nNumberofTries = 6

        success = False
        nCommTriesLeft = 3

        Do

            ' WakeUp signals m_wakeUp when the HTTP server reports a finished download, which
            ' cuts the 5-second wait short.
            Try
                Me.m_wakeUp.WaitOne(5000)
            Catch ex As System.Threading.ThreadInterruptedException

            Catch ex As Exception

            End Try


            If sc.SNMPGet("enterprises.technovare.tnet300.media.transferControl.0", p.IPAddress, "public") Then
                nCommTriesLeft = 3

                ' The String is converted to a Char, so only its first character is tested for a
                ' digit.
                If Not Char.IsDigit(sc.SNMPResult) Then
                    'this is just an issue of reading the result
                    'bad read
                    Me.RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Unreadable ...", Nothing)
                Else

                    Dim nState As Integer
                    nState = Convert.ToInt32(sc.SNMPResult)

                    ' Example of a reset: polls 1 to 3 leave the budget at 3; a 255 on poll 4 sets
                    ' it back to 6 and the decrement makes it 5, so the wait gets five more polls.
                    Select Case nState
                        Case 255
                            'TXFER_NULL 
                            nNumberofTries = 6
                        Case 0
                            'TXFER_ACTIVE
                        Case 1
                            '1 TXFER_COMPLETE
                            success = True
                            bDone = True
                        Case 2
                            '2 TXFER_CANCELED
                            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Download canceled", Nothing)
                            bDone = True
                        Case 128
                            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: No server", Nothing)
                            bDone = True
                            '128 TXFER_NOSERVER
                        Case 129
                            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Network error", Nothing)
                            '129 TXFER_NETWORKERROR
                            bDone = True
                        Case 130
                            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: File error", Nothing)
                            bDone = True
                            '130 TXFER_FILEERROR
                        Case 131
                            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Image too large", Nothing)
                            bDone = True
                            '131 TXFER_IMAGE_TOO_LARGE
                        Case 144
                            'TXFER_BROWSER_COMPLETE= 144
                            success = True
                            bDone = True
                        Case 145
                            'TXFER_PTR_ACTIVE = 145
                            nNumberofTries = 6
                        Case 146
                            'TXFER_BROWSER_ERROR = 146  
                            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Error loading external application", Nothing)
                            bDone = True
                        Case Else
                            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Unknown error: " & nState, Nothing)
                            bDone = True

                    End Select
                End If

            Else
                ' A good read puts the count back to 3, so only three failures in a row end the
                ' wait; each failure also uses one poll of the budget.
                nCommTriesLeft -= 1
                If nCommTriesLeft = 0 Then 'one comm error after transfer is done we don't want to spin 
                    errmsg = "Download Status: SNMP Communication error"
                    Me.RaiseTLEvent(TLEventType.ETMessage, p, errmsg, Nothing)
                    bDone = True
                End If
            End If
            If Me.IsCanceled() Then
                Return success
            End If
            nNumberofTries -= 1
        Loop While (Not bDone) And nNumberofTries
        Return success

    End Function

    ''' <summary>
    ''' Returns True with the address NetworkUtils.DetermineLocalIP gives for the player's address;
    ''' an empty answer is a failure and leaves IPString empty.
    ''' </summary>
    Private Function AutoDetectServerIP(ByVal PlayerIP As String, ByRef IPString As String) As Boolean

        Dim sResult As String = NetworkUtils.DetermineLocalIP(PlayerIP)
        If sResult.Length <> 0 Then
            IPString = sResult
            Return True
        End If

        IPString = ""
        Return False

    End Function

    ''' <summary>
    ''' Sleeps in one-second steps so a cancel is noticed within a second. The range 0 To seconds
    ''' runs seconds + 1 times, so a call with 4 sleeps up to 5 seconds. False means it stopped for
    ''' a cancel.
    ''' </summary>
    Private Function DoAutoModePause(ByVal seconds As Integer) As Boolean
        Dim nScnt As Integer
        For nScnt = 0 To seconds
            System.Threading.Thread.Sleep(1000)
            If Me.IsCanceled Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Creates a server only when none exists; a call while one runs keeps that server's redirector
    ''' and port. The worker calls StopHttpServer after each command that may start one.
    ''' </summary>
    Private Sub StartHttpServer(ByVal rdir As CLWebServer.HTTPRedirector, ByVal serverPort As Integer)
        If cHTTPServer Is Nothing Then
            cHTTPServer = New CLWebServer.MyWebServer(rdir, serverPort)
        End If
    End Sub

    ''' <summary>
    ''' Returns at once when no server exists; otherwise closes it and clears the field so the next
    ''' StartHttpServer builds a new one.
    ''' </summary>
    Private Sub StopHttpServer()
        If cHTTPServer Is Nothing Then Exit Sub
        cHTTPServer.CloseServer()
        cHTTPServer = Nothing
    End Sub

    ''' <summary>
    ''' Runs on whatever thread the server raises its events on. Progress and start messages become
    ''' TLEvent records with no player. A finished request, with or without error, calls WakeUp so a
    ''' waiting transfer poll reads the player's status at once rather than after 5 seconds.
    ''' </summary>
    Private Sub cHTTPServer_StatusUpdate(ByVal etype As CLWebServer.MyWebServer.WebServerEventType, ByVal edata As Object) Handles cHTTPServer.StatusUpdate
        Dim ed As CLWebServer.MyWebServer.ed_request_complete
        Dim ed2 As CLWebServer.MyWebServer.ed_http_get
        Dim ed3 As CLWebServer.MyWebServer.ed_download_progress

        Select Case etype
            Case CLWebServer.MyWebServer.WebServerEventType.ETDownloadProgress
                ed3 = CType(edata, CLWebServer.MyWebServer.ed_download_progress)
                Dim pc As New TNETLoader.ProgressCounterData(ed3.downloaded_size, ed3.percent_complete)
                Me.RaiseTLEvent(TLEventType.ETProgressCounter, Nothing, "download in progress", pc)
            Case CLWebServer.MyWebServer.WebServerEventType.ETStartDownload

                ed2 = CType(edata, CLWebServer.MyWebServer.ed_http_get)

                ' Both playlist names give the same message.
                If ed2.request_file_name = "browserpl.txt" Then
                    Me.RaiseTLEvent(TLEventType.ETMessage, Nothing, "Downloading playlist ...", Nothing)
                ElseIf ed2.request_file_name = "pl.txt" Then
                    Me.RaiseTLEvent(TLEventType.ETMessage, Nothing, "Downloading playlist ...", Nothing)
                Else
                    Me.RaiseTLEvent(TLEventType.ETMessage, Nothing, "Downloading file " & ed2.request_file_name & " ...", Nothing)
                End If

            Case CLWebServer.MyWebServer.WebServerEventType.ETStopDownload

            Case CLWebServer.MyWebServer.WebServerEventType.ETDownloadComplete
                ed = CType(edata, CLWebServer.MyWebServer.ed_request_complete)
                If ed.ErrorOccurred Then
                    Me.RaiseTLEvent(TLEventType.ETError, Nothing, "SERVER ERROR: " & ed.Message, Nothing)
                End If
                ' Wakes WaitTransfer, WaitFirmwareBurning or WaitTransferXAPP, or the next of them
                ' to wait if none is waiting now.
                Me.WakeUp()

        End Select
    End Sub

    ''' <summary>
    ''' Builds an http URL from the host name DNS returns for this machine; no port is added.
    ''' </summary>
    Private Function GetServerAddress() As String
        Dim sHostName As String = System.Net.Dns.GetHostName()
        Dim ipEntry As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(sHostName)
        Return "http://" & ipEntry.HostName
    End Function

    ''' <summary>
    ''' Wraps the name and argument; the synchronized wrapper makes each Enqueue atomic against the
    ''' worker's Dequeue.
    ''' </summary>
    Private Sub PushCommand(ByVal Command As String, ByVal Arg As Object)
        Dim cmdObj As New CommandObj
        cmdObj.cmd = Command
        cmdObj.arg = Arg
        Me.CommandQueue.Enqueue(cmdObj)
    End Sub

    ''' <summary>
    ''' Called only after a nonzero CommandQueueCount, since Dequeue on an empty Queue throws
    ''' InvalidOperationException.
    ''' </summary>
    Private Function PopCommand() As CommandObj
        Return CType(Me.CommandQueue.Dequeue, CommandObj)
    End Function

    ''' <summary>
    ''' Drops all waiting commands; a command already popped keeps running.
    ''' </summary>
    Private Sub ClearCommandQueue()
        Me.CommandQueue.Clear()
    End Sub

    Private Function CommandQueueCount() As Integer
        Return Me.CommandQueue.Count
    End Function

    ''' <summary>
    ''' Sends the status through IdleLoopStatus, not TLEvent. TimeStamp and Player stay unset, so
    ''' listeners identify the player by PlayerIP and PlayerName.
    ''' </summary>
    Private Sub RaiseIdleLoopStatus(ByVal po As PlayerObj, ByVal IStatus As IdleStatus)
        Dim tleo As New TLEventObj

        tleo.EventType = TLEventType.ETIdleStatus
        tleo.Message = ""
        tleo.PlayerIP = po.IPAddress
        tleo.PlayerName = po.PlayerName
        tleo.EventTypeData = IStatus

        RaiseEvent IdleLoopStatus(tleo)

    End Sub

    ''' <summary>
    ''' Shares the IdleLoopStatus event with status records; EventType ETPlayListLoaded tells them
    ''' apart, and this record carries the PlayerObj.
    ''' </summary>
    Private Sub RaiseIdleLoopLoadPL(ByVal po As PlayerObj)
        Dim tleo As New TLEventObj

        tleo.EventType = TLEventType.ETPlayListLoaded
        tleo.Message = ""
        tleo.Player = po
        tleo.PlayerIP = po.IPAddress
        tleo.PlayerName = po.PlayerName
        tleo.EventTypeData = Nothing

        RaiseEvent IdleLoopStatus(tleo)

    End Sub

    ''' <summary>
    ''' Stamps the local time, copies the player's address and name or uses empty strings when po is
    ''' Nothing, and raises TLEvent synchronously, so the worker waits until every handler returns.
    ''' </summary>
    Private Sub RaiseTLEvent(ByVal et As TLEventType, ByVal po As PlayerObj, ByVal msg As String, ByVal EventData As Object)

        Dim tleo As New TLEventObj

        tleo.TimeStamp = Now()
        tleo.EventType = et
        tleo.EventTypeData = EventData

        If Not IsNothing(po) Then
            tleo.PlayerIP = po.IPAddress
            tleo.PlayerName = po.PlayerName
        Else
            tleo.PlayerIP = ""
            tleo.PlayerName = ""
        End If
        tleo.Player = po
        tleo.Message = msg

        RaiseEvent TLEvent(tleo)

    End Sub

    ''' <summary>
    ''' EventType values of TLEventObj. Completion records carry a CompleteStatus, ETFilesOnPlayer a
    ''' FilesOnPlayerData, ETResolutionSet a ResolutionData, ETProgressCounter a ProgressCounterData
    ''' and ETIdleStatus an IdleStatus; ETMessage and ETError carry Nothing.
    ''' </summary>
    Public Enum TLEventType
        ETPlayerStatus
        ETState
        ETMessage
        ETError
        ETFilesOnPlayer
        ETIdleStatus
        ETResolutionSet
        ETPlayListLoaded
        ETOperationComplete
        ETProgressCounter
    End Enum

    ''' <summary>
    ''' Idle check results; RunIdleLoop sets only PSNoComm, PSVideoOn and PSVideoOff.
    ''' </summary>
    Public Enum TLPlayerState
        PSUnknown = 2
        PSNoComm = 3
        PSVideoOn = 4
        PSVideoOff = 5
    End Enum

    ''' <summary>
    ''' Filled by RunIdleLoop: BrowserURL holds the item name of the browser half, and VideoFile the
    ''' item name of the half playing video.
    ''' </summary>
    Public Class IdleStatus
        Public PlayerState As TLPlayerState
        Public BrowserPlaying As Boolean = False
        Public BrowserURL As String = ""
        Public VideoPlaying As Boolean = False
        Public VideoFile As String = ""
    End Class

    Public Class PlayerStatus
        Public BrowserPlaying As Boolean
        Public BrowserURL As String
        Public VideoPlaying As Boolean
        Public VideoFile As String
    End Class

    Public Class ResolutionSet
        Public NewResolution As Integer
    End Class

    Public Class FilesOnPlayerData
        Public FilesOnPlayer As SmartFileList
        Public FreeSpace As Long
    End Class

    ''' <summary>
    ''' Example: 50 percent gives Percent 50%, and HumanReadableBytes is the byte count as
    ''' Utilities.FormatBigNumber writes it.
    ''' </summary>
    Public Class ProgressCounterData
        Public HumanReadableBytes As String
        Public Percent As String
        Public Sub New(ByVal downloaded_size As Long, ByVal pct As Integer)
            HumanReadableBytes = Utilities.FormatBigNumber(downloaded_size)
            Percent = pct.ToString() & "%"
        End Sub
    End Class

    ''' <summary>
    ''' One record per event. PlayerIP and PlayerName are empty strings, not Nothing, when
    ''' RaiseTLEvent gets no player, and EventTypeData depends on EventType as listed in
    ''' TLEventType.
    ''' </summary>
    Public Class TLEventObj
        Public EventType As TLEventType
        Public PlayerIP As String
        Public PlayerName As String
        Public Player As PlayerObj
        Public TimeStamp As DateTime
        Public EventTypeData As Object
        Public Message As String
    End Class

    ''' <summary>
    ''' errorCount is 0 on success; the Run methods use 1 for a single failure or a cancel and
    ''' larger counts where they total failures. Canceled is True only for cancel outcomes.
    ''' </summary>
    Public Class CompleteStatus
        Public errorCount As Integer = 0
        Public Canceled As Boolean = False
        Public Sub New(ByVal errCount As Integer, ByVal iscanceled As Boolean)
            Me.errorCount = errCount
            Me.Canceled = iscanceled
        End Sub
    End Class

    Public Delegate Sub IdleLoopStatusHandler(ByVal eo As TLEventObj)
    Public Delegate Sub TLEventHandler(ByVal eo As TLEventObj)

    ''' <summary>
    ''' Any nonzero value counts as busy; the worker stores -1 for True and 0 for False.
    ''' </summary>
    Public Function IsBusy() As Boolean
        If Interlocked.Read(Me.m_bBusy) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Any nonzero value counts as canceled; Cancel stores -1 and the worker stores 0 at the end of
    ''' each pass.
    ''' </summary>
    Public Function IsCanceled() As Boolean
        If Interlocked.Read(Me.m_bCancel) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Affects the command running now or the one popped in the current pass; since the worker
    ''' clears the flag after each pass, it does not reach commands queued behind.
    ''' </summary>
    Public Sub Cancel()
        Interlocked.Exchange(Me.m_bCancel, True)
    End Sub

    ''' <summary>
    ''' Argument for STOP; RunStop walks players.
    ''' </summary>
    Public Class StatusData
        Public players As System.Collections.Generic.List(Of PlayerObj)
    End Class

    ''' <summary>
    ''' Holds the same player and server fields as DownloadData, without its option flags.
    ''' </summary>
    Public Class AutoModeData
        Public players As System.Collections.Generic.List(Of PlayerObj)
        Public serverFilePath As String
        Public serverPort As Integer
        Public serverIP As String
        Public serverCopyFiles As Boolean
    End Class
    ''' <summary>
    ''' Argument for FIRMWARE_UPGRADE and SOFTWARE_UPGRADE. IsFirmware True picks
    ''' firmwareUpgradeAddress, False picks softwareUpgradeAddress; fileName is a local path served
    ''' under its bare name.
    ''' </summary>
    Public Class UpgradeData
        Public players As System.Collections.Generic.List(Of PlayerObj)
        Public serverPort As Integer
        Public IsFirmware As Boolean = True
        Public fileName As String
    End Class

    ''' <summary>
    ''' Argument for SHOW_INFO_SCREEN; serverPort is the port of the server that serves the
    ''' generated image.
    ''' </summary>
    Public Class InfoScreenData
        Public players As System.Collections.Generic.List(Of PlayerObj)
        Public serverPort As Integer
    End Class

    ''' <summary>
    ''' Argument for SET_6BUTTON_CONFIGURATION. configData is the text served as xappcfg.txt; with
    ''' removeConfiguration True that file is deleted instead and configData and serverPort are not
    ''' used.
    ''' </summary>
    Public Class Set6ButtonCfg
        Public player As PlayerObj
        Public serverPort As Integer
        Public configData As String
        Public removeConfiguration As Boolean = False
    End Class

    ''' <summary>
    ''' Argument for LOAD_XAPP. XappFile is a local path served under its file name, and
    ''' xapp_passcode becomes the first field of the system command.
    ''' </summary>
    Public Class loadXAPP
        Public player As PlayerObj
        Public serverPort As Integer
        Public XappFile As String
        Public xapp_passcode As String
    End Class

    ''' <summary>
    ''' Argument for ERASE_XAPP; xapp_passcode becomes the first field of the erase command.
    ''' </summary>
    Public Class eraseXAPP
        Public player As PlayerObj
        Public xapp_passcode As String
    End Class

    ''' <summary>
    ''' Argument for START_IDLE_LOOP; hotPlayerIP is compared with each player's IPAddress to pick
    ''' the hot player.
    ''' </summary>
    Public Class IdleLoopData
        Public players As System.Collections.Generic.List(Of PlayerObj)
        Public hotPlayerIP As String
    End Class

    ''' <summary>
    ''' Argument for DOWNLOAD. serverFilePath is the redirector root and, with serverCopyFiles, the
    ''' copy destination; serverIP is used only when bAutoDetectServerIP is False.
    ''' </summary>
    Public Class DownloadData
        Public players As System.Collections.Generic.List(Of PlayerObj)
        Public serverFilePath As String
        Public serverPort As Integer
        Public serverIP As String
        Public serverCopyFiles As Boolean
        Public bAutoDetectServerIP As Boolean
        Public bDeleteFilesNotInPlayList As Boolean = False
        Public bDoNotLoop As Boolean = False
    End Class

    ''' <summary>
    ''' Argument for DELETE_FILES; each player's Tag must hold its SmartFileList of names to delete.
    ''' </summary>
    Public Class DeleteFileData
        Public players As System.Collections.Generic.List(Of PlayerObj)
    End Class

    ''' <summary>
    ''' Argument for GET_FILES; a single player whose listing is sent as ETFilesOnPlayer.
    ''' </summary>
    Public Class GetFileParms
        Public player As PlayerObj
    End Class

    ''' <summary>
    ''' Argument for SET_RESOLUTION and, with only NewResolution filled, the data of ETResolutionSet
    ''' events.
    ''' </summary>
    Public Class ResolutionData
        Public players As System.Collections.Generic.List(Of PlayerObj)
        Public NewResolution As Integer
    End Class

    ''' <summary>
    ''' Argument for FORMAT_MEDIA; the address is used directly, with no PlayerObj.
    ''' </summary>
    Public Class FormatMediaData
        Public PlayerIP As String
    End Class

    ''' <summary>
    ''' Set by START_IDLE_LOOP and STOP_IDLE_LOOP and read at the top of each pass, all on the
    ''' worker thread.
    ''' </summary>
    Private m_bIdleLoopEnabled As Boolean

    Private m_bAutoMode As Boolean

#Region "PlayerStatus"

    ''' <summary>
    ''' Playlist slot names: RunDownLoads stores the browser playlist in H3 and the media playlist
    ''' in H2.
    ''' </summary>
    Private Const TNET300PL_BROWSER As String = "H3"
    Private Const TNET300PL_MEDIA As String = "H2"

    'we'll assume that the user wants a combination of browser and pl.txt file playing.

    Private Const TNET300_defaultStartupItem_All = "%ide::Playlist://H3" & "%ide::Playlist://H2"
    ''' <summary>
    ''' Split on '%', the All string gives an empty slot, the H3 playlist and the H2 playlist; this
    ''' string gives two empty slots and H2, so H2 keeps the third slot in both.
    ''' </summary>
    Private Const TNET300_defaultStartupItem_NoTemplate = "%%ide::Playlist://H2"
    Private Const TNET300_defaultStartupItem_NoVideo = "%ide::Playlist://H3"
    Private Const TNET300_idleDetect As String = "10"
    Private Const TNET300_defaultIdlePlaylist = "F0"


    ''' <summary>
    ''' A value of 1 means a check on every second worker pass: the countdown is reloaded to 1,
    ''' lowered to 0 on the next pass, and the check runs on the pass after.
    ''' </summary>
    Private Const MINIMUM_IDLE_PING_TIME = 1

#End Region

#Region "NEW SNMP"
    ''' <summary>
    ''' Public, so a handler added from outside receives the result of every queued SNMP request;
    ''' SNMPError is True when the get or set failed, and SNMPResult then holds the error text the
    ''' commander left.
    ''' </summary>
    Public Event SNMPResultEvent As SNMPResultEventHandler
    Public Delegate Sub SNMPResultEventHandler(ByVal SNMPError As Boolean, ByVal SNMPResult As String)
    ''' <summary>
    ''' Queued without PreChecks and without starting the worker, so it runs only once PerformAction
    ''' has started the thread. The handler is added when its command runs and removed after it, so
    ''' each caller gets only the result of its own request.
    ''' </summary>
    Public Sub SNMPGetCommand(ByVal IPAddress As String, ByVal Port As Integer, ByVal snmpOID As String, ByVal Handler As SNMPResultEventHandler)
        Dim p As New SNMPCommandParms
        p.IPAddress = IPAddress
        ' Port travels with the request, but RunSNMPGetCommand passes only the OID, the address
        ' and the community string public.
        p.Port = Port
        p.OIDstr = snmpOID
        p.callerHandler = Handler
        Me.PushCommand("GET_SNMP_COMMAND", p)
    End Sub
    ''' <summary>
    ''' Sets a string value; like SNMPGetCommand it is queued without PreChecks and waits until the
    ''' worker runs.
    ''' </summary>
    Public Sub SNMPSetCommand(ByVal IPAddress As String, ByVal Port As Integer, ByVal snmpOID As String, ByVal value As String, ByVal Handler As SNMPResultEventHandler)

        Dim p As New SNMPCommandParms
        p.IPAddress = IPAddress
        p.Port = Port
        p.OIDstr = snmpOID
        p.callerHandler = Handler
        p.SetValue = value
        p.snmptype = SNMPCommander.Type.StringValue
        Me.PushCommand("SET_SNMP_COMMAND", p)
    End Sub
    ''' <summary>
    ''' Stores the number as text in SetValue by implicit conversion and marks it IntegerValue, so
    ''' the commander sends it as an integer.
    ''' </summary>
    Public Sub SNMPSetCommand(ByVal IPAddress As String, ByVal Port As Integer, ByVal snmpOID As String, ByVal value As Integer, ByVal Handler As SNMPResultEventHandler)
        Dim p As New SNMPCommandParms
        p.IPAddress = IPAddress
        p.Port = Port
        p.OIDstr = snmpOID
        p.callerHandler = Handler
        p.SetValue = value
        p.snmptype = SNMPCommander.Type.IntegerValue
        Me.PushCommand("SET_SNMP_COMMAND", p)
    End Sub
    ''' <summary>
    ''' Adds the caller's handler only for this call: raising the event runs it on the worker
    ''' thread, and RemoveHandler afterwards keeps it from receiving later results.
    ''' </summary>
    Private Sub RunSNMPGetCommand(ByVal parms As SNMPCommandParms)

        Dim sCmp As SNMPCommander
        sCmp = SNMPCommander.Instance()

        AddHandler Me.SNMPResultEvent, parms.callerHandler
        If Not sCmp.SNMPGet(parms.OIDstr, parms.IPAddress, "public") Then
            RaiseEvent SNMPResultEvent(True, sCmp.SNMPResult)
        Else
            RaiseEvent SNMPResultEvent(False, sCmp.SNMPResult)
        End If
        RemoveHandler Me.SNMPResultEvent, parms.callerHandler

    End Sub
    ''' <summary>
    ''' Same handler scoping as RunSNMPGetCommand, around a set with the requested value type.
    ''' </summary>
    Private Sub RunSNMPSetCommand(ByVal parms As SNMPCommandParms)

        Dim sCmp As SNMPCommander
        sCmp = SNMPCommander.Instance()

        AddHandler Me.SNMPResultEvent, parms.callerHandler
        If Not sCmp.SNMPSet(parms.OIDstr, parms.IPAddress, "public", parms.SetValue, parms.snmptype) Then
            RaiseEvent SNMPResultEvent(True, sCmp.SNMPResult)
        Else
            RaiseEvent SNMPResultEvent(False, sCmp.SNMPResult)
        End If

        RemoveHandler Me.SNMPResultEvent, parms.callerHandler

    End Sub

#End Region

#Region "SETRESOLUTION"

    ''' <summary>
    ''' Per player, in strict order: read the resolution, set the new value, save the configuration,
    ''' wait 2 seconds, report ETResolutionSet, then reboot. The ElseIf chain stops at the first
    ''' failing step, so a failed read counts an error and skips the player. NumberOfErrors becomes
    ''' the completion's error count.
    ''' </summary>
    Private Sub RunSetResolution(ByVal RD As ResolutionData)

        Dim players As List(Of PlayerObj) = RD.players
        Dim NumberOfErrors As Integer
        Dim player As PlayerObj
        Dim sCmp As SNMPCommander
        Dim rCpl As ResolutionData

        NumberOfErrors = 0
        sCmp = SNMPCommander.Instance()

        For Each player In players

            Me.RaiseTLEvent(TLEventType.ETMessage, player, "Setting resolution for " & player.PlayerName & "(" & player.IPAddress & ") ...", Nothing)

            ' The value read is not used; only whether the read succeeded decides if the set is
            ' attempted.
            If Not sCmp.SNMPGet("enterprises.technovare.tnet300.monitor.videoDisplayResolution.0", player.IPAddress, "public") Then
                Me.RaiseTLEvent(TLEventType.ETError, player, "Failed to get video resolution, " & sCmp.SNMPResult, Nothing)
                NumberOfErrors += 1
            ElseIf Not sCmp.SNMPSet("enterprises.technovare.tnet300.monitor.videoDisplayResolution.0", player.IPAddress, "public", RD.NewResolution, SNMPCommander.Type.IntegerValue) Then
                Me.RaiseTLEvent(TLEventType.ETError, player, "Failed to set video resolution, " & sCmp.SNMPResult, Nothing)
                NumberOfErrors += 1
            ElseIf Not sCmp.SNMPSet("enterprises.technovare.tnet300.system.configSave.0", player.IPAddress, "public", "1", SNMPCommander.Type.IntegerValue) Then
                NumberOfErrors += 1
                Me.RaiseTLEvent(TLEventType.ETError, player, "Failed to save new configuration, " & sCmp.SNMPResult, Nothing)
            Else

                ' A 2-second pause separates configSave from the ETResolutionSet report and the
                ' reboot request.
                System.Threading.Thread.Sleep(2000)


                rCpl = New ResolutionData
                rCpl.NewResolution = RD.NewResolution
                Me.RaiseTLEvent(TLEventType.ETResolutionSet, player, "Resolution set for " & player.PlayerName & "(" & player.IPAddress & ")", rCpl)

                Me.RaiseTLEvent(TLEventType.ETMessage, player, "Rebooting player " & player.PlayerName & "(" & player.IPAddress & ")", Nothing)
                If Not sCmp.SNMPSet("enterprises.technovare.tnet300.system.rebootSystem.0", player.IPAddress, "public", 1, SNMPCommander.Type.IntegerValue) Then
                    NumberOfErrors += 1
                    Me.RaiseTLEvent(TLEventType.ETError, player, "Failed to stop layer 1" & player.PlayerName & "(" & player.IPAddress & ")", Nothing)
                End If


            End If

        Next

        If players.Count = 1 Then
            ResetIdleLoop(players.Item(0).IPAddress, 2)
        Else
            Me.ResetIdleLoop()
        End If

        ' The Integer count is used as a condition: any nonzero count selects the error message.
        If NumberOfErrors Then
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set resolution operation complete with errors", New CompleteStatus(NumberOfErrors, False))
        Else
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set resolution operation completed successfully", New CompleteStatus(0, False))
        End If

    End Sub
#End Region

#Region "SET IDLE HOT PLAYER"
    ''' <summary>
    ''' Queued without PreChecks and without starting the worker, like the SNMP requests; an address
    ''' absent from the idle list clears the hot player.
    ''' </summary>
    Public Sub SetIdleHotPlayer(ByVal IPAddress As String)
        'adds a fixed player to the command queue to be executed later
        Me.PushCommand("SET_HOT_PLAYER", IPAddress)
    End Sub

    ''' <summary>
    ''' Uses the first matching index; no match sets -1, which turns the hot-player alternation off
    ''' in RunIdleLoop.
    ''' </summary>
    Private Sub InternalSetIdleStateHotPlayer(ByVal Ip As String)
        Dim po As PlayerObj
        Dim ndx As Integer

        Me.m_IdleStateData.HotPlayerIndex = -1
        ndx = 0
        For Each po In Me.m_IdleStateData.players
            If po.IPAddress = Ip Then
                Me.m_IdleStateData.HotPlayerIndex = ndx
                Exit For
            End If
            ndx += 1
        Next

    End Sub

#End Region

#Region "FORMATMEDIA"

    ''' <summary>
    ''' Signaled by WakeUp; WaitTransfer, WaitFirmwareBurning and WaitTransferXAPP wait on it
    ''' between their polls.
    ''' </summary>
    Private m_wakeUp As New AutoResetEvent(False)

    ''' <summary>
    ''' Cuts short the 5-second wait between the polls of a transfer wait. Given while no such wait
    ''' runs, it shortens the next one; no other wait or call of the worker is broken off.
    ''' </summary>
    Private Sub WakeUp()
        Me.m_wakeUp.Set()
    End Sub

    ''' <summary>
    ''' Starts a format by writing 0 to formatMedia, then polls mediaStatus every 2 seconds. The
    ''' dequoted status holds a hex percent in characters 8 and 9 and a state character at index 10,
    ''' and the whole value is shown in each message. There is no poll limit: the loop ends on state
    ''' B while formatting, on an error state, after three failed reads in a row, or on cancel.
    ''' </summary>
    Private Sub RunFormatMedia(ByVal FD As FormatMediaData)
        Dim rvalue As Integer = 0
        Dim sCmp As SNMPCommander = SNMPCommander.Instance()

        Me.RaiseTLEvent(TLEventType.ETMessage, Nothing, "Formatting compact flash card in player " & FD.PlayerIP, Nothing)

        If Not sCmp.SNMPSet("enterprises.technovare.tnet300.system.formatMedia.0", FD.PlayerIP, "public", 0, SNMPCommander.Type.IntegerValue) Then
            Me.RaiseTLEvent(TLEventType.ETError, Nothing, "Failed to start format operation, " & sCmp.SNMPResult, Nothing)
            rvalue += 1
        Else

            Dim bExitLoop As Boolean = False
            Dim errCount As Integer = 0
            Dim errString As String = ""
            Dim sState As String = "Format Wait for Begin"

            Do
                System.Threading.Thread.Sleep(2000)

                If Me.IsCanceled Then
                    Dim CO As New CompleteStatus(1, True)
                    Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "ERROR: Operation canceled" & vbCrLf, CO)
                    Exit Sub
                End If

                If Not sCmp.SNMPGet("enterprises.technovare.tnet300.system.mediaStatus.0", FD.PlayerIP, "public") Then
                    errCount += 1
                    If errCount > 2 Then
                        Me.RaiseTLEvent(TLEventType.ETError, Nothing, "Failed to read media status, " & sCmp.SNMPResult, Nothing)
                        rvalue += 1
                        bExitLoop = True
                    End If
                Else
                    errCount = 0

                    Dim ddq As String = SNMPDeQuote(sCmp.SNMPResult)
                    'code (code)
                    'Ts000: :TNET300 Compact Flash card
                    '              (2.12 GB): PT: Inactive(Format)


                    Dim nState As Char
                    ' Chars(10) throws when the status text has fewer than 11 characters.
                    nState = ddq.Chars(10)


                    Dim nPercent As Integer

                    ' Characters 8 and 9 are read as hex: 3 and C give 0x3C, which is 60.
                    nPercent = Convert.ToInt32(ddq.Chars(8) & ddq.Chars(9), 16)

                    ' States 2 and 6 set an error text that ends the loop; every other character,
                    ' listed or not, leaves errString empty.
                    Select Case nState
                        Case "0"
                        Case "1"
                        Case "2"
                            errString = "No hard drive detect"
                        Case "3"
                        Case "4"
                        Case "5"
                        Case "6"
                            errString = "Format failed"
                        Case "7"
                        Case "8"
                        Case "9"
                        Case "A"
                        Case "B"
                        Case "C"
                    End Select

                    If errString.Length <> 0 Then
                        Me.RaiseTLEvent(TLEventType.ETError, Nothing, errString, Nothing)
                        rvalue += 1
                        bExitLoop = True
                    Else
                        ' The first good read only announces waiting; later reads keep waiting
                        ' until state 7 appears; the read after that announces the start; from
                        ' then on each read reports the percent. Example: reads 0, 0, 7, 7, B
                        ' report waiting, still waiting, still waiting, started, then formatting
                        ' and exit.
                        Select Case sState
                            Case "Format Wait for Begin"
                                Me.RaiseTLEvent(TLEventType.ETMessage, Nothing, "Waiting for format to start: code(" & ddq & ")", Nothing)
                                sState = "Still Waiting"

                            Case "Still Waiting"
                                Me.RaiseTLEvent(TLEventType.ETMessage, Nothing, "Still waiting for format to start: code(" & ddq & ")", Nothing)
                                If nState = "7" Then
                                    sState = "Format Started"
                                End If

                            Case "Format Started"
                                Me.RaiseTLEvent(TLEventType.ETMessage, Nothing, "Format started: code(" & ddq & ")", Nothing)
                                sState = "Formatting"

                            Case "Formatting"
                                Me.RaiseTLEvent(TLEventType.ETMessage, Nothing, "Formatting in progress: code(" & ddq & ") %" & nPercent, Nothing)
                                ' The comparison is case sensitive, so only an uppercase B ends
                                ' the loop.
                                If nState = "B" Then
                                    bExitLoop = True
                                End If

                            Case Else
                                Me.RaiseTLEvent(TLEventType.ETMessage, Nothing, "Internal error, inavlid state: code(" & ddq & ")", Nothing)
                        End Select

                    End If

                End If

            Loop While bExitLoop = False

        End If

        ' rvalue is nonzero when the start write failed, three reads failed or an error state
        ' appeared; a cancel has already left the method.
        If rvalue Then
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Format operation failed to complete!", New CompleteStatus(rvalue, False))
        Else
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Format operation completed successfully", New CompleteStatus(0, False))
        End If

    End Sub

#End Region

#Region "UPGRADE"

    ''' <summary>
    ''' Two phases. First, per player, the file is offered over HTTP, its URL written to the
    ''' firmware or software address, and WaitFirmwareBurning waits until the player reports the
    ''' transfer done or burning begun; those go to Bl, the rest to fl. Second, Bl is polled until
    ''' every player reports 240 or fails, and passed players are rebooted. The error count is the
    ''' number of failed players; messages say firmware for both kinds.
    ''' </summary>
    Private Sub RunUpgrade(ByVal UD As UpgradeData)

        'need to start the web server and download the file
        Dim players As List(Of PlayerObj) = UD.players
        'List of failures
        Dim fl As New List(Of PlayerObj)
        'List of successes that are gong to burn
        Dim Bl As New List(Of PlayerObj)

        'List of successfull burns
        Dim passed As New List(Of PlayerObj)

        ' The redirector root is empty and its only entry is the upgrade file under its bare name.
        Dim hs As New CLWebServer.HTTPRedirector("")

        Dim c As Integer = 0

        Dim fi As New System.IO.FileInfo(UD.fileName)
        If Not fi.Exists Then
            Me.RaiseTLEvent(TLEventType.ETMessage, Nothing, "File not found: " & UD.fileName, Nothing)
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Upgrade operation failed to complete!", New CompleteStatus(1, False))
            Exit Sub
        End If
        hs.Add(fi.Name, fi.FullName, False)
        Dim sCmp As SNMPCommander = SNMPCommander.Instance()

        Dim Player As PlayerObj
        Dim fullAddress As String
        Dim sServerIP As String
        Dim sServerURL As String

        For Each Player In players

            sServerIP = ""
            If Not AutoDetectServerIP(Player.IPAddress, sServerIP) Then
                Me.RaiseTLEvent(TLEventType.ETError, Player, "ERROR: Failed to detect HTTP server IP" & vbCrLf, Nothing)
                fl.Add(Player)
                Continue For
            End If

            sServerURL = "http://" & sServerIP & ":" & UD.serverPort

            If Me.IsCanceled() Then
                Dim CO As New CompleteStatus(1, True)
                Me.RaiseTLEvent(TLEventType.ETOperationComplete, Player, "ERROR: Operation canceled" & vbCrLf, CO)
                Exit Sub
            End If

            ' Started inside the loop after detection succeeds; only the first call creates the
            ' server.
            Me.StartHttpServer(hs, UD.serverPort)

            fullAddress = sServerURL & "/" & fi.Name

            If (UD.IsFirmware) Then
                If Not sCmp.SNMPSet("enterprises.technovare.tnet300.system.firmwareUpgradeAddress.0", Player.IPAddress, "public", fullAddress, SNMPCommander.Type.StringValue) Then
                    Me.RaiseTLEvent(TLEventType.ETError, Player, "ERROR: Failed to set firmwareUpgradeAddress", Nothing)
                    fl.Add(Player)
                    Continue For
                Else
                    Me.RaiseTLEvent(TLEventType.ETMessage, Player, "Started firmware download", Nothing)
                End If

            Else
                If Not sCmp.SNMPSet("enterprises.technovare.tnet300.system.softwareUpgradeAddress.0", Player.IPAddress, "public", fullAddress, SNMPCommander.Type.StringValue) Then
                    Me.RaiseTLEvent(TLEventType.ETError, Player, "ERROR: Failed to set softwareUpgradeAddress", Nothing)
                    fl.Add(Player)
                    Continue For
                Else
                    Me.RaiseTLEvent(TLEventType.ETMessage, Player, "Started software download", Nothing)
                End If
            End If


            ' Success here means the player finished the download or began burning, since
            ' WaitFirmwareBurning counts 1, 240 and 242 to 244 as success.
            If Me.WaitFirmwareBurning(Player) Then
                Bl.Add(Player)
            Else
                If Me.IsCanceled Then
                    System.Threading.Thread.Sleep(2000)
                    Me.RaiseTLEvent(TLEventType.ETOperationComplete, Player, "ERROR: Operation canceled" & vbCrLf, New CompleteStatus(1, True))
                    Exit Sub
                End If

                Me.RaiseTLEvent(TLEventType.ETError, Player, "Firmware download failed, " & fi.Name, Nothing)
                fl.Add(Player)
            End If

            If Me.IsCanceled Then
                Me.RaiseTLEvent(TLEventType.ETOperationComplete, Player, "ERROR: Operation canceled" & vbCrLf, New CompleteStatus(1, True))
                Exit Sub
            End If

        Next


        ' Three failed reads in a row, with no good read between them, fail the player polled.
        Dim nCommTriesLeft As Integer = 3
        ' Each round walks Bl; a player that finishes or fails is removed and Exit For restarts
        ' the walk, because a List changed during For Each throws on the next step.
        Do

            For Each p As PlayerObj In Bl

                ' The pause per poll shrinks as more players wait: one player waits 10000 ms,
                ' three wait 8000 ms each, nine wait 2000 ms each, and from ten players on each
                ' waits 1000 ms.
                If Bl.Count >= 10 Then
                    System.Threading.Thread.Sleep(1000)
                Else
                    System.Threading.Thread.Sleep(10000 - ((Bl.Count - 1) * 1000))

                End If

                If sCmp.SNMPGet("enterprises.technovare.tnet300.media.transferControl.0", p.IPAddress, "public") Then
                    nCommTriesLeft = 3

                    If Not Char.IsDigit(sCmp.SNMPResult) Then
                        'this is just an issue of reading the result
                        'bad read
                        Me.RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Unreadable ...", Nothing)
                    Else

                        Dim nState As Integer
                        nState = Convert.ToInt32(sCmp.SNMPResult)

                        ' Codes 242 to 244 and unknown codes keep the player in Bl with no poll
                        ' limit; only 240, 245 to 251 or three failed reads remove it.
                        Select Case nState
                            Case 240 'done burning. 
                                Me.RaiseTLEvent(TLEventType.ETMessage, p, "Firmware upgrade complete", Nothing)
                                Bl.Remove(p)
                                passed.Add(p)
                                Exit For
                            Case 242 '1st Attempt
                                Me.RaiseTLEvent(TLEventType.ETMessage, p, "Firmware burning (attempt 1)", Nothing)
                            Case 243 '2nd Attempt
                                Me.RaiseTLEvent(TLEventType.ETMessage, p, "Firmware burning (attempt 2)", Nothing)
                            Case 244 '3rd Attempt
                                Me.RaiseTLEvent(TLEventType.ETMessage, p, "Firmware burning (attempt 3)", Nothing)
                            Case 245, 246, 247, 248, 249, 250, 251 'errors
                                Me.RaiseTLEvent(TLEventType.ETMessage, p, "Firmware Error", Nothing)
                                Bl.Remove(p)
                                fl.Add(p)
                                Exit For
                            Case Else
                                Me.RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Unknown error: " & nState, Nothing)

                        End Select

                    End If
                Else

                    nCommTriesLeft -= 1
                    If nCommTriesLeft = 0 Then
                        Me.RaiseTLEvent(TLEventType.ETMessage, p, "Communication Error", Nothing)
                        Bl.Remove(p)
                        fl.Add(p)
                        Exit For
                    End If
                    ' After a failed read the walk pauses 2 more seconds before the next player.
                    System.Threading.Thread.Sleep(2000)
                End If

                If Me.IsCanceled Then
                    Me.RaiseTLEvent(TLEventType.ETOperationComplete, p, "ERROR: Operation canceled" & vbCrLf, New CompleteStatus(1, True))
                    Exit Sub
                End If

            Next
        Loop While Bl.Count

        ' c counts failed players: those that failed detection, the address write or the first
        ' wait, plus those that failed while burning.
        For Each p As PlayerObj In fl
            Me.RaiseTLEvent(TLEventType.ETMessage, p, "ERROR! firmware upgrade failed", Nothing)
            c += 1
        Next

        For Each p As PlayerObj In passed
            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Firmware upgrade successful", Nothing)
        Next

        ' Only players that reported 240 are rebooted; a failed reboot is reported but not counted
        ' in c.
        For Each p As PlayerObj In passed
            If Not sCmp.SNMPSet("enterprises.technovare.tnet300.system.rebootSystem.0", p.IPAddress, "public", "1", SNMPCommander.Type.IntegerValue) Then
                Me.RaiseTLEvent(TLEventType.ETError, p, "ERROR: Failed to set rebootSystem", Nothing)
            Else
                Me.RaiseTLEvent(TLEventType.ETMessage, p, "Rebooted unit", Nothing)
            End If
        Next

        If c Then
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Firmware upgrade complete with errors!", New CompleteStatus(c, False))
        Else
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Firmware upgrade operation completed successfully", New CompleteStatus(0, False))
        End If

    End Sub

    ''' <summary>
    ''' Same polling as WaitTransfer with upgrade codes added: 1, 240 and 242 to 244 end with
    ''' success, 245 to 251 and other unlisted codes end with failure, and 255 and 241 reset the
    ''' six-poll budget. Three failed reads in a row end the wait without a message. The codes 144
    ''' to 146 have no case here and end it as unknown.
    ''' </summary>
    Private Function WaitFirmwareBurning(ByVal p As PlayerObj) As Boolean

        Dim sc As SNMPCommander = SNMPCommander.Instance()
        Dim nCommTriesLeft As Integer
        Dim bDone As Boolean
        Dim success As Boolean
        Dim nNumberofTries As Integer

        bDone = False
        nNumberofTries = 6

        success = False
        nCommTriesLeft = 3

        Do

            Try
                Me.m_wakeUp.WaitOne(5000)
            Catch ex As System.Threading.ThreadInterruptedException

            Catch ex As Exception

            End Try

            If sc.SNMPGet("enterprises.technovare.tnet300.media.transferControl.0", p.IPAddress, "public") Then

                nCommTriesLeft = 3

                If Not Char.IsDigit(sc.SNMPResult) Then
                    'this is just an issue of reading the result
                    'bad read
                    Me.RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Unreadable ...", Nothing)
                Else

                    Dim nState As Integer
                    nState = Convert.ToInt32(sc.SNMPResult)

                    Select Case nState
                        Case 255
                            'TXFER_NULL 
                            nNumberofTries = 6
                        Case 0
                            'TXFER_ACTIVE
                        Case 1
                            '1 TXFER_COMPLETE
                            success = True
                            bDone = True
                        Case 2
                            '2 TXFER_CANCELED
                            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Download canceled", Nothing)
                            bDone = True
                        Case 128
                            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: No server", Nothing)
                            bDone = True
                            '128 TXFER_NOSERVER
                        Case 129
                            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Network error", Nothing)
                            '129 TXFER_NETWORKERROR
                            bDone = True
                        Case 130
                            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: File error", Nothing)
                            bDone = True
                            '130 TXFER_FILEERROR
                        Case 131
                            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Image too large", Nothing)
                            bDone = True
                            '131 TXFER_IMAGE_TOO_LARGE
                        Case 240 'done burning. 
                            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Firmware successful", Nothing)
                            bDone = True
                            success = True
                        Case 241
                            nNumberofTries = 6
                        Case 242 '1st Attempt
                            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Firmware burning (attempt 1)", Nothing)
                            bDone = True
                            success = True
                        Case 243 '2nd Attempt
                            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Firmware burning (attempt 2)", Nothing)
                            bDone = True
                            success = True
                        Case 244 '3rd Attempt
                            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Firmware burning (attempt 3)", Nothing)
                            bDone = True
                            success = True
                        Case 245, 246, 247, 248, 249, 250, 251 'errors
                            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Firmware Error", Nothing)
                            bDone = True
                        Case Else
                            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Unknown error: " & nState, Nothing)
                            bDone = True

                    End Select
                End If
            Else

                nCommTriesLeft -= 1
                If nCommTriesLeft = 0 Then
                    bDone = True
                End If
            End If

            If Me.IsCanceled Then
                Return success
            End If

            nNumberofTries -= 1
        Loop While (Not bDone) And nNumberofTries

        Return success

    End Function


#End Region

#Region "INFORMATION SCREEN"

    ''' <summary>
    ''' For each player, reads MAC address, version and free space, draws them into an 800 by 600
    ''' JPEG saved as info.jpg in the application data folder, has the player fetch it, then tells
    ''' it to show the picture. Every player overwrites the same file, and the fetch is waited for
    ''' before the loop moves on. A failed read or write puts the player in fl; a failed fetch is
    ''' only reported and playMedia is still sent.
    ''' </summary>
    Private Sub RunInformationScreen(ByVal info As InfoScreenData)
        Dim players As List(Of PlayerObj) = info.players
        'List of failures
        Dim fl As New List(Of PlayerObj)

        'List of successes
        Dim passed As New List(Of PlayerObj)

        Dim hs As New CLWebServer.HTTPRedirector("")

        Dim c As Integer = 0

        ' fi is created before the file exists; only its name, info.jpg, and full path are used,
        ' for the redirector entry and the URL.
        Dim infoImageFilePath As String = System.IO.Path.Combine(System.Windows.Forms.Application.UserAppDataPath, "info.jpg")
        Dim fi As New System.IO.FileInfo(infoImageFilePath)
        hs.Add(fi.Name, fi.FullName, False)
        Dim sCmp As SNMPCommander = SNMPCommander.Instance()

        Dim Player As PlayerObj
        Dim fullAddress As String
        Dim sServerURL As String

        For Each Player In players

            Dim sServerIP As String = ""
            If Not AutoDetectServerIP(Player.IPAddress, sServerIP) Then
                Me.RaiseTLEvent(TLEventType.ETError, Player, "ERROR: Failed to detect HTTP server IP" & vbCrLf, Nothing)
                fl.Add(Player)
                Continue For
            End If

            sServerURL = "http://" & sServerIP & ":" & info.serverPort

            If Me.IsCanceled() Then
                Dim CO As New CompleteStatus(1, True)
                Me.RaiseTLEvent(TLEventType.ETOperationComplete, Player, "ERROR: Operation canceled" & vbCrLf, CO)
                Exit Sub
            End If

            Dim sMacAddress As String = "?"
            If Not sCmp.SNMPGet("enterprises.technovare.tnet300.network.macAddress.0", Player.IPAddress, "public") Then
                Me.RaiseTLEvent(TLEventType.ETError, Player, "ERROR: Failed to get macAddress" & vbCrLf, Nothing)
                fl.Add(Player)
                Continue For
            Else
                Dim macObject As Object = sCmp.SNMPResultObject
                If Not IsNothing(macObject) Then
                    Dim osValue As X690.OctetString
                    ' The type is tested by its full name as text; only an X690.OctetString value
                    ' becomes hyphen-separated hex, anything else shows '?', and a Nothing result
                    ' leaves '?' without a message.
                    If macObject.GetType.ToString = "X690.OctetString" Then
                        osValue = CType(macObject, X690.OctetString)
                        sMacAddress = HexEncoding.HexToStringWithDelimeter(osValue.octVal, "-")

                    Else
                        sMacAddress = "?"
                    End If
                    Me.RaiseTLEvent(TLEventType.ETMessage, Player, "MAC Address = " & sMacAddress, Nothing)
                End If
            End If

            Dim sTnetVersion As String = "?"
            If Not sCmp.SNMPGet("enterprises.technovare.tnet300.system.tnetVersion.0", Player.IPAddress, "public") Then
                Me.RaiseTLEvent(TLEventType.ETError, Player, "ERROR: Failed to get macAddress" & vbCrLf, Nothing)
                fl.Add(Player)
                Continue For
            Else
                ' The version is shown in hexadecimal: a value of 258 shows as 102.
                Dim nTNetVersion As Integer = CInt(sCmp.SNMPResult)
                'version.. 
                sTnetVersion = nTNetVersion.ToString("X")
                Me.RaiseTLEvent(TLEventType.ETMessage, Player, "Version = " & sTnetVersion, Nothing)
            End If


            Dim sFreeSpace As String = "?"

            If Not sCmp.SNMPGet("enterprises.technovare.tnet300.media.freeSpace.0", Player.IPAddress, "public") Then
                Me.RaiseTLEvent(TLEventType.ETError, Player, "ERROR: Failed to get freeSpace" & vbCrLf, Nothing)
                fl.Add(Player)
                Continue For
            Else

                sFreeSpace = sCmp.SNMPResult
                ' The free-space value is multiplied by 1000 before formatting, here and in the
                ' image text; Convert.ToInt64 throws on text that is not numeric.
                Me.RaiseTLEvent(TLEventType.ETMessage, Player, "  Free Space: " & Utilities.FormatBigNumber(1000L * Convert.ToInt64(sFreeSpace)), Nothing)

            End If

            Dim imageText As String

            imageText = "  IP: " & Player.IPAddress & vbCrLf
            imageText &= "  MAC: " & sMacAddress & vbCrLf
            imageText &= "  Version: " & sTnetVersion & vbCrLf
            imageText &= "  Free Space: " & Utilities.FormatBigNumber(1000L * Convert.ToInt64(sFreeSpace))

            'create image here..
            Dim imb As Bitmap = CreateBitmapImage(imageText)
            ' The bitmap is disposed right after saving, and the file on disk is what the server
            ' hands out.
            imb.Save(infoImageFilePath, System.Drawing.Imaging.ImageFormat.Jpeg)
            imb.Dispose()


            Me.StartHttpServer(hs, info.serverPort)

            fullAddress = sServerURL & "/" & fi.Name

            If Not sCmp.SNMPSet("enterprises.technovare.tnet300.media.storeImageFile.0", Player.IPAddress, "public", fullAddress, SNMPCommander.Type.StringValue) Then
                Me.RaiseTLEvent(TLEventType.ETError, Player, "ERROR: Failed to set storeImageFile" & vbCrLf, Nothing)
                fl.Add(Player)
                Continue For
            End If

            If Me.WaitTransfer(Player) Then
                Me.RaiseTLEvent(TLEventType.ETMessage, Player, "Download complete for " & fi.Name, Nothing)
            Else
                Me.RaiseTLEvent(TLEventType.ETError, Player, "Download failed for " & fi.Name, Nothing)

            End If


            If Me.IsCanceled Then
                System.Threading.Thread.Sleep(2000)
                Me.RaiseTLEvent(TLEventType.ETOperationComplete, Player, "ERROR: Operation canceled" & vbCrLf, New CompleteStatus(1, True))
                Exit Sub
            End If


            Dim sTmpURL As String = ""
            ' The picture is played by bare name from the player's own storage, with loop=0 in the
            ' URL.
            sTmpURL = "ide::picture://" & fi.Name & "?loop=0"
            If Not sCmp.SNMPSet("enterprises.technovare.tnet300.player.playMedia.0", Player.IPAddress, "public", sTmpURL, SNMPCommander.Type.StringValue) Then
                Me.RaiseTLEvent(TLEventType.ETError, Player, "ERROR: Failed to set playMedia" & vbCrLf, Nothing)
                fl.Add(Player)
                Continue For
            End If
            passed.Add(Player)
        Next

        For Each p As PlayerObj In fl
            Me.RaiseTLEvent(TLEventType.ETMessage, p, "ERROR! info screen failed", Nothing)
            c += 1
        Next

        For Each p As PlayerObj In passed
            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Info screen now playing", Nothing)
        Next

        ' Setting c to fl.Count gives the same number the loop above counted, since each failing
        ' player is added to fl once.
        c = fl.Count
        If c Then
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Info screen complete with errors!", New CompleteStatus(c, False))
        Else
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Info screen completed successfully", New CompleteStatus(0, False))
        End If


    End Sub

    ''' <summary>
    ''' A 1 by 1 bitmap provides a Graphics for measuring; the result is an 800 by 600 bitmap made
    ''' from it, cleared to black, with the text drawn in white bold 20-pixel type from the top-left
    ''' corner. Text beyond 800 by 600 is cut off. The caller owns the returned bitmap and must
    ''' dispose it.
    ''' </summary>
    Private Function CreateBitmapImage(ByVal sImageText As String) As System.Drawing.Bitmap

        'measure the text , look at the length and width of the text when drawn with the given text

        Dim w As Integer
        Dim h As Integer
        Dim b As Bitmap = New Bitmap(1, 1)

        w = 0
        h = 0

        Dim objFont As Font
        objFont = New Font("Arial", _
                         20, _
                         FontStyle.Bold, _
                         GraphicsUnit.Pixel)

        Dim objGraphics As Graphics = Graphics.FromImage(b)
        w = CInt(objGraphics.MeasureString(sImageText, objFont).Width)
        h = CInt(objGraphics.MeasureString(sImageText, objFont).Height)
        objGraphics.Dispose()
        ' now make the image be the right size, and release the 1×1 one
        Dim b1 As Bitmap = b
        ' New Bitmap(b, 800, 600) makes a scaled copy, so the 1 by 1 original can be disposed
        ' right after.
        b = New Bitmap(b, 800, 600)
        b1.Dispose()

        objGraphics = Graphics.FromImage(b)
        objGraphics.Clear(System.Drawing.Color.Black)
        objGraphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
        objGraphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias

        objGraphics.DrawString(sImageText, objFont, System.Drawing.Brushes.White, 0, 0)
        objGraphics.Flush()
        objGraphics.Dispose()
        objFont.Dispose()
        Return b


    End Function

    ''' <summary>
    ''' Takes the player list itself rather than a data class, so DELETE_INFO_SCREEN must be queued
    ''' with a List(Of PlayerObj). For each player, fileTypeIndex 2 is set and info.jpg deleted; no
    ''' listing poll confirms the deletion, and a player counts as passed once the delete write is
    ''' accepted.
    ''' </summary>
    Private Sub RunDeleteInformationScreen(ByVal players As List(Of PlayerObj))
        'List of failures
        Dim fl As New List(Of PlayerObj)

        'List of successes
        Dim passed As New List(Of PlayerObj)

        Dim hs As New CLWebServer.HTTPRedirector("")

        Dim c As Integer = 0

        Dim infoImageFilePath As String = System.IO.Path.Combine(System.Windows.Forms.Application.UserAppDataPath, "info.jpg")
        Dim fi As New System.IO.FileInfo(infoImageFilePath)
        hs.Add(fi.Name, fi.FullName, False)
        Dim sCmp As SNMPCommander = SNMPCommander.Instance()

        Dim Player As PlayerObj

        For Each Player In players

            ' The delete is attempted only when the fileTypeIndex write succeeded; each failure
            ' puts the player in fl once.
            If sCmp.SNMPSet("enterprises.technovare.tnet300.media.fileTypeIndex.0", Player.IPAddress, "public", "2", SNMPCommander.Type.IntegerValue) Then

                If sCmp.SNMPSet("enterprises.technovare.tnet300.media.deleteMediaFile.0", Player.IPAddress, "public", "info.jpg", SNMPCommander.Type.StringValue) Then
                    passed.Add(Player)
                    If Me.IsCanceled Then
                        Dim CO As New CompleteStatus(1, True)
                        Me.RaiseTLEvent(TLEventType.ETOperationComplete, Player, "ERROR: Operation canceled" & vbCrLf, CO)
                        Exit Sub
                    End If
                Else
                    Me.RaiseTLEvent(TLEventType.ETError, Player, "ERROR: deleteMediaFile command failed" & vbCrLf, Nothing)
                    fl.Add(Player)
                    Continue For
                End If
            Else
                Me.RaiseTLEvent(TLEventType.ETError, Player, "ERROR: fileTypeIndex command failed" & vbCrLf, Nothing)
                fl.Add(Player)
                Continue For
            End If

        Next

        For Each p As PlayerObj In fl
            Me.RaiseTLEvent(TLEventType.ETMessage, p, "ERROR! failed to delete info screen image", Nothing)
            c += 1
        Next

        For Each p As PlayerObj In passed
            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Info screen deleted", Nothing)
        Next

        c = fl.Count
        If c Then
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Removal of info screens complete with errors!", New CompleteStatus(c, False))
        Else
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Removal of info screens completed successfully", New CompleteStatus(0, False))
        End If

    End Sub

#End Region

#Region "6 Button Configuration"
    ''' <summary>
    ''' Handles one player. Removal sets fileTypeIndex 4, deletes xappcfg.txt, waits 3 seconds and
    ''' reboots; installation serves configData as xappcfg.txt, has the player fetch it through
    ''' storeBrowserFile, waits 2 seconds and reboots. A failure before the reboot ends with an
    ''' error completion; a failed reboot counts one error.
    ''' </summary>
    Private Sub RunSet6ButtonConfigFile(ByVal cfg As Set6ButtonCfg)
        Dim sFullAddress As String
        Dim sConfigName As String = "xappcfg.txt"
        Dim rvalue As Integer = 0
        Dim player As PlayerObj = cfg.player
        Dim serverRedirector As New CLWebServer.HTTPRedirector("")
        Dim sc As SNMPCommander = SNMPCommander.Instance()
        Dim sServerIP As String
        Dim sAddressBase As String
        If cfg.removeConfiguration Then
            Me.RaiseTLEvent(TLEventType.ETMessage, player, "Disabling 6-button interface for player " & player.PlayerName & "(" & player.IPAddress & ")", Nothing)
            If Not sc.SNMPSet("enterprises.technovare.tnet300.media.fileTypeIndex.0", player.IPAddress, "public", "4", SNMPCommander.Type.IntegerValue) Then
                Me.RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to set fileTypeIndex", Nothing)
                rvalue = 1
                Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Disable 6 button interface failed!", New CompleteStatus(rvalue, False))
                Exit Sub
            End If

            If Not sc.SNMPSet("enterprises.technovare.tnet300.media.deleteMediaFile.0", player.IPAddress, "public", "xappcfg.txt", SNMPCommander.Type.StringValue) Then
                Me.RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to set deleteBrowserFile" & vbCrLf, Nothing)
                rvalue = 1
                Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Disable 6 button interface failed!", New CompleteStatus(rvalue, False))
                Exit Sub
            End If
            Me.RaiseTLEvent(TLEventType.ETMessage, player, "Rebooting player " & player.PlayerName & "(" & player.IPAddress & ")", Nothing)
            System.Threading.Thread.Sleep(3000)
            If Not sc.SNMPSet("enterprises.technovare.tnet300.system.rebootSystem.0", player.IPAddress, "public", 1, SNMPCommander.Type.IntegerValue) Then
                rvalue += 1
                Me.RaiseTLEvent(TLEventType.ETError, player, "Failed to reboot player " & player.PlayerName & "(" & player.IPAddress & ")", Nothing)
            End If
            If rvalue Then
                Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Disable 6 button interface failed!", New CompleteStatus(rvalue, False))
            Else
                Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Disable 6 button interface completed successfully", New CompleteStatus(0, False))
            End If
            Exit Sub
        End If


        ' Passed with True, as RunDownLoads passes its generated playlists, with configData as the
        ' content served under xappcfg.txt.
        serverRedirector.Add(sConfigName, cfg.configData, True)

        sServerIP = ""
        If Not AutoDetectServerIP(player.IPAddress, sServerIP) Then
            Me.RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to detect HTTP server IP" & vbCrLf, Nothing)
            rvalue = 1
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set 6 button configuration failed!", New CompleteStatus(rvalue, False))
            Exit Sub
        End If

        sAddressBase = "http://" & sServerIP & ":" & cfg.serverPort

        If Me.IsCanceled() Then
            Dim CO As New CompleteStatus(1, True)
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled" & vbCrLf, CO)
            Exit Sub
        End If

        Me.StartHttpServer(serverRedirector, cfg.serverPort)

        sFullAddress = sAddressBase & "/" & sConfigName

        If Not sc.SNMPSet("enterprises.technovare.tnet300.media.storeBrowserFile.0", player.IPAddress, "public", sFullAddress, SNMPCommander.Type.StringValue) Then
            Me.RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to set storeBrowserFile" & vbCrLf, Nothing)
            rvalue = 1
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set 6 button configuration failed!", New CompleteStatus(rvalue, False))
            Exit Sub
        End If

        ' WaitTransfer accepts both 1 and 144 as success.
        If Me.WaitTransfer(player) Then
            Me.RaiseTLEvent(TLEventType.ETMessage, player, "Download complete for 6 button configuration file", Nothing)
        Else
            Me.RaiseTLEvent(TLEventType.ETError, player, "Download failed for 6 button configuration file", Nothing)
            rvalue += 1
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set 6 button configuration failed!", New CompleteStatus(rvalue, False))
            Exit Sub
        End If

        If Me.IsCanceled Then
            System.Threading.Thread.Sleep(2000)
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled" & vbCrLf, New CompleteStatus(1, True))
            Exit Sub
        End If

        Me.RaiseTLEvent(TLEventType.ETMessage, player, "Rebooting player " & player.PlayerName & "(" & player.IPAddress & ")", Nothing)
        System.Threading.Thread.Sleep(2000)
        If Not sc.SNMPSet("enterprises.technovare.tnet300.system.rebootSystem.0", player.IPAddress, "public", 1, SNMPCommander.Type.IntegerValue) Then
            rvalue += 1
            Me.RaiseTLEvent(TLEventType.ETError, player, "Failed to reboot player " & player.PlayerName & "(" & player.IPAddress & ")", Nothing)
        End If
        If rvalue Then
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set 6 button configuration failed!", New CompleteStatus(rvalue, False))
        Else
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set 6 button configuration completed successfully", New CompleteStatus(0, False))
        End If


    End Sub
#End Region

#Region "load/erase XAPP"

    ''' <summary>
    ''' Serves the XAPP file, sends a system command through system variable 80, waits with
    ''' WaitTransferXAPP, pauses 8 seconds and reboots. Any failure before the reboot ends with an
    ''' error completion.
    ''' </summary>
    Private Sub RunLoadXAPP(ByVal cfg As loadXAPP)
        Dim sURL As String
        Dim sSNMPText As String
        Dim rvalue As Integer = 0
        Dim player As PlayerObj = cfg.player
        Dim serverRedirector As New CLWebServer.HTTPRedirector("")
        Dim xappFileName As String = System.IO.Path.GetFileName(cfg.XappFile)

        serverRedirector.Add(xappFileName, cfg.XappFile, False)

        Dim sc As SNMPCommander = SNMPCommander.Instance()
        Dim sServerIP As String
        Dim sAddressBase As String

        sServerIP = ""
        If Not AutoDetectServerIP(player.IPAddress, sServerIP) Then
            Me.RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to detect HTTP server IP" & vbCrLf, Nothing)
            rvalue = 1
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load XAPP failed!", New CompleteStatus(rvalue, False))
            Exit Sub
        End If

        sAddressBase = "http://" & sServerIP & ":" & cfg.serverPort

        If Me.IsCanceled() Then
            Dim CO As New CompleteStatus(1, True)
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled" & vbCrLf, CO)
            Exit Sub
        End If

        Me.StartHttpServer(serverRedirector, cfg.serverPort)

        sURL = sAddressBase & "/" & xappFileName
        sSNMPText = cfg.xapp_passcode & ";downloadxapp;" & sURL

        If Not sc.SNMPSet("enterprises.technovare.tnet300.system.80.0", player.IPAddress, "public", sSNMPText, SNMPCommander.Type.StringValue) Then
            Me.RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to set system command" & vbCrLf, Nothing)
            rvalue = 1
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load XAPP failed!", New CompleteStatus(rvalue, False))
            Exit Sub
        End If

        Dim sStatus As String = ""
        If Me.WaitTransferXAPP(player, sStatus) Then
            Me.RaiseTLEvent(TLEventType.ETMessage, player, "Download complete for XAPP", Nothing)
        Else
            Me.RaiseTLEvent(TLEventType.ETError, player, "Download failed for Load XAPP", Nothing)
            rvalue += 1
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load XAPP failed!", New CompleteStatus(rvalue, False))
            Exit Sub
        End If

        If Me.IsCanceled Then
            System.Threading.Thread.Sleep(2000)
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, player, "ERROR: Operation canceled" & vbCrLf, New CompleteStatus(1, True))
            Exit Sub
        End If

        Me.RaiseTLEvent(TLEventType.ETMessage, player, "Rebooting player " & player.PlayerName & "(" & player.IPAddress & ")", Nothing)
        ' 0 To 7 runs eight one-second sleeps, and no cancel is checked during them.
        For nCnt As Integer = 0 To 7
            System.Threading.Thread.Sleep(1000)
        Next
        If Not sc.SNMPSet("enterprises.technovare.tnet300.system.rebootSystem.0", player.IPAddress, "public", 1, SNMPCommander.Type.IntegerValue) Then
            rvalue += 1
            Me.RaiseTLEvent(TLEventType.ETError, player, "Failed to reboot player " & player.PlayerName & "(" & player.IPAddress & ")", Nothing)
        End If
        If rvalue Then
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load XAPP failed!", New CompleteStatus(rvalue, False))
        Else
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Load XAPP completed successfully", New CompleteStatus(0, False))
        End If

    End Sub

    ''' <summary>
    ''' Sends passcode;erasexapp through the same system variable, then pauses 8 seconds and
    ''' reboots; no transfer is waited for and no cancel is checked.
    ''' </summary>
    Private Sub RunEraseXAPP(ByVal cfg As eraseXAPP)
        Dim sSNMPText As String
        Dim rvalue As Integer = 0
        Dim player As PlayerObj = cfg.player
        Dim sc As SNMPCommander = SNMPCommander.Instance()
        sSNMPText = cfg.xapp_passcode & ";erasexapp"

        If Not sc.SNMPSet("enterprises.technovare.tnet300.system.80.0", player.IPAddress, "public", sSNMPText, SNMPCommander.Type.StringValue) Then
            Me.RaiseTLEvent(TLEventType.ETError, player, "ERROR: Failed to set system command" & vbCrLf, Nothing)
            rvalue = 1
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Erase XAPP failed!", New CompleteStatus(rvalue, False))
            Exit Sub
        End If

        Me.RaiseTLEvent(TLEventType.ETMessage, player, "Rebooting player " & player.PlayerName & "(" & player.IPAddress & ")", Nothing)
        For nCnt As Integer = 0 To 7
            System.Threading.Thread.Sleep(1000)
        Next
        If Not sc.SNMPSet("enterprises.technovare.tnet300.system.rebootSystem.0", player.IPAddress, "public", 1, SNMPCommander.Type.IntegerValue) Then
            rvalue += 1
            Me.RaiseTLEvent(TLEventType.ETError, player, "Failed to reboot player " & player.PlayerName & "(" & player.IPAddress & ")", Nothing)
        End If
        If rvalue Then
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Erase XAPP failed!", New CompleteStatus(rvalue, False))
        Else
            Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Erase XAPP completed successfully", New CompleteStatus(0, False))
        End If

    End Sub
    ''' <summary>
    ''' Same polling as WaitTransfer, except that code 1 neither ends the wait nor counts as
    ''' success; only 144 does. A player reporting 1 keeps being polled until 144 arrives or the
    ''' six-poll budget runs out. errmsg is not written; three failed reads raise a message instead.
    ''' </summary>
    Private Function WaitTransferXAPP(ByVal p As PlayerObj, ByRef errmsg As String) As Boolean

        Dim sc As SNMPCommander = SNMPCommander.Instance()
        Dim nCommTriesLeft As Integer
        Dim bDone As Boolean
        Dim success As Boolean
        Dim nNumberofTries As Integer

        bDone = False
        nNumberofTries = 6

        success = False
        nCommTriesLeft = 3

        Do

            Try
                Me.m_wakeUp.WaitOne(5000)
            Catch ex As System.Threading.ThreadInterruptedException

            Catch ex As Exception

            End Try

            If sc.SNMPGet("enterprises.technovare.tnet300.media.transferControl.0", p.IPAddress, "public") Then

                nCommTriesLeft = 3

                If Not Char.IsDigit(sc.SNMPResult) Then
                    'this is just an issue of reading the result
                    'bad read
                    Me.RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Unreadable ...", Nothing)
                Else

                    Dim nState As Integer
                    nState = Convert.ToInt32(sc.SNMPResult)

                    Select Case nState
                        Case 255
                            'TXFER_NULL 
                            nNumberofTries = 6
                        Case 0
                            'TXFER_ACTIVE
                        Case 1
                            '1 TXFER_COMPLETE
                        Case 2
                            '2 TXFER_CANCELED
                            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Download canceled", Nothing)
                            bDone = True
                        Case 128
                            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: No server", Nothing)
                            bDone = True
                            '128 TXFER_NOSERVER
                        Case 129
                            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Network error", Nothing)
                            '129 TXFER_NETWORKERROR
                            bDone = True
                        Case 130
                            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: File error", Nothing)
                            bDone = True
                            '130 TXFER_FILEERROR
                        Case 131
                            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Image too large", Nothing)
                            bDone = True
                            '131 TXFER_IMAGE_TOO_LARGE
                        Case 144
                            'TXFER_BROWSER_COMPLETE= 144
                            success = True
                            bDone = True
                        Case 145
                            'TXFER_PTR_ACTIVE = 145
                            nNumberofTries = 6
                        Case 146
                            'TXFER_BROWSER_ERROR = 146  
                            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Error loading external application", Nothing)
                            bDone = True
                        Case Else
                            Me.RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: Unknown error: " & nState, Nothing)
                            bDone = True

                    End Select
                End If

            Else
                nCommTriesLeft -= 1
                If nCommTriesLeft = 0 Then 'one comm error after transfer is done we don't want to spin 
                    Me.RaiseTLEvent(TLEventType.ETMessage, p, "Download Status: SNMP Communication error", Nothing)
                    bDone = True
                End If
            End If
            If Me.IsCanceled() Then
                Return success
            End If
            nNumberofTries -= 1
        Loop While (Not bDone) And nNumberofTries
        Return success

    End Function

#End Region

    ''' <summary>
    ''' Removes one pair of surrounding double quotes; text without a quote at both ends comes back
    ''' unchanged. Example: "A1" with quotes gives A1, while text with only a leading quote stays as
    ''' it is.
    ''' </summary>
    Private Function SNMPDeQuote(ByVal snmpResult As String) As String

        '"12345" -> 12345

        If snmpResult.StartsWith("""") And snmpResult.EndsWith("""") Then
            Return snmpResult.Substring(1, snmpResult.Length - 2)
        End If

        Return snmpResult

    End Function

    ''' <summary>
    ''' Builds the older single-list form: a CONTROL section naming pl.txt, one VIDEO entry per file
    ''' and a final LOOP,0 entry, with CRLF line ends.
    ''' </summary>
    Private Function MakeDualLayerLegacyPlayList(ByVal FL As SmartFileList) As String

        Dim sTmp As String = ""
        Dim sfi As SmartFileItem
        Dim index As Integer

        sTmp = "[CONTROL]" & vbCrLf
        sTmp &= ("NAME = pl.txt") & vbCrLf
        sTmp &= ("[LIST]") & vbCrLf

        index = 1
        For Each sfi In FL.List
            sTmp &= "ENTRY" & CStr(index) & " = VIDEO, " & sfi.Name & vbCrLf
            index += 1
        Next

        sTmp &= "ENTRY" & CStr(index) & " = LOOP,0" & vbCrLf

        Return sTmp

    End Function

    ''' <summary>
    ''' Builds the video-layer playlist: a CONTROL section with version 2.0 and LayerType=Video,
    ''' then one VIDEO entry per file, all with the same window. Example: clip.mpg with the default
    ''' window gives ENTRY1 = VIDEO, clip.mpg, xleft=0, yupper=0, xsize=100, ysize=100, then ENTRY2
    ''' = LOOP,0 unless bDoNotLoop. The window values are Bytes, so each must fit 0 to 255.
    ''' </summary>
    Private Function MakeDualLayerMediaPlayList(ByVal FL As SmartFileList, ByVal leftX As Byte, ByVal topY As Byte, ByVal width As Byte, ByVal height As Byte, ByVal bDoNotLoop As Boolean) As String

        Dim sTmp As String = ""
        Dim sfi As SmartFileItem
        Dim index As Integer

        sTmp = "[CONTROL]" & vbCrLf
        sTmp &= "PlaylistVersion=2.0" & vbCrLf
        sTmp &= "LayerType=Video" & vbCrLf
        sTmp &= ("[LIST]") & vbCrLf

        index = 1
        For Each sfi In FL.List
            sTmp &= "ENTRY" & CStr(index) & " = VIDEO, " & sfi.Name
            sTmp &= ", xleft=" & leftX
            sTmp &= ", yupper=" & topY
            sTmp &= ", xsize=" & width
            sTmp &= ", ysize=" & height & vbCrLf
            index += 1
        Next

        If bDoNotLoop = False Then
            sTmp &= "ENTRY" & CStr(index) & " = LOOP,0" & vbCrLf
        End If

        Return sTmp

    End Function

    ''' <summary>
    ''' Builds the browser-layer playlist with a single BROWSER entry followed by its position
    ''' fields, and an ENTRY2 = LOOP,0 line unless bDoNotLoop.
    ''' </summary>
    Private Function MakeDualLayerBrowserPlayList(ByVal url As String, ByVal bDoNotLoop As Boolean, ByVal bEnableRefreshTime As Boolean, ByVal RefreshTime As Integer) As String

        Dim sTmp As String = ""

        sTmp = "[CONTROL]" & vbCrLf
        sTmp &= "PlaylistVersion=2.0" & vbCrLf
        sTmp &= "LayerType=Browser" & vbCrLf
        sTmp &= ("[LIST]") & vbCrLf
        sTmp &= "ENTRY1 = BROWSER, " & url

        ' A duration is written only when refresh is enabled, and never below 60: a refresh time
        ' of 30 gives duration=60, and 120 gives duration=120.
        If (bEnableRefreshTime = False) Then
            sTmp &= ",xleft=0, yupper=0" & vbCrLf
        Else
            If (RefreshTime < 60) Then
                sTmp &= ",xleft=0, yupper=0, duration=60" & vbCrLf
            Else
                sTmp &= ",xleft=0, yupper=0, duration=" & RefreshTime & vbCrLf
            End If
        End If

        If bDoNotLoop = False Then
            sTmp &= "ENTRY2 = LOOP,0" & vbCrLf
        End If
        Return sTmp

    End Function

    ''' <summary>
    ''' Reads free space, then lists files like GetFilesOnPlayer, but fails when a name lacks a
    ''' size. On success it raises ETFilesOnPlayer with a clone of the list and the raw free-space
    ''' value. An empty first listing is retried once after a pause of up to 5 seconds, and an empty
    ''' second listing is reported as empty. A cancel during that pause returns False without an
    ''' error event.
    ''' </summary>
    Private Function GetExistingFilesTLEvent(ByVal p As PlayerObj) As Boolean

        Dim sc As SNMPCommander
        Dim success As Boolean = True
        Dim availableSpace As Long
        Dim it1 As String
        Dim itemCntr As Integer
        Dim existingFl As New List(Of String)
        Dim existingFileSizes As New List(Of Long)
        Dim doneflag As Boolean = False
        Dim nRetriesForZeroFiles As Integer = 0
        sc = SNMPCommander.Instance()
        Me.RaiseTLEvent(TLEventType.ETMessage, p, "Get existing files on player " & p.PlayerName & " (" & p.IPAddress & ") ...", Nothing)

        If Not sc.SNMPGet("enterprises.technovare.tnet300.media.freeSpace.0", p.IPAddress, "public") Then
            Me.RaiseTLEvent(TLEventType.ETError, p, "Failed to get player free space, " & sc.SNMPResult, Nothing)
            Return False
        End If

        ' A reply containing unimplemented is a readable reply, not a failed get, so it is caught
        ' here before CLng would throw on it.
        If sc.SNMPResult.Contains("unimplemented") Then
            Me.RaiseTLEvent(TLEventType.ETError, p, "Failed to get player free space, " & sc.SNMPResult, Nothing)
            Return False
        End If

        ' CLng throws on any other reply that is not numeric.
        availableSpace = CLng(sc.SNMPResult)
        Dim sfl As New SmartFileList

        Do

            If Not sc.SNMPSet("enterprises.technovare.tnet300.media.fileTypeIndex.0", p.IPAddress, "public", "0", SNMPCommander.Type.IntegerValue) Then

                Me.RaiseTLEvent(TLEventType.ETError, p, "Failed to set fileTypeIndex", Nothing)
                success = False
            Else
                'SnmpWalk once it is set.
                If sc.SNMPWalk("enterprises.technovare.tnet300.media.fileListingTable.dirListingEntry", p.IPAddress, "public") Then
                    For Each it1 In sc.SNMPWalkResults
                        'file size and file name.  
                        'each will need to be done individually as the SNMPWalkResults are in seperate list entries. 
                        If it1.Contains("fileName") Then
                            Dim saTmp7 As String() = it1.Split(New Char() {":"})
                            Dim sep4() As Char = {Chr(34), Chr(32)}
                            If saTmp7.Length > 1 Then
                                it1 = saTmp7(1).Trim(sep4)
                                existingFl.Add(it1)
                            End If
                        End If
                        If it1.Contains("fileSize") Then
                            Dim saTmp7 As String() = it1.Split(New Char() {":"})
                            Dim sep4() As Char = {Chr(32)}
                            If saTmp7.Length > 1 Then
                                it1 = saTmp7(1).Trim(sep4)
                                existingFileSizes.Add(Convert.ToInt64(it1))
                            End If
                        End If

                    Next

                    'now to associate the filesize with the items in fl
                    itemCntr = 0
                    For Each it1 In existingFl
                        ' A name without a size at its position marks the listing failed, though
                        ' names that do have sizes are still added to sfl.
                        If existingFileSizes.Count > itemCntr Then
                            sfl.Add(it1, existingFileSizes(itemCntr))
                        Else
                            success = False
                        End If
                        itemCntr += 1
                    Next

                Else
                    success = False
                End If
            End If

            If Not success Then
                Me.RaiseTLEvent(TLEventType.ETError, p, "Failed to get existing file list from player", Nothing)
                doneflag = True

            ElseIf (nRetriesForZeroFiles = 0) And (sfl.Count = 0) Then
                ' The retry happens only once, because nRetriesForZeroFiles becomes 1; sfl is
                ' still empty, so the next pass starts clean.
                Me.RaiseTLEvent(TLEventType.ETMessage, p, "Detected no files on player, checking again", Nothing)

                'give device a moment to get oriented.  Can take a couple for the file server 
                If Not Me.DoAutoModePause(4) Then
                    success = False
                    Exit Do
                End If

                nRetriesForZeroFiles += 1
            Else

                Dim pfes As New FilesOnPlayerData
                pfes.FilesOnPlayer = sfl.Clone
                pfes.FreeSpace = availableSpace

                Me.RaiseTLEvent(TLEventType.ETFilesOnPlayer, p, "Got files on player", pfes)

                doneflag = True

            End If

        Loop While doneflag = False

        Return success

    End Function

End Class
