''' <summary>
''' Closes itself with Cancel as its result, and holds a public TFTPCommander field that callers can
''' set.
''' </summary>
Public Class DialogProgress
    Public tftp As TFTPCommander

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Setting DialogResult before Close lets a ShowDialog caller read Cancel.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
