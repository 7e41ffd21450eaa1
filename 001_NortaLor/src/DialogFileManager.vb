' A dialog that shows the files stored on one player and lets the user delete, play or stop them
' through the shared TNETLoader instance, logging progress in a text box. Each action handler
' first registers ExtStatusTlEvent as the loader's event handler and ExtCancelRequested as the
' cancel handler, disables OK, and then calls PerformAction with an action name and a data object
' holding a one-player list. Loader events reach ExtStatusTlEvent: completion re-enables OK, and
' every other event goes to SetAutoModeMessage, which logs the message or fills the file list. The
' Cancel button raises CancelRequest, which the registered handler turns into Loader.Cancel.
Option Strict Off
Option Explicit On
Imports System.Threading
Imports CLAppUpdate


Public Class DialogFileManager

    ''' <summary>
    ''' Raised only from the Cancel button. SetCancelRequestHandler keeps at most one handler of its
    ''' own attached.
    ''' </summary>
    Public Event CancelRequest As CancelRequestHandler

    Dim mPlayerIP As String
    Dim mPlayerName As String
    Dim mInitialMessage As String
    Dim UserTitle As String
    Dim Loader As TNETLoader
    ''' <summary>
    ''' Holds the delegate last added, so that it can be removed before a new one is attached.
    ''' </summary>
    Dim lastCancelRequestHandler As CancelRequestHandler

    Public Delegate Sub CancelRequestHandler()

    ''' <summary>
    ''' Only stores the values. Load pushes them into the controls and then clears the title and
    ''' initial message.
    ''' </summary>
    Public Sub New(ByVal playerName As String, ByVal PlayerIP As String, ByVal Title As String, ByVal initialMessage As String)

        mPlayerIP = PlayerIP
        mPlayerName = playerName

        Me.UserTitle = Title
        mInitialMessage = initialMessage

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Swaps in the new handler instead of stacking it. Every action calls this, so after several
    ''' actions one Cancel click still calls Loader.Cancel only once.
    ''' </summary>
    Public Sub SetCancelRequestHandler(ByVal cancelHandler As CancelRequestHandler)
        If lastCancelRequestHandler IsNot Nothing Then
            RemoveHandler CancelRequest, lastCancelRequestHandler
        End If

        lastCancelRequestHandler = cancelHandler
        AddHandler CancelRequest, cancelHandler
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.OK


        Me.Close()

    End Sub

    ''' <summary>
    ''' Only stores the title. It changes the caption only if called before Load, because Load reads
    ''' UserTitle once and then clears it.
    ''' </summary>
    Public Sub SetTitle(ByVal title As String)
        UserTitle = title
    End Sub

    ''' <summary>
    ''' Replaces the whole log and, unlike AddMessage, is not marshalled, so it must run on the UI
    ''' thread.
    ''' </summary>
    Public Sub SetInitialMessage(ByVal msg As String)
        Me.tbMessages.Text = msg
    End Sub

    Private Delegate Sub AddMessageDelegate(ByVal msg As String)

    ''' <summary>
    ''' Can be called from the loader's thread. Invoke re-enters this method on the UI thread and
    ''' blocks the caller until the append is done.
    ''' </summary>
    Public Sub AddMessage(ByVal msg As String)

        'thread safe
        If Me.InvokeRequired Then
            Me.Invoke(New AddMessageDelegate(AddressOf AddMessage), New Object() {msg})
        Else
            If Me.tbMessages.Lines.Length > 100 Then
                Dim lines As List(Of String) = New List(Of String)()
                Dim i As Integer
                For i = 0 To Me.tbMessages.Lines.Length - 1 - 10
                    lines.Add(Me.tbMessages.Lines(i + 10))
                Next i
                Me.tbMessages.ResetText()
                Me.tbMessages.Lines = lines.ToArray()
                Me.tbMessages.AppendText(msg + vbNewLine)
            Else
                Me.tbMessages.AppendText(msg + vbNewLine)
            End If
        End If

    End Sub

    Private Delegate Sub EnableOkButtonDelegate(ByVal enabled As Boolean)

    ''' <summary>
    ''' OK and Cancel are always enabled opposite to each other, so Cancel is usable only while an
    ''' operation is running. The two picture boxes swap in the same way.
    ''' </summary>
    Public Sub EnableOKButton(ByVal enabled As Boolean)

        If Me.InvokeRequired Then
            Me.Invoke(New EnableOkButtonDelegate(AddressOf EnableOKButton), New Object() {enabled})
        Else
            Me.OK_Button.Enabled = enabled
            Me.btnCancel.Enabled = Not (enabled)

            If enabled Then
                PictureBox2.Visible = True
                PictureBox1.Visible = False
            Else
                PictureBox2.Visible = False
                PictureBox1.Visible = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Uses a caption of blanks when no title was given. The file list stays disabled, with
    ''' zero-width columns, until an ETFilesOnPlayer event arrives.
    ''' </summary>
    Private Sub DialogFileManager_Load(sender As Object, e As EventArgs) Handles Me.Load

        If mInitialMessage <> "" Then
            tbMessages.AppendText(mInitialMessage + vbNewLine)
        End If

        mInitialMessage = ""
        Me.Text = "       "
        If UserTitle <> "" Then
            Me.Text = UserTitle
        End If

        UserTitle = ""

        lblPlayerIP.Text = mPlayerIP
        lblPlayerName.Text = mPlayerName

        cbLoop.Checked = True

        EnableFilesOnPlayer(False)

        PictureBox2.Visible = False
        PictureBox1.Visible = True
    End Sub

    Private Delegate Sub SetAutoModeMessageDelegate(ByVal eo As TNETLoader.TLEventObj)

    ''' <summary>
    ''' ETState events are ignored. Messages and errors are both just logged.
    ''' </summary>
    Public Sub SetAutoModeMessage(ByVal eo As TNETLoader.TLEventObj)

        If Me.InvokeRequired Then
            Me.Invoke(New SetAutoModeMessageDelegate(AddressOf SetAutoModeMessage), New Object() {eo})
        Else
            Select Case eo.EventType
                Case TNETLoader.TLEventType.ETState

                Case TNETLoader.TLEventType.ETMessage

                    AddMessage(eo.Message)

                Case TNETLoader.TLEventType.ETError

                    AddMessage(eo.Message)

                Case TNETLoader.TLEventType.ETFilesOnPlayer
                    ' DirectCast throws if the event data is not a FilesOnPlayerData.
                    Dim data As TNETLoader.FilesOnPlayerData = DirectCast(eo.EventTypeData, TNETLoader.FilesOnPlayerData)

                    PopulateFileList(data.FilesOnPlayer)
                    lblTotalSize.Text = Utilities.FormatBigNumber(data.FilesOnPlayer.TotalFileSize())
                    ' The 1000L literal makes the multiplication Long arithmetic, so the product
                    ' is not computed in Integer.
                    lblFreeSpace.Text = Utilities.FormatBigNumber(data.FreeSpace * 1000L)
                    EnableFilesOnPlayer(True)

            End Select
        End If
    End Sub

    Private Sub RaiseCancelRequest()
        RaiseEvent CancelRequest()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        RaiseCancelRequest()

    End Sub

    ''' <summary>
    ''' Rebuilds the list from scratch as one row per file: the name, plus the formatted size as a
    ''' subitem.
    ''' </summary>
    Private Sub PopulateFileList(ByVal fl As SmartFileList)
        lvFilesOnPlayer.Items.Clear()

        If fl.Count <> 0 Then
            For Each itm As SmartFileItem In fl.List
                Dim sz As String
                sz = Utilities.FormatBigNumber(itm.Size)
                lvFilesOnPlayer.Items.Add(itm.Name).SubItems.Add(sz)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Zero column widths hide the contents while the list is disabled. Enabling restores the
    ''' columns to 70% and 29% of the list width; a width of 400 gives 280 and 116.
    ''' </summary>
    Private Sub EnableFilesOnPlayer(ByVal enable As Boolean)

        lvFilesOnPlayer.Enabled = enable
        btnClearSelected.Enabled = enable
        btnClearAll.Enabled = enable
        lblFilesOnPlayer.Enabled = enable
        cbLoop.Enabled = enable
        btnPlayAll.Enabled = enable
        btnPlaySelected.Enabled = enable
        btnStop.Enabled = enable

        If enable = False Then
            lvFilesOnPlayer.Columns(0).Width = 0
            lvFilesOnPlayer.Columns(1).Width = 0
        Else
            lvFilesOnPlayer.Columns(0).Width = CInt((lvFilesOnPlayer.Width * 70) / 100)
            lvFilesOnPlayer.Columns(1).Width = CInt((lvFilesOnPlayer.Width * 29) / 100)
        End If
    End Sub


    ''' <summary>
    ''' Asks for confirmation and refuses an empty selection before anything is sent to the player.
    ''' </summary>
    Private Sub btnClearSelected_Click(sender As Object, e As EventArgs) Handles btnClearSelected.Click

        If lvFilesOnPlayer.SelectedItems.Count = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "No Files Selected", "", MessageBoxButtons.OK)
            Return
        End If

        Dim Res As MsgBoxResult = CType(CodeProject.Dialog.MsgBox.Show(Me, "Are you sure you want to delete selected files?", "", MessageBoxButtons.YesNo), MsgBoxResult)
        If Res = MsgBoxResult.Yes Then
            RunDeleteFiles(False)
        End If

    End Sub

    ''' <summary>
    ''' Disables the action buttons but leaves the list itself enabled. Only a later ETFilesOnPlayer
    ''' event re-enables them, through EnableFilesOnPlayer(True).
    ''' </summary>
    Private Sub RunDeleteFiles(ByVal bDeleteAll As Boolean)

        Loader = TNETLoader.Instance()
        Loader.SetTLEventHandler(AddressOf ExtStatusTlEvent)
        SetCancelRequestHandler(AddressOf ExtCancelRequested)
        EnableOKButton(False)

        Dim enable As Boolean = False
        btnClearSelected.Enabled = enable
        btnClearAll.Enabled = enable
        cbLoop.Enabled = enable
        btnPlayAll.Enabled = enable
        btnPlaySelected.Enabled = enable
        btnStop.Enabled = enable

        Dim players As List(Of PlayerObj) = New List(Of PlayerObj)
        Dim delData As TNETLoader.DeleteFileData = New TNETLoader.DeleteFileData

        Dim plObj As PlayerObj = New PlayerObj(mPlayerName, mPlayerIP)
        Dim smFl As SmartFileList = New SmartFileList
        ' Only the names are read from the list. Every size is passed as 0.
        If bDeleteAll = True Then

            For Each item As ListViewItem In lvFilesOnPlayer.Items
                smFl.Add(item.Text, 0L)
            Next


        Else

            For Each itm As ListViewItem In lvFilesOnPlayer.SelectedItems
                smFl.Add(itm.Text, 0L)
            Next

        End If
        ' The files to delete travel to the loader in the player object's Tag.
        plObj.Tag = smFl

        players.Add(plObj)
        delData.players = players
        Loader.PerformAction("DELETE_FILES", delData)


    End Sub

    ''' <summary>
    ''' Uses the Loader field set by whichever action registered this handler.
    ''' </summary>
    Private Sub ExtCancelRequested()
        AddMessage("Canceling operation ...")
        Loader.Cancel()
    End Sub
    ''' <summary>
    ''' May run on the loader's thread. AddMessage and EnableOKButton both marshal themselves to the
    ''' UI thread.
    ''' </summary>
    Private Sub ExtStatusTlEvent(ByVal eo As TNETLoader.TLEventObj)
        Select Case eo.EventType
            Case TNETLoader.TLEventType.ETOperationComplete

                AddMessage(eo.Message)
                EnableOKButton(True)

            Case Else

                SetAutoModeMessage(eo)

        End Select
    End Sub

    Private Sub btnClearAll_Click(sender As Object, e As EventArgs) Handles btnClearAll.Click

        ' Unlike Clear Selected, this has no empty-list check, so an empty list sends a delete
        ' request with no files.
        Dim Res As MsgBoxResult = CType(CodeProject.Dialog.MsgBox.Show(Me, "Are you sure you want to delete ALL files?", "", MessageBoxButtons.YesNo), MsgBoxResult)
        If Res = MsgBoxResult.Yes Then
            RunDeleteFiles(True)
        End If

    End Sub

    ''' <summary>
    ''' Sends a stop request for this one player. Unlike delete, it leaves the file buttons enabled.
    ''' </summary>
    Private Sub btnStop_Click(sender As Object, e As EventArgs) Handles btnStop.Click

        Loader = TNETLoader.Instance()
        Loader.SetTLEventHandler(AddressOf ExtStatusTlEvent)
        SetCancelRequestHandler(AddressOf ExtCancelRequested)
        EnableOKButton(False)

        Dim players As List(Of PlayerObj) = New List(Of PlayerObj)
        players.Add(New PlayerObj(mPlayerName, mPlayerIP))
        Dim data As New TNETLoader.StatusData
        data.players = players
        Loader.PerformAction("STOP", data)

    End Sub

    ''' <summary>
    ''' Replays files already on the player by giving each name a "player:\" prefix and sending them
    ''' as an unnamed playlist with the DOWNLOAD action.
    ''' </summary>
    Private Sub RunPlay(ByVal bAll As Boolean, ByVal bLoop As Boolean)

        Dim files As List(Of String) = New List(Of String)
        If bAll Then
            For Each item As ListViewItem In lvFilesOnPlayer.Items
                files.Add("player:\" + item.Text)
            Next

        Else
            For Each itm As ListViewItem In lvFilesOnPlayer.SelectedItems
                files.Add("player:\" + itm.Text)
            Next

        End If
        Dim plList As PlayListObj = New PlayListObj("", files)
        Dim players As List(Of PlayerObj) = New List(Of PlayerObj)
        players.Add(New PlayerObj(mPlayerName, mPlayerIP, plList))

        Loader = TNETLoader.Instance()
        Loader.SetTLEventHandler(AddressOf ExtStatusTlEvent)

        SetCancelRequestHandler(AddressOf ExtCancelRequested)
        EnableOKButton(False)

        Dim data As New TNETLoader.DownloadData

        data.players = players
        data.serverFilePath = ""
        data.serverPort = CInt(My.Settings.httpServerPort)
        ' The server address is either left for the loader to detect or taken from the user's
        ' setting.
        If Main.IsAutoIP() Then
            data.serverIP = ""
            data.bAutoDetectServerIP = True
        Else
            data.serverIP = Main.UserIP()
            data.bAutoDetectServerIP = False
        End If

        ' serverCopyFiles is always False on this path.
        data.serverCopyFiles = False
        ' The checkbox means loop, so it is inverted to fill the do-not-loop flag.
        data.bDoNotLoop = Not (bLoop)

        Loader.PerformAction("DOWNLOAD", data)

    End Sub


    ''' <summary>
    ''' Like Clear All, this does not check for an empty list before sending the request.
    ''' </summary>
    Private Sub btnPlayAll_Click(sender As Object, e As EventArgs) Handles btnPlayAll.Click
        RunPlay(True, cbLoop.Checked)
    End Sub

    Private Sub btnPlaySelected_Click(sender As Object, e As EventArgs) Handles btnPlaySelected.Click
        If lvFilesOnPlayer.SelectedItems.Count = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "No Files Selected", "", MessageBoxButtons.OK)
            Return
        End If

        RunPlay(False, cbLoop.Checked)

    End Sub
End Class
