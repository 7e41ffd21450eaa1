' Loads a playlist from an XML file into a list of file entries ordered by spot key. ReadPlayList
' passes the path to ReadXMLPlayList, which walks the file node by node with a forward-only
' XmlTextReader. It takes a key from the attributes of the most recent spot element and pairs it
' with the text of each video element that follows, storing the pairs in a SortedList ordered by
' WOEICompare. Only when the walk finishes without a stop is the shared PlaylistList cleared and
' refilled, with GetPLItem turning each path into a PlaylistItem that records the file's size and
' whether it exists. Failures set LastError and make the read return False.
Imports System.Collections.Generic
Imports System.Xml
Imports System
Imports System.IO

Public Class WOEPlaylist

    ''' <summary>
    ''' The same object serves for the class's lifetime: reads clear and refill it, so a reference
    ''' taken from List stays current.
    ''' </summary>
    Private PlaylistList As New List(Of PlaylistItem)
    ''' <summary>
    ''' Holds the message from the latest recorded failure; a successful read does not reset it.
    ''' </summary>
    Private mLastError As String = ""

    Public ReadOnly Property LastError() As String
        Get
            Return (mLastError)
        End Get
    End Property

    ''' <summary>
    ''' Returns the internal list itself, so callers see later reloads and any change they make
    ''' affects this object.
    ''' </summary>
    Public ReadOnly Property List() As List(Of PlaylistItem)
        Get
            Return (PlaylistList)
        End Get
    End Property

    Public Function ReadPlayListSch(ByVal file As String) As Boolean

    End Function

    'read the playlist and populate the list
    Public Function ReadPlayList(ByVal file As String) As Boolean
        ' The result is False when the file cannot be read or parsed, holds an element name
        ' outside the accepted set, or repeats a key.
        Return ReadXMLPlayList(file)
    End Function

    'Inner class to compare spot keys
    Private Class WOEICompare
        Implements IComparer

        'given 2 keys of integers return 1 if y is less than x, 0 if equal, else -1
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            ' Whole-number keys compare as numbers, so "2" sorts before "10".
            Dim nx, ny As Integer
            ' Integer.TryParse accepts surrounding spaces, a sign and leading zeros, so " 7", "+7"
            ' and "07" all read as 7 and equal the key "7".
            Dim bx As Boolean = Integer.TryParse(x, nx)
            Dim by As Boolean = Integer.TryParse(y, ny)
            ' Example: comparing "2" with "10" compares 2 with 10 and returns -1, where a text
            ' compare would put "10" first.
            If bx And by Then
                If nx > ny Then
                    Return 1
                ElseIf nx = ny Then
                    Return 0
                Else
                    Return -1
                End If
            ElseIf bx <> by Then
                ' A whole number sorts before any other key.
                Return If(bx, -1, 1)
            Else
                ' Other keys compare as text, so a duplicate of one is detected too.
                Return String.CompareOrdinal(x, y)
            End If
        End Function

    End Class

    Private Function ReadXMLPlayList(ByVal file As String) As Boolean
        Dim nNumberOfAttributes, nNumberOfComments, nNumberOfDoctype, nNumberOfEntity, nNumberOfProcessingInstructions, nNumberOfWhitespace, nNumberOfDeclaration As Integer
        Dim retval As Boolean = True
        ' The comparer decides both order and equality, so ContainsKey finds "07" when "7" is
        ' already stored.
        Dim sortlist As New SortedList(New WOEICompare)
        ' Persists across nodes: a spot's attributes set it, and every later video text reuses it
        ' until another spot replaces it.
        Dim currentkey As String = ""

        Dim textReader As XmlTextReader = Nothing
        Try
            textReader = New XmlTextReader(file)
            textReader.XmlResolver = Nothing
            ' Set on a duplicate key or an element name outside the accepted set; the loop stops
            ' after the current node and the list is emptied.
            Dim bBreak As Boolean = False
            Dim nNumberOfElements As Integer = 0
            ' Name of the latest start tag; end tags do not reset it, so a Text node is judged by
            ' the last element opened.
            Dim vName As String = ""
            ' Read until end of file
            While textReader.Read()
                Select Case textReader.NodeType
                    Case XmlNodeType.XmlDeclaration
                        Console.WriteLine("Declaration:" & textReader.Name)
                        nNumberOfDeclaration += 1
                    Case XmlNodeType.Comment
                        Console.WriteLine("Comment:" & textReader.Name)
                        nNumberOfComments += 1
                    Case XmlNodeType.Attribute
                        Console.WriteLine("Attribute:" & textReader.Name)
                        ' Add on to output to screen.
                        If vName = "spot" Then
                            currentkey = textReader.Value
                        End If
                        nNumberOfAttributes += 1
                    Case XmlNodeType.Text
                        Console.WriteLine("Text:" & textReader.Value)
                        ' Only text read while video is the latest element becomes an entry; text
                        ' under spot, pics or other elements is logged and dropped.
                        If vName = "video" Then
                            'add the item under the key of the last spot visited.
                            If currentkey.Length <> 0 Then
                                ' Example: spots keyed "3" and then "03", each followed by a
                                ' video, send the second video here and stop the read.
                                If sortlist.ContainsKey(currentkey) Then
                                    bBreak = True
                                    mLastError = "duplicate key error for: " & currentkey
                                Else
                                    sortlist.Add(currentkey, textReader.Value)
                                End If
                            End If
                        End If
                    Case XmlNodeType.Element
                        ' Set before the name checks so the following Text node can be matched to
                        ' this element.
                        vName = textReader.Name
                        'Check the names of some basic tags using a simple compare and ignore all else.
                        If textReader.Name = "xml" Then

                        ElseIf textReader.Name = "video" Then

                        ElseIf textReader.Name = "layout" Then

                        ElseIf textReader.Name = "spot" Then
                            'Take the attributes of the spot with the elements inside
                            If textReader.AttributeCount > 0 Then
                                ' Each attribute overwrites currentkey, so the last one wins:
                                ' <spot id="4" name="intro"> is keyed by "intro".
                                While textReader.MoveToNextAttribute
                                    Console.WriteLine("Attribute:" & textReader.Name & "," & textReader.Value)
                                    currentkey = textReader.Value

                                End While
                            End If
                        ElseIf textReader.Name = "segment" Then

                        ElseIf textReader.Name = "rundown" Then

                        ElseIf textReader.Name = "pics" Then

                        ElseIf textReader.Name = "xml" Then

                        Else
                            ' Any other element name ends the read with False; this path leaves
                            ' LastError as it was.
                            bBreak = True
                        End If

                        nNumberOfElements += 1
                        Console.WriteLine("Element:" & textReader.Name)

                    Case XmlNodeType.Entity
                        Console.WriteLine("Entity:" & textReader.Name)
                        nNumberOfEntity += 1
                    Case XmlNodeType.ProcessingInstruction
                        Console.WriteLine("ProcessingInstruction:" & textReader.Name)
                        nNumberOfProcessingInstructions += 1
                    Case XmlNodeType.DocumentType
                        Console.WriteLine("Document:" & textReader.Name)
                        nNumberOfDoctype += 1
                    Case XmlNodeType.Whitespace
                        Console.WriteLine("WhiteSpace:" & textReader.Name)
                        nNumberOfWhitespace += 1

                End Select
                ' Tested after the node is handled, so the element that caused the stop is still
                ' counted and logged.
                If bBreak Then

                    Exit While
                End If
            End While
            'convert the list from a sorted list to a regular list
            'add this back into the list.
            If Not bBreak Then
                ' Values come out in comparer order: keys "10", "2", "b", "a" give entries in the
                ' order 2, 10, a, b.
                PlaylistList.Clear()
                For Each item As String In sortlist.Values
                    PlaylistList.Add(GetPLItem(item))
                Next
            Else
                retval = False
                ' A rejected file leaves the list empty rather than holding the previous playlist.
                PlaylistList.Clear()
            End If

            ' Print out number of things read.
            Console.WriteLine("Total Comments:" & nNumberOfComments.ToString)
            Console.WriteLine("Total Attributes:" & nNumberOfAttributes.ToString)
            Console.WriteLine("Total Elements:" & nNumberOfElements.ToString)
            Console.WriteLine("Total Entity:" & nNumberOfEntity.ToString)
            Console.WriteLine("Total Process Instructions:" & nNumberOfProcessingInstructions.ToString)
            Console.WriteLine("Total Declaration:" & nNumberOfDeclaration.ToString)
            Console.WriteLine("Total DocumentType:" & nNumberOfDoctype.ToString)
            Console.WriteLine("Total WhiteSpaces:" & nNumberOfWhitespace.ToString)


            textReader.Close()
        Catch ex As Exception
            Console.WriteLine("XML File Error: " & ex.Message)
            ' A missing file or malformed XML throws while reading, before the list is touched, so
            ' the previous entries remain.
            mLastError = "XML File Error: " & ex.Message
            retval = False
            ' The reader is checked first because it stays Nothing if its construction threw.
            If textReader IsNot Nothing Then textReader.Close()
        End Try

        Return (retval)
    End Function

    ''' <summary>
    ''' A missing file still produces an entry with size 0 and Exists False, so each video path read
    ''' gets an entry in the list.
    ''' </summary>
    Private Function GetPLItem(ByVal FileName As String) As PlaylistItem
        Dim fi As New FileInfo(FileName)
        Dim mySize As UInt64

        If fi.Exists = False Then
            'Filename Not found - an error message should be shown and it should be logged.
            Return (New PlaylistItem(FileName, 0, False))
        Else
            mySize = fi.Length
            Return (New PlaylistItem(FileName, mySize, True))
        End If
    End Function

    ''' <summary>
    ''' Holds one path with the size and existence found at load time; only the ToString format can
    ''' change afterward.
    ''' </summary>
    Public Class PlaylistItem
        Public Const FORMAT_FULL As Integer = 0
        ''' <summary>
        ''' FORMAT_DEFAULT equals FORMAT_FULL, so both select the full path.
        ''' </summary>
        Public Const FORMAT_DEFAULT As Integer = 0
        Public Const FORMAT_FILENAME_ONLY As Integer = 2

        Private sFormat As Integer
        Private mFullPath As String
        Private mFilename As String
        Private mSize As UInt64
        Private mExists As Boolean

        Public Sub New(ByVal FullPath As String, ByVal sizeInBytes As UInt64, ByVal Exists As Boolean)
            mFullPath = FullPath
            ' Path.GetFileName keeps the text after the last directory separator, so
            ' "C:\clips\a.mp4" gives "a.mp4".
            mFilename = Path.GetFileName(FullPath)
            mSize = sizeInBytes
            mExists = Exists
            sFormat = FORMAT_FULL
        End Sub

        Public ReadOnly Property FullPath() As String
            Get
                Return (mFullPath)
            End Get
        End Property

        Public ReadOnly Property FileName() As String
            Get
                Return (mFilename)
            End Get
        End Property

        ''' <summary>
        ''' The UInt64 is returned as decimal text, for example "1048576"; Exists likewise returns
        ''' "True" or "False".
        ''' </summary>
        Public ReadOnly Property Size() As String
            Get
                Return (mSize)
            End Get
        End Property

        Public ReadOnly Property Exists() As String
            Get
                Return (mExists)
            End Get
        End Property

        Public Property ToStringFormat() As Integer
            Get
                Return (sFormat)
            End Get
            Set(ByVal Value As Integer)
                sFormat = Value
            End Set
        End Property

        Public Overrides Function toString() As String

            ' Any format value other than 2 returns the full path.
            Select Case sFormat
                Case FORMAT_FULL
                    Return (FullPath())
                Case FORMAT_FILENAME_ONLY
                    Return (FileName())
                Case Else
                    Return (FullPath())
            End Select
        End Function

    End Class

End Class
