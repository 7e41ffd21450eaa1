''' <summary>
''' Monitor dialog that, on load, builds a details-view table of players with five keyed columns
''' sized as shares of the list's width; OK and Cancel set the dialog result and close.
''' </summary>
Public Class DialogMonitor

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DialogMonitor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Each column is added with its key first, so the width assignments below can find it by
        ' that key.
        ListView1.Columns.Add("PlayerName", "Name")
        ListView1.Columns.Add("PlayerIP", "IP")
        ListView1.Columns.Add("PlayerStatus", "Status")
        ListView1.Columns.Add("CurrentVideo", "Current Video")
        ListView1.Columns.Add("CurrentTemplate", "Current Template")

        ListView1.View = View.Details
        Dim W As Integer
        W = ListView1.Width

        ' Percentages of the control width add up to 98%, leaving 2% unused; with W 500 the widths
        ' are 90, 50, 50, 150 and 150.
        ListView1.Columns.Item("PlayerName").Width = W * 18 / 100
        ListView1.Columns.Item("PlayerIP").Width = W * 10 / 100
        ListView1.Columns.Item("PlayerStatus").Width = W * 10 / 100
        ListView1.Columns.Item("CurrentVideo").Width = W * 30 / 100
        ListView1.Columns.Item("CurrentTemplate").Width = W * 30 / 100

    End Sub

End Class
