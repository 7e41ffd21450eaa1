''' <summary>
''' Shows the live status of one player, identified by the name and address given to the
''' constructor, and lets the user delete files stored on it. Values from the constructor are held
''' in fields and copied into the controls during Load. Loader events, which may arrive on other
''' threads, go through SetAutoModeMessage and AddMessage; both re-invoke themselves on the UI
''' thread before touching controls. A delete builds a file list from the list view, subscribes this
''' dialog to the loader singleton and starts the action. The completion event then re-enables OK,
''' while the Cancel button raises CancelRequest to stop the loader.
''' </summary>
Public Class DialogExtendedStatus

    ''' <summary>
    ''' Values are only stored here and applied in Load, so they can be set before the controls
    ''' exist.
    ''' </summary>
    Public Sub New(ByVal playerName As String, ByVal PlayerIP As String, _
                   ByVal Title As String, ByVal initialMessage As String)

        mPlayerIP = PlayerIP
        mPlayerName = playerName
        UserTitle = Title
        mInitialMessage = initialMessage

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Public Delegate Sub CancelRequestHandler()

    Public Event CancelRequest As CancelRequestHandler

    ''' <summary>
    ''' Unsubscribes the handler passed on the previous call before adding the new one, so repeated
    ''' deletes leave one subscription from this method; handlers added elsewhere are not tracked.
    ''' </summary>
    Public Sub SetCancelRequestHandler(ByVal cancelHandler As CancelRequestHandler)
        If lastCancelRequestHandler IsNot Nothing Then
            RemoveHandler CancelRequest, lastCancelRequestHandler
        End If
        lastCancelRequestHandler = cancelHandler
        AddHandler CancelRequest, cancelHandler
    End Sub


    Private mPlayerIP As String
    Private mPlayerName As String

    Private mInitialMessage As String
    Private UserTitle As String
    Private Loader As TNETLoader
    Private lastCancelRequestHandler As CancelRequestHandler

    Private Delegate Sub AddMessageDelegate(ByVal msg As String)
    Private Delegate Sub EnableOkButtonDelegate(ByVal enabled As Boolean)
    Private Delegate Sub SetAutoModeMessageDelegate(ByVal eo As TNETLoader.TLEventObj)

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Load reads UserTitle and then clears it, so this only has an effect when called before the
    ''' form loads.
    ''' </summary>
    Public Sub SetTitle(ByVal title As String)
        UserTitle = title
    End Sub
    ''' <summary>
    ''' Unlike the constructor's message, this writes the text box at once and replaces all of its
    ''' text.
    ''' </summary>
    Public Sub SetInitialMessage(ByVal msg As String)
        tbMessages.Text = msg
    End Sub


    Public Sub AddMessage(ByVal msg As String)
        If Me.InvokeRequired Then
            Dim d As New AddMessageDelegate(AddressOf AddMessage)
            Me.Invoke(d, New Object() {msg})
        Else
            'Lines are 0 based
            If tbMessages.Lines.Length > 100 Then
                Dim s As New List(Of String)
                For i = 0 To tbMessages.Lines.Length - 1 - 10
                    s.Add(tbMessages.Lines(i + 10))
                Next
                tbMessages.ResetText()
                tbMessages.Lines = s.ToArray
                tbMessages.AppendText(msg & ControlChars.NewLine)
            Else
                tbMessages.AppendText(msg & ControlChars.NewLine)
            End If
        End If
    End Sub

    ''' <summary>
    ''' OK and Cancel are always set to opposite states, and the two pictures swap with them.
    ''' </summary>
    Public Sub EnableOKButton(ByVal enabled As Boolean)
        If Me.InvokeRequired Then
            Dim d As New EnableOkButtonDelegate(AddressOf EnableOKButton)
            Me.Invoke(d, New Object() {enabled})
        Else
            OK_Button.Enabled = enabled
            btnCancel.Enabled = Not enabled
            If enabled Then
                PictureBox2.Visible = True
                PictureBox1.Visible = False
            Else
                PictureBox2.Visible = False
                PictureBox1.Visible = True
            End If
        End If
    End Sub

    Private Sub DialogExtendedStatus_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If mInitialMessage <> "" Then
            tbMessages.AppendText(mInitialMessage & ControlChars.NewLine)
        End If
        mInitialMessage = ""

        ' A run of spaces stands in as the caption when no title was supplied.
        Me.Text = "       "
        If UserTitle <> "" Then
            Me.Text = UserTitle
        End If
        UserTitle = ""

        lblPlayerIP.Text = mPlayerIP
        lblPlayerName.Text = mPlayerName

        ' The status group and file controls stay disabled until the first matching loader event
        ' enables them.
        GroupBox1.Enabled = False
        tbLastUpdated.Enabled = False
        tbCurrentFile.Enabled = False
        tbTemplate.Enabled = False
        EnableFilesOnPlayer(False)
        PictureBox2.Visible = False
        PictureBox1.Visible = True
    End Sub

    ''' <summary>
    ''' Every event type ends by logging its message; some types also update the state text, icon
    ''' and file list.
    ''' </summary>
    Public Sub SetAutoModeMessage(ByVal eo As TNETLoader.TLEventObj)
        If Me.InvokeRequired Then
            Dim d As New SetAutoModeMessageDelegate(AddressOf SetAutoModeMessage)
            Me.Invoke(d, New Object() {eo})
        Else
            Select Case eo.EventType
                Case TNETLoader.TLEventType.ETPlayerStatus
                    Dim ps As TNETLoader.PlayerStatus
                    ps = DirectCast(eo.EventTypeData, TNETLoader.PlayerStatus)
                    If ps.VideoPlaying Then
                        tbCurrentFile.Text = ps.VideoFile
                    Else
                        tbCurrentFile.Text = "<not playing>"
                    End If
                    If ps.BrowserPlaying Then
                        tbTemplate.Text = ps.BrowserURL
                    Else
                        tbTemplate.Text = "<not playing>"
                    End If

                    ' The four branches cover every combination of the two flags; only the case
                    ' with neither playing shows the warning icon.
                    If (Not ps.VideoPlaying) And (Not ps.BrowserPlaying) Then
                        tbState.Text = "Video is not playing, template not shown"
                        SetStatePicture("warn")
                    ElseIf (Not ps.VideoPlaying) And (ps.BrowserPlaying) Then
                        tbState.Text = "Video is not playing, template is shown"
                        SetStatePicture("okay")
                    ElseIf (ps.VideoPlaying) And (ps.BrowserPlaying) Then
                        tbState.Text = "Video is playing, template is shown"
                        SetStatePicture("okay")
                    ElseIf (ps.VideoPlaying) And (Not ps.BrowserPlaying) Then
                        tbState.Text = "Video is playing, no template"
                        SetStatePicture("okay")
                    End If

                    tbLastUpdated.Text = eo.TimeStamp
                    GroupBox1.Enabled = True
                    tbLastUpdated.Enabled = True
                    tbCurrentFile.Enabled = True
                    tbTemplate.Enabled = True

                ' This type only reaches the log call after the Select.
                Case TNETLoader.TLEventType.ETMessage
                    'do nothing
                Case TNETLoader.TLEventType.ETError
                    tbState.Text = "Communication error"
                    SetStatePicture("critical")
                    GroupBox1.Enabled = True

                Case TNETLoader.TLEventType.ETFilesOnPlayer
                    Dim fp As TNETLoader.FilesOnPlayerData
                    fp = DirectCast(eo.EventTypeData, TNETLoader.FilesOnPlayerData)
                    PopulateFileList(fp.FilesOnPlayer)
                    lblTotalSize.Text = Utilities.FormatBigNumber(fp.FilesOnPlayer.TotalFileSize())
                    ' Free space is scaled by 1000 in Long arithmetic before formatting.
                    lblFreeSpace.Text = Utilities.FormatBigNumber(fp.FreeSpace * 1000L)
                    EnableFilesOnPlayer(True)

                Case TNETLoader.TLEventType.ETState
                    ' The message is expected as "icon|text", for example "okay|Running", which
                    ' shows "Running" with the okay icon. Any other number of parts, such as
                    ' "a|b|c", falls back to the warning text and icon.
                    Dim sp() As String = (eo.Message).Split(New Char() {"|"c})
                    If sp.Length = 2 Then
                        tbState.Text = sp(1)
                        SetStatePicture(sp(0))
                    Else
                        tbState.Text = "video may not be playing, unknown state"
                        SetStatePicture("warn")
                    End If

            End Select

            ' This code already runs on the UI thread here, so AddMessage appends without
            ' re-invoking.
            AddMessage(eo.Message)
        End If
    End Sub

    Private Sub RaiseCancelRequest()
        RaiseEvent CancelRequest()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        RaiseCancelRequest()
    End Sub

    ''' <summary>
    ''' Unknown strings get the same image index as "warn".
    ''' </summary>
    Private Sub SetStatePicture(ByVal stateString As String)
        Select Case stateString
            Case "okay"
                pbState.Image = imgListStates.Images(3)
            Case "warn"
                pbState.Image = imgListStates.Images(1)
            Case "critical"
                pbState.Image = imgListStates.Images(2)
            Case Else
                pbState.Image = imgListStates.Images(1)
        End Select
    End Sub

    ''' <summary>
    ''' The list is cleared first, so each event replaces the shown files rather than adding to
    ''' them.
    ''' </summary>
    Private Sub PopulateFileList(ByVal fl As SmartFileList)
        Dim sizeStr As String = ""
        lvFilesOnPlayer.Items.Clear()
        If fl.Count <> 0 Then
            For Each sfi As SmartFileItem In fl.List
                sizeStr = Utilities.FormatBigNumber(sfi.Size)
                lvFilesOnPlayer.Items.Add(sfi.Name).SubItems.Add(sizeStr)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Disabling collapses both columns to zero width. Enabling splits the control width 70/29, for
    ''' example 400 pixels gives 280 and 116.
    ''' </summary>
    Private Sub EnableFilesOnPlayer(ByVal enable As Boolean)
        lvFilesOnPlayer.Enabled = enable
        btnClearSelected.Enabled = enable
        btnClearAll.Enabled = enable
        lblFilesOnPlayer.Enabled = enable
        If Not enable Then
            lvFilesOnPlayer.Columns(0).Width = 0
            lvFilesOnPlayer.Columns(1).Width = 0
        Else
            lvFilesOnPlayer.Columns(0).Width = CInt(lvFilesOnPlayer.Width * 70 / 100)
            lvFilesOnPlayer.Columns(1).Width = CInt(lvFilesOnPlayer.Width * 29 / 100)
        End If
    End Sub

    ''' <summary>
    ''' Stops with a message when nothing is selected.
    ''' </summary>
    Private Sub btnClearSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSelected.Click
        If lvFilesOnPlayer.SelectedItems.Count = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "No Files Selected", "", MessageBoxButtons.OK)
            Exit Sub
        End If
        RunDeleteFiles(False)
    End Sub


    ''' <summary>
    ''' Loader events are routed to this dialog and the cancel handler is registered before the
    ''' action starts, so progress and cancel requests reach this instance. OK is disabled, which
    ''' enables Cancel for the length of the operation.
    ''' </summary>
    Private Sub RunDeleteFiles(ByVal bDeleteAll As Boolean)
        Loader = TNETLoader.Instance()

        Loader.SetTLEventHandler(AddressOf ExtStatusTlEvent)

        Me.SetCancelRequestHandler(AddressOf ExtCancelRequested)
        EnableOKButton(False)
        btnClearSelected.Enabled = False
        btnClearAll.Enabled = False

        Dim listPlayers As New List(Of PlayerObj)
        Dim file_list As SmartFileList
        Dim dfd As New TNETLoader.DeleteFileData

        Dim po As New PlayerObj(mPlayerName, mPlayerIP)

        file_list = New SmartFileList

        If bDeleteAll Then
            For Each lvi As ListViewItem In lvFilesOnPlayer.Items
                ' Only names are taken from the list view; each size is passed as zero.
                file_list.Add(lvi.Text, 0L)
            Next
        Else
            For Each lvi As ListViewItem In lvFilesOnPlayer.SelectedItems
                file_list.Add(lvi.Text, 0L)
            Next
        End If
        ' The file list travels to the loader in the player object's Tag, inside a one-player
        ' list.
        po.Tag = file_list
        listPlayers.Add(po)
        dfd.players = listPlayers

        Loader.PerformAction("DELETE_FILES", dfd)
    End Sub

    Private Sub ExtLoaderStatusUpdate(ByVal message As String)

    End Sub
    ''' <summary>
    ''' The error flag is not used here; the message is logged and OK is re-enabled, which turns
    ''' Cancel off.
    ''' </summary>
    Private Sub ExtLoaderComplete(ByVal err As Boolean, ByVal message As String)
        AddMessage(message)
        EnableOKButton(True)
    End Sub
    ''' <summary>
    ''' Relies on Loader having been set by RunDeleteFiles, which is where this handler is
    ''' registered.
    ''' </summary>
    Private Sub ExtCancelRequested()
        AddMessage("Canceling operation ...")
        Loader.Cancel()
    End Sub
    ''' <summary>
    ''' Completion events end the operation; all other events update the status display.
    ''' </summary>
    Private Sub ExtStatusTlEvent(ByVal eo As TNETLoader.TLEventObj)
        If eo.EventType = TNETLoader.TLEventType.ETOperationComplete Then
            ExtLoaderComplete(CType(eo.EventTypeData, TNETLoader.CompleteStatus).errorCount <> 0, eo.Message)
        Else
            SetAutoModeMessage(eo)
        End If
    End Sub

    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        Dim answer As MsgBoxResult
        ' Only a Yes answer starts deleting every listed file.
        answer = CType(CodeProject.Dialog.MsgBox.Show(Me, "Are you sure you want to delete ALL files?", "", MessageBoxButtons.YesNo), MsgBoxResult)
        If answer = MsgBoxResult.Yes Then RunDeleteFiles(True)
    End Sub
End Class
