''' <summary>
''' The TNET300 player's operations, run through the shared TNETLoader. Its messages reach whoever
''' set the loader's TLEvent handler.
''' </summary>
Public Class PlayerTNET300
    Implements IPlayerOperations

    Private m_serverFilePath As String
    Private m_serverPort As Integer

    Public Sub Initialize(ByVal serverFilePath As String, ByVal serverPort As Integer) Implements IPlayerOperations.Initialize
        m_serverFilePath = serverFilePath
        m_serverPort = serverPort
    End Sub

    ''' <summary>
    ''' Serves each player's play list from where its files are (no copy) and asks it to fetch them.
    ''' </summary>
    Public Function Download(ByVal players As List(Of PlayerObj)) As Boolean Implements IPlayerOperations.Download
        Dim data As New TNETLoader.DownloadData
        data.players = players
        data.serverFilePath = m_serverFilePath
        data.serverPort = m_serverPort
        data.serverCopyFiles = False
        data.bAutoDetectServerIP = Main.IsAutoIP()
        data.serverIP = If(data.bAutoDetectServerIP, "", Main.UserIP())
        Return TNETLoader.Instance().PerformAction("DOWNLOAD", data)
    End Function

    Public Function StopPlayer(ByVal players As List(Of PlayerObj)) As Boolean Implements IPlayerOperations.StopPlayer
        Dim data As New TNETLoader.StatusData
        data.players = players
        Return TNETLoader.Instance().PerformAction("STOP", data)
    End Function

    Public Function ReadConfiguration(ByVal players As List(Of PlayerObj)) As Boolean Implements IPlayerOperations.ReadConfiguration
        Return False
    End Function

    Public Function SendConfiguration(ByVal players As List(Of PlayerObj)) As Boolean Implements IPlayerOperations.SendConfiguration
        Return False
    End Function

    Public Function NewIPConfiguration(ByVal players As List(Of PlayerObj)) As Boolean Implements IPlayerOperations.NewIPConfiguration
        Return False
    End Function
End Class
