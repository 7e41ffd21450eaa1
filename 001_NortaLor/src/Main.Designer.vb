<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.SearchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TemplateOptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RemoveSixButtonToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SixButtonToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EraseXAPPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LoadXAPPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SoftwareUpgradeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FirmwareUpgradeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MaintenanceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MaintenanceModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteInfoScreenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ShowInfoScreenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ResolutionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FormatFlashCardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MonitorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PlayerStatusToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FileManagerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PlayListsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PlayersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RegisterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CheckForUpdatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PanelLeft = New System.Windows.Forms.Panel
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.PanelMain = New System.Windows.Forms.Panel
        Me.gbPlayer = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbName = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.tbIP = New System.Windows.Forms.TextBox
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnRename = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.gbServer = New System.Windows.Forms.GroupBox
        Me.cbAutoDetect = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbServerIP = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbServerPort = New System.Windows.Forms.TextBox
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.RegisterTimer = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip1.SuspendLayout()
        Me.PanelLeft.SuspendLayout()
        Me.PanelMain.SuspendLayout()
        Me.gbPlayer.SuspendLayout()
        Me.gbServer.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.PlayersToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(656, 24)
        Me.MenuStrip1.TabIndex = 0
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'PlayersToolStripMenuItem
        '
        Me.PlayersToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PlayListsToolStripMenuItem, Me.FileManagerToolStripMenuItem, Me.PlayerStatusToolStripMenuItem, Me.MonitorToolStripMenuItem, Me.SearchToolStripMenuItem})
        Me.PlayersToolStripMenuItem.Name = "PlayersToolStripMenuItem"
        Me.PlayersToolStripMenuItem.Text = "&Players"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FormatFlashCardToolStripMenuItem, Me.ResolutionToolStripMenuItem, Me.ShowInfoScreenToolStripMenuItem, Me.DeleteInfoScreenToolStripMenuItem, Me.MaintenanceModeToolStripMenuItem, Me.MaintenanceToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Text = "&Tools"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RegisterToolStripMenuItem, Me.CheckForUpdatesToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'RegisterToolStripMenuItem
        '
        Me.RegisterToolStripMenuItem.Name = "RegisterToolStripMenuItem"
        Me.RegisterToolStripMenuItem.Text = "&Register..."
        '
        'RegisterTimer
        '
        Me.RegisterTimer.Interval = 1000
        '
        'CheckForUpdatesToolStripMenuItem
        '
        Me.CheckForUpdatesToolStripMenuItem.Name = "CheckForUpdatesToolStripMenuItem"
        Me.CheckForUpdatesToolStripMenuItem.Text = "Check for &updates"
        '
        'PlayListsToolStripMenuItem
        '
        Me.PlayListsToolStripMenuItem.Name = "PlayListsToolStripMenuItem"
        Me.PlayListsToolStripMenuItem.Text = "Play &lists..."
        '
        'FileManagerToolStripMenuItem
        '
        Me.FileManagerToolStripMenuItem.Name = "FileManagerToolStripMenuItem"
        Me.FileManagerToolStripMenuItem.Text = "&File manager..."
        '
        'PlayerStatusToolStripMenuItem
        '
        Me.PlayerStatusToolStripMenuItem.Name = "PlayerStatusToolStripMenuItem"
        Me.PlayerStatusToolStripMenuItem.Text = "Player &status..."
        '
        'MonitorToolStripMenuItem
        '
        Me.MonitorToolStripMenuItem.Name = "MonitorToolStripMenuItem"
        Me.MonitorToolStripMenuItem.Text = "&Monitor..."
        '
        'FormatFlashCardToolStripMenuItem
        '
        Me.FormatFlashCardToolStripMenuItem.Name = "FormatFlashCardToolStripMenuItem"
        Me.FormatFlashCardToolStripMenuItem.Text = "&Format flash card..."
        '
        'ResolutionToolStripMenuItem
        '
        Me.ResolutionToolStripMenuItem.Name = "ResolutionToolStripMenuItem"
        Me.ResolutionToolStripMenuItem.Text = "Display &resolution..."
        '
        'ShowInfoScreenToolStripMenuItem
        '
        Me.ShowInfoScreenToolStripMenuItem.Name = "ShowInfoScreenToolStripMenuItem"
        Me.ShowInfoScreenToolStripMenuItem.Text = "Show &information screen"
        '
        'DeleteInfoScreenToolStripMenuItem
        '
        Me.DeleteInfoScreenToolStripMenuItem.Name = "DeleteInfoScreenToolStripMenuItem"
        Me.DeleteInfoScreenToolStripMenuItem.Text = "&Delete information screen"
        '
        'MaintenanceModeToolStripMenuItem
        '
        Me.MaintenanceModeToolStripMenuItem.Name = "MaintenanceModeToolStripMenuItem"
        Me.MaintenanceModeToolStripMenuItem.Text = "Maintenance m&ode..."
        '
        'MaintenanceToolStripMenuItem
        '
        Me.MaintenanceToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FirmwareUpgradeToolStripMenuItem, Me.SoftwareUpgradeToolStripMenuItem, Me.LoadXAPPToolStripMenuItem, Me.EraseXAPPToolStripMenuItem, Me.SixButtonToolStripMenuItem, Me.RemoveSixButtonToolStripMenuItem, Me.TemplateOptionsToolStripMenuItem})
        Me.MaintenanceToolStripMenuItem.Name = "MaintenanceToolStripMenuItem"
        Me.MaintenanceToolStripMenuItem.Text = "Mai&ntenance"
        '
        'FirmwareUpgradeToolStripMenuItem
        '
        Me.FirmwareUpgradeToolStripMenuItem.Name = "FirmwareUpgradeToolStripMenuItem"
        Me.FirmwareUpgradeToolStripMenuItem.Text = "&Firmware upgrade..."
        '
        'SoftwareUpgradeToolStripMenuItem
        '
        Me.SoftwareUpgradeToolStripMenuItem.Name = "SoftwareUpgradeToolStripMenuItem"
        Me.SoftwareUpgradeToolStripMenuItem.Text = "&Software upgrade..."
        '
        'LoadXAPPToolStripMenuItem
        '
        Me.LoadXAPPToolStripMenuItem.Name = "LoadXAPPToolStripMenuItem"
        Me.LoadXAPPToolStripMenuItem.Text = "&Load XAPP..."
        '
        'EraseXAPPToolStripMenuItem
        '
        Me.EraseXAPPToolStripMenuItem.Name = "EraseXAPPToolStripMenuItem"
        Me.EraseXAPPToolStripMenuItem.Text = "&Erase XAPP..."
        '
        'SixButtonToolStripMenuItem
        '
        Me.SixButtonToolStripMenuItem.Name = "SixButtonToolStripMenuItem"
        Me.SixButtonToolStripMenuItem.Text = "&6-button configuration..."
        '
        'RemoveSixButtonToolStripMenuItem
        '
        Me.RemoveSixButtonToolStripMenuItem.Name = "RemoveSixButtonToolStripMenuItem"
        Me.RemoveSixButtonToolStripMenuItem.Text = "&Remove 6-button configuration"
        '
        'TemplateOptionsToolStripMenuItem
        '
        Me.TemplateOptionsToolStripMenuItem.Name = "TemplateOptionsToolStripMenuItem"
        Me.TemplateOptionsToolStripMenuItem.Text = "&Template options..."
        '
        'SearchToolStripMenuItem
        '
        Me.SearchToolStripMenuItem.Name = "SearchToolStripMenuItem"
        Me.SearchToolStripMenuItem.Text = "S&earch for players..."
        '
        'PanelLeft
        '
        Me.PanelLeft.Controls.Add(Me.TreeView1)
        Me.PanelLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelLeft.Location = New System.Drawing.Point(0, 24)
        Me.PanelLeft.Name = "PanelLeft"
        Me.PanelLeft.Size = New System.Drawing.Size(152, 420)
        Me.PanelLeft.TabIndex = 1
        '
        'TreeView1
        '
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.HideSelection = False
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.TabIndex = 0
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(152, 24)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 420)
        Me.Splitter1.TabIndex = 2
        Me.Splitter1.TabStop = False
        '
        'PanelMain
        '
        Me.PanelMain.Controls.Add(Me.gbServer)
        Me.PanelMain.Controls.Add(Me.gbPlayer)
        Me.PanelMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelMain.Location = New System.Drawing.Point(156, 24)
        Me.PanelMain.Name = "PanelMain"
        Me.PanelMain.Size = New System.Drawing.Size(492, 420)
        Me.PanelMain.TabIndex = 3
        '
        'gbPlayer
        '
        Me.gbPlayer.Controls.Add(Me.Label1)
        Me.gbPlayer.Controls.Add(Me.tbName)
        Me.gbPlayer.Controls.Add(Me.Label2)
        Me.gbPlayer.Controls.Add(Me.tbIP)
        Me.gbPlayer.Controls.Add(Me.btnAdd)
        Me.gbPlayer.Controls.Add(Me.btnRename)
        Me.gbPlayer.Controls.Add(Me.btnDelete)
        Me.gbPlayer.Location = New System.Drawing.Point(12, 12)
        Me.gbPlayer.Name = "gbPlayer"
        Me.gbPlayer.Size = New System.Drawing.Size(320, 110)
        Me.gbPlayer.TabIndex = 0
        Me.gbPlayer.TabStop = False
        Me.gbPlayer.Text = "Player"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Name"
        '
        'tbName
        '
        Me.tbName.Location = New System.Drawing.Point(90, 20)
        Me.tbName.Name = "tbName"
        Me.tbName.Size = New System.Drawing.Size(220, 20)
        Me.tbName.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "IP Address"
        '
        'tbIP
        '
        Me.tbIP.Location = New System.Drawing.Point(90, 46)
        Me.tbIP.Name = "tbIP"
        Me.tbIP.Size = New System.Drawing.Size(220, 20)
        Me.tbIP.TabIndex = 2
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(90, 76)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(70, 23)
        Me.btnAdd.TabIndex = 3
        Me.btnAdd.Text = "Add"
        '
        'btnRename
        '
        Me.btnRename.Location = New System.Drawing.Point(165, 76)
        Me.btnRename.Name = "btnRename"
        Me.btnRename.Size = New System.Drawing.Size(70, 23)
        Me.btnRename.TabIndex = 4
        Me.btnRename.Text = "Rename"
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(240, 76)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(70, 23)
        Me.btnDelete.TabIndex = 5
        Me.btnDelete.Text = "Delete"
        '
        'gbServer
        '
        Me.gbServer.Controls.Add(Me.cbAutoDetect)
        Me.gbServer.Controls.Add(Me.Label3)
        Me.gbServer.Controls.Add(Me.tbServerIP)
        Me.gbServer.Controls.Add(Me.Label4)
        Me.gbServer.Controls.Add(Me.tbServerPort)
        Me.gbServer.Location = New System.Drawing.Point(12, 132)
        Me.gbServer.Name = "gbServer"
        Me.gbServer.Size = New System.Drawing.Size(320, 104)
        Me.gbServer.TabIndex = 1
        Me.gbServer.TabStop = False
        Me.gbServer.Text = "HTTP Server"
        '
        'cbAutoDetect
        '
        Me.cbAutoDetect.AutoSize = True
        Me.cbAutoDetect.Location = New System.Drawing.Point(10, 20)
        Me.cbAutoDetect.Name = "cbAutoDetect"
        Me.cbAutoDetect.TabIndex = 0
        Me.cbAutoDetect.Text = "Detect the server's IP address"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Server IP"
        '
        'tbServerIP
        '
        Me.tbServerIP.Location = New System.Drawing.Point(90, 44)
        Me.tbServerIP.Name = "tbServerIP"
        Me.tbServerIP.Size = New System.Drawing.Size(220, 20)
        Me.tbServerIP.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 74)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "Port"
        '
        'tbServerPort
        '
        Me.tbServerPort.Location = New System.Drawing.Point(90, 70)
        Me.tbServerPort.Name = "tbServerPort"
        Me.tbServerPort.Size = New System.Drawing.Size(80, 20)
        Me.tbServerPort.TabIndex = 2
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(648, 444)
        Me.Controls.Add(Me.PanelMain)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.PanelLeft)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "NortaLor"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.PanelLeft.ResumeLayout(False)
        Me.PanelMain.ResumeLayout(False)
        Me.gbPlayer.ResumeLayout(False)
        Me.gbPlayer.PerformLayout()
        Me.gbServer.ResumeLayout(False)
        Me.gbServer.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PlayersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RegisterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RegisterTimer As System.Windows.Forms.Timer
    Friend WithEvents CheckForUpdatesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PanelLeft As System.Windows.Forms.Panel
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents PanelMain As System.Windows.Forms.Panel
    Friend WithEvents gbPlayer As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbIP As System.Windows.Forms.TextBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnRename As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents gbServer As System.Windows.Forms.GroupBox
    Friend WithEvents cbAutoDetect As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbServerIP As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbServerPort As System.Windows.Forms.TextBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents SearchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TemplateOptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveSixButtonToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SixButtonToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EraseXAPPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoadXAPPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SoftwareUpgradeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FirmwareUpgradeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MaintenanceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MaintenanceModeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteInfoScreenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowInfoScreenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResolutionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FormatFlashCardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MonitorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PlayerStatusToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileManagerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PlayListsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
