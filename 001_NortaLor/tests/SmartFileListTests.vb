''' <summary>
''' The file list comparisons RunDownLoads decides its downloads and deletes with.
''' </summary>
Public Class SmartFileListTests
    <Fact>
    Public Sub NotInThisListComparesNameAndSizeOrNameOnly()
        Dim game As New SmartFileList
        game.Add("a.mpg", 10)
        game.Add("b.mpg", 20)
        Dim existing As New SmartFileList
        existing.Add("a.mpg", 10)
        existing.Add("b.mpg", 21)
        Assert.Equal(New String() {"b.mpg"}, game.NotInThisList(existing, True).List.Select(Function(f) f.Name).ToArray())
        Assert.Equal(0, game.NotInThisList(existing, False).Count)
        Assert.Equal(30L, game.Clone().TotalFileSize())
    End Sub
End Class
