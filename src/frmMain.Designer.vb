<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.DataGridView1 = New System.Windows.Forms.DataGridView
        Me.GridtMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuEdit_Task = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRemove_Task = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuRun_Task = New System.Windows.Forms.ToolStripMenuItem
        Me.butClose = New System.Windows.Forms.Button
        Me.butEdit = New System.Windows.Forms.Button
        Me.butAdd_Backup_SQLServer_Task = New System.Windows.Forms.Button
        Me.butRemove = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.labConnect = New System.Windows.Forms.Label
        Me.butTest = New System.Windows.Forms.Button
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.txtServer = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtLogin = New System.Windows.Forms.TextBox
        Me.cmbAuthurnt = New System.Windows.Forms.ComboBox
        Me.butAdd_Backup_File_Task = New System.Windows.Forms.Button
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ChangePasswordToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SettingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Panel_Torroto = New System.Windows.Forms.Panel
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.butAdd_Backup_Table_Task = New System.Windows.Forms.Button
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GridtMenuStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.Panel_Torroto.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.BackgroundColor = System.Drawing.SystemColors.Window
        Me.DataGridView1.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
        Me.DataGridView1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.ContextMenuStrip = Me.GridtMenuStrip1
        Me.DataGridView1.Location = New System.Drawing.Point(12, 93)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowTemplate.ReadOnly = True
        Me.DataGridView1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(888, 244)
        Me.DataGridView1.TabIndex = 0
        '
        'GridtMenuStrip1
        '
        Me.GridtMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEdit_Task, Me.mnuRemove_Task, Me.ToolStripMenuItem2, Me.mnuRun_Task})
        Me.GridtMenuStrip1.Name = "GridtMenuStrip1"
        Me.GridtMenuStrip1.Size = New System.Drawing.Size(143, 76)
        '
        'mnuEdit_Task
        '
        Me.mnuEdit_Task.Name = "mnuEdit_Task"
        Me.mnuEdit_Task.Size = New System.Drawing.Size(142, 22)
        Me.mnuEdit_Task.Text = "Edit Task"
        '
        'mnuRemove_Task
        '
        Me.mnuRemove_Task.Name = "mnuRemove_Task"
        Me.mnuRemove_Task.Size = New System.Drawing.Size(142, 22)
        Me.mnuRemove_Task.Text = "Remove Task"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(139, 6)
        '
        'mnuRun_Task
        '
        Me.mnuRun_Task.Name = "mnuRun_Task"
        Me.mnuRun_Task.Size = New System.Drawing.Size(142, 22)
        Me.mnuRun_Task.Text = "Run Task"
        '
        'butClose
        '
        Me.butClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butClose.Location = New System.Drawing.Point(788, 473)
        Me.butClose.Name = "butClose"
        Me.butClose.Size = New System.Drawing.Size(112, 30)
        Me.butClose.TabIndex = 4
        Me.butClose.Text = "Exit"
        Me.butClose.UseVisualStyleBackColor = True
        '
        'butEdit
        '
        Me.butEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butEdit.Location = New System.Drawing.Point(552, 473)
        Me.butEdit.Name = "butEdit"
        Me.butEdit.Size = New System.Drawing.Size(112, 30)
        Me.butEdit.TabIndex = 2
        Me.butEdit.Text = "Edit Task"
        Me.butEdit.UseVisualStyleBackColor = True
        '
        'butAdd_Backup_SQLServer_Task
        '
        Me.butAdd_Backup_SQLServer_Task.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butAdd_Backup_SQLServer_Task.Location = New System.Drawing.Point(198, 473)
        Me.butAdd_Backup_SQLServer_Task.Name = "butAdd_Backup_SQLServer_Task"
        Me.butAdd_Backup_SQLServer_Task.Size = New System.Drawing.Size(112, 30)
        Me.butAdd_Backup_SQLServer_Task.TabIndex = 1
        Me.butAdd_Backup_SQLServer_Task.Text = "Add Sql Server Task"
        Me.butAdd_Backup_SQLServer_Task.UseVisualStyleBackColor = True
        '
        'butRemove
        '
        Me.butRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butRemove.Location = New System.Drawing.Point(670, 473)
        Me.butRemove.Name = "butRemove"
        Me.butRemove.Size = New System.Drawing.Size(112, 30)
        Me.butRemove.TabIndex = 3
        Me.butRemove.Text = "Remove Task"
        Me.butRemove.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 60000
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.labConnect)
        Me.Panel1.Controls.Add(Me.butTest)
        Me.Panel1.Controls.Add(Me.txtPassword)
        Me.Panel1.Controls.Add(Me.txtServer)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.txtLogin)
        Me.Panel1.Controls.Add(Me.cmbAuthurnt)
        Me.Panel1.Location = New System.Drawing.Point(12, 26)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(888, 66)
        Me.Panel1.TabIndex = 17
        '
        'labConnect
        '
        Me.labConnect.AutoSize = True
        Me.labConnect.BackColor = System.Drawing.SystemColors.Control
        Me.labConnect.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labConnect.Location = New System.Drawing.Point(707, 39)
        Me.labConnect.Name = "labConnect"
        Me.labConnect.Size = New System.Drawing.Size(63, 15)
        Me.labConnect.TabIndex = 26
        Me.labConnect.Text = "labConnect"
        '
        'butTest
        '
        Me.butTest.Location = New System.Drawing.Point(627, 36)
        Me.butTest.Name = "butTest"
        Me.butTest.Size = New System.Drawing.Size(75, 23)
        Me.butTest.TabIndex = 25
        Me.butTest.Text = "Test"
        Me.butTest.UseVisualStyleBackColor = True
        '
        'txtPassword
        '
        Me.txtPassword.Font = New System.Drawing.Font("Wingdings", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.txtPassword.Location = New System.Drawing.Point(403, 41)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(108)
        Me.txtPassword.Size = New System.Drawing.Size(204, 20)
        Me.txtPassword.TabIndex = 20
        '
        'txtServer
        '
        Me.txtServer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtServer.Location = New System.Drawing.Point(85, 12)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(204, 20)
        Me.txtServer.TabIndex = 17
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(340, 41)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(57, 13)
        Me.Label4.TabIndex = 24
        Me.Label4.Text = "Password:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(43, 41)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(36, 13)
        Me.Label3.TabIndex = 23
        Me.Label3.Text = "Login:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(316, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(81, 13)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Authentication:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 13)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Server name:"
        '
        'txtLogin
        '
        Me.txtLogin.Location = New System.Drawing.Point(85, 41)
        Me.txtLogin.Name = "txtLogin"
        Me.txtLogin.Size = New System.Drawing.Size(204, 20)
        Me.txtLogin.TabIndex = 19
        '
        'cmbAuthurnt
        '
        Me.cmbAuthurnt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAuthurnt.FormattingEnabled = True
        Me.cmbAuthurnt.Items.AddRange(New Object() {"Windows authentication", "SQL Server authentication"})
        Me.cmbAuthurnt.Location = New System.Drawing.Point(403, 9)
        Me.cmbAuthurnt.Name = "cmbAuthurnt"
        Me.cmbAuthurnt.Size = New System.Drawing.Size(204, 21)
        Me.cmbAuthurnt.TabIndex = 18
        '
        'butAdd_Backup_File_Task
        '
        Me.butAdd_Backup_File_Task.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butAdd_Backup_File_Task.Location = New System.Drawing.Point(316, 473)
        Me.butAdd_Backup_File_Task.Name = "butAdd_Backup_File_Task"
        Me.butAdd_Backup_File_Task.Size = New System.Drawing.Size(112, 30)
        Me.butAdd_Backup_File_Task.TabIndex = 18
        Me.butAdd_Backup_File_Task.Text = "Add File Task"
        Me.butAdd_Backup_File_Task.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(918, 24)
        Me.MenuStrip1.TabIndex = 20
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ChangePasswordToolStripMenuItem, Me.SettingToolStripMenuItem, Me.ToolStripMenuItem1, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'ChangePasswordToolStripMenuItem
        '
        Me.ChangePasswordToolStripMenuItem.Name = "ChangePasswordToolStripMenuItem"
        Me.ChangePasswordToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.ChangePasswordToolStripMenuItem.Text = "Change Password"
        '
        'SettingToolStripMenuItem
        '
        Me.SettingToolStripMenuItem.Name = "SettingToolStripMenuItem"
        Me.SettingToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.SettingToolStripMenuItem.Text = "Setting"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(165, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'Panel_Torroto
        '
        Me.Panel_Torroto.BackColor = System.Drawing.Color.White
        Me.Panel_Torroto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel_Torroto.Controls.Add(Me.Button3)
        Me.Panel_Torroto.Controls.Add(Me.Button2)
        Me.Panel_Torroto.Controls.Add(Me.Button1)
        Me.Panel_Torroto.Location = New System.Drawing.Point(12, 466)
        Me.Panel_Torroto.Name = "Panel_Torroto"
        Me.Panel_Torroto.Size = New System.Drawing.Size(164, 47)
        Me.Panel_Torroto.TabIndex = 21
        Me.Panel_Torroto.Visible = False
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(87, 17)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(63, 18)
        Me.Button3.TabIndex = 2
        Me.Button3.Text = "Button3"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(9, 23)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(73, 19)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(9, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(73, 19)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'butAdd_Backup_Table_Task
        '
        Me.butAdd_Backup_Table_Task.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butAdd_Backup_Table_Task.Location = New System.Drawing.Point(434, 473)
        Me.butAdd_Backup_Table_Task.Name = "butAdd_Backup_Table_Task"
        Me.butAdd_Backup_Table_Task.Size = New System.Drawing.Size(112, 30)
        Me.butAdd_Backup_Table_Task.TabIndex = 22
        Me.butAdd_Backup_Table_Task.Text = "Add Table Task"
        Me.butAdd_Backup_Table_Task.UseVisualStyleBackColor = True
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WebBrowser1.Location = New System.Drawing.Point(14, 332)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.ScrollBarsEnabled = False
        Me.WebBrowser1.Size = New System.Drawing.Size(884, 135)
        Me.WebBrowser1.TabIndex = 26
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(918, 515)
        Me.Controls.Add(Me.Panel_Torroto)
        Me.Controls.Add(Me.butAdd_Backup_Table_Task)
        Me.Controls.Add(Me.butAdd_Backup_File_Task)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.butRemove)
        Me.Controls.Add(Me.butAdd_Backup_SQLServer_Task)
        Me.Controls.Add(Me.butEdit)
        Me.Controls.Add(Me.butClose)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Tasks List"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GridtMenuStrip1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.Panel_Torroto.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents butClose As System.Windows.Forms.Button
    Friend WithEvents butEdit As System.Windows.Forms.Button
    Friend WithEvents butAdd_Backup_SQLServer_Task As System.Windows.Forms.Button
    Friend WithEvents butRemove As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents butTest As System.Windows.Forms.Button
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtLogin As System.Windows.Forms.TextBox
    Friend WithEvents cmbAuthurnt As System.Windows.Forms.ComboBox
    Friend WithEvents labConnect As System.Windows.Forms.Label
    Friend WithEvents butAdd_Backup_File_Task As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChangePasswordToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SettingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel_Torroto As System.Windows.Forms.Panel
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents butAdd_Backup_Table_Task As System.Windows.Forms.Button
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents GridtMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuEdit_Task As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRemove_Task As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuRun_Task As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button3 As System.Windows.Forms.Button

End Class
