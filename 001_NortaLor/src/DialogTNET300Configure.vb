' A dialog that reads and sets the display resolution of players through the TNETLoader singleton.
' Callers pick a mode with PresetSinglePlayer or PresetMultiPlayer before the form loads, because
' Initialize reads those fields from the Load handler. Reading a resolution sends an SNMP get
' whose answer comes back through GetSNMPResult. Applying one calls PerformAction and reports
' progress through ExtStatusTLEvent. These callbacks may run off the UI thread, so each
' UI-updating method re-invokes itself on the form's thread. EnableActions locks the controls and
' blocks closing from the start of a request until its answer arrives.
Imports System.Threading
Imports SNMPLib
Imports CLWebServer
Public Class DialogTNET300Configure
    ''' <summary>
    ''' Starts False so FormClosing cancels any close until Initialize sets it True. After that,
    ''' EnableActions keeps it equal to the enabled state, so the dialog cannot close while a
    ''' request is pending.
    ''' </summary>
    Private mAllowClose As Boolean = False

    ''' <summary>
    ''' Wraps a player for the player combo box and remembers the last resolution text seen for it,
    ''' so switching players shows that cached text without a new query.
    ''' </summary>
    Private Class PlayerItem
        Private m_po As PlayerObj
        Private mCurrentRes As String

        Public Sub New(ByVal po As PlayerObj)
            m_po = po
            ' "?" means unknown; it is kept until a read or set succeeds.
            mCurrentRes = "?"
        End Sub

        Public Property PlayerObject() As PlayerObj
            Get
                Return m_po
            End Get
            Set(ByVal value As PlayerObj)
                m_po = value
            End Set
        End Property

        Public Property CurrentRes() As String
            Get
                Return mCurrentRes
            End Get
            Set(ByVal value As String)
                mCurrentRes = value
            End Set
        End Property

        ''' <summary>
        ''' The combo box displays this text, so each entry reads as name, then IP address.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return m_po.PlayerName & ", " & m_po.IPAddress
        End Function
    End Class

    ''' <summary>
    ''' Pairs a resolution code sent to or read from the player with the label shown in the
    ''' resolution combo box.
    ''' </summary>
    Private Class ResItem
        Private mName As String
        Private mValue As Integer

        Public Sub New(ByVal Value As Integer, ByVal Name As String)
            mName = Name
            mValue = Value
        End Sub

        Public Property Name() As String
            Get
                Return mName
            End Get
            Set(ByVal value As String)
                mName = value
            End Set
        End Property

        Public Property Value() As Integer
            Get
                Return mValue
            End Get
            Set(ByVal value As Integer)
                mValue = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>
    ''' Defaults to empty, so if PresetSinglePlayer is never called, single mode just keeps the
    ''' first player selected.
    ''' </summary>
    Private m_SelectedPlayerIP As String = ""
    Private m_players As List(Of PlayerObj)

    ''' <summary>
    ''' Makes sure the resolution list is filled only once, even if Initialize runs again on the
    ''' same form instance.
    ''' </summary>
    Private bResolutionsInitialized As Boolean = False
    ''' <summary>
    ''' Defaults to False, so a dialog with no preset call runs in single mode.
    ''' </summary>
    Private m_bMultiMode As Boolean

    Public Sub PresetSinglePlayer(ByVal selectedPlayerIP As String)
        m_SelectedPlayerIP = selectedPlayerIP
        m_bMultiMode = False
    End Sub

    Public Sub PresetMultiPlayer(ByVal players As List(Of PlayerObj))
        m_players = players
        m_bMultiMode = True
    End Sub

    ''' <summary>
    ''' Runs from the Load handler. It fills the player list in single mode, or locks the player
    ''' controls in multi mode. It then adds the resolution list and leaves no resolution chosen.
    ''' </summary>
    Private Sub Initialize()
        cbPlayer.Items.Clear()
        mAllowClose = True

        If m_bMultiMode = False Then
            Dim pdo As PlayerDataObj = PlayerDataObj.Instance
            Dim plist As List(Of PlayerObj) = pdo.GetPlayerObjList()

            For Each pi As PlayerObj In plist
                cbPlayer.Items.Add(New PlayerItem(pi))
            Next

            ' The item count acts as a Boolean here. With at least one player and no text in the
            ' box, the first player is selected.
            If cbPlayer.Text = Nothing And cbPlayer.Items.Count Then
                cbPlayer.SelectedIndex = 0
            End If

            ' The first player with the IP of PresetSinglePlayer wins; with no match, or no IP,
            ' the first entry stays selected.
            If m_SelectedPlayerIP.Length Then
                For Each pi As PlayerItem In cbPlayer.Items
                    If pi.PlayerObject.IPAddress = m_SelectedPlayerIP Then
                        cbPlayer.SelectedItem = pi
                        Exit For
                    End If
                Next
            End If
        Else
            ' In multi mode the combo box holds no items, so SelectedItem stays Nothing. The Get
            ' button and the player box are disabled because they need a single player.
            cbPlayer.Text = "<selected players>"
            cbPlayer.Enabled = False
            btnGetCurrent.Enabled = False
            Label2.Enabled = False
        End If

        cbResolution.Enabled = True


        ' Each code equals its position in the list, 0 through 68. GetResolutionText still
        ' searches by Value, so lookups would not depend on that order.
        If bResolutionsInitialized = False Then
            cbResolution.Items.Add(New ResItem(0, "VESA (1600x1200x60)"))
            cbResolution.Items.Add(New ResItem(1, "RGB (1360x768x60)"))
            cbResolution.Items.Add(New ResItem(2, "RGB (1280x1024x60)"))
            cbResolution.Items.Add(New ResItem(3, "RGB (1280x768x60)"))
            cbResolution.Items.Add(New ResItem(4, "RGB (1024x768x60)"))
            cbResolution.Items.Add(New ResItem(5, "RGB (800x600x60)"))
            cbResolution.Items.Add(New ResItem(6, "RGB (1080i50)"))
            cbResolution.Items.Add(New ResItem(7, "HDMI (1080i50)"))
            cbResolution.Items.Add(New ResItem(8, "HDMI (1080p60)"))
            cbResolution.Items.Add(New ResItem(9, "HDMI (1080i60)"))
            cbResolution.Items.Add(New ResItem(10, "HDMI (720p60)"))
            cbResolution.Items.Add(New ResItem(11, "HDMI (480p60)"))
            cbResolution.Items.Add(New ResItem(12, "HDMI (480i60)"))
            cbResolution.Items.Add(New ResItem(13, "HDMI (720p50)"))
            cbResolution.Items.Add(New ResItem(14, "HDMI (576p50)"))
            cbResolution.Items.Add(New ResItem(15, "HDMI (640x480p59)"))
            cbResolution.Items.Add(New ResItem(16, "HDMI (640x480p60)"))
            cbResolution.Items.Add(New ResItem(17, "HDMI (480p59)"))
            cbResolution.Items.Add(New ResItem(18, "HDMI (720p59)"))
            cbResolution.Items.Add(New ResItem(19, "HDMI (1080i59)"))
            cbResolution.Items.Add(New ResItem(20, "HDMI_VESA (800x600x60)"))
            cbResolution.Items.Add(New ResItem(21, "HDMI_VESA (1024x768x60)"))
            cbResolution.Items.Add(New ResItem(22, "HDMI_VESA (1280x768x60)"))
            cbResolution.Items.Add(New ResItem(23, "HDMI_VESA (1280x1024x60)"))
            cbResolution.Items.Add(New ResItem(24, "HDMI_VESA (1360x768x60)"))
            cbResolution.Items.Add(New ResItem(25, "HDMI_VESA (1600x1200x60)"))
            cbResolution.Items.Add(New ResItem(26, "HDMI (2880x240p60)"))
            cbResolution.Items.Add(New ResItem(27, "HDMI (1440x480p59)"))
            cbResolution.Items.Add(New ResItem(28, "HDMI (1440x480p60)"))
            cbResolution.Items.Add(New ResItem(29, "HDMI (1080p59)"))
            cbResolution.Items.Add(New ResItem(30, "HDMI (720x288p50)"))
            cbResolution.Items.Add(New ResItem(31, "HDMI (2880x576i50)"))
            cbResolution.Items.Add(New ResItem(32, "HDMI (2880x288p50)"))
            cbResolution.Items.Add(New ResItem(33, "HDMI (1440x576i50)"))
            cbResolution.Items.Add(New ResItem(34, "HDMI (1080p50)"))
            cbResolution.Items.Add(New ResItem(35, "HDMI (1080p23)"))
            cbResolution.Items.Add(New ResItem(36, "HDMI (1080p24)"))
            cbResolution.Items.Add(New ResItem(37, "HDMI (1080p25)"))
            cbResolution.Items.Add(New ResItem(38, "HDMI (1080p29)"))
            cbResolution.Items.Add(New ResItem(39, "HDMI (1080p30)"))
            cbResolution.Items.Add(New ResItem(40, "HDMI (2880x480p59)"))
            cbResolution.Items.Add(New ResItem(41, "HDMI (2880x480p60)"))
            cbResolution.Items.Add(New ResItem(42, "HDMI (2880x576p50)"))
            cbResolution.Items.Add(New ResItem(43, "HDMI (1080i50_1250)"))
            cbResolution.Items.Add(New ResItem(44, "HDMI (1080i100)"))
            cbResolution.Items.Add(New ResItem(45, "HDMI (720p100)"))
            cbResolution.Items.Add(New ResItem(46, "HDMI (576p100)"))
            cbResolution.Items.Add(New ResItem(47, "HDMI (576i100)"))
            cbResolution.Items.Add(New ResItem(48, "HDMI (1080i119)"))
            cbResolution.Items.Add(New ResItem(49, "HDMI (1080i120)"))
            cbResolution.Items.Add(New ResItem(50, "Component (1080p60)"))
            cbResolution.Items.Add(New ResItem(51, "Component (1080i60)"))
            cbResolution.Items.Add(New ResItem(52, "Component (720p60)"))
            cbResolution.Items.Add(New ResItem(53, "Component (480p60)"))
            cbResolution.Items.Add(New ResItem(54, "Component (480i60)"))
            cbResolution.Items.Add(New ResItem(55, "Component (720p119)"))
            cbResolution.Items.Add(New ResItem(56, "Component (720p120)"))
            cbResolution.Items.Add(New ResItem(57, "Component (480i119)"))
            cbResolution.Items.Add(New ResItem(58, "Component (480i120)"))
            cbResolution.Items.Add(New ResItem(59, "Component (480p240)"))
            cbResolution.Items.Add(New ResItem(60, "Component (1080p50)"))
            cbResolution.Items.Add(New ResItem(61, "Component (1080i50)"))
            cbResolution.Items.Add(New ResItem(62, "Component (720p50)"))
            cbResolution.Items.Add(New ResItem(63, "Component (576p50)"))
            cbResolution.Items.Add(New ResItem(64, "Component (720x288p50)"))
            cbResolution.Items.Add(New ResItem(65, "Component (2880x576i50)"))
            cbResolution.Items.Add(New ResItem(66, "Component (2880x288p50)"))
            cbResolution.Items.Add(New ResItem(67, "Component (1440x576p50)"))
            cbResolution.Items.Add(New ResItem(68, "Composite"))

            bResolutionsInitialized = True
        End If
        ' Clearing the selection can fire cbResolution_SelectedIndexChanged, which enables Apply.
        ' Apply is therefore disabled again below, after the reset.
        cbResolution.SelectedIndex = -1
        cbResolution.Text = ""

        btnApply.Enabled = False
        tbMessages.Clear()
    End Sub

    Private Delegate Sub SetSNMPResultDelegate(ByVal SNMPError As Boolean, ByVal SNMPResult As String)


    ''' <summary>
    ''' On success, it shows the label of the resolution currently chosen in the combo box rather
    ''' than anything parsed from SNMPResult. On failure, it resets the cached value to "?" and
    ''' warns the user.
    ''' </summary>
    Private Sub SetSNMPResult(ByVal SNMPError As Boolean, ByVal SNMPResult As String)
        If Me.InvokeRequired Then
            Dim d As New SetSNMPResultDelegate(AddressOf SetSNMPResult)
            Me.Invoke(d, New Object() {SNMPError, SNMPResult})
        Else
            EnableActions(True)

            Dim p = CType(cbPlayer.SelectedItem, PlayerItem)
            If SNMPError Then
                txtCurrentRes.Text = "?"
                p.CurrentRes = "?"
                CodeProject.Dialog.MsgBox.Show(Me, "Failed to set resolution!", "Player Configure", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                Dim res = CType(cbResolution.SelectedItem, ResItem)
                txtCurrentRes.Text = res.Name
                p.CurrentRes = res.Name
            End If
        End If
    End Sub

    Private Delegate Sub GetSNMPResultDelegate(ByVal SNMPError As Boolean, ByVal SNMPResult As String)

    ''' <summary>
    ''' Callback given to SNMPGetCommand. It re-enables the controls and converts the returned text
    ''' to a code. For example, "10" becomes "HDMI (720p60)", and a code missing from the list
    ''' becomes "?". The result is cached on the selected player.
    ''' </summary>
    Private Sub GetSNMPResult(ByVal SNMPError As Boolean, ByVal SNMPResult As String)
        If Me.InvokeRequired Then
            Dim d As New GetSNMPResultDelegate(AddressOf GetSNMPResult)
            Me.Invoke(d, New Object() {SNMPError, SNMPResult})
        Else
            EnableActions(True)

            Dim p = CType(cbPlayer.SelectedItem, PlayerItem)
            If SNMPError Then
                txtCurrentRes.Text = "?"
                p.CurrentRes = "?"
                AddMessage("ERROR: Unable to read resolution!")
            Else
                txtCurrentRes.Text = GetResolutionText(CInt(SNMPResult))
                AddMessage("Get resolution successful")
                p.CurrentRes = txtCurrentRes.Text
            End If

        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Controls stay disabled after this returns; they are only re-enabled when ExtStatusTLEvent
    ''' receives ETOperationComplete. Picking "HDMI (720p60)" sends NewResolution = 10.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        EnableActions(False)

        Dim dl As TNETLoader = TNETLoader.Instance
        ' The handler is registered before PerformAction so that no event from this action is
        ' missed.
        dl.SetTLEventHandler(AddressOf ExtStatusTLEvent)

        Dim r = CType(cbResolution.SelectedItem, ResItem)

        Dim p = CType(cbPlayer.SelectedItem, PlayerItem)

        Dim rd As New TNETLoader.ResolutionData
        rd.NewResolution = r.Value

        ' The action takes a list of players: the preset ones in multi mode, else only the
        ' selected one.
        Dim pl As New List(Of PlayerObj)
        If m_bMultiMode Then pl.AddRange(m_players) Else pl.Add(p.PlayerObject)
        rd.players = pl

        dl.PerformAction("SET_RESOLUTION", rd)
    End Sub

    Private Sub DialogTNET300Configure_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Initialize()
    End Sub

    Private Sub btnGetCurrent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetCurrent.Click
        ' Without a selected player there is nothing to query. In multi mode the button is
        ' disabled anyway.
        If cbPlayer.SelectedIndex < 0 Then
            Exit Sub
        End If
        EnableActions(False)

        Dim dl As TNETLoader = TNETLoader.Instance

        Dim p = CType(cbPlayer.SelectedItem, PlayerItem)
        ' Port 161 is the standard SNMP agent port. The answer arrives later through
        ' GetSNMPResult, which re-enables the controls.
        dl.SNMPGetCommand(p.PlayerObject.IPAddress, 161, "enterprises.technovare.tnet300.monitor.videoDisplayResolution.0", AddressOf GetSNMPResult)
        AddMessage("Getting resolution for " & p.PlayerObject.PlayerName & "(" & p.PlayerObject.IPAddress & ") ...")
    End Sub

    ''' <summary>
    ''' Linear search of the resolution list by code. Returns "?" when no entry matches.
    ''' </summary>
    Private Function GetResolutionText(ByVal code As Integer) As String
        For Each r As ResItem In cbResolution.Items
            If r.Value = code Then
                Return r.Name
            End If
        Next
        Return "?"
    End Function

    ''' <summary>
    ''' Shows the cached value for the newly selected player; no request is sent to the player.
    ''' </summary>
    Private Sub cbPlayer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPlayer.SelectedIndexChanged
        Dim p = CType(cbPlayer.SelectedItem, PlayerItem)
        txtCurrentRes.Text = p.CurrentRes
    End Sub

    Private Delegate Sub EnableActionsDelegate(ByVal enable As Boolean)

    ''' <summary>
    ''' Apply is enabled only when a resolution is selected, so re-enabling after a request never
    ''' lets an empty selection be applied. In multi mode the player controls stay off whatever the
    ''' value of enable. mAllowClose follows enable, so the form cannot close while a request is
    ''' running.
    ''' </summary>
    Private Sub EnableActions(ByVal enable As Boolean)
        If Me.InvokeRequired Then
            Dim d As New EnableActionsDelegate(AddressOf EnableActions)
            Me.Invoke(d, New Object() {enable})
        Else
            cbResolution.Enabled = enable

            If IsNothing(cbResolution.SelectedItem) Then
                btnApply.Enabled = False
            Else
                btnApply.Enabled = enable
            End If
            btnCancel.Enabled = enable
            If m_bMultiMode Then
                cbPlayer.Enabled = False
                btnGetCurrent.Enabled = False
            Else
                btnGetCurrent.Enabled = enable
                cbPlayer.Enabled = enable
            End If
            mAllowClose = enable
            If enable = False Then
                Cursor = Cursors.WaitCursor
            Else
                Cursor = Cursors.Default
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any change of resolution selection enables Apply, including clearing the selection, which is
    ''' why Initialize disables Apply after clearing.
    ''' </summary>
    Private Sub cbResolution_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbResolution.SelectedIndexChanged
        btnApply.Enabled = True
    End Sub

    Private Delegate Sub AddMessageDelegate(ByVal msg As String)

    ''' <summary>
    ''' Public and thread-safe, so loader callbacks can log directly. It keeps the log near 100
    ''' lines by dropping the oldest 10 once the count goes over 100.
    ''' </summary>
    Public Sub AddMessage(ByVal msg As String)
        If Me.InvokeRequired Then
            Dim d As New AddMessageDelegate(AddressOf AddMessage)
            Me.Invoke(d, New Object() {msg})
        Else
            If tbMessages.Lines.Length > 100 Then  'Remove first 10 lines
                Dim newlines As New List(Of String)
                For i As Integer = 0 To tbMessages.Lines.Length - 1 - 10
                    newlines.Add(tbMessages.Lines(i + 10))
                Next
                tbMessages.ResetText()
                tbMessages.Lines = newlines.ToArray()
                tbMessages.AppendText(msg & vbCrLf)
            Else
                tbMessages.AppendText(msg & vbCrLf)
            End If


        End If
    End Sub

    Private Delegate Sub SetCurrentResDelegate(ByVal res As Integer)

    ''' <summary>
    ''' Thread-safe update of the displayed resolution from a numeric code. It is called when the
    ''' loader reports ETResolutionSet.
    ''' </summary>
    Public Sub SetCurrentRes(ByVal res As Integer)
        If Me.InvokeRequired Then
            Dim d As New SetCurrentResDelegate(AddressOf SetCurrentRes)
            Me.Invoke(d, New Object() {res})
        Else
            txtCurrentRes.Text = GetResolutionText(res)

            ' Multi mode has no selected player to cache it for.
            Dim p = CType(cbPlayer.SelectedItem, PlayerItem)
            If p IsNot Nothing Then p.CurrentRes = txtCurrentRes.Text
        End If

    End Sub

    ''' <summary>
    ''' Focus starts on Cancel, not on a combo box, so a stray keystroke does not change the player
    ''' or the resolution.
    ''' </summary>
    Private Sub DialogTNET300Configure_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        btnCancel.Focus()
    End Sub

    Private Sub DialogTNET300Configure_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        btnCancel.Focus()
    End Sub

    ''' <summary>
    ''' Receives every event from the loader after btnApply_Click registers it. Everything it calls
    ''' marshals to the UI thread itself, so it can run on any thread.
    ''' </summary>
    Private Sub ExtStatusTLEvent(ByVal eo As TNETLoader.TLEventObj)
        ' Only the completion event re-enables the controls and allows the form to close again.
        If eo.EventType = TNETLoader.TLEventType.ETOperationComplete Then
            AddMessage(eo.Message)
            AddMessage("Please wait for about 30 seconds while player restarts")
            EnableActions(True)
        ElseIf eo.EventType = TNETLoader.TLEventType.ETResolutionSet Then
            Dim rd = CType(eo.EventTypeData, TNETLoader.ResolutionData)
            SetCurrentRes(rd.NewResolution)
        Else
            AddMessage(eo.Message)
        End If
    End Sub

    ''' <summary>
    ''' Blocks every close, including the Cancel button and the window close box, while mAllowClose
    ''' is False.
    ''' </summary>
    Private Sub DialogTNET300Configure_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If mAllowClose = False Then
            e.Cancel = True
        End If
    End Sub
End Class
