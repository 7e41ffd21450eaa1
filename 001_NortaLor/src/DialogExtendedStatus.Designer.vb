<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogExtendedStatus
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogExtendedStatus))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.tbCurrentFile = New System.Windows.Forms.TextBox()
        Me.lblVideo = New System.Windows.Forms.Label()
        Me.tbMessages = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.tbState = New System.Windows.Forms.TextBox()
        Me.pbState = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbLastUpdated = New System.Windows.Forms.TextBox()
        Me.btnClearAll = New System.Windows.Forms.Button()
        Me.btnClearSelected = New System.Windows.Forms.Button()
        Me.lvFilesOnPlayer = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.tbTemplate = New System.Windows.Forms.TextBox()
        Me.lblFilesOnPlayer = New System.Windows.Forms.Label()
        Me.imgListStates = New System.Windows.Forms.ImageList(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblPlayerName = New System.Windows.Forms.Label()
        Me.lblPlayerIP = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblTotalSize = New System.Windows.Forms.Label()
        Me.lblFreeSpace = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.pbState, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.btnCancel, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(182, 564)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(76, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 3
        Me.OK_Button.Text = "OK"
        '
        'tbCurrentFile
        '
        Me.tbCurrentFile.Location = New System.Drawing.Point(15, 120)
        Me.tbCurrentFile.Name = "tbCurrentFile"
        Me.tbCurrentFile.ReadOnly = True
        Me.tbCurrentFile.Size = New System.Drawing.Size(494, 20)
        Me.tbCurrentFile.TabIndex = 1
        Me.tbCurrentFile.TabStop = False
        Me.tbCurrentFile.Text = "<none>"
        '
        'lblVideo
        '
        Me.lblVideo.AutoSize = True
        Me.lblVideo.Location = New System.Drawing.Point(12, 104)
        Me.lblVideo.Name = "lblVideo"
        Me.lblVideo.Size = New System.Drawing.Size(90, 13)
        Me.lblVideo.TabIndex = 3
        Me.lblVideo.Text = "Current Video File"
        '
        'tbMessages
        '
        Me.tbMessages.Location = New System.Drawing.Point(15, 413)
        Me.tbMessages.Multiline = True
        Me.tbMessages.Name = "tbMessages"
        Me.tbMessages.ReadOnly = True
        Me.tbMessages.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbMessages.Size = New System.Drawing.Size(494, 111)
        Me.tbMessages.TabIndex = 5
        Me.tbMessages.WordWrap = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 397)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(25, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Log"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.tbState)
        Me.GroupBox1.Controls.Add(Me.pbState)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 34)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(265, 60)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Player Status"
        '
        'tbState
        '
        Me.tbState.BackColor = System.Drawing.SystemColors.Window
        Me.tbState.Location = New System.Drawing.Point(60, 19)
        Me.tbState.Multiline = True
        Me.tbState.Name = "tbState"
        Me.tbState.ReadOnly = True
        Me.tbState.Size = New System.Drawing.Size(194, 33)
        Me.tbState.TabIndex = 24
        Me.tbState.TabStop = False
        '
        'pbState
        '
        Me.pbState.Location = New System.Drawing.Point(6, 19)
        Me.pbState.Name = "pbState"
        Me.pbState.Size = New System.Drawing.Size(42, 33)
        Me.pbState.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pbState.TabIndex = 23
        Me.pbState.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(317, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 13)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "Last Updated"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 152)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 13)
        Me.Label2.TabIndex = 27
        Me.Label2.Text = "Current Template"
        '
        'tbLastUpdated
        '
        Me.tbLastUpdated.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tbLastUpdated.Location = New System.Drawing.Point(320, 54)
        Me.tbLastUpdated.Name = "tbLastUpdated"
        Me.tbLastUpdated.ReadOnly = True
        Me.tbLastUpdated.Size = New System.Drawing.Size(157, 13)
        Me.tbLastUpdated.TabIndex = 19
        Me.tbLastUpdated.TabStop = False
        Me.tbLastUpdated.Text = "?"
        '
        'btnClearAll
        '
        Me.btnClearAll.Image = CType(resources.GetObject("btnClearAll.Image"), System.Drawing.Image)
        Me.btnClearAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClearAll.Location = New System.Drawing.Point(464, 374)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(45, 23)
        Me.btnClearAll.TabIndex = 2
        Me.btnClearAll.Text = "All"
        Me.btnClearAll.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClearAll.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnClearAll.UseVisualStyleBackColor = True
        '
        'btnClearSelected
        '
        Me.btnClearSelected.Image = CType(resources.GetObject("btnClearSelected.Image"), System.Drawing.Image)
        Me.btnClearSelected.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClearSelected.Location = New System.Drawing.Point(380, 374)
        Me.btnClearSelected.Name = "btnClearSelected"
        Me.btnClearSelected.Size = New System.Drawing.Size(77, 23)
        Me.btnClearSelected.TabIndex = 1
        Me.btnClearSelected.Text = "Selected"
        Me.btnClearSelected.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClearSelected.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnClearSelected.UseVisualStyleBackColor = True
        '
        'lvFilesOnPlayer
        '
        Me.lvFilesOnPlayer.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lvFilesOnPlayer.FullRowSelect = True
        Me.lvFilesOnPlayer.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvFilesOnPlayer.Location = New System.Drawing.Point(15, 220)
        Me.lvFilesOnPlayer.Name = "lvFilesOnPlayer"
        Me.lvFilesOnPlayer.Size = New System.Drawing.Size(494, 148)
        Me.lvFilesOnPlayer.TabIndex = 0
        Me.lvFilesOnPlayer.UseCompatibleStateImageBehavior = False
        Me.lvFilesOnPlayer.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "File Name"
        Me.ColumnHeader1.Width = 359
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "File Size"
        Me.ColumnHeader2.Width = 182
        '
        'tbTemplate
        '
        Me.tbTemplate.Location = New System.Drawing.Point(15, 167)
        Me.tbTemplate.Name = "tbTemplate"
        Me.tbTemplate.ReadOnly = True
        Me.tbTemplate.Size = New System.Drawing.Size(494, 20)
        Me.tbTemplate.TabIndex = 25
        Me.tbTemplate.TabStop = False
        Me.tbTemplate.Text = "<none>"
        '
        'lblFilesOnPlayer
        '
        Me.lblFilesOnPlayer.AutoSize = True
        Me.lblFilesOnPlayer.Location = New System.Drawing.Point(12, 204)
        Me.lblFilesOnPlayer.Name = "lblFilesOnPlayer"
        Me.lblFilesOnPlayer.Size = New System.Drawing.Size(75, 13)
        Me.lblFilesOnPlayer.TabIndex = 15
        Me.lblFilesOnPlayer.Text = "Files on Player"
        '
        'imgListStates
        '
        Me.imgListStates.ImageStream = CType(resources.GetObject("imgListStates.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgListStates.TransparentColor = System.Drawing.Color.Transparent
        Me.imgListStates.Images.SetKeyName(0, "l_smiley_1.bmp")
        Me.imgListStates.Images.SetKeyName(1, "warning.gif")
        Me.imgListStates.Images.SetKeyName(2, "error.gif")
        Me.imgListStates.Images.SetKeyName(3, "green_bullet1.gif")
        Me.imgListStates.Images.SetKeyName(4, "Green.bmp")
        Me.imgListStates.Images.SetKeyName(5, "BlankSmall.png")
        Me.imgListStates.Images.SetKeyName(6, "smile15.gif")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 13)
        Me.Label3.TabIndex = 33
        Me.Label3.Text = "Player Name:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(293, 9)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(52, 13)
        Me.Label5.TabIndex = 34
        Me.Label5.Text = "Player IP:"
        '
        'lblPlayerName
        '
        Me.lblPlayerName.AutoSize = True
        Me.lblPlayerName.BackColor = System.Drawing.SystemColors.Window
        Me.lblPlayerName.Location = New System.Drawing.Point(88, 9)
        Me.lblPlayerName.Name = "lblPlayerName"
        Me.lblPlayerName.Size = New System.Drawing.Size(58, 13)
        Me.lblPlayerName.TabIndex = 35
        Me.lblPlayerName.Text = "                 "
        '
        'lblPlayerIP
        '
        Me.lblPlayerIP.AutoSize = True
        Me.lblPlayerIP.BackColor = System.Drawing.SystemColors.Window
        Me.lblPlayerIP.Location = New System.Drawing.Point(351, 9)
        Me.lblPlayerIP.Name = "lblPlayerIP"
        Me.lblPlayerIP.Size = New System.Drawing.Size(55, 13)
        Me.lblPlayerIP.TabIndex = 36
        Me.lblPlayerIP.Text = "                "
        '
        'PictureBox2
        '
        Me.PictureBox2.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.InitialImage = CType(resources.GetObject("PictureBox2.InitialImage"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(150, 530)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(224, 28)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox2.TabIndex = 38
        Me.PictureBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.InitialImage = CType(resources.GetObject("PictureBox1.InitialImage"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(150, 530)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(224, 28)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 37
        Me.PictureBox1.TabStop = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(147, 204)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(93, 13)
        Me.Label6.TabIndex = 39
        Me.Label6.Text = "Total Size of Files:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(332, 204)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(111, 13)
        Me.Label7.TabIndex = 40
        Me.Label7.Text = "Free Space Available:"
        '
        'lblTotalSize
        '
        Me.lblTotalSize.AutoSize = True
        Me.lblTotalSize.BackColor = System.Drawing.SystemColors.Window
        Me.lblTotalSize.Location = New System.Drawing.Point(246, 204)
        Me.lblTotalSize.Name = "lblTotalSize"
        Me.lblTotalSize.Size = New System.Drawing.Size(58, 13)
        Me.lblTotalSize.TabIndex = 41
        Me.lblTotalSize.Text = "                 "
        '
        'lblFreeSpace
        '
        Me.lblFreeSpace.AutoSize = True
        Me.lblFreeSpace.BackColor = System.Drawing.SystemColors.Window
        Me.lblFreeSpace.Location = New System.Drawing.Point(449, 204)
        Me.lblFreeSpace.Name = "lblFreeSpace"
        Me.lblFreeSpace.Size = New System.Drawing.Size(55, 13)
        Me.lblFreeSpace.TabIndex = 42
        Me.lblFreeSpace.Text = "                "
        '
        'DialogExtendedStatus
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(524, 605)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblFreeSpace)
        Me.Controls.Add(Me.lblTotalSize)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.lblPlayerIP)
        Me.Controls.Add(Me.lblPlayerName)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lvFilesOnPlayer)
        Me.Controls.Add(Me.tbLastUpdated)
        Me.Controls.Add(Me.tbTemplate)
        Me.Controls.Add(Me.btnClearAll)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnClearSelected)
        Me.Controls.Add(Me.tbMessages)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.tbCurrentFile)
        Me.Controls.Add(Me.lblFilesOnPlayer)
        Me.Controls.Add(Me.lblVideo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogExtendedStatus"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Player Status"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.pbState, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents tbCurrentFile As System.Windows.Forms.TextBox
    Friend WithEvents lblVideo As System.Windows.Forms.Label
    Friend WithEvents tbMessages As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblFilesOnPlayer As System.Windows.Forms.Label
    Friend WithEvents tbLastUpdated As System.Windows.Forms.TextBox
    Friend WithEvents tbState As System.Windows.Forms.TextBox
    Friend WithEvents pbState As System.Windows.Forms.PictureBox
    Friend WithEvents imgListStates As System.Windows.Forms.ImageList
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbTemplate As System.Windows.Forms.TextBox
    Friend WithEvents lvFilesOnPlayer As System.Windows.Forms.ListView
    Friend WithEvents btnClearAll As System.Windows.Forms.Button
    Friend WithEvents btnClearSelected As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblPlayerName As System.Windows.Forms.Label
    Friend WithEvents lblPlayerIP As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblTotalSize As System.Windows.Forms.Label
    Friend WithEvents lblFreeSpace As System.Windows.Forms.Label

End Class
