''' <summary>
''' Shows a running text log for work done elsewhere and lets the caller react to a cancel click.
''' Title and initial message are set before showing, used once on load, then cleared. AddMessage
''' and EnableOKButton re-run themselves on the UI thread through Invoke, so background threads may
''' call them. Cancel only raises CancelRequest, while OK closes the dialog.
''' </summary>
Public Class DialogStatus

    Public Delegate Sub CancelRequestHandler()
    Public Event CancelRequest As CancelRequestHandler
    Dim lastCancelRequestHandler As CancelRequestHandler
    Private InitialMessage As String
    Private UserTitle As String

    Public Sub SetCancelRequestHandler(cancelHandler As CancelRequestHandler)
        ' Removing the previous handler first keeps at most one subscriber registered through this
        ' method.
        If (lastCancelRequestHandler <> Nothing) Then
            RemoveHandler CancelRequest, lastCancelRequestHandler
        End If
        lastCancelRequestHandler = cancelHandler
        AddHandler CancelRequest, cancelHandler
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Public Sub SetTitle(title As String)
        UserTitle = title
    End Sub

    Public Sub SetInitialMessage(msg As String)
        InitialMessage = msg
    End Sub

    Private Delegate Sub AddMessageDelegate(msg As String, NoCR As Boolean)
    Public Sub AddMessage(msg As String, Optional NoCR As Boolean = False)


        If Me.InvokeRequired Then
            ' Invoke blocks the calling thread until the text is appended.
            Me.Invoke(New AddMessageDelegate(AddressOf AddMessage), New Object() {msg, NoCR})
        Else
            If (NoCR) Then
                TextBox1.AppendText(msg)
            Else
                TextBox1.AppendText(msg + vbNewLine)
            End If

        End If
    End Sub

    Private Delegate Sub EnableOkButtonDelegate(enabled As Boolean)
    Public Sub EnableOKButton(enabled As Boolean)

        If Me.InvokeRequired Then
            Me.Invoke(New EnableOkButtonDelegate(AddressOf EnableOKButton), New Object() {enabled})
        Else
            Me.OK_Button.Enabled = enabled
            ' Cancel is always the opposite of OK, so OK can close the dialog and Cancel raises
            ' the event.
            Me.btnCancel.Enabled = Not enabled
            ' These pictures are swapped for either value of enabled.
            Me.PictureBox2.Visible = True
            Me.PictureBox1.Visible = False
        End If
    End Sub

    Private Sub DialogStatus_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        TextBox1.Text = ""
        If (InitialMessage <> "") Then
            TextBox1.AppendText(InitialMessage + vbNewLine)
        End If
        ' Clearing it means a later showing repeats the message only if it is set again.
        InitialMessage = ""
        Me.Text = "       "
        If (UserTitle <> "") Then
            Me.Text = UserTitle
        End If
        UserTitle = ""
        Me.PictureBox2.Visible = False
        Me.PictureBox1.Visible = True

    End Sub

    Private Sub RaiseCancelRequest()
        RaiseEvent CancelRequest()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        RaiseCancelRequest()
    End Sub
End Class
