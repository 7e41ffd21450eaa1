<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogTNET300Configure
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
        Me.cbPlayer = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.cbResolution = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtCurrentRes = New System.Windows.Forms.TextBox()
        Me.btnGetCurrent = New System.Windows.Forms.Button()
        Me.tbMessages = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cbPlayer
        '
        Me.cbPlayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPlayer.FormattingEnabled = True
        Me.cbPlayer.Location = New System.Drawing.Point(15, 32)
        Me.cbPlayer.Margin = New System.Windows.Forms.Padding(4)
        Me.cbPlayer.Name = "cbPlayer"
        Me.cbPlayer.Size = New System.Drawing.Size(427, 21)
        Me.cbPlayer.TabIndex = 0
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(15, 12)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(39, 13)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "Player "
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(180, 372)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 28)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Exit"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(319, 159)
        Me.btnApply.Margin = New System.Windows.Forms.Padding(4)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(124, 28)
        Me.btnApply.TabIndex = 4
        Me.btnApply.Text = "Set Resolution"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'cbResolution
        '
        Me.cbResolution.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbResolution.FormattingEnabled = True
        Me.cbResolution.Location = New System.Drawing.Point(17, 159)
        Me.cbResolution.Margin = New System.Windows.Forms.Padding(4)
        Me.cbResolution.Name = "cbResolution"
        Me.cbResolution.Size = New System.Drawing.Size(292, 21)
        Me.cbResolution.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 140)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 13)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "New Resolution"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 74)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(94, 13)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "Current Resolution"
        '
        'txtCurrentRes
        '
        Me.txtCurrentRes.Location = New System.Drawing.Point(19, 95)
        Me.txtCurrentRes.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCurrentRes.Name = "txtCurrentRes"
        Me.txtCurrentRes.ReadOnly = True
        Me.txtCurrentRes.Size = New System.Drawing.Size(291, 20)
        Me.txtCurrentRes.TabIndex = 30
        Me.txtCurrentRes.TabStop = False
        '
        'btnGetCurrent
        '
        Me.btnGetCurrent.Location = New System.Drawing.Point(319, 92)
        Me.btnGetCurrent.Margin = New System.Windows.Forms.Padding(4)
        Me.btnGetCurrent.Name = "btnGetCurrent"
        Me.btnGetCurrent.Size = New System.Drawing.Size(124, 28)
        Me.btnGetCurrent.TabIndex = 2
        Me.btnGetCurrent.Text = "Get Resolution"
        Me.btnGetCurrent.UseVisualStyleBackColor = True
        '
        'tbMessages
        '
        Me.tbMessages.Location = New System.Drawing.Point(19, 223)
        Me.tbMessages.Margin = New System.Windows.Forms.Padding(4)
        Me.tbMessages.Multiline = True
        Me.tbMessages.Name = "tbMessages"
        Me.tbMessages.ReadOnly = True
        Me.tbMessages.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbMessages.Size = New System.Drawing.Size(423, 136)
        Me.tbMessages.TabIndex = 5
        Me.tbMessages.WordWrap = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(16, 203)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(25, 13)
        Me.Label4.TabIndex = 32
        Me.Label4.Text = "Log"
        '
        'DialogTNET300Configure
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(460, 415)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tbMessages)
        Me.Controls.Add(Me.btnGetCurrent)
        Me.Controls.Add(Me.txtCurrentRes)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cbResolution)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.cbPlayer)
        Me.Controls.Add(Me.Label7)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogTNET300Configure"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Set Resolution"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbPlayer As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents cbResolution As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtCurrentRes As System.Windows.Forms.TextBox
    Friend WithEvents btnGetCurrent As System.Windows.Forms.Button
    Friend WithEvents tbMessages As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label

End Class
