''' <summary>
''' Registration and the evaluation, as an unregistered copy: the licence check is never passed here.
''' </summary>
<Collection("Forms")>
Public Class RegistrationTests
    ''' <summary>
    ''' Each test starts from a new shared loader.
    ''' </summary>
    Public Sub New()
        NewLoader()
    End Sub


    ''' <summary>
    ''' Runs act while a timer answers, from whatever message loop runs, each form that opens:
    ''' answer gets the form and says whether it dealt with it.
    ''' </summary>
    Private Shared Sub WithAnswers(ByVal answer As Func(Of Form, Boolean), ByVal act As Action)
        ' Forms already open before act are marked done, so answer only sees forms that open
        ' during act.
        Dim done As New List(Of Form)(Application.OpenForms.Cast(Of Form)())
        Using t As New System.Windows.Forms.Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   ' The open forms are copied with ToList because answer may
                                   ' close one during the loop. Forms not yet visible are skipped,
                                   ' and a form that answer declines is offered again on each
                                   ' tick.
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       If f.Visible AndAlso Not done.Contains(f) AndAlso answer(f) Then done.Add(f)
                                   Next
                               End Sub
            t.Start()
            ' act runs on the test thread; the modal boxes it opens run their own message loops,
            ' in which the timer keeps ticking.
            act()
        End Using
    End Sub

    <Fact>
    Public Sub AWrongKeyIsRefusedAndOptionCodeStays()
        Dim before As String = Global.NortaLor.My.Settings.OptionCode
        Dim boxes As Integer = 0
        Using dialog As New DialogRegister()
            dialog.Show()
            dialog.tbCustomerID.Text = "someone@example.com"
            dialog.tbProductKey.Text = "ABCDE-12345"
            ' The register dialog itself is left alone; every other form, such as the refusal box,
            ' is counted and closed, and exactly one must appear.
            WithAnswers(Function(f)
                            If TypeOf f Is DialogRegister Then Return False
                            boxes += 1
                            f.Close()
                            Return True
                        End Function, Sub() dialog.btnRegister.PerformClick())
        End Using
        Assert.Equal(1, boxes)
        Assert.Equal(before, Global.NortaLor.My.Settings.OptionCode)
    End Sub

    ''' <summary>
    ''' The reminder at start, answered with Later: the first start keeps today in esd and leaves
    ''' 30 days; 31 days after the kept day the evaluation has expired.
    ''' </summary>
    <Theory>
    <InlineData(0, "You have 30 days left of the 30 day evaluation period")>
    <InlineData(31, "30 day evaluation period has expired!")>
    Public Sub TheReminderAtStartTellsTheDaysLeftFromEsd(ByVal daysAgo As Integer, ByVal expected As String)
        Dim esd As Long = Global.NortaLor.My.Settings.esd
        ' An esd of 0 stands for no kept day, so the first start stores today's ticks, which is
        ' checked below; a day 31 days back must give the expired text.
        Global.NortaLor.My.Settings.esd = If(daysAgo = 0, 0, Today.AddDays(-daysAgo).Ticks)
        Dim text As String = Nothing
        Dim main As New Main()
        Try
            WithAnswers(Function(f)
                            If TypeOf f Is DialogRegister Then
                                ' BeginInvoke queues the Later click on the dialog's message loop
                                ' instead of clicking from inside the tick.
                                f.BeginInvoke(New Action(Sub() CType(f, DialogRegister).btnLater.PerformClick()))
                                Return True
                            ElseIf TypeOf f Is DialogLongMessage Then
                                text = CType(f, DialogLongMessage).tbMessage.Text
                                f.Close()
                                Return True
                            End If
                            Return False
                        End Function, Sub()
                                          ' Showing Main runs its start, which opens the reminder;
                                          ' Pump keeps messages flowing until the long message's
                                          ' text has been read, for up to 10 seconds.
                                          main.Show()
                                          Pump(Function() text IsNot Nothing)
                                      End Sub)
            Assert.Contains(expected, text)
            If daysAgo = 0 Then Assert.Equal(Today.Ticks, Global.NortaLor.My.Settings.esd)
        Finally
            ' The register timer is stopped, and esd is restored and saved, so the real setting
            ' survives the test.
            main.RegisterTimer.Stop()
            main.Close()
            Global.NortaLor.My.Settings.esd = esd
            Global.NortaLor.My.Settings.Save()
        End Try
    End Sub

    <Fact>
    Public Sub ASecondPlayerIsRefusedUnregistered()
        Dim ipData As String = Global.NortaLor.My.Settings.ipData
        Global.NortaLor.My.Settings.ipData = ""
        Dim main As New Main()
        Try
            main.Show()
            ' Stopping the register timer keeps the reminder from opening during the adds.
            main.RegisterTimer.Stop()
            main.tbName.Text = "Lobby"
            main.tbIP.Text = "127.0.0.2"
            main.btnAdd.PerformClick()
            main.tbName.Text = "Hall"
            main.tbIP.Text = "127.0.0.3"
            ' Every form other than Main, such as the refusal, is closed, and the tree must still
            ' hold only the first player.
            WithAnswers(Function(f)
                            If TypeOf f Is Main Then Return False
                            f.Close()
                            Return True
                        End Function, Sub() main.btnAdd.PerformClick())
            Assert.Equal(1, main.TreeView1.Nodes.Count)
        Finally
            main.Close()
            ' The saved players are restored and written back.
            Global.NortaLor.My.Settings.ipData = ipData
            Global.NortaLor.My.Settings.Save()
        End Try
    End Sub
End Class
