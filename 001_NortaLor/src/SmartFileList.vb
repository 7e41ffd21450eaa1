''' <summary>
''' A list of SmartFileItem, by name and size in bytes. Names may repeat.
''' </summary>
Public Class SmartFileList
    Private mList As New List(Of SmartFileItem)

    Public Sub New()
    End Sub

    Public Sub Add(ByVal name As String, ByVal size As Long)
        mList.Add(New SmartFileItem(name, size, ""))
    End Sub

    Public Sub Clear()
        mList.Clear()
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return mList.Count
        End Get
    End Property

    ''' <summary>
    ''' The live items: a change to one of them changes this list.
    ''' </summary>
    Public ReadOnly Property List() As List(Of SmartFileItem)
        Get
            Return mList
        End Get
    End Property

    Public Function TotalFileSize() As Long
        Dim s As Long = 0
        For Each sfi As SmartFileItem In mList
            s = s + sfi.Size
        Next
        Return s
    End Function

    ''' <summary>
    ''' The entries of this list that have no entry in fl with the same name and, when
    ''' bCompareSize is True, the same size (as FileList.NotInThisList; False as
    ''' NotInThisListNameOnly), as a new list.
    ''' </summary>
    Public Function NotInThisList(ByVal fl As SmartFileList, ByVal bCompareSize As Boolean) As SmartFileList
        Dim tfl As New SmartFileList()
        For Each sfi As SmartFileItem In mList
            Dim exist As Boolean = False
            For Each sfi2 As SmartFileItem In fl.List
                If sfi.Name = sfi2.Name AndAlso (Not bCompareSize OrElse sfi.Size = sfi2.Size) Then
                    exist = True
                End If
            Next
            If Not exist Then
                tfl.Add(sfi.FullName, sfi.Size)
            End If
        Next
        Return tfl
    End Function

    Public Function Clone() As SmartFileList
        Dim tfl As New SmartFileList()
        For Each sfi As SmartFileItem In mList
            tfl.List.Add(New SmartFileItem(sfi.FullName, sfi.Size, sfi.Status))
        Next
        Return tfl
    End Function
End Class
