''' <summary>
''' Asks for a password and reports the outcome through DialogResult: OK when the typed text equals
''' a fixed string, Abort when it differs, and Cancel from the cancel button; the text box is
''' emptied on each load, so an earlier entry never carries over.
''' </summary>
Public Class DialogFWPassword

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If Not tbPassword.Text = "YOUR_FW_PASSWORD" Then
            Me.DialogResult = Windows.Forms.DialogResult.Abort
            Me.Close()
            Exit Sub
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DialogFWPassword_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tbPassword.Text = ""

    End Sub

End Class
