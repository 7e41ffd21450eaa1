Imports System.IO

''' <summary>
''' The dialogs that run the loader's jobs, against the lab's first stand-in player; the loader's
''' events reach them through the messages pumped here.
''' </summary>
<Collection("Forms")>
Public Class DialogTests
    ''' <summary>
    ''' Each test starts from a new shared loader, so no window or test run before leaves its idle
    ''' loop or a closed worker in the way.
    ''' </summary>
    Public Sub New()
        NewLoader()
    End Sub

    <Fact>
    Public Sub DataLoadingClosesWithTheExceptionOfAFailingCallback()
        Dim failure As New InvalidOperationException("the loader did not stop")
        ' The callback throws, and the dialog must keep that very exception object as its
        ' CallBackResult when it closes.
        Using dlg As New DialogDataLoading(Function(caller, userData) As Object
                                               Throw failure
                                           End Function, Nothing)
            ' Whatever happens, the timer closes the dialog after ten seconds, so a dialog that
            ' never closes itself cannot hold ShowDialog forever; Assert.Same then fails instead
            ' of hanging.
            Using t As New Timer With {.Interval = 10000}
                AddHandler t.Tick, Sub() dlg.Close()
                t.Start()
                dlg.ShowDialog()
            End Using
            Assert.Same(failure, dlg.CallBackResult)
        End Using
    End Sub

    <Fact>
    Public Sub PlayerStatusDeletesTheSelectedFileAndEnablesOK()
        File.WriteAllText(Path.Combine(PlayerFolder(1, 0), "old.mpg"), "old")
        Using dlg As New DialogExtendedStatus("player 1", PlayerIP(1), "Player Status", "")
            dlg.Show()
            ' The files on the player, as Main's Player status gets them.
            Dim gfp As New TNETLoader.GetFileParms
            gfp.player = Player(1)
            ' The dialog's handler receives the loader's events, so the GET_FILES result fills its
            ' list view; the clear button becomes enabled once the list has arrived, waited for up
            ' to 30 seconds.
            Loader().SetTLEventHandler(AddressOf dlg.SetAutoModeMessage)
            Loader().PerformAction("GET_FILES", gfp)
            Pump(Function() dlg.btnClearSelected.Enabled, 30)
            dlg.lvFilesOnPlayer.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "old.mpg").Selected = True
            dlg.btnClearSelected.PerformClick()
            ' While the delete runs, OK is disabled; it comes back on when the loader finishes,
            ' which is waited for up to 60 seconds.
            Assert.False(dlg.OK_Button.Enabled)
            Pump(Function() dlg.OK_Button.Enabled, 60)
            Assert.True(dlg.OK_Button.Enabled)
        End Using
        Assert.False(File.Exists(Path.Combine(PlayerFolder(1, 0), "old.mpg")))
    End Sub

    <Fact>
    Public Sub FormatFlashCardOpensWithNoPresetPlayer()
        ' The main window hands the players to PlayerDataObj, as at the start.
        Dim main As New Main()
        main.Show()
        ' Stopping the register timer keeps the registration reminder from opening over the dialog
        ' under test.
        main.RegisterTimer.Stop()
        Try
            Using dlg As New DialogFormatFlashCard()
                dlg.Show()
                Assert.False(dlg.btnStopFormat.Enabled)
            End Using
        Finally
            main.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DisplayResolutionIsAppliedToThePresetPlayers()
        Using dlg As New DialogTNET300Configure()
            dlg.PresetMultiPlayer(New List(Of PlayerObj) From {Player(1)})
            dlg.Show()
            ' After the apply, index 4 is read back from the player as "4", so the combo's index
            ' is the value the player stores.
            dlg.cbResolution.SelectedIndex = 4
            dlg.btnApply.PerformClick()
            ' Cancel is enabled again once the apply has finished.
            Pump(Function() dlg.btnCancel.Enabled, 60)
            Assert.True(dlg.btnCancel.Enabled)
        End Using
        ' Waits until the player answers SNMP again before the setting is read.
        WaitForPlayers()
        Dim sc As SNMPLib.SNMPCommander = SNMPLib.SNMPCommander.Instance()
        Assert.True(sc.SNMPGet("enterprises.technovare.tnet300.monitor.videoDisplayResolution.0", PlayerIP(1), "public"))
        Assert.Equal("4", sc.SNMPResult)
    End Sub
End Class
