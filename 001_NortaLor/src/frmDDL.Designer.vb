<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDDL
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lstFiles As System.Windows.Forms.ListBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDDL))
        Me.lstFiles = New System.Windows.Forms.ListBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnSAVE = New System.Windows.Forms.Button()
        Me.dlgSAVE = New System.Windows.Forms.SaveFileDialog()
        Me.lblINFO = New System.Windows.Forms.Label()
        Me.btnUp = New System.Windows.Forms.Button()
        Me.btnDown = New System.Windows.Forms.Button()
        Me.btnOPEN = New System.Windows.Forms.Button()
        Me.btnSaveChanges = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnClearAll = New System.Windows.Forms.Button()
        Me.btnClearSelected = New System.Windows.Forms.Button()
        Me.cbFullPath = New System.Windows.Forms.CheckBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.txtPlayer = New System.Windows.Forms.TextBox()
        Me.btnSortDesc = New System.Windows.Forms.Button()
        Me.btnSortAsc = New System.Windows.Forms.Button()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstFiles
        '
        Me.lstFiles.AllowDrop = True
        Me.lstFiles.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstFiles.ContextMenuStrip = Me.ContextMenuStrip1
        Me.lstFiles.HorizontalScrollbar = True
        Me.lstFiles.ItemHeight = 16
        Me.lstFiles.Location = New System.Drawing.Point(10, 78)
        Me.lstFiles.Name = "lstFiles"
        Me.lstFiles.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstFiles.Size = New System.Drawing.Size(597, 210)
        Me.lstFiles.TabIndex = 0
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToolStripMenuItem, Me.CutToolStripMenuItem, Me.DeleteToolStripMenuItem, Me.PasteToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(147, 108)
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(146, 26)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'CutToolStripMenuItem
        '
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        Me.CutToolStripMenuItem.Size = New System.Drawing.Size(146, 26)
        Me.CutToolStripMenuItem.Text = "Cut"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(146, 26)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(146, 26)
        Me.PasteToolStripMenuItem.Text = "Paste"
        '
        'btnSAVE
        '
        Me.btnSAVE.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnSAVE.Location = New System.Drawing.Point(454, 387)
        Me.btnSAVE.Name = "btnSAVE"
        Me.btnSAVE.Size = New System.Drawing.Size(153, 26)
        Me.btnSAVE.TabIndex = 1
        Me.btnSAVE.Text = "Export to File"
        '
        'dlgSAVE
        '
        Me.dlgSAVE.DefaultExt = "lst"
        Me.dlgSAVE.Filter = "List File (*.lst)|*.lst"
        Me.dlgSAVE.RestoreDirectory = True
        Me.dlgSAVE.Title = "Save File List"
        '
        'lblINFO
        '
        Me.lblINFO.Location = New System.Drawing.Point(10, 52)
        Me.lblINFO.Name = "lblINFO"
        Me.lblINFO.Size = New System.Drawing.Size(271, 20)
        Me.lblINFO.TabIndex = 3
        Me.lblINFO.Text = "Drag and drop video files into box below or"
        Me.lblINFO.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnUp
        '
        Me.btnUp.AutoSize = True
        Me.btnUp.Image = CType(resources.GetObject("btnUp.Image"), System.Drawing.Image)
        Me.btnUp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnUp.Location = New System.Drawing.Point(8, 313)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(68, 32)
        Me.btnUp.TabIndex = 4
        Me.btnUp.Text = "Up"
        Me.btnUp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnUp.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnUp.UseVisualStyleBackColor = True
        '
        'btnDown
        '
        Me.btnDown.AutoSize = True
        Me.btnDown.Image = CType(resources.GetObject("btnDown.Image"), System.Drawing.Image)
        Me.btnDown.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDown.Location = New System.Drawing.Point(107, 313)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(87, 32)
        Me.btnDown.TabIndex = 5
        Me.btnDown.Text = "Down"
        Me.btnDown.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDown.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnDown.UseVisualStyleBackColor = True
        '
        'btnOPEN
        '
        Me.btnOPEN.Location = New System.Drawing.Point(259, 387)
        Me.btnOPEN.Name = "btnOPEN"
        Me.btnOPEN.Size = New System.Drawing.Size(154, 27)
        Me.btnOPEN.TabIndex = 6
        Me.btnOPEN.Text = "Import from File"
        '
        'btnSaveChanges
        '
        Me.btnSaveChanges.Location = New System.Drawing.Point(7, 388)
        Me.btnSaveChanges.Name = "btnSaveChanges"
        Me.btnSaveChanges.Size = New System.Drawing.Size(81, 26)
        Me.btnSaveChanges.TabIndex = 7
        Me.btnSaveChanges.Text = "Save"
        Me.btnSaveChanges.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(95, 388)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 26)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnClearAll
        '
        Me.btnClearAll.AutoSize = True
        Me.btnClearAll.Image = CType(resources.GetObject("btnClearAll.Image"), System.Drawing.Image)
        Me.btnClearAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClearAll.Location = New System.Drawing.Point(553, 313)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(59, 32)
        Me.btnClearAll.TabIndex = 9
        Me.btnClearAll.Text = "All"
        Me.btnClearAll.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClearAll.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnClearAll.UseVisualStyleBackColor = True
        '
        'btnClearSelected
        '
        Me.btnClearSelected.AutoSize = True
        Me.btnClearSelected.Image = CType(resources.GetObject("btnClearSelected.Image"), System.Drawing.Image)
        Me.btnClearSelected.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClearSelected.Location = New System.Drawing.Point(425, 313)
        Me.btnClearSelected.Name = "btnClearSelected"
        Me.btnClearSelected.Size = New System.Drawing.Size(107, 32)
        Me.btnClearSelected.TabIndex = 10
        Me.btnClearSelected.Text = "Selected"
        Me.btnClearSelected.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClearSelected.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnClearSelected.UseVisualStyleBackColor = True
        '
        'cbFullPath
        '
        Me.cbFullPath.AutoSize = True
        Me.cbFullPath.Location = New System.Drawing.Point(490, 52)
        Me.cbFullPath.Name = "cbFullPath"
        Me.cbFullPath.Size = New System.Drawing.Size(123, 21)
        Me.cbFullPath.TabIndex = 11
        Me.cbFullPath.Text = "Show Full Path"
        Me.cbFullPath.UseVisualStyleBackColor = True
        '
        'btnBrowse
        '
        Me.btnBrowse.AutoSize = True
        Me.btnBrowse.Image = CType(resources.GetObject("btnBrowse.Image"), System.Drawing.Image)
        Me.btnBrowse.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnBrowse.Location = New System.Drawing.Point(310, 37)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(110, 38)
        Me.btnBrowse.TabIndex = 12
        Me.btnBrowse.Text = "Add Files"
        Me.btnBrowse.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnBrowse.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'txtPlayer
        '
        Me.txtPlayer.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtPlayer.Location = New System.Drawing.Point(13, 15)
        Me.txtPlayer.Name = "txtPlayer"
        Me.txtPlayer.ReadOnly = True
        Me.txtPlayer.Size = New System.Drawing.Size(505, 15)
        Me.txtPlayer.TabIndex = 13
        Me.txtPlayer.TabStop = False
        Me.txtPlayer.Text = "Playlist for Player ,IP"
        '
        'btnSortDesc
        '
        Me.btnSortDesc.AutoSize = True
        Me.btnSortDesc.Image = CType(resources.GetObject("btnSortDesc.Image"), System.Drawing.Image)
        Me.btnSortDesc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSortDesc.Location = New System.Drawing.Point(323, 313)
        Me.btnSortDesc.Name = "btnSortDesc"
        Me.btnSortDesc.Size = New System.Drawing.Size(77, 32)
        Me.btnSortDesc.TabIndex = 32
        Me.btnSortDesc.Text = "Sort"
        Me.btnSortDesc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSortDesc.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSortDesc.UseVisualStyleBackColor = True
        '
        'btnSortAsc
        '
        Me.btnSortAsc.AutoSize = True
        Me.btnSortAsc.Image = CType(resources.GetObject("btnSortAsc.Image"), System.Drawing.Image)
        Me.btnSortAsc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSortAsc.Location = New System.Drawing.Point(221, 312)
        Me.btnSortAsc.Name = "btnSortAsc"
        Me.btnSortAsc.Size = New System.Drawing.Size(77, 32)
        Me.btnSortAsc.TabIndex = 31
        Me.btnSortAsc.Text = "Sort"
        Me.btnSortAsc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSortAsc.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSortAsc.UseVisualStyleBackColor = True
        '
        'frmDDL
        '
        Me.AllowDrop = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(506, 373)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnSortDesc)
        Me.Controls.Add(Me.btnSortAsc)
        Me.Controls.Add(Me.txtPlayer)
        Me.Controls.Add(Me.lblINFO)
        Me.Controls.Add(Me.cbFullPath)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.btnClearAll)
        Me.Controls.Add(Me.btnClearSelected)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.lstFiles)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnDown)
        Me.Controls.Add(Me.btnSaveChanges)
        Me.Controls.Add(Me.btnSAVE)
        Me.Controls.Add(Me.btnOPEN)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDDL"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Play List Editor"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSAVE As System.Windows.Forms.Button
    Friend WithEvents dlgSAVE As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents btnOPEN As System.Windows.Forms.Button
    Friend WithEvents btnSaveChanges As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnClearAll As System.Windows.Forms.Button
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnClearSelected As System.Windows.Forms.Button
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cbFullPath As System.Windows.Forms.CheckBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents txtPlayer As System.Windows.Forms.TextBox
    Friend WithEvents btnSortDesc As System.Windows.Forms.Button
    Friend WithEvents btnSortAsc As System.Windows.Forms.Button
    Friend WithEvents lblINFO As System.Windows.Forms.Label

End Class
