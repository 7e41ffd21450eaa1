''' <summary>
''' Provides one shared gateway to a DataSet of players held in table tbl_player, where each row
''' holds an IP address, a player name and optional serialized play list and last play list strings.
''' Instance creates the single object on first use. SetData must then hand it the DataSet before
''' any other method runs, since every method reads ds. Lookups filter rows by IP, play lists pass
''' through PlayListObj.Serialize and DeSerialize, and the two play list writers also store the
''' whole DataSet as XML in the ipData setting.
''' </summary>
Public Class PlayerDataObj
    Private Shared m_instance As PlayerDataObj   'Singleton instance variable
    ''' <summary>
    ''' Holds the same DataSet object the caller passed to SetData, so every change made here shows
    ''' up in the caller's DataSet.
    ''' </summary>
    Private ds As DataSet
    Public Enum AddPlayerOpt
        OVERWRITE_IF_EXISTING = 0
        PROMPT_IF_EXISTING = 1
        SKIP_IF_EXISTING = 2
    End Enum

    Public Shared Function Instance() As PlayerDataObj
        If m_instance Is Nothing Then
            m_instance = New PlayerDataObj()
        End If
        Return m_instance
    End Function

    Protected Sub New() 'constructor
    End Sub
    Public Sub SetData(ByRef ds As DataSet)
        Me.ds = ds
    End Sub
    Public Sub Restore()
    End Sub
    Public Sub Save()
        'Nothing to do.  The dataset has already been updated.
    End Sub
    Public Function GetPlayerName(ByVal ip As String) As String
        ' Single quotes in the IP are doubled so the filter stays one quoted literal; for example
        ' an ip of a'b gives the filter [IP Address]='a''b'.
        Dim selectString As String = "[IP Address]=" & "'" & Replace(ip, "'", "''") & "'"
        Dim rows() As DataRow = ds.Tables("tbl_player").Select(selectString)
        ' GetUpperBound(0) is -1 for an empty array, so a match exists only otherwise. Column
        ' index 1 is the second column, which AddPlayer fills with the player name, and only the
        ' first matching row is read; an unknown IP gives an empty string.
        If rows.GetUpperBound(0) <> -1 Then
            Return rows(0).Item(1).ToString()
        End If
        Return ""
    End Function
    Public Function GetPlayListObj(ByVal ip As String) As PlayListObj
        Dim selectString As String = "[IP Address]=" & "'" & Replace(ip, "'", "''") & "'"
        Dim rows() As DataRow = ds.Tables("tbl_player").Select(selectString)
        If rows.Length = 0 Then
            Return New PlayListObj
        Else
            ' A player with no saved play list, or an unknown IP, yields a new empty PlayListObj
            ' rather than Nothing.
            If Not IsDBNull(rows(0).Item("Play List")) Then
                Dim plStr As String = rows(0).Item("Play List")
                Return PlayListObj.DeSerialize(plStr)
            End If
            Return New PlayListObj()
        End If
    End Function
    Public Function AddPlayer(ByVal ip As String, _
                              ByVal PlayerName As String, _
                              ByVal Opt As AddPlayerOpt) As Boolean
        'Check if duplicate
        Dim selectString As String = "[IP Address]=" & "'" & Replace(ip, "'", "''") & "'"
        Dim rows() As DataRow = ds.Tables("tbl_player").Select(selectString)
        ' Any existing row with this IP is handled according to Opt before the new row is loaded;
        ' whenever False is returned the table is left unchanged.
        If rows.Length > 0 Then
            'Duplicate record   
            Select Case Opt
                Case AddPlayerOpt.OVERWRITE_IF_EXISTING
                    'Delete the existing record
                    DeletePlayer(ip)
                Case AddPlayerOpt.PROMPT_IF_EXISTING
                    ' Main is passed as the owner of the dialog, and only OK lets the overwrite go
                    ' ahead.
                    Dim result = CodeProject.Dialog.MsgBox.Show(Main, _
                    "Duplicate Entry for IP: " & ip + vbCrLf & _
                    "OK to overwrite?", "", MessageBoxButtons.OKCancel)
                    If result = Windows.Forms.DialogResult.OK Then
                        'Delete the existing record
                        DeletePlayer(ip)
                    Else
                        Return False
                    End If
                Case AddPlayerOpt.SKIP_IF_EXISTING
                    Return False
                Case Else
                    Return (False)   'should never happen
            End Select
        End If
        ' LoadDataRow fills columns in order, so the table's first two columns must be IP Address
        ' and Player Name. With OverwriteChanges it updates a row matching the primary key if the
        ' table has one, otherwise it adds a new row; the play list columns start empty.
        ds.Tables("tbl_player").LoadDataRow(New Object() {ip, PlayerName}, _
                                             LoadOption.OverwriteChanges)
        Return (True)
    End Function

    Public Sub AddPlayList(ByVal ip As String, ByVal plo As PlayListObj)
        Dim selectString As String = "[IP Address]=" & "'" & Replace(ip, "'", "''") & "'"
        Dim rows() As DataRow = ds.Tables("tbl_player").Select(selectString)
        If rows.Length <> 0 Then
            rows(0).Item("Play List") = plo.Serialize()
        End If
        ' The whole DataSet, not only this row, is written as XML into the ipData setting, even
        ' when no row matched the IP.
        My.Settings.ipData = Utilities.ConvertDataSetToXML(ds)
    End Sub
    Public Sub DeletePlayer(ByVal ip As String)
        Dim selectString As String = "[IP Address]=" & "'" & Replace(ip, "'", "''") & "'"
        Dim rows() As DataRow = ds.Tables("tbl_player").Select(selectString)
        For Each dr As DataRow In rows
            dr.Delete()
        Next
        ' AcceptChanges physically removes the rows marked deleted, so Rows.Count and the loop
        ' over Rows in GetPlayerObjList no longer meet them; reading fields of a deleted row would
        ' throw.
        ds.Tables("tbl_player").AcceptChanges()
    End Sub
    Public Sub UpdatePlayer(ByVal ip As String, ByVal PlayerName As String)
        Dim selectString As String = "[IP Address]=" & "'" & Replace(ip, "'", "''") & "'"
        Dim rows() As DataRow = ds.Tables("tbl_player").Select(selectString)
        ' Every row with this IP is renamed, and an unknown IP changes nothing.
        For Each dr As DataRow In rows
            dr.Item("Player Name") = PlayerName
        Next
        ds.Tables("tbl_player").AcceptChanges()
    End Sub
    Public Function GetPlayerObjList() As List(Of PlayerObj)
        Dim L As New List(Of PlayerObj)
        For Each dr As DataRow In ds.Tables("tbl_player").Rows
            Dim PlayerName As String = ""
            ' DBNull cells become empty strings, so missing values reach PlayerObj as empty
            ' strings rather than DBNull.
            If Not IsDBNull(dr.Item("Player Name")) Then PlayerName = dr.Item("Player Name")
            Dim ip As String = ""
            If Not IsDBNull(dr.Item("IP Address")) Then ip = dr.Item("IP Address")
            Dim plo As PlayListObj
            If Not IsDBNull(dr.Item("Play List")) Then
                Dim plstr As String = dr.Item("Play List")
                plo = PlayListObj.DeSerialize(plstr)
                L.Add(New PlayerObj(PlayerName, ip, plo))
            Else
                ' Without a stored play list, the two-argument constructor gives the player a new
                ' empty PlayListObj.
                L.Add(New PlayerObj(PlayerName, ip))
            End If
        Next
        Return L
    End Function
    Public Function GetPlayerCount() As Integer
        Return ds.Tables("tbl_player").Rows.Count
    End Function

    Public Function GetLastLoadedPlayListObj(ByVal ip As String) As PlayListObj
        Dim selectString As String = "[IP Address]=" & "'" & Replace(ip, "'", "''") & "'"
        Dim rows() As DataRow = ds.Tables("tbl_player").Select(selectString)
        If rows.Length = 0 Then
            Return New PlayListObj
        Else
            ' Same lookup as GetPlayListObj, but it reads the Last Play List column instead.
            If Not IsDBNull(rows(0).Item("Last Play List")) Then
                Dim plStr As String = rows(0).Item("Last Play List")
                Return PlayListObj.DeSerialize(plStr)
            End If
            Return New PlayListObj()
        End If
    End Function

    Public Sub AddLastLoadedPlayList(ByVal ip As String, ByVal plo As PlayListObj)
        Dim selectString As String = "[IP Address]=" & "'" & Replace(ip, "'", "''") & "'"
        Dim rows() As DataRow = ds.Tables("tbl_player").Select(selectString)
        If rows.Length <> 0 Then
            rows(0).Item("Last Play List") = plo.Serialize()
        End If
        ' Persisted the same way as AddPlayList, whether or not a row matched.
        My.Settings.ipData = Utilities.ConvertDataSetToXML(ds)
    End Sub

    Public Sub DeleteAllPlayers()
        ' Rows.Clear removes the rows outright instead of marking them deleted, and it does not
        ' update the ipData setting.
        ds.Tables("tbl_player").Rows.Clear()  'Remove all rows
    End Sub
End Class
