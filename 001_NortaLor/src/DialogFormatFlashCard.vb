' Formats the Compact Flash card of a player chosen by IP address and shows the progress. On load,
' the combo box is filled from the PlayerDataObj list, and the player whose IP matches
' SelectedPlayerIP is preselected. Start asks for confirmation, checks the IP and locks the
' controls. DoFormat then registers ExtStatusTlEvent with the TNETLoader singleton and requests
' FORMAT_MEDIA. Loader events go through HandleTLEvent on the UI thread, which turns them into log
' text and progress and unlocks the controls when the operation completes.
Imports System.Data.SqlClient
Imports System.Xml
Imports TLP
Imports CodeProject.Dialog
Imports System.Math
Imports MIBLib
Imports Microsoft.Win32
Imports System.Deployment.Application
Imports Tulip

Public Class DialogFormatFlashCard


    ''' <summary>
    ''' Read only by Initialize during Load, so it must be set before the form is shown; an empty
    ''' value means no preselection.
    ''' </summary>
    Private m_SelectedPlayerIP As String = ""

    ''' <summary>
    ''' Assigned only in DoFormat; the Stop button is enabled only after DoFormat has run, so Loader
    ''' is set whenever Stop is clicked.
    ''' </summary>
    Private Loader As TNETLoader

    Public Property SelectedPlayerIP() As String
        Get
            Return m_SelectedPlayerIP
        End Get
        Set(ByVal value As String)
            m_SelectedPlayerIP = value
        End Set
    End Property

    Private Sub Initialize()

        cbPlayer.Items.Clear()

        Dim pd As PlayerDataObj
        pd = PlayerDataObj.Instance
        Dim players As Generic.List(Of PlayerObj) = pd.GetPlayerObjList
        For Each po As PlayerObj In players
            cbPlayer.Items.Add(New PlayerItem(po))
        Next

        ' Comparing with Nothing through = treats it as an empty string, and a nonzero Count
        ' converts to True, so the first player is picked when the box is empty and the list has
        ' entries.
        If cbPlayer.Text = Nothing And cbPlayer.Items.Count Then
            cbPlayer.SelectedIndex = 0
        End If

        If m_SelectedPlayerIP.Length Then
            ' The first item whose IP matches wins; if none matches, the earlier selection stays.
            For Each pi As PlayerItem In cbPlayer.Items
                If pi.PlayerObject.IPAddress = m_SelectedPlayerIP Then
                    cbPlayer.SelectedItem = pi
                    Exit For
                End If
            Next
        End If

        ProgressBar1.Value = 0

        btnStopFormat.Enabled = False

    End Sub

    Private Sub DialogFormatFlashCard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Initialize()
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Help.ShowHelp(Me, My.Forms.Main.HelpProvider1.HelpNamespace, HelpNavigator.Topic, "tools_format_cf_card.htm")
    End Sub

    Private Sub btnStartFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartFormat.Click

        Dim dr As DialogResult = MsgBox.Show(Me, "You are about to format the Compact Flash Card. This will erase any data that is on the card! Click yes to proceed.", "", MessageBoxButtons.YesNo)
        If dr = Windows.Forms.DialogResult.No Then
            Exit Sub
        End If

        ' The combo text is checked rather than the selected item, so a typed IP that is not in
        ' the list is also accepted.
        If Not Utilities.ValidateIPAddress(cbPlayer.Text) Then
            MsgBox.Show(Me, "Please select or enter valid IP address in form nnn.nnn.nnn.nnn", "", MessageBoxButtons.OK)
            Exit Sub
        End If

        ' The controls stay locked until an ETOperationComplete event restores them.
        btnStartFormat.Enabled = False
        btnStopFormat.Enabled = True
        btnExit.Enabled = False
        cbPlayer.Enabled = False

        DoFormat()
    End Sub

    Private Sub DoFormat()

        Loader = TNETLoader.Instance
        Loader.SetTLEventHandler(AddressOf ExtStatusTlEvent)

        Dim fmd As New TNETLoader.FormatMediaData

        fmd.PlayerIP = cbPlayer.Text
        Loader.PerformAction("FORMAT_MEDIA", fmd)

    End Sub

    Private Delegate Sub AddMessageDelegate(ByVal msg As String)

    ''' <summary>
    ''' May be called from any thread; Invoke blocks the caller until the UI thread has appended the
    ''' text. AppendText adds no line break, so callers include vbCrLf themselves.
    ''' </summary>
    Public Sub AddMessage(ByVal msg As String)

        If Me.InvokeRequired Then
            Dim d As New AddMessageDelegate(AddressOf AddMessage)
            Me.Invoke(d, New Object() {msg})
        Else
            ' when the message window exceeds 1000 lines, drop the oldest 10 lines
            If Me.tbMessages.Lines.Length > 1000 Then
                Dim ll As New Generic.List(Of String)
                For q As Integer = 0 To Me.tbMessages.Lines.Length - 1 - 10
                    ll.Add(Me.tbMessages.Lines(q + 10))
                Next
                Me.tbMessages.ResetText()
                Me.tbMessages.Lines = ll.ToArray
                Me.tbMessages.AppendText(msg)
            Else
                Me.tbMessages.AppendText(msg)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Counts the ".." marks on the current log line; on the 26th mark the count passes 25, a line
    ''' break is written and the count resets.
    ''' </summary>
    Dim chirpcount As Integer = 0

    Private Delegate Sub HandleTLEvent_Delegate(ByVal eo As TNETLoader.TLEventObj)

    Private Sub HandleTLEvent(ByVal eo As TNETLoader.TLEventObj)

        If Me.InvokeRequired Then
            Dim d As New HandleTLEvent_Delegate(AddressOf HandleTLEvent)
            Me.Invoke(d, New Object() {eo})
        Else
            ' ETPlayerStatus, ETFilesOnPlayer and ETState events are ignored here.
            Select Case eo.EventType

                Case TNETLoader.TLEventType.ETPlayerStatus

                Case TNETLoader.TLEventType.ETMessage

                    ' The Contains checks run in order and the first match exits, so only one
                    ' branch handles a message.
                    If eo.Message.Contains("Waiting for format to start") Then
                        AddMessage("Waiting for format to start" & vbCrLf)
                        chirpcount = 0
                        Exit Sub
                    End If

                    If eo.Message.Contains("Still waiting") Then
                        AddMessage("..")
                        chirpcount = chirpcount + 1
                        If chirpcount > 25 Then
                            AddMessage(vbCrLf)
                            chirpcount = 0
                        End If
                        Exit Sub
                    End If

                    If eo.Message.Contains("Format started") Then
                        AddMessage(vbCrLf & "Format started" & vbCrLf)
                        chirpcount = 0
                        ProgressBar1.Value = 2
                        Exit Sub
                    End If

                    If eo.Message.Contains("Formatting in progress") Then
                        AddMessage("..")
                        chirpcount = chirpcount + 1
                        If chirpcount > 25 Then
                            AddMessage(vbCrLf)
                            chirpcount = 0
                        End If

                        ' find the percent value
                        Dim q As Integer = eo.Message.IndexOf("%")
                        Dim r As Integer = Convert.ToInt32(eo.Message.Substring(q + 1))
                        If r = 0 Then
                            ProgressBar1.Value = 2
                        Else
                            ProgressBar1.Value = r

                        End If
                        Exit Sub
                    End If

                    ' Any other message is logged verbatim on its own line.
                    AddMessage(eo.Message & vbCrLf)

                Case TNETLoader.TLEventType.ETError

                    AddMessage(eo.Message & vbCrLf)

                Case TNETLoader.TLEventType.ETFilesOnPlayer

                Case TNETLoader.TLEventType.ETState

                Case TNETLoader.TLEventType.ETOperationComplete

                    ' Restores the controls to their state before Start; the progress bar keeps
                    ' its last value.
                    AddMessage(vbCrLf & eo.Message & vbCrLf)

                    btnStartFormat.Enabled = True
                    btnStopFormat.Enabled = False
                    btnExit.Enabled = True
                    cbPlayer.Enabled = True

            End Select
        End If

    End Sub

    Private Sub ExtStatusTlEvent(ByVal eo As TNETLoader.TLEventObj)
        HandleTLEvent(eo)
    End Sub

    Private Sub btnStopFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStopFormat.Click
        ' Cancel is only a request; the controls stay locked until the loader reports
        ' ETOperationComplete.
        AddMessage(vbCrLf & "Canceling operation ..." & vbCrLf)
        Loader.Cancel()
    End Sub

    ''' <summary>
    ''' Wraps a PlayerObj so the combo box shows its IP address, which makes cbPlayer.Text the IP
    ''' that DoFormat sends.
    ''' </summary>
    Private Class PlayerItem

        Private m_po As PlayerObj
        Public Sub New(ByVal po As PlayerObj)
            m_po = po
        End Sub

        Public Property PlayerObject() As PlayerObj
            Get
                Return m_po
            End Get
            Set(ByVal value As PlayerObj)
                m_po = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return m_po.IPAddress
        End Function

        Private mCurrentRes As String


    End Class

End Class
