Public Class DialogSelectPlayer

    Private m_SelectedPlayerIP As String


    ''' <summary>
    ''' Call this before the dialog is shown, because the Load handler clears the value once the
    ''' list is filled.
    ''' </summary>
    Public Sub PresetSelectedPlayer(ByVal playerIP As String)
        m_SelectedPlayerIP = playerIP
    End Sub
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    Private Sub DialogSelectPlayer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FillPlayerList()
        ' Clearing the preset after filling means it applies to this load only, so a later showing
        ' does not reuse it.
        m_SelectedPlayerIP = ""
    End Sub
    Private Sub FillPlayerList()

        ' Clearing first keeps repeated loads from adding each player twice.
        clbPlayers.Items.Clear()
        'Populate list with player names.
        Dim pdo As PlayerDataObj = PlayerDataObj.Instance
        Dim pList As List(Of PlayerObj) = pdo.GetPlayerObjList()
        For Each p As PlayerObj In pList
            ' The list is sorted, so setting the name format makes players both display and sort
            ' by name.
            p.ToStringFormat = PlayerObj.FORMAT_NAME_ONLY
            clbPlayers.Items.Add(p)
        Next

        'Select players on the board based on the selected PlayerObj value (provided from caller).
        If Not String.IsNullOrEmpty(m_SelectedPlayerIP) Then
            'Code added here to select items specified on the dialog
            For Each chx As PlayerObj In clbPlayers.Items
                ' Players are matched by IP address, and only the first match is selected and
                ' checked.
                If chx.IPAddress = m_SelectedPlayerIP Then
                    clbPlayers.SelectedItem = chx
                    clbPlayers.SetItemChecked(clbPlayers.SelectedIndex, True)
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub btnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoad.Click
        If clbPlayers.CheckedItems.Count = 0 Then
            NoPlayerSelectedBox()
            Exit Sub
        End If
        Dim pList As List(Of PlayerObj) = GetPlayerObjList()
        Dim tnet300 As New PlayerTNET300
        tnet300.Initialize("", CInt(My.Settings.httpServerPort))
        tnet300.Download(pList)
    End Sub

    Private Sub btnAssignPlaylist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAssignPlaylist.Click

        If clbPlayers.CheckedItems.Count = 0 Then
            NoPlayerSelectedBox()
            Exit Sub
        End If

        ' A single player opens its stored play list for editing, while several players start from
        ' an empty one.
        If clbPlayers.CheckedItems.Count = 1 Then
            'For a single player, display users most recent play list or the list
            'If no list was previously created.  For multiple players, pass in a
            'new playlist object to start with a clean slate.
            Dim PDO As PlayerDataObj = PlayerDataObj.Instance
            Dim pObj As PlayerObj = clbPlayers.CheckedItems(0)
            Dim playList As PlayListObj = PDO.GetPlayListObj(pObj.IPAddress)
            frmDDL.SetPlayerDescription("Play list for " & pObj.PlayerName & " (" & pObj.IPAddress & ")")
            frmDDL.SetPlayList(playList)
        Else
            'For a single player, display users most recent play list or the list
            'If no list was previously created.  For multiple players, pass in a
            'new playlist object to start with a clean slate.
            frmDDL.SetPlayerDescription("Play list for multiple players")
            frmDDL.SetPlayList(New PlayListObj)

        End If

        ' ShowDialog blocks until the editor closes, so its result is ready to read on the next
        ' line.
        frmDDL.ShowDialog()

        'IF accept changes then copy playlist to all players
        If frmDDL.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim pdo1 As PlayerDataObj = PlayerDataObj.Instance
            ' An accepted play list is stored under the IP address of every checked player.
            For Each chx As Object In clbPlayers.CheckedItems
                pdo1.AddPlayList(chx.IPAddress, frmDDL.GetPlayListObj)
            Next
        End If
    End Sub

    Private Sub btnConfigure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If clbPlayers.CheckedItems.Count = 0 Then
            NoPlayerSelectedBox()
            Exit Sub
        End If

        Dim pList As List(Of PlayerObj) = GetPlayerObjList()
        DialogTNET300Configure.PresetMultiPlayer(pList)
        DialogTNET300Configure.ShowDialog()
    End Sub


    ''' <summary>
    ''' Returns new PlayerObj entries for the checked players only, in list order, each carrying its
    ''' stored play list. With nothing checked it returns an empty list.
    ''' </summary>
    Private Function GetPlayerObjList() As List(Of PlayerObj)
        Dim pdo As PlayerDataObj = PlayerDataObj.Instance
        Dim pList As New List(Of PlayerObj)
        For Each chx As PlayerObj In clbPlayers.CheckedItems
            Dim playList As PlayListObj = pdo.GetPlayListObj(chx.IPAddress)
            pList.Add(New PlayerObj(chx.PlayerName, chx.IPAddress, playList))
        Next
        Return pList
    End Function

    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        If clbPlayers.CheckedItems.Count = 0 Then
            NoPlayerSelectedBox()
            Exit Sub
        End If

        Dim pList As List(Of PlayerObj) = GetPlayerObjList()

        Dim tnet300 As New PlayerTNET300
        tnet300.Initialize("", CInt(My.Settings.httpServerPort))
        tnet300.StopPlayer(pList)
    End Sub

    Private Sub NoPlayerSelectedBox()
        CodeProject.Dialog.MsgBox.Show(Me, "No Players Selected", "", System.Windows.Forms.MessageBoxButtons.OK)
    End Sub
End Class
