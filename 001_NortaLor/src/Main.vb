Imports CodeProject.Dialog

''' <summary>
''' The main window: the players in a tree on the left, the selected player and the HTTP server
''' settings on the right. It builds the players' DataSet from the ipData setting and hands it to
''' PlayerDataObj.
''' </summary>
Public Class Main
    ''' <summary>
    ''' The players' DataSet: one table, tbl_player, with four string columns. Main_Load fills it
    ''' from the ipData setting and hands it to PlayerDataObj, and SavePlayers writes it back to
    ''' ipData after each add, rename, delete, IP search and close.
    ''' </summary>
    Private ds As DataSet
    ''' <summary>
    ''' The player list last handed to the idle loop. PopulateTreeView compares it with the new list
    ''' to find the players that were removed, and then replaces it.
    ''' </summary>
    Private idlePlayers As New List(Of PlayerObj)
    ''' <summary>
    ''' The latest idle status for each IP address, written only on the UI thread by
    ''' IdleLoopStatusEvent. A player with no entry gets no status suffix in the tree and "?" in the
    ''' monitor.
    ''' </summary>
    Private lastIdle As New Dictionary(Of String, TNETLoader.IdleStatus)
    ''' <summary>
    ''' The status window that LoaderTLEvent writes into. It is replaced when it has been closed,
    ''' disposed or hidden.
    ''' </summary>
    Private statusDlg As DialogStatus
    ''' <summary>
    ''' Set only while the player status window is open, modally, in
    ''' PlayerStatusToolStripMenuItem_Click, and Nothing otherwise.
    ''' </summary>
    Private extStatusDlg As DialogExtendedStatus
    ''' <summary>
    ''' The IP address the open player status window is for. Idle statuses for any other player are
    ''' not forwarded to it.
    ''' </summary>
    Private extStatusIP As String
    ''' <summary>
    ''' Set only by RunUpgrade. LoaderTLEvent closes it and clears it when the operation completes.
    ''' </summary>
    Private progressDlg As DialogProgress

    ''' <summary>
    ''' Settings are restored first, then the player data and the tree, and the registration
    ''' reminder is set up last.
    ''' </summary>
    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Mono saves a setting that was never set as empty, so each is set to its own value.
        For Each sp As System.Configuration.SettingsProperty In My.Settings.Properties
            ' Assigning each setting its own value marks it as set, so Save writes it out.
            My.Settings(sp.Name) = My.Settings(sp.Name)
        Next
        Me.Size = My.Settings.MySize
        Me.Location = My.Settings.MyLoc
        ' A minimized state is never restored, so the window never opens minimized.
        If My.Settings.MyState <> FormWindowState.Minimized Then Me.WindowState = My.Settings.MyState
        PanelLeft.Size = My.Settings.LeftPanelSize
        PanelMain.Size = My.Settings.MainPanelSize

        ' The table and its columns are built before any saved XML is read, so ds has this shape
        ' even when ipData is empty.
        ds = New DataSet()
        Dim t As DataTable = ds.Tables.Add("tbl_player")
        For Each col As String In New String() {"IP Address", "Player Name", "Play List", "Last Play List"}
            t.Columns.Add(col, GetType(String))
        Next
        ' ConvertDataSetToXML leaves the UTF-16 byte order mark in front, which Mono's reader refuses.
        If My.Settings.ipData <> "" Then Utilities.WriteXMLToDataSet(My.Settings.ipData.TrimStart(ChrW(&HFEFF)), ds)
        ' Add, rename and delete later go through PlayerDataObj, while SavePlayers serialises ds,
        ' so the two are meant to work on this same DataSet.
        PlayerDataObj.Instance.SetData(ds)

        cbAutoDetect.Checked = My.Settings.AutoDetect
        tbServerIP.Text = My.Settings.HTTPServerIP
        tbServerPort.Text = My.Settings.httpServerPort
        MaintenanceToolStripMenuItem.Visible = My.Settings.MaintenanceMode
        ' Besides filling the tree, this starts the idle loop on the players just loaded.
        PopulateTreeView()

        If Not IsRegistered() Then
            ' The evaluation starts on the first day the program runs unregistered, kept once.
            If My.Settings.esd = 0 Then
                ' Today carries no time of day, so ShowRegister counts whole days from midnight of
                ' the first run.
                My.Settings.esd = Today.Ticks
                My.Settings.Save()
            End If
            ' The first reminder comes from the timer's first tick, once the window is up.
            RegisterTimer.Start()
        End If
    End Sub

    ''' <summary>
    ''' Registered when OptionCode holds one of the two codes DialogRegister stores.
    ''' </summary>
    Private Function IsRegistered() As Boolean
        Return My.Settings.OptionCode = "43AS2" OrElse My.Settings.OptionCode = "65CE1"
    End Function

    ''' <summary>
    ''' Opens DialogRegister with the days of the evaluation left, counted from the first day kept
    ''' in esd; none left means it has expired.
    ''' </summary>
    Private Sub ShowRegister()
        ' The days since the first run are subtracted from EXPIRE_DAYS: ten days after esd was
        ' kept, daysLeft is EXPIRE_DAYS - 10. Once EXPIRE_DAYS days have passed it is zero or
        ' negative.
        Dim daysLeft As Integer = EXPIRE_DAYS - (Today - New Date(My.Settings.esd)).Days
        Dim dialog As New DialogRegister
        ' The first argument marks the evaluation as expired. daysLeft is passed even when it is
        ' negative.
        dialog.SetLimitedMessage(daysLeft <= 0, daysLeft)
        dialog.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Reminds an unregistered user once the window is up and then every hour until registered.
    ''' </summary>
    Private Sub RegisterTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles RegisterTimer.Tick
        ' The timer is stopped while the modal dialog is up, so that further ticks, which keep
        ' arriving during the dialog's message loop, cannot stack a second reminder on top.
        RegisterTimer.Stop()
        ' Only the first tick uses the interval set at design time; every later reminder comes
        ' 3600000 ms, one hour, apart.
        RegisterTimer.Interval = 3600000
        ShowRegister()
        ' The timer restarts only if the user is still unregistered after the dialog.
        If Not IsRegistered() Then RegisterTimer.Start()
    End Sub

    Private Sub RegisterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegisterToolStripMenuItem.Click
        ShowRegister()
    End Sub

    Private Sub Main_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Stopped first so that no reminder opens while the window closes.
        RegisterTimer.Stop()
        ' Size and location are kept only in the Normal state, so maximized bounds never replace
        ' the restore size.
        If Me.WindowState = FormWindowState.Normal Then
            My.Settings.MySize = Me.Size
            My.Settings.MyLoc = Me.Location
        End If
        ' A minimized state is not kept, which matches Main_Load.
        If Me.WindowState <> FormWindowState.Minimized Then My.Settings.MyState = Me.WindowState
        My.Settings.LeftPanelSize = PanelLeft.Size
        My.Settings.MainPanelSize = PanelMain.Size
        ' SavePlayers also calls My.Settings.Save, so the window settings assigned above are
        ' written by it too.
        SavePlayers()
        ' The dialog runs CloseLoader, with no user data, while it shows. Because ShowDialog is
        ' modal, closing waits here until the loader has stopped.
        Dim dlg As New DialogDataLoading(AddressOf CloseLoader, Nothing)
        dlg.ShowDialog(Me)
    End Sub

    Private Sub SavePlayers()
        ' Main_Load strips the UTF-16 byte order mark from this XML before reading it back.
        My.Settings.ipData = Utilities.ConvertDataSetToXML(ds)
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Shows the players with their last idle status, and restarts the idle loop on them.
    ''' </summary>
    Public Sub PopulateTreeView()
        ' A fresh list is fetched on every call and compared with idlePlayers below.
        Dim players As List(Of PlayerObj) = PlayerDataObj.Instance.GetPlayerObjList()
        TreeView1.BeginUpdate()
        TreeView1.Nodes.Clear()
        For Each po As PlayerObj In players
            ' The node key is the IP address, so Nodes.Find can locate a player's node. Tag keeps
            ' the PlayerObj that SelectedPlayer returns.
            TreeView1.Nodes.Add(po.IPAddress, NodeText(po)).Tag = po
        Next
        TreeView1.EndUpdate()

        ' Players from the previous list whose IP address is no longer present are dropped from
        ' PlayerStatusObj. Players are matched by IP address only.
        For Each po As PlayerObj In idlePlayers
            If Not players.Exists(Function(p) p.IPAddress = po.IPAddress) Then PlayerStatusObj.Instance.DeletePlayer(po.IPAddress)
        Next
        For Each po As PlayerObj In players
            PlayerStatusObj.Instance.AddPlayer(po.IPAddress)
        Next
        ' Kept so the next call can tell which players have been removed.
        idlePlayers = players
        Dim id As New TNETLoader.IdleLoopData
        id.players = players
        ' The hot player is the one selected, or "" when no node is selected.
        id.hotPlayerIP = If(SelectedPlayer() Is Nothing, "", SelectedPlayer().IPAddress)
        ' The handler is set before START_IDLE_LOOP so that the first statuses are not missed.
        TNETLoader.Instance().SetIdleLoopStatusHandler(AddressOf IdleLoopStatusEvent)
        TNETLoader.Instance().PerformAction("START_IDLE_LOOP", id)
    End Sub

    Private Function NodeText(ByVal po As PlayerObj) As String
        ' There is no suffix until the idle loop has reported on this player.
        If Not lastIdle.ContainsKey(po.IPAddress) Then Return po.ToString()
        Return po.ToString() & " - " & StatusText(po.IPAddress)
    End Function

    Private Function StatusText(ByVal ip As String) As String
        If Not lastIdle.ContainsKey(ip) Then Return "?"
        ' Any state not listed here falls through to "?".
        Select Case lastIdle(ip).PlayerState
            Case TNETLoader.TLPlayerState.PSNoComm
                Return "no communication"
            Case TNETLoader.TLPlayerState.PSVideoOn
                ' The video name comes from PlayerStatusObj, which IdleLoopStatusEvent fills
                ' through SetCurrent.
                Return "video on: " & PlayerStatusObj.Instance.Video(ip)
            Case TNETLoader.TLPlayerState.PSVideoOff
                Return "video off"
        End Select
        Return "?"
    End Function

    ''' <summary>
    ''' The idle loop's status of one player: kept in PlayerStatusObj, shown in the tree and handed
    ''' to an open player status window as its ETPlayerStatus.
    ''' </summary>
    Private Sub IdleLoopStatusEvent(ByVal eo As TNETLoader.TLEventObj)
        ' The idle loop reports from another thread. BeginInvoke re-enters this method on the UI
        ' thread without waiting for it to run.
        If Me.InvokeRequired Then
            Me.BeginInvoke(New TNETLoader.IdleLoopStatusHandler(AddressOf IdleLoopStatusEvent), New Object() {eo})
            Return
        End If
        Dim st As TNETLoader.IdleStatus = CType(eo.EventTypeData, TNETLoader.IdleStatus)
        ' Recorded before the tree is updated, because NodeText reads lastIdle.
        lastIdle(eo.PlayerIP) = st
        ' "<idle>" stands in for whichever of video and browser is not playing.
        PlayerStatusObj.Instance.SetCurrent(eo.PlayerIP, If(st.VideoPlaying, st.VideoFile, "<idle>"), If(st.BrowserPlaying, st.BrowserURL, "<idle>"))
        ' With False, Find looks at top-level nodes only, matching the key, which is the IP
        ' address.
        For Each node As TreeNode In TreeView1.Nodes.Find(eo.PlayerIP, False)
            node.Text = NodeText(CType(node.Tag, PlayerObj))
        Next

        ' Forwarded only while a visible player status window is open for this very player.
        If extStatusDlg Is Nothing OrElse Not extStatusDlg.Visible OrElse extStatusIP <> eo.PlayerIP Then Return
        Dim pe As New TNETLoader.TLEventObj
        pe.PlayerIP = eo.PlayerIP
        pe.PlayerName = eo.PlayerName
        pe.TimeStamp = Now()
        ' A player that cannot be reached becomes ETError. Otherwise the idle status is copied
        ' into a PlayerStatus, the shape the status window takes.
        If st.PlayerState = TNETLoader.TLPlayerState.PSNoComm Then
            pe.EventType = TNETLoader.TLEventType.ETError
        Else
            Dim ps As New TNETLoader.PlayerStatus
            ps.BrowserPlaying = st.BrowserPlaying
            ps.BrowserURL = st.BrowserURL
            ps.VideoPlaying = st.VideoPlaying
            ps.VideoFile = st.VideoFile
            pe.EventType = TNETLoader.TLEventType.ETPlayerStatus
            pe.EventTypeData = ps
        End If
        extStatusDlg.SetAutoModeMessage(pe)
    End Sub

    ''' <summary>
    ''' The loader's messages of an operation started from here, in a status window that is opened
    ''' when none is showing.
    ''' </summary>
    Private Sub LoaderTLEvent(ByVal eo As TNETLoader.TLEventObj)
        ' Loader events arrive off the UI thread and are marshalled the same way as idle statuses.
        If Me.InvokeRequired Then
            Me.BeginInvoke(New TNETLoader.TLEventHandler(AddressOf LoaderTLEvent), New Object() {eo})
            Return
        End If
        ' After the user has closed the window with OK, later messages open a new, modeless window
        ' owned by whichever form is active.
        If statusDlg Is Nothing OrElse statusDlg.IsDisposed OrElse Not statusDlg.Visible Then
            statusDlg = NewStatusDialog("Loader")
            statusDlg.Show(Form.ActiveForm)
        End If
        statusDlg.AddMessage(eo.Message)
        ' On completion OK is enabled. The progress window is closed with an OK result, so its
        ' FormClosed handler in RunUpgrade does not cancel the loader.
        If eo.EventType = TNETLoader.TLEventType.ETOperationComplete Then
            statusDlg.EnableOKButton(True)
            If progressDlg IsNot Nothing Then
                progressDlg.DialogResult = Windows.Forms.DialogResult.OK
                progressDlg.Close()
                ' Cleared so that a later operation never touches a closed window.
                progressDlg = Nothing
            End If
        End If
    End Sub

    Private Function NewStatusDialog(ByVal title As String) As DialogStatus
        Dim dlg As New DialogStatus()
        dlg.SetTitle(title)
        ' Cancel in the status window cancels the loader's current operation.
        dlg.SetCancelRequestHandler(AddressOf TNETLoader.Instance().Cancel)
        Return dlg
    End Function

    ''' <summary>
    ''' Runs a loader action once its status window shows; the window stays until OK.
    ''' </summary>
    Private Sub RunWithStatus(ByVal title As String, ByVal action As String, ByVal data As Object)
        ' The field is replaced before anything starts, so LoaderTLEvent writes into this window
        ' rather than opening another.
        statusDlg = NewStatusDialog(title)
        TNETLoader.Instance().SetTLEventHandler(AddressOf LoaderTLEvent)
        ' The action starts only once the window is shown. Started earlier, its first messages
        ' would find the window hidden and open a second one.
        AddHandler statusDlg.Shown, Sub()
                                        ' The progress window, present only for upgrades, is shown
                                        ' modeless and owned by the status window.
                                        If progressDlg IsNot Nothing Then progressDlg.Show(statusDlg)
                                        TNETLoader.Instance().PerformAction(action, data)
                                    End Sub
        ' Modal: returns only after the user closes the window.
        statusDlg.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Holds at most one player: the selected one.
    ''' </summary>
    Private Function SelectedPlayers() As List(Of PlayerObj)
        Dim players As New List(Of PlayerObj)
        If SelectedPlayer() IsNot Nothing Then players.Add(SelectedPlayer())
        Return players
    End Function

    Private Function NoPlayerSelected() As Boolean
        If SelectedPlayer() IsNot Nothing Then Return False
        MsgBox.Show(Me, "No Players Selected", "")
        Return True
    End Function

    Private Sub PlayListsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlayListsToolStripMenuItem.Click
        Dim dlg As New DialogSelectPlayer()
        If SelectedPlayer() IsNot Nothing Then dlg.PresetSelectedPlayer(SelectedPlayer().IPAddress)
        ' While the dialog is open, loader messages go to LoaderTLEvent.
        TNETLoader.Instance().SetTLEventHandler(AddressOf LoaderTLEvent)
        dlg.ShowDialog(Me)
    End Sub

    Private Sub MonitorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MonitorToolStripMenuItem.Click
        Dim dlg As New DialogMonitor()
        For Each po As PlayerObj In PlayerDataObj.Instance.GetPlayerObjList()
            ' The columns are name, IP, status, video and template, taken once when the dialog
            ' opens and not refreshed afterwards.
            dlg.ListView1.Items.Add(New ListViewItem(New String() {po.PlayerName, po.IPAddress, StatusText(po.IPAddress), _
                PlayerStatusObj.Instance.Video(po.IPAddress), PlayerStatusObj.Instance.Template(po.IPAddress)}))
        Next
        dlg.ShowDialog(Me)
    End Sub

    Private Sub GetFiles(ByVal po As PlayerObj, ByVal handler As TNETLoader.TLEventHandler)
        Dim gfp As New TNETLoader.GetFileParms
        gfp.player = po
        ' This replaces the loader's handler, so its messages go to the given dialog instead of
        ' LoaderTLEvent.
        TNETLoader.Instance().SetTLEventHandler(handler)
        TNETLoader.Instance().PerformAction("GET_FILES", gfp)
    End Sub

    Private Sub FileManagerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileManagerToolStripMenuItem.Click
        If NoPlayerSelected() Then Return
        Dim po As PlayerObj = SelectedPlayer()
        Dim dlg As New DialogFileManager(po.PlayerName, po.IPAddress, "File Manager", "Getting the files on " & po.ToString() & " ...")
        dlg.SetCancelRequestHandler(AddressOf TNETLoader.Instance().Cancel)
        ' GET_FILES starts once the dialog shows, and its messages go to the dialog's
        ' SetAutoModeMessage.
        AddHandler dlg.Shown, Sub() GetFiles(po, AddressOf dlg.SetAutoModeMessage)
        dlg.ShowDialog(Me)
    End Sub

    Private Sub PlayerStatusToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlayerStatusToolStripMenuItem.Click
        If NoPlayerSelected() Then Return
        Dim po As PlayerObj = SelectedPlayer()
        extStatusDlg = New DialogExtendedStatus(po.PlayerName, po.IPAddress, "Player Status", "Getting the status of " & po.ToString() & " ...")
        ' Recorded so IdleLoopStatusEvent forwards this player's idle statuses to the window.
        extStatusIP = po.IPAddress
        extStatusDlg.SetCancelRequestHandler(AddressOf TNETLoader.Instance().Cancel)
        AddHandler extStatusDlg.Shown, Sub() GetFiles(po, AddressOf extStatusDlg.SetAutoModeMessage)
        extStatusDlg.ShowDialog(Me)
        ' Cleared after the modal window returns, so later idle statuses are not forwarded.
        extStatusDlg = Nothing
    End Sub

    Private Sub FormatFlashCardToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormatFlashCardToolStripMenuItem.Click
        Dim dlg As New DialogFormatFlashCard()
        dlg.SelectedPlayerIP = If(SelectedPlayer() Is Nothing, "", SelectedPlayer().IPAddress)
        dlg.ShowDialog(Me)
    End Sub

    Private Sub ResolutionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResolutionToolStripMenuItem.Click
        Dim dlg As New DialogTNET300Configure()
        dlg.PresetSinglePlayer(If(SelectedPlayer() Is Nothing, "", SelectedPlayer().IPAddress))
        dlg.ShowDialog(Me)
    End Sub

    Private Sub ShowInfoScreenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowInfoScreenToolStripMenuItem.Click
        If NoPlayerSelected() Then Return
        Dim data As New TNETLoader.InfoScreenData
        data.players = SelectedPlayers()
        ' tbServerPort_Validated stores only numeric, validated ports, so the stored setting is
        ' expected to convert.
        data.serverPort = CInt(My.Settings.httpServerPort)
        RunWithStatus("Show information screen", "SHOW_INFO_SCREEN", data)
    End Sub

    Private Sub DeleteInfoScreenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteInfoScreenToolStripMenuItem.Click
        If NoPlayerSelected() Then Return
        RunWithStatus("Delete information screen", "DELETE_INFO_SCREEN", SelectedPlayers())
    End Sub

    ''' <summary>
    ''' Stops the idle loop and the loader's worker, which may take a few seconds.
    ''' </summary>
    Private Function CloseLoader(ByVal caller As DialogDataLoading, ByVal userData As Object) As Object
        ' The idle loop is stopped before the loader is closed.
        TNETLoader.Instance().PerformAction("STOP_IDLE_LOOP", Nothing)
        TNETLoader.Close()
        Return Nothing
    End Function

    Private Function SelectedPlayer() As PlayerObj
        If TreeView1.SelectedNode Is Nothing Then Return Nothing
        Return CType(TreeView1.SelectedNode.Tag, PlayerObj)
    End Function

    ''' <summary>
    ''' The limits DialogRegister's Later message states: 1 player unregistered, 25 registered.
    ''' </summary>
    Private Function PlayerLimit() As Integer
        If IsRegistered() Then Return 25
        Return 1
    End Function

    Public Function PlayerLimitReached() As Boolean
        ' Uses >=: with one player saved, an unregistered user cannot add a second, and a
        ' registered user stops at 25.
        Return PlayerDataObj.Instance.GetPlayerCount() >= PlayerLimit()
    End Function

    Public Function IsAutoIP() As Boolean
        Return My.Settings.AutoDetect
    End Function

    Public Function UserIP() As String
        Return My.Settings.HTTPServerIP
    End Function

    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        Dim po As PlayerObj = SelectedPlayer()
        If po Is Nothing Then Return
        tbName.Text = po.PlayerName
        tbIP.Text = po.IPAddress
        TNETLoader.Instance().SetIdleHotPlayer(po.IPAddress)
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        If PlayerLimitReached() Then
            MsgBox.Show(Me, "The player limit of " & PlayerLimit() & " is reached.", "Add Player")
            Return
        End If
        ' The limit is checked before the address, and the trimmed IP and name are what is stored.
        If Not Utilities.ValidateIPAddress(tbIP.Text) Then
            MsgBox.Show(Me, "Invalid IP address: " & tbIP.Text, "Add Player", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        ' Players are saved and the tree is rebuilt only when AddPlayer returns True.
        If PlayerDataObj.Instance.AddPlayer(tbIP.Text.Trim(), tbName.Text.Trim(), PlayerDataObj.AddPlayerOpt.PROMPT_IF_EXISTING) Then
            SavePlayers()
            PopulateTreeView()
        End If
    End Sub

    Private Sub btnRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRename.Click
        Dim po As PlayerObj = SelectedPlayer()
        If po Is Nothing Then Return
        ' The player is looked up by its IP address. Only the name changes; whatever is in tbIP is
        ' ignored.
        PlayerDataObj.Instance.UpdatePlayer(po.IPAddress, tbName.Text.Trim())
        SavePlayers()
        PopulateTreeView()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim po As PlayerObj = SelectedPlayer()
        If po Is Nothing Then Return
        ' PopulateTreeView then finds this IP missing from the new list and drops it from
        ' PlayerStatusObj.
        PlayerDataObj.Instance.DeletePlayer(po.IPAddress)
        SavePlayers()
        PopulateTreeView()
    End Sub

    Private Sub cbAutoDetect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbAutoDetect.CheckedChanged
        ' Only assigned here; it is written to disk by the next My.Settings.Save.
        My.Settings.AutoDetect = cbAutoDetect.Checked
        ' The server IP cannot be edited while auto-detect is on.
        tbServerIP.Enabled = Not cbAutoDetect.Checked
    End Sub

    Private Sub tbServerIP_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbServerIP.Validated
        ' Invalid input is not stored, and the next line puts the stored value back in the box.
        If Utilities.ValidateIPAddress(tbServerIP.Text) Then My.Settings.HTTPServerIP = tbServerIP.Text.Trim()
        tbServerIP.Text = My.Settings.HTTPServerIP
    End Sub

    Private Sub tbServerPort_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbServerPort.Validated
        ' IsNumeric is checked before ValidatePort; rejected text is replaced by the stored port.
        If IsNumeric(tbServerPort.Text) AndAlso Utilities.ValidatePort(tbServerPort.Text) Then My.Settings.httpServerPort = tbServerPort.Text.Trim()
        tbServerPort.Text = My.Settings.httpServerPort
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub CheckForUpdatesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckForUpdatesToolStripMenuItem.Click
        Dim d As New DialogCheckForUpdates
        d.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' No maintenance password is in the program, so every entry is refused.
    ''' </summary>
    Private Function IsMaintenancePassword(ByVal password As String) As Boolean
        Return False
    End Function

    Private Sub MaintenanceModeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaintenanceModeToolStripMenuItem.Click
        Dim dlg As New DialogMaintenancePassword()
        If dlg.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Return
        If IsMaintenancePassword(dlg.tbPassword.Text) Then
            My.Settings.MaintenanceMode = True
            MaintenanceToolStripMenuItem.Visible = True
        Else
            MsgBox.Show(Me, "Invalid password", "Maintenance Mode", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Function PickFile(ByVal title As String) As String
        Dim ofd As New OpenFileDialog()
        ofd.Title = title
        ' "" on cancel, which every caller treats as "stop".
        If ofd.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Return ""
        Return ofd.FileName
    End Function

    ''' <summary>
    ''' The upgrade runs with its messages in a status window and a progress window whose Cancel
    ''' cancels the loader.
    ''' </summary>
    Private Sub RunUpgrade(ByVal isFirmware As Boolean)
        If NoPlayerSelected() Then Return
        Dim fileName As String = PickFile(If(isFirmware, "Firmware file", "Software file"))
        If fileName = "" Then Return
        ' A firmware upgrade also needs the password dialog to end with OK; any other result is
        ' reported as an invalid password.
        If isFirmware AndAlso New DialogFWPassword().ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
            MsgBox.Show(Me, "Invalid password", "Firmware Upgrade", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        Dim data As New TNETLoader.UpgradeData
        data.players = SelectedPlayers()
        data.serverPort = CInt(My.Settings.httpServerPort)
        data.fileName = fileName
        data.IsFirmware = isFirmware
        ' Assigned before RunWithStatus, so that its Shown handler finds the window and shows it.
        progressDlg = New DialogProgress()
        ' Only a close with a Cancel result cancels the loader. LoaderTLEvent closes the window
        ' with OK when the operation completes.
        AddHandler progressDlg.FormClosed, Sub(s As Object, ev As FormClosedEventArgs) If CType(s, Form).DialogResult = Windows.Forms.DialogResult.Cancel Then TNETLoader.Instance().Cancel()
        RunWithStatus(If(isFirmware, "Firmware upgrade", "Software upgrade"), If(isFirmware, "FIRMWARE_UPGRADE", "SOFTWARE_UPGRADE"), data)
    End Sub

    Private Sub FirmwareUpgradeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FirmwareUpgradeToolStripMenuItem.Click
        RunUpgrade(True)
    End Sub

    Private Sub SoftwareUpgradeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SoftwareUpgradeToolStripMenuItem.Click
        RunUpgrade(False)
    End Sub

    Private Function AskPasscode() As String
        Dim dlg As New DialogMaintenancePassword()
        dlg.Text = "Player Passcode"
        ' Nothing marks a cancel, kept apart from an empty passcode, which callers accept.
        If dlg.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Return Nothing
        Return dlg.tbPassword.Text
    End Function

    Private Sub LoadXAPPToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadXAPPToolStripMenuItem.Click
        If NoPlayerSelected() Then Return
        Dim data As New TNETLoader.loadXAPP
        data.XappFile = PickFile("XAPP file")
        If data.XappFile = "" Then Return
        data.xapp_passcode = AskPasscode()
        If data.xapp_passcode Is Nothing Then Return
        data.player = SelectedPlayer()
        data.serverPort = CInt(My.Settings.httpServerPort)
        RunWithStatus("Load XAPP", "LOAD_XAPP", data)
    End Sub

    Private Sub EraseXAPPToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EraseXAPPToolStripMenuItem.Click
        If NoPlayerSelected() Then Return
        Dim data As New TNETLoader.eraseXAPP
        data.xapp_passcode = AskPasscode()
        If data.xapp_passcode Is Nothing Then Return
        data.player = SelectedPlayer()
        RunWithStatus("Erase XAPP", "ERASE_XAPP", data)
    End Sub

    Private Sub SixButtonToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SixButtonToolStripMenuItem.Click
        If NoPlayerSelected() Then Return
        Dim fileName As String = PickFile("6-button configuration")
        If fileName = "" Then Return
        Dim data As New TNETLoader.Set6ButtonCfg
        data.player = SelectedPlayer()
        data.serverPort = CInt(My.Settings.httpServerPort)
        ' The whole file is read as text before the action starts.
        data.configData = System.IO.File.ReadAllText(fileName)
        RunWithStatus("6-button configuration", "SET_6BUTTON_CONFIGURATION", data)
    End Sub

    Private Sub RemoveSixButtonToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveSixButtonToolStripMenuItem.Click
        If NoPlayerSelected() Then Return
        Dim data As New TNETLoader.Set6ButtonCfg
        data.player = SelectedPlayer()
        data.serverPort = CInt(My.Settings.httpServerPort)
        ' Removal sends the same action with no configData and removeConfiguration set.
        data.removeConfiguration = True
        RunWithStatus("6-button configuration", "SET_6BUTTON_CONFIGURATION", data)
    End Sub

    Private Sub TemplateOptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TemplateOptionsToolStripMenuItem.Click
        Dim dlg As New DialogTemplateOptions()
        dlg.ShowDialog(Me)
    End Sub
    Private Sub SearchToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchToolStripMenuItem.Click
        Dim dlg As New DialogIPSearch()
        dlg.ShowDialog(Me)
        ' Players found by the search are persisted here; the tree is not rebuilt in this handler.
        SavePlayers()
    End Sub
End Class
