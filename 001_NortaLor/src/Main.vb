Imports CodeProject.Dialog

''' <summary>
''' The main window: the players in a tree on the left, the selected player and the HTTP server
''' settings on the right. It builds the players' DataSet from the ipData setting and hands it to
''' PlayerDataObj.
''' </summary>
Public Class Main
    Private ds As DataSet

    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Size = My.Settings.MySize
        Me.Location = My.Settings.MyLoc
        If My.Settings.MyState <> FormWindowState.Minimized Then Me.WindowState = My.Settings.MyState
        PanelLeft.Size = My.Settings.LeftPanelSize
        PanelMain.Size = My.Settings.MainPanelSize

        ds = New DataSet()
        Dim t As DataTable = ds.Tables.Add("tbl_player")
        For Each col As String In New String() {"IP Address", "Player Name", "Play List", "Last Play List"}
            t.Columns.Add(col, GetType(String))
        Next
        ' ConvertDataSetToXML leaves the UTF-16 byte order mark in front, which Mono's reader refuses.
        If My.Settings.ipData <> "" Then Utilities.WriteXMLToDataSet(My.Settings.ipData.TrimStart(ChrW(&HFEFF)), ds)
        PlayerDataObj.Instance.SetData(ds)

        cbAutoDetect.Checked = My.Settings.AutoDetect
        tbServerIP.Text = My.Settings.HTTPServerIP
        tbServerPort.Text = My.Settings.httpServerPort
        PopulateTreeView()

        If Not IsRegistered() Then
            ' The evaluation starts on the first day the program runs unregistered, kept once.
            If My.Settings.esd = 0 Then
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
        Dim daysLeft As Integer = EXPIRE_DAYS - (Today - New Date(My.Settings.esd)).Days
        Dim dialog As New DialogRegister
        dialog.SetLimitedMessage(daysLeft <= 0, daysLeft)
        dialog.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Reminds an unregistered user once the window is up and then every hour until registered.
    ''' </summary>
    Private Sub RegisterTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles RegisterTimer.Tick
        RegisterTimer.Stop()
        RegisterTimer.Interval = 3600000
        ShowRegister()
        If Not IsRegistered() Then RegisterTimer.Start()
    End Sub

    Private Sub RegisterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegisterToolStripMenuItem.Click
        ShowRegister()
    End Sub

    Private Sub Main_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.WindowState = FormWindowState.Normal Then
            My.Settings.MySize = Me.Size
            My.Settings.MyLoc = Me.Location
        End If
        If Me.WindowState <> FormWindowState.Minimized Then My.Settings.MyState = Me.WindowState
        My.Settings.LeftPanelSize = PanelLeft.Size
        My.Settings.MainPanelSize = PanelMain.Size
        SavePlayers()
    End Sub

    Private Sub SavePlayers()
        My.Settings.ipData = Utilities.ConvertDataSetToXML(ds)
        My.Settings.Save()
    End Sub

    Public Sub PopulateTreeView()
        TreeView1.BeginUpdate()
        TreeView1.Nodes.Clear()
        For Each po As PlayerObj In PlayerDataObj.Instance.GetPlayerObjList()
            TreeView1.Nodes.Add(po.IPAddress, po.ToString()).Tag = po
        Next
        TreeView1.EndUpdate()
    End Sub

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
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        If PlayerLimitReached() Then
            MsgBox.Show(Me, "The player limit of " & PlayerLimit() & " is reached.", "Add Player")
            Return
        End If
        If Not Utilities.ValidateIPAddress(tbIP.Text) Then
            MsgBox.Show(Me, "Invalid IP address: " & tbIP.Text, "Add Player", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        If PlayerDataObj.Instance.AddPlayer(tbIP.Text.Trim(), tbName.Text.Trim(), PlayerDataObj.AddPlayerOpt.PROMPT_IF_EXISTING) Then
            SavePlayers()
            PopulateTreeView()
        End If
    End Sub

    Private Sub btnRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRename.Click
        Dim po As PlayerObj = SelectedPlayer()
        If po Is Nothing Then Return
        PlayerDataObj.Instance.UpdatePlayer(po.IPAddress, tbName.Text.Trim())
        SavePlayers()
        PopulateTreeView()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim po As PlayerObj = SelectedPlayer()
        If po Is Nothing Then Return
        PlayerDataObj.Instance.DeletePlayer(po.IPAddress)
        SavePlayers()
        PopulateTreeView()
    End Sub

    Private Sub cbAutoDetect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbAutoDetect.CheckedChanged
        My.Settings.AutoDetect = cbAutoDetect.Checked
        tbServerIP.Enabled = Not cbAutoDetect.Checked
    End Sub

    Private Sub tbServerIP_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbServerIP.Validated
        If Utilities.ValidateIPAddress(tbServerIP.Text) Then My.Settings.HTTPServerIP = tbServerIP.Text.Trim()
        tbServerIP.Text = My.Settings.HTTPServerIP
    End Sub

    Private Sub tbServerPort_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbServerPort.Validated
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
End Class
