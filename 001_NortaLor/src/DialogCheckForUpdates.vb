''' <summary>
''' Runs a remote update check when the dialog loads and shows the result. Load builds a query URL
''' from settings and the product version with its dots removed, then starts the checker. The
''' UpdateCompleted handler moves back to the UI thread and fills in the labels. mAllowClose, set
''' through EnableItems, makes FormClosing refuse to close the dialog until a result has arrived.
''' </summary>
Public Class DialogCheckForUpdates
    Private mUC As CLAppUpdate.UpdateChecker
    ''' <summary>
    ''' Stays False from load until CheckUpdateComplete calls EnableItems(True), so FormClosing
    ''' refuses every close before then.
    ''' </summary>
    Private mAllowClose As Boolean = False

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' mUC is created in Load, which runs before the buttons can be clicked.
        mUC.CancelCheckUpdate()
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub DialogCheckForUpdates_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EnableItems(False)
        lblResult.Text = ""
        LinkLabel1.Text = ""
        tbDescription.Text = ""
        lblVersions.Text = ""
        lblResult.Text = "Checking for updates ..."

        Dim vers As String = Application.ProductVersion
        vers = vers.Replace(".", "")

        Dim url As String = My.Settings.UpdateAddress & "/update.php?v=" & vers & "&id=" & My.Settings.UpdateID
        mUC = New CLAppUpdate.UpdateChecker
        ' The handler is attached before the start call, so a completion raised during
        ' StartCheckUpdate still reaches it.
        AddHandler mUC.UpdateCompleted, AddressOf CheckUpdateComplete
        mUC.StartCheckUpdate(url)
    End Sub
    Private Delegate Sub CheckUpdateCompleteDelegate(ByVal r As CLAppUpdate.UpdateChecker.UpdateResult)
    Public Sub CheckUpdateComplete(ByVal r As CLAppUpdate.UpdateChecker.UpdateResult)
        ' The checker may raise its event on another thread; Invoke re-runs this method on the UI
        ' thread with the same result.
        If Me.InvokeRequired Then
            Me.Invoke(New CheckUpdateCompleteDelegate(AddressOf CheckUpdateComplete), New Object() {r})
            Exit Sub
        End If

        lblResult.Text = ""
        LinkLabel1.Text = ""
        tbDescription.Text = ""
        lblVersions.Text = ""

        If Not r.gotError Then
            Dim vers As String = Application.ProductVersion
            vers = vers.Replace(".", "")
            Dim u As CLAppUpdate.update = r.updateObj
            If u.update_available Then
                lblResult.Text = "Update available! Go to link below for update."
                LinkLabel1.Text = u.installer
                Dim i As Integer = u.description.IndexOf(vbCrLf)
                tbDescription.Text = u.description

                lblVersions.Text = "Current version: " & vers & "   New version: " & u.update_version
            Else
                lblResult.Text = "No update available."
                lblVersions.Text = "Current version: " & vers
            End If
        Else
            lblResult.Text = "Update connection error"
            MsgBox("Update link error")
        End If
        ' This runs after both success and error, so OK and closing always become available once a
        ' result arrives.
        EnableItems(True)

    End Sub
    Private Sub EnableItems(ByVal enable As Boolean)
        chkbEnableUpdate.Enabled = enable
        OK_Button.Enabled = enable
        mAllowClose = enable
    End Sub
    Private Sub DialogCheckForUpdates_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Not mAllowClose Then
            e.Cancel = True
        End If

    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        If (e.Button = MouseButtons.Left) Then
            UseHyperlink()
        End If
    End Sub
    Private Sub UseHyperlink()
        Try
            If (LinkLabel1.Links.Count > 0) Then
                Dim address As String = LinkLabel1.Text

                Dim link As Uri = Nothing
                ' Only absolute http or https addresses are opened; any other text is ignored
                ' without a message.
                If Uri.TryCreate(address, UriKind.Absolute, link) AndAlso _
                   (link.Scheme = Uri.UriSchemeHttp OrElse link.Scheme = Uri.UriSchemeHttps) Then
                    Process.Start(link.AbsoluteUri)
                End If
            End If

        Catch ex As Exception
            ' Any failure is rethrown as ArgumentException, with the original exception kept as
            ' the inner one.
            Throw New ArgumentException("Link error!", ex)
        End Try
    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        Clipboard.SetDataObject(LinkLabel1.Text)
    End Sub
End Class
