''' <summary>
''' Shows a long text, which may run over several lines, with an OK button.
''' </summary>
Public Class DialogLongMessage

    ''' <summary>
    ''' Call before showing: title becomes the caption, message the text.
    ''' </summary>
    Public Sub SetTitleAndMessage(ByVal title As String, ByVal message As String)
        Me.Text = title
        tbMessage.Text = message
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
