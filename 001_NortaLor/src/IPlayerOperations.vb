''' <summary>
''' Declares a contract of one Sub taking a server file path and a port, and five Boolean functions
''' that each act on a list of PlayerObj.
''' </summary>
Public Interface IPlayerOperations
    Sub Initialize(ByVal serverFilePath As String, ByVal serverPort As Integer)
    Function Download(ByVal players As List(Of PlayerObj)) As Boolean
    Function ReadConfiguration(ByVal players As List(Of PlayerObj)) As Boolean
    Function SendConfiguration(ByVal players As List(Of PlayerObj)) As Boolean
    Function StopPlayer(ByVal players As List(Of PlayerObj)) As Boolean
    Function NewIPConfiguration(ByVal players As List(Of PlayerObj)) As Boolean
End Interface
