''' <summary>
''' Describes one file by its full path, its bare file name and its size, plus a status string that
''' callers may change. The name is fixed once in the constructor, so FullName and Name stay
''' read-only and stay consistent.
''' </summary>
Public Class SmartFileItem
    Private mStatus As String
    Private mFullName As String
    Private mSize As Long
    Private mName As String
    Public Property Status As String
        Get
            Return mStatus
        End Get
        Set(ByVal Value As String)
            mStatus = Value
        End Set
    End Property

    Public ReadOnly Property FullName As String
        Get
            Return mFullName
        End Get
    End Property
    Public ReadOnly Property Name As String
        Get
            Return mName
        End Get
    End Property

    Public Property Size As Long
        Get
            Return mSize
        End Get
        Set(ByVal Value As Long)
            mSize = Value
        End Set
    End Property
    Public Sub New(ByVal FullName As String, ByVal Size As Long, ByVal initialStatus As String)
        ' GetFileName keeps only the text after the last directory separator; for example
        ' C:\media\clip.mp4 gives clip.mp4.
        mName = System.IO.Path.GetFileName(FullName)
        mFullName = FullName
        mSize = Size
        mStatus = initialStatus
    End Sub

End Class
