''' <summary>
''' The firmware password's own check.
''' </summary>
<Collection("Forms")>
Public Class MaintenanceTests
    <Fact>
    Public Sub FirmwarePasswordRefusesAWrongPasswordWithAbort()
        ' On a wrong password, OK must set DialogResult to Abort.
        Using dlg As New DialogFWPassword()
            dlg.Show()
            dlg.tbPassword.Text = "wrong"
            dlg.OK_Button.PerformClick()
            Assert.Equal(DialogResult.Abort, dlg.DialogResult)
        End Using
    End Sub
End Class
