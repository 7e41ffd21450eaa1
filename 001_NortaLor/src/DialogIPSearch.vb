' Scans the local networks for devices whose MAC addresses match the patterns given, then adds the
' devices found as players. btnScan_Click passes every local IP address to a new IPSearch. That
' object reports back through its StatusUpdate and Complete events, which may arrive on another
' thread, so they are marshalled onto the UI thread before any control is touched. While a scan
' runs, EnableScanButtons disables Scan and Exit and clears mAllowClose, and FormClosing then
' refuses to close the dialog. Players that get added are collected in mNewPlayerList, which the
' caller reads through NewPlayerList.
Imports System.Net

Public Class DialogIPSearch

    ''' <summary>
    ''' Follows the Exit button's enabled state, so it is False only while a scan is running, and
    ''' FormClosing cancels any close in that time.
    ''' </summary>
    Private mAllowClose As Boolean = True
    Friend WithEvents ips As IPSearch
    Private mNewPlayerList As List(Of PlayerObj)

    Public ReadOnly Property NewPlayerList() As List(Of PlayerObj)
        Get
            ' Before the form has loaded, the backing list is Nothing, so callers get an empty
            ' list instead of Nothing.
            If IsNothing(mNewPlayerList) Then
                Return New List(Of PlayerObj)
            End If
            Return mNewPlayerList
        End Get
    End Property

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ips.CancelIPSearch()
    End Sub

    Private Sub DialogIPSearch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ProgressBar1.Value = 0

        If IsNothing(mNewPlayerList) Then
            mNewPlayerList = New List(Of PlayerObj)
        End If
        ' Cleared on every load so that a reused dialog instance does not report players from an
        ' earlier session.
        mNewPlayerList.Clear()

        tbMessages.Clear()
        EnableScanButtons(True)
        btnAddPlayers.Enabled = False
    End Sub

    Public Sub IPSComplete(ByVal success As Boolean) Handles ips.Complete
        ShowIPSearchResults(success)
    End Sub

    Private Sub btnScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnScan.Click
        Dim strEthernetAdapters() As String

        tbMessages.Clear()
        EnableScanButtons(False)

        ProgressBar1.Value = 0
        Dim adapters() As IPAddress = NetworkUtils.GetLocalIPs()

        If adapters.Length = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "No network found", "")
            EnableScanButtons(True)
            Return
        End If

        ReDim strEthernetAdapters(0 To adapters.Length - 1)
        For i As Integer = 0 To adapters.Length - 1
            strEthernetAdapters(i) = adapters(i).ToString
        Next

        ' The bar expects 255 progress updates per local address, so two local addresses give a
        ' maximum of 510.
        ProgressBar1.Maximum = 255 * adapters.Length
        ' Each scan gets a fresh IPSearch, and assigning it to the WithEvents field binds the
        ' Complete and StatusUpdate handlers to the new object.
        ips = New IPSearch

        Dim macList As List(Of String) = New List(Of String)
        macList.Add("0016E8??????") 'Elmo
        macList.Add("0050C2??????") 'visicom
        ips.PerformIPSearch(strEthernetAdapters, macList)
    End Sub

    Private Delegate Sub ShowIPSearchResultsDelegate(ByVal success As Boolean)
    Private Sub ShowIPSearchResults(ByVal success As Boolean)
        ' Complete can fire off the UI thread, so Invoke re-enters this method on the form's
        ' thread and blocks until it returns.
        If Me.InvokeRequired Then
            Me.Invoke(New ShowIPSearchResultsDelegate(AddressOf ShowIPSearchResults), success)
        Else
            ' A False result is treated as a cancellation, so the buttons are restored and no
            ' result count is shown.
            If success = False Then
                AddMessage("Operation canceled")
                EnableScanButtons(True)
                Return
            End If

            Dim msg As String
            ' The count is converted to Boolean, so any nonzero count takes this branch.
            If ips.IPMacPairList.Count Then
                msg = vbCrLf & " Total players found = " & ips.IPMacPairList.Count & vbCrLf
                msg &= " Select ""Add Players"" to add found players to list"
                btnAddPlayers.Enabled = True
            Else
                msg = "No players found" & vbCrLf
                btnAddPlayers.Enabled = False
            End If
            AddMessage(msg)
            EnableScanButtons(True)
        End If

    End Sub

    Private Delegate Sub AddMessageDelegate(ByVal msg As String)
    Public Sub AddMessage(ByVal msg As String) Handles ips.StatusUpdate
        If Me.InvokeRequired Then
            Me.Invoke(New AddMessageDelegate(AddressOf AddMessage), msg)
        Else
            ' Messages containing "progress count" only advance the bar by one and are never
            ' written to the text box.
            If msg.Contains("progress count") Then
                ProgressBar1.Increment(1)
            Else
                ' Once the box holds more than 1000 lines, the oldest 10 are dropped before the
                ' new message is appended, so 1001 lines become 991 plus the new one.
                If tbMessages.Lines.Length > 1000 Then
                    Dim newLines As List(Of String) = New List(Of String)
                    For i As Integer = 0 To tbMessages.Lines.Length - 1 - 10
                        newLines.Add(tbMessages.Lines(i + 10))
                    Next
                    tbMessages.ResetText()
                    tbMessages.Lines = newLines.ToArray
                    tbMessages.AppendText(msg & vbCrLf)
                Else
                    tbMessages.AppendText(msg & vbCrLf)
                End If
            End If
        End If
    End Sub

    Private Sub EnableScanButtons(ByVal enable As Boolean)
        If enable Then
            btnScan.Enabled = True
            Cancel_Button.Enabled = False
            btnExit.Enabled = True
        Else
            btnScan.Enabled = False
            Cancel_Button.Enabled = True
            btnExit.Enabled = False
        End If
        mAllowClose = btnExit.Enabled
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Help.ShowHelp(Me, Main.HelpProvider1.HelpNamespace, HelpNavigator.Topic, "player_search_utility.htm")
    End Sub

    Private Sub btnAddPlayers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddPlayers.Click
        Dim n As Integer

        For Each ipMac As IPSearch.IPMacObj In ips.IPMacPairList
            ' Adding stops as soon as the main window reports the player limit, and players
            ' already added stay added.
            If Main.PlayerLimitReached Then
                Exit For
            End If

            Dim data As PlayerDataObj = PlayerDataObj.Instance
            Dim newName As String = "scanned: " & ipMac.IP
            ' A PlayerObj is recorded only when AddPlayer returns True, and its name is built from
            ' the scanned IP.
            If data.AddPlayer(ipMac.IP, newName, PlayerDataObj.AddPlayerOpt.SKIP_IF_EXISTING) Then
                Dim player As PlayerObj = New PlayerObj(newName, ipMac.IP)

                ' The first earlier entry with the same IP is removed before adding, so repeated
                ' addresses replace the old entry instead of duplicating it.
                For n = 0 To mNewPlayerList.Count - 1
                    If mNewPlayerList(n).IPAddress = ipMac.IP Then
                        mNewPlayerList.RemoveAt(n)
                        Exit For
                    End If
                Next

                mNewPlayerList.Add(player)
            End If

        Next
        ' The tree is refreshed once after the loop; closing succeeds here because the buttons,
        ' and so mAllowClose, are enabled after a finished scan.
        Main.PopulateTreeView()
        Me.Close()
    End Sub

    Private Sub DialogIPSearch_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Setting Cancel keeps the form open mid-scan, even when the user closes it from the
        ' window's title bar.
        If mAllowClose = False Then
            e.Cancel = True
        End If
    End Sub
End Class
