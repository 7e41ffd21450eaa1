''' <summary>
''' A play list: the full paths of its files and how the player shows them. It is kept as XML
''' text in the DataSet, in the ipData setting and in the .lst files.
''' </summary>
Public Class PlayListObj
    Public PlayList As New List(Of String)
    Public PlayListName As String = ""
    Public TemplateEnabled As Boolean
    Public TemplateIsLocal As Boolean
    Public TemplateURL As String = ""
    Public VideoLeft As Byte
    Public VideoTop As Byte
    Public VideoWidth As Byte = 100
    Public VideoHeight As Byte = 100
    Public RefreshEnabled As Boolean
    Public RefreshTime As Integer

    Public Sub New()
    End Sub

    Public Sub New(ByVal name As String, ByVal files As List(Of String))
        PlayListName = name
        PlayList = files
    End Sub

    Public Function Serialize() As String
        Dim sw As New System.IO.StringWriter()
        Dim xs As New System.Xml.Serialization.XmlSerializer(GetType(PlayListObj))
        xs.Serialize(sw, Me)
        Return sw.ToString()
    End Function

    Public Shared Function DeSerialize(ByVal xml As String) As PlayListObj
        Dim xs As New System.Xml.Serialization.XmlSerializer(GetType(PlayListObj))
        Return CType(xs.Deserialize(New System.IO.StringReader(xml)), PlayListObj)
    End Function
End Class
