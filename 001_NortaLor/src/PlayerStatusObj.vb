''' <summary>
''' The player status class keeps track of the current video playing.
''' It is intended to be used to know if we need to reload the video
''' playlist.
''' When template playlist is decompiled, the current playing and what is
''' loaded are not transparent to the user.
''' When the user click on "Load Playlist", the software compile and sends
''' the video contents to the player.  This re-loading is necessary even if
''' the playing video has not changed or if only the message regio has changed.
''' This can mess things up in the play back.
''' </summary>
''' <remarks></remarks>
Public Class PlayerStatusObj
    Private Shared m_instance As PlayerStatusObj   'Singleton instance variable
    Private pd As Generic.Dictionary(Of String, StatusItem)

    ''' <summary>
    ''' Created on first call, and every caller shares the same status table.
    ''' </summary>
    Public Shared Function Instance() As PlayerStatusObj
        If m_instance Is Nothing Then
            m_instance = New PlayerStatusObj()
        End If
        Return m_instance
    End Function

    Protected Sub New() 'no public contructor
        pd = New Generic.Dictionary(Of String, StatusItem)
    End Sub

    ''' <summary>
    ''' Default property, so status(ip) returns the template. "?" means nothing has been recorded
    ''' for that IP.
    ''' </summary>
    Default Public ReadOnly Property Template(ByVal ip As String) As String
        Get
            If pd.ContainsKey(ip) Then
                Return pd(ip).template
            End If
            Return "?"
        End Get
    End Property

    Public ReadOnly Property Video(ByVal ip As String) As String
        Get
            If pd.ContainsKey(ip) Then
                Return pd(ip).video
            End If
            Return "?"
        End Get
    End Property
    Public Sub SetCurrent(ByVal ip As String, ByVal curVideo As String, ByVal curTemplate As String)
        ' When only the template is playing, its name is stored as the video too. For example,
        ' ("<idle>", "T1") is stored as video "T1" and template "T1".
        If curVideo = "<idle>" AndAlso curTemplate <> "<idle>" Then
            curVideo = curTemplate
        End If
        If pd.ContainsKey(ip) Then
            pd(ip).video = curVideo
            pd(ip).template = curTemplate
        Else
            AddPlayer(ip)
            pd(ip).video = curVideo
            pd(ip).template = curTemplate
        End If
    End Sub

    ''' <summary>
    ''' Adding an IP twice does nothing. A new entry reads "?" for both video and template.
    ''' </summary>
    Public Sub AddPlayer(ByVal ip As String)
        If Not pd.ContainsKey(ip) Then
            pd.Add(ip, New StatusItem)
        End If

    End Sub

    ''' <summary>
    ''' An unknown IP is ignored.
    ''' </summary>
    Public Sub DeletePlayer(ByVal ip As String)
        If pd.ContainsKey(ip) Then
            pd.Remove(ip)
        End If
    End Sub

    ''' <summary>
    ''' Arguments are compared as given, without the "&lt;idle&gt;" substitution. After
    ''' SetCurrent(ip, "&lt;idle&gt;", "T1") this returns True only for ("T1", "T1"). An unknown IP
    ''' always gives False.
    ''' </summary>
    Public Function IsSame(ByVal ip As String, _
                           ByVal curVideo As String, _
                           ByVal curTemplate As String) As Boolean
        If pd.ContainsKey(ip) Then
            If pd(ip).video = curVideo AndAlso pd(ip).template = curTemplate Then
                Return (True)
            Else
                Return (False)
            End If
        Else
            Return (False)
        End If
    End Function

    Private Class StatusItem
        ''' <summary>
        ''' These defaults match what the properties return for an unknown IP, so a newly added
        ''' player reads the same as one never seen.
        ''' </summary>
        Public template As String = "?"
        Public video As String = "?"
    End Class
End Class
