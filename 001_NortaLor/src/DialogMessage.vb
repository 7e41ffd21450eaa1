''' <summary>
''' Shows a caller-supplied message in Label1 and centres itself over its owner when loaded.
''' </summary>
Public Class DialogMessage
    Public Sub SetMessage(ByVal Msg As String)
        Label1.Text = Msg
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DialogMessage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Owner must be set before the dialog is shown; for an owner at X 100 that is 800 wide and
        ' a dialog 400 wide, X becomes 100 + (800 - 400) / 2 = 300.
        Me.Location = New Point(Owner.Location.X + (Owner.Size.Width - Size.Width) / 2, Owner.Location.Y + (Owner.Size.Height - Size.Height) / 2)
    End Sub
End Class
