Public Class DialogTemplateOptions

    ''' <summary>
    ''' The template the browser reads; closed with the dialog.
    ''' </summary>
    Private fs As System.IO.FileStream

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DialogTemplateOptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim filename As String
        filename = System.AppDomain.CurrentDomain.BaseDirectory
        filename = filename & "templates\template0000.html"
        ' The template must sit in a templates folder beside the executable; FileMode.Open throws
        ' when it is missing, so the dialog fails to load. It is only read.
        fs = New System.IO.FileStream(filename, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        WebBrowser1.DocumentStream = fs

    End Sub

    Private Sub DialogTemplateOptions_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If fs IsNot Nothing Then fs.Close()
    End Sub

End Class
