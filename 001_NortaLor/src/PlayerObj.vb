''' <summary>
''' Holds one player's name, IP address, play list, configuration string and a free Tag object, and
''' formats the player for display. The display text comes from the format codes below, taken either
''' from ToStringFormat or passed to the overload on each call. Copy builds a new object by copying
''' most of these values through the properties.
''' </summary>
Public Class PlayerObj
    Dim m_IpAddress As String
    Dim optString As String
    Dim m_PlayerName As String
    Dim m_ToStringFormat As Integer
    Dim m_Port As Integer
    Dim m_PLObj As PlayListObj
    Dim m_Tag As Object

    Public Const FORMAT_NAME_AND_IP As Integer = 0
    ''' <summary>
    ''' FORMAT_DEFAULT and FORMAT_NAME_AND_IP share the value 0, so either one selects name plus IP.
    ''' </summary>
    Public Const FORMAT_DEFAULT As Integer = 0
    Public Const FORMAT_NAME_ONLY As Integer = 1
    Public Const FORMAT_IP_ONLY As Integer = 2

    Public Sub New()
        m_PlayerName = ""
        m_IpAddress = ""
        ToStringFormat = FORMAT_NAME_AND_IP
        m_PLObj = New PlayListObj
    End Sub

    Public Sub New(ByVal Name As String, ByVal IP As String)
        m_PlayerName = Name
        m_IpAddress = IP
        ToStringFormat = FORMAT_NAME_AND_IP
        m_PLObj = New PlayListObj
    End Sub

    ''' <summary>
    ''' ToStringFormat is not set here, but the Integer field defaults to 0, which is the
    ''' name-and-IP format.
    ''' </summary>
    Public Sub New(ByVal Name As String, ByVal IP As String, ByVal PLObj As PlayListObj)
        m_PlayerName = Name
        m_IpAddress = IP
        m_PLObj = PLObj
    End Sub

    Public Property ConfigurationString() As String
        Get
            Return optString
        End Get
        Set(ByVal value As String)
            optString = value
        End Set
    End Property
    Public Property IPAddress() As String
        Get
            Return m_IpAddress
        End Get
        Set(ByVal value As String)
            m_IpAddress = value
        End Set
    End Property

    Public Property PlayerName() As String
        Get
            Return m_PlayerName
        End Get
        Set(ByVal value As String)
            m_PlayerName = value
        End Set
    End Property

    Public Property PlayList() As PlayListObj
        Get
            Return m_PLObj
        End Get
        Set(ByVal Value As PlayListObj)
            m_PLObj = Value
        End Set
    End Property

    Public Property Tag() As Object
        Get
            Return m_Tag
        End Get
        Set(ByVal value As Object)
            m_Tag = value
        End Set
    End Property
    Public Property ToStringFormat As Integer
        Get
            Return m_ToStringFormat
        End Get
        Set(ByVal Value As Integer)
            m_ToStringFormat = Value
        End Set
    End Property
    Public Overrides Function ToString() As String
        If ToStringFormat = FORMAT_IP_ONLY Or m_PlayerName.Length = 0 Then
            Return IPAddress
        End If
        Select Case ToStringFormat
            Case FORMAT_NAME_AND_IP
                Return PlayerName & ", " & IPAddress
            Case FORMAT_NAME_ONLY
                Return PlayerName
            Case Else
                Return PlayerName & ", " & IPAddress
        End Select

    End Function

    ''' <summary>
    ''' Same rules as ToString, but the format is given per call and ToStringFormat is left
    ''' unchanged.
    ''' </summary>
    Public Overloads Function ToString(ByVal formatCode As Integer) As String
        If formatCode = FORMAT_IP_ONLY Or m_PlayerName.Length = 0 Then
            Return IPAddress
        End If
        Select Case formatCode
            Case FORMAT_NAME_AND_IP
                Return PlayerName & ", " & IPAddress
            Case FORMAT_NAME_ONLY
                Return PlayerName
            Case Else
                Return PlayerName & ", " & IPAddress
        End Select
    End Function

    ''' <summary>
    ''' Copies the configuration string, IP, name and play list. Tag is not copied, and
    ''' ToStringFormat resets to name and IP through the parameterless constructor.
    ''' </summary>
    Public Function Copy() As PlayerObj
        Dim po As New PlayerObj
        po.ConfigurationString = Me.ConfigurationString
        po.IPAddress = Me.IPAddress
        po.PlayerName = Me.PlayerName
        po.PlayList = Me.PlayList
        Return po
    End Function
End Class
