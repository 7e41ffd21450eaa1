Option Explicit On
Imports System.Collections.Generic
Imports System.IO

Public Class frmDDL
    ''' <summary>
    ''' Wraps one path. ToString decides what the ListBox shows: any format other than
    ''' FORMAT_FILENAME_ONLY shows the full path.
    ''' </summary>
    Private Class PlaylistItem
        Public Const FORMAT_FULL As Integer = 0
        Public Const FORMAT_DEFAULT As Integer = FORMAT_FULL
        Public Const FORMAT_FILENAME_ONLY As Integer = 2
        Private sFormat As Integer
        Private mFullPath As String
        Private mFilename As String
        Sub New(ByVal FullPath As String)
            mFullPath = FullPath
            ' The file name is taken once at construction and never recomputed.
            mFilename = System.IO.Path.GetFileName(FullPath)
            sFormat = FORMAT_DEFAULT
        End Sub
        ReadOnly Property FullPath() As String
            Get
                Return mFullPath
            End Get
        End Property

        ReadOnly Property FileName() As String
            Get
                Return mFilename
            End Get
        End Property

        Property ToStringFormat() As Integer
            Get
                Return sFormat
            End Get
            Set(ByVal value As Integer)
                sFormat = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            ' Depending on the value of sFormat return either the filename or the full path.
            Select Case sFormat
                Case FORMAT_FULL
                    Return FullPath
                Case FORMAT_FILENAME_ONLY
                    Return FileName
                Case Else
                    Return FullPath
            End Select
        End Function
    End Class

    Private Sub lstFiles_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstFiles.DragDrop
        Dim droppedFiles() As String
        Dim indx As Integer

        'get file list
        droppedFiles = CType(e.Data.GetData(DataFormats.FileDrop), System.String())
        For indx = 0 To droppedFiles.GetUpperBound(0)
            Me.AddListBoxItem(droppedFiles(indx))
        Next
    End Sub

    Private Sub lstFiles_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstFiles.DragEnter
        ' Without an effect other than None the drop is refused and DragDrop never fires; only
        ' files are taken.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Copy
    End Sub

    Private Sub frmDDL_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.AllowDrop = True
        lstFiles.AllowDrop = True
    End Sub

    Private Sub lstFiles_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstFiles.DragOver

    End Sub

    Private Sub btnSAVE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSAVE.Click
        If dlgSAVE.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        If Not WriteXMLPlayList(dlgSAVE.FileName) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Unable to write file!", "", MessageBoxButtons.OK)
        End If
    End Sub

    Private Sub btnSAVE_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles btnSAVE.KeyPress
    End Sub

    Private Sub lstFiles_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstFiles.KeyPress
    End Sub

    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        'move position of selected item up in the list
        MoveItem("up")
    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        'move position of selected item down in the list
        MoveItem("down")
    End Sub


    ''' <summary>
    ''' Moves every selected item one place, keeping selected blocks together. If a selected item is
    ''' already at the top (or the bottom), the loop exits at once and nothing moves. For example,
    ''' with A B C D and B, C selected, "up" gives B C A D.
    ''' </summary>
    Private Sub MoveItem(ByVal action As String)

        If lstFiles.Items.Count < 1 Then Exit Sub
        If lstFiles.SelectedIndex < 0 Then Exit Sub

        Dim Count As Integer, indx As Integer
        Dim TempItem As Object


        'use indexes into listbox and swap items.  Move index
        'must move up from the bottom of the list and look for
        ' selected items as it goes.  Fairly simple loops
        If action = "up" Then
            Count = lstFiles.Items.Count
            ' The up loop scans from the top down. A moved item lands at indx-1, which has already
            ' been scanned, so no item moves twice in one click.
            For indx = 0 To Count - 1
                If lstFiles.GetSelected(indx) Then    'it is a selected item
                    If indx = 0 Then Exit For    'already at top
                    TempItem = lstFiles.Items(indx)
                    lstFiles.Items.RemoveAt(indx)
                    lstFiles.Items.Insert(indx - 1, TempItem)
                    ' RemoveAt drops the item's selection, so it is selected again at its new
                    ' index. That way repeated clicks keep moving the same block.
                    lstFiles.SetSelected(indx - 1, True)
                End If
            Next
        End If

        If action = "down" Then
            Count = lstFiles.Items.Count
            ' The down loop scans from the bottom up for the same reason as the up loop.
            For indx = Count - 1 To 0 Step -1
                If lstFiles.GetSelected(indx) Then    'it is a selected item
                    If indx = Count - 1 Then Exit For    'alrady at bottom
                    TempItem = lstFiles.Items(indx)
                    lstFiles.Items.RemoveAt(indx)
                    lstFiles.Items.Insert(indx + 1, TempItem)
                    lstFiles.SetSelected(indx + 1, True)
                End If
            Next
        End If

    End Sub

    Private Sub btnSaveChanges_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveChanges.Click

        'Return true to the caller and exit
        If ValidatePL() = True Then
            ' Setting DialogResult tells the caller to read the result through GetPlayListObj.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        'set dialog result and return to caller
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    ''' <summary>
    ''' The fields this dialog does not edit are filled with fixed values.
    ''' </summary>
    Public Function GetPlayListObj() As PlayListObj

        Dim countr As Integer
        Dim plo As New PlayListObj

        'populate information not collected here
        plo.PlayListName = "not used"
        plo.TemplateEnabled = False
        plo.TemplateURL = ""
        plo.VideoLeft = 0
        plo.VideoTop = 0
        plo.VideoWidth = 100
        plo.VideoHeight = 100
        plo.RefreshEnabled = False

        'populate playlist
        For countr = 0 To lstFiles.Items.Count - 1
            ' The full path is always exported, whatever the display setting.
            plo.PlayList.Add(CStr(lstFiles.Items(countr).FullPath))
        Next
        Return plo
    End Function

    ''' <summary>
    ''' Replaces the whole list rather than appending, so importing a file discards the current
    ''' entries.
    ''' </summary>
    Public Sub SetPlayList(ByVal plo As PlayListObj)
        'clear listbox
        lstFiles.Items.Clear()
        For Each sItem As String In plo.PlayList
            Me.AddListBoxItem(sItem)
        Next
    End Sub


    Private Sub PasteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click

        'get whatever is on the clipboard
        Dim CBitem As String
        Dim CBitemsList() As String
        ' File-drop data takes priority over text when both are on the clipboard.
        If Windows.Forms.Clipboard.GetDataObject.GetDataPresent(DataFormats.FileDrop) = True Then
            For Each CBitem In CType(Windows.Forms.Clipboard.GetDataObject.GetData(DataFormats.FileDrop), System.Collections.IEnumerable)
                Me.AddListBoxItem(CBitem)
            Next
        ElseIf Windows.Forms.Clipboard.ContainsText = True Then
            'if item copied from explorerm it gets pasted as text on clipboard
            CBitem = Clipboard.GetDataObject.GetData(DataFormats.Text).ToString

            'Support multi select paste.  Separate items with line returns and send 
            'each item seperately to listbox.
            CBitemsList = CBitem.Split(vbCr)
            ' Splitting on CR and then trimming LF handles CRLF lines. For example, "a.mp4" CRLF
            ' "b.mp4" gives "a.mp4" and LF+"b.mp4", which trims to "b.mp4". Blank pieces are
            ' skipped, including the empty first piece that Copy produces.
            For Each CBitem In CBitemsList
                CBitem = CBitem.Trim(vbCr, vbLf, " ")
                If CBitem.Length <> 0 Then AddListBoxItem(CBitem)
            Next
        End If

    End Sub

    Private Sub ContextMenuStrip1_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        'if there is something to paste in the clipboard, then allow paste from
        'context menu. To display the context menu need to right click on the
        'form surface     
        If Windows.Forms.Clipboard.GetDataObject.GetDataPresent(DataFormats.FileDrop) Or _
            Windows.Forms.Clipboard.GetDataObject.GetDataPresent(DataFormats.Text) Then
            PasteToolStripMenuItem.Enabled = True
        Else
            PasteToolStripMenuItem.Enabled = False
        End If
    End Sub

    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        lstFiles.Items.Clear()
    End Sub

    Private Sub DeleteSelected()
        Dim objItem As Object
        Dim objList As New List(Of Object)

        'collect selected items in the lstFiles control 
        'NOTE: cant remove items from listbox while iterating through collection
        'in for/next loop. Collect items in list object and then remove.
        For Each objItem In lstFiles.SelectedItems
            objList.Add(objItem)
        Next objItem

        'remove items from listbox
        For Each objItem In objList
            ' PlaylistItem does not override Equals, so Remove matches by reference. Two entries
            ' with the same path are still removed separately.
            lstFiles.Items.Remove(objItem)
        Next objItem
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        DeleteSelected()
    End Sub

    Private Sub btnClearSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSelected.Click
        DeleteSelected()
    End Sub

    Private Sub btnOPEN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOPEN.Click
        Dim fDialog As New OpenFileDialog

        'pick a file with name box, but a single file.  filter only on extensions
        fDialog.Filter = "List File (*.lst)|*.lst"
        If fDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

        'read file.  If unable to read then exit routine -- read should produce 
        'error message
        If Not ReadXMLPlayList(fDialog.FileName) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Unable to read file!", "", MessageBoxButtons.OK)
            Exit Sub
        End If

    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        ' The clipboard is cleared first so old text is not carried into the result. Each path is
        ' prefixed with CRLF, so the text starts with a line break.
        My.Computer.Clipboard.Clear()
        For Each strFile As PlaylistItem In lstFiles.SelectedItems
            My.Computer.Clipboard.SetText(My.Computer.Clipboard.GetText & vbCrLf & strFile.FullPath)
        Next
    End Sub

    Private Sub CutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutToolStripMenuItem.Click
        ' Copying must happen before DeleteSelected. Once the items are removed, nothing is left
        ' selected to copy.
        My.Computer.Clipboard.Clear()
        For Each strFile As PlaylistItem In lstFiles.SelectedItems
            My.Computer.Clipboard.SetText(My.Computer.Clipboard.GetText & vbCrLf & strFile.FullPath)
        Next
        DeleteSelected()
    End Sub

    Private Sub lstFiles_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstFiles.KeyDown
        If e.KeyCode = Keys.Delete Then DeleteSelected()
    End Sub

    ''' <summary>
    ''' Sort keys are the display text, so the order is by file name or by full path depending on
    ''' cbFullPath. The list is rebuilt through AddListBoxItem, which clears the selection.
    ''' </summary>
    Private Sub SortListbox(ByVal Asc As Boolean)
        Dim s As String
        Dim sl As New SortedList
        Dim li As PlaylistItem
        Dim i As Object
        ' Put together pairs of formatted filenames and their full paths
        ' Then sort them. Create an array list object and populate it with
        ' sorted filenames. Then clear the existing list box and populate
        ' all files in the array list
        For Each li In lstFiles.Items
            s = li.ToString 'Created a custom object containing filename for sorting
            ' SortedList rejects duplicate keys, so a "." is appended until the key is unique. Two
            ' "clip.mp4" entries become "clip.mp4" and "clip.mp4.", and the later one sorts right
            ' after the earlier one.
            While sl.ContainsKey(s)
                s &= "."
            End While
            sl.Add(s, li.FullPath)
        Next
        lstFiles.Items.Clear()

        'Fill in the sorted values in ascending or descending order
        Dim sortedFiles As New List(Of String)
        For Each i In sl.Keys
            sortedFiles.Add(sl(i).ToString)
        Next
        If Asc = True Then
        Else
            ' Descending order is simply the ascending result reversed.
            sortedFiles.Reverse()
        End If


        For Each s In sortedFiles
            Me.AddListBoxItem(s)
        Next
    End Sub

    ''' <summary>
    ''' Every add path goes through here, so new items take the display format of cbFullPath at the
    ''' moment they are added.
    ''' </summary>
    Private Sub AddListBoxItem(ByVal FullFilePath As String)
        Dim pli As New PlaylistItem(FullFilePath)
        If cbFullPath.Checked = True Then
            pli.ToStringFormat = PlaylistItem.FORMAT_FULL
        Else
            pli.ToStringFormat = PlaylistItem.FORMAT_FILENAME_ONLY
        End If
        lstFiles.Items.Add(pli)
    End Sub

    ''' <summary>
    ''' The ListBox does not refresh its cached text when ToStringFormat changes, so the items are
    ''' cleared and added again to redraw them. This also drops the selection. With an empty list
    ''' the array has zero length and AddRange adds nothing.
    ''' </summary>
    Private Sub cbFullPath_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFullPath.CheckedChanged
        ' Changes the contents of the file names in the listbox depending on the 
        ' check box value. This creates one hell of a kludge, but there is currently
        ' only one object in the listbox (PlaylistItem) so I will extract the data
        ' and repopulate the list.
        Dim items(lstFiles.Items.Count - 1) As Object
        For i As Integer = 0 To lstFiles.Items.Count - 1
            If cbFullPath.Checked = True Then
                ' Items holds Object, so this property access and the FullPath access in
                ' GetPlayListObj rely on late binding. They compile only with Option Strict Off.
                lstFiles.Items(i).ToStringFormat = PlaylistItem.FORMAT_FULL
            Else
                lstFiles.Items(i).ToStringFormat = PlaylistItem.FORMAT_FILENAME_ONLY
            End If
            items(i) = lstFiles.Items(i)
        Next
        lstFiles.Items.Clear()
        lstFiles.Items.AddRange(items)
    End Sub

    Private Function ReadXMLPlayList(ByVal file As String) As Boolean
        Dim retVal As Boolean = True
        Dim strXML As String = GetFileContents(file)
        ' A read error and an empty file both end up here and count as failure.
        If strXML.Length = 0 Then Return False
        Try
            ' DeSerialize runs before SetPlayList clears the list, so a file that fails to parse
            ' leaves the current entries untouched.
            Dim plo As PlayListObj = PlayListObj.DeSerialize(strXML)
            Me.SetPlayList(plo)
        Catch ex As Exception
            retVal = False
        End Try
        Return retVal
    End Function
    Private Function WriteXMLPlayList(ByVal file As String) As Boolean
        Return SaveTextToFile(GetPlayListObj().Serialize, file)
    End Function

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim fDialog As New OpenFileDialog
        Dim aFile As String
        ' The "All files" entry lets files of any extension be added.
        fDialog.Filter = "Video files |*.mpg;*.wmv;*.ts;*.mpeg;*.avi;*.mp1;*.mp2;*.mp3;*.mp4;*.m1v;*.m2v;*.mov;*.mpa;*.mpv|All files|*.*"
        fDialog.Multiselect = True
        If fDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

        'Add to listbox the filenames based on the check box settings
        For Each aFile In fDialog.FileNames
            AddListBoxItem(aFile)
        Next
    End Sub

    Public Sub SetPlayerDescription(ByVal pd As String)
        txtPlayer.Text = pd
    End Sub
    ''' <summary>
    ''' On failure this returns an empty string and puts the exception message in ErrInfo.
    ''' </summary>
    Private Function GetFileContents(ByVal FullPath As String, _
            Optional ByRef ErrInfo As String = "") As String

        Dim strContents As String
        Dim objReader As StreamReader
        Try
            objReader = New StreamReader(FullPath)
            Using objReader
                strContents = objReader.ReadToEnd()
            End Using
            Return strContents
        Catch Ex As Exception
            ErrInfo = Ex.Message
            Return ""
        End Try
    End Function
    Private Function SaveTextToFile(ByVal strData As String, _
    ByVal FullPath As String, _
    Optional ByVal ErrInfo As String = "") _
    As Boolean
        Dim bAns As Boolean = False
        Dim objWriter As StreamWriter
        Try
            ' StreamWriter overwrites an existing file.
            objWriter = New StreamWriter(FullPath)
            Using objWriter
                objWriter.Write(strData)
            End Using
            ' Set only after both the write and the close succeed.
            bAns = True
        Catch Ex As Exception
            ErrInfo = Ex.Message
        End Try
        Return bAns
    End Function

    ''' <summary>
    ''' Save closes the dialog only when this returns True.
    ''' </summary>
    Private Function ValidatePL() As Boolean

        'add validation steps here as necessary
        Return True

    End Function

    Private Sub btnTemplateBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim fDialog As New OpenFileDialog
        fDialog.Filter = "HTML files (*.htm,*.html) |*.htm;*.html"
        fDialog.Multiselect = False
        If fDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

    End Sub

    Private Sub btnSortAsc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSortAsc.Click
        Me.SortListbox(True)
    End Sub

    Private Sub btnSortDesc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSortDesc.Click
        Me.SortListbox(False)
    End Sub

    Private Sub chkbDoNotRefresh_CheckedChanged(sender As Object, e As EventArgs)
    End Sub
End Class
