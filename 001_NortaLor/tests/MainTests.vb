''' <summary>
''' The start: the main window, the players it keeps in ipData, and the forms' resources.
''' </summary>
<Collection("Forms")>
Public Class MainTests
    ''' <summary>
    ''' Each test starts from a new shared loader.
    ''' </summary>
    Public Sub New()
        NewLoader()
    End Sub

    <Fact>
    Public Sub PlayersAreStoredInIpDataAndComeBackAfterARestart()
        ' Clearing ipData ensures that only the player added here is counted after the restart.
        Global.NortaLor.My.Settings.ipData = ""
        Dim f As New Main()
        f.Show()
        f.tbName.Text = "Lobby"
        f.tbIP.Text = "127.0.0.5"
        f.btnAdd.PerformClick()
        f.Close()
        ' Closing the main window stops the shared loader for good; the next window gets a new one.
        NewLoader()

        ' The second Main reads ipData back: one node whose Tag is a PlayerObj with the saved name
        ' and IP.
        Dim g As New Main()
        g.Show()
        Assert.Equal(1, g.TreeView1.Nodes.Count)
        Assert.Equal("127.0.0.5", CType(g.TreeView1.Nodes(0).Tag, PlayerObj).IPAddress)
        Assert.Equal("Lobby", CType(g.TreeView1.Nodes(0).Tag, PlayerObj).PlayerName)
        g.Close()
        ' Cleared again so that later tests start with no stored players.
        Global.NortaLor.My.Settings.ipData = ""
    End Sub

    <Fact>
    Public Sub TheServerPortIsAWholeNumberFrom1To65535()
        Assert.True(Utilities.ValidatePort("8080"))
        ' A non-digit and a number too large for a port are both refused.
        Assert.False(Utilities.ValidatePort("80a"))
        Assert.False(Utilities.ValidatePort("99999999999"))
    End Sub

    <Fact>
    Public Sub PlayListSurvivesSerializeAndDeSerialize()
        Dim plo As New PlayListObj("list", New List(Of String) From {"/media/a.mpg", "/media/b.mpg"})
        plo.TemplateEnabled = True
        plo.VideoWidth = 50
        plo.RefreshTime = 30
        ' The round trip must keep each property; VideoWidth comes back as a Byte, hence the
        ' comparison with CByte(50).
        Dim back As PlayListObj = PlayListObj.DeSerialize(plo.Serialize())
        Assert.Equal(plo.PlayList, back.PlayList)
        Assert.Equal("list", back.PlayListName)
        Assert.True(back.TemplateEnabled)
        Assert.Equal(CByte(50), back.VideoWidth)
        Assert.Equal(30, back.RefreshTime)
    End Sub

    <Fact>
    Public Sub EveryFormOpensWithItsResources()
        ' Every Form subclass with a parameterless constructor is created and disposed; any form
        ' whose construction throws fails the test.
        For Each t As Type In GetType(Main).Assembly.GetTypes()
            If t.IsSubclassOf(GetType(Form)) AndAlso t.GetConstructor(Type.EmptyTypes) IsNot Nothing Then
                Using f As Form = CType(Activator.CreateInstance(t), Form)
                End Using
            End If
        Next
    End Sub
End Class
