' Holds an ordered list of file name and size pairs, fills it by parsing text listings, and writes
' it back out as download, delete and playlist text. Each export walks the internal list in
' insertion order, so the order of Add or import calls fixes the output order. The NotInThisList
' methods compare two lists and return a new one, which lets a caller work out what is missing
' from a target before exporting it. FList exposes the live internal list, so outside edits and
' RemoveDuplicates affect what every later call sees.
Imports System.Collections.Generic
Imports System.Text.RegularExpressions

Public Class FileList
    Private list As List(Of FileObj)

    Public Sub New()
        list = New List(Of FileObj)
    End Sub

    ''' <summary>
    ''' Plain name and size record; the comparison and filter methods below rely on Name and Size.
    ''' </summary>
    Public Class FileObj
        Private m_fname As String
        Private m_fsize As Int64

        Public Sub New(ByVal name As String, ByVal size As Int64)
            Me.Name = name
            Me.Size = size
        End Sub

        Public Property Name() As String
            Get
                Return m_fname
            End Get
            Set(ByVal Value As String)
                m_fname = Value
            End Set
        End Property

        Public Property Size() As Int64
            Get
                Return m_fsize
            End Get
            Set(ByVal Value As Int64)
                m_fsize = Value
            End Set
        End Property
    End Class

    Public Sub Add(ByVal name As String, ByVal size As Int64)
        list.Add(New FileObj(name, size))
    End Sub

    Public Sub Clear()
        list.Clear()
    End Sub


    Public Sub Append(ByVal fl As FileList, Optional ByVal AllowDuplicates As Boolean = False)

    End Sub

    ''' <summary>
    ''' Returns the entries of this list that have no entry in fl with both the same name and the
    ''' same size, so a file whose size differs counts as missing. Duplicates in this list are kept,
    ''' and each entry is checked against all of fl.
    ''' </summary>
    Public Function NotInThisList(ByVal fl As FileList) As FileList
        Dim fptr As FileObj
        Dim notFound As Boolean
        Dim fptr2 As FileObj
        Dim tfl As New FileList()

        For Each fptr In list
            notFound = True
            For Each fptr2 In fl.FList
                If (fptr.Name = fptr2.Name) AndAlso (fptr.Size = fptr2.Size) Then
                    notFound = False
                End If
            Next
            If True = notFound Then
                tfl.Add(fptr.Name, fptr.Size)
            End If
        Next
        Return tfl
    End Function

    ''' <summary>
    ''' Replaces the current contents: the list is cleared first, then each LF-separated line that
    ''' matches the pattern adds one entry. Lines that don't match are skipped, so headers and blank
    ''' lines are ignored.
    ''' </summary>
    Public Sub ImportD8FileList(ByVal D8List As String)
        Clear()
        Dim i As Integer
        Dim pattern As String
        Dim tstr As String
        Dim fdetail() As String
        Dim m As Match

        fdetail = Split(D8List, vbLf)
        ' The size group comes after two "root" fields, and the file group is the text after the
        ' last whitespace, so a name containing spaces keeps only its final part.
        pattern = "^.+\s+.+root\s+root\s+(?<size>.+)\s+.+\s+.+\s+.+\s(?<file>.+)$"

        For i = fdetail.GetLowerBound(0) To fdetail.GetUpperBound(0)
            tstr = Trim(fdetail(i))
            m = Regex.Match(tstr, pattern)
            If Not m.Success Then Continue For
            ' CLng throws if the size capture is not a number, which ends the import after Clear
            ' has already run.
            Add(m.Groups("file").Value, CLng(m.Groups("size").Value))
        Next

    End Sub

    Public Function ExportD8DownloadList(ByVal address As String) As String
        Dim fptr As FileObj
        Dim tstr As String
        tstr = ""

        For Each fptr In list
            ' Each line is the address, a slash and the name, then a space, a slash and the name
            ' again.
            tstr = tstr & address & "/" & fptr.Name & " /" & fptr.Name & vbLf
        Next
        Return tstr
    End Function

    Public Function ExportD8DeleteList() As String
        Dim fptr As FileObj
        Dim tstr As String
        tstr = ""

        For Each fptr In list
            tstr = tstr & "/" & fptr.Name & vbLf
        Next
        Return tstr
    End Function

    Public Overrides Function ToString() As String
        Dim tstr As String
        tstr = ""

        For Each fptr As FileObj In list
            tstr = tstr & fptr.Name & " " & fptr.Size & vbCrLf
        Next
        Return tstr
    End Function

    Public Overloads Function ToStringNamesOnly() As String
        Dim tstr As String
        tstr = ""

        For Each fptr As FileObj In list
            tstr = tstr & fptr.Name & vbCrLf
        Next
        Return tstr
    End Function

    Public ReadOnly Property Count() As Integer
        Get
            Return list.Count
        End Get
    End Property

    ''' <summary>
    ''' The wildcard text becomes a regex: "*.mp4" turns into ".*\.mp4". The match is not anchored,
    ''' so it also matches "a.mp4.bak", and other regex characters in wstr are not escaped.
    ''' </summary>
    Public Sub WildCardRemove(ByVal wstr As String)
        Dim fptr As FileObj
        Dim re As Match
        Dim fordel As New List(Of FileObj)

        wstr = wstr.Replace(".", "\.")
        wstr = wstr.Replace("*", ".*")
        wstr = wstr.Replace("?", ".")

        For Each fptr In list
            re = Regex.Match(fptr.Name, wstr)
            If re.Success Then fordel.Add(fptr)
        Next
        ' Matches are removed in a second pass because removing items from list inside its own For
        ' Each would throw.
        For Each fptr2 As FileObj In fordel
            list.Remove(fptr2)
        Next
    End Sub

    ''' <summary>
    ''' Keeps the first entry for each name, whatever its size, and preserves order. The old list
    ''' object is cleared before it is replaced, so a reference taken earlier from FList ends up
    ''' empty.
    ''' </summary>
    Public Sub RemoveDuplicates()
        Dim hashmap As New Dictionary(Of String, Integer)
        Dim tmplist As New List(Of FileObj)

        For Each fptr As FileObj In list
            If Not hashmap.ContainsKey(fptr.Name) Then
                hashmap.Add(fptr.Name, 0)
                tmplist.Add(fptr)
            End If
        Next
        list.Clear()
        list = tmplist
    End Sub

    Public Function ExportD8PlayList() As String
        Dim tstr As String
        tstr = ""
        For Each fptr As FileObj In list
            tstr = tstr & "/" & fptr.Name & vbLf
        Next
        Return tstr
    End Function

    Public Function TotalFileSize() As Int64
        Dim s As Int64
        s = 0
        For Each fptr As FileObj In list
            s = s + fptr.Size
        Next
        Return s
    End Function

    ''' <summary>
    ''' Same as NotInThisList, but a matching name alone is enough, so a size difference does not
    ''' count as missing.
    ''' </summary>
    Public Function NotInThisListNameOnly(ByVal fl As FileList) As FileList
        Dim fptr As FileObj
        Dim notFound As Boolean
        Dim fptr2 As FileObj
        Dim tfl As New FileList()

        For Each fptr In list
            notFound = True
            For Each fptr2 In fl.FList
                If (fptr.Name = fptr2.Name) Then
                    notFound = False
                End If
            Next
            If True = notFound Then
                tfl.Add(fptr.Name, fptr.Size)
            End If
        Next
        Return tfl
    End Function

    ''' <summary>
    ''' Entries are numbered from 1 and a final LOOP entry takes the next number: two files give
    ''' ENTRY1, ENTRY2, then ENTRY3 = LOOP.
    ''' </summary>
    Public Function ExportMP400APlayList() As String
        Dim i As Integer
        Dim f As FileObj
        Dim tstr As String

        tstr = ""

        tstr = "[LIST]" & vbLf
        i = 1
        For Each f In list
            tstr = tstr & "ENTRY" & i & " = VIDEO, " & f.Name & vbLf
            i = i + 1
        Next
        tstr = tstr & "ENTRY" & i & " = LOOP" & vbLf

        Return tstr
    End Function

    ''' <summary>
    ''' Uses CRLF line endings, unlike the other playlist exports, and ends with "LOOP,0".
    ''' </summary>
    Public Function ExportDualLayerLegacyMP400APlayList() As String
        Dim i As Integer
        Dim f As FileObj
        Dim tstr As String

        tstr = ""

        tstr = "[CONTROL]" & vbCrLf
        tstr = tstr & "NAME = pl.txt" & vbCrLf
        tstr = tstr & "[LIST]" & vbCrLf

        i = 1
        For Each f In list
            tstr = tstr & "ENTRY" & i & " = VIDEO, " & f.Name & vbCrLf
            i = i + 1
        Next
        tstr = tstr & "ENTRY" & i & " = LOOP,0" & vbCrLf
        Return tstr

    End Function

    Public Function ExportDualLayerMediaMP400APlayList() As String
        Dim i As Integer
        Dim f As FileObj
        Dim tstr As String

        tstr = ""

        tstr = "[CONTROL]" & vbLf
        tstr = tstr & "PlaylistVersion=2.0" & vbLf & vbLf & "LayerType=Video" & vbLf & "LayerNumber=1" & vbLf & vbLf
        tstr = tstr & "[LIST]" & vbLf

        i = 1
        For Each f In list
            tstr = tstr & "ENTRY" & i & " = VIDEO, " & f.Name & vbLf
            i = i + 1
        Next
        tstr = tstr & "ENTRY" & i & " = LOOP" & vbLf

        Return tstr

    End Function

    ''' <summary>
    ''' Returns the internal list itself rather than a copy, so the caller's changes alter this
    ''' FileList.
    ''' </summary>
    Public ReadOnly Property FList() As List(Of FileObj)
        Get
            Return list
        End Get
    End Property

End Class
